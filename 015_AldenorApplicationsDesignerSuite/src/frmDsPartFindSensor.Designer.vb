Partial Class frmDsPartFindSensor
    Inherits Aldenor.Applications.DesignerSuite.frmDsPartFind

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbxPowerSource As System.Windows.Forms.ComboBox
    Friend WithEvents cbxProductLine As System.Windows.Forms.ComboBox
    Friend WithEvents lblProductLine As System.Windows.Forms.Label
    Friend WithEvents chkHasTempSensor As System.Windows.Forms.CheckBox
    Friend WithEvents chkHasTempTransmitter As System.Windows.Forms.CheckBox
    Friend WithEvents chkHasRhTransmitter As System.Windows.Forms.CheckBox
    Friend WithEvents cbxMountingLocation As System.Windows.Forms.ComboBox
    Friend WithEvents cbxDisplayFormat As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkHasDisplay As System.Windows.Forms.CheckBox
    Friend WithEvents chkHasThermometer As System.Windows.Forms.CheckBox
    Friend WithEvents chkHasPushButtonOverride As System.Windows.Forms.CheckBox
    Friend WithEvents chkHasSetPtAdjust As System.Windows.Forms.CheckBox
    Friend WithEvents nudAccuracy As System.Windows.Forms.NumericUpDown
    Friend WithEvents cbxRhTransmitterSignalType As System.Windows.Forms.ComboBox
    Friend WithEvents cbxTempTransmitterSignalType As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkAccuracy As System.Windows.Forms.CheckBox
    Friend WithEvents cbxTempSensorIoType As System.Windows.Forms.ComboBox
    Friend WithEvents grpOtherFilters As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxOtherSensorSignalType As System.Windows.Forms.ComboBox
    Friend WithEvents chkHasOtherSensor As System.Windows.Forms.CheckBox
    Friend WithEvents chkHasRelays As System.Windows.Forms.CheckBox
    Friend WithEvents chkHasAudibleAlarm As System.Windows.Forms.CheckBox
    Friend WithEvents cbxCommunicationBus As System.Windows.Forms.ComboBox
    Friend WithEvents cbxOtherSensorType As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbxOtherSensorMeasuredRange As System.Windows.Forms.ComboBox
    Friend WithEvents cbxNumberOfRelays As System.Windows.Forms.ComboBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.chkHasDisplay = New System.Windows.Forms.CheckBox
        Me.chkHasThermometer = New System.Windows.Forms.CheckBox
        Me.chkHasPushButtonOverride = New System.Windows.Forms.CheckBox
        Me.chkHasSetPtAdjust = New System.Windows.Forms.CheckBox
        Me.cbxMountingLocation = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cbxDisplayFormat = New System.Windows.Forms.ComboBox
        Me.cbxPowerSource = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbxProductLine = New System.Windows.Forms.ComboBox
        Me.lblProductLine = New System.Windows.Forms.Label
        Me.chkHasTempSensor = New System.Windows.Forms.CheckBox
        Me.chkHasTempTransmitter = New System.Windows.Forms.CheckBox
        Me.chkHasRhTransmitter = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cbxOtherSensorMeasuredRange = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cbxOtherSensorSignalType = New System.Windows.Forms.ComboBox
        Me.cbxOtherSensorType = New System.Windows.Forms.ComboBox
        Me.chkHasOtherSensor = New System.Windows.Forms.CheckBox
        Me.cbxTempSensorIoType = New System.Windows.Forms.ComboBox
        Me.cbxRhTransmitterSignalType = New System.Windows.Forms.ComboBox
        Me.cbxTempTransmitterSignalType = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkHasRelays = New System.Windows.Forms.CheckBox
        Me.cbxNumberOfRelays = New System.Windows.Forms.ComboBox
        Me.chkHasAudibleAlarm = New System.Windows.Forms.CheckBox
        Me.nudAccuracy = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkAccuracy = New System.Windows.Forms.CheckBox
        Me.grpOtherFilters = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbxCommunicationBus = New System.Windows.Forms.ComboBox
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFilters.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.nudAccuracy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOtherFilters.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgParts
        '
        Me.dgParts.Location = New System.Drawing.Point(8, 306)
        Me.dgParts.Size = New System.Drawing.Size(776, 160)
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(8, 195)
        Me.btnRefresh.Size = New System.Drawing.Size(88, 23)
        '
        'chkAutoRefresh
        '
        Me.chkAutoRefresh.Location = New System.Drawing.Point(102, 195)
        '
        'grpFilters
        '
        Me.grpFilters.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFilters.Controls.Add(Me.grpOtherFilters)
        Me.grpFilters.Controls.Add(Me.GroupBox2)
        Me.grpFilters.Controls.Add(Me.GroupBox1)
        Me.grpFilters.Size = New System.Drawing.Size(776, 224)
        Me.grpFilters.Text = "Sensor/Transmitter Filters"
        Me.grpFilters.Controls.SetChildIndex(Me.btnRefresh, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.chkAutoRefresh, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.GroupBox2, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.grpOtherFilters, 0)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(709, 472)
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(628, 472)
        '
        'lblMatchCount
        '
        Me.lblMatchCount.Location = New System.Drawing.Point(8, 472)
        '
        'cbxPdfType
        '
        Me.cbxPdfType.Location = New System.Drawing.Point(198, 474)
        '
        'btnResetFilters
        '
        Me.btnResetFilters.Location = New System.Drawing.Point(541, 472)
        '
        'btnViewPdf
        '
        Me.btnViewPdf.Location = New System.Drawing.Point(120, 472)
        '
        'chkHasDisplay
        '
        Me.chkHasDisplay.Location = New System.Drawing.Point(248, 16)
        Me.chkHasDisplay.Name = "chkHasDisplay"
        Me.chkHasDisplay.Size = New System.Drawing.Size(64, 24)
        Me.chkHasDisplay.TabIndex = 30
        Me.chkHasDisplay.Text = "Display:"
        '
        'chkHasThermometer
        '
        Me.chkHasThermometer.Location = New System.Drawing.Point(144, 16)
        Me.chkHasThermometer.Name = "chkHasThermometer"
        Me.chkHasThermometer.Size = New System.Drawing.Size(104, 24)
        Me.chkHasThermometer.TabIndex = 29
        Me.chkHasThermometer.Text = "Thermometer"
        '
        'chkHasPushButtonOverride
        '
        Me.chkHasPushButtonOverride.Location = New System.Drawing.Point(8, 40)
        Me.chkHasPushButtonOverride.Name = "chkHasPushButtonOverride"
        Me.chkHasPushButtonOverride.Size = New System.Drawing.Size(136, 24)
        Me.chkHasPushButtonOverride.TabIndex = 28
        Me.chkHasPushButtonOverride.Text = "Push Button Override"
        '
        'chkHasSetPtAdjust
        '
        Me.chkHasSetPtAdjust.Location = New System.Drawing.Point(8, 16)
        Me.chkHasSetPtAdjust.Name = "chkHasSetPtAdjust"
        Me.chkHasSetPtAdjust.Size = New System.Drawing.Size(136, 24)
        Me.chkHasSetPtAdjust.TabIndex = 27
        Me.chkHasSetPtAdjust.Text = "Set Point Adjustment"
        '
        'cbxMountingLocation
        '
        Me.cbxMountingLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxMountingLocation.Location = New System.Drawing.Point(120, 24)
        Me.cbxMountingLocation.MaxLength = 32
        Me.cbxMountingLocation.Name = "cbxMountingLocation"
        Me.cbxMountingLocation.Size = New System.Drawing.Size(128, 21)
        Me.cbxMountingLocation.TabIndex = 25
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 26)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(98, 13)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Mounting Location:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxDisplayFormat
        '
        Me.cbxDisplayFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDisplayFormat.Enabled = False
        Me.cbxDisplayFormat.Location = New System.Drawing.Point(312, 18)
        Me.cbxDisplayFormat.MaxLength = 32
        Me.cbxDisplayFormat.Name = "cbxDisplayFormat"
        Me.cbxDisplayFormat.Size = New System.Drawing.Size(96, 21)
        Me.cbxDisplayFormat.TabIndex = 21
        '
        'cbxPowerSource
        '
        Me.cbxPowerSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPowerSource.Location = New System.Drawing.Point(328, 24)
        Me.cbxPowerSource.MaxLength = 32
        Me.cbxPowerSource.Name = "cbxPowerSource"
        Me.cbxPowerSource.Size = New System.Drawing.Size(80, 21)
        Me.cbxPowerSource.TabIndex = 16
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(248, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Power Source:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxProductLine
        '
        Me.cbxProductLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxProductLine.Location = New System.Drawing.Point(392, 6)
        Me.cbxProductLine.MaxLength = 32
        Me.cbxProductLine.Name = "cbxProductLine"
        Me.cbxProductLine.Size = New System.Drawing.Size(160, 21)
        Me.cbxProductLine.TabIndex = 17
        '
        'lblProductLine
        '
        Me.lblProductLine.AutoSize = True
        Me.lblProductLine.Location = New System.Drawing.Point(312, 8)
        Me.lblProductLine.Name = "lblProductLine"
        Me.lblProductLine.Size = New System.Drawing.Size(70, 13)
        Me.lblProductLine.TabIndex = 18
        Me.lblProductLine.Text = "Product Line:"
        Me.lblProductLine.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkHasTempSensor
        '
        Me.chkHasTempSensor.Checked = True
        Me.chkHasTempSensor.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHasTempSensor.Location = New System.Drawing.Point(8, 18)
        Me.chkHasTempSensor.Name = "chkHasTempSensor"
        Me.chkHasTempSensor.Size = New System.Drawing.Size(128, 16)
        Me.chkHasTempSensor.TabIndex = 31
        Me.chkHasTempSensor.Text = "Temperature Sensor"
        '
        'chkHasTempTransmitter
        '
        Me.chkHasTempTransmitter.Location = New System.Drawing.Point(8, 47)
        Me.chkHasTempTransmitter.Name = "chkHasTempTransmitter"
        Me.chkHasTempTransmitter.Size = New System.Drawing.Size(152, 22)
        Me.chkHasTempTransmitter.TabIndex = 32
        Me.chkHasTempTransmitter.Text = "Temperature Transmitter"
        '
        'chkHasRhTransmitter
        '
        Me.chkHasRhTransmitter.Location = New System.Drawing.Point(8, 80)
        Me.chkHasRhTransmitter.Name = "chkHasRhTransmitter"
        Me.chkHasRhTransmitter.Size = New System.Drawing.Size(104, 16)
        Me.chkHasRhTransmitter.TabIndex = 33
        Me.chkHasRhTransmitter.Text = "RH Transmitter"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cbxOtherSensorMeasuredRange)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.cbxOtherSensorSignalType)
        Me.GroupBox1.Controls.Add(Me.cbxOtherSensorType)
        Me.GroupBox1.Controls.Add(Me.chkHasOtherSensor)
        Me.GroupBox1.Controls.Add(Me.cbxTempSensorIoType)
        Me.GroupBox1.Controls.Add(Me.cbxRhTransmitterSignalType)
        Me.GroupBox1.Controls.Add(Me.cbxTempTransmitterSignalType)
        Me.GroupBox1.Controls.Add(Me.chkHasRhTransmitter)
        Me.GroupBox1.Controls.Add(Me.chkHasTempTransmitter)
        Me.GroupBox1.Controls.Add(Me.chkHasTempSensor)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 24)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(332, 160)
        Me.GroupBox1.TabIndex = 34
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Includes"
        '
        'cbxOtherSensorMeasuredRange
        '
        Me.cbxOtherSensorMeasuredRange.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxOtherSensorMeasuredRange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxOtherSensorMeasuredRange.Enabled = False
        Me.cbxOtherSensorMeasuredRange.Location = New System.Drawing.Point(152, 134)
        Me.cbxOtherSensorMeasuredRange.MaxLength = 32
        Me.cbxOtherSensorMeasuredRange.Name = "cbxOtherSensorMeasuredRange"
        Me.cbxOtherSensorMeasuredRange.Size = New System.Drawing.Size(172, 21)
        Me.cbxOtherSensorMeasuredRange.TabIndex = 41
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(56, 136)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(92, 13)
        Me.Label4.TabIndex = 40
        Me.Label4.Text = "Measured Range:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxOtherSensorSignalType
        '
        Me.cbxOtherSensorSignalType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxOtherSensorSignalType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxOtherSensorSignalType.Enabled = False
        Me.cbxOtherSensorSignalType.Location = New System.Drawing.Point(152, 110)
        Me.cbxOtherSensorSignalType.MaxLength = 32
        Me.cbxOtherSensorSignalType.Name = "cbxOtherSensorSignalType"
        Me.cbxOtherSensorSignalType.Size = New System.Drawing.Size(172, 21)
        Me.cbxOtherSensorSignalType.TabIndex = 39
        '
        'cbxOtherSensorType
        '
        Me.cbxOtherSensorType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxOtherSensorType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxOtherSensorType.Enabled = False
        Me.cbxOtherSensorType.Location = New System.Drawing.Point(24, 110)
        Me.cbxOtherSensorType.MaxLength = 32
        Me.cbxOtherSensorType.Name = "cbxOtherSensorType"
        Me.cbxOtherSensorType.Size = New System.Drawing.Size(122, 21)
        Me.cbxOtherSensorType.TabIndex = 38
        '
        'chkHasOtherSensor
        '
        Me.chkHasOtherSensor.Location = New System.Drawing.Point(8, 112)
        Me.chkHasOtherSensor.Name = "chkHasOtherSensor"
        Me.chkHasOtherSensor.Size = New System.Drawing.Size(56, 16)
        Me.chkHasOtherSensor.TabIndex = 37
        Me.chkHasOtherSensor.Text = "Other"
        '
        'cbxTempSensorIoType
        '
        Me.cbxTempSensorIoType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxTempSensorIoType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTempSensorIoType.Location = New System.Drawing.Point(152, 16)
        Me.cbxTempSensorIoType.MaxLength = 32
        Me.cbxTempSensorIoType.Name = "cbxTempSensorIoType"
        Me.cbxTempSensorIoType.Size = New System.Drawing.Size(172, 21)
        Me.cbxTempSensorIoType.TabIndex = 36
        '
        'cbxRhTransmitterSignalType
        '
        Me.cbxRhTransmitterSignalType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxRhTransmitterSignalType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxRhTransmitterSignalType.Enabled = False
        Me.cbxRhTransmitterSignalType.Location = New System.Drawing.Point(152, 80)
        Me.cbxRhTransmitterSignalType.MaxLength = 32
        Me.cbxRhTransmitterSignalType.Name = "cbxRhTransmitterSignalType"
        Me.cbxRhTransmitterSignalType.Size = New System.Drawing.Size(172, 21)
        Me.cbxRhTransmitterSignalType.TabIndex = 35
        '
        'cbxTempTransmitterSignalType
        '
        Me.cbxTempTransmitterSignalType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxTempTransmitterSignalType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTempTransmitterSignalType.Enabled = False
        Me.cbxTempTransmitterSignalType.Location = New System.Drawing.Point(152, 48)
        Me.cbxTempTransmitterSignalType.MaxLength = 32
        Me.cbxTempTransmitterSignalType.Name = "cbxTempTransmitterSignalType"
        Me.cbxTempTransmitterSignalType.Size = New System.Drawing.Size(172, 21)
        Me.cbxTempTransmitterSignalType.TabIndex = 34
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkHasRelays)
        Me.GroupBox2.Controls.Add(Me.cbxNumberOfRelays)
        Me.GroupBox2.Controls.Add(Me.chkHasAudibleAlarm)
        Me.GroupBox2.Controls.Add(Me.chkHasDisplay)
        Me.GroupBox2.Controls.Add(Me.cbxDisplayFormat)
        Me.GroupBox2.Controls.Add(Me.chkHasSetPtAdjust)
        Me.GroupBox2.Controls.Add(Me.chkHasPushButtonOverride)
        Me.GroupBox2.Controls.Add(Me.chkHasThermometer)
        Me.GroupBox2.Location = New System.Drawing.Point(354, 24)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(416, 72)
        Me.GroupBox2.TabIndex = 35
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Has"
        '
        'chkHasRelays
        '
        Me.chkHasRelays.Location = New System.Drawing.Point(248, 40)
        Me.chkHasRelays.Name = "chkHasRelays"
        Me.chkHasRelays.Size = New System.Drawing.Size(64, 24)
        Me.chkHasRelays.TabIndex = 33
        Me.chkHasRelays.Text = "Relays:"
        '
        'cbxNumberOfRelays
        '
        Me.cbxNumberOfRelays.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxNumberOfRelays.Enabled = False
        Me.cbxNumberOfRelays.Location = New System.Drawing.Point(312, 42)
        Me.cbxNumberOfRelays.MaxLength = 32
        Me.cbxNumberOfRelays.Name = "cbxNumberOfRelays"
        Me.cbxNumberOfRelays.Size = New System.Drawing.Size(96, 21)
        Me.cbxNumberOfRelays.TabIndex = 32
        '
        'chkHasAudibleAlarm
        '
        Me.chkHasAudibleAlarm.Location = New System.Drawing.Point(144, 40)
        Me.chkHasAudibleAlarm.Name = "chkHasAudibleAlarm"
        Me.chkHasAudibleAlarm.Size = New System.Drawing.Size(104, 24)
        Me.chkHasAudibleAlarm.TabIndex = 31
        Me.chkHasAudibleAlarm.Text = "Audible Alarm"
        '
        'nudAccuracy
        '
        Me.nudAccuracy.DecimalPlaces = 1
        Me.nudAccuracy.Enabled = False
        Me.nudAccuracy.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.nudAccuracy.Location = New System.Drawing.Point(264, 86)
        Me.nudAccuracy.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudAccuracy.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudAccuracy.Name = "nudAccuracy"
        Me.nudAccuracy.Size = New System.Drawing.Size(40, 20)
        Me.nudAccuracy.TabIndex = 37
        Me.nudAccuracy.Value = New Decimal(New Integer() {50, 0, 0, 65536})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(304, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(15, 13)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "%"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkAccuracy
        '
        Me.chkAccuracy.Location = New System.Drawing.Point(120, 88)
        Me.chkAccuracy.Name = "chkAccuracy"
        Me.chkAccuracy.Size = New System.Drawing.Size(152, 16)
        Me.chkAccuracy.TabIndex = 39
        Me.chkAccuracy.Text = "Accuracy (no more than):"
        '
        'grpOtherFilters
        '
        Me.grpOtherFilters.Controls.Add(Me.Label1)
        Me.grpOtherFilters.Controls.Add(Me.cbxCommunicationBus)
        Me.grpOtherFilters.Controls.Add(Me.Label3)
        Me.grpOtherFilters.Controls.Add(Me.Label6)
        Me.grpOtherFilters.Controls.Add(Me.cbxMountingLocation)
        Me.grpOtherFilters.Controls.Add(Me.cbxPowerSource)
        Me.grpOtherFilters.Controls.Add(Me.Label2)
        Me.grpOtherFilters.Controls.Add(Me.nudAccuracy)
        Me.grpOtherFilters.Controls.Add(Me.chkAccuracy)
        Me.grpOtherFilters.Location = New System.Drawing.Point(354, 104)
        Me.grpOtherFilters.Name = "grpOtherFilters"
        Me.grpOtherFilters.Size = New System.Drawing.Size(416, 112)
        Me.grpOtherFilters.TabIndex = 40
        Me.grpOtherFilters.TabStop = False
        Me.grpOtherFilters.Text = "Other Filters"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 58)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 41
        Me.Label1.Text = "Communication Bus:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxCommunicationBus
        '
        Me.cbxCommunicationBus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCommunicationBus.Location = New System.Drawing.Point(120, 56)
        Me.cbxCommunicationBus.MaxLength = 32
        Me.cbxCommunicationBus.Name = "cbxCommunicationBus"
        Me.cbxCommunicationBus.Size = New System.Drawing.Size(128, 21)
        Me.cbxCommunicationBus.TabIndex = 40
        '
        'frmDsPartFindSensor
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 502)
        Me.Controls.Add(Me.lblProductLine)
        Me.Controls.Add(Me.cbxProductLine)
        Me.MinimumSize = New System.Drawing.Size(800, 536)
        Me.Name = "frmDsPartFindSensor"
        Me.Text = "Select a Sensor/Transmitter"
        Me.Controls.SetChildIndex(Me.btnResetFilters, 0)
        Me.Controls.SetChildIndex(Me.dgParts, 0)
        Me.Controls.SetChildIndex(Me.cbxPdfType, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnOk, 0)
        Me.Controls.SetChildIndex(Me.lblMatchCount, 0)
        Me.Controls.SetChildIndex(Me.btnViewPdf, 0)
        Me.Controls.SetChildIndex(Me.grpFilters, 0)
        Me.Controls.SetChildIndex(Me.chkTestedParts, 0)
        Me.Controls.SetChildIndex(Me.chkTopParts, 0)
        Me.Controls.SetChildIndex(Me.cbxProductLine, 0)
        Me.Controls.SetChildIndex(Me.lblProductLine, 0)
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFilters.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.nudAccuracy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOtherFilters.ResumeLayout(False)
        Me.grpOtherFilters.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub 'InitializeComponent

End Class
