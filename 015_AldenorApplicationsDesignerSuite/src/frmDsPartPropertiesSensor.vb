' Edits the properties of a sensor or transmitter part shape, then redraws the shape from those
' properties. Values come into the private fields either from the shape's User cells
' (LoadCustomPartPropertiesFromShape) or from a Parts_Sensors database row
' (PopulateCustomFieldsFromDatabasePart). Both paths then rebuild the signal-type list and refresh
' which relay and power controls are shown. SaveCustomPartPropertiesToShape writes the fields and
' checkbox states back to the cells, copies them into a new SensorTransmitterV4 and has it draw
' the shape. InitializeDerivedForm must run first, because it sets up the user controls and the
' relay combo items that the load path selects into.
#Region " Imports "

Option Explicit On
Option Strict On

#End Region

Public Class frmDsPartPropertiesSensor

#Region " Windows Form Designer generated code "

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region " Private Data Members "

    ''' <summary>
    ''' These four fields are reached only through the properties below, whose setters also update
    ''' the OK button and the resistor checkboxes.
    ''' </summary>
    Private mvarConfiguration As Integer
    Private mvarNumberOfTerminals As Integer
    Private mvarNumberOfIoPoints As Integer
    Private mvarMountingLocation As SensorTransmitterV4.MountingLocations

    ''' <summary>
    ''' IoType and IoContacts are used at indices 1 to 3, one per IO point; index 0 is never read or
    ''' written.
    ''' </summary>
    Private IoType(3) As String
    Private IoContacts(3) As Integer
    ''' <summary>
    ''' Terminal captions used at indices 1 to 20; index 0 stays unused, so the terminal number and
    ''' the array index are the same.
    ''' </summary>
    Private ShapeTermText(20) As String

    ''' <summary>
    ''' These flags decide which transmitter's signal-type flags feed the uctIoPoint signal-type
    ''' combo, and what SecondaryPointTypeList becomes.
    ''' </summary>
    Private HasTempSensor As Boolean
    Private HasTempTransmitter As Boolean
    Private HasRhTransmitter As Boolean
    Private HasOtherSensor As Boolean
    Private TempSensorIoType As Integer
    Private TempTransmitterSignalTypeFlags As Integer
    Private RhTransmitterSignalTypeFlags As Integer
    Private OtherSensorSignalTypeFlags As Integer
    ''' <summary>
    ''' A comma-separated list of point-type codes, rebuilt by UpdateTransmitterSignalTypeComboBox
    ''' in every branch, so any value loaded before that call is replaced.
    ''' </summary>
    Private SecondaryPointTypeList As String

    ''' <summary>
    ''' NumberOfRelays is carried between the shape cells and the database but is not read by any of
    ''' the show/hide logic here.
    ''' </summary>
    Private NumberOfRelays As Integer
    Private ShowCommunicationTerminals As Boolean
    Private ShowDifferentialTerminals As Boolean
    ''' <summary>
    ''' Used at indices 1 and 2.
    ''' </summary>
    Private DifferentialTerminalText(2) As String

#End Region

#Region " Properties "

    ''' <summary>
    ''' Setting a configuration also gates the OK button, so the dialog can't be confirmed until a
    ''' configuration greater than 0 has been loaded from the shape or the database.
    ''' </summary>
    Private Property Configuration() As Integer
        Get
            Return Me.mvarConfiguration
        End Get
        Set(ByVal value As Integer)
            Me.mvarConfiguration = value
            Me.btnOK.Enabled = (value > 0)
        End Set
    End Property

    Private Property NumberOfTerminals() As Integer
        Get
            Return Me.mvarNumberOfTerminals
        End Get
        Set(ByVal value As Integer)
            Me.mvarNumberOfTerminals = value
        End Set
    End Property

    ''' <summary>
    ''' The setter keeps the resistor checkboxes for points 2 and 3 visible only when that many IO
    ''' points exist.
    ''' </summary>
    Private Property NumberOfIoPoints() As Integer
        Get
            Return Me.mvarNumberOfIoPoints
        End Get
        Set(ByVal value As Integer)
            Me.mvarNumberOfIoPoints = value
            Me.ShowHideShowResistorCheckboxes(value)
        End Set
    End Property

    Private Property MountingLocation() As SensorTransmitterV4.MountingLocations
        Get
            Return Me.mvarMountingLocation
        End Get
        Set(ByVal value As SensorTransmitterV4.MountingLocations)
            Me.mvarMountingLocation = value
        End Set
    End Property

    ''' <summary>
    ''' The relay setting lives only in the combo boxes, not in a field; any index other than 1 or 2
    ''' makes the getter return the Integer default of 0 and the setter do nothing.
    ''' </summary>
    Private Property RelayConfiguration(ByVal intRelayIndex As Integer) As Integer
        Get
            Select Case intRelayIndex
                Case 1
                    Return Windows.Forms.SwComboBox.GetSelectedSwListBoxItemIntegerValue(Me.cbxRelayConfig1)
                Case 2
                    Return Windows.Forms.SwComboBox.GetSelectedSwListBoxItemIntegerValue(Me.cbxRelayConfig2)
            End Select
        End Get
        Set(ByVal value As Integer)
            ' The value is written as text so it can be matched against the "1" and "2" item
            ' values the combo holds.
            Select Case intRelayIndex
                Case 1
                    Windows.Forms.SwComboBox.SetValueText(Me.cbxRelayConfig1, value.ToString, False, "")
                Case 2
                    Windows.Forms.SwComboBox.SetValueText(Me.cbxRelayConfig2, value.ToString, False, "")
            End Select
        End Set
    End Property

#End Region 'Properties

#Region " Methods "

    ''' <summary>
    ''' Runs before any load: it disables OK until Configuration is set, and binds the IO point and
    ''' both power-connection controls to this form and shape.
    ''' </summary>
    Public Overrides Function InitializeDerivedForm() As String

        Me.TerminalsTabShow = True
        Me.btnOK.Enabled = False

        Me.uctIoPoint.Initialize(Me, MyBase.Shape, MyBase.DsGlobals)
        Me.uctIoPoint.PointType = "AI"

        Me.uctPowerConnections1.Initialize(Me, Shape, Me.DsGlobals, 1)
        Me.uctPowerConnections2.Initialize(Me, Shape, Me.DsGlobals, 2)

        ' Each relay combo gets items with empty captions and the values 1 and 2, so a stored
        ' relay setting can be selected before ShowHideRelayConfigurationControls swaps in
        ' captions taken from the terminals.
        Me.cbxRelayConfig1.Items.Add(New Windows.Forms.SwListBoxItem("", "1"))
        Me.cbxRelayConfig1.Items.Add(New Windows.Forms.SwListBoxItem("", "2"))

        Me.cbxRelayConfig2.Items.Add(New Windows.Forms.SwListBoxItem("", "1"))
        Me.cbxRelayConfig2.Items.Add(New Windows.Forms.SwListBoxItem("", "2"))

        Return String.Empty

    End Function

    ''' <summary>
    ''' The shape class name is not used; a sensor find form bound to the current shape is always
    ''' returned.
    ''' </summary>
    Public Overrides Function CreatePartFindForm( _
        ByVal strShapeClassName As String) As frmDsPartFind

        Dim frmDsPartFindSensor As New frmDsPartFindSensor()
        frmDsPartFindSensor.Shape = MyBase.Shape
        Return frmDsPartFindSensor

    End Function

    ''' <summary>
    ''' Reads every sensor User cell into the fields and checkboxes, then rebuilds dependent
    ''' controls. The order matters: the IO point control loads its own values before the
    ''' signal-type combo is rebuilt, and the stored PointType is applied after that rebuild.
    ''' </summary>
    Public Overrides Function LoadCustomPartPropertiesFromShape( _
        ByVal shp As DsShape, _
        Optional ByVal unused As Boolean = False) As String

        Me.LoadTermFieldsFromShape()
        ' Going through the properties, not the fields, so loading also enables OK and sets the
        ' visibility of the resistor checkboxes.
        Me.Configuration = shp.GetCellIntegerValue("User.Configuration")
        Me.NumberOfTerminals = shp.GetCellIntegerValue("User.NumberOfTerminals")
        Me.NumberOfIoPoints = shp.GetCellIntegerValue("User.NumberOfIoPoints")
        Me.MountingLocation = CType(shp.GetCellIntegerValue("User.MountingLocation"), SensorTransmitterV4.MountingLocations)

        Me.NumberOfRelays = shp.GetCellIntegerValue("User.NumberOfRelays")
        Me.ShowCommunicationTerminals = shp.GetCellBooleanValue("User.ShowCommunicationTerminals")
        Me.ShowDifferentialTerminals = shp.GetCellBooleanValue("User.ShowDifferentialTerminals")

        For i As Integer = 1 To 3
            Me.IoType(i) = shp.GetCellStringValue(DsCellNames.Sensor.IoType(i))
            Me.IoContacts(i) = shp.GetCellIntegerValue(DsCellNames.Sensor.IoContacts(i))
        Next i

        ' Selects the saved relay option in the placeholder items added by InitializeDerivedForm;
        ' ShowHideControlsByPart later keeps this selection by index when it replaces the
        ' captions.
        Me.RelayConfiguration(1) = shp.GetCellIntegerValue(DsCellNames.Sensor.RelayConfiguration(1))
        Me.RelayConfiguration(2) = shp.GetCellIntegerValue(DsCellNames.Sensor.RelayConfiguration(2))

        Me.DifferentialTerminalText(1) = shp.GetCellStringValue(DsCellNames.Sensor.DifferentialTerminalText(1))
        Me.DifferentialTerminalText(2) = shp.GetCellStringValue(DsCellNames.Sensor.DifferentialTerminalText(2))

        For i As Integer = 1 To 20
            Me.ShapeTermText(i) = shp.GetCellStringValue(DsCellNames.Part.ShapeTermText(i))
        Next

        Me.HasTempSensor = shp.GetCellBooleanValue("User.HasTempSensor")
        Me.HasTempTransmitter = shp.GetCellBooleanValue("User.HasTempTransmitter")
        Me.HasRhTransmitter = shp.GetCellBooleanValue("User.HasRhTransmitter")
        Me.HasOtherSensor = shp.GetCellBooleanValue("User.HasOtherSensor")
        Me.TempSensorIoType = shp.GetCellIntegerValue("User.TempSensorIoType")
        Me.TempTransmitterSignalTypeFlags = shp.GetCellIntegerValue("User.TempTransmitterSignalTypeFlags")
        Me.RhTransmitterSignalTypeFlags = shp.GetCellIntegerValue("User.RhTransmitterSignalTypeFlags")
        Me.OtherSensorSignalTypeFlags = shp.GetCellIntegerValue("User.OtherSensorSignalTypeFlags")
        Me.SecondaryPointTypeList = shp.GetCellStringValue("User.SecondaryPointTypeList")

        Me.chkShowResistor1.Checked = shp.GetCellBooleanValue(DsCellNames.Sensor.ShowResistor(1))
        Me.chkShowResistor2.Checked = shp.GetCellBooleanValue(DsCellNames.Sensor.ShowResistor(2))
        Me.chkShowResistor3.Checked = shp.GetCellBooleanValue(DsCellNames.Sensor.ShowResistor(3))
        Me.chkShowOnlyTerminals.Checked = shp.GetCellBooleanValue("User.ShowOnlyTerminals")
        Me.chkShowLoopPowered.Checked = shp.GetCellBooleanValue("User.ShowLoopPowered")

        ' Loaded before UpdateTransmitterSignalTypeComboBox, because that method reads the combo's
        ' current selection and restores it after clearing the items.
        Me.uctIoPoint.LoadValuesFromShape()

        Me.uctPowerConnections1.LoadValuesFromShape()
        Me.uctPowerConnections2.LoadValuesFromShape()

        ' Applies the transmitter flags to the signal-type combo and replaces
        ' SecondaryPointTypeList, which was just read from the shape.
        Me.UpdateTransmitterSignalTypeComboBox()

        ' Done after the combo rebuild, which clears the items whenever a flag set is non-zero, so
        ' that this selection isn't lost; a PointType of 0 leaves the rebuilt selection as it is.
        Dim intPointType As Integer = shp.GetCellIntegerValue("User.PointType")
        If intPointType <> 0 Then
            Windows.Forms.SwComboBox.SetValueText(Me.uctIoPoint.cbxSignalType, intPointType.ToString(), False, "")
        End If

        ' Relay captions depend on IoType, IoContacts and ShapeTermText, so this must follow the
        ' loops that fill them.
        ShowHideControlsByPart()

        Return String.Empty

    End Function

    ''' <summary>
    ''' Writes the fields and control states back to the cells, then builds a fresh
    ''' SensorTransmitterV4 from the same values and redraws the shape with it.
    ''' </summary>
    Public Overrides Function SaveCustomPartPropertiesToShape( _
        ByVal shp As DsShape) As String

        Me.SaveTermFieldsToShape()
        shp.SetCellIntegerValue("User.Configuration", Me.Configuration)
        shp.SetCellIntegerValue("User.NumberOfTerminals", Me.NumberOfTerminals)
        shp.SetCellIntegerValue("User.NumberOfIoPoints", Me.NumberOfIoPoints)
        shp.SetCellIntegerValue("User.MountingLocation", CType(Me.MountingLocation, Integer))
        shp.SetCellIntegerValue("User.NumberOfRelays", Me.NumberOfRelays)
        shp.SetCellBooleanValue("User.ShowCommunicationTerminals", Me.ShowCommunicationTerminals)
        shp.SetCellBooleanValue("User.ShowDifferentialTerminals", Me.ShowDifferentialTerminals)

        For i As Integer = 1 To 3
            shp.SetCellStringValue(DsCellNames.Sensor.IoType(i), Me.IoType(i))
            shp.SetCellIntegerValue(DsCellNames.Sensor.IoContacts(i), Me.IoContacts(i))
        Next

        For i As Integer = 1 To 20
            shp.SetCellStringValue(DsCellNames.Part.ShapeTermText(i), Me.ShapeTermText(i))
        Next

        shp.SetCellIntegerValue(DsCellNames.Sensor.RelayConfiguration(1), Me.RelayConfiguration(1))
        shp.SetCellIntegerValue(DsCellNames.Sensor.RelayConfiguration(2), Me.RelayConfiguration(2))

        shp.SetCellStringValue(DsCellNames.Sensor.DifferentialTerminalText(1), Me.DifferentialTerminalText(1))
        shp.SetCellStringValue(DsCellNames.Sensor.DifferentialTerminalText(2), Me.DifferentialTerminalText(2))

        shp.SetCellBooleanValue("User.HasTempSensor", Me.HasTempSensor)
        shp.SetCellBooleanValue("User.HasTempTransmitter", Me.HasTempTransmitter)
        shp.SetCellBooleanValue("User.HasRhTransmitter", Me.HasRhTransmitter)
        shp.SetCellBooleanValue("User.HasOtherSensor", Me.HasOtherSensor)
        shp.SetCellIntegerValue("User.TempSensorIoType", Me.TempSensorIoType)
        shp.SetCellIntegerValue("User.TempTransmitterSignalTypeFlags", Me.TempTransmitterSignalTypeFlags)
        shp.SetCellIntegerValue("User.RhTransmitterSignalTypeFlags", Me.RhTransmitterSignalTypeFlags)
        shp.SetCellIntegerValue("User.OtherSensorSignalTypeFlags", Me.OtherSensorSignalTypeFlags)
        shp.SetCellStringValue("User.SecondaryPointTypeList", Me.SecondaryPointTypeList)

        shp.SetCellBooleanValue(DsCellNames.Sensor.ShowResistor(1), Me.chkShowResistor1.Checked)
        shp.SetCellBooleanValue(DsCellNames.Sensor.ShowResistor(2), Me.chkShowResistor2.Checked)
        shp.SetCellBooleanValue(DsCellNames.Sensor.ShowResistor(3), Me.chkShowResistor3.Checked)
        shp.SetCellBooleanValue("User.ShowOnlyTerminals", Me.chkShowOnlyTerminals.Checked)
        shp.SetCellBooleanValue("User.ShowLoopPowered", Me.chkShowLoopPowered.Checked)

        ' For an RH or temperature transmitter the point type is whatever signal type is selected,
        ' parsed with 0 as the fallback; in every other case the temperature sensor's IO type is
        ' stored.
        If Me.HasRhTransmitter OrElse Me.HasTempTransmitter Then
            shp.SetCellIntegerValue("User.PointType", _
                Types.SwInteger.Parse( _
                    Windows.Forms.SwComboBox.GetSelectedSwListBoxItemValue( _
                        Me.uctIoPoint.cbxSignalType), 0, ""))
        Else
            shp.SetCellIntegerValue("User.PointType", Me.TempSensorIoType)
        End If

        Me.uctIoPoint.SaveValuesToShape()
        Me.uctPowerConnections1.SaveValuesToShape()
        Me.uctPowerConnections2.SaveValuesToShape()

        Dim sensorCurrent As New SensorTransmitterV4()
        Dim sensorNew As New SensorTransmitterV4()
        ' Only terminals 1 to NumberOfTerminals are copied, so NumberOfTerminals must not exceed
        ' 20, the upper bound of ShapeTermText.
        For i As Integer = 1 To NumberOfTerminals
            sensorNew.CText(i) = Me.ShapeTermText(i)
        Next

        sensorNew.Configuration = Me.Configuration
        sensorNew.NumberOfIoPoints = Me.NumberOfIoPoints
        sensorNew.NumberOfTerminals = Me.NumberOfTerminals
        sensorNew.MountingLocation = Me.MountingLocation

        ' Resistor 1 is drawn whenever it is checked; resistors 2 and 3 also need their checkbox
        ' visible, that is NumberOfIoPoints of at least 2 or 3, so a stale check on a hidden box
        ' is ignored.
        If chkShowResistor1.Checked Then
            sensorNew.IoResistorText(1) = ".25K"
        End If
        If chkShowResistor2.Visible AndAlso chkShowResistor2.Checked Then
            sensorNew.IoResistorText(2) = ".25K"
        End If
        If chkShowResistor3.Visible AndAlso chkShowResistor3.Checked Then
            sensorNew.IoResistorText(3) = ".25K"
        End If

        For i As Integer = 1 To 3
            sensorNew.IoType(i) = Me.IoType(i)
            sensorNew.IoContacts(i) = Me.IoContacts(i)
        Next

        sensorNew.SecondaryPointTypeList = Me.SecondaryPointTypeList

        sensorNew.ShowOnlyTerminals = Me.chkShowOnlyTerminals.Checked
        sensorNew.IsLoopPowered = Me.chkShowLoopPowered.Checked
        sensorNew.ShowCommunicationTerminals = Me.ShowCommunicationTerminals
        sensorNew.ShowDifferentialTerminals = Me.ShowDifferentialTerminals

        sensorNew.DifferentialTerminalText(1) = Me.DifferentialTerminalText(1)
        sensorNew.DifferentialTerminalText(2) = Me.DifferentialTerminalText(2)

        sensorNew.RelayConfiguration(1) = Me.RelayConfiguration(1)
        sensorNew.RelayConfiguration(2) = Me.RelayConfiguration(2)

        ' Power 1 is drawn unless Configuration is 1 or the user hid it in the first power
        ' control.
        sensorNew.ShowPower(1) = Not (Me.Configuration = 1 OrElse Me.uctPowerConnections1.chkPowerHide.Checked)
        ' Power 2 is drawn only in Configuration 5, the same case in which
        ' ShowHidePowerConnectionControls shows its group, and only if it is not hidden.
        sensorNew.ShowPower(2) = (Me.Configuration = 5 AndAlso Not Me.uctPowerConnections2.chkPowerHide.Checked)

        sensorNew.DrawShape(shp.Shape)

        Return String.Empty

    End Function

    ''' <summary>
    ''' Looks up the part by MfgPartNumber in Parts_Sensors and copies its columns into the fields.
    ''' If no row is returned, the fields keep their current values, but the relay and power
    ''' controls are still refreshed.
    ''' </summary>
    Public Overrides Sub PopulateCustomFieldsFromDatabasePart(ByVal part As PartsDbPart)

        Dim db As PartsDb = Me.DsGlobals.Application.PartsDb
        Dim DataRow As DataRow
        Dim strSql As String
        Dim strError As String = String.Empty

        Me.PopulateTermFieldsFromDatabasePart(part)

        strSql = "SELECT * " & _
            "FROM [Parts_Sensors] WHERE MfgPartNumber = " & Types.SwString.StrSql(part.MfgPartNumber)

        DataRow = db.ExecuteDataRow(strSql, "Part", strError)

        ' The numeric reads fall back to 0 and the string reads fall back to an empty string when
        ' a column gives no value.
        If (Not DataRow Is Nothing) Then

            Me.txtRange.Text = Data.SwDataRow.GetStringValue(DataRow, _
                "TempRange", "", "")
            ' Setting Configuration here enables OK once a configuration greater than 0 is found.
            Me.Configuration = Data.SwDataRow.GetIntegerValue(DataRow, _
                "Configuration", 0, 0)
            Me.NumberOfTerminals = Data.SwDataRow.GetIntegerValue(DataRow, _
                "NumberOfTerminals", 0, 0)
            Me.NumberOfIoPoints = Data.SwDataRow.GetIntegerValue(DataRow, _
                "NumberOfIoPoints", 0, 0)
            Me.NumberOfRelays = Data.SwDataRow.GetIntegerValue(DataRow, _
                "NumberOfRelays", 0, 0)
            Me.MountingLocation = CType(Data.SwDataRow.GetIntegerValue( _
                DataRow, "MountingLocation", 0, 0), _
                SensorTransmitterV4.MountingLocations)

            For i As Integer = 1 To 3
                Me.IoType(i) = Data.SwDataRow.GetStringValue(DataRow, _
                    "IoType" & i.ToString, "", "")
                Me.IoContacts(i) = Data.SwDataRow.GetIntegerValue(DataRow, _
                    "IoContacts" & i.ToString, 0, 0)
            Next

            For i As Integer = 1 To 20
                Me.ShapeTermText(i) = Data.SwDataRow.GetStringValue(DataRow, _
                    "ShapeTermText" & i.ToString, "", "")
            Next

            Me.ShowCommunicationTerminals = Data.SwDataRow.GetBooleanValue(DataRow, _
                "ShowCommunicationTerminals")
            Me.ShowDifferentialTerminals = Data.SwDataRow.GetBooleanValue(DataRow, _
                "ShowDifferentialTerminals")

            Me.DifferentialTerminalText(1) = Data.SwDataRow.GetStringValue(DataRow, _
                "DifferentialTerminalText1", "", "")
            Me.DifferentialTerminalText(2) = Data.SwDataRow.GetStringValue(DataRow, _
                "DifferentialTerminalText2", "", "")

            Me.HasTempSensor = Data.SwDataRow.GetBooleanValue(DataRow, _
                "HasTempSensor")
            Me.HasTempTransmitter = Data.SwDataRow.GetBooleanValue(DataRow, _
                "HasTempTransmitter")
            Me.HasRhTransmitter = Data.SwDataRow.GetBooleanValue(DataRow, _
                "HasRhTransmitter")
            Me.HasOtherSensor = Data.SwDataRow.GetBooleanValue(DataRow, _
                "HasOtherSensor")
            Me.TempSensorIoType = Data.SwDataRow.GetIntegerValue( _
                DataRow, "TempSensorIoType", 0, 0)
            Me.TempTransmitterSignalTypeFlags = Data.SwDataRow.GetIntegerValue( _
                DataRow, "TempTransmitterSignalTypeFlags", 0, 0)
            Me.RhTransmitterSignalTypeFlags = Data.SwDataRow.GetIntegerValue( _
                DataRow, "RhTransmitterSignalTypeFlags", 0, 0)
            Me.OtherSensorSignalTypeFlags = Data.SwDataRow.GetIntegerValue( _
                DataRow, "OtherSensorSignalTypeFlags", 0, 0)
            ' The column is SecondarySignalTypeList, not SecondaryPointTypeList; the value is
            ' replaced anyway by the UpdateTransmitterSignalTypeComboBox call just below.
            Me.SecondaryPointTypeList = Data.SwDataRow.GetStringValue( _
                DataRow, "SecondarySignalTypeList", "", "")

            ' Called only when a row was found, so a failed lookup leaves the signal-type combo as
            ' it was.
            Me.UpdateTransmitterSignalTypeComboBox()

        End If

        Me.ShowHideControlsByPart()

    End Sub

    ''' <summary>
    ''' Checkbox 1 is never hidden; a point count of 2 shows checkbox 2, and 3 or more shows both 2
    ''' and 3.
    ''' </summary>
    Public Sub ShowHideShowResistorCheckboxes( _
        ByVal intNumberOfIoPoints As Integer)

        Me.chkShowResistor2.Visible = (intNumberOfIoPoints >= 2)
        Me.chkShowResistor3.Visible = (intNumberOfIoPoints >= 3)

    End Sub

    ''' <summary>
    ''' Decides which relay combos are shown and gives their two options captions read from the
    ''' terminal texts. A relay is offered for a "DI" point whose IoContacts is not 2. Its two
    ''' options use the terminals at offsets 3 and 2 after the terminal sections that come before
    ''' that point.
    ''' </summary>
    Public Sub ShowHideRelayConfigurationControls()

        Dim blnShowRelay1 As Boolean = False, blnShowRelay2 As Boolean = False
        Dim intNumTerminalsSectionOne As Integer, intNumTerminalsSectionTwo As Integer
        Dim strRelayTerminals(2, 2) As String
        Dim intRelay1SelectedIndex As Integer, intRelay2SelectedIndex As Integer
        Types.SwArray.InitArray(strRelayTerminals)

        ' The terminal counts of sections 1 and 2 give the offset of each later point's terminals
        ' within ShapeTermText.
        intNumTerminalsSectionOne = SensorTransmitterV4.SectionTerminalCount(1, _
            Me.Configuration, Me.IoContacts, Me.IoType, False)
        intNumTerminalsSectionTwo = SensorTransmitterV4.SectionTerminalCount(2, _
            Me.Configuration, Me.IoContacts, Me.IoType, False)

        ' Example: with 2 points, IoType(2) "DI", IoContacts(2) 1 and a section 1 count of 4,
        ' option value 1 takes its caption from ShapeTermText(7) and option value 2 from
        ' ShapeTermText(6).
        If Me.NumberOfIoPoints = 2 Then
            If Me.IoType(2) = "DI" AndAlso Me.IoContacts(2) <> 2 Then
                blnShowRelay1 = True
                strRelayTerminals(1, 1) = Me.TermTextToRelayConfigurationDisplayText( _
                    Me.ShapeTermText(3 + intNumTerminalsSectionOne))
                strRelayTerminals(1, 2) = Me.TermTextToRelayConfigurationDisplayText( _
                    Me.ShapeTermText(2 + intNumTerminalsSectionOne))
            End If

        ElseIf Me.NumberOfIoPoints = 3 Then
            ' With 3 points, relay 1 belongs to point 2 when that point qualifies, and relay 2
            ' then belongs to point 3. If only point 3 qualifies, it uses relay 1 instead, with
            ' both section counts added to its offset.
            If Me.IoType(2) = "DI" AndAlso Me.IoContacts(2) <> 2 Then
                blnShowRelay1 = True
                strRelayTerminals(1, 1) = Me.TermTextToRelayConfigurationDisplayText( _
                    Me.ShapeTermText(3 + intNumTerminalsSectionOne))
                strRelayTerminals(1, 2) = Me.TermTextToRelayConfigurationDisplayText( _
                    Me.ShapeTermText(2 + intNumTerminalsSectionOne))
                If Me.IoType(3) = "DI" AndAlso Me.IoContacts(3) <> 2 Then
                    blnShowRelay2 = True
                    strRelayTerminals(2, 1) = Me.TermTextToRelayConfigurationDisplayText( _
                        Me.ShapeTermText(3 + intNumTerminalsSectionOne + intNumTerminalsSectionTwo))
                    strRelayTerminals(2, 2) = Me.TermTextToRelayConfigurationDisplayText( _
                        Me.ShapeTermText(2 + intNumTerminalsSectionOne + intNumTerminalsSectionTwo))
                End If
            ElseIf Me.IoType(3) = "DI" AndAlso Me.IoContacts(3) <> 2 Then
                blnShowRelay1 = True
                strRelayTerminals(1, 1) = Me.TermTextToRelayConfigurationDisplayText( _
                    Me.ShapeTermText(3 + intNumTerminalsSectionOne + intNumTerminalsSectionTwo))
                strRelayTerminals(1, 2) = Me.TermTextToRelayConfigurationDisplayText( _
                    Me.ShapeTermText(2 + intNumTerminalsSectionOne + intNumTerminalsSectionTwo))
            End If
        End If

        ' The selected index is saved and put back because clearing the items drops the selection.
        ' There are always exactly two items, so 0, 1 and -1 all stay valid.
        If blnShowRelay1 Then
            intRelay1SelectedIndex = Me.cbxRelayConfig1.SelectedIndex
            Me.cbxRelayConfig1.Items.Clear()
            Me.cbxRelayConfig1.Items.Add(New Windows.Forms.SwListBoxItem( _
                strRelayTerminals(1, 1), "1"))
            Me.cbxRelayConfig1.Items.Add(New Windows.Forms.SwListBoxItem( _
                strRelayTerminals(1, 2), "2"))
            Me.cbxRelayConfig1.SelectedIndex = intRelay1SelectedIndex
        End If

        If blnShowRelay2 Then
            intRelay2SelectedIndex = Me.cbxRelayConfig2.SelectedIndex
            Me.cbxRelayConfig2.Items.Clear()
            Me.cbxRelayConfig2.Items.Add(New Windows.Forms.SwListBoxItem( _
                strRelayTerminals(2, 1), "1"))
            Me.cbxRelayConfig2.Items.Add(New Windows.Forms.SwListBoxItem( _
                strRelayTerminals(2, 2), "2"))
            Me.cbxRelayConfig2.SelectedIndex = intRelay2SelectedIndex
        End If

        ' Hidden combos keep their items and selection, and Save still writes their
        ' RelayConfiguration values.
        Me.lblRelayConfig1.Visible = blnShowRelay1
        Me.cbxRelayConfig1.Visible = blnShowRelay1
        Me.lblRelayConfig2.Visible = blnShowRelay2
        Me.cbxRelayConfig2.Visible = blnShowRelay2

    End Sub

    ''' <summary>
    ''' The second power group applies only to Configuration 5, which matches the ShowPower(2) rule
    ''' in SaveCustomPartPropertiesToShape.
    ''' </summary>
    Public Sub ShowHidePowerConnectionControls()

        Me.grpPowerConnections2.Visible = (Me.Configuration = 5)

    End Sub

    ''' <summary>
    ''' Maps a terminal caption to a relay option caption. A "NO" or "NC" prefix is checked first,
    ''' so "NO1" gives Normally Open. Dotted or spaced forms such as "N.C." match only exactly, so
    ''' "N.C.2" gives Undefined.
    ''' </summary>
    Private Function TermTextToRelayConfigurationDisplayText( _
        ByVal strTermText As String) As String

        If strTermText.StartsWith("NO") Then
            Return "Normally Open"
        ElseIf strTermText.StartsWith("NC") Then
            Return "Normally Closed"
        Else
            Select Case strTermText
                Case "NO", "N.O.", "N O"
                    Return "Normally Open"
                Case "NC", "N.C.", "N C"
                    Return "Normally Closed"
                Case Else
                    Return "Undefined"
            End Select
        End If

    End Function

    ''' <summary>
    ''' Run after every load path, so that the relay and power controls match the current fields.
    ''' </summary>
    Public Sub ShowHideControlsByPart()

        Me.ShowHideRelayConfigurationControls()
        Me.ShowHidePowerConnectionControls()

    End Sub

    ''' <summary>
    ''' Chooses one transmitter, in the order RH, then temperature, then other sensor, to drive the
    ''' signal-type combo. It also rebuilds SecondaryPointTypeList from what remains: the
    ''' temperature transmitter's codes, else the temperature sensor's IO type, else empty.
    ''' </summary>
    Private Sub UpdateTransmitterSignalTypeComboBox()

        Dim flgs As Integer = 0
        Dim strSensorTypeTextBoxCaption As String

        ' Example: with both an RH and a temperature transmitter, the combo lists the RH options,
        ' and the temperature transmitter's flags become the secondary list.
        If HasRhTransmitter Then
            uctIoPoint.lblSignalType.Text = "Rh Transmitter Signal Type:"
            flgs = RhTransmitterSignalTypeFlags
            uctIoPoint.lblSignalType.Visible = True
            uctIoPoint.cbxSignalType.Visible = True
            If HasTempTransmitter Then
                SecondaryPointTypeList = GetSecondaryPointTypeListFromTransmitterFlags(TempTransmitterSignalTypeFlags)
            ElseIf HasTempSensor Then
                SecondaryPointTypeList = TempSensorIoType.ToString
            Else
                SecondaryPointTypeList = String.Empty
            End If
        ElseIf HasTempTransmitter Then
            uctIoPoint.lblSignalType.Text = "Temp Transmitter Signal Type:"
            flgs = TempTransmitterSignalTypeFlags
            uctIoPoint.lblSignalType.Visible = True
            uctIoPoint.cbxSignalType.Visible = True
            If HasTempSensor Then
                SecondaryPointTypeList = TempSensorIoType.ToString
            Else
                SecondaryPointTypeList = String.Empty
            End If
        ElseIf HasOtherSensor Then
            uctIoPoint.lblSignalType.Text = "Signal Type:"
            flgs = OtherSensorSignalTypeFlags
            uctIoPoint.lblSignalType.Visible = True
            uctIoPoint.cbxSignalType.Visible = True
            If HasTempSensor Then
                SecondaryPointTypeList = TempSensorIoType.ToString
            Else
                SecondaryPointTypeList = String.Empty
            End If
        Else
            uctIoPoint.lblSignalType.Visible = False
            uctIoPoint.cbxSignalType.Visible = False
            SecondaryPointTypeList = String.Empty
        End If

        ' Holds the selected item's value, not its caption, so the selection can be matched again
        ' after the items are rebuilt.
        strSensorTypeTextBoxCaption = String.Empty
        If uctIoPoint.cbxSignalType.Items.Count > 0 Then
            strSensorTypeTextBoxCaption = Windows.Forms.SwComboBox.GetSelectedSwListBoxItemValue(uctIoPoint.cbxSignalType)
        End If
        ' With flags of 0 the items are left as they were, even when the label and combo are
        ' hidden.
        If flgs <> 0 Then
            uctIoPoint.cbxSignalType.Items.Clear()
            ' Flag bits 1 to 4, as GetBit numbers them, add the items with values 10, 58, 11 and
            ' 12, always in that order.
            If Types.SwInteger.GetBit(flgs, 1) Then
                uctIoPoint.cbxSignalType.Items.Add( _
                    New Windows.Forms.SwListBoxItem("4-20 mA", "10"))
            End If
            If Types.SwInteger.GetBit(flgs, 2) Then
                uctIoPoint.cbxSignalType.Items.Add( _
                    New Windows.Forms.SwListBoxItem("0-1 VDC", "58"))
            End If
            If Types.SwInteger.GetBit(flgs, 3) Then
                uctIoPoint.cbxSignalType.Items.Add( _
                    New Windows.Forms.SwListBoxItem("0-5 VDC", "11"))
            End If
            If Types.SwInteger.GetBit(flgs, 4) Then
                uctIoPoint.cbxSignalType.Items.Add( _
                    New Windows.Forms.SwListBoxItem("0-10 VDC", "12"))
            End If
            ' A single option is selected automatically; otherwise the earlier value is selected
            ' again by matching it.
            If uctIoPoint.cbxSignalType.Items.Count = 1 Then
                uctIoPoint.cbxSignalType.SelectedIndex = 0
            ElseIf strSensorTypeTextBoxCaption <> String.Empty Then
                Windows.Forms.SwComboBox.SetValueText( _
                    uctIoPoint.cbxSignalType, strSensorTypeTextBoxCaption, False, "")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Turns transmitter flags into the same codes the signal-type combo uses, in the same bit
    ''' order; for example, with bits 1 and 3 set it returns "10,11".
    ''' </summary>
    Private Function GetSecondaryPointTypeListFromTransmitterFlags( _
        ByVal intTransmitterFlags As Integer) As String

        Dim arlSecondaryPointTypeList As New ArrayList()

        If Types.SwInteger.GetBit(intTransmitterFlags, 1) Then
            arlSecondaryPointTypeList.Add("10")
        End If
        If Types.SwInteger.GetBit(intTransmitterFlags, 2) Then
            arlSecondaryPointTypeList.Add("58")
        End If
        If Types.SwInteger.GetBit(intTransmitterFlags, 3) Then
            arlSecondaryPointTypeList.Add("11")
        End If
        If Types.SwInteger.GetBit(intTransmitterFlags, 4) Then
            arlSecondaryPointTypeList.Add("12")
        End If

        ' No bits set gives an empty list, so the result is an empty string.
        Return String.Join(",", Types.SwArrayList.ToArrayOfString(arlSecondaryPointTypeList))

    End Function

    ''' <summary>
    ''' The loop-powered option is tied to configurations 2 to 4, where it is checked only when the
    ''' selected signal type has the value 10, the value the combo pairs with "4-20 mA".
    ''' </summary>
    Private Sub cbxTransmitterSignalType_SelectedIndexChanged(ByVal sender As System.Object, _
                                                              ByVal e As System.EventArgs)

        If Me.Configuration = 2 OrElse Me.Configuration = 3 OrElse Me.Configuration = 4 Then
            Me.chkShowLoopPowered.Checked = (Windows.Forms.SwComboBox.GetSelectedSwListBoxItemValue(Me.uctIoPoint.cbxSignalType) = "10")
        Else
            Me.chkShowLoopPowered.Checked = False
        End If

    End Sub

#End Region

End Class
