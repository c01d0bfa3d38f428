Option Explicit On
Option Strict On

Imports Aldenor
Imports Aldenor.Types
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Base

Public Class VeltaLiaPzDtPartsValveAssemblies
  Inherits VeltaLiaPzDataTable

  ''' <summary>
  ''' Shared, so every instance of this table sees the same definition list; it is Nothing until
  ''' NodePropertyDefinitions is first read, and afterwards it is never rebuilt.
  ''' </summary>
  Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

  Public Overrides ReadOnly Property NodePropertyDefinitions() As Node.Base.VeltaLiaNodePropertyDefinitionList
    Get
      ' The list is built only on the first read; later reads return the cached object without
      ' calling InitializePropertyDefinitions again.
      If (mvarNodePropertyDefinitions Is Nothing) Then
        mvarNodePropertyDefinitions = New Node.Base.VeltaLiaNodePropertyDefinitionList()
        ' The list is Shared, but it is filled through this instance's overridable method, so
        ' whichever instance reads the property first does the filling for all of them.
        Me.InitializePropertyDefinitions(mvarNodePropertyDefinitions)
      End If
      Return mvarNodePropertyDefinitions
    End Get
  End Property

  ''' <summary>
  ''' Appends this table's columns to the given list. Every call passes the InDatabase flag. The
  ''' second argument carries display text such as "Body P/N", and it is left empty for several
  ''' columns.
  ''' </summary>
  Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As Node.Base.VeltaLiaNodePropertyDefinitionList)
    ' The base call comes first, so the inherited definitions are registered before this table's
    ' own.
    Call MyBase.InitializePropertyDefinitions(listDefinitions)

    listDefinitions.AddPropertyDefinition("PartUID", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ImportSourceID", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValvePartBody", "Body P/N", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValvePartActuator", "Actuator P/N", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValvePartLinkage", "Linkage P/N", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValvePartPositioner", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValvePartAccessory", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveHasFailSafe", "Has Fail Safe?", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveFailSafePosition", "Fail Safe", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    ' The returned definition is kept because the codes column below passes it on, so this entry
    ' must be added before that column is set up.
    Dim pdSignalRange As VeltaLiaNodePropertyDefinition = listDefinitions.AddPropertyDefinition("ValveAssemblySignalRange", "Assembly Signal Range", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    ' An actuators table instance is created here only so its definition list can be read, and it
    ' is also passed into the codes column's calculation info.
    Dim dtActuators As New VeltaLiaPzDtPartsActuators
    ' The lookup is by exact name, so this string must match the name the actuators table
    ' registers for its signal-range column.
    Dim pdActuatorSignalRange As VeltaLiaNodePropertyDefinition = dtActuators.NodePropertyDefinitions.FindByPropertyName("ActuatorSignalRange")
    With listDefinitions.AddPropertyDefinition("ValveAssemblySignalRangeCodes", "Signal Range Codes", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
      ' Attaches calculation info to the codes column. In argument order it gets a set variant
      ' type, the PropertyValueCodeList function, this table's assembly signal-range definition,
      ' the actuators table, and that table's signal-range definition.
      .PzInfo.SetValues(SwVariantType.SwVariantTypeSet, VeltaLiaNodePropertyPzCalcFunction.PropertyValueCodeList, pdSignalRange, dtActuators, pdActuatorSignalRange)
    End With
    listDefinitions.AddPropertyDefinition("ValveCloseOffStemUp15Psi", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveCloseOffStemUp20Psi", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveCloseOffStemDown15Psi", "Close Off Stem Down", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveCloseOffStemDown20Psi", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveAssemblyHasPositioner", "Assembly Has Positioner?", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
  End Sub

  Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As UI.PropertyTabs.VeltaLiaPropertyTabPageAutoGenerated)
    Call MyBase.PopulateAutoGenerateTab(tabAutoGenerate)

    ' Each key passed to NodeProperties.Item must equal a name registered in
    ' InitializePropertyDefinitions; renaming a column in only one of the two places breaks this
    ' lookup.
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("PartUID"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ImportSourceID"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValvePartBody"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValvePartActuator"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValvePartLinkage"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValvePartPositioner"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValvePartAccessory"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveHasFailSafe"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveFailSafePosition"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveAssemblySignalRange"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveAssemblySignalRangeCodes"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveCloseOffStemUp15Psi"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveCloseOffStemUp20Psi"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveCloseOffStemDown15Psi"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveCloseOffStemDown20Psi"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveAssemblyHasPositioner"), "Details")
  End Sub

  ''' <summary>
  ''' Each accessor below creates its holder on first read and returns that same object afterwards,
  ''' so callers never receive Nothing. The holder type (integer, string, boolean or double) fixes
  ''' how that column's value is held.
  ''' </summary>
  Private mvarPartUID As Dx.VeltaLiaDxInteger
  Public ReadOnly Property PartUID() As Dx.VeltaLiaDxInteger
    Get
      If (mvarPartUID Is Nothing) Then
        mvarPartUID = New Dx.VeltaLiaDxInteger()
      End If
      Return mvarPartUID
    End Get
  End Property

  Private mvarImportSourceID As Dx.VeltaLiaDxInteger
  Public ReadOnly Property ImportSourceID() As Dx.VeltaLiaDxInteger
    Get
      If (mvarImportSourceID Is Nothing) Then
        mvarImportSourceID = New Dx.VeltaLiaDxInteger()
      End If
      Return mvarImportSourceID
    End Get
  End Property

  Private mvarValvePartBody As Dx.VeltaLiaDxString
  Public ReadOnly Property ValvePartBody() As Dx.VeltaLiaDxString
    Get
      If (mvarValvePartBody Is Nothing) Then
        mvarValvePartBody = New Dx.VeltaLiaDxString()
      End If
      Return mvarValvePartBody
    End Get
  End Property

  Private mvarValvePartActuator As Dx.VeltaLiaDxString
  Public ReadOnly Property ValvePartActuator() As Dx.VeltaLiaDxString
    Get
      If (mvarValvePartActuator Is Nothing) Then
        mvarValvePartActuator = New Dx.VeltaLiaDxString()
      End If
      Return mvarValvePartActuator
    End Get
  End Property

  Private mvarValvePartLinkage As Dx.VeltaLiaDxString
  Public ReadOnly Property ValvePartLinkage() As Dx.VeltaLiaDxString
    Get
      If (mvarValvePartLinkage Is Nothing) Then
        mvarValvePartLinkage = New Dx.VeltaLiaDxString()
      End If
      Return mvarValvePartLinkage
    End Get
  End Property

  Private mvarValvePartPositioner As Dx.VeltaLiaDxString
  Public ReadOnly Property ValvePartPositioner() As Dx.VeltaLiaDxString
    Get
      If (mvarValvePartPositioner Is Nothing) Then
        mvarValvePartPositioner = New Dx.VeltaLiaDxString()
      End If
      Return mvarValvePartPositioner
    End Get
  End Property

  Private mvarValvePartAccessory As Dx.VeltaLiaDxString
  Public ReadOnly Property ValvePartAccessory() As Dx.VeltaLiaDxString
    Get
      If (mvarValvePartAccessory Is Nothing) Then
        mvarValvePartAccessory = New Dx.VeltaLiaDxString()
      End If
      Return mvarValvePartAccessory
    End Get
  End Property

  Private mvarValveHasFailSafe As Dx.VeltaLiaDxBoolean
  Public ReadOnly Property ValveHasFailSafe() As Dx.VeltaLiaDxBoolean
    Get
      If (mvarValveHasFailSafe Is Nothing) Then
        mvarValveHasFailSafe = New Dx.VeltaLiaDxBoolean()
      End If
      Return mvarValveHasFailSafe
    End Get
  End Property

  ''' <summary>
  ''' The fail-safe position is an integer holder, while the has-fail-safe flag above it is a
  ''' boolean one.
  ''' </summary>
  Private mvarValveFailSafePosition As Dx.VeltaLiaDxInteger
  Public ReadOnly Property ValveFailSafePosition() As Dx.VeltaLiaDxInteger
    Get
      If (mvarValveFailSafePosition Is Nothing) Then
        mvarValveFailSafePosition = New Dx.VeltaLiaDxInteger()
      End If
      Return mvarValveFailSafePosition
    End Get
  End Property

  Private mvarValveAssemblySignalRange As Dx.VeltaLiaDxString
  Public ReadOnly Property ValveAssemblySignalRange() As Dx.VeltaLiaDxString
    Get
      If (mvarValveAssemblySignalRange Is Nothing) Then
        mvarValveAssemblySignalRange = New Dx.VeltaLiaDxString()
      End If
      Return mvarValveAssemblySignalRange
    End Get
  End Property

  ''' <summary>
  ''' A plain string holder; the code-list link described above is set on the column's definition,
  ''' not on this holder.
  ''' </summary>
  Private mvarValveAssemblySignalRangeCodes As Dx.VeltaLiaDxString
  Public ReadOnly Property ValveAssemblySignalRangeCodes() As Dx.VeltaLiaDxString
    Get
      If (mvarValveAssemblySignalRangeCodes Is Nothing) Then
        mvarValveAssemblySignalRangeCodes = New Dx.VeltaLiaDxString()
      End If
      Return mvarValveAssemblySignalRangeCodes
    End Get
  End Property

  ''' <summary>
  ''' The four close-off columns are doubles, split by stem direction (up or down) and by the 15 or
  ''' 20 figure in their names.
  ''' </summary>
  Private mvarValveCloseOffStemUp15Psi As Dx.VeltaLiaDxDouble
  Public ReadOnly Property ValveCloseOffStemUp15Psi() As Dx.VeltaLiaDxDouble
    Get
      If (mvarValveCloseOffStemUp15Psi Is Nothing) Then
        mvarValveCloseOffStemUp15Psi = New Dx.VeltaLiaDxDouble()
      End If
      Return mvarValveCloseOffStemUp15Psi
    End Get
  End Property

  Private mvarValveCloseOffStemUp20Psi As Dx.VeltaLiaDxDouble
  Public ReadOnly Property ValveCloseOffStemUp20Psi() As Dx.VeltaLiaDxDouble
    Get
      If (mvarValveCloseOffStemUp20Psi Is Nothing) Then
        mvarValveCloseOffStemUp20Psi = New Dx.VeltaLiaDxDouble()
      End If
      Return mvarValveCloseOffStemUp20Psi
    End Get
  End Property

  Private mvarValveCloseOffStemDown15Psi As Dx.VeltaLiaDxDouble
  Public ReadOnly Property ValveCloseOffStemDown15Psi() As Dx.VeltaLiaDxDouble
    Get
      If (mvarValveCloseOffStemDown15Psi Is Nothing) Then
        mvarValveCloseOffStemDown15Psi = New Dx.VeltaLiaDxDouble()
      End If
      Return mvarValveCloseOffStemDown15Psi
    End Get
  End Property

  Private mvarValveCloseOffStemDown20Psi As Dx.VeltaLiaDxDouble
  Public ReadOnly Property ValveCloseOffStemDown20Psi() As Dx.VeltaLiaDxDouble
    Get
      If (mvarValveCloseOffStemDown20Psi Is Nothing) Then
        mvarValveCloseOffStemDown20Psi = New Dx.VeltaLiaDxDouble()
      End If
      Return mvarValveCloseOffStemDown20Psi
    End Get
  End Property

  Private mvarValveAssemblyHasPositioner As Dx.VeltaLiaDxBoolean
  Public ReadOnly Property ValveAssemblyHasPositioner() As Dx.VeltaLiaDxBoolean
    Get
      If (mvarValveAssemblyHasPositioner Is Nothing) Then
        mvarValveAssemblyHasPositioner = New Dx.VeltaLiaDxBoolean()
      End If
      Return mvarValveAssemblyHasPositioner
    End Get
  End Property

  ''' <summary>
  ''' The three name properties below return fixed strings on every call: a display caption, a
  ''' dotted class-name string and the database table name.
  ''' </summary>
  Public Overrides ReadOnly Property PzTableDisplayName() As String
    Get
      Return "Valve Assemblies"
    End Get
  End Property

  Public Overrides ReadOnly Property PzTableQlibClassName() As String
    Get
      Return "Database.Part.ValveAssembly"
    End Get
  End Property

  Public Overrides ReadOnly Property PzDatabaseTableName() As String
    Get
      ' Shares the "Pz_Parts_" prefix with the valve bodies table.
      Return "Pz_Parts_ValveAssemblies"
    End Get
  End Property

End Class
