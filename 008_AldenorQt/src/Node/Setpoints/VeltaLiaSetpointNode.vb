' Represents one setpoint as a graph node. It reads a database row into typed property wrappers,
' settles the setpoint's data type, and exposes names, value views and generated XML handles for
' building Niagara output. LoadFromDataRow drives loading: the base class reads the row first,
' then the setpoint-specific columns fill gaps in a fixed order, because the default name and the
' data type are both derived from SetpointType and the Gcm block fields. A class-wide property
' definition list is built once; it maps properties to database columns and redirects the base
' Name property to the SetpointName column. The PmGen fields are not assigned anywhere in this
' class; they hold generation results that the link, XML and report helpers read back.
Imports System.Xml
Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Types
Imports Aldenor.Qt.Compiler
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.UI.PropertyTabs

Namespace Node.Setpoints

Public Class VeltaLiaSetpointNode
    Inherits VeltaLiaGraphNode
    ''' <summary>
    ''' Shared, so one definition list serves every instance of this class; NodePropertyDefinitions
    ''' builds it lazily on first access.
    ''' </summary>
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList
    '
    ' PmGen
    '
    Public Gcm As VeltaLiaGcmDeviceNode

    Private mvarPmAsdBlock As VeltaLiaAsdBlockNode
    ''' <summary>
    ''' Either this element or PmGenXmlDptUnc is read by PmGenUncLinkableSwidEx, and the APT one is
    ''' checked first; both stay Nothing until assigned from outside this class.
    ''' </summary>
    Public PmGenXmlAptUnc As XmlElement
    Public PmGenXmlDptUnc As XmlElement
    ''' <summary>
    ''' PmGenXmlSwSetpointEs returns this element for analog setpoints and the binary one below for
    ''' digital setpoints.
    ''' </summary>
    Public PmGenXmlSwAnalogSetpointEs As XmlElement
    Public PmGenXmlSwBinarySetpointEs As XmlElement
    Public PmGenXmlFlexAnalogUnc As XmlElement
    Public PmGenXmlFlexBooleanUnc As XmlElement
    Public PmGenXmlLogEs As XmlElement
    Public PmGenHyperlinkOnClickUrl As String
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so the report note getter returns text until
    ''' a caller assigns Nothing.
    ''' </summary>
    Private mvarPmGenSetpointReportNote As String = String.Empty
    ''' <summary>
    ''' Left at the enum's zero value until assigned, which keeps PmGenSetpointHasException False
    ''' because 0 is below its threshold.
    ''' </summary>
    Private mvarPmGenSetpointReportCode As VeltaLiaCompilerReportCodes.SetpointReportCode

    '
    ' Error detection
    '
    Private mvarErrorMessage As String

    ''' <summary>
    ''' LoadFromDataRow treats any parsed analog current value at or below this threshold as no
    ''' value. The threshold sits above NullAnalogValueInject, so a value equal to that constant is
    ''' caught, along with anything lower.
    ''' </summary>
    Public Const NullAnalogValueCompareLessThan As Double = -900000000.0#
    Public Const NullAnalogValueInject As Double = -999999999.0#

    Public Sub New()
        MyBase.New(Nothing)
    End Sub

    Public Sub New(ByVal qtProject As VeltaLiaProject)
        MyBase.New(qtProject)
    End Sub

    ''' <summary>
    ''' Loads straight from the row with no project. The error string that LoadFromDataRow returns
    ''' is not kept by this constructor.
    ''' </summary>
    Public Sub New(ByVal dr As System.Data.DataRow, ByVal pmcParams As VeltaLiaCompilerParameters)
        MyBase.New(Nothing)
        LoadFromDataRow(dr, pmcParams)
    End Sub

    ''' <summary>
    ''' Returns the base loader's error text, or String.Empty once the setpoint columns are read.
    ''' Data type problems found by DetermineDataType go to ErrorMessage, not to this return value.
    ''' </summary>
    Public Overloads Function LoadFromDataRow(ByVal dr As System.Data.DataRow, ByVal pmcParams As VeltaLiaCompilerParameters) As String

        Dim strError As String

        Dim strValue As String
        Dim strValueDigital As String
        Dim strDefault As String
        Dim strDefaultDigital As String

        ' Load from the database node definition
        strError = MyBase.LoadFromDataRow(dr)
        ' Stops before any setpoint column is read, so a failed base load leaves every
        ' setpoint-specific property untouched.
        If strError <> String.Empty Then Return strError

        '
        ' Parameters are stored directly in the dataprovider row
        '
        PmGenGenerateLog.Value = VeltaLiaDxTristateEnum.Parse(SwDataRow.GetStringValue(dr, "GenerateLog", "", ""))
        ' A blank column is passed straight to VeltaLiaDxTristateEnum.Parse, so a missing value takes
        ' whatever that parser returns for "".
        PmGenAllowUserSet.Value = VeltaLiaDxTristateEnum.Parse(SwDataRow.GetStringValue(dr, "AllowUserSet", "", ""))
        ' The three tristate flags are always overwritten from the row, unlike the gap-filling
        ' assignments below.
        PmGenAllowUserOverride.Value = VeltaLiaDxTristateEnum.Parse(SwDataRow.GetStringValue(dr, "AllowUserOverride", "", ""))

        ' DeviceName, SetpointType and the name are filled from the row only when they are still
        ' blank or Unknown after the base load, so a value already set takes precedence.
        If DeviceName.Value = String.Empty Then DeviceName.Value = SwDataRow.GetStringValue(dr, "GcmName", "", "")
        If SetpointType.Value = VeltaLiaSetpointType.Unknown Then SetpointType.Value = ParseSetpointType(SwDataRow.GetStringValue(dr, "SetpointType", "", ""))
        ' Must follow the SetpointType assignment, because DefaultSetpointName picks its format
        ' from SetpointType. It returns String.Empty for non-Gcm types, which leaves the name
        ' blank.
        If SetpointName = String.Empty Then SetpointName = DefaultSetpointName()

        ' Setpoints that don't have a DataType assigned need it determined here, before the
        ' value blocks below read the row by type
        If DataType.Value = VeltaLiaEngineeringPointDataType.Unknown Then DetermineDataType(dr)

        ' Multistate and Indeterminate setpoints match neither case here, so their CurrentValue
        ' keeps whatever value it already had.
        Select Case DataType.Value
            Case VeltaLiaEngineeringPointDataType.Analog
                ' A pointer column entry wins over any literal value and is stored unchanged as
                ' the current value.
                strValue = SwDataRow.GetStringValue(dr, "CurrentValuePointer", "", "")
                If strValue <> String.Empty Then
                    CurrentValue.Value = strValue
                Else
                    If SwDataRow.ColumnExists(dr, "CurrentValueAnalog") Then
                        CurrentValue.Value = SwDataRow.GetStringValue(dr, "CurrentValueAnalog", "", "")
                        If CurrentValue.Value <> String.Empty Then
                            ' Example: a column value of "-999999999" parses at or below
                            ' -900000000, so the value is cleared and CurrentValueIsEmpty is set;
                            ' "72.5" stays as is.
                            If SwDouble.Parse(CurrentValue.Value, 0) <= NullAnalogValueCompareLessThan Then
                                CurrentValue.Value = String.Empty
                                CurrentValueIsEmpty.Value = True
                            End If
                            ' Skips the "0" fallback below. Without it, an analog value just
                            ' cleared as null would be replaced by "0" and lose its empty meaning.
                            Exit Select
                        End If
                    End If
                    ' Reached when the analog column is absent or blank, so such a setpoint gets
                    ' "0" unless a value was already set.
                    If CurrentValue.Value = String.Empty Then CurrentValue.Value = "0"
                End If

            Case VeltaLiaEngineeringPointDataType.Digital
                strValueDigital = SwDataRow.GetStringValue(dr, "CurrentValuePointer", "", "")
                If strValueDigital <> String.Empty Then
                    CurrentValue.Value = strValueDigital
                Else
                    If SwDataRow.ColumnExists(dr, "CurrentValueDigital") Then
                        CurrentValue.Value = SwDataRow.GetStringValue(dr, "CurrentValueDigital", "", "")
                        ' The empty Then branch keeps a real digital value. A blank value, or one
                        ' that ValueIsEmpty flags, falls to Else, which clears it and sets
                        ' CurrentValueIsEmpty.
                        If CurrentValue.Value <> String.Empty AndAlso Not VeltaLiaAsdBlockAttributeNode.ValueIsEmpty(CurrentValue.Value) Then
                        Else
                            CurrentValue.Value = String.Empty
                            CurrentValueIsEmpty.Value = True
                        End If
                    Else
                        ' Only when the digital column is missing does a blank value become "OFF".
                        ' A present but blank column yields an empty value with the flag set
                        ' instead, which differs from the analog case.
                        If CurrentValue.Value = String.Empty Then CurrentValue.Value = "OFF"
                    End If
                End If

        End Select

        ' Default values use the same pointer-first rule as current values, but with no fallback,
        ' so a missing or blank column leaves DefaultValue unchanged.
        Select Case DataType.Value
            Case VeltaLiaEngineeringPointDataType.Analog
                strDefault = SwDataRow.GetStringValue(dr, "DefaultValuePointer", "", "")
                If strDefault <> String.Empty Then
                    DefaultValue.Value = strDefault
                Else
                    If SwDataRow.ColumnExists(dr, "DefaultValueAnalog") Then
                        DefaultValue.Value = SwDataRow.GetStringValue(dr, "DefaultValueAnalog", "", "")
                    End If
                End If

            Case VeltaLiaEngineeringPointDataType.Digital
                strDefaultDigital = SwDataRow.GetStringValue(dr, "DefaultValuePointer", "", "")
                If strDefaultDigital <> String.Empty Then
                    DefaultValue.Value = strDefaultDigital
                Else
                    If SwDataRow.ColumnExists(dr, "DefaultValueDigital") Then
                        DefaultValue.Value = SwDataRow.GetStringValue(dr, "DefaultValueDigital", "", "")
                    End If
                End If
        End Select

        ' Override limits are read only for analog setpoints; a blank cell reads as 0 through the
        ' GetDoubleValue defaults.
        If DataType.Value = VeltaLiaEngineeringPointDataType.Analog Then
            If SwDataRow.ColumnExists(dr, "MinOverrideValue") Then MinOverrideValue.Value = SwDataRow.GetDoubleValue(dr, "MinOverrideValue", 0, 0)
            If SwDataRow.ColumnExists(dr, "MaxOverrideValue") Then MaxOverrideValue.Value = SwDataRow.GetDoubleValue(dr, "MaxOverrideValue", 0, 0)
        End If

        Return String.Empty

    End Function

    Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
        Get
            ' The list is filled on first read and reused afterwards. It is not rebuilt if
            ' InitializePropertyDefinitions changes later.
            If mvarNodePropertyDefinitions Is Nothing Then
                mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList
                InitializePropertyDefinitions(mvarNodePropertyDefinitions)
            End If
            Return mvarNodePropertyDefinitions
        End Get
    End Property

    ''' <summary>
    ''' The base call must come first, because the Name definition adjusted at the end of this
    ''' method is added there.
    ''' </summary>
    Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
        Dim pd As VeltaLiaNodePropertyDefinition

        MyBase.InitializePropertyDefinitions(listDefinitions)
        With listDefinitions
            .AddPropertyDefinition("SetpointType", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
            .AddPropertyDefinition("SetpointLabel", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
            .AddPropertyDefinition("DataType", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
            ' The fourth argument carries the row column name where it differs from the property
            ' name, matching the GenerateLog, AllowUserSet and AllowUserOverride columns that
            ' LoadFromDataRow reads.
            .AddPropertyDefinition("PmGenGenerate", "", VeltaLiaNodePropertyFlags.InDatabase, "GenerateSetpoint", "", "")
            .AddPropertyDefinition("PmGenDisplayOrder", "", VeltaLiaNodePropertyFlags.InDatabase, "DisplayOrder", "", "")
            .AddPropertyDefinition("DeviceName", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")

            ' New meanings for existing fields in database table: DpcGain is now GcmBlockType, DpcIntegralTime is now GcmBlockName, DpcDerivativeTime is now GcmAttributeName
            .AddPropertyDefinition("GcmBlockType", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
            .AddPropertyDefinition("GcmBlockName", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
            .AddPropertyDefinition("GcmAttributeName", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")

            .AddPropertyDefinition("DefaultValue", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
            .AddPropertyDefinition("CurrentValue", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
            .AddPropertyDefinition("CurrentValueIsEmpty", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
            .AddPropertyDefinition("UnitsIndex", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
            .AddPropertyDefinition("Precision", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
            .AddPropertyDefinition("ActiveText", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
            .AddPropertyDefinition("InactiveText", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
            .AddPropertyDefinition("MinOverrideValue", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
            .AddPropertyDefinition("MaxOverrideValue", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
            .AddPropertyDefinition("PmGenGenerateLog", "", VeltaLiaNodePropertyFlags.InDatabase, "GenerateLog", "", "")
            .AddPropertyDefinition("PmGenAllowUserSet", "", VeltaLiaNodePropertyFlags.InDatabase, "AllowUserSet", "", "")
            .AddPropertyDefinition("PmGenAllowUserOverride", "", VeltaLiaNodePropertyFlags.InDatabase, "AllowUserOverride", "", "")

            ' Setpoint name is from the database table, not like other nodes.
            ' The base class InitializePropertyDefinitions sets up the "Name" property,
            ' so here the "Name" property is changed to our desired field name and to our desired captions.
            pd = .FindByPropertyName("Name")
            ' Relies on the base class having defined "Name"; if it were absent, pd would be
            ' Nothing and these assignments would fail.
            With pd
                .LoadFromDatabase = True
                .DatabaseFieldName = "SetpointName"
                .ColumnHeading = "Setpoint Name"
                .PropertyLabel = "Setpoint Name"
            End With
        End With
    End Sub

    ''' <summary>
    ''' Adds the setpoint properties defined above, all under Details, after the base class has
    ''' populated the tab.
    ''' </summary>
    Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As VeltaLiaPropertyTabPageAutoGenerated)
        MyBase.PopulateAutoGenerateTab(tabAutoGenerate)
        '
        ' Add setpoint-specific properties to the Details section
        '
        With tabAutoGenerate
            .AddProperty(NodeProperties("SetpointType"), "Details")
            .AddProperty(NodeProperties("SetpointLabel"), "Details")
            .AddProperty(NodeProperties("DataType"), "Details")
            .AddProperty(NodeProperties("DeviceName"), "Details")
            .AddProperty(NodeProperties("GcmBlockType"), "Details")
            .AddProperty(NodeProperties("GcmBlockName"), "Details")
            .AddProperty(NodeProperties("GcmAttributeName"), "Details")
            .AddProperty(NodeProperties("DefaultValue"), "Details")
            .AddProperty(NodeProperties("CurrentValue"), "Details")
            .AddProperty(NodeProperties("CurrentValueIsEmpty"), "Details")
            .AddProperty(NodeProperties("UnitsIndex"), "Details")
            .AddProperty(NodeProperties("Precision"), "Details")
            .AddProperty(NodeProperties("ActiveText"), "Details")
            .AddProperty(NodeProperties("InactiveText"), "Details")
            .AddProperty(NodeProperties("MinOverrideValue"), "Details")
            .AddProperty(NodeProperties("MaxOverrideValue"), "Details")

            .AddProperty(NodeProperties("PmGenGenerate"), "Details")
            .AddProperty(NodeProperties("PmGenDisplayOrder"), "Details")
            .AddProperty(NodeProperties("PmGenGenerateLog"), "Details")
            .AddProperty(NodeProperties("PmGenAllowUserSet"), "Details")
            .AddProperty(NodeProperties("PmGenAllowUserOverride"), "Details")
        End With
    End Sub

    Private mvarSetpointType As VeltaLiaDxSetpointType
    ''' <summary>
    ''' Each wrapper property below follows the same pattern: the backing field is created on first
    ''' read, so the getter never returns Nothing and callers can set .Value directly.
    ''' </summary>
    Public ReadOnly Property SetpointType() As VeltaLiaDxSetpointType
        Get
            If mvarSetpointType Is Nothing Then mvarSetpointType = New VeltaLiaDxSetpointType
            Return mvarSetpointType
        End Get
    End Property

    Private mvarSetpointLabel As VeltaLiaDxString
    Public ReadOnly Property SetpointLabel() As VeltaLiaDxString
        Get
            If mvarSetpointLabel Is Nothing Then mvarSetpointLabel = New VeltaLiaDxString
            Return mvarSetpointLabel
        End Get
    End Property

    Private mvarDataType As VeltaLiaDxEngineeringPointDataType
    Public ReadOnly Property DataType() As VeltaLiaDxEngineeringPointDataType
        Get
            If mvarDataType Is Nothing Then mvarDataType = New VeltaLiaDxEngineeringPointDataType
            Return mvarDataType
        End Get
    End Property

    ' Post Master Compiler Extensions
    Private mvarPmGenGenerate As VeltaLiaDxBoolean
    Public ReadOnly Property PmGenGenerate() As VeltaLiaDxBoolean
        Get
            If mvarPmGenGenerate Is Nothing Then mvarPmGenGenerate = New VeltaLiaDxBoolean
            Return mvarPmGenGenerate
        End Get
    End Property

    Private mvarPmGenDisplayOrder As VeltaLiaDxInteger
    Public ReadOnly Property PmGenDisplayOrder() As VeltaLiaDxInteger
        Get
            If mvarPmGenDisplayOrder Is Nothing Then mvarPmGenDisplayOrder = New VeltaLiaDxInteger
            Return mvarPmGenDisplayOrder
        End Get
    End Property

    Private mvarDeviceName As VeltaLiaDxString
    Public ReadOnly Property DeviceName() As VeltaLiaDxString
        Get
            If mvarDeviceName Is Nothing Then mvarDeviceName = New VeltaLiaDxString
            Return mvarDeviceName
        End Get
    End Property

    ' New meanings for existing fields in database table: DpcGain is now GcmBlockType, DpcIntegralTime is now GcmBlockName, DpcDerivativeTime is now GcmAttributeName
    Private mvarGcmBlockType As VeltaLiaDxString
    Public ReadOnly Property GcmBlockType() As VeltaLiaDxString
        Get
            If mvarGcmBlockType Is Nothing Then mvarGcmBlockType = New VeltaLiaDxString
            Return mvarGcmBlockType
        End Get
    End Property

    Private mvarGcmBlockName As VeltaLiaDxString
    Public ReadOnly Property GcmBlockName() As VeltaLiaDxString
        Get
            If mvarGcmBlockName Is Nothing Then mvarGcmBlockName = New VeltaLiaDxString
            Return mvarGcmBlockName
        End Get
    End Property

    Private mvarGcmAttributeName As VeltaLiaDxString
    Public ReadOnly Property GcmAttributeName() As VeltaLiaDxString
        Get
            If mvarGcmAttributeName Is Nothing Then mvarGcmAttributeName = New VeltaLiaDxString
            Return mvarGcmAttributeName
        End Get
    End Property

    Private mvarDefaultValue As VeltaLiaDxString
    Public ReadOnly Property DefaultValue() As VeltaLiaDxString
        Get
            If mvarDefaultValue Is Nothing Then mvarDefaultValue = New VeltaLiaDxString
            Return mvarDefaultValue
        End Get
    End Property

    Private mvarCurrentValue As VeltaLiaDxString
    Public ReadOnly Property CurrentValue() As VeltaLiaDxString
        Get
            If mvarCurrentValue Is Nothing Then mvarCurrentValue = New VeltaLiaDxString
            Return mvarCurrentValue
        End Get
    End Property

    Private mvarCurrentValueIsEmpty As VeltaLiaDxBoolean
    Public ReadOnly Property CurrentValueIsEmpty() As VeltaLiaDxBoolean
        Get
            If mvarCurrentValueIsEmpty Is Nothing Then mvarCurrentValueIsEmpty = New VeltaLiaDxBoolean
            Return mvarCurrentValueIsEmpty
        End Get
    End Property

    Private mvarUnitsIndex As VeltaLiaDxInteger
    Public ReadOnly Property UnitsIndex() As VeltaLiaDxInteger
        Get
            If mvarUnitsIndex Is Nothing Then mvarUnitsIndex = New VeltaLiaDxInteger
            Return mvarUnitsIndex
        End Get
    End Property

    Private mvarPrecision As VeltaLiaDxInteger
    Public ReadOnly Property Precision() As VeltaLiaDxInteger
        Get
            If mvarPrecision Is Nothing Then mvarPrecision = New VeltaLiaDxInteger
            Return mvarPrecision
        End Get
    End Property

    Private mvarActiveText As VeltaLiaDxString
    Public ReadOnly Property ActiveText() As VeltaLiaDxString
        Get
            If mvarActiveText Is Nothing Then mvarActiveText = New VeltaLiaDxString
            Return mvarActiveText
        End Get
    End Property

    Private mvarInactiveText As VeltaLiaDxString
    Public ReadOnly Property InactiveText() As VeltaLiaDxString
        Get
            If mvarInactiveText Is Nothing Then mvarInactiveText = New VeltaLiaDxString
            Return mvarInactiveText
        End Get
    End Property

    Private mvarMinOverrideValue As VeltaLiaDxDouble
    Public ReadOnly Property MinOverrideValue() As VeltaLiaDxDouble
        Get
            If mvarMinOverrideValue Is Nothing Then mvarMinOverrideValue = New VeltaLiaDxDouble
            Return mvarMinOverrideValue
        End Get
    End Property

    Private mvarMaxOverrideValue As VeltaLiaDxDouble
    Public ReadOnly Property MaxOverrideValue() As VeltaLiaDxDouble
        Get
            If mvarMaxOverrideValue Is Nothing Then mvarMaxOverrideValue = New VeltaLiaDxDouble
            Return mvarMaxOverrideValue
        End Get
    End Property

    Private mvarPmGenGenerateLog As VeltaLiaDxTristateEnum
    Public ReadOnly Property PmGenGenerateLog() As VeltaLiaDxTristateEnum
        Get
            If mvarPmGenGenerateLog Is Nothing Then mvarPmGenGenerateLog = New VeltaLiaDxTristateEnum
            Return mvarPmGenGenerateLog
        End Get
    End Property

    Private mvarPmGenAllowUserSet As VeltaLiaDxTristateEnum
    Public ReadOnly Property PmGenAllowUserSet() As VeltaLiaDxTristateEnum
        Get
            If mvarPmGenAllowUserSet Is Nothing Then mvarPmGenAllowUserSet = New VeltaLiaDxTristateEnum
            Return mvarPmGenAllowUserSet
        End Get
    End Property

    Private mvarPmGenAllowUserOverride As VeltaLiaDxTristateEnum
    Public ReadOnly Property PmGenAllowUserOverride() As VeltaLiaDxTristateEnum
        Get
            If mvarPmGenAllowUserOverride Is Nothing Then mvarPmGenAllowUserOverride = New VeltaLiaDxTristateEnum
            Return mvarPmGenAllowUserOverride
        End Get
    End Property

    ''' <summary>
    ''' SetpointName is an alias for the base Name property, which InitializePropertyDefinitions
    ''' maps to the SetpointName column.
    ''' </summary>
    Public Property SetpointName() As String
        Get
            Return Name.Value
        End Get
        Set(ByVal Value As String)
            Name.Value = Value
        End Set
    End Property

    ''' <summary>
    ''' For Gcm setpoints the device name doubles as the Gcm name; DisplayName relies on this.
    ''' </summary>
    Public ReadOnly Property GcmName() As String
        Get
            Return DeviceName.Value
        End Get
    End Property

    ''' <summary>
    ''' Holds only the last message written, mostly by DetermineDataType; a successful type decision
    ''' does not clear an earlier message.
    ''' </summary>
    Public Property ErrorMessage() As String
        Get
            Return mvarErrorMessage
        End Get
        Set(ByVal Value As String)
            mvarErrorMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' An index of 0, which is also the value of an unset UnitsIndex, is replaced by
    ''' UNITS_TEMP_DEGREES_F before the table lookup; any other index is looked up as given.
    ''' </summary>
    Public Function GetUnits(ByVal unitsTable As VeltaLiaEngineeringUnitsTable) As VeltaLiaEngineeringUnitsTableEntry
        Dim nEngUnitsId As Integer

        nEngUnitsId = UnitsIndex.Value
        Select Case nEngUnitsId
            Case 0 : nEngUnitsId = VeltaLiaEngineeringUnitsTableEntry.UNITS_TEMP_DEGREES_F
        End Select
        GetUnits = unitsTable.FindByIndex(nEngUnitsId)
    End Function

    ''' <summary>
    ''' Example: a GcmSetpoint with block type "APT" and block name "SP1" passes "APT_SP1" to
    ''' CleanNodeName with the "X_" argument. The override and parameter types add "_" and the
    ''' attribute name.
    ''' </summary>
    Public Function DefaultSetpointName() As String
        Select Case SetpointType.Value
            Case VeltaLiaSetpointType.GcmSetpoint
                Return VeltaLiaNiagaraXmlFile.Node.CleanNodeName(GcmBlockType.Value & "_" & GcmBlockName.Value, "X_")

            Case VeltaLiaSetpointType.GcmInputOverride, VeltaLiaSetpointType.GcmOutputOverride, VeltaLiaSetpointType.GcmParameter
                Return VeltaLiaNiagaraXmlFile.Node.CleanNodeName(GcmBlockType.Value & "_" & GcmBlockName.Value & "_" & GcmAttributeName.Value, "X_")
            Case Else
                Return String.Empty
        End Select
    End Function


    ''' <summary>
    ''' The value views below all read the same stored CurrentValue or DefaultValue text, so the
    ''' numeric and boolean forms are only meaningful when that text is not a pointer.
    ''' </summary>
    Public ReadOnly Property CurrentValueDouble() As Double
        Get
            Return SwDouble.Parse(CurrentValue.Value, 0)
        End Get
    End Property

    Public ReadOnly Property CurrentValueBoolean() As Boolean
        Get
            Return SwBoolean.Parse(CurrentValue.Value)
        End Get
    End Property

    Public ReadOnly Property CurrentValueIsPointer() As Boolean
        Get
            ' The pointer test uses the Gcm block format whatever the setpoint type is.
            Return VeltaLiaAsdBlockAttributeNode.ValueIsPointer(CurrentValue.Value, VeltaLiaAsdBlockFormat.Gcm)
        End Get
    End Property

    Public ReadOnly Property CurrentValueString() As String
        Get
            Return CurrentValue.Value
        End Get
    End Property

    Public ReadOnly Property DefaultValueDouble() As Double
        Get
            Return SwDouble.Parse(DefaultValue.Value, 0)
        End Get
    End Property

    Public ReadOnly Property DefaultValueBoolean() As Boolean
        Get
            Return SwBoolean.Parse(DefaultValue.Value)
        End Get
    End Property

    Public ReadOnly Property DefaultValueString() As String
        Get
            Return DefaultValue.Value
        End Get
    End Property

    ''' <summary>
    ''' Example: device "GCM1", block type "APT", block name "SP1" gives "GCM1:APT:SP1". UNC logic
    ''' setpoints are joined with a dot instead of a colon.
    ''' </summary>
    Public Function DisplayName() As String
        Select Case SetpointType.Value
            Case VeltaLiaSetpointType.GcmSetpoint
                Return GcmName & ":" & GcmBlockType.Value & ":" & GcmBlockName.Value
            Case VeltaLiaSetpointType.GcmInputOverride, VeltaLiaSetpointType.GcmOutputOverride, VeltaLiaSetpointType.GcmParameter
                Return GcmName & ":" & GcmBlockType.Value & ":" & GcmBlockName.Value & ":" & GcmAttributeName.Value
            Case VeltaLiaSetpointType.UncLogicSetpoint
                Return DeviceName.Value & "." & SetpointName
            Case VeltaLiaSetpointType.AsdDeviceSetpoint
                Return SetpointName
            Case Else
                Return "(Unknown Setpoint Type)"
        End Select
    End Function

    ''' <summary>
    ''' A non-blank SetpointName always wins and becomes "SP_" plus the name, cleaned. The
    ''' type-based cases apply only when the name is blank.
    ''' </summary>
    Public Function NiagaraName() As String
        Dim strProposedName As String
        If SetpointName <> String.Empty Then
            strProposedName = VeltaLiaNiagaraXmlFile.Node.CleanNodeName("SP_" & SetpointName, "X_")
        Else
            Select Case SetpointType.Value
                Case VeltaLiaSetpointType.GcmSetpoint
                    strProposedName = VeltaLiaNiagaraXmlFile.Node.CleanNodeName("SP_" & GcmBlockType.Value & "_" & GcmBlockName.Value, "X_")
                Case VeltaLiaSetpointType.GcmInputOverride, VeltaLiaSetpointType.GcmOutputOverride, VeltaLiaSetpointType.GcmParameter
                    strProposedName = VeltaLiaNiagaraXmlFile.Node.CleanNodeName("SP_" & GcmBlockType.Value & "_" & GcmBlockName.Value & "_" & GcmAttributeName.Value, "X_")

                ' SetpointName is blank on this branch, so both this case and the ASD case pass
                ' just "SP_" to CleanNodeName.
                Case VeltaLiaSetpointType.UncLogicSetpoint
                    strProposedName = VeltaLiaNiagaraXmlFile.Node.CleanNodeName("SP_" & SetpointName, "X_")
                Case VeltaLiaSetpointType.AsdDeviceSetpoint
                    strProposedName = VeltaLiaNiagaraXmlFile.Node.CleanNodeName("SP_" & SetpointName, "X_")
                Case Else
                    ' An unknown setpoint type calls Debugger.Break and then yields an empty name.
                    System.Diagnostics.Debugger.Break()
                    strProposedName = String.Empty
            End Select
        End If
        Return strProposedName
    End Function

    ''' <summary>
    ''' Does nothing once a data type is known, so calling it again never overrides an earlier
    ''' decision, including Indeterminate.
    ''' </summary>
    Public Sub DetermineDataType(ByVal dr As DataRow)
        Dim strDataType As String
        Dim strNormalizedDataType As String

        If DataType.Value <> VeltaLiaEngineeringPointDataType.Unknown Then Exit Sub

        If Not dr Is Nothing Then
            strDataType = SwDataRow.GetStringValue(dr, "DataType", "", "")
            ' The DataType column aliases are compared case-insensitively; for example "analog",
            ' "A" and "ANALOG" all give Analog.
            strNormalizedDataType = strDataType.ToUpper

            '
            ' Test for analog aliases
            '
            If strNormalizedDataType = "A" OrElse strNormalizedDataType = "ANALOG" Then
                DataType.Value = VeltaLiaEngineeringPointDataType.Analog
                Exit Sub
            End If
            If strNormalizedDataType = "B" OrElse strNormalizedDataType = "BINARY" OrElse strNormalizedDataType = "D" OrElse strNormalizedDataType = "DIGITAL" Then
                DataType.Value = VeltaLiaEngineeringPointDataType.Digital
                Exit Sub
            End If
            If strNormalizedDataType = "M" OrElse strNormalizedDataType = "MULTISTATE" Then
                DataType.Value = VeltaLiaEngineeringPointDataType.Multistate
                Exit Sub
            End If
            ' An unrecognised non-blank value is final: it marks the type Indeterminate and skips
            ' the setpoint-type fallback below. Only a blank column, or a Nothing row, reaches
            ' that fallback.
            If strNormalizedDataType <> "" Then
                DataType.Value = VeltaLiaEngineeringPointDataType.Indeterminate
                ErrorMessage = "Invalid DataType for setpoint '" & SetpointName & "': " & strDataType & "'"

                Exit Sub
            End If
        End If

        ' DataType not supplied.  For Gcm setpoints, get it from the GcmBlockType field.  For override setpoints, get it from the GcmAttributeName field.
        Select Case SetpointType.Value
            Case VeltaLiaSetpointType.GcmSetpoint
                ' This block-type match is case-sensitive, unlike the column aliases above, so
                ' "apt" lands in Case Else.
                Select Case GcmBlockType.Value
                    Case "APT"
                        DataType.Value = VeltaLiaEngineeringPointDataType.Analog
                    Case "DPT"
                        DataType.Value = VeltaLiaEngineeringPointDataType.Digital

                    Case Else
                        ErrorMessage = "GcmSetpoint Type must be an APT or DPT block (found '" & GcmBlockType.Value & "')"
                        DataType.Value = VeltaLiaEngineeringPointDataType.Indeterminate
                End Select

            Case VeltaLiaSetpointType.GcmInputOverride
                ' Only the first letter of the attribute name counts. For example "AI3" gives
                ' Analog and "DO1" gives Digital; any other first letter gives Indeterminate with
                ' an error.
                Select Case SwString.StrLeft(GcmAttributeName.Value, 1).ToUpper
                    Case "A" : DataType.Value = VeltaLiaEngineeringPointDataType.Analog
                    Case "D" : DataType.Value = VeltaLiaEngineeringPointDataType.Digital
                    Case Else
                        ErrorMessage = "The DataType for GcmInputOverride setpoint '" & SetpointName & "' was not valid"
                        DataType.Value = VeltaLiaEngineeringPointDataType.Indeterminate
                End Select
            Case VeltaLiaSetpointType.GcmOutputOverride
                Select Case SwString.StrLeft(GcmAttributeName.Value, 1).ToUpper
                    Case "A" : DataType.Value = VeltaLiaEngineeringPointDataType.Analog
                    Case "D" : DataType.Value = VeltaLiaEngineeringPointDataType.Digital
                    Case Else
                        ErrorMessage = "The DataType for GcmOutputOverride setpoint '" & SetpointName & "' was not valid"
                        DataType.Value = VeltaLiaEngineeringPointDataType.Indeterminate
                End Select
            ' UNC logic, ASD device and Gcm parameter setpoints without an explicit DataType
            ' column all end here as Indeterminate.
            Case Else
                ErrorMessage = "The DataType for setpoint '" & SetpointName & "' was not valid"
                DataType.Value = VeltaLiaEngineeringPointDataType.Indeterminate
        End Select
    End Sub

    ''' <summary>
    ''' Chooses between the analog and binary XML elements by data type; other types call
    ''' Debugger.Break and return Nothing.
    ''' </summary>
    Public Function PmGenXmlSwSetpointEs() As XmlElement
        Select Case DataType.Value
            Case VeltaLiaEngineeringPointDataType.Analog
                Return PmGenXmlSwAnalogSetpointEs
            Case VeltaLiaEngineeringPointDataType.Digital
                Return PmGenXmlSwBinarySetpointEs
            Case Else
                System.Diagnostics.Debugger.Break()
                Return Nothing
        End Select
    End Function

    Public Function FormatDescription(ByVal unitsTable As VeltaLiaEngineeringUnitsTable) As String
        Select Case DataType.Value
            ' Example: a Precision value of 2 gives the units table's Niagara enum text followed
            ' by " (2)". Digital setpoints show the active and inactive texts separated by " / ".
            Case VeltaLiaEngineeringPointDataType.Analog : Return GetUnits(unitsTable).NiagaraEngUnitsEnum & " (" & Precision.Value & ")"
            Case VeltaLiaEngineeringPointDataType.Digital : Return ActiveText.Value & " / " & InactiveText.Value
            Case Else
                Return "Unknown setpoint data type"
        End Select
    End Function

    Public Function ParseSetpointType(ByVal strSetpointType As String) As VeltaLiaSetpointType
        ' Matching is case-insensitive and accepts a short and a long form for most types. A blank
        ' or unrecognised string gives Unknown, which later leaves DefaultSetpointName blank.
        Select Case strSetpointType.ToUpper
            Case "GCM", "GCMSETPOINT" : Return VeltaLiaSetpointType.GcmSetpoint
            Case "GCMINPUTOVERRIDE" : Return VeltaLiaSetpointType.GcmInputOverride
            Case "GCMOUTPUTOVERRIDE" : Return VeltaLiaSetpointType.GcmOutputOverride
            Case "ASDDEVICE", "ASDDEVICESETPOINT" : Return VeltaLiaSetpointType.AsdDeviceSetpoint
            Case "UNCLOGIC", "UNCLOGICSETPOINT" : Return VeltaLiaSetpointType.UncLogicSetpoint
            Case "GCMPARAMETER", "GCMPARAMETERSETPOINT" : Return VeltaLiaSetpointType.GcmParameter
            Case Else
                Return VeltaLiaSetpointType.Unknown
        End Select
    End Function

    ''' <summary>
    ''' On success, returns the SWID of the APT element with ".AV", or else of the DPT element with
    ''' ".DV", and leaves strError as it was. strError is set only when neither element exists.
    ''' </summary>
    Public Function PmGenUncLinkableSwidEx(ByRef strError As String) As String
        Select Case SetpointType.Value
            Case VeltaLiaSetpointType.GcmParameter
                ' Gcm parameter setpoints call Debugger.Break and fall through to the final empty
                ' return without setting strError.
                System.Diagnostics.Debugger.Break()
            Case Else
                If Not PmGenXmlAptUnc Is Nothing Then
                    Return VeltaLiaNiagaraXmlFile.Node.GetSwid(PmGenXmlAptUnc) & ".AV"
                End If
                If Not PmGenXmlDptUnc Is Nothing Then
                    Return VeltaLiaNiagaraXmlFile.Node.GetSwid(PmGenXmlDptUnc) & ".DV"
                End If
                strError = "Setpoint '" & SetpointName & "' was not generated and cannot be linked to"
                Return String.Empty
        End Select
        Return String.Empty
    End Function

    Public Function PmGenSetpointHasException() As Boolean
        ' Report codes are compared by numeric value: any code of 8000 or more counts as an
        ' exception.
        Return (CInt(PmGenSetpointReportCode) >= 8000)
    End Function

    Public Property PmGenSetpointReportNote() As String
        Get
            Return mvarPmGenSetpointReportNote
        End Get
        Set(ByVal Value As String)
            mvarPmGenSetpointReportNote = Value
        End Set
    End Property

    Public Property PmGenSetpointReportCode() As VeltaLiaCompilerReportCodes.SetpointReportCode
        Get
            Return mvarPmGenSetpointReportCode
        End Get
        Set(ByVal Value As VeltaLiaCompilerReportCodes.SetpointReportCode)
            mvarPmGenSetpointReportCode = Value
        End Set
    End Property
End Class
End Namespace
