Partial Public Class frmDsPartFindValve
    Inherits Aldenor.Applications.DesignerSuite.frmDsPartFind

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkHasPositioner = New System.Windows.Forms.CheckBox()
        Me.chkHasFeedback = New System.Windows.Forms.CheckBox()
        Me.chkHasFailSafe = New System.Windows.Forms.CheckBox()
        Me.cbxPositionFeedback = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cbxStrokeMovement = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbxAuxSwitches = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbxSignalSubType = New System.Windows.Forms.ComboBox()
        Me.cbxSignal = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbxPowerSource = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbxSubType = New System.Windows.Forms.ComboBox()
        Me.cbxType = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.optValveAssemblies = New System.Windows.Forms.RadioButton()
        Me.optValveBodies = New System.Windows.Forms.RadioButton()
        Me.cbxProductLine = New System.Windows.Forms.ComboBox()
        Me.lblProductLine = New System.Windows.Forms.Label()
        Me.grpActuatorProperties = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbxActuatorSignalRange = New System.Windows.Forms.ComboBox()
        Me.grpValveBodyProperties = New System.Windows.Forms.GroupBox()
        Me.optMediumSteam = New System.Windows.Forms.RadioButton()
        Me.optMediumLiquid = New System.Windows.Forms.RadioButton()
        Me.cbxBodyRating = New System.Windows.Forms.ComboBox()
        Me.cbxBodySize = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cbxFlowCharacteristics = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cbxBodyStyle = New System.Windows.Forms.ComboBox()
        Me.cbxBodyMaterial = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cbxConnection = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cbxPattern = New System.Windows.Forms.ComboBox()
        Me.lblFailSafePosition = New System.Windows.Forms.Label()
        Me.cbxFailSafePosition = New System.Windows.Forms.ComboBox()
        Me.txtCv = New System.Windows.Forms.TextBox()
        Me.txtCvMin = New System.Windows.Forms.TextBox()
        Me.txtCvMax = New System.Windows.Forms.TextBox()
        Me.nudCvMin = New System.Windows.Forms.NumericUpDown()
        Me.nudCvMax = New System.Windows.Forms.NumericUpDown()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.btnCvCalc = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.grpCv = New System.Windows.Forms.GroupBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.chkCvRange = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optActuators = New System.Windows.Forms.RadioButton()
        Me.pbxImage2 = New System.Windows.Forms.PictureBox()
        Me.pbxImage1 = New System.Windows.Forms.PictureBox()
        Me.nudSystemPressure = New System.Windows.Forms.NumericUpDown()
        Me.chkSystemPressure = New System.Windows.Forms.CheckBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.nudFlowGpm = New System.Windows.Forms.NumericUpDown()
        Me.nudLbsHr = New System.Windows.Forms.NumericUpDown()
        Me.nudSteamInletPressure = New System.Windows.Forms.NumericUpDown()
        Me.grpActualPressureDrop = New System.Windows.Forms.GroupBox()
        Me.optLbsHr = New System.Windows.Forms.RadioButton()
        Me.optFlowGpm = New System.Windows.Forms.RadioButton()
        Me.lblImages = New System.Windows.Forms.Label()
        Me.chkNewConstructionParts = New System.Windows.Forms.CheckBox()
        Me.chkAssemblyHasPositioner = New System.Windows.Forms.CheckBox()
        Me.lblAssemblySignalRange = New System.Windows.Forms.Label()
        Me.cbxAssemblySignalRange = New System.Windows.Forms.ComboBox()
        Me.btnOptions = New System.Windows.Forms.Button()
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFilters.SuspendLayout()
        Me.grpActuatorProperties.SuspendLayout()
        Me.grpValveBodyProperties.SuspendLayout()
        CType(Me.nudCvMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCvMax, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpCv.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.pbxImage2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxImage1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSystemPressure, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudFlowGpm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLbsHr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSteamInletPressure, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpActualPressureDrop.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbxManufacturer
        '
        Me.cbxManufacturer.Size = New System.Drawing.Size(221, 21)
        Me.cbxManufacturer.TabIndex = 0
        '
        'txtPartNumber
        '
        Me.txtPartNumber.Size = New System.Drawing.Size(221, 20)
        Me.txtPartNumber.TabIndex = 1
        '
        'dgParts
        '
        Me.dgParts.Location = New System.Drawing.Point(8, 470)
        Me.dgParts.Size = New System.Drawing.Size(896, 50)
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Location = New System.Drawing.Point(630, 314)
        Me.btnRefresh.Size = New System.Drawing.Size(88, 23)
        Me.btnRefresh.TabIndex = 11
        Me.btnRefresh.Visible = False
        '
        'chkAutoRefresh
        '
        Me.chkAutoRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAutoRefresh.AutoSize = True
        Me.chkAutoRefresh.Location = New System.Drawing.Point(538, 318)
        Me.chkAutoRefresh.Size = New System.Drawing.Size(88, 17)
        Me.chkAutoRefresh.TabIndex = 10
        Me.chkAutoRefresh.Visible = False
        '
        'chkTopParts
        '
        Me.chkTopParts.AutoSize = True
        Me.chkTopParts.Location = New System.Drawing.Point(521, 60)
        Me.chkTopParts.Size = New System.Drawing.Size(126, 17)
        '
        'chkTestedParts
        '
        Me.chkTestedParts.AutoSize = True
        Me.chkTestedParts.Location = New System.Drawing.Point(521, 37)
        Me.chkTestedParts.Size = New System.Drawing.Size(140, 17)
        '
        'grpFilters
        '
        Me.grpFilters.Controls.Add(Me.lblAssemblySignalRange)
        Me.grpFilters.Controls.Add(Me.cbxAssemblySignalRange)
        Me.grpFilters.Controls.Add(Me.chkAssemblyHasPositioner)
        Me.grpFilters.Controls.Add(Me.grpActualPressureDrop)
        Me.grpFilters.Controls.Add(Me.grpValveBodyProperties)
        Me.grpFilters.Controls.Add(Me.nudSystemPressure)
        Me.grpFilters.Controls.Add(Me.chkSystemPressure)
        Me.grpFilters.Controls.Add(Me.grpActuatorProperties)
        Me.grpFilters.Controls.Add(Me.lblFailSafePosition)
        Me.grpFilters.Controls.Add(Me.cbxFailSafePosition)
        Me.grpFilters.Location = New System.Drawing.Point(8, 122)
        Me.grpFilters.Size = New System.Drawing.Size(727, 342)
        Me.grpFilters.TabIndex = 7
        Me.grpFilters.Text = "Filter By"
        Me.grpFilters.Controls.SetChildIndex(Me.cbxFailSafePosition, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.lblFailSafePosition, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.grpActuatorProperties, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.btnRefresh, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.chkSystemPressure, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.nudSystemPressure, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.grpValveBodyProperties, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.grpActualPressureDrop, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.chkAutoRefresh, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.chkAssemblyHasPositioner, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.cbxAssemblySignalRange, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.lblAssemblySignalRange, 0)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(824, 528)
        Me.btnCancel.TabIndex = 12
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(744, 528)
        Me.btnOk.TabIndex = 11
        '
        'lblMatchCount
        '
        Me.lblMatchCount.Location = New System.Drawing.Point(8, 528)
        '
        'cbxPdfType
        '
        Me.cbxPdfType.Location = New System.Drawing.Point(198, 531)
        Me.cbxPdfType.TabIndex = 9
        '
        'btnResetFilters
        '
        Me.btnResetFilters.Location = New System.Drawing.Point(663, 528)
        Me.btnResetFilters.TabIndex = 10
        '
        'btnViewPdf
        '
        Me.btnViewPdf.Location = New System.Drawing.Point(120, 528)
        Me.btnViewPdf.TabIndex = 8
        '
        'chkHasPositioner
        '
        Me.chkHasPositioner.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkHasPositioner.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkHasPositioner.Location = New System.Drawing.Point(264, 174)
        Me.chkHasPositioner.Name = "chkHasPositioner"
        Me.chkHasPositioner.Size = New System.Drawing.Size(144, 24)
        Me.chkHasPositioner.TabIndex = 12
        Me.chkHasPositioner.Text = "Actuator Has Positioner"
        Me.chkHasPositioner.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkHasFeedback
        '
        Me.chkHasFeedback.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkHasFeedback.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkHasFeedback.Location = New System.Drawing.Point(264, 150)
        Me.chkHasFeedback.Name = "chkHasFeedback"
        Me.chkHasFeedback.Size = New System.Drawing.Size(144, 24)
        Me.chkHasFeedback.TabIndex = 11
        Me.chkHasFeedback.Text = "Actuator Has Feedback"
        Me.chkHasFeedback.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkHasFailSafe
        '
        Me.chkHasFailSafe.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkHasFailSafe.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkHasFailSafe.Location = New System.Drawing.Point(264, 126)
        Me.chkHasFailSafe.Name = "chkHasFailSafe"
        Me.chkHasFailSafe.Size = New System.Drawing.Size(144, 24)
        Me.chkHasFailSafe.TabIndex = 10
        Me.chkHasFailSafe.Text = "Actuator Has Fail Safe"
        Me.chkHasFailSafe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxPositionFeedback
        '
        Me.cbxPositionFeedback.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxPositionFeedback.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPositionFeedback.Location = New System.Drawing.Point(114, 198)
        Me.cbxPositionFeedback.MaxLength = 32
        Me.cbxPositionFeedback.Name = "cbxPositionFeedback"
        Me.cbxPositionFeedback.Size = New System.Drawing.Size(138, 21)
        Me.cbxPositionFeedback.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 201)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(98, 13)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Position Feedback:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxStrokeMovement
        '
        Me.cbxStrokeMovement.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxStrokeMovement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxStrokeMovement.Location = New System.Drawing.Point(114, 174)
        Me.cbxStrokeMovement.MaxLength = 32
        Me.cbxStrokeMovement.Name = "cbxStrokeMovement"
        Me.cbxStrokeMovement.Size = New System.Drawing.Size(138, 21)
        Me.cbxStrokeMovement.TabIndex = 8
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(14, 177)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(94, 13)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "Stroke Movement:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxAuxSwitches
        '
        Me.cbxAuxSwitches.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxAuxSwitches.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxAuxSwitches.Location = New System.Drawing.Point(114, 150)
        Me.cbxAuxSwitches.MaxLength = 32
        Me.cbxAuxSwitches.Name = "cbxAuxSwitches"
        Me.cbxAuxSwitches.Size = New System.Drawing.Size(138, 21)
        Me.cbxAuxSwitches.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(34, 153)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 13)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Aux Switches:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxSignalSubType
        '
        Me.cbxSignalSubType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxSignalSubType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSignalSubType.Location = New System.Drawing.Point(264, 72)
        Me.cbxSignalSubType.MaxLength = 32
        Me.cbxSignalSubType.Name = "cbxSignalSubType"
        Me.cbxSignalSubType.Size = New System.Drawing.Size(144, 21)
        Me.cbxSignalSubType.TabIndex = 4
        Me.cbxSignalSubType.Visible = False
        '
        'cbxSignal
        '
        Me.cbxSignal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxSignal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSignal.Location = New System.Drawing.Point(114, 72)
        Me.cbxSignal.MaxLength = 32
        Me.cbxSignal.Name = "cbxSignal"
        Me.cbxSignal.Size = New System.Drawing.Size(138, 21)
        Me.cbxSignal.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(69, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Signal:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxPowerSource
        '
        Me.cbxPowerSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxPowerSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPowerSource.Location = New System.Drawing.Point(114, 126)
        Me.cbxPowerSource.MaxLength = 32
        Me.cbxPowerSource.Name = "cbxPowerSource"
        Me.cbxPowerSource.Size = New System.Drawing.Size(138, 21)
        Me.cbxPowerSource.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(31, 129)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Power Source:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxSubType
        '
        Me.cbxSubType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxSubType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSubType.Location = New System.Drawing.Point(264, 48)
        Me.cbxSubType.MaxLength = 32
        Me.cbxSubType.Name = "cbxSubType"
        Me.cbxSubType.Size = New System.Drawing.Size(144, 21)
        Me.cbxSubType.TabIndex = 2
        Me.cbxSubType.Visible = False
        '
        'cbxType
        '
        Me.cbxType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxType.Location = New System.Drawing.Point(114, 48)
        Me.cbxType.MaxLength = 32
        Me.cbxType.Name = "cbxType"
        Me.cbxType.Size = New System.Drawing.Size(138, 21)
        Me.cbxType.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(31, 51)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Actuator Type:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optValveAssemblies
        '
        Me.optValveAssemblies.AutoSize = True
        Me.optValveAssemblies.Checked = True
        Me.optValveAssemblies.Location = New System.Drawing.Point(177, 19)
        Me.optValveAssemblies.Name = "optValveAssemblies"
        Me.optValveAssemblies.Size = New System.Drawing.Size(107, 17)
        Me.optValveAssemblies.TabIndex = 2
        Me.optValveAssemblies.TabStop = True
        Me.optValveAssemblies.Text = "Valve Assemblies"
        '
        'optValveBodies
        '
        Me.optValveBodies.AutoSize = True
        Me.optValveBodies.Location = New System.Drawing.Point(8, 19)
        Me.optValveBodies.Name = "optValveBodies"
        Me.optValveBodies.Size = New System.Drawing.Size(87, 17)
        Me.optValveBodies.TabIndex = 0
        Me.optValveBodies.Text = "Valve Bodies"
        '
        'cbxProductLine
        '
        Me.cbxProductLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxProductLine.Location = New System.Drawing.Point(114, 24)
        Me.cbxProductLine.MaxLength = 32
        Me.cbxProductLine.Name = "cbxProductLine"
        Me.cbxProductLine.Size = New System.Drawing.Size(138, 21)
        Me.cbxProductLine.TabIndex = 0
        '
        'lblProductLine
        '
        Me.lblProductLine.AutoSize = True
        Me.lblProductLine.Location = New System.Drawing.Point(38, 27)
        Me.lblProductLine.Name = "lblProductLine"
        Me.lblProductLine.Size = New System.Drawing.Size(70, 13)
        Me.lblProductLine.TabIndex = 18
        Me.lblProductLine.Text = "Product Line:"
        Me.lblProductLine.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpActuatorProperties
        '
        Me.grpActuatorProperties.Controls.Add(Me.Label5)
        Me.grpActuatorProperties.Controls.Add(Me.cbxActuatorSignalRange)
        Me.grpActuatorProperties.Controls.Add(Me.Label1)
        Me.grpActuatorProperties.Controls.Add(Me.Label2)
        Me.grpActuatorProperties.Controls.Add(Me.cbxSignal)
        Me.grpActuatorProperties.Controls.Add(Me.cbxAuxSwitches)
        Me.grpActuatorProperties.Controls.Add(Me.chkHasFailSafe)
        Me.grpActuatorProperties.Controls.Add(Me.chkHasPositioner)
        Me.grpActuatorProperties.Controls.Add(Me.chkHasFeedback)
        Me.grpActuatorProperties.Controls.Add(Me.cbxPositionFeedback)
        Me.grpActuatorProperties.Controls.Add(Me.Label6)
        Me.grpActuatorProperties.Controls.Add(Me.cbxStrokeMovement)
        Me.grpActuatorProperties.Controls.Add(Me.Label7)
        Me.grpActuatorProperties.Controls.Add(Me.Label4)
        Me.grpActuatorProperties.Controls.Add(Me.cbxSignalSubType)
        Me.grpActuatorProperties.Controls.Add(Me.Label3)
        Me.grpActuatorProperties.Controls.Add(Me.cbxPowerSource)
        Me.grpActuatorProperties.Controls.Add(Me.cbxSubType)
        Me.grpActuatorProperties.Controls.Add(Me.cbxType)
        Me.grpActuatorProperties.Controls.Add(Me.cbxProductLine)
        Me.grpActuatorProperties.Controls.Add(Me.lblProductLine)
        Me.grpActuatorProperties.Location = New System.Drawing.Point(296, 16)
        Me.grpActuatorProperties.Name = "grpActuatorProperties"
        Me.grpActuatorProperties.Size = New System.Drawing.Size(424, 227)
        Me.grpActuatorProperties.TabIndex = 1
        Me.grpActuatorProperties.TabStop = False
        Me.grpActuatorProperties.Text = "Actuator Properties"
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(34, 99)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Signal Range:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxActuatorSignalRange
        '
        Me.cbxActuatorSignalRange.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxActuatorSignalRange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxActuatorSignalRange.Location = New System.Drawing.Point(114, 96)
        Me.cbxActuatorSignalRange.MaxLength = 32
        Me.cbxActuatorSignalRange.Name = "cbxActuatorSignalRange"
        Me.cbxActuatorSignalRange.Size = New System.Drawing.Size(138, 21)
        Me.cbxActuatorSignalRange.TabIndex = 5
        '
        'grpValveBodyProperties
        '
        Me.grpValveBodyProperties.Controls.Add(Me.optMediumSteam)
        Me.grpValveBodyProperties.Controls.Add(Me.optMediumLiquid)
        Me.grpValveBodyProperties.Controls.Add(Me.cbxBodyRating)
        Me.grpValveBodyProperties.Controls.Add(Me.cbxBodySize)
        Me.grpValveBodyProperties.Controls.Add(Me.Label13)
        Me.grpValveBodyProperties.Controls.Add(Me.cbxFlowCharacteristics)
        Me.grpValveBodyProperties.Controls.Add(Me.Label14)
        Me.grpValveBodyProperties.Controls.Add(Me.Label15)
        Me.grpValveBodyProperties.Controls.Add(Me.Label9)
        Me.grpValveBodyProperties.Controls.Add(Me.cbxBodyStyle)
        Me.grpValveBodyProperties.Controls.Add(Me.cbxBodyMaterial)
        Me.grpValveBodyProperties.Controls.Add(Me.Label10)
        Me.grpValveBodyProperties.Controls.Add(Me.cbxConnection)
        Me.grpValveBodyProperties.Controls.Add(Me.Label11)
        Me.grpValveBodyProperties.Controls.Add(Me.Label12)
        Me.grpValveBodyProperties.Controls.Add(Me.cbxPattern)
        Me.grpValveBodyProperties.Location = New System.Drawing.Point(8, 16)
        Me.grpValveBodyProperties.Name = "grpValveBodyProperties"
        Me.grpValveBodyProperties.Size = New System.Drawing.Size(280, 227)
        Me.grpValveBodyProperties.TabIndex = 0
        Me.grpValveBodyProperties.TabStop = False
        Me.grpValveBodyProperties.Text = "Valve Body Properties"
        '
        'optMediumSteam
        '
        Me.optMediumSteam.Location = New System.Drawing.Point(200, 16)
        Me.optMediumSteam.Name = "optMediumSteam"
        Me.optMediumSteam.Size = New System.Drawing.Size(56, 16)
        Me.optMediumSteam.TabIndex = 1
        Me.optMediumSteam.Text = "Steam"
        '
        'optMediumLiquid
        '
        Me.optMediumLiquid.Checked = True
        Me.optMediumLiquid.Location = New System.Drawing.Point(128, 12)
        Me.optMediumLiquid.Name = "optMediumLiquid"
        Me.optMediumLiquid.Size = New System.Drawing.Size(56, 24)
        Me.optMediumLiquid.TabIndex = 0
        Me.optMediumLiquid.TabStop = True
        Me.optMediumLiquid.Text = "Liquid"
        '
        'cbxBodyRating
        '
        Me.cbxBodyRating.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxBodyRating.Location = New System.Drawing.Point(120, 136)
        Me.cbxBodyRating.MaxLength = 32
        Me.cbxBodyRating.Name = "cbxBodyRating"
        Me.cbxBodyRating.Size = New System.Drawing.Size(152, 21)
        Me.cbxBodyRating.TabIndex = 6
        '
        'cbxBodySize
        '
        Me.cbxBodySize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxBodySize.Location = New System.Drawing.Point(120, 88)
        Me.cbxBodySize.MaxLength = 32
        Me.cbxBodySize.Name = "cbxBodySize"
        Me.cbxBodySize.Size = New System.Drawing.Size(152, 21)
        Me.cbxBodySize.TabIndex = 4
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(59, 88)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(57, 13)
        Me.Label13.TabIndex = 40
        Me.Label13.Text = "Body Size:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxFlowCharacteristics
        '
        Me.cbxFlowCharacteristics.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFlowCharacteristics.Location = New System.Drawing.Point(120, 160)
        Me.cbxFlowCharacteristics.MaxLength = 32
        Me.cbxFlowCharacteristics.Name = "cbxFlowCharacteristics"
        Me.cbxFlowCharacteristics.Size = New System.Drawing.Size(152, 21)
        Me.cbxFlowCharacteristics.TabIndex = 7
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(8, 160)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(104, 13)
        Me.Label14.TabIndex = 38
        Me.Label14.Text = "Flow Characteristics:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(48, 136)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(68, 13)
        Me.Label15.TabIndex = 36
        Me.Label15.Text = "Body Rating:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(73, 40)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(44, 13)
        Me.Label9.TabIndex = 28
        Me.Label9.Text = "Pattern:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxBodyStyle
        '
        Me.cbxBodyStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxBodyStyle.Location = New System.Drawing.Point(120, 64)
        Me.cbxBodyStyle.MaxLength = 32
        Me.cbxBodyStyle.Name = "cbxBodyStyle"
        Me.cbxBodyStyle.Size = New System.Drawing.Size(152, 21)
        Me.cbxBodyStyle.TabIndex = 3
        '
        'cbxBodyMaterial
        '
        Me.cbxBodyMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxBodyMaterial.Location = New System.Drawing.Point(120, 112)
        Me.cbxBodyMaterial.MaxLength = 32
        Me.cbxBodyMaterial.Name = "cbxBodyMaterial"
        Me.cbxBodyMaterial.Size = New System.Drawing.Size(152, 21)
        Me.cbxBodyMaterial.TabIndex = 5
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(40, 112)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(74, 13)
        Me.Label10.TabIndex = 34
        Me.Label10.Text = "Body Material:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxConnection
        '
        Me.cbxConnection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxConnection.Location = New System.Drawing.Point(120, 184)
        Me.cbxConnection.MaxLength = 32
        Me.cbxConnection.Name = "cbxConnection"
        Me.cbxConnection.Size = New System.Drawing.Size(152, 21)
        Me.cbxConnection.TabIndex = 8
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(52, 184)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(64, 13)
        Me.Label11.TabIndex = 32
        Me.Label11.Text = "Connection:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(56, 64)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(60, 13)
        Me.Label12.TabIndex = 30
        Me.Label12.Text = "Body Style:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxPattern
        '
        Me.cbxPattern.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPattern.Location = New System.Drawing.Point(120, 40)
        Me.cbxPattern.MaxLength = 32
        Me.cbxPattern.Name = "cbxPattern"
        Me.cbxPattern.Size = New System.Drawing.Size(152, 21)
        Me.cbxPattern.TabIndex = 2
        '
        'lblFailSafePosition
        '
        Me.lblFailSafePosition.AutoSize = True
        Me.lblFailSafePosition.Location = New System.Drawing.Point(9, 259)
        Me.lblFailSafePosition.Name = "lblFailSafePosition"
        Me.lblFailSafePosition.Size = New System.Drawing.Size(91, 13)
        Me.lblFailSafePosition.TabIndex = 2
        Me.lblFailSafePosition.Text = "Fail Safe Position:"
        Me.lblFailSafePosition.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxFailSafePosition
        '
        Me.cbxFailSafePosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFailSafePosition.Location = New System.Drawing.Point(106, 255)
        Me.cbxFailSafePosition.MaxLength = 32
        Me.cbxFailSafePosition.Name = "cbxFailSafePosition"
        Me.cbxFailSafePosition.Size = New System.Drawing.Size(128, 21)
        Me.cbxFailSafePosition.TabIndex = 3
        '
        'txtCv
        '
        Me.txtCv.Enabled = False
        Me.txtCv.Location = New System.Drawing.Point(24, 32)
        Me.txtCv.Name = "txtCv"
        Me.txtCv.Size = New System.Drawing.Size(48, 20)
        Me.txtCv.TabIndex = 0
        '
        'txtCvMin
        '
        Me.txtCvMin.Enabled = False
        Me.txtCvMin.Location = New System.Drawing.Point(80, 32)
        Me.txtCvMin.Name = "txtCvMin"
        Me.txtCvMin.ReadOnly = True
        Me.txtCvMin.Size = New System.Drawing.Size(48, 20)
        Me.txtCvMin.TabIndex = 2
        Me.txtCvMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtCvMax
        '
        Me.txtCvMax.Enabled = False
        Me.txtCvMax.Location = New System.Drawing.Point(136, 32)
        Me.txtCvMax.Name = "txtCvMax"
        Me.txtCvMax.ReadOnly = True
        Me.txtCvMax.Size = New System.Drawing.Size(48, 20)
        Me.txtCvMax.TabIndex = 3
        Me.txtCvMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'nudCvMin
        '
        Me.nudCvMin.Enabled = False
        Me.nudCvMin.Location = New System.Drawing.Point(80, 56)
        Me.nudCvMin.Name = "nudCvMin"
        Me.nudCvMin.Size = New System.Drawing.Size(48, 20)
        Me.nudCvMin.TabIndex = 5
        Me.nudCvMin.Value = New Decimal(New Integer() {80, 0, 0, 0})
        '
        'nudCvMax
        '
        Me.nudCvMax.Enabled = False
        Me.nudCvMax.Location = New System.Drawing.Point(136, 56)
        Me.nudCvMax.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.nudCvMax.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.nudCvMax.Name = "nudCvMax"
        Me.nudCvMax.Size = New System.Drawing.Size(48, 20)
        Me.nudCvMax.TabIndex = 6
        Me.nudCvMax.Value = New Decimal(New Integer() {125, 0, 0, 0})
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(80, 16)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(48, 16)
        Me.Label17.TabIndex = 41
        Me.Label17.Text = "Min"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(136, 16)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(48, 16)
        Me.Label18.TabIndex = 42
        Me.Label18.Text = "Max"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnCvCalc
        '
        Me.btnCvCalc.Enabled = False
        Me.btnCvCalc.Location = New System.Drawing.Point(24, 56)
        Me.btnCvCalc.Name = "btnCvCalc"
        Me.btnCvCalc.Size = New System.Drawing.Size(48, 20)
        Me.btnCvCalc.TabIndex = 4
        Me.btnCvCalc.Text = "Calc..."
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(24, 16)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(48, 16)
        Me.Label19.TabIndex = 44
        Me.Label19.Text = "Cv"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'grpCv
        '
        Me.grpCv.Controls.Add(Me.Label20)
        Me.grpCv.Controls.Add(Me.txtCv)
        Me.grpCv.Controls.Add(Me.btnCvCalc)
        Me.grpCv.Controls.Add(Me.nudCvMax)
        Me.grpCv.Controls.Add(Me.txtCvMin)
        Me.grpCv.Controls.Add(Me.txtCvMax)
        Me.grpCv.Controls.Add(Me.nudCvMin)
        Me.grpCv.Controls.Add(Me.Label19)
        Me.grpCv.Controls.Add(Me.Label18)
        Me.grpCv.Controls.Add(Me.Label17)
        Me.grpCv.Controls.Add(Me.chkCvRange)
        Me.grpCv.Location = New System.Drawing.Point(315, 32)
        Me.grpCv.Name = "grpCv"
        Me.grpCv.Size = New System.Drawing.Size(200, 88)
        Me.grpCv.TabIndex = 3
        Me.grpCv.TabStop = False
        Me.grpCv.Text = "Cv Rating"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(184, 58)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(15, 13)
        Me.Label20.TabIndex = 47
        Me.Label20.Text = "%"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'chkCvRange
        '
        Me.chkCvRange.Location = New System.Drawing.Point(8, 30)
        Me.chkCvRange.Name = "chkCvRange"
        Me.chkCvRange.Size = New System.Drawing.Size(16, 24)
        Me.chkCvRange.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optActuators)
        Me.GroupBox1.Controls.Add(Me.optValveAssemblies)
        Me.GroupBox1.Controls.Add(Me.optValveBodies)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 61)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(301, 47)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Show"
        '
        'optActuators
        '
        Me.optActuators.AutoSize = True
        Me.optActuators.Location = New System.Drawing.Point(101, 19)
        Me.optActuators.Name = "optActuators"
        Me.optActuators.Size = New System.Drawing.Size(70, 17)
        Me.optActuators.TabIndex = 1
        Me.optActuators.Text = "Actuators"
        '
        'pbxImage2
        '
        Me.pbxImage2.BackColor = System.Drawing.Color.White
        Me.pbxImage2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbxImage2.ErrorImage = Nothing
        Me.pbxImage2.Location = New System.Drawing.Point(744, 203)
        Me.pbxImage2.Name = "pbxImage2"
        Me.pbxImage2.Size = New System.Drawing.Size(150, 150)
        Me.pbxImage2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbxImage2.TabIndex = 48
        Me.pbxImage2.TabStop = False
        Me.pbxImage2.Visible = False
        '
        'pbxImage1
        '
        Me.pbxImage1.BackColor = System.Drawing.Color.White
        Me.pbxImage1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbxImage1.ErrorImage = Nothing
        Me.pbxImage1.Location = New System.Drawing.Point(744, 32)
        Me.pbxImage1.Name = "pbxImage1"
        Me.pbxImage1.Size = New System.Drawing.Size(150, 150)
        Me.pbxImage1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbxImage1.TabIndex = 47
        Me.pbxImage1.TabStop = False
        Me.pbxImage1.Visible = False
        '
        'nudSystemPressure
        '
        Me.nudSystemPressure.DecimalPlaces = 1
        Me.nudSystemPressure.Location = New System.Drawing.Point(177, 304)
        Me.nudSystemPressure.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.nudSystemPressure.Name = "nudSystemPressure"
        Me.nudSystemPressure.Size = New System.Drawing.Size(52, 20)
        Me.nudSystemPressure.TabIndex = 6
        '
        'chkSystemPressure
        '
        Me.chkSystemPressure.AutoSize = True
        Me.chkSystemPressure.Location = New System.Drawing.Point(12, 305)
        Me.chkSystemPressure.Name = "chkSystemPressure"
        Me.chkSystemPressure.Size = New System.Drawing.Size(160, 17)
        Me.chkSystemPressure.TabIndex = 5
        Me.chkSystemPressure.Text = "Minimum Close-Off Pressure:"
        Me.chkSystemPressure.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(20, 66)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(107, 13)
        Me.Label22.TabIndex = 0
        Me.Label22.Text = "Steam Inlet Pressure:"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'nudFlowGpm
        '
        Me.nudFlowGpm.DecimalPlaces = 1
        Me.nudFlowGpm.Location = New System.Drawing.Point(84, 19)
        Me.nudFlowGpm.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nudFlowGpm.Name = "nudFlowGpm"
        Me.nudFlowGpm.Size = New System.Drawing.Size(76, 20)
        Me.nudFlowGpm.TabIndex = 3
        '
        'nudLbsHr
        '
        Me.nudLbsHr.DecimalPlaces = 1
        Me.nudLbsHr.Location = New System.Drawing.Point(84, 41)
        Me.nudLbsHr.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.nudLbsHr.Name = "nudLbsHr"
        Me.nudLbsHr.Size = New System.Drawing.Size(76, 20)
        Me.nudLbsHr.TabIndex = 5
        '
        'nudSteamInletPressure
        '
        Me.nudSteamInletPressure.DecimalPlaces = 1
        Me.nudSteamInletPressure.Location = New System.Drawing.Point(136, 63)
        Me.nudSteamInletPressure.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.nudSteamInletPressure.Name = "nudSteamInletPressure"
        Me.nudSteamInletPressure.Size = New System.Drawing.Size(76, 20)
        Me.nudSteamInletPressure.TabIndex = 44
        Me.nudSteamInletPressure.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'grpActualPressureDrop
        '
        Me.grpActualPressureDrop.Controls.Add(Me.optLbsHr)
        Me.grpActualPressureDrop.Controls.Add(Me.optFlowGpm)
        Me.grpActualPressureDrop.Controls.Add(Me.nudFlowGpm)
        Me.grpActualPressureDrop.Controls.Add(Me.nudLbsHr)
        Me.grpActualPressureDrop.Controls.Add(Me.Label22)
        Me.grpActualPressureDrop.Controls.Add(Me.nudSteamInletPressure)
        Me.grpActualPressureDrop.Location = New System.Drawing.Point(250, 249)
        Me.grpActualPressureDrop.Name = "grpActualPressureDrop"
        Me.grpActualPressureDrop.Size = New System.Drawing.Size(282, 87)
        Me.grpActualPressureDrop.TabIndex = 8
        Me.grpActualPressureDrop.TabStop = False
        Me.grpActualPressureDrop.Text = "To calculate Actual Pressure Drop (shown in table):"
        '
        'optLbsHr
        '
        Me.optLbsHr.AutoSize = True
        Me.optLbsHr.Location = New System.Drawing.Point(6, 41)
        Me.optLbsHr.Name = "optLbsHr"
        Me.optLbsHr.Size = New System.Drawing.Size(61, 17)
        Me.optLbsHr.TabIndex = 4
        Me.optLbsHr.Text = "Lbs/Hr:"
        Me.optLbsHr.UseVisualStyleBackColor = True
        '
        'optFlowGpm
        '
        Me.optFlowGpm.AutoSize = True
        Me.optFlowGpm.Checked = True
        Me.optFlowGpm.Location = New System.Drawing.Point(6, 19)
        Me.optFlowGpm.Name = "optFlowGpm"
        Me.optFlowGpm.Size = New System.Drawing.Size(77, 17)
        Me.optFlowGpm.TabIndex = 2
        Me.optFlowGpm.TabStop = True
        Me.optFlowGpm.Text = "Flow GPM:"
        Me.optFlowGpm.UseVisualStyleBackColor = True
        '
        'lblImages
        '
        Me.lblImages.AutoSize = True
        Me.lblImages.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImages.Location = New System.Drawing.Point(763, 187)
        Me.lblImages.Name = "lblImages"
        Me.lblImages.Size = New System.Drawing.Size(113, 12)
        Me.lblImages.TabIndex = 49
        Me.lblImages.Text = "Click on Image to Enlarge"
        Me.lblImages.Visible = False
        '
        'chkNewConstructionParts
        '
        Me.chkNewConstructionParts.AutoSize = True
        Me.chkNewConstructionParts.Location = New System.Drawing.Point(521, 83)
        Me.chkNewConstructionParts.Name = "chkNewConstructionParts"
        Me.chkNewConstructionParts.Size = New System.Drawing.Size(191, 17)
        Me.chkNewConstructionParts.TabIndex = 6
        Me.chkNewConstructionParts.Text = "Show Only New Construction Parts"
        Me.chkNewConstructionParts.UseVisualStyleBackColor = True
        '
        'chkAssemblyHasPositioner
        '
        Me.chkAssemblyHasPositioner.AutoSize = True
        Me.chkAssemblyHasPositioner.Location = New System.Drawing.Point(12, 282)
        Me.chkAssemblyHasPositioner.Name = "chkAssemblyHasPositioner"
        Me.chkAssemblyHasPositioner.Size = New System.Drawing.Size(171, 17)
        Me.chkAssemblyHasPositioner.TabIndex = 4
        Me.chkAssemblyHasPositioner.Text = "Valve Assembly Has Positioner"
        Me.chkAssemblyHasPositioner.UseVisualStyleBackColor = True
        '
        'lblAssemblySignalRange
        '
        Me.lblAssemblySignalRange.AutoSize = True
        Me.lblAssemblySignalRange.Location = New System.Drawing.Point(544, 259)
        Me.lblAssemblySignalRange.Name = "lblAssemblySignalRange"
        Me.lblAssemblySignalRange.Size = New System.Drawing.Size(121, 13)
        Me.lblAssemblySignalRange.TabIndex = 49
        Me.lblAssemblySignalRange.Text = "Assembly Signal Range:"
        Me.lblAssemblySignalRange.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxAssemblySignalRange
        '
        Me.cbxAssemblySignalRange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxAssemblySignalRange.Location = New System.Drawing.Point(569, 278)
        Me.cbxAssemblySignalRange.MaxLength = 32
        Me.cbxAssemblySignalRange.Name = "cbxAssemblySignalRange"
        Me.cbxAssemblySignalRange.Size = New System.Drawing.Size(126, 21)
        Me.cbxAssemblySignalRange.TabIndex = 9
        '
        'btnOptions
        '
        Me.btnOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOptions.Location = New System.Drawing.Point(424, 528)
        Me.btnOptions.Name = "btnOptions"
        Me.btnOptions.Size = New System.Drawing.Size(75, 23)
        Me.btnOptions.TabIndex = 50
        Me.btnOptions.Text = "Options..."
        Me.btnOptions.UseVisualStyleBackColor = True
        '
        'frmDsPartFindValve
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(912, 558)
        Me.Controls.Add(Me.btnOptions)
        Me.Controls.Add(Me.chkNewConstructionParts)
        Me.Controls.Add(Me.lblImages)
        Me.Controls.Add(Me.pbxImage2)
        Me.Controls.Add(Me.pbxImage1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpCv)
        Me.MinimumSize = New System.Drawing.Size(744, 592)
        Me.Name = "frmDsPartFindValve"
        Me.OkButtonVisible = True
        Me.Text = "Select a Valve Body/Assembly"
        Me.Controls.SetChildIndex(Me.txtPartNumber, 0)
        Me.Controls.SetChildIndex(Me.cbxManufacturer, 0)
        Me.Controls.SetChildIndex(Me.lblManufacturer, 0)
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
        Me.Controls.SetChildIndex(Me.grpCv, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.pbxImage1, 0)
        Me.Controls.SetChildIndex(Me.pbxImage2, 0)
        Me.Controls.SetChildIndex(Me.lblImages, 0)
        Me.Controls.SetChildIndex(Me.chkNewConstructionParts, 0)
        Me.Controls.SetChildIndex(Me.btnOptions, 0)
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFilters.ResumeLayout(False)
        Me.grpFilters.PerformLayout()
        Me.grpActuatorProperties.ResumeLayout(False)
        Me.grpActuatorProperties.PerformLayout()
        Me.grpValveBodyProperties.ResumeLayout(False)
        Me.grpValveBodyProperties.PerformLayout()
        CType(Me.nudCvMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCvMax, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpCv.ResumeLayout(False)
        Me.grpCv.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.pbxImage2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxImage1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSystemPressure, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudFlowGpm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLbsHr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSteamInletPressure, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpActualPressureDrop.ResumeLayout(False)
        Me.grpActualPressureDrop.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
