<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctDamperActuatorRetrofitPartSelection
    Inherits DalvirixPartSelector

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uctDamperActuatorRetrofitPartSelection))
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.grpValveAccessoryAndLinkageSelection = New System.Windows.Forms.GroupBox()
        Me.txtValveAccessoryDisclaimer = New System.Windows.Forms.TextBox()
        Me.dgvValveAccessories = New DalvirixDataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcTorque2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcControlSignal2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcAuxSwitch2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcCloseOffPressure = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcActuator2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcActQty = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcLinkage = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cbxAuxilliarySwitch = New System.Windows.Forms.ComboBox()
        Me.lblAuxilliarySwitch = New System.Windows.Forms.Label()
        Me.cbxNominalVoltage = New System.Windows.Forms.ComboBox()
        Me.lblNominalVoltage = New System.Windows.Forms.Label()
        Me.cbxControlSignal = New System.Windows.Forms.ComboBox()
        Me.lblControlSignal = New System.Windows.Forms.Label()
        Me.cbxType = New System.Windows.Forms.ComboBox()
        Me.lblType = New System.Windows.Forms.Label()
        Me.grpDamperActuatorSelection = New System.Windows.Forms.GroupBox()
        Me.txtDamperActuatorDisclaimer = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtRemarks = New System.Windows.Forms.TextBox()
        Me.dgvDamperActuators = New DalvirixDataGridView()
        Me.dgcActuatorFamily = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcTorque = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcRunTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcControlSignal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcAuxSwitch = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcDatasheet2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcActuator = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgcAccessory = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grpDamperActuatorApplication = New System.Windows.Forms.GroupBox()
        Me.cbxActuatorModelNumber = New System.Windows.Forms.ComboBox()
        Me.lblActuatorModelNumber = New System.Windows.Forms.Label()
        Me.cbxDamperActuatorManufacturer = New System.Windows.Forms.ComboBox()
        Me.lblDamperActuatorManufacturer = New System.Windows.Forms.Label()
        Me.pbLogo = New System.Windows.Forms.PictureBox()
        Me.grpDamperActuatorRetrofitTypes = New System.Windows.Forms.GroupBox()
        Me.grpValveApplication = New System.Windows.Forms.GroupBox()
        Me.txtValveDescAndConfig = New System.Windows.Forms.TextBox()
        Me.cbxValveManufacturer = New System.Windows.Forms.ComboBox()
        Me.lblValveManufacturer = New System.Windows.Forms.Label()
        Me.lblValveDescAndConfig = New System.Windows.Forms.Label()
        Me.cbxValveModelNumber = New System.Windows.Forms.ComboBox()
        Me.lblValveModelNumber = New System.Windows.Forms.Label()
        Me.cbxValveType = New System.Windows.Forms.ComboBox()
        Me.lblValveType = New System.Windows.Forms.Label()
        Me.cbxValveSize = New System.Windows.Forms.ComboBox()
        Me.lblValveSize = New System.Windows.Forms.Label()
        Me.cbxCloseOffPressure = New System.Windows.Forms.ComboBox()
        Me.lblCloseOffPressure = New System.Windows.Forms.Label()
        Me.grpValveAccessoryAndLinkageSelection.SuspendLayout()
        CType(Me.dgvValveAccessories, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDamperActuatorSelection.SuspendLayout()
        CType(Me.dgvDamperActuators, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpDamperActuatorApplication.SuspendLayout()
        CType(Me.pbLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpValveApplication.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpValveAccessoryAndLinkageSelection
        '
        Me.grpValveAccessoryAndLinkageSelection.Controls.Add(Me.txtValveAccessoryDisclaimer)
        Me.grpValveAccessoryAndLinkageSelection.Controls.Add(Me.dgvValveAccessories)
        Me.grpValveAccessoryAndLinkageSelection.Controls.Add(Me.cbxAuxilliarySwitch)
        Me.grpValveAccessoryAndLinkageSelection.Controls.Add(Me.lblAuxilliarySwitch)
        Me.grpValveAccessoryAndLinkageSelection.Controls.Add(Me.cbxNominalVoltage)
        Me.grpValveAccessoryAndLinkageSelection.Controls.Add(Me.lblNominalVoltage)
        Me.grpValveAccessoryAndLinkageSelection.Controls.Add(Me.cbxControlSignal)
        Me.grpValveAccessoryAndLinkageSelection.Controls.Add(Me.lblControlSignal)
        Me.grpValveAccessoryAndLinkageSelection.Controls.Add(Me.cbxType)
        Me.grpValveAccessoryAndLinkageSelection.Controls.Add(Me.lblType)
        Me.grpValveAccessoryAndLinkageSelection.Enabled = False
        Me.grpValveAccessoryAndLinkageSelection.Location = New System.Drawing.Point(500, 239)
        Me.grpValveAccessoryAndLinkageSelection.Name = "grpValveAccessoryAndLinkageSelection"
        Me.grpValveAccessoryAndLinkageSelection.Size = New System.Drawing.Size(487, 232)
        Me.grpValveAccessoryAndLinkageSelection.TabIndex = 49
        Me.grpValveAccessoryAndLinkageSelection.TabStop = False
        Me.grpValveAccessoryAndLinkageSelection.Text = "Valve Accessory && Linkage Selection"
        '
        'txtValveAccessoryDisclaimer
        '
        Me.txtValveAccessoryDisclaimer.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtValveAccessoryDisclaimer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtValveAccessoryDisclaimer.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtValveAccessoryDisclaimer.Location = New System.Drawing.Point(9, 189)
        Me.txtValveAccessoryDisclaimer.Multiline = True
        Me.txtValveAccessoryDisclaimer.Name = "txtValveAccessoryDisclaimer"
        Me.txtValveAccessoryDisclaimer.Size = New System.Drawing.Size(464, 37)
        Me.txtValveAccessoryDisclaimer.TabIndex = 45
        Me.txtValveAccessoryDisclaimer.Text = resources.GetString("txtValveAccessoryDisclaimer.Text")
        '
        'dgvValveAccessories
        '
        Me.dgvValveAccessories.AllowUserToAddRows = False
        Me.dgvValveAccessories.AllowUserToDeleteRows = False
        Me.dgvValveAccessories.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvValveAccessories.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.dgvValveAccessories.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvValveAccessories.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.dgcTorque2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.dgcControlSignal2, Me.dgcAuxSwitch2, Me.dgcCloseOffPressure, Me.DataGridViewTextBoxColumn7, Me.dgcActuator2, Me.dgcActQty, Me.dgcLinkage})
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvValveAccessories.DefaultCellStyle = DataGridViewCellStyle11
        Me.dgvValveAccessories.IgnoreSelectionChanged = False
        Me.dgvValveAccessories.Location = New System.Drawing.Point(9, 90)
        Me.dgvValveAccessories.Name = "dgvValveAccessories"
        Me.dgvValveAccessories.ReadOnly = True
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvValveAccessories.RowHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.dgvValveAccessories.RowHeadersVisible = False
        Me.dgvValveAccessories.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.dgvValveAccessories.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvValveAccessories.Size = New System.Drawing.Size(464, 99)
        Me.dgvValveAccessories.TabIndex = 44
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "ValveBodyStyleText"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Actuator Family"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 45
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgcTorque2
        '
        Me.dgcTorque2.DataPropertyName = "ValvePatternText"
        Me.dgcTorque2.HeaderText = "Torque"
        Me.dgcTorque2.Name = "dgcTorque2"
        Me.dgcTorque2.ReadOnly = True
        Me.dgcTorque2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgcTorque2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "ValveBodyRatingText"
        Me.DataGridViewTextBoxColumn3.HeaderText = "Run Time"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "ValveMaxTempText"
        Me.DataGridViewTextBoxColumn4.HeaderText = "Type"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgcControlSignal2
        '
        Me.dgcControlSignal2.DataPropertyName = "ValveBodyTrimText"
        Me.dgcControlSignal2.HeaderText = "Control Signal"
        Me.dgcControlSignal2.Name = "dgcControlSignal2"
        Me.dgcControlSignal2.ReadOnly = True
        Me.dgcControlSignal2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgcControlSignal2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgcAuxSwitch2
        '
        Me.dgcAuxSwitch2.HeaderText = "Aux Switch"
        Me.dgcAuxSwitch2.Name = "dgcAuxSwitch2"
        Me.dgcAuxSwitch2.ReadOnly = True
        '
        'dgcCloseOffPressure
        '
        Me.dgcCloseOffPressure.HeaderText = "Close Off Pressure"
        Me.dgcCloseOffPressure.Name = "dgcCloseOffPressure"
        Me.dgcCloseOffPressure.ReadOnly = True
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Datasheet"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        '
        'dgcActuator2
        '
        Me.dgcActuator2.HeaderText = "Actuator"
        Me.dgcActuator2.Name = "dgcActuator2"
        Me.dgcActuator2.ReadOnly = True
        '
        'dgcActQty
        '
        Me.dgcActQty.HeaderText = "ActQty"
        Me.dgcActQty.Name = "dgcActQty"
        Me.dgcActQty.ReadOnly = True
        '
        'dgcLinkage
        '
        Me.dgcLinkage.HeaderText = "Linkage"
        Me.dgcLinkage.Name = "dgcLinkage"
        Me.dgcLinkage.ReadOnly = True
        '
        'cbxAuxilliarySwitch
        '
        Me.cbxAuxilliarySwitch.FormattingEnabled = True
        Me.cbxAuxilliarySwitch.Location = New System.Drawing.Point(125, 63)
        Me.cbxAuxilliarySwitch.Name = "cbxAuxilliarySwitch"
        Me.cbxAuxilliarySwitch.Size = New System.Drawing.Size(109, 21)
        Me.cbxAuxilliarySwitch.TabIndex = 39
        '
        'lblAuxilliarySwitch
        '
        Me.lblAuxilliarySwitch.Location = New System.Drawing.Point(3, 65)
        Me.lblAuxilliarySwitch.Name = "lblAuxilliarySwitch"
        Me.lblAuxilliarySwitch.Size = New System.Drawing.Size(116, 13)
        Me.lblAuxilliarySwitch.TabIndex = 38
        Me.lblAuxilliarySwitch.Text = "Auxilliary Switch:"
        Me.lblAuxilliarySwitch.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxNominalVoltage
        '
        Me.cbxNominalVoltage.FormattingEnabled = True
        Me.cbxNominalVoltage.Location = New System.Drawing.Point(125, 33)
        Me.cbxNominalVoltage.Name = "cbxNominalVoltage"
        Me.cbxNominalVoltage.Size = New System.Drawing.Size(109, 21)
        Me.cbxNominalVoltage.TabIndex = 43
        '
        'lblNominalVoltage
        '
        Me.lblNominalVoltage.BackColor = System.Drawing.SystemColors.Control
        Me.lblNominalVoltage.Location = New System.Drawing.Point(3, 36)
        Me.lblNominalVoltage.Name = "lblNominalVoltage"
        Me.lblNominalVoltage.Size = New System.Drawing.Size(116, 13)
        Me.lblNominalVoltage.TabIndex = 42
        Me.lblNominalVoltage.Text = "Nominal Voltage:"
        Me.lblNominalVoltage.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxControlSignal
        '
        Me.cbxControlSignal.FormattingEnabled = True
        Me.cbxControlSignal.Location = New System.Drawing.Point(361, 33)
        Me.cbxControlSignal.Name = "cbxControlSignal"
        Me.cbxControlSignal.Size = New System.Drawing.Size(109, 21)
        Me.cbxControlSignal.TabIndex = 41
        '
        'lblControlSignal
        '
        Me.lblControlSignal.Location = New System.Drawing.Point(255, 36)
        Me.lblControlSignal.Name = "lblControlSignal"
        Me.lblControlSignal.Size = New System.Drawing.Size(100, 13)
        Me.lblControlSignal.TabIndex = 40
        Me.lblControlSignal.Text = "Control Signal:"
        Me.lblControlSignal.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxType
        '
        Me.cbxType.FormattingEnabled = True
        Me.cbxType.Location = New System.Drawing.Point(361, 63)
        Me.cbxType.Name = "cbxType"
        Me.cbxType.Size = New System.Drawing.Size(109, 21)
        Me.cbxType.TabIndex = 37
        '
        'lblType
        '
        Me.lblType.Location = New System.Drawing.Point(255, 66)
        Me.lblType.Name = "lblType"
        Me.lblType.Size = New System.Drawing.Size(100, 13)
        Me.lblType.TabIndex = 36
        Me.lblType.Text = "Type:"
        Me.lblType.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpDamperActuatorSelection
        '
        Me.grpDamperActuatorSelection.Controls.Add(Me.txtDamperActuatorDisclaimer)
        Me.grpDamperActuatorSelection.Controls.Add(Me.Label5)
        Me.grpDamperActuatorSelection.Controls.Add(Me.txtRemarks)
        Me.grpDamperActuatorSelection.Controls.Add(Me.dgvDamperActuators)
        Me.grpDamperActuatorSelection.Enabled = False
        Me.grpDamperActuatorSelection.Location = New System.Drawing.Point(7, 239)
        Me.grpDamperActuatorSelection.Name = "grpDamperActuatorSelection"
        Me.grpDamperActuatorSelection.Size = New System.Drawing.Size(487, 232)
        Me.grpDamperActuatorSelection.TabIndex = 48
        Me.grpDamperActuatorSelection.TabStop = False
        Me.grpDamperActuatorSelection.Text = "Damper Actuator Selection"
        '
        'txtDamperActuatorDisclaimer
        '
        Me.txtDamperActuatorDisclaimer.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtDamperActuatorDisclaimer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDamperActuatorDisclaimer.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDamperActuatorDisclaimer.Location = New System.Drawing.Point(13, 189)
        Me.txtDamperActuatorDisclaimer.Multiline = True
        Me.txtDamperActuatorDisclaimer.Name = "txtDamperActuatorDisclaimer"
        Me.txtDamperActuatorDisclaimer.Size = New System.Drawing.Size(464, 37)
        Me.txtDamperActuatorDisclaimer.TabIndex = 36
        Me.txtDamperActuatorDisclaimer.Text = resources.GetString("txtDamperActuatorDisclaimer.Text")
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Location = New System.Drawing.Point(6, 155)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 13)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "Remarks:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtRemarks
        '
        Me.txtRemarks.Location = New System.Drawing.Point(69, 152)
        Me.txtRemarks.Multiline = True
        Me.txtRemarks.Name = "txtRemarks"
        Me.txtRemarks.Size = New System.Drawing.Size(408, 37)
        Me.txtRemarks.TabIndex = 34
        '
        'dgvDamperActuators
        '
        Me.dgvDamperActuators.AllowUserToAddRows = False
        Me.dgvDamperActuators.AllowUserToDeleteRows = False
        Me.dgvDamperActuators.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvDamperActuators.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvDamperActuators.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDamperActuators.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgcActuatorFamily, Me.dgcTorque, Me.dgcRunTime, Me.dgcType, Me.dgcControlSignal, Me.dgcAuxSwitch, Me.dgcDatasheet2, Me.dgcActuator, Me.dgcAccessory})
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvDamperActuators.DefaultCellStyle = DataGridViewCellStyle8
        Me.dgvDamperActuators.IgnoreSelectionChanged = False
        Me.dgvDamperActuators.Location = New System.Drawing.Point(13, 19)
        Me.dgvDamperActuators.Name = "dgvDamperActuators"
        Me.dgvDamperActuators.ReadOnly = True
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvDamperActuators.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.dgvDamperActuators.RowHeadersVisible = False
        Me.dgvDamperActuators.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.dgvDamperActuators.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvDamperActuators.Size = New System.Drawing.Size(464, 133)
        Me.dgvDamperActuators.TabIndex = 33
        '
        'dgcActuatorFamily
        '
        Me.dgcActuatorFamily.DataPropertyName = "ValveBodyStyleText"
        Me.dgcActuatorFamily.HeaderText = "Actuator Family"
        Me.dgcActuatorFamily.MinimumWidth = 45
        Me.dgcActuatorFamily.Name = "dgcActuatorFamily"
        Me.dgcActuatorFamily.ReadOnly = True
        Me.dgcActuatorFamily.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgcActuatorFamily.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgcTorque
        '
        Me.dgcTorque.DataPropertyName = "ValvePatternText"
        Me.dgcTorque.HeaderText = "Torque"
        Me.dgcTorque.Name = "dgcTorque"
        Me.dgcTorque.ReadOnly = True
        Me.dgcTorque.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgcTorque.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgcRunTime
        '
        Me.dgcRunTime.DataPropertyName = "ValveBodyRatingText"
        Me.dgcRunTime.HeaderText = "Run Time"
        Me.dgcRunTime.Name = "dgcRunTime"
        Me.dgcRunTime.ReadOnly = True
        Me.dgcRunTime.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgcRunTime.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgcType
        '
        Me.dgcType.DataPropertyName = "ValveMaxTempText"
        Me.dgcType.HeaderText = "Type"
        Me.dgcType.Name = "dgcType"
        Me.dgcType.ReadOnly = True
        Me.dgcType.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgcType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgcControlSignal
        '
        Me.dgcControlSignal.DataPropertyName = "ValveBodyTrimText"
        Me.dgcControlSignal.HeaderText = "Control Signal"
        Me.dgcControlSignal.Name = "dgcControlSignal"
        Me.dgcControlSignal.ReadOnly = True
        Me.dgcControlSignal.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgcControlSignal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgcAuxSwitch
        '
        Me.dgcAuxSwitch.HeaderText = "Aux Switch"
        Me.dgcAuxSwitch.Name = "dgcAuxSwitch"
        Me.dgcAuxSwitch.ReadOnly = True
        '
        'dgcDatasheet2
        '
        Me.dgcDatasheet2.HeaderText = "Datasheet"
        Me.dgcDatasheet2.Name = "dgcDatasheet2"
        Me.dgcDatasheet2.ReadOnly = True
        '
        'dgcActuator
        '
        Me.dgcActuator.HeaderText = "Actuator"
        Me.dgcActuator.Name = "dgcActuator"
        Me.dgcActuator.ReadOnly = True
        '
        'dgcAccessory
        '
        Me.dgcAccessory.HeaderText = "Accessory"
        Me.dgcAccessory.Name = "dgcAccessory"
        Me.dgcAccessory.ReadOnly = True
        '
        'grpDamperActuatorApplication
        '
        Me.grpDamperActuatorApplication.Controls.Add(Me.cbxActuatorModelNumber)
        Me.grpDamperActuatorApplication.Controls.Add(Me.lblActuatorModelNumber)
        Me.grpDamperActuatorApplication.Controls.Add(Me.cbxDamperActuatorManufacturer)
        Me.grpDamperActuatorApplication.Controls.Add(Me.lblDamperActuatorManufacturer)
        Me.grpDamperActuatorApplication.Enabled = False
        Me.grpDamperActuatorApplication.Location = New System.Drawing.Point(7, 79)
        Me.grpDamperActuatorApplication.Name = "grpDamperActuatorApplication"
        Me.grpDamperActuatorApplication.Size = New System.Drawing.Size(487, 154)
        Me.grpDamperActuatorApplication.TabIndex = 47
        Me.grpDamperActuatorApplication.TabStop = False
        Me.grpDamperActuatorApplication.Text = "Damper Actuator Application"
        '
        'cbxActuatorModelNumber
        '
        Me.cbxActuatorModelNumber.FormattingEnabled = True
        Me.cbxActuatorModelNumber.Location = New System.Drawing.Point(191, 67)
        Me.cbxActuatorModelNumber.Name = "cbxActuatorModelNumber"
        Me.cbxActuatorModelNumber.Size = New System.Drawing.Size(109, 21)
        Me.cbxActuatorModelNumber.TabIndex = 33
        '
        'lblActuatorModelNumber
        '
        Me.lblActuatorModelNumber.Location = New System.Drawing.Point(48, 69)
        Me.lblActuatorModelNumber.Name = "lblActuatorModelNumber"
        Me.lblActuatorModelNumber.Size = New System.Drawing.Size(137, 13)
        Me.lblActuatorModelNumber.TabIndex = 32
        Me.lblActuatorModelNumber.Text = "Actuator Model Number:"
        Me.lblActuatorModelNumber.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxDamperActuatorManufacturer
        '
        Me.cbxDamperActuatorManufacturer.FormattingEnabled = True
        Me.cbxDamperActuatorManufacturer.Location = New System.Drawing.Point(191, 33)
        Me.cbxDamperActuatorManufacturer.Name = "cbxDamperActuatorManufacturer"
        Me.cbxDamperActuatorManufacturer.Size = New System.Drawing.Size(109, 21)
        Me.cbxDamperActuatorManufacturer.TabIndex = 35
        '
        'lblDamperActuatorManufacturer
        '
        Me.lblDamperActuatorManufacturer.Location = New System.Drawing.Point(26, 36)
        Me.lblDamperActuatorManufacturer.Name = "lblDamperActuatorManufacturer"
        Me.lblDamperActuatorManufacturer.Size = New System.Drawing.Size(159, 13)
        Me.lblDamperActuatorManufacturer.TabIndex = 34
        Me.lblDamperActuatorManufacturer.Text = "Damper Actuator Manufacturer:"
        Me.lblDamperActuatorManufacturer.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pbLogo
        '
        Me.pbLogo.Image = CType(resources.GetObject("pbLogo.Image"), System.Drawing.Image)
        Me.pbLogo.Location = New System.Drawing.Point(902, 25)
        Me.pbLogo.Name = "pbLogo"
        Me.pbLogo.Size = New System.Drawing.Size(105, 42)
        Me.pbLogo.TabIndex = 46
        Me.pbLogo.TabStop = False
        '
        'grpDamperActuatorRetrofitTypes
        '
        Me.grpDamperActuatorRetrofitTypes.Location = New System.Drawing.Point(7, 6)
        Me.grpDamperActuatorRetrofitTypes.Name = "grpDamperActuatorRetrofitTypes"
        Me.grpDamperActuatorRetrofitTypes.Size = New System.Drawing.Size(857, 67)
        Me.grpDamperActuatorRetrofitTypes.TabIndex = 45
        Me.grpDamperActuatorRetrofitTypes.TabStop = False
        Me.grpDamperActuatorRetrofitTypes.Text = "Preselection for Damper Actuator Retrofit"
        '
        'grpValveApplication
        '
        Me.grpValveApplication.Controls.Add(Me.txtValveDescAndConfig)
        Me.grpValveApplication.Controls.Add(Me.cbxValveManufacturer)
        Me.grpValveApplication.Controls.Add(Me.lblValveManufacturer)
        Me.grpValveApplication.Controls.Add(Me.lblValveDescAndConfig)
        Me.grpValveApplication.Controls.Add(Me.cbxValveModelNumber)
        Me.grpValveApplication.Controls.Add(Me.lblValveModelNumber)
        Me.grpValveApplication.Controls.Add(Me.cbxValveType)
        Me.grpValveApplication.Controls.Add(Me.lblValveType)
        Me.grpValveApplication.Controls.Add(Me.cbxValveSize)
        Me.grpValveApplication.Controls.Add(Me.lblValveSize)
        Me.grpValveApplication.Controls.Add(Me.cbxCloseOffPressure)
        Me.grpValveApplication.Controls.Add(Me.lblCloseOffPressure)
        Me.grpValveApplication.Enabled = False
        Me.grpValveApplication.Location = New System.Drawing.Point(500, 79)
        Me.grpValveApplication.Name = "grpValveApplication"
        Me.grpValveApplication.Size = New System.Drawing.Size(487, 154)
        Me.grpValveApplication.TabIndex = 50
        Me.grpValveApplication.TabStop = False
        Me.grpValveApplication.Text = "Valve Application"
        '
        'txtValveDescAndConfig
        '
        Me.txtValveDescAndConfig.Location = New System.Drawing.Point(361, 94)
        Me.txtValveDescAndConfig.Name = "txtValveDescAndConfig"
        Me.txtValveDescAndConfig.Size = New System.Drawing.Size(109, 20)
        Me.txtValveDescAndConfig.TabIndex = 37
        '
        'cbxValveManufacturer
        '
        Me.cbxValveManufacturer.FormattingEnabled = True
        Me.cbxValveManufacturer.Location = New System.Drawing.Point(125, 63)
        Me.cbxValveManufacturer.Name = "cbxValveManufacturer"
        Me.cbxValveManufacturer.Size = New System.Drawing.Size(109, 21)
        Me.cbxValveManufacturer.TabIndex = 29
        '
        'lblValveManufacturer
        '
        Me.lblValveManufacturer.Location = New System.Drawing.Point(3, 65)
        Me.lblValveManufacturer.Name = "lblValveManufacturer"
        Me.lblValveManufacturer.Size = New System.Drawing.Size(116, 13)
        Me.lblValveManufacturer.TabIndex = 28
        Me.lblValveManufacturer.Text = "Valve Manufacturer:"
        Me.lblValveManufacturer.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblValveDescAndConfig
        '
        Me.lblValveDescAndConfig.Location = New System.Drawing.Point(235, 95)
        Me.lblValveDescAndConfig.Name = "lblValveDescAndConfig"
        Me.lblValveDescAndConfig.Size = New System.Drawing.Size(120, 13)
        Me.lblValveDescAndConfig.TabIndex = 36
        Me.lblValveDescAndConfig.Text = "Valve Desc. && Config.:"
        Me.lblValveDescAndConfig.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxValveModelNumber
        '
        Me.cbxValveModelNumber.FormattingEnabled = True
        Me.cbxValveModelNumber.Location = New System.Drawing.Point(125, 93)
        Me.cbxValveModelNumber.Name = "cbxValveModelNumber"
        Me.cbxValveModelNumber.Size = New System.Drawing.Size(109, 21)
        Me.cbxValveModelNumber.TabIndex = 31
        '
        'lblValveModelNumber
        '
        Me.lblValveModelNumber.Location = New System.Drawing.Point(6, 96)
        Me.lblValveModelNumber.Name = "lblValveModelNumber"
        Me.lblValveModelNumber.Size = New System.Drawing.Size(113, 13)
        Me.lblValveModelNumber.TabIndex = 30
        Me.lblValveModelNumber.Text = "Valve Model Number:"
        Me.lblValveModelNumber.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxValveType
        '
        Me.cbxValveType.FormattingEnabled = True
        Me.cbxValveType.Location = New System.Drawing.Point(125, 33)
        Me.cbxValveType.Name = "cbxValveType"
        Me.cbxValveType.Size = New System.Drawing.Size(109, 21)
        Me.cbxValveType.TabIndex = 35
        '
        'lblValveType
        '
        Me.lblValveType.BackColor = System.Drawing.SystemColors.Control
        Me.lblValveType.Location = New System.Drawing.Point(6, 36)
        Me.lblValveType.Name = "lblValveType"
        Me.lblValveType.Size = New System.Drawing.Size(113, 13)
        Me.lblValveType.TabIndex = 34
        Me.lblValveType.Text = "Valve Type:"
        Me.lblValveType.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxValveSize
        '
        Me.cbxValveSize.FormattingEnabled = True
        Me.cbxValveSize.Location = New System.Drawing.Point(361, 33)
        Me.cbxValveSize.Name = "cbxValveSize"
        Me.cbxValveSize.Size = New System.Drawing.Size(109, 21)
        Me.cbxValveSize.TabIndex = 33
        '
        'lblValveSize
        '
        Me.lblValveSize.Location = New System.Drawing.Point(255, 36)
        Me.lblValveSize.Name = "lblValveSize"
        Me.lblValveSize.Size = New System.Drawing.Size(100, 13)
        Me.lblValveSize.TabIndex = 32
        Me.lblValveSize.Text = "Valve Size:"
        Me.lblValveSize.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxCloseOffPressure
        '
        Me.cbxCloseOffPressure.FormattingEnabled = True
        Me.cbxCloseOffPressure.Location = New System.Drawing.Point(361, 63)
        Me.cbxCloseOffPressure.Name = "cbxCloseOffPressure"
        Me.cbxCloseOffPressure.Size = New System.Drawing.Size(109, 21)
        Me.cbxCloseOffPressure.TabIndex = 27
        '
        'lblCloseOffPressure
        '
        Me.lblCloseOffPressure.Location = New System.Drawing.Point(255, 66)
        Me.lblCloseOffPressure.Name = "lblCloseOffPressure"
        Me.lblCloseOffPressure.Size = New System.Drawing.Size(100, 13)
        Me.lblCloseOffPressure.TabIndex = 26
        Me.lblCloseOffPressure.Text = "Close Off Pressure:"
        Me.lblCloseOffPressure.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'uctDamperActuatorRetrofitPartSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpValveApplication)
        Me.Controls.Add(Me.grpValveAccessoryAndLinkageSelection)
        Me.Controls.Add(Me.grpDamperActuatorSelection)
        Me.Controls.Add(Me.grpDamperActuatorApplication)
        Me.Controls.Add(Me.pbLogo)
        Me.Controls.Add(Me.grpDamperActuatorRetrofitTypes)
        Me.Name = "uctDamperActuatorRetrofitPartSelection"
        Me.Size = New System.Drawing.Size(1015, 477)
        Me.grpValveAccessoryAndLinkageSelection.ResumeLayout(False)
        Me.grpValveAccessoryAndLinkageSelection.PerformLayout()
        CType(Me.dgvValveAccessories, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDamperActuatorSelection.ResumeLayout(False)
        Me.grpDamperActuatorSelection.PerformLayout()
        CType(Me.dgvDamperActuators, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpDamperActuatorApplication.ResumeLayout(False)
        CType(Me.pbLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpValveApplication.ResumeLayout(False)
        Me.grpValveApplication.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grpValveAccessoryAndLinkageSelection As System.Windows.Forms.GroupBox
    Friend WithEvents grpDamperActuatorSelection As System.Windows.Forms.GroupBox
    Friend WithEvents grpDamperActuatorApplication As System.Windows.Forms.GroupBox
    Friend WithEvents pbLogo As System.Windows.Forms.PictureBox
    Friend WithEvents grpDamperActuatorRetrofitTypes As System.Windows.Forms.GroupBox
    Friend WithEvents grpValveApplication As System.Windows.Forms.GroupBox
    Friend WithEvents cbxActuatorModelNumber As System.Windows.Forms.ComboBox
    Friend WithEvents lblActuatorModelNumber As System.Windows.Forms.Label
    Friend WithEvents cbxDamperActuatorManufacturer As System.Windows.Forms.ComboBox
    Friend WithEvents lblDamperActuatorManufacturer As System.Windows.Forms.Label
    Friend WithEvents cbxValveManufacturer As System.Windows.Forms.ComboBox
    Friend WithEvents lblValveManufacturer As System.Windows.Forms.Label
    Friend WithEvents lblValveDescAndConfig As System.Windows.Forms.Label
    Friend WithEvents cbxValveModelNumber As System.Windows.Forms.ComboBox
    Friend WithEvents lblValveModelNumber As System.Windows.Forms.Label
    Friend WithEvents cbxValveType As System.Windows.Forms.ComboBox
    Friend WithEvents lblValveType As System.Windows.Forms.Label
    Friend WithEvents cbxValveSize As System.Windows.Forms.ComboBox
    Friend WithEvents lblValveSize As System.Windows.Forms.Label
    Friend WithEvents cbxCloseOffPressure As System.Windows.Forms.ComboBox
    Friend WithEvents lblCloseOffPressure As System.Windows.Forms.Label
    Friend WithEvents cbxAuxilliarySwitch As System.Windows.Forms.ComboBox
    Friend WithEvents lblAuxilliarySwitch As System.Windows.Forms.Label
    Friend WithEvents cbxNominalVoltage As System.Windows.Forms.ComboBox
    Friend WithEvents lblNominalVoltage As System.Windows.Forms.Label
    Friend WithEvents cbxControlSignal As System.Windows.Forms.ComboBox
    Friend WithEvents lblControlSignal As System.Windows.Forms.Label
    Friend WithEvents cbxType As System.Windows.Forms.ComboBox
    Friend WithEvents lblType As System.Windows.Forms.Label
    Friend WithEvents txtRemarks As System.Windows.Forms.TextBox
    Friend WithEvents dgvDamperActuators As DalvirixDataGridView
    Friend WithEvents txtDamperActuatorDisclaimer As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents dgvValveAccessories As DalvirixDataGridView
    Friend WithEvents dgcActuatorFamily As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcTorque As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcRunTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcControlSignal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcAuxSwitch As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcDatasheet2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcActuator As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcAccessory As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txtValveAccessoryDisclaimer As System.Windows.Forms.TextBox
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcTorque2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcControlSignal2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcAuxSwitch2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcCloseOffPressure As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcActuator2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcActQty As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgcLinkage As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txtValveDescAndConfig As System.Windows.Forms.TextBox

End Class
