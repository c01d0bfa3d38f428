Option Explicit On
Option Strict On

Imports Aldenor
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Base
Public Class VeltaLiaPzDtPartsValveBodies
  Inherits VeltaLiaPzDataTable

  ''' <summary>
  ''' Shared across all instances of this table; it stays Nothing until the first read of
  ''' NodePropertyDefinitions fills it, and it is never replaced after that.
  ''' </summary>
  Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

  Public Overrides ReadOnly Property NodePropertyDefinitions() As Node.Base.VeltaLiaNodePropertyDefinitionList
    Get
      ' The list is built only on the first read; every later read returns the same cached list,
      ' and InitializePropertyDefinitions is not called again.
      If (mvarNodePropertyDefinitions Is Nothing) Then
        mvarNodePropertyDefinitions = New Node.Base.VeltaLiaNodePropertyDefinitionList()
        ' The filling runs through this instance's overridable method even though the result is
        ' Shared, so the first reader's class decides the list's contents.
        Me.InitializePropertyDefinitions(mvarNodePropertyDefinitions)
      End If
      Return mvarNodePropertyDefinitions
    End Get
  End Property

  ''' <summary>
  ''' Appends the valve-body columns after the base definitions. Every call passes the InDatabase
  ''' flag and empty strings for the other text arguments, so none of these columns gets display
  ''' text here.
  ''' </summary>
  Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As Node.Base.VeltaLiaNodePropertyDefinitionList)
    ' The base call comes first, so the inherited definitions are registered before this table's
    ' own.
    Call MyBase.InitializePropertyDefinitions(listDefinitions)

    listDefinitions.AddPropertyDefinition("PartUID", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ImportSourceID", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    ' Pattern, style, connection, material and rating are stored as integers, not text. Their
    ' accessors below are VeltaLiaDxInteger.
    listDefinitions.AddPropertyDefinition("ValvePattern", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveBodyStyle", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveConnection", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveBodyMaterial", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    ' Stainless trim sits between material and rating in the list, but it is a boolean column, not
    ' one of the integer-coded ones.
    listDefinitions.AddPropertyDefinition("ValveBodySsTrim", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveBodyRating", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    ' Liquid and steam are separate boolean columns, so a body can be marked for both, for either,
    ' or for neither.
    listDefinitions.AddPropertyDefinition("ValveMediumLiquid", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveMediumSteam", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveFlowCharacteristics", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    ' Size is a plain integer and its unit lives in a separate integer column, so a size value can
    ' only be read correctly together with ValveBodySizeUnits.
    listDefinitions.AddPropertyDefinition("ValveBodySize", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveBodySizeUnits", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    ' Cv and Kv are stored as two separate doubles; nothing in this class derives one from the
    ' other, so each must be set on its own.
    listDefinitions.AddPropertyDefinition("ValveCvRating", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveKvRating", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveMaxGpm", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    ' The F suffix gives the temperature unit only by name; the holders are plain doubles that
    ' carry no unit.
    listDefinitions.AddPropertyDefinition("ValveMinFluidTempF", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveMaxFluidTempF", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveMaxDiffPressure", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveImageFileName", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    listDefinitions.AddPropertyDefinition("ValveActualPressureDrop", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
  End Sub

  Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As UI.PropertyTabs.VeltaLiaPropertyTabPageAutoGenerated)
    Call MyBase.PopulateAutoGenerateTab(tabAutoGenerate)

    ' Each key passed to NodeProperties.Item must equal a name registered in
    ' InitializePropertyDefinitions; a renamed column has to be changed in both places, or this
    ' lookup breaks.
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("PartUID"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ImportSourceID"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValvePattern"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveBodyStyle"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveConnection"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveBodyMaterial"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveBodySsTrim"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveBodyRating"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveMediumLiquid"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveMediumSteam"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveFlowCharacteristics"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveBodySize"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveBodySizeUnits"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveCvRating"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveKvRating"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveMaxGpm"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveMinFluidTempF"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveMaxFluidTempF"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveMaxDiffPressure"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveImageFileName"), "Details")
    tabAutoGenerate.AddProperty(Me.NodeProperties.Item("ValveActualPressureDrop"), "Details")
  End Sub

  ''' <summary>
  ''' Each accessor below creates its holder on the first read and returns that same object
  ''' afterwards, so callers never get Nothing. Only the holder type differs from one accessor to
  ''' the next.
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

  ''' <summary>
  ''' Pattern, style, connection, material, flow characteristics and rating all use integer holders,
  ''' so callers read and write numeric values for them rather than text.
  ''' </summary>
  Private mvarValvePattern As Dx.VeltaLiaDxInteger
  Public ReadOnly Property ValvePattern() As Dx.VeltaLiaDxInteger
    Get
      If (mvarValvePattern Is Nothing) Then
        mvarValvePattern = New Dx.VeltaLiaDxInteger()
      End If
      Return mvarValvePattern
    End Get
  End Property

  Private mvarValveBodyStyle As Dx.VeltaLiaDxInteger
  Public ReadOnly Property ValveBodyStyle() As Dx.VeltaLiaDxInteger
    Get
      If (mvarValveBodyStyle Is Nothing) Then
        mvarValveBodyStyle = New Dx.VeltaLiaDxInteger()
      End If
      Return mvarValveBodyStyle
    End Get
  End Property

  Private mvarValveConnection As Dx.VeltaLiaDxInteger
  Public ReadOnly Property ValveConnection() As Dx.VeltaLiaDxInteger
    Get
      If (mvarValveConnection Is Nothing) Then
        mvarValveConnection = New Dx.VeltaLiaDxInteger()
      End If
      Return mvarValveConnection
    End Get
  End Property

  Private mvarValveBodyMaterial As Dx.VeltaLiaDxInteger
  Public ReadOnly Property ValveBodyMaterial() As Dx.VeltaLiaDxInteger
    Get
      If (mvarValveBodyMaterial Is Nothing) Then
        mvarValveBodyMaterial = New Dx.VeltaLiaDxInteger()
      End If
      Return mvarValveBodyMaterial
    End Get
  End Property

  ''' <summary>
  ''' A boolean holder, unlike the integer holders around it.
  ''' </summary>
  Private mvarValveBodySsTrim As Dx.VeltaLiaDxBoolean
  Public ReadOnly Property ValveBodySsTrim() As Dx.VeltaLiaDxBoolean
    Get
      If (mvarValveBodySsTrim Is Nothing) Then
        mvarValveBodySsTrim = New Dx.VeltaLiaDxBoolean()
      End If
      Return mvarValveBodySsTrim
    End Get
  End Property

  Private mvarValveBodyRating As Dx.VeltaLiaDxInteger
  Public ReadOnly Property ValveBodyRating() As Dx.VeltaLiaDxInteger
    Get
      If (mvarValveBodyRating Is Nothing) Then
        mvarValveBodyRating = New Dx.VeltaLiaDxInteger()
      End If
      Return mvarValveBodyRating
    End Get
  End Property

  Private mvarValveMediumLiquid As Dx.VeltaLiaDxBoolean
  Public ReadOnly Property ValveMediumLiquid() As Dx.VeltaLiaDxBoolean
    Get
      If (mvarValveMediumLiquid Is Nothing) Then
        mvarValveMediumLiquid = New Dx.VeltaLiaDxBoolean()
      End If
      Return mvarValveMediumLiquid
    End Get
  End Property

  Private mvarValveMediumSteam As Dx.VeltaLiaDxBoolean
  Public ReadOnly Property ValveMediumSteam() As Dx.VeltaLiaDxBoolean
    Get
      If (mvarValveMediumSteam Is Nothing) Then
        mvarValveMediumSteam = New Dx.VeltaLiaDxBoolean()
      End If
      Return mvarValveMediumSteam
    End Get
  End Property

  Private mvarValveFlowCharacteristics As Dx.VeltaLiaDxInteger
  Public ReadOnly Property ValveFlowCharacteristics() As Dx.VeltaLiaDxInteger
    Get
      If (mvarValveFlowCharacteristics Is Nothing) Then
        mvarValveFlowCharacteristics = New Dx.VeltaLiaDxInteger()
      End If
      Return mvarValveFlowCharacteristics
    End Get
  End Property

  ''' <summary>
  ''' An integer holder, so a fractional size such as 1.5 cannot be stored here. The size's unit is
  ''' read from the separate ValveBodySizeUnits column.
  ''' </summary>
  Private mvarValveBodySize As Dx.VeltaLiaDxInteger
  Public ReadOnly Property ValveBodySize() As Dx.VeltaLiaDxInteger
    Get
      If (mvarValveBodySize Is Nothing) Then
        mvarValveBodySize = New Dx.VeltaLiaDxInteger()
      End If
      Return mvarValveBodySize
    End Get
  End Property

  Private mvarValveBodySizeUnits As Dx.VeltaLiaDxInteger
  Public ReadOnly Property ValveBodySizeUnits() As Dx.VeltaLiaDxInteger
    Get
      If (mvarValveBodySizeUnits Is Nothing) Then
        mvarValveBodySizeUnits = New Dx.VeltaLiaDxInteger()
      End If
      Return mvarValveBodySizeUnits
    End Get
  End Property

  ''' <summary>
  ''' The rating, flow, temperature and pressure columns use double holders, so each accepts
  ''' fractional values.
  ''' </summary>
  Private mvarValveCvRating As Dx.VeltaLiaDxDouble
  Public ReadOnly Property ValveCvRating() As Dx.VeltaLiaDxDouble
    Get
      If (mvarValveCvRating Is Nothing) Then
        mvarValveCvRating = New Dx.VeltaLiaDxDouble()
      End If
      Return mvarValveCvRating
    End Get
  End Property

  Private mvarValveKvRating As Dx.VeltaLiaDxDouble
  Public ReadOnly Property ValveKvRating() As Dx.VeltaLiaDxDouble
    Get
      If (mvarValveKvRating Is Nothing) Then
        mvarValveKvRating = New Dx.VeltaLiaDxDouble()
      End If
      Return mvarValveKvRating
    End Get
  End Property

  Private mvarValveMaxGpm As Dx.VeltaLiaDxDouble
  Public ReadOnly Property ValveMaxGpm() As Dx.VeltaLiaDxDouble
    Get
      If (mvarValveMaxGpm Is Nothing) Then
        mvarValveMaxGpm = New Dx.VeltaLiaDxDouble()
      End If
      Return mvarValveMaxGpm
    End Get
  End Property

  Private mvarValveMinFluidTempF As Dx.VeltaLiaDxDouble
  Public ReadOnly Property ValveMinFluidTempF() As Dx.VeltaLiaDxDouble
    Get
      If (mvarValveMinFluidTempF Is Nothing) Then
        mvarValveMinFluidTempF = New Dx.VeltaLiaDxDouble()
      End If
      Return mvarValveMinFluidTempF
    End Get
  End Property

  Private mvarValveMaxFluidTempF As Dx.VeltaLiaDxDouble
  Public ReadOnly Property ValveMaxFluidTempF() As Dx.VeltaLiaDxDouble
    Get
      If (mvarValveMaxFluidTempF Is Nothing) Then
        mvarValveMaxFluidTempF = New Dx.VeltaLiaDxDouble()
      End If
      Return mvarValveMaxFluidTempF
    End Get
  End Property

  Private mvarValveMaxDiffPressure As Dx.VeltaLiaDxDouble
  Public ReadOnly Property ValveMaxDiffPressure() As Dx.VeltaLiaDxDouble
    Get
      If (mvarValveMaxDiffPressure Is Nothing) Then
        mvarValveMaxDiffPressure = New Dx.VeltaLiaDxDouble()
      End If
      Return mvarValveMaxDiffPressure
    End Get
  End Property

  ''' <summary>
  ''' The only string holder among the valve-specific columns; it holds the image file name as text.
  ''' </summary>
  Private mvarValveImageFileName As Dx.VeltaLiaDxString
  Public ReadOnly Property ValveImageFileName() As Dx.VeltaLiaDxString
    Get
      If (mvarValveImageFileName Is Nothing) Then
        mvarValveImageFileName = New Dx.VeltaLiaDxString()
      End If
      Return mvarValveImageFileName
    End Get
  End Property

  Private mvarValveActualPressureDrop As Dx.VeltaLiaDxDouble
  Public ReadOnly Property ValveActualPressureDrop() As Dx.VeltaLiaDxDouble
    Get
      If (mvarValveActualPressureDrop Is Nothing) Then
        mvarValveActualPressureDrop = New Dx.VeltaLiaDxDouble()
      End If
      Return mvarValveActualPressureDrop
    End Get
  End Property

  ''' <summary>
  ''' The three name properties below return fixed strings on every call: a display caption, a
  ''' dotted class-name string and the database table name.
  ''' </summary>
  Public Overrides ReadOnly Property PzTableDisplayName() As String
    Get
      Return "Valve Bodies"
    End Get
  End Property

  Public Overrides ReadOnly Property PzTableQlibClassName() As String
    Get
      Return "Database.Part.ValveBody"
    End Get
  End Property

  Public Overrides ReadOnly Property PzDatabaseTableName() As String
    Get
      ' Shares the "Pz_Parts_" prefix with the valve assemblies table.
      Return "Pz_Parts_ValveBodies"
    End Get
  End Property

End Class
