Namespace Compiler
Partial Class VeltaLiaFormCompilerNw8k
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pbStatus = New System.Windows.Forms.ProgressBar
        Me.chkGenerateSetpointReport = New System.Windows.Forms.CheckBox
        Me.txtMessages = New System.Windows.Forms.TextBox
        Me.txtMarkers = New System.Windows.Forms.TextBox
        Me.btnClearLogs = New System.Windows.Forms.Button
        Me.txtStatusMessage = New System.Windows.Forms.TextBox
        Me.chkSaveAsdBlockDatabases = New System.Windows.Forms.CheckBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tbpFlowchart = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optConvertTypeFull = New System.Windows.Forms.RadioButton
        Me.optConvertTypeGcmsOnly = New System.Windows.Forms.RadioButton
        Me.optConvertTypeLoadedUnc = New System.Windows.Forms.RadioButton
        Me.grpFlowchart = New System.Windows.Forms.GroupBox
        Me.pnlFlowchart = New System.Windows.Forms.Panel
        Me.lblFlowchartPlaceholder = New System.Windows.Forms.Label
        Me.btnFlowchartAutoLinkByOrder = New System.Windows.Forms.Button
        Me.btnFlowchartClearLinks = New System.Windows.Forms.Button
        Me.btnFlowchartAutoLinkByNumber = New System.Windows.Forms.Button
        Me.tbpConvert = New System.Windows.Forms.TabPage
        Me.chkGenerateSignalLcmPointReport = New System.Windows.Forms.CheckBox
        Me.cbxTemplateName = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkForceRegenerationOfImages = New System.Windows.Forms.CheckBox
        Me.btnLogToNotepad = New System.Windows.Forms.Button
        Me.chkUpdateSignalBlockDatabase = New System.Windows.Forms.CheckBox
        Me.chkGenerateStations = New System.Windows.Forms.CheckBox
        Me.cbxRelease = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnConvertProject = New System.Windows.Forms.Button
        Me.tbpReports = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.optGcmExceptionReportBrief = New System.Windows.Forms.RadioButton
        Me.optGcmExceptionReportAllBlocks = New System.Windows.Forms.RadioButton
        Me.txtGcmExceptionReportStatus = New System.Windows.Forms.TextBox
        Me.txtGcmExceptionReportSummary = New System.Windows.Forms.TextBox
        Me.lblBlockErrorCount = New System.Windows.Forms.Label
        Me.lblAttributeErrorCount = New System.Windows.Forms.Label
        Me.pbGcmExceptionReport2 = New System.Windows.Forms.ProgressBar
        Me.btnGcmReportUnselectAll = New System.Windows.Forms.Button
        Me.btnGcmReportSelectAll = New System.Windows.Forms.Button
        Me.btnGcmExceptionReportCancel = New System.Windows.Forms.Button
        Me.lbxGcmReportDevices = New System.Windows.Forms.CheckedListBox
        Me.pbGcmExceptionReport = New System.Windows.Forms.ProgressBar
        Me.btnGcmExceptionReportRun = New System.Windows.Forms.Button
        Me.tbpObjectParameters = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.nudAlarmNotificationClass = New System.Windows.Forms.NumericUpDown
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkLogArchivePolled = New System.Windows.Forms.CheckBox
        Me.chkLogArchiveDaily = New System.Windows.Forms.CheckBox
        Me.chkLogArchiveNearFull = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.optLogCollectionCov = New System.Windows.Forms.RadioButton
        Me.optLogCollectionInterval = New System.Windows.Forms.RadioButton
        Me.nudLogInterval = New System.Windows.Forms.NumericUpDown
        Me.nudLogBufferSize = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TabControl1.SuspendLayout()
        Me.tbpFlowchart.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpFlowchart.SuspendLayout()
        Me.pnlFlowchart.SuspendLayout()
        Me.tbpConvert.SuspendLayout()
        Me.tbpReports.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.tbpObjectParameters.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.nudAlarmNotificationClass, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.nudLogInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLogBufferSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pbStatus
        '
        Me.pbStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbStatus.Location = New System.Drawing.Point(3, 474)
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(778, 14)
        Me.pbStatus.TabIndex = 1
        '
        'chkGenerateSetpointReport
        '
        Me.chkGenerateSetpointReport.Location = New System.Drawing.Point(555, 30)
        Me.chkGenerateSetpointReport.Name = "chkGenerateSetpointReport"
        Me.chkGenerateSetpointReport.Size = New System.Drawing.Size(189, 17)
        Me.chkGenerateSetpointReport.TabIndex = 3
        Me.chkGenerateSetpointReport.Text = "Generate Setpoint Report"
        Me.chkGenerateSetpointReport.UseVisualStyleBackColor = True
        '
        'txtMessages
        '
        Me.txtMessages.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMessages.Location = New System.Drawing.Point(6, 174)
        Me.txtMessages.Multiline = True
        Me.txtMessages.Name = "txtMessages"
        Me.txtMessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMessages.Size = New System.Drawing.Size(775, 128)
        Me.txtMessages.TabIndex = 4
        '
        'txtMarkers
        '
        Me.txtMarkers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMarkers.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMarkers.Location = New System.Drawing.Point(6, 308)
        Me.txtMarkers.Multiline = True
        Me.txtMarkers.Name = "txtMarkers"
        Me.txtMarkers.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMarkers.Size = New System.Drawing.Size(775, 134)
        Me.txtMarkers.TabIndex = 5
        '
        'btnClearLogs
        '
        Me.btnClearLogs.Location = New System.Drawing.Point(6, 145)
        Me.btnClearLogs.Name = "btnClearLogs"
        Me.btnClearLogs.Size = New System.Drawing.Size(75, 23)
        Me.btnClearLogs.TabIndex = 6
        Me.btnClearLogs.Text = "Clear Logs"
        Me.btnClearLogs.UseVisualStyleBackColor = True
        '
        'txtStatusMessage
        '
        Me.txtStatusMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStatusMessage.Location = New System.Drawing.Point(3, 448)
        Me.txtStatusMessage.Name = "txtStatusMessage"
        Me.txtStatusMessage.ReadOnly = True
        Me.txtStatusMessage.Size = New System.Drawing.Size(778, 20)
        Me.txtStatusMessage.TabIndex = 7
        '
        'chkSaveAsdBlockDatabases
        '
        Me.chkSaveAsdBlockDatabases.Checked = True
        Me.chkSaveAsdBlockDatabases.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSaveAsdBlockDatabases.Location = New System.Drawing.Point(349, 76)
        Me.chkSaveAsdBlockDatabases.Name = "chkSaveAsdBlockDatabases"
        Me.chkSaveAsdBlockDatabases.Size = New System.Drawing.Size(178, 17)
        Me.chkSaveAsdBlockDatabases.TabIndex = 8
        Me.chkSaveAsdBlockDatabases.Text = "Update Asd Block Databases"
        Me.chkSaveAsdBlockDatabases.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tbpFlowchart)
        Me.TabControl1.Controls.Add(Me.tbpConvert)
        Me.TabControl1.Controls.Add(Me.tbpReports)
        Me.TabControl1.Controls.Add(Me.tbpObjectParameters)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(805, 566)
        Me.TabControl1.TabIndex = 9
        '
        'tbpFlowchart
        '
        Me.tbpFlowchart.AutoScroll = True
        Me.tbpFlowchart.Controls.Add(Me.GroupBox1)
        Me.tbpFlowchart.Controls.Add(Me.grpFlowchart)
        Me.tbpFlowchart.Location = New System.Drawing.Point(4, 22)
        Me.tbpFlowchart.Name = "tbpFlowchart"
        Me.tbpFlowchart.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpFlowchart.Size = New System.Drawing.Size(797, 540)
        Me.tbpFlowchart.TabIndex = 1
        Me.tbpFlowchart.Text = "Flowchart"
        Me.tbpFlowchart.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optConvertTypeFull)
        Me.GroupBox1.Controls.Add(Me.optConvertTypeGcmsOnly)
        Me.GroupBox1.Controls.Add(Me.optConvertTypeLoadedUnc)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(412, 97)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Conversion Type"
        '
        'optConvertTypeFull
        '
        Me.optConvertTypeFull.AutoSize = True
        Me.optConvertTypeFull.Checked = True
        Me.optConvertTypeFull.Location = New System.Drawing.Point(6, 19)
        Me.optConvertTypeFull.Name = "optConvertTypeFull"
        Me.optConvertTypeFull.Size = New System.Drawing.Size(245, 17)
        Me.optConvertTypeFull.TabIndex = 5
        Me.optConvertTypeFull.TabStop = True
        Me.optConvertTypeFull.Text = "Full Conversion [Signal + GCMs -> ES + UNCs]"
        Me.optConvertTypeFull.UseVisualStyleBackColor = True
        '
        'optConvertTypeGcmsOnly
        '
        Me.optConvertTypeGcmsOnly.AutoSize = True
        Me.optConvertTypeGcmsOnly.Location = New System.Drawing.Point(6, 65)
        Me.optConvertTypeGcmsOnly.Name = "optConvertTypeGcmsOnly"
        Me.optConvertTypeGcmsOnly.Size = New System.Drawing.Size(336, 17)
        Me.optConvertTypeGcmsOnly.TabIndex = 7
        Me.optConvertTypeGcmsOnly.Text = "GCM Only Conversion (No Graphics)  [GCMs -> UNCs (No Signal)]"
        Me.optConvertTypeGcmsOnly.UseVisualStyleBackColor = True
        '
        'optConvertTypeLoadedUnc
        '
        Me.optConvertTypeLoadedUnc.AutoSize = True
        Me.optConvertTypeLoadedUnc.Location = New System.Drawing.Point(6, 42)
        Me.optConvertTypeLoadedUnc.Name = "optConvertTypeLoadedUnc"
        Me.optConvertTypeLoadedUnc.Size = New System.Drawing.Size(390, 17)
        Me.optConvertTypeLoadedUnc.TabIndex = 6
        Me.optConvertTypeLoadedUnc.Text = "Loaded UNC Conversion [Signal + GCMs -> UNC (Graphics in UNCs; No ES)]"
        Me.optConvertTypeLoadedUnc.UseVisualStyleBackColor = True
        '
        'grpFlowchart
        '
        Me.grpFlowchart.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFlowchart.Controls.Add(Me.pnlFlowchart)
        Me.grpFlowchart.Controls.Add(Me.btnFlowchartAutoLinkByOrder)
        Me.grpFlowchart.Controls.Add(Me.btnFlowchartClearLinks)
        Me.grpFlowchart.Controls.Add(Me.btnFlowchartAutoLinkByNumber)
        Me.grpFlowchart.Location = New System.Drawing.Point(12, 109)
        Me.grpFlowchart.Name = "grpFlowchart"
        Me.grpFlowchart.Size = New System.Drawing.Size(659, 425)
        Me.grpFlowchart.TabIndex = 4
        Me.grpFlowchart.TabStop = False
        Me.grpFlowchart.Text = "Flowchart"
        '
        'pnlFlowchart
        '
        Me.pnlFlowchart.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlFlowchart.AutoScroll = True
        Me.pnlFlowchart.Controls.Add(Me.lblFlowchartPlaceholder)
        Me.pnlFlowchart.Location = New System.Drawing.Point(142, 19)
        Me.pnlFlowchart.Name = "pnlFlowchart"
        Me.pnlFlowchart.Size = New System.Drawing.Size(499, 400)
        Me.pnlFlowchart.TabIndex = 4
        '
        'lblFlowchartPlaceholder
        '
        Me.lblFlowchartPlaceholder.AutoSize = True
        Me.lblFlowchartPlaceholder.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFlowchartPlaceholder.Location = New System.Drawing.Point(16, 13)
        Me.lblFlowchartPlaceholder.Name = "lblFlowchartPlaceholder"
        Me.lblFlowchartPlaceholder.Size = New System.Drawing.Size(65, 15)
        Me.lblFlowchartPlaceholder.TabIndex = 3
        Me.lblFlowchartPlaceholder.Text = "Placeholder"
        '
        'btnFlowchartAutoLinkByOrder
        '
        Me.btnFlowchartAutoLinkByOrder.Location = New System.Drawing.Point(6, 19)
        Me.btnFlowchartAutoLinkByOrder.Name = "btnFlowchartAutoLinkByOrder"
        Me.btnFlowchartAutoLinkByOrder.Size = New System.Drawing.Size(124, 23)
        Me.btnFlowchartAutoLinkByOrder.TabIndex = 0
        Me.btnFlowchartAutoLinkByOrder.Text = "Auto Link by Order"
        Me.btnFlowchartAutoLinkByOrder.UseVisualStyleBackColor = True
        '
        'btnFlowchartClearLinks
        '
        Me.btnFlowchartClearLinks.Location = New System.Drawing.Point(6, 77)
        Me.btnFlowchartClearLinks.Name = "btnFlowchartClearLinks"
        Me.btnFlowchartClearLinks.Size = New System.Drawing.Size(124, 23)
        Me.btnFlowchartClearLinks.TabIndex = 1
        Me.btnFlowchartClearLinks.Text = "Clear Links"
        Me.btnFlowchartClearLinks.UseVisualStyleBackColor = True
        '
        'btnFlowchartAutoLinkByNumber
        '
        Me.btnFlowchartAutoLinkByNumber.Location = New System.Drawing.Point(6, 48)
        Me.btnFlowchartAutoLinkByNumber.Name = "btnFlowchartAutoLinkByNumber"
        Me.btnFlowchartAutoLinkByNumber.Size = New System.Drawing.Size(124, 23)
        Me.btnFlowchartAutoLinkByNumber.TabIndex = 2
        Me.btnFlowchartAutoLinkByNumber.Text = "Auto Link by Number"
        Me.btnFlowchartAutoLinkByNumber.UseVisualStyleBackColor = True
        '
        'tbpConvert
        '
        Me.tbpConvert.Controls.Add(Me.chkGenerateSignalLcmPointReport)
        Me.tbpConvert.Controls.Add(Me.cbxTemplateName)
        Me.tbpConvert.Controls.Add(Me.Label1)
        Me.tbpConvert.Controls.Add(Me.chkForceRegenerationOfImages)
        Me.tbpConvert.Controls.Add(Me.btnLogToNotepad)
        Me.tbpConvert.Controls.Add(Me.chkUpdateSignalBlockDatabase)
        Me.tbpConvert.Controls.Add(Me.chkGenerateStations)
        Me.tbpConvert.Controls.Add(Me.cbxRelease)
        Me.tbpConvert.Controls.Add(Me.Label6)
        Me.tbpConvert.Controls.Add(Me.btnConvertProject)
        Me.tbpConvert.Controls.Add(Me.txtMessages)
        Me.tbpConvert.Controls.Add(Me.pbStatus)
        Me.tbpConvert.Controls.Add(Me.txtStatusMessage)
        Me.tbpConvert.Controls.Add(Me.chkSaveAsdBlockDatabases)
        Me.tbpConvert.Controls.Add(Me.txtMarkers)
        Me.tbpConvert.Controls.Add(Me.btnClearLogs)
        Me.tbpConvert.Controls.Add(Me.chkGenerateSetpointReport)
        Me.tbpConvert.Location = New System.Drawing.Point(4, 22)
        Me.tbpConvert.Name = "tbpConvert"
        Me.tbpConvert.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpConvert.Size = New System.Drawing.Size(797, 540)
        Me.tbpConvert.TabIndex = 0
        Me.tbpConvert.Text = "Convert"
        Me.tbpConvert.UseVisualStyleBackColor = True
        '
        'chkGenerateSignalLcmPointReport
        '
        Me.chkGenerateSignalLcmPointReport.AutoSize = True
        Me.chkGenerateSignalLcmPointReport.Location = New System.Drawing.Point(555, 55)
        Me.chkGenerateSignalLcmPointReport.Name = "chkGenerateSignalLcmPointReport"
        Me.chkGenerateSignalLcmPointReport.Size = New System.Drawing.Size(189, 17)
        Me.chkGenerateSignalLcmPointReport.TabIndex = 18
        Me.chkGenerateSignalLcmPointReport.Text = "Generate Signal LCM Point Report"
        Me.chkGenerateSignalLcmPointReport.UseVisualStyleBackColor = True
        '
        'cbxTemplateName
        '
        Me.cbxTemplateName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTemplateName.FormattingEnabled = True
        Me.cbxTemplateName.Location = New System.Drawing.Point(105, 78)
        Me.cbxTemplateName.Name = "cbxTemplateName"
        Me.cbxTemplateName.Size = New System.Drawing.Size(225, 21)
        Me.cbxTemplateName.TabIndex = 17
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 81)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Project Template:"
        '
        'chkForceRegenerationOfImages
        '
        Me.chkForceRegenerationOfImages.Checked = True
        Me.chkForceRegenerationOfImages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkForceRegenerationOfImages.Location = New System.Drawing.Point(349, 30)
        Me.chkForceRegenerationOfImages.Name = "chkForceRegenerationOfImages"
        Me.chkForceRegenerationOfImages.Size = New System.Drawing.Size(189, 17)
        Me.chkForceRegenerationOfImages.TabIndex = 15
        Me.chkForceRegenerationOfImages.Text = "Force Regeneration of Images"
        Me.chkForceRegenerationOfImages.UseVisualStyleBackColor = True
        '
        'btnLogToNotepad
        '
        Me.btnLogToNotepad.Location = New System.Drawing.Point(87, 145)
        Me.btnLogToNotepad.Name = "btnLogToNotepad"
        Me.btnLogToNotepad.Size = New System.Drawing.Size(75, 23)
        Me.btnLogToNotepad.TabIndex = 14
        Me.btnLogToNotepad.Text = "To Notepad"
        Me.btnLogToNotepad.UseVisualStyleBackColor = True
        '
        'chkUpdateSignalBlockDatabase
        '
        Me.chkUpdateSignalBlockDatabase.Checked = True
        Me.chkUpdateSignalBlockDatabase.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUpdateSignalBlockDatabase.Location = New System.Drawing.Point(349, 99)
        Me.chkUpdateSignalBlockDatabase.Name = "chkUpdateSignalBlockDatabase"
        Me.chkUpdateSignalBlockDatabase.Size = New System.Drawing.Size(195, 17)
        Me.chkUpdateSignalBlockDatabase.TabIndex = 13
        Me.chkUpdateSignalBlockDatabase.Text = "Update Signal Block Databases"
        Me.chkUpdateSignalBlockDatabase.UseVisualStyleBackColor = True
        '
        'chkGenerateStations
        '
        Me.chkGenerateStations.Checked = True
        Me.chkGenerateStations.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGenerateStations.Location = New System.Drawing.Point(349, 53)
        Me.chkGenerateStations.Name = "chkGenerateStations"
        Me.chkGenerateStations.Size = New System.Drawing.Size(123, 17)
        Me.chkGenerateStations.TabIndex = 12
        Me.chkGenerateStations.Text = "Generate Stations"
        Me.chkGenerateStations.UseVisualStyleBackColor = True
        '
        'cbxRelease
        '
        Me.cbxRelease.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxRelease.FormattingEnabled = True
        Me.cbxRelease.Location = New System.Drawing.Point(105, 51)
        Me.cbxRelease.Name = "cbxRelease"
        Me.cbxRelease.Size = New System.Drawing.Size(121, 21)
        Me.cbxRelease.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 54)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(89, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Niagara Release:"
        '
        'btnConvertProject
        '
        Me.btnConvertProject.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConvertProject.Location = New System.Drawing.Point(6, 6)
        Me.btnConvertProject.Name = "btnConvertProject"
        Me.btnConvertProject.Size = New System.Drawing.Size(168, 34)
        Me.btnConvertProject.TabIndex = 9
        Me.btnConvertProject.Text = "Convert Project"
        Me.btnConvertProject.UseVisualStyleBackColor = True
        '
        'tbpReports
        '
        Me.tbpReports.Controls.Add(Me.GroupBox4)
        Me.tbpReports.Location = New System.Drawing.Point(4, 22)
        Me.tbpReports.Name = "tbpReports"
        Me.tbpReports.Size = New System.Drawing.Size(797, 540)
        Me.tbpReports.TabIndex = 3
        Me.tbpReports.Text = "Reports"
        Me.tbpReports.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.optGcmExceptionReportBrief)
        Me.GroupBox4.Controls.Add(Me.optGcmExceptionReportAllBlocks)
        Me.GroupBox4.Controls.Add(Me.txtGcmExceptionReportStatus)
        Me.GroupBox4.Controls.Add(Me.txtGcmExceptionReportSummary)
        Me.GroupBox4.Controls.Add(Me.lblBlockErrorCount)
        Me.GroupBox4.Controls.Add(Me.lblAttributeErrorCount)
        Me.GroupBox4.Controls.Add(Me.pbGcmExceptionReport2)
        Me.GroupBox4.Controls.Add(Me.btnGcmReportUnselectAll)
        Me.GroupBox4.Controls.Add(Me.btnGcmReportSelectAll)
        Me.GroupBox4.Controls.Add(Me.btnGcmExceptionReportCancel)
        Me.GroupBox4.Controls.Add(Me.lbxGcmReportDevices)
        Me.GroupBox4.Controls.Add(Me.pbGcmExceptionReport)
        Me.GroupBox4.Controls.Add(Me.btnGcmExceptionReportRun)
        Me.GroupBox4.Location = New System.Drawing.Point(14, 21)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(396, 426)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "GCM Exception Report"
        '
        'optGcmExceptionReportBrief
        '
        Me.optGcmExceptionReportBrief.AutoSize = True
        Me.optGcmExceptionReportBrief.Checked = True
        Me.optGcmExceptionReportBrief.Location = New System.Drawing.Point(182, 80)
        Me.optGcmExceptionReportBrief.Name = "optGcmExceptionReportBrief"
        Me.optGcmExceptionReportBrief.Size = New System.Drawing.Size(196, 17)
        Me.optGcmExceptionReportBrief.TabIndex = 32
        Me.optGcmExceptionReportBrief.TabStop = True
        Me.optGcmExceptionReportBrief.Text = "Only Include Blocks with Exceptions"
        Me.optGcmExceptionReportBrief.UseVisualStyleBackColor = True
        '
        'optGcmExceptionReportAllBlocks
        '
        Me.optGcmExceptionReportAllBlocks.AutoSize = True
        Me.optGcmExceptionReportAllBlocks.Location = New System.Drawing.Point(182, 57)
        Me.optGcmExceptionReportAllBlocks.Name = "optGcmExceptionReportAllBlocks"
        Me.optGcmExceptionReportAllBlocks.Size = New System.Drawing.Size(108, 17)
        Me.optGcmExceptionReportAllBlocks.TabIndex = 31
        Me.optGcmExceptionReportAllBlocks.Text = "Include all Blocks"
        Me.optGcmExceptionReportAllBlocks.UseVisualStyleBackColor = True
        '
        'txtGcmExceptionReportStatus
        '
        Me.txtGcmExceptionReportStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGcmExceptionReportStatus.Location = New System.Drawing.Point(6, 361)
        Me.txtGcmExceptionReportStatus.Name = "txtGcmExceptionReportStatus"
        Me.txtGcmExceptionReportStatus.ReadOnly = True
        Me.txtGcmExceptionReportStatus.Size = New System.Drawing.Size(303, 20)
        Me.txtGcmExceptionReportStatus.TabIndex = 30
        '
        'txtGcmExceptionReportSummary
        '
        Me.txtGcmExceptionReportSummary.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGcmExceptionReportSummary.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtGcmExceptionReportSummary.Location = New System.Drawing.Point(6, 238)
        Me.txtGcmExceptionReportSummary.Multiline = True
        Me.txtGcmExceptionReportSummary.Name = "txtGcmExceptionReportSummary"
        Me.txtGcmExceptionReportSummary.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtGcmExceptionReportSummary.Size = New System.Drawing.Size(303, 117)
        Me.txtGcmExceptionReportSummary.TabIndex = 29
        '
        'lblBlockErrorCount
        '
        Me.lblBlockErrorCount.AutoSize = True
        Me.lblBlockErrorCount.Location = New System.Drawing.Point(179, 124)
        Me.lblBlockErrorCount.Name = "lblBlockErrorCount"
        Me.lblBlockErrorCount.Size = New System.Drawing.Size(76, 13)
        Me.lblBlockErrorCount.TabIndex = 27
        Me.lblBlockErrorCount.Text = "Block Errors: 0"
        '
        'lblAttributeErrorCount
        '
        Me.lblAttributeErrorCount.AutoSize = True
        Me.lblAttributeErrorCount.Location = New System.Drawing.Point(179, 146)
        Me.lblAttributeErrorCount.Name = "lblAttributeErrorCount"
        Me.lblAttributeErrorCount.Size = New System.Drawing.Size(88, 13)
        Me.lblAttributeErrorCount.TabIndex = 28
        Me.lblAttributeErrorCount.Text = "Attribute Errors: 0"
        '
        'pbGcmExceptionReport2
        '
        Me.pbGcmExceptionReport2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbGcmExceptionReport2.Location = New System.Drawing.Point(6, 407)
        Me.pbGcmExceptionReport2.Name = "pbGcmExceptionReport2"
        Me.pbGcmExceptionReport2.Size = New System.Drawing.Size(384, 13)
        Me.pbGcmExceptionReport2.TabIndex = 20
        '
        'btnGcmReportUnselectAll
        '
        Me.btnGcmReportUnselectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnGcmReportUnselectAll.Location = New System.Drawing.Point(87, 209)
        Me.btnGcmReportUnselectAll.Name = "btnGcmReportUnselectAll"
        Me.btnGcmReportUnselectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnGcmReportUnselectAll.TabIndex = 19
        Me.btnGcmReportUnselectAll.Text = "Unselect All"
        Me.btnGcmReportUnselectAll.UseVisualStyleBackColor = True
        '
        'btnGcmReportSelectAll
        '
        Me.btnGcmReportSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnGcmReportSelectAll.Location = New System.Drawing.Point(6, 209)
        Me.btnGcmReportSelectAll.Name = "btnGcmReportSelectAll"
        Me.btnGcmReportSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnGcmReportSelectAll.TabIndex = 18
        Me.btnGcmReportSelectAll.Text = "Select All"
        Me.btnGcmReportSelectAll.UseVisualStyleBackColor = True
        '
        'btnGcmExceptionReportCancel
        '
        Me.btnGcmExceptionReportCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGcmExceptionReportCancel.Enabled = False
        Me.btnGcmExceptionReportCancel.Location = New System.Drawing.Point(315, 359)
        Me.btnGcmExceptionReportCancel.Name = "btnGcmExceptionReportCancel"
        Me.btnGcmExceptionReportCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnGcmExceptionReportCancel.TabIndex = 3
        Me.btnGcmExceptionReportCancel.Text = "Cancel"
        Me.btnGcmExceptionReportCancel.UseVisualStyleBackColor = True
        '
        'lbxGcmReportDevices
        '
        Me.lbxGcmReportDevices.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbxGcmReportDevices.CheckOnClick = True
        Me.lbxGcmReportDevices.FormattingEnabled = True
        Me.lbxGcmReportDevices.Location = New System.Drawing.Point(6, 19)
        Me.lbxGcmReportDevices.Name = "lbxGcmReportDevices"
        Me.lbxGcmReportDevices.Size = New System.Drawing.Size(165, 184)
        Me.lbxGcmReportDevices.TabIndex = 2
        '
        'pbGcmExceptionReport
        '
        Me.pbGcmExceptionReport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbGcmExceptionReport.Location = New System.Drawing.Point(6, 388)
        Me.pbGcmExceptionReport.Name = "pbGcmExceptionReport"
        Me.pbGcmExceptionReport.Size = New System.Drawing.Size(384, 13)
        Me.pbGcmExceptionReport.TabIndex = 1
        '
        'btnGcmExceptionReportRun
        '
        Me.btnGcmExceptionReportRun.Location = New System.Drawing.Point(177, 19)
        Me.btnGcmExceptionReportRun.Name = "btnGcmExceptionReportRun"
        Me.btnGcmExceptionReportRun.Size = New System.Drawing.Size(170, 23)
        Me.btnGcmExceptionReportRun.TabIndex = 0
        Me.btnGcmExceptionReportRun.Text = "Run GCM Exception Report"
        Me.btnGcmExceptionReportRun.UseVisualStyleBackColor = True
        '
        'tbpObjectParameters
        '
        Me.tbpObjectParameters.Controls.Add(Me.GroupBox3)
        Me.tbpObjectParameters.Controls.Add(Me.GroupBox2)
        Me.tbpObjectParameters.Location = New System.Drawing.Point(4, 22)
        Me.tbpObjectParameters.Name = "tbpObjectParameters"
        Me.tbpObjectParameters.Size = New System.Drawing.Size(797, 540)
        Me.tbpObjectParameters.TabIndex = 2
        Me.tbpObjectParameters.Text = "(Logs and Alarms)"
        Me.tbpObjectParameters.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.nudAlarmNotificationClass)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 171)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(333, 56)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Alarms"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(19, 26)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(91, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Notification Class:"
        '
        'nudAlarmNotificationClass
        '
        Me.nudAlarmNotificationClass.Location = New System.Drawing.Point(122, 24)
        Me.nudAlarmNotificationClass.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.nudAlarmNotificationClass.Minimum = New Decimal(New Integer() {99999, 0, 0, -2147483648})
        Me.nudAlarmNotificationClass.Name = "nudAlarmNotificationClass"
        Me.nudAlarmNotificationClass.Size = New System.Drawing.Size(71, 20)
        Me.nudAlarmNotificationClass.TabIndex = 4
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkLogArchivePolled)
        Me.GroupBox2.Controls.Add(Me.chkLogArchiveDaily)
        Me.GroupBox2.Controls.Add(Me.chkLogArchiveNearFull)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.optLogCollectionCov)
        Me.GroupBox2.Controls.Add(Me.optLogCollectionInterval)
        Me.GroupBox2.Controls.Add(Me.nudLogInterval)
        Me.GroupBox2.Controls.Add(Me.nudLogBufferSize)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 13)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(333, 136)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Log Parameters"
        '
        'chkLogArchivePolled
        '
        Me.chkLogArchivePolled.AutoSize = True
        Me.chkLogArchivePolled.Location = New System.Drawing.Point(251, 103)
        Me.chkLogArchivePolled.Name = "chkLogArchivePolled"
        Me.chkLogArchivePolled.Size = New System.Drawing.Size(55, 17)
        Me.chkLogArchivePolled.TabIndex = 10
        Me.chkLogArchivePolled.Text = "Polled"
        Me.chkLogArchivePolled.UseVisualStyleBackColor = True
        '
        'chkLogArchiveDaily
        '
        Me.chkLogArchiveDaily.AutoSize = True
        Me.chkLogArchiveDaily.Location = New System.Drawing.Point(196, 103)
        Me.chkLogArchiveDaily.Name = "chkLogArchiveDaily"
        Me.chkLogArchiveDaily.Size = New System.Drawing.Size(49, 17)
        Me.chkLogArchiveDaily.TabIndex = 9
        Me.chkLogArchiveDaily.Text = "Daily"
        Me.chkLogArchiveDaily.UseVisualStyleBackColor = True
        '
        'chkLogArchiveNearFull
        '
        Me.chkLogArchiveNearFull.AutoSize = True
        Me.chkLogArchiveNearFull.Location = New System.Drawing.Point(122, 103)
        Me.chkLogArchiveNearFull.Name = "chkLogArchiveNearFull"
        Me.chkLogArchiveNearFull.Size = New System.Drawing.Size(68, 17)
        Me.chkLogArchiveNearFull.TabIndex = 8
        Me.chkLogArchiveNearFull.Text = "Near Full"
        Me.chkLogArchiveNearFull.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(19, 103)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(77, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Archive Setup:"
        '
        'optLogCollectionCov
        '
        Me.optLogCollectionCov.AutoSize = True
        Me.optLogCollectionCov.Location = New System.Drawing.Point(188, 52)
        Me.optLogCollectionCov.Name = "optLogCollectionCov"
        Me.optLogCollectionCov.Size = New System.Drawing.Size(104, 17)
        Me.optLogCollectionCov.TabIndex = 6
        Me.optLogCollectionCov.Text = "Change of Value"
        Me.optLogCollectionCov.UseVisualStyleBackColor = True
        '
        'optLogCollectionInterval
        '
        Me.optLogCollectionInterval.AutoSize = True
        Me.optLogCollectionInterval.Checked = True
        Me.optLogCollectionInterval.Location = New System.Drawing.Point(122, 52)
        Me.optLogCollectionInterval.Name = "optLogCollectionInterval"
        Me.optLogCollectionInterval.Size = New System.Drawing.Size(60, 17)
        Me.optLogCollectionInterval.TabIndex = 5
        Me.optLogCollectionInterval.TabStop = True
        Me.optLogCollectionInterval.Text = "Interval"
        Me.optLogCollectionInterval.UseVisualStyleBackColor = True
        '
        'nudLogInterval
        '
        Me.nudLogInterval.Location = New System.Drawing.Point(122, 76)
        Me.nudLogInterval.Maximum = New Decimal(New Integer() {11520, 0, 0, 0})
        Me.nudLogInterval.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudLogInterval.Name = "nudLogInterval"
        Me.nudLogInterval.Size = New System.Drawing.Size(71, 20)
        Me.nudLogInterval.TabIndex = 4
        Me.nudLogInterval.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'nudLogBufferSize
        '
        Me.nudLogBufferSize.Location = New System.Drawing.Point(122, 24)
        Me.nudLogBufferSize.Maximum = New Decimal(New Integer() {11520, 0, 0, 0})
        Me.nudLogBufferSize.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudLogBufferSize.Name = "nudLogBufferSize"
        Me.nudLogBufferSize.Size = New System.Drawing.Size(71, 20)
        Me.nudLogBufferSize.TabIndex = 3
        Me.nudLogBufferSize.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 78)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(45, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Interval:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 54)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Collection Mode:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Buffer Size:"
        '
        'VeltaLiaFormCompilerNw8k
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(829, 590)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "VeltaLiaFormCompilerNw8k"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Network 8000 Compiler"
        Me.TabControl1.ResumeLayout(False)
        Me.tbpFlowchart.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpFlowchart.ResumeLayout(False)
        Me.pnlFlowchart.ResumeLayout(False)
        Me.pnlFlowchart.PerformLayout()
        Me.tbpConvert.ResumeLayout(False)
        Me.tbpConvert.PerformLayout()
        Me.tbpReports.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.tbpObjectParameters.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.nudAlarmNotificationClass, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.nudLogInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLogBufferSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
