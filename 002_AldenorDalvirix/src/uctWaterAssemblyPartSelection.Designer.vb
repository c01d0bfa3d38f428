<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctWaterAssemblyPartSelection
    Inherits DalvirixPartSelector

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uctWaterAssemblyPartSelection))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.pbLogo = New System.Windows.Forms.PictureBox()
        Me.grpActuatorSelection = New System.Windows.Forms.GroupBox()
        Me.btnUpdateSchedule = New System.Windows.Forms.Button()
        Me.cbxSafetyFunction = New System.Windows.Forms.ComboBox()
        Me.lblSafetyFunction = New System.Windows.Forms.Label()
        Me.btnAddToSchedule = New System.Windows.Forms.Button()
        Me.cbxCloseOff = New System.Windows.Forms.ComboBox()
        Me.lblCloseOff = New System.Windows.Forms.Label()
        Me.cbxRunningTime = New System.Windows.Forms.ComboBox()
        Me.lblRunningTime = New System.Windows.Forms.Label()
        Me.dgvActuators = New Aldenor.Dalvirix.DalvirixDataGridView()
        Me.dgcActuatorPartNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcActuatorTorqueForce = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcControl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcProtection = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcDatasheet = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cbxActuatorSignalRange = New System.Windows.Forms.ComboBox()
        Me.lblControlType = New System.Windows.Forms.Label()
        Me.cbxAuxSwitch = New System.Windows.Forms.ComboBox()
        Me.lblAuxillarySwitch = New System.Windows.Forms.Label()
        Me.cbxPowerSource = New System.Windows.Forms.ComboBox()
        Me.lblNominalVoltage = New System.Windows.Forms.Label()
        Me.cbxNemaRating = New System.Windows.Forms.ComboBox()
        Me.lblProtection = New System.Windows.Forms.Label()
        Me.grpValveSelection = New System.Windows.Forms.GroupBox()
        Me.btnViewValvePdf = New System.Windows.Forms.Button()
        Me.pnlCondRecommendedColor = New System.Windows.Forms.Panel()
        Me.pnlRecommendedColor = New System.Windows.Forms.Panel()
        Me.lblRecommendedKey = New System.Windows.Forms.Label()
        Me.lblCondRecommendedKey = New System.Windows.Forms.Label()
        Me.cbxBodySize = New System.Windows.Forms.ComboBox()
        Me.lblBodySize = New System.Windows.Forms.Label()
        Me.lblEffectiveDpv = New System.Windows.Forms.Label()
        Me.dgvValvesEffectiveDpv = New Aldenor.Dalvirix.DalvirixDataGridView()
        Me.btnNextValveColumn = New System.Windows.Forms.Button()
        Me.btnPreviousValveColumn = New System.Windows.Forms.Button()
        Me.dgvValves = New Aldenor.Dalvirix.DalvirixDataGridView()
        Me.cbxMaxTemp = New System.Windows.Forms.ComboBox()
        Me.dgvValvesGroup = New Aldenor.Dalvirix.DalvirixDataGridView()
        Me.dgcValveType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcPattern = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcBodyRating = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcMaxTemp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcTrim = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cbxBodyRating = New System.Windows.Forms.ComboBox()
        Me.lblBodyRating = New System.Windows.Forms.Label()
        Me.cbxTrim = New System.Windows.Forms.ComboBox()
        Me.lblTrim = New System.Windows.Forms.Label()
        Me.lblMaxTemp = New System.Windows.Forms.Label()
        Me.cbxPattern = New System.Windows.Forms.ComboBox()
        Me.lblPattern = New System.Windows.Forms.Label()
        Me.cbxConnection = New System.Windows.Forms.ComboBox()
        Me.lblValveConnection = New System.Windows.Forms.Label()
        Me.grpValveTypes = New System.Windows.Forms.GroupBox()
        Me.grpOptional = New System.Windows.Forms.GroupBox()
        Me.cbxPipeSize = New System.Windows.Forms.ComboBox()
        Me.lblPipeSize = New System.Windows.Forms.Label()
        Me.cbxLeakageRate = New System.Windows.Forms.ComboBox()
        Me.lblLeakageRate = New System.Windows.Forms.Label()
        Me.cbxLimitsDiffPressure = New System.Windows.Forms.ComboBox()
        Me.lblLimits = New System.Windows.Forms.Label()
        Me.grpApplicationParameters = New System.Windows.Forms.GroupBox()
        Me.btnCalcDifferentialPressure = New System.Windows.Forms.Button()
        Me.lblOutletPressureUnits = New System.Windows.Forms.Label()
        Me.txtOutletPressure = New System.Windows.Forms.TextBox()
        Me.lblOutletPressure = New System.Windows.Forms.Label()
        Me.lblFlowUnits = New System.Windows.Forms.Label()
        Me.lblCvUnits = New System.Windows.Forms.Label()
        Me.lblDiffPressureUnits = New System.Windows.Forms.Label()
        Me.btnCalcFlow = New System.Windows.Forms.Button()
        Me.txtCv = New System.Windows.Forms.TextBox()
        Me.txtDiffPressure = New System.Windows.Forms.TextBox()
        Me.txtFlow = New System.Windows.Forms.TextBox()
        Me.lblDifferentialPressure = New System.Windows.Forms.Label()
        Me.lblFlow = New System.Windows.Forms.Label()
        Me.cbxApplication = New System.Windows.Forms.ComboBox()
        Me.lblApplication = New System.Windows.Forms.Label()
        Me.cbxControl = New System.Windows.Forms.ComboBox()
        Me.lblControl = New System.Windows.Forms.Label()
        Me.cbxMedium = New System.Windows.Forms.ComboBox()
        Me.lblMedium = New System.Windows.Forms.Label()
        CType(Me.pbLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpActuatorSelection.SuspendLayout()
        CType(Me.dgvActuators, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpValveSelection.SuspendLayout()
        CType(Me.dgvValvesEffectiveDpv, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvValves, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvValvesGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpOptional.SuspendLayout()
        Me.grpApplicationParameters.SuspendLayout()
        Me.SuspendLayout()
        '
        'pbLogo
        '
        Me.pbLogo.Image = CType(resources.GetObject("pbLogo.Image"), System.Drawing.Image)
        Me.pbLogo.Location = New System.Drawing.Point(898, 19)
        Me.pbLogo.Name = "pbLogo"
        Me.pbLogo.Size = New System.Drawing.Size(105, 42)
        Me.pbLogo.TabIndex = 39
        Me.pbLogo.TabStop = False
        '
        'grpActuatorSelection
        '
        Me.grpActuatorSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpActuatorSelection.Controls.Add(Me.btnUpdateSchedule)
        Me.grpActuatorSelection.Controls.Add(Me.cbxSafetyFunction)
        Me.grpActuatorSelection.Controls.Add(Me.lblSafetyFunction)
        Me.grpActuatorSelection.Controls.Add(Me.btnAddToSchedule)
        Me.grpActuatorSelection.Controls.Add(Me.cbxCloseOff)
        Me.grpActuatorSelection.Controls.Add(Me.lblCloseOff)
        Me.grpActuatorSelection.Controls.Add(Me.cbxRunningTime)
        Me.grpActuatorSelection.Controls.Add(Me.lblRunningTime)
        Me.grpActuatorSelection.Controls.Add(Me.dgvActuators)
        Me.grpActuatorSelection.Controls.Add(Me.cbxActuatorSignalRange)
        Me.grpActuatorSelection.Controls.Add(Me.lblControlType)
        Me.grpActuatorSelection.Controls.Add(Me.cbxAuxSwitch)
        Me.grpActuatorSelection.Controls.Add(Me.lblAuxillarySwitch)
        Me.grpActuatorSelection.Controls.Add(Me.cbxPowerSource)
        Me.grpActuatorSelection.Controls.Add(Me.lblNominalVoltage)
        Me.grpActuatorSelection.Controls.Add(Me.cbxNemaRating)
        Me.grpActuatorSelection.Controls.Add(Me.lblProtection)
        Me.grpActuatorSelection.Location = New System.Drawing.Point(571, 173)
        Me.grpActuatorSelection.Name = "grpActuatorSelection"
        Me.grpActuatorSelection.Size = New System.Drawing.Size(441, 296)
        Me.grpActuatorSelection.TabIndex = 38
        Me.grpActuatorSelection.TabStop = False
        Me.grpActuatorSelection.Text = "Actuator Selection"
        '
        'btnUpdateSchedule
        '
        Me.btnUpdateSchedule.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdateSchedule.AutoSize = True
        Me.btnUpdateSchedule.Enabled = False
        Me.btnUpdateSchedule.Location = New System.Drawing.Point(209, 262)
        Me.btnUpdateSchedule.Name = "btnUpdateSchedule"
        Me.btnUpdateSchedule.Size = New System.Drawing.Size(109, 23)
        Me.btnUpdateSchedule.TabIndex = 16
        Me.btnUpdateSchedule.Text = "Update Schedule"
        Me.btnUpdateSchedule.UseVisualStyleBackColor = True
        '
        'cbxSafetyFunction
        '
        Me.cbxSafetyFunction.FormattingEnabled = True
        Me.cbxSafetyFunction.Location = New System.Drawing.Point(102, 43)
        Me.cbxSafetyFunction.Name = "cbxSafetyFunction"
        Me.cbxSafetyFunction.Size = New System.Drawing.Size(109, 21)
        Me.cbxSafetyFunction.TabIndex = 3
        '
        'lblSafetyFunction
        '
        Me.lblSafetyFunction.Location = New System.Drawing.Point(4, 45)
        Me.lblSafetyFunction.Name = "lblSafetyFunction"
        Me.lblSafetyFunction.Size = New System.Drawing.Size(92, 13)
        Me.lblSafetyFunction.TabIndex = 2
        Me.lblSafetyFunction.Text = "Safety Function:"
        Me.lblSafetyFunction.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnAddToSchedule
        '
        Me.btnAddToSchedule.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddToSchedule.AutoSize = True
        Me.btnAddToSchedule.Enabled = False
        Me.btnAddToSchedule.Location = New System.Drawing.Point(324, 262)
        Me.btnAddToSchedule.Name = "btnAddToSchedule"
        Me.btnAddToSchedule.Size = New System.Drawing.Size(109, 23)
        Me.btnAddToSchedule.TabIndex = 15
        Me.btnAddToSchedule.Text = "Add To Schedule"
        Me.btnAddToSchedule.UseVisualStyleBackColor = True
        '
        'cbxCloseOff
        '
        Me.cbxCloseOff.FormattingEnabled = True
        Me.cbxCloseOff.Location = New System.Drawing.Point(323, 70)
        Me.cbxCloseOff.Name = "cbxCloseOff"
        Me.cbxCloseOff.Size = New System.Drawing.Size(109, 21)
        Me.cbxCloseOff.TabIndex = 13
        '
        'lblCloseOff
        '
        Me.lblCloseOff.Location = New System.Drawing.Point(232, 72)
        Me.lblCloseOff.Name = "lblCloseOff"
        Me.lblCloseOff.Size = New System.Drawing.Size(85, 13)
        Me.lblCloseOff.TabIndex = 12
        Me.lblCloseOff.Text = "Close Off:"
        Me.lblCloseOff.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxRunningTime
        '
        Me.cbxRunningTime.FormattingEnabled = True
        Me.cbxRunningTime.Location = New System.Drawing.Point(102, 70)
        Me.cbxRunningTime.Name = "cbxRunningTime"
        Me.cbxRunningTime.Size = New System.Drawing.Size(109, 21)
        Me.cbxRunningTime.TabIndex = 5
        '
        'lblRunningTime
        '
        Me.lblRunningTime.Location = New System.Drawing.Point(7, 73)
        Me.lblRunningTime.Name = "lblRunningTime"
        Me.lblRunningTime.Size = New System.Drawing.Size(89, 13)
        Me.lblRunningTime.TabIndex = 4
        Me.lblRunningTime.Text = "Running Time:"
        Me.lblRunningTime.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'dgvActuators
        '
        Me.dgvActuators.AllowUserToAddRows = False
        Me.dgvActuators.AllowUserToDeleteRows = False
        Me.dgvActuators.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvActuators.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvActuators.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvActuators.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgcActuatorPartNumber, Me.dgcActuatorTorqueForce, Me.dgcControl, Me.dgcProtection, Me.dgcDatasheet})
        Me.dgvActuators.IgnoreSelectionChanged = False
        Me.dgvActuators.Location = New System.Drawing.Point(13, 97)
        Me.dgvActuators.Name = "dgvActuators"
        Me.dgvActuators.ReadOnly = True
        Me.dgvActuators.RowHeadersVisible = False
        Me.dgvActuators.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvActuators.Size = New System.Drawing.Size(418, 159)
        Me.dgvActuators.TabIndex = 14
        '
        'dgcActuatorPartNumber
        '
        Me.dgcActuatorPartNumber.DataPropertyName = "ActuatorMfgPartNumber"
        Me.dgcActuatorPartNumber.HeaderText = "Part Number"
        Me.dgcActuatorPartNumber.MinimumWidth = 40
        Me.dgcActuatorPartNumber.Name = "dgcActuatorPartNumber"
        Me.dgcActuatorPartNumber.ReadOnly = True
        Me.dgcActuatorPartNumber.Width = 91
        '
        'dgcActuatorTorqueForce
        '
        Me.dgcActuatorTorqueForce.DataPropertyName = "ActuatorTorqueForce"
        Me.dgcActuatorTorqueForce.HeaderText = "Torque/Force"
        Me.dgcActuatorTorqueForce.Name = "dgcActuatorTorqueForce"
        Me.dgcActuatorTorqueForce.ReadOnly = True
        Me.dgcActuatorTorqueForce.Width = 98
        '
        'dgcControl
        '
        Me.dgcControl.DataPropertyName = "ActuatorSignalRangeText"
        Me.dgcControl.HeaderText = "Control"
        Me.dgcControl.Name = "dgcControl"
        Me.dgcControl.ReadOnly = True
        Me.dgcControl.Width = 65
        '
        'dgcProtection
        '
        Me.dgcProtection.DataPropertyName = "ActuatorNemaRatingText"
        Me.dgcProtection.HeaderText = "Nema Rating"
        Me.dgcProtection.Name = "dgcProtection"
        Me.dgcProtection.ReadOnly = True
        Me.dgcProtection.Width = 94
        '
        'dgcDatasheet
        '
        Me.dgcDatasheet.DataPropertyName = "ActuatorDatasheet"
        Me.dgcDatasheet.HeaderText = "Datasheet"
        Me.dgcDatasheet.Name = "dgcDatasheet"
        Me.dgcDatasheet.ReadOnly = True
        Me.dgcDatasheet.Width = 81
        '
        'cbxActuatorSignalRange
        '
        Me.cbxActuatorSignalRange.FormattingEnabled = True
        Me.cbxActuatorSignalRange.Location = New System.Drawing.Point(102, 16)
        Me.cbxActuatorSignalRange.Name = "cbxActuatorSignalRange"
        Me.cbxActuatorSignalRange.Size = New System.Drawing.Size(109, 21)
        Me.cbxActuatorSignalRange.TabIndex = 11
        '
        'lblControlType
        '
        Me.lblControlType.Location = New System.Drawing.Point(11, 19)
        Me.lblControlType.Name = "lblControlType"
        Me.lblControlType.Size = New System.Drawing.Size(85, 13)
        Me.lblControlType.TabIndex = 10
        Me.lblControlType.Text = "Control Type:"
        Me.lblControlType.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxAuxSwitch
        '
        Me.cbxAuxSwitch.FormattingEnabled = True
        Me.cbxAuxSwitch.Location = New System.Drawing.Point(323, 16)
        Me.cbxAuxSwitch.Name = "cbxAuxSwitch"
        Me.cbxAuxSwitch.Size = New System.Drawing.Size(109, 21)
        Me.cbxAuxSwitch.TabIndex = 9
        '
        'lblAuxillarySwitch
        '
        Me.lblAuxillarySwitch.Location = New System.Drawing.Point(217, 19)
        Me.lblAuxillarySwitch.Name = "lblAuxillarySwitch"
        Me.lblAuxillarySwitch.Size = New System.Drawing.Size(100, 13)
        Me.lblAuxillarySwitch.TabIndex = 8
        Me.lblAuxillarySwitch.Text = "Auxillary Switch:"
        Me.lblAuxillarySwitch.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxPowerSource
        '
        Me.cbxPowerSource.FormattingEnabled = True
        Me.cbxPowerSource.Location = New System.Drawing.Point(323, 43)
        Me.cbxPowerSource.Name = "cbxPowerSource"
        Me.cbxPowerSource.Size = New System.Drawing.Size(109, 21)
        Me.cbxPowerSource.TabIndex = 1
        '
        'lblNominalVoltage
        '
        Me.lblNominalVoltage.Location = New System.Drawing.Point(222, 46)
        Me.lblNominalVoltage.Name = "lblNominalVoltage"
        Me.lblNominalVoltage.Size = New System.Drawing.Size(95, 13)
        Me.lblNominalVoltage.TabIndex = 0
        Me.lblNominalVoltage.Text = "Nominal Voltage:"
        Me.lblNominalVoltage.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxNemaRating
        '
        Me.cbxNemaRating.FormattingEnabled = True
        Me.cbxNemaRating.Location = New System.Drawing.Point(102, 80)
        Me.cbxNemaRating.Name = "cbxNemaRating"
        Me.cbxNemaRating.Size = New System.Drawing.Size(109, 21)
        Me.cbxNemaRating.TabIndex = 7
        '
        'lblProtection
        '
        Me.lblProtection.Location = New System.Drawing.Point(10, 83)
        Me.lblProtection.Name = "lblProtection"
        Me.lblProtection.Size = New System.Drawing.Size(86, 13)
        Me.lblProtection.TabIndex = 6
        Me.lblProtection.Text = "Nema Rating:"
        Me.lblProtection.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpValveSelection
        '
        Me.grpValveSelection.Controls.Add(Me.btnViewValvePdf)
        Me.grpValveSelection.Controls.Add(Me.pnlCondRecommendedColor)
        Me.grpValveSelection.Controls.Add(Me.pnlRecommendedColor)
        Me.grpValveSelection.Controls.Add(Me.lblRecommendedKey)
        Me.grpValveSelection.Controls.Add(Me.lblCondRecommendedKey)
        Me.grpValveSelection.Controls.Add(Me.cbxBodySize)
        Me.grpValveSelection.Controls.Add(Me.lblBodySize)
        Me.grpValveSelection.Controls.Add(Me.lblEffectiveDpv)
        Me.grpValveSelection.Controls.Add(Me.dgvValvesEffectiveDpv)
        Me.grpValveSelection.Controls.Add(Me.btnNextValveColumn)
        Me.grpValveSelection.Controls.Add(Me.btnPreviousValveColumn)
        Me.grpValveSelection.Controls.Add(Me.dgvValves)
        Me.grpValveSelection.Controls.Add(Me.cbxMaxTemp)
        Me.grpValveSelection.Controls.Add(Me.dgvValvesGroup)
        Me.grpValveSelection.Controls.Add(Me.cbxBodyRating)
        Me.grpValveSelection.Controls.Add(Me.lblBodyRating)
        Me.grpValveSelection.Controls.Add(Me.cbxTrim)
        Me.grpValveSelection.Controls.Add(Me.lblTrim)
        Me.grpValveSelection.Controls.Add(Me.lblMaxTemp)
        Me.grpValveSelection.Controls.Add(Me.cbxPattern)
        Me.grpValveSelection.Controls.Add(Me.lblPattern)
        Me.grpValveSelection.Controls.Add(Me.cbxConnection)
        Me.grpValveSelection.Controls.Add(Me.lblValveConnection)
        Me.grpValveSelection.Location = New System.Drawing.Point(3, 173)
        Me.grpValveSelection.Name = "grpValveSelection"
        Me.grpValveSelection.Size = New System.Drawing.Size(563, 296)
        Me.grpValveSelection.TabIndex = 37
        Me.grpValveSelection.TabStop = False
        Me.grpValveSelection.Text = "Valve Selection"
        '
        'btnViewValvePdf
        '
        Me.btnViewValvePdf.Enabled = False
        Me.btnViewValvePdf.Location = New System.Drawing.Point(380, 62)
        Me.btnViewValvePdf.Name = "btnViewValvePdf"
        Me.btnViewValvePdf.Size = New System.Drawing.Size(116, 23)
        Me.btnViewValvePdf.TabIndex = 23
        Me.btnViewValvePdf.Text = "View Valve PDF..."
        Me.btnViewValvePdf.UseVisualStyleBackColor = True
        '
        'pnlCondRecommendedColor
        '
        Me.pnlCondRecommendedColor.BackColor = System.Drawing.Color.Orange
        Me.pnlCondRecommendedColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlCondRecommendedColor.Location = New System.Drawing.Point(11, 276)
        Me.pnlCondRecommendedColor.Name = "pnlCondRecommendedColor"
        Me.pnlCondRecommendedColor.Size = New System.Drawing.Size(15, 11)
        Me.pnlCondRecommendedColor.TabIndex = 22
        '
        'pnlRecommendedColor
        '
        Me.pnlRecommendedColor.BackColor = System.Drawing.Color.LightGreen
        Me.pnlRecommendedColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlRecommendedColor.Location = New System.Drawing.Point(11, 261)
        Me.pnlRecommendedColor.Name = "pnlRecommendedColor"
        Me.pnlRecommendedColor.Size = New System.Drawing.Size(15, 11)
        Me.pnlRecommendedColor.TabIndex = 21
        '
        'lblRecommendedKey
        '
        Me.lblRecommendedKey.AutoSize = True
        Me.lblRecommendedKey.Location = New System.Drawing.Point(32, 260)
        Me.lblRecommendedKey.Name = "lblRecommendedKey"
        Me.lblRecommendedKey.Size = New System.Drawing.Size(126, 13)
        Me.lblRecommendedKey.TabIndex = 20
        Me.lblRecommendedKey.Text = "Recommended Selection"
        '
        'lblCondRecommendedKey
        '
        Me.lblCondRecommendedKey.AutoSize = True
        Me.lblCondRecommendedKey.Location = New System.Drawing.Point(32, 275)
        Me.lblCondRecommendedKey.Name = "lblCondRecommendedKey"
        Me.lblCondRecommendedKey.Size = New System.Drawing.Size(141, 13)
        Me.lblCondRecommendedKey.TabIndex = 19
        Me.lblCondRecommendedKey.Text = "Conditionally Recommended"
        '
        'cbxBodySize
        '
        Me.cbxBodySize.FormattingEnabled = True
        Me.cbxBodySize.Location = New System.Drawing.Point(446, 43)
        Me.cbxBodySize.Name = "cbxBodySize"
        Me.cbxBodySize.Size = New System.Drawing.Size(92, 21)
        Me.cbxBodySize.TabIndex = 11
        '
        'lblBodySize
        '
        Me.lblBodySize.Location = New System.Drawing.Point(375, 46)
        Me.lblBodySize.Name = "lblBodySize"
        Me.lblBodySize.Size = New System.Drawing.Size(65, 13)
        Me.lblBodySize.TabIndex = 10
        Me.lblBodySize.Text = "Body Size:"
        Me.lblBodySize.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblEffectiveDpv
        '
        Me.lblEffectiveDpv.Location = New System.Drawing.Point(173, 267)
        Me.lblEffectiveDpv.Name = "lblEffectiveDpv"
        Me.lblEffectiveDpv.Size = New System.Drawing.Size(128, 13)
        Me.lblEffectiveDpv.TabIndex = 17
        Me.lblEffectiveDpv.Text = "Effective Dpv:"
        Me.lblEffectiveDpv.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'dgvValvesEffectiveDpv
        '
        Me.dgvValvesEffectiveDpv.AllowUserToAddRows = False
        Me.dgvValvesEffectiveDpv.AllowUserToDeleteRows = False
        Me.dgvValvesEffectiveDpv.AllowUserToResizeColumns = False
        Me.dgvValvesEffectiveDpv.AllowUserToResizeRows = False
        Me.dgvValvesEffectiveDpv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvValvesEffectiveDpv.ColumnHeadersVisible = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvValvesEffectiveDpv.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgvValvesEffectiveDpv.IgnoreSelectionChanged = False
        Me.dgvValvesEffectiveDpv.Location = New System.Drawing.Point(307, 257)
        Me.dgvValvesEffectiveDpv.Name = "dgvValvesEffectiveDpv"
        Me.dgvValvesEffectiveDpv.ReadOnly = True
        Me.dgvValvesEffectiveDpv.RowHeadersVisible = False
        Me.dgvValvesEffectiveDpv.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.dgvValvesEffectiveDpv.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvValvesEffectiveDpv.Size = New System.Drawing.Size(249, 24)
        Me.dgvValvesEffectiveDpv.TabIndex = 18
        '
        'btnNextValveColumn
        '
        Me.btnNextValveColumn.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNextValveColumn.Location = New System.Drawing.Point(528, 70)
        Me.btnNextValveColumn.Name = "btnNextValveColumn"
        Me.btnNextValveColumn.Size = New System.Drawing.Size(28, 20)
        Me.btnNextValveColumn.TabIndex = 14
        Me.btnNextValveColumn.Text = ">>"
        Me.btnNextValveColumn.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnNextValveColumn.UseVisualStyleBackColor = True
        '
        'btnPreviousValveColumn
        '
        Me.btnPreviousValveColumn.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPreviousValveColumn.Location = New System.Drawing.Point(307, 70)
        Me.btnPreviousValveColumn.Name = "btnPreviousValveColumn"
        Me.btnPreviousValveColumn.Size = New System.Drawing.Size(28, 20)
        Me.btnPreviousValveColumn.TabIndex = 13
        Me.btnPreviousValveColumn.Text = "<<"
        Me.btnPreviousValveColumn.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnPreviousValveColumn.UseVisualStyleBackColor = True
        '
        'dgvValves
        '
        Me.dgvValves.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvValves.IgnoreSelectionChanged = False
        Me.dgvValves.Location = New System.Drawing.Point(307, 90)
        Me.dgvValves.Name = "dgvValves"
        Me.dgvValves.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvValves.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvValves.Size = New System.Drawing.Size(249, 168)
        Me.dgvValves.TabIndex = 16
        '
        'cbxMaxTemp
        '
        Me.cbxMaxTemp.FormattingEnabled = True
        Me.cbxMaxTemp.Location = New System.Drawing.Point(446, 16)
        Me.cbxMaxTemp.Name = "cbxMaxTemp"
        Me.cbxMaxTemp.Size = New System.Drawing.Size(92, 21)
        Me.cbxMaxTemp.TabIndex = 9
        '
        'dgvValvesGroup
        '
        Me.dgvValvesGroup.AllowUserToAddRows = False
        Me.dgvValvesGroup.AllowUserToDeleteRows = False
        Me.dgvValvesGroup.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvValvesGroup.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvValvesGroup.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvValvesGroup.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgcValveType, Me.dgcPattern, Me.dgcBodyRating, Me.dgcMaxTemp, Me.dgcTrim})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvValvesGroup.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgvValvesGroup.IgnoreSelectionChanged = False
        Me.dgvValvesGroup.Location = New System.Drawing.Point(3, 103)
        Me.dgvValvesGroup.Name = "dgvValvesGroup"
        Me.dgvValvesGroup.ReadOnly = True
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvValvesGroup.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvValvesGroup.RowHeadersVisible = False
        Me.dgvValvesGroup.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.dgvValvesGroup.Size = New System.Drawing.Size(305, 155)
        Me.dgvValvesGroup.TabIndex = 15
        '
        'dgcValveType
        '
        Me.dgcValveType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.dgcValveType.DataPropertyName = "ValveBodyStyleText"
        Me.dgcValveType.HeaderText = "Type"
        Me.dgcValveType.MinimumWidth = 45
        Me.dgcValveType.Name = "dgcValveType"
        Me.dgcValveType.ReadOnly = True
        Me.dgcValveType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgcValveType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgcValveType.Width = 45
        '
        'dgcPattern
        '
        Me.dgcPattern.DataPropertyName = "ValvePatternText"
        Me.dgcPattern.HeaderText = "Pattern"
        Me.dgcPattern.Name = "dgcPattern"
        Me.dgcPattern.ReadOnly = True
        Me.dgcPattern.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgcPattern.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgcPattern.Width = 47
        '
        'dgcBodyRating
        '
        Me.dgcBodyRating.DataPropertyName = "ValveBodyRatingText"
        Me.dgcBodyRating.HeaderText = "PN / Ps"
        Me.dgcBodyRating.Name = "dgcBodyRating"
        Me.dgcBodyRating.ReadOnly = True
        Me.dgcBodyRating.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgcBodyRating.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgcBodyRating.Width = 51
        '
        'dgcMaxTemp
        '
        Me.dgcMaxTemp.DataPropertyName = "ValveMaxTempText"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.dgcMaxTemp.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgcMaxTemp.HeaderText = "Max Temp"
        Me.dgcMaxTemp.Name = "dgcMaxTemp"
        Me.dgcMaxTemp.ReadOnly = True
        Me.dgcMaxTemp.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgcMaxTemp.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgcMaxTemp.Width = 63
        '
        'dgcTrim
        '
        Me.dgcTrim.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgcTrim.DataPropertyName = "ValveBodyTrimText"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.dgcTrim.DefaultCellStyle = DataGridViewCellStyle4
        Me.dgcTrim.HeaderText = "Trim"
        Me.dgcTrim.Name = "dgcTrim"
        Me.dgcTrim.ReadOnly = True
        Me.dgcTrim.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgcTrim.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgvValvesGroup.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.ColumnHeaderSelect
        '
        'cbxBodyRating
        '
        Me.cbxBodyRating.FormattingEnabled = True
        Me.cbxBodyRating.Location = New System.Drawing.Point(263, 43)
        Me.cbxBodyRating.Name = "cbxBodyRating"
        Me.cbxBodyRating.Size = New System.Drawing.Size(106, 21)
        Me.cbxBodyRating.TabIndex = 7
        '
        'lblBodyRating
        '
        Me.lblBodyRating.Location = New System.Drawing.Point(182, 46)
        Me.lblBodyRating.Name = "lblBodyRating"
        Me.lblBodyRating.Size = New System.Drawing.Size(75, 13)
        Me.lblBodyRating.TabIndex = 6
        Me.lblBodyRating.Text = "Body Rating:"
        Me.lblBodyRating.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxTrim
        '
        Me.cbxTrim.FormattingEnabled = True
        Me.cbxTrim.Location = New System.Drawing.Point(55, 43)
        Me.cbxTrim.Name = "cbxTrim"
        Me.cbxTrim.Size = New System.Drawing.Size(121, 21)
        Me.cbxTrim.TabIndex = 3
        '
        'lblTrim
        '
        Me.lblTrim.Location = New System.Drawing.Point(7, 46)
        Me.lblTrim.Name = "lblTrim"
        Me.lblTrim.Size = New System.Drawing.Size(42, 13)
        Me.lblTrim.TabIndex = 2
        Me.lblTrim.Text = "Trim:"
        Me.lblTrim.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblMaxTemp
        '
        Me.lblMaxTemp.Location = New System.Drawing.Point(375, 19)
        Me.lblMaxTemp.Name = "lblMaxTemp"
        Me.lblMaxTemp.Size = New System.Drawing.Size(65, 13)
        Me.lblMaxTemp.TabIndex = 8
        Me.lblMaxTemp.Text = "Max Temp:"
        Me.lblMaxTemp.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxPattern
        '
        Me.cbxPattern.FormattingEnabled = True
        Me.cbxPattern.Location = New System.Drawing.Point(55, 16)
        Me.cbxPattern.Name = "cbxPattern"
        Me.cbxPattern.Size = New System.Drawing.Size(121, 21)
        Me.cbxPattern.TabIndex = 1
        '
        'lblPattern
        '
        Me.lblPattern.Location = New System.Drawing.Point(5, 19)
        Me.lblPattern.Name = "lblPattern"
        Me.lblPattern.Size = New System.Drawing.Size(44, 13)
        Me.lblPattern.TabIndex = 0
        Me.lblPattern.Text = "Pattern:"
        Me.lblPattern.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxConnection
        '
        Me.cbxConnection.FormattingEnabled = True
        Me.cbxConnection.Location = New System.Drawing.Point(263, 16)
        Me.cbxConnection.Name = "cbxConnection"
        Me.cbxConnection.Size = New System.Drawing.Size(106, 21)
        Me.cbxConnection.TabIndex = 5
        '
        'lblValveConnection
        '
        Me.lblValveConnection.Location = New System.Drawing.Point(182, 19)
        Me.lblValveConnection.Name = "lblValveConnection"
        Me.lblValveConnection.Size = New System.Drawing.Size(75, 13)
        Me.lblValveConnection.TabIndex = 4
        Me.lblValveConnection.Text = "Connection:"
        Me.lblValveConnection.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpValveTypes
        '
        Me.grpValveTypes.Location = New System.Drawing.Point(3, 0)
        Me.grpValveTypes.Name = "grpValveTypes"
        Me.grpValveTypes.Size = New System.Drawing.Size(857, 67)
        Me.grpValveTypes.TabIndex = 34
        Me.grpValveTypes.TabStop = False
        Me.grpValveTypes.Text = "Preselection for valve sizing"
        '
        'grpOptional
        '
        Me.grpOptional.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpOptional.Controls.Add(Me.cbxPipeSize)
        Me.grpOptional.Controls.Add(Me.lblPipeSize)
        Me.grpOptional.Controls.Add(Me.cbxLeakageRate)
        Me.grpOptional.Controls.Add(Me.lblLeakageRate)
        Me.grpOptional.Controls.Add(Me.cbxLimitsDiffPressure)
        Me.grpOptional.Controls.Add(Me.lblLimits)
        Me.grpOptional.Location = New System.Drawing.Point(571, 71)
        Me.grpOptional.Name = "grpOptional"
        Me.grpOptional.Size = New System.Drawing.Size(440, 101)
        Me.grpOptional.TabIndex = 36
        Me.grpOptional.TabStop = False
        Me.grpOptional.Text = "Optional"
        '
        'cbxPipeSize
        '
        Me.cbxPipeSize.FormattingEnabled = True
        Me.cbxPipeSize.Location = New System.Drawing.Point(182, 46)
        Me.cbxPipeSize.Name = "cbxPipeSize"
        Me.cbxPipeSize.Size = New System.Drawing.Size(121, 21)
        Me.cbxPipeSize.TabIndex = 3
        '
        'lblPipeSize
        '
        Me.lblPipeSize.Location = New System.Drawing.Point(19, 49)
        Me.lblPipeSize.Name = "lblPipeSize"
        Me.lblPipeSize.Size = New System.Drawing.Size(157, 13)
        Me.lblPipeSize.TabIndex = 2
        Me.lblPipeSize.Text = "Pipe Size:"
        Me.lblPipeSize.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxLeakageRate
        '
        Me.cbxLeakageRate.FormattingEnabled = True
        Me.cbxLeakageRate.Location = New System.Drawing.Point(110, 72)
        Me.cbxLeakageRate.Name = "cbxLeakageRate"
        Me.cbxLeakageRate.Size = New System.Drawing.Size(161, 21)
        Me.cbxLeakageRate.TabIndex = 5
        '
        'lblLeakageRate
        '
        Me.lblLeakageRate.Location = New System.Drawing.Point(4, 75)
        Me.lblLeakageRate.Name = "lblLeakageRate"
        Me.lblLeakageRate.Size = New System.Drawing.Size(100, 13)
        Me.lblLeakageRate.TabIndex = 4
        Me.lblLeakageRate.Text = "Leakage Rate:"
        Me.lblLeakageRate.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxLimitsDiffPressure
        '
        Me.cbxLimitsDiffPressure.FormattingEnabled = True
        Me.cbxLimitsDiffPressure.Location = New System.Drawing.Point(182, 19)
        Me.cbxLimitsDiffPressure.Name = "cbxLimitsDiffPressure"
        Me.cbxLimitsDiffPressure.Size = New System.Drawing.Size(121, 21)
        Me.cbxLimitsDiffPressure.TabIndex = 1
        '
        'lblLimits
        '
        Me.lblLimits.Location = New System.Drawing.Point(16, 23)
        Me.lblLimits.Name = "lblLimits"
        Me.lblLimits.Size = New System.Drawing.Size(160, 13)
        Me.lblLimits.TabIndex = 0
        Me.lblLimits.Text = "Limits for Differential Pressure:"
        Me.lblLimits.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpApplicationParameters
        '
        Me.grpApplicationParameters.Controls.Add(Me.btnCalcDifferentialPressure)
        Me.grpApplicationParameters.Controls.Add(Me.lblOutletPressureUnits)
        Me.grpApplicationParameters.Controls.Add(Me.txtOutletPressure)
        Me.grpApplicationParameters.Controls.Add(Me.lblOutletPressure)
        Me.grpApplicationParameters.Controls.Add(Me.lblFlowUnits)
        Me.grpApplicationParameters.Controls.Add(Me.lblCvUnits)
        Me.grpApplicationParameters.Controls.Add(Me.lblDiffPressureUnits)
        Me.grpApplicationParameters.Controls.Add(Me.btnCalcFlow)
        Me.grpApplicationParameters.Controls.Add(Me.txtCv)
        Me.grpApplicationParameters.Controls.Add(Me.txtDiffPressure)
        Me.grpApplicationParameters.Controls.Add(Me.txtFlow)
        Me.grpApplicationParameters.Controls.Add(Me.lblDifferentialPressure)
        Me.grpApplicationParameters.Controls.Add(Me.lblFlow)
        Me.grpApplicationParameters.Controls.Add(Me.cbxApplication)
        Me.grpApplicationParameters.Controls.Add(Me.lblApplication)
        Me.grpApplicationParameters.Controls.Add(Me.cbxControl)
        Me.grpApplicationParameters.Controls.Add(Me.lblControl)
        Me.grpApplicationParameters.Controls.Add(Me.cbxMedium)
        Me.grpApplicationParameters.Controls.Add(Me.lblMedium)
        Me.grpApplicationParameters.Location = New System.Drawing.Point(3, 71)
        Me.grpApplicationParameters.Name = "grpApplicationParameters"
        Me.grpApplicationParameters.Size = New System.Drawing.Size(562, 101)
        Me.grpApplicationParameters.TabIndex = 35
        Me.grpApplicationParameters.TabStop = False
        Me.grpApplicationParameters.Text = "Application Parameter"
        '
        'btnCalcDifferentialPressure
        '
        Me.btnCalcDifferentialPressure.Location = New System.Drawing.Point(466, 41)
        Me.btnCalcDifferentialPressure.Name = "btnCalcDifferentialPressure"
        Me.btnCalcDifferentialPressure.Size = New System.Drawing.Size(46, 22)
        Me.btnCalcDifferentialPressure.TabIndex = 13
        Me.btnCalcDifferentialPressure.Text = "Calc..."
        Me.btnCalcDifferentialPressure.UseVisualStyleBackColor = True
        '
        'lblOutletPressureUnits
        '
        Me.lblOutletPressureUnits.AutoSize = True
        Me.lblOutletPressureUnits.Location = New System.Drawing.Point(423, 70)
        Me.lblOutletPressureUnits.Name = "lblOutletPressureUnits"
        Me.lblOutletPressureUnits.Size = New System.Drawing.Size(22, 13)
        Me.lblOutletPressureUnits.TabIndex = 16
        Me.lblOutletPressureUnits.Text = "bar"
        '
        'txtOutletPressure
        '
        Me.txtOutletPressure.Location = New System.Drawing.Point(353, 67)
        Me.txtOutletPressure.Name = "txtOutletPressure"
        Me.txtOutletPressure.Size = New System.Drawing.Size(64, 20)
        Me.txtOutletPressure.TabIndex = 15
        Me.txtOutletPressure.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblOutletPressure
        '
        Me.lblOutletPressure.Location = New System.Drawing.Point(237, 72)
        Me.lblOutletPressure.Name = "lblOutletPressure"
        Me.lblOutletPressure.Size = New System.Drawing.Size(110, 13)
        Me.lblOutletPressure.TabIndex = 14
        Me.lblOutletPressure.Text = "Outlet Pressure:"
        Me.lblOutletPressure.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFlowUnits
        '
        Me.lblFlowUnits.AutoSize = True
        Me.lblFlowUnits.Location = New System.Drawing.Point(423, 19)
        Me.lblFlowUnits.Name = "lblFlowUnits"
        Me.lblFlowUnits.Size = New System.Drawing.Size(31, 13)
        Me.lblFlowUnits.TabIndex = 8
        Me.lblFlowUnits.Text = "GPM"
        '
        'lblCvUnits
        '
        Me.lblCvUnits.AutoSize = True
        Me.lblCvUnits.Location = New System.Drawing.Point(518, 72)
        Me.lblCvUnits.Name = "lblCvUnits"
        Me.lblCvUnits.Size = New System.Drawing.Size(23, 13)
        Me.lblCvUnits.TabIndex = 18
        Me.lblCvUnits.Text = "Cv:"
        '
        'lblDiffPressureUnits
        '
        Me.lblDiffPressureUnits.AutoSize = True
        Me.lblDiffPressureUnits.Location = New System.Drawing.Point(423, 46)
        Me.lblDiffPressureUnits.Name = "lblDiffPressureUnits"
        Me.lblDiffPressureUnits.Size = New System.Drawing.Size(20, 13)
        Me.lblDiffPressureUnits.TabIndex = 12
        Me.lblDiffPressureUnits.Text = "psi"
        '
        'btnCalcFlow
        '
        Me.btnCalcFlow.AutoSize = True
        Me.btnCalcFlow.Location = New System.Drawing.Point(466, 13)
        Me.btnCalcFlow.Name = "btnCalcFlow"
        Me.btnCalcFlow.Size = New System.Drawing.Size(47, 23)
        Me.btnCalcFlow.TabIndex = 9
        Me.btnCalcFlow.Text = "Calc..."
        Me.btnCalcFlow.UseVisualStyleBackColor = True
        '
        'txtCv
        '
        Me.txtCv.Location = New System.Drawing.Point(466, 69)
        Me.txtCv.Name = "txtCv"
        Me.txtCv.Size = New System.Drawing.Size(46, 20)
        Me.txtCv.TabIndex = 17
        Me.txtCv.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtDiffPressure
        '
        Me.txtDiffPressure.Location = New System.Drawing.Point(353, 41)
        Me.txtDiffPressure.Name = "txtDiffPressure"
        Me.txtDiffPressure.Size = New System.Drawing.Size(64, 20)
        Me.txtDiffPressure.TabIndex = 11
        Me.txtDiffPressure.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtFlow
        '
        Me.txtFlow.Location = New System.Drawing.Point(353, 15)
        Me.txtFlow.Name = "txtFlow"
        Me.txtFlow.Size = New System.Drawing.Size(64, 20)
        Me.txtFlow.TabIndex = 7
        Me.txtFlow.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDifferentialPressure
        '
        Me.lblDifferentialPressure.Location = New System.Drawing.Point(231, 46)
        Me.lblDifferentialPressure.Name = "lblDifferentialPressure"
        Me.lblDifferentialPressure.Size = New System.Drawing.Size(116, 13)
        Me.lblDifferentialPressure.TabIndex = 10
        Me.lblDifferentialPressure.Text = "Differential Pressure:"
        Me.lblDifferentialPressure.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFlow
        '
        Me.lblFlow.Location = New System.Drawing.Point(240, 18)
        Me.lblFlow.Name = "lblFlow"
        Me.lblFlow.Size = New System.Drawing.Size(107, 13)
        Me.lblFlow.TabIndex = 6
        Me.lblFlow.Text = "Flow:"
        Me.lblFlow.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxApplication
        '
        Me.cbxApplication.FormattingEnabled = True
        Me.cbxApplication.Location = New System.Drawing.Point(89, 69)
        Me.cbxApplication.Name = "cbxApplication"
        Me.cbxApplication.Size = New System.Drawing.Size(136, 21)
        Me.cbxApplication.TabIndex = 5
        '
        'lblApplication
        '
        Me.lblApplication.Location = New System.Drawing.Point(3, 72)
        Me.lblApplication.Name = "lblApplication"
        Me.lblApplication.Size = New System.Drawing.Size(80, 13)
        Me.lblApplication.TabIndex = 4
        Me.lblApplication.Text = "Application:"
        Me.lblApplication.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxControl
        '
        Me.cbxControl.FormattingEnabled = True
        Me.cbxControl.Location = New System.Drawing.Point(89, 43)
        Me.cbxControl.Name = "cbxControl"
        Me.cbxControl.Size = New System.Drawing.Size(136, 21)
        Me.cbxControl.TabIndex = 3
        '
        'lblControl
        '
        Me.lblControl.Location = New System.Drawing.Point(8, 46)
        Me.lblControl.Name = "lblControl"
        Me.lblControl.Size = New System.Drawing.Size(75, 16)
        Me.lblControl.TabIndex = 2
        Me.lblControl.Text = "Control:"
        Me.lblControl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxMedium
        '
        Me.cbxMedium.FormattingEnabled = True
        Me.cbxMedium.Location = New System.Drawing.Point(89, 16)
        Me.cbxMedium.Name = "cbxMedium"
        Me.cbxMedium.Size = New System.Drawing.Size(136, 21)
        Me.cbxMedium.TabIndex = 1
        '
        'lblMedium
        '
        Me.lblMedium.Location = New System.Drawing.Point(4, 19)
        Me.lblMedium.Name = "lblMedium"
        Me.lblMedium.Size = New System.Drawing.Size(79, 13)
        Me.lblMedium.TabIndex = 0
        Me.lblMedium.Text = "Medium:"
        Me.lblMedium.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'uctWaterAssemblyPartSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pbLogo)
        Me.Controls.Add(Me.grpActuatorSelection)
        Me.Controls.Add(Me.grpValveSelection)
        Me.Controls.Add(Me.grpValveTypes)
        Me.Controls.Add(Me.grpOptional)
        Me.Controls.Add(Me.grpApplicationParameters)
        Me.Name = "uctWaterAssemblyPartSelection"
        Me.Size = New System.Drawing.Size(1015, 477)
        CType(Me.pbLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpActuatorSelection.ResumeLayout(False)
        Me.grpActuatorSelection.PerformLayout()
        CType(Me.dgvActuators, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpValveSelection.ResumeLayout(False)
        Me.grpValveSelection.PerformLayout()
        CType(Me.dgvValvesEffectiveDpv, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvValves, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvValvesGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpOptional.ResumeLayout(False)
        Me.grpApplicationParameters.ResumeLayout(False)
        Me.grpApplicationParameters.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
