Partial Public Class VeltaLiaFormPartsDatabaseTest1
    Inherits System.Windows.Forms.Form

  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.btnCachePzToDs = New System.Windows.Forms.Button
    Me.pbStatus = New System.Windows.Forms.ProgressBar
    Me.btnImportIxvoto = New System.Windows.Forms.Button
    Me.txtStatus = New System.Windows.Forms.TextBox
    Me.txtOutput = New System.Windows.Forms.TextBox
    Me.btnCompareDsCacheToPartsOriginal = New System.Windows.Forms.Button
    Me.chkCompareParts = New System.Windows.Forms.CheckBox
    Me.chkCompareValveBodies = New System.Windows.Forms.CheckBox
    Me.GroupBox1 = New System.Windows.Forms.GroupBox
    Me.chkCompareSensors = New System.Windows.Forms.CheckBox
    Me.chkCompareValveAssemblies = New System.Windows.Forms.CheckBox
    Me.chkCompareActuators = New System.Windows.Forms.CheckBox
    Me.grpValidation = New System.Windows.Forms.GroupBox
    Me.btnValidateValveAssemblies = New System.Windows.Forms.Button
    Me.btnValidateSignalRanges = New System.Windows.Forms.Button
    Me.btnGenerateValvePartDescriptions = New System.Windows.Forms.Button
    Me.GroupBox2 = New System.Windows.Forms.GroupBox
    Me.optImportTAC = New System.Windows.Forms.RadioButton
    Me.optImportIxvoto = New System.Windows.Forms.RadioButton
    Me.btnCategoriesReport = New System.Windows.Forms.Button
    Me.GroupBox3 = New System.Windows.Forms.GroupBox
    Me.chkReportIncludeLaborCodes = New System.Windows.Forms.CheckBox
    Me.chkReportIncludeParts = New System.Windows.Forms.CheckBox
    Me.TabControl1 = New System.Windows.Forms.TabControl
    Me.tbpExportExcel = New System.Windows.Forms.TabPage
    Me.chkExportReveseTableOrder = New System.Windows.Forms.CheckBox
    Me.btnExportColumnsUnselectAll = New System.Windows.Forms.Button
    Me.btnExportColumnsSelectAll = New System.Windows.Forms.Button
    Me.btnExportToExcel = New System.Windows.Forms.Button
    Me.btnExportLoadColumnList = New System.Windows.Forms.Button
    Me.lbxExportColumns = New System.Windows.Forms.CheckedListBox
    Me.tcExport = New System.Windows.Forms.TabControl
    Me.tbpTables = New System.Windows.Forms.TabPage
    Me.lbxExportTables = New System.Windows.Forms.CheckedListBox
    Me.tbpViews = New System.Windows.Forms.TabPage
    Me.lbxExportViews = New System.Windows.Forms.CheckedListBox
    Me.tbpImportExcel = New System.Windows.Forms.TabPage
    Me.btnImportFromExcel_Update = New System.Windows.Forms.Button
    Me.Label5 = New System.Windows.Forms.Label
    Me.lbxImportFromExcel_ColumnsToPreview = New System.Windows.Forms.CheckedListBox
    Me.btnImportFromExcel_Preview = New System.Windows.Forms.Button
    Me.txtImportFromExcel_PrimaryKey = New System.Windows.Forms.TextBox
    Me.Label4 = New System.Windows.Forms.Label
    Me.btnImportFromExcel_GetColumnList = New System.Windows.Forms.Button
    Me.Label3 = New System.Windows.Forms.Label
    Me.GroupBox4 = New System.Windows.Forms.GroupBox
    Me.optImportFromExcel_Insert = New System.Windows.Forms.RadioButton
    Me.optImportFromExcel_Update = New System.Windows.Forms.RadioButton
    Me.cbxImportFromExcel_ToTableName = New System.Windows.Forms.ComboBox
    Me.lbxImportFromExcel_ColumnsToImport = New System.Windows.Forms.CheckedListBox
    Me.Label2 = New System.Windows.Forms.Label
    Me.cbxImportFromExcel_WorksheetName = New System.Windows.Forms.ComboBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.fnbImportFromExcel = New Aldenor.IO.FileNameBrowser
    Me.tbpImportIxvoto = New System.Windows.Forms.TabPage
    Me.tbpImportTac = New System.Windows.Forms.TabPage
    Me.chkImportTacKeepDuplicateParts = New System.Windows.Forms.CheckBox
    Me.btnTacMergeToPzParts = New System.Windows.Forms.Button
    Me.btnRunDsTacMergedReport = New System.Windows.Forms.Button
    Me.btnRunTacPricingReports = New System.Windows.Forms.Button
    Me.btnTacPricingToolImport = New System.Windows.Forms.Button
    Me.fnbTacPartsEx = New Aldenor.IO.FileNameBrowser
    Me.fnbTacPricingToolXls = New Aldenor.IO.FileNameBrowser
    Me.tbpValidation = New System.Windows.Forms.TabPage
    Me.tbpCachePzToDs = New System.Windows.Forms.TabPage
    Me.fnbDsPartsOriginal = New Aldenor.IO.FileNameBrowser
    Me.fnbDsCacheTemplate = New Aldenor.IO.FileNameBrowser
    Me.fnbDsCache = New Aldenor.IO.FileNameBrowser
    Me.tbpReports = New System.Windows.Forms.TabPage
    Me.fnbCategoryLaborCodes = New Aldenor.IO.FileNameBrowser
    Me.GroupBox1.SuspendLayout()
    Me.grpValidation.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    Me.GroupBox3.SuspendLayout()
    Me.TabControl1.SuspendLayout()
    Me.tbpExportExcel.SuspendLayout()
    Me.tcExport.SuspendLayout()
    Me.tbpTables.SuspendLayout()
    Me.tbpViews.SuspendLayout()
    Me.tbpImportExcel.SuspendLayout()
    Me.GroupBox4.SuspendLayout()
    Me.tbpImportIxvoto.SuspendLayout()
    Me.tbpImportTac.SuspendLayout()
    Me.tbpValidation.SuspendLayout()
    Me.tbpCachePzToDs.SuspendLayout()
    Me.tbpReports.SuspendLayout()
    Me.SuspendLayout()
    '
    'btnCachePzToDs
    '
    Me.btnCachePzToDs.Location = New System.Drawing.Point(15, 25)
    Me.btnCachePzToDs.Name = "btnCachePzToDs"
    Me.btnCachePzToDs.Size = New System.Drawing.Size(126, 23)
    Me.btnCachePzToDs.TabIndex = 1
    Me.btnCachePzToDs.Text = "Cache Pz to Ds"
    Me.btnCachePzToDs.UseVisualStyleBackColor = True
    '
    'pbStatus
    '
    Me.pbStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.pbStatus.Location = New System.Drawing.Point(12, 499)
    Me.pbStatus.Name = "pbStatus"
    Me.pbStatus.Size = New System.Drawing.Size(747, 17)
    Me.pbStatus.TabIndex = 3
    '
    'btnImportIxvoto
    '
    Me.btnImportIxvoto.Enabled = False
    Me.btnImportIxvoto.Location = New System.Drawing.Point(6, 19)
    Me.btnImportIxvoto.Name = "btnImportIxvoto"
    Me.btnImportIxvoto.Size = New System.Drawing.Size(126, 23)
    Me.btnImportIxvoto.TabIndex = 5
    Me.btnImportIxvoto.Text = "Import Ixvoto"
    Me.btnImportIxvoto.UseVisualStyleBackColor = True
    '
    'txtStatus
    '
    Me.txtStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtStatus.Location = New System.Drawing.Point(12, 473)
    Me.txtStatus.Name = "txtStatus"
    Me.txtStatus.ReadOnly = True
    Me.txtStatus.Size = New System.Drawing.Size(747, 20)
    Me.txtStatus.TabIndex = 6
    '
    'txtOutput
    '
    Me.txtOutput.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtOutput.Location = New System.Drawing.Point(12, 291)
    Me.txtOutput.Multiline = True
    Me.txtOutput.Name = "txtOutput"
    Me.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.txtOutput.Size = New System.Drawing.Size(747, 176)
    Me.txtOutput.TabIndex = 7
    '
    'btnCompareDsCacheToPartsOriginal
    '
    Me.btnCompareDsCacheToPartsOriginal.Location = New System.Drawing.Point(15, 54)
    Me.btnCompareDsCacheToPartsOriginal.Name = "btnCompareDsCacheToPartsOriginal"
    Me.btnCompareDsCacheToPartsOriginal.Size = New System.Drawing.Size(254, 23)
    Me.btnCompareDsCacheToPartsOriginal.TabIndex = 8
    Me.btnCompareDsCacheToPartsOriginal.Text = "Compare DsCache to Parts_Original"
    Me.btnCompareDsCacheToPartsOriginal.UseVisualStyleBackColor = True
    '
    'chkCompareParts
    '
    Me.chkCompareParts.AutoSize = True
    Me.chkCompareParts.Location = New System.Drawing.Point(15, 83)
    Me.chkCompareParts.Name = "chkCompareParts"
    Me.chkCompareParts.Size = New System.Drawing.Size(50, 17)
    Me.chkCompareParts.TabIndex = 10
    Me.chkCompareParts.Text = "Parts"
    Me.chkCompareParts.UseVisualStyleBackColor = True
    '
    'chkCompareValveBodies
    '
    Me.chkCompareValveBodies.AutoSize = True
    Me.chkCompareValveBodies.Location = New System.Drawing.Point(15, 106)
    Me.chkCompareValveBodies.Name = "chkCompareValveBodies"
    Me.chkCompareValveBodies.Size = New System.Drawing.Size(88, 17)
    Me.chkCompareValveBodies.TabIndex = 11
    Me.chkCompareValveBodies.Text = "Valve Bodies"
    Me.chkCompareValveBodies.UseVisualStyleBackColor = True
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.chkCompareSensors)
    Me.GroupBox1.Controls.Add(Me.chkCompareValveAssemblies)
    Me.GroupBox1.Controls.Add(Me.chkCompareActuators)
    Me.GroupBox1.Controls.Add(Me.btnCompareDsCacheToPartsOriginal)
    Me.GroupBox1.Controls.Add(Me.chkCompareValveBodies)
    Me.GroupBox1.Controls.Add(Me.chkCompareParts)
    Me.GroupBox1.Controls.Add(Me.btnCachePzToDs)
    Me.GroupBox1.Location = New System.Drawing.Point(6, 96)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(284, 140)
    Me.GroupBox1.TabIndex = 12
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Cache to Ds"
    '
    'chkCompareSensors
    '
    Me.chkCompareSensors.AutoSize = True
    Me.chkCompareSensors.Location = New System.Drawing.Point(205, 83)
    Me.chkCompareSensors.Name = "chkCompareSensors"
    Me.chkCompareSensors.Size = New System.Drawing.Size(64, 17)
    Me.chkCompareSensors.TabIndex = 14
    Me.chkCompareSensors.Text = "Sensors"
    Me.chkCompareSensors.UseVisualStyleBackColor = True
    '
    'chkCompareValveAssemblies
    '
    Me.chkCompareValveAssemblies.AutoSize = True
    Me.chkCompareValveAssemblies.Location = New System.Drawing.Point(108, 106)
    Me.chkCompareValveAssemblies.Name = "chkCompareValveAssemblies"
    Me.chkCompareValveAssemblies.Size = New System.Drawing.Size(108, 17)
    Me.chkCompareValveAssemblies.TabIndex = 13
    Me.chkCompareValveAssemblies.Text = "Valve Assemblies"
    Me.chkCompareValveAssemblies.UseVisualStyleBackColor = True
    '
    'chkCompareActuators
    '
    Me.chkCompareActuators.AutoSize = True
    Me.chkCompareActuators.Location = New System.Drawing.Point(108, 83)
    Me.chkCompareActuators.Name = "chkCompareActuators"
    Me.chkCompareActuators.Size = New System.Drawing.Size(71, 17)
    Me.chkCompareActuators.TabIndex = 12
    Me.chkCompareActuators.Text = "Actuators"
    Me.chkCompareActuators.UseVisualStyleBackColor = True
    '
    'grpValidation
    '
    Me.grpValidation.Controls.Add(Me.btnValidateValveAssemblies)
    Me.grpValidation.Controls.Add(Me.btnValidateSignalRanges)
    Me.grpValidation.Controls.Add(Me.btnGenerateValvePartDescriptions)
    Me.grpValidation.Location = New System.Drawing.Point(6, 16)
    Me.grpValidation.Name = "grpValidation"
    Me.grpValidation.Size = New System.Drawing.Size(199, 140)
    Me.grpValidation.TabIndex = 15
    Me.grpValidation.TabStop = False
    Me.grpValidation.Text = "Validation"
    '
    'btnValidateValveAssemblies
    '
    Me.btnValidateValveAssemblies.Enabled = False
    Me.btnValidateValveAssemblies.Location = New System.Drawing.Point(6, 19)
    Me.btnValidateValveAssemblies.Name = "btnValidateValveAssemblies"
    Me.btnValidateValveAssemblies.Size = New System.Drawing.Size(182, 23)
    Me.btnValidateValveAssemblies.TabIndex = 15
    Me.btnValidateValveAssemblies.Text = "Validate Valve Assemblies"
    '
    'btnValidateSignalRanges
    '
    Me.btnValidateSignalRanges.Enabled = False
    Me.btnValidateSignalRanges.Location = New System.Drawing.Point(6, 48)
    Me.btnValidateSignalRanges.Name = "btnValidateSignalRanges"
    Me.btnValidateSignalRanges.Size = New System.Drawing.Size(182, 23)
    Me.btnValidateSignalRanges.TabIndex = 17
    Me.btnValidateSignalRanges.Text = "Validate Signal Ranges"
    '
    'btnGenerateValvePartDescriptions
    '
    Me.btnGenerateValvePartDescriptions.Location = New System.Drawing.Point(6, 77)
    Me.btnGenerateValvePartDescriptions.Name = "btnGenerateValvePartDescriptions"
    Me.btnGenerateValvePartDescriptions.Size = New System.Drawing.Size(182, 23)
    Me.btnGenerateValvePartDescriptions.TabIndex = 16
    Me.btnGenerateValvePartDescriptions.Text = "Generate Valve Part Descriptions"
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.optImportTAC)
    Me.GroupBox2.Controls.Add(Me.optImportIxvoto)
    Me.GroupBox2.Controls.Add(Me.btnImportIxvoto)
    Me.GroupBox2.Location = New System.Drawing.Point(15, 18)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(186, 77)
    Me.GroupBox2.TabIndex = 16
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Import Ixvoto Parts"
    '
    'optImportTAC
    '
    Me.optImportTAC.AutoSize = True
    Me.optImportTAC.Location = New System.Drawing.Point(80, 44)
    Me.optImportTAC.Name = "optImportTAC"
    Me.optImportTAC.Size = New System.Drawing.Size(46, 17)
    Me.optImportTAC.TabIndex = 7
    Me.optImportTAC.Text = "TAC"
    Me.optImportTAC.UseVisualStyleBackColor = True
    '
    'optImportIxvoto
    '
    Me.optImportIxvoto.AutoSize = True
    Me.optImportIxvoto.Checked = True
    Me.optImportIxvoto.Location = New System.Drawing.Point(7, 44)
    Me.optImportIxvoto.Name = "optImportIxvoto"
    Me.optImportIxvoto.Size = New System.Drawing.Size(67, 17)
    Me.optImportIxvoto.TabIndex = 6
    Me.optImportIxvoto.TabStop = True
    Me.optImportIxvoto.Text = "Ixvoto"
    Me.optImportIxvoto.UseVisualStyleBackColor = True
    '
    'btnCategoriesReport
    '
    Me.btnCategoriesReport.Location = New System.Drawing.Point(6, 23)
    Me.btnCategoriesReport.Name = "btnCategoriesReport"
    Me.btnCategoriesReport.Size = New System.Drawing.Size(126, 23)
    Me.btnCategoriesReport.TabIndex = 8
    Me.btnCategoriesReport.Text = "Categories Report"
    Me.btnCategoriesReport.UseVisualStyleBackColor = True
    '
    'GroupBox3
    '
    Me.GroupBox3.Controls.Add(Me.chkReportIncludeLaborCodes)
    Me.GroupBox3.Controls.Add(Me.chkReportIncludeParts)
    Me.GroupBox3.Controls.Add(Me.btnCategoriesReport)
    Me.GroupBox3.Location = New System.Drawing.Point(13, 57)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Size = New System.Drawing.Size(197, 136)
    Me.GroupBox3.TabIndex = 17
    Me.GroupBox3.TabStop = False
    Me.GroupBox3.Text = "Categories Report"
    '
    'chkReportIncludeLaborCodes
    '
    Me.chkReportIncludeLaborCodes.AutoSize = True
    Me.chkReportIncludeLaborCodes.Location = New System.Drawing.Point(6, 53)
    Me.chkReportIncludeLaborCodes.Name = "chkReportIncludeLaborCodes"
    Me.chkReportIncludeLaborCodes.Size = New System.Drawing.Size(170, 17)
    Me.chkReportIncludeLaborCodes.TabIndex = 16
    Me.chkReportIncludeLaborCodes.Text = "Include Labor Codes in Report"
    Me.chkReportIncludeLaborCodes.UseVisualStyleBackColor = True
    '
    'chkReportIncludeParts
    '
    Me.chkReportIncludeParts.AutoSize = True
    Me.chkReportIncludeParts.Location = New System.Drawing.Point(6, 76)
    Me.chkReportIncludeParts.Name = "chkReportIncludeParts"
    Me.chkReportIncludeParts.Size = New System.Drawing.Size(134, 17)
    Me.chkReportIncludeParts.TabIndex = 15
    Me.chkReportIncludeParts.Text = "Include Parts in Report"
    Me.chkReportIncludeParts.UseVisualStyleBackColor = True
    '
    'TabControl1
    '
    Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TabControl1.Controls.Add(Me.tbpExportExcel)
    Me.TabControl1.Controls.Add(Me.tbpImportExcel)
    Me.TabControl1.Controls.Add(Me.tbpImportIxvoto)
    Me.TabControl1.Controls.Add(Me.tbpImportTac)
    Me.TabControl1.Controls.Add(Me.tbpValidation)
    Me.TabControl1.Controls.Add(Me.tbpCachePzToDs)
    Me.TabControl1.Controls.Add(Me.tbpReports)
    Me.TabControl1.Location = New System.Drawing.Point(12, 12)
    Me.TabControl1.Name = "TabControl1"
    Me.TabControl1.SelectedIndex = 0
    Me.TabControl1.Size = New System.Drawing.Size(751, 273)
    Me.TabControl1.TabIndex = 18
    '
    'tbpExportExcel
    '
    Me.tbpExportExcel.Controls.Add(Me.chkExportReveseTableOrder)
    Me.tbpExportExcel.Controls.Add(Me.btnExportColumnsUnselectAll)
    Me.tbpExportExcel.Controls.Add(Me.btnExportColumnsSelectAll)
    Me.tbpExportExcel.Controls.Add(Me.btnExportToExcel)
    Me.tbpExportExcel.Controls.Add(Me.btnExportLoadColumnList)
    Me.tbpExportExcel.Controls.Add(Me.lbxExportColumns)
    Me.tbpExportExcel.Controls.Add(Me.tcExport)
    Me.tbpExportExcel.Location = New System.Drawing.Point(4, 22)
    Me.tbpExportExcel.Name = "tbpExportExcel"
    Me.tbpExportExcel.Padding = New System.Windows.Forms.Padding(3)
    Me.tbpExportExcel.Size = New System.Drawing.Size(743, 247)
    Me.tbpExportExcel.TabIndex = 5
    Me.tbpExportExcel.Text = "Export to Excel"
    Me.tbpExportExcel.UseVisualStyleBackColor = True
    '
    'chkExportReveseTableOrder
    '
    Me.chkExportReveseTableOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.chkExportReveseTableOrder.AutoSize = True
    Me.chkExportReveseTableOrder.Location = New System.Drawing.Point(10, 227)
    Me.chkExportReveseTableOrder.Name = "chkExportReveseTableOrder"
    Me.chkExportReveseTableOrder.Size = New System.Drawing.Size(125, 17)
    Me.chkExportReveseTableOrder.TabIndex = 4
    Me.chkExportReveseTableOrder.Text = "Reverse Table Order"
    Me.chkExportReveseTableOrder.UseVisualStyleBackColor = True
    '
    'btnExportColumnsUnselectAll
    '
    Me.btnExportColumnsUnselectAll.Location = New System.Drawing.Point(455, 218)
    Me.btnExportColumnsUnselectAll.Name = "btnExportColumnsUnselectAll"
    Me.btnExportColumnsUnselectAll.Size = New System.Drawing.Size(75, 23)
    Me.btnExportColumnsUnselectAll.TabIndex = 6
    Me.btnExportColumnsUnselectAll.Text = "Unselect All"
    Me.btnExportColumnsUnselectAll.UseVisualStyleBackColor = True
    '
    'btnExportColumnsSelectAll
    '
    Me.btnExportColumnsSelectAll.Location = New System.Drawing.Point(374, 218)
    Me.btnExportColumnsSelectAll.Name = "btnExportColumnsSelectAll"
    Me.btnExportColumnsSelectAll.Size = New System.Drawing.Size(75, 23)
    Me.btnExportColumnsSelectAll.TabIndex = 5
    Me.btnExportColumnsSelectAll.Text = "Select All"
    Me.btnExportColumnsSelectAll.UseVisualStyleBackColor = True
    '
    'btnExportToExcel
    '
    Me.btnExportToExcel.Location = New System.Drawing.Point(609, 218)
    Me.btnExportToExcel.Name = "btnExportToExcel"
    Me.btnExportToExcel.Size = New System.Drawing.Size(112, 23)
    Me.btnExportToExcel.TabIndex = 4
    Me.btnExportToExcel.Text = "Export to Excel"
    Me.btnExportToExcel.UseVisualStyleBackColor = True
    '
    'btnExportLoadColumnList
    '
    Me.btnExportLoadColumnList.Location = New System.Drawing.Point(374, 6)
    Me.btnExportLoadColumnList.Name = "btnExportLoadColumnList"
    Me.btnExportLoadColumnList.Size = New System.Drawing.Size(112, 23)
    Me.btnExportLoadColumnList.TabIndex = 3
    Me.btnExportLoadColumnList.Text = "Load Column List"
    Me.btnExportLoadColumnList.UseVisualStyleBackColor = True
    '
    'lbxExportColumns
    '
    Me.lbxExportColumns.CheckOnClick = True
    Me.lbxExportColumns.FormattingEnabled = True
    Me.lbxExportColumns.Location = New System.Drawing.Point(374, 35)
    Me.lbxExportColumns.Name = "lbxExportColumns"
    Me.lbxExportColumns.Size = New System.Drawing.Size(203, 169)
    Me.lbxExportColumns.TabIndex = 2
    '
    'tcExport
    '
    Me.tcExport.Controls.Add(Me.tbpTables)
    Me.tcExport.Controls.Add(Me.tbpViews)
    Me.tcExport.Location = New System.Drawing.Point(6, 6)
    Me.tcExport.Name = "tcExport"
    Me.tcExport.SelectedIndex = 0
    Me.tcExport.Size = New System.Drawing.Size(362, 216)
    Me.tcExport.TabIndex = 1
    '
    'tbpTables
    '
    Me.tbpTables.Controls.Add(Me.lbxExportTables)
    Me.tbpTables.Location = New System.Drawing.Point(4, 22)
    Me.tbpTables.Name = "tbpTables"
    Me.tbpTables.Padding = New System.Windows.Forms.Padding(3)
    Me.tbpTables.Size = New System.Drawing.Size(354, 190)
    Me.tbpTables.TabIndex = 0
    Me.tbpTables.Text = "Tables"
    Me.tbpTables.UseVisualStyleBackColor = True
    '
    'lbxExportTables
    '
    Me.lbxExportTables.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lbxExportTables.CheckOnClick = True
    Me.lbxExportTables.FormattingEnabled = True
    Me.lbxExportTables.Location = New System.Drawing.Point(6, 6)
    Me.lbxExportTables.Name = "lbxExportTables"
    Me.lbxExportTables.Size = New System.Drawing.Size(342, 169)
    Me.lbxExportTables.TabIndex = 3
    '
    'tbpViews
    '
    Me.tbpViews.Controls.Add(Me.lbxExportViews)
    Me.tbpViews.Location = New System.Drawing.Point(4, 22)
    Me.tbpViews.Name = "tbpViews"
    Me.tbpViews.Padding = New System.Windows.Forms.Padding(3)
    Me.tbpViews.Size = New System.Drawing.Size(354, 190)
    Me.tbpViews.TabIndex = 1
    Me.tbpViews.Text = "Views"
    Me.tbpViews.UseVisualStyleBackColor = True
    '
    'lbxExportViews
    '
    Me.lbxExportViews.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lbxExportViews.CheckOnClick = True
    Me.lbxExportViews.FormattingEnabled = True
    Me.lbxExportViews.Location = New System.Drawing.Point(6, 12)
    Me.lbxExportViews.Name = "lbxExportViews"
    Me.lbxExportViews.Size = New System.Drawing.Size(334, 154)
    Me.lbxExportViews.TabIndex = 4
    '
    'tbpImportExcel
    '
    Me.tbpImportExcel.Controls.Add(Me.btnImportFromExcel_Update)
    Me.tbpImportExcel.Controls.Add(Me.Label5)
    Me.tbpImportExcel.Controls.Add(Me.lbxImportFromExcel_ColumnsToPreview)
    Me.tbpImportExcel.Controls.Add(Me.btnImportFromExcel_Preview)
    Me.tbpImportExcel.Controls.Add(Me.txtImportFromExcel_PrimaryKey)
    Me.tbpImportExcel.Controls.Add(Me.Label4)
    Me.tbpImportExcel.Controls.Add(Me.btnImportFromExcel_GetColumnList)
    Me.tbpImportExcel.Controls.Add(Me.Label3)
    Me.tbpImportExcel.Controls.Add(Me.GroupBox4)
    Me.tbpImportExcel.Controls.Add(Me.cbxImportFromExcel_ToTableName)
    Me.tbpImportExcel.Controls.Add(Me.lbxImportFromExcel_ColumnsToImport)
    Me.tbpImportExcel.Controls.Add(Me.Label2)
    Me.tbpImportExcel.Controls.Add(Me.cbxImportFromExcel_WorksheetName)
    Me.tbpImportExcel.Controls.Add(Me.Label1)
    Me.tbpImportExcel.Controls.Add(Me.fnbImportFromExcel)
    Me.tbpImportExcel.Location = New System.Drawing.Point(4, 22)
    Me.tbpImportExcel.Name = "tbpImportExcel"
    Me.tbpImportExcel.Size = New System.Drawing.Size(743, 247)
    Me.tbpImportExcel.TabIndex = 6
    Me.tbpImportExcel.Text = "Import/Update from Excel"
    Me.tbpImportExcel.UseVisualStyleBackColor = True
    '
    'btnImportFromExcel_Update
    '
    Me.btnImportFromExcel_Update.Enabled = False
    Me.btnImportFromExcel_Update.Location = New System.Drawing.Point(504, 221)
    Me.btnImportFromExcel_Update.Name = "btnImportFromExcel_Update"
    Me.btnImportFromExcel_Update.Size = New System.Drawing.Size(122, 23)
    Me.btnImportFromExcel_Update.TabIndex = 18
    Me.btnImportFromExcel_Update.Text = "Update Table"
    Me.btnImportFromExcel_Update.UseVisualStyleBackColor = True
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Location = New System.Drawing.Point(501, 78)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(134, 13)
    Me.Label5.TabIndex = 17
    Me.Label5.Text = "Columns to Import/Update:"
    '
    'lbxImportFromExcel_ColumnsToPreview
    '
    Me.lbxImportFromExcel_ColumnsToPreview.CheckOnClick = True
    Me.lbxImportFromExcel_ColumnsToPreview.FormattingEnabled = True
    Me.lbxImportFromExcel_ColumnsToPreview.Location = New System.Drawing.Point(333, 98)
    Me.lbxImportFromExcel_ColumnsToPreview.Name = "lbxImportFromExcel_ColumnsToPreview"
    Me.lbxImportFromExcel_ColumnsToPreview.Size = New System.Drawing.Size(165, 109)
    Me.lbxImportFromExcel_ColumnsToPreview.TabIndex = 16
    '
    'btnImportFromExcel_Preview
    '
    Me.btnImportFromExcel_Preview.Enabled = False
    Me.btnImportFromExcel_Preview.Location = New System.Drawing.Point(333, 221)
    Me.btnImportFromExcel_Preview.Name = "btnImportFromExcel_Preview"
    Me.btnImportFromExcel_Preview.Size = New System.Drawing.Size(122, 23)
    Me.btnImportFromExcel_Preview.TabIndex = 15
    Me.btnImportFromExcel_Preview.Text = "Generate Preview"
    Me.btnImportFromExcel_Preview.UseVisualStyleBackColor = True
    '
    'txtImportFromExcel_PrimaryKey
    '
    Me.txtImportFromExcel_PrimaryKey.Location = New System.Drawing.Point(401, 42)
    Me.txtImportFromExcel_PrimaryKey.Name = "txtImportFromExcel_PrimaryKey"
    Me.txtImportFromExcel_PrimaryKey.ReadOnly = True
    Me.txtImportFromExcel_PrimaryKey.Size = New System.Drawing.Size(135, 20)
    Me.txtImportFromExcel_PrimaryKey.TabIndex = 14
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(330, 45)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(65, 13)
    Me.Label4.TabIndex = 13
    Me.Label4.Text = "Primary Key:"
    '
    'btnImportFromExcel_GetColumnList
    '
    Me.btnImportFromExcel_GetColumnList.Location = New System.Drawing.Point(15, 202)
    Me.btnImportFromExcel_GetColumnList.Name = "btnImportFromExcel_GetColumnList"
    Me.btnImportFromExcel_GetColumnList.Size = New System.Drawing.Size(109, 23)
    Me.btnImportFromExcel_GetColumnList.TabIndex = 12
    Me.btnImportFromExcel_GetColumnList.Text = "Get Column List"
    Me.btnImportFromExcel_GetColumnList.UseVisualStyleBackColor = True
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(330, 79)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(103, 13)
    Me.Label3.TabIndex = 11
    Me.Label3.Text = "Columns to Preview:"
    '
    'GroupBox4
    '
    Me.GroupBox4.Controls.Add(Me.optImportFromExcel_Insert)
    Me.GroupBox4.Controls.Add(Me.optImportFromExcel_Update)
    Me.GroupBox4.Location = New System.Drawing.Point(15, 114)
    Me.GroupBox4.Name = "GroupBox4"
    Me.GroupBox4.Size = New System.Drawing.Size(301, 72)
    Me.GroupBox4.TabIndex = 10
    Me.GroupBox4.TabStop = False
    Me.GroupBox4.Text = "Import Type"
    '
    'optImportFromExcel_Insert
    '
    Me.optImportFromExcel_Insert.AutoSize = True
    Me.optImportFromExcel_Insert.Enabled = False
    Me.optImportFromExcel_Insert.Location = New System.Drawing.Point(6, 19)
    Me.optImportFromExcel_Insert.Name = "optImportFromExcel_Insert"
    Me.optImportFromExcel_Insert.Size = New System.Drawing.Size(190, 17)
    Me.optImportFromExcel_Insert.TabIndex = 8
    Me.optImportFromExcel_Insert.Text = "Add New Parts/Records (INSERT)"
    Me.optImportFromExcel_Insert.UseVisualStyleBackColor = True
    '
    'optImportFromExcel_Update
    '
    Me.optImportFromExcel_Update.AutoSize = True
    Me.optImportFromExcel_Update.Checked = True
    Me.optImportFromExcel_Update.Location = New System.Drawing.Point(6, 42)
    Me.optImportFromExcel_Update.Name = "optImportFromExcel_Update"
    Me.optImportFromExcel_Update.Size = New System.Drawing.Size(224, 17)
    Me.optImportFromExcel_Update.TabIndex = 9
    Me.optImportFromExcel_Update.TabStop = True
    Me.optImportFromExcel_Update.Text = "Update Existing Parts/Records (UPDATE)"
    Me.optImportFromExcel_Update.UseVisualStyleBackColor = True
    '
    'cbxImportFromExcel_ToTableName
    '
    Me.cbxImportFromExcel_ToTableName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbxImportFromExcel_ToTableName.FormattingEnabled = True
    Me.cbxImportFromExcel_ToTableName.Location = New System.Drawing.Point(130, 70)
    Me.cbxImportFromExcel_ToTableName.Name = "cbxImportFromExcel_ToTableName"
    Me.cbxImportFromExcel_ToTableName.Size = New System.Drawing.Size(186, 21)
    Me.cbxImportFromExcel_ToTableName.TabIndex = 7
    '
    'lbxImportFromExcel_ColumnsToImport
    '
    Me.lbxImportFromExcel_ColumnsToImport.CheckOnClick = True
    Me.lbxImportFromExcel_ColumnsToImport.FormattingEnabled = True
    Me.lbxImportFromExcel_ColumnsToImport.Location = New System.Drawing.Point(504, 98)
    Me.lbxImportFromExcel_ColumnsToImport.Name = "lbxImportFromExcel_ColumnsToImport"
    Me.lbxImportFromExcel_ColumnsToImport.Size = New System.Drawing.Size(165, 109)
    Me.lbxImportFromExcel_ColumnsToImport.TabIndex = 6
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(12, 73)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(112, 13)
    Me.Label2.TabIndex = 5
    Me.Label2.Text = "Import to Table Name:"
    '
    'cbxImportFromExcel_WorksheetName
    '
    Me.cbxImportFromExcel_WorksheetName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbxImportFromExcel_WorksheetName.FormattingEnabled = True
    Me.cbxImportFromExcel_WorksheetName.Location = New System.Drawing.Point(130, 41)
    Me.cbxImportFromExcel_WorksheetName.Name = "cbxImportFromExcel_WorksheetName"
    Me.cbxImportFromExcel_WorksheetName.Size = New System.Drawing.Size(186, 21)
    Me.cbxImportFromExcel_WorksheetName.TabIndex = 2
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(31, 44)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(93, 13)
    Me.Label1.TabIndex = 1
    Me.Label1.Text = "Worksheet Name:"
    '
    'fnbImportFromExcel
    '
    Me.fnbImportFromExcel.AllowDirectEntry = False
    Me.fnbImportFromExcel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fnbImportFromExcel.CheckFileExists = True
    Me.fnbImportFromExcel.FileName = ""
    Me.fnbImportFromExcel.FolderName = ""
    Me.fnbImportFromExcel.LabelText = "Workbook File Name:"
    Me.fnbImportFromExcel.Location = New System.Drawing.Point(3, 12)
    Me.fnbImportFromExcel.Name = "fnbImportFromExcel"
    Me.fnbImportFromExcel.OpenDialogFilter = "All Files (*.xls)|*.xls"
    Me.fnbImportFromExcel.OpenDialogTitle = "Select a File"
    Me.fnbImportFromExcel.Size = New System.Drawing.Size(737, 24)
    Me.fnbImportFromExcel.TabIndex = 0
    '
    'tbpImportIxvoto
    '
    Me.tbpImportIxvoto.Controls.Add(Me.GroupBox2)
    Me.tbpImportIxvoto.Location = New System.Drawing.Point(4, 22)
    Me.tbpImportIxvoto.Name = "tbpImportIxvoto"
    Me.tbpImportIxvoto.Size = New System.Drawing.Size(743, 247)
    Me.tbpImportIxvoto.TabIndex = 2
    Me.tbpImportIxvoto.Text = "Import Ixvoto"
    Me.tbpImportIxvoto.UseVisualStyleBackColor = True
    '
    'tbpImportTac
    '
    Me.tbpImportTac.Controls.Add(Me.chkImportTacKeepDuplicateParts)
    Me.tbpImportTac.Controls.Add(Me.btnTacMergeToPzParts)
    Me.tbpImportTac.Controls.Add(Me.btnRunDsTacMergedReport)
    Me.tbpImportTac.Controls.Add(Me.btnRunTacPricingReports)
    Me.tbpImportTac.Controls.Add(Me.btnTacPricingToolImport)
    Me.tbpImportTac.Controls.Add(Me.fnbTacPartsEx)
    Me.tbpImportTac.Controls.Add(Me.fnbTacPricingToolXls)
    Me.tbpImportTac.Location = New System.Drawing.Point(4, 22)
    Me.tbpImportTac.Name = "tbpImportTac"
    Me.tbpImportTac.Size = New System.Drawing.Size(743, 247)
    Me.tbpImportTac.TabIndex = 4
    Me.tbpImportTac.Text = "Import TAC"
    Me.tbpImportTac.UseVisualStyleBackColor = True
    '
    'chkImportTacKeepDuplicateParts
    '
    Me.chkImportTacKeepDuplicateParts.AutoSize = True
    Me.chkImportTacKeepDuplicateParts.Location = New System.Drawing.Point(266, 46)
    Me.chkImportTacKeepDuplicateParts.Name = "chkImportTacKeepDuplicateParts"
    Me.chkImportTacKeepDuplicateParts.Size = New System.Drawing.Size(126, 17)
    Me.chkImportTacKeepDuplicateParts.TabIndex = 10
    Me.chkImportTacKeepDuplicateParts.Text = "Keep Duplicate Parts"
    Me.chkImportTacKeepDuplicateParts.UseVisualStyleBackColor = True
    '
    'btnTacMergeToPzParts
    '
    Me.btnTacMergeToPzParts.Location = New System.Drawing.Point(13, 114)
    Me.btnTacMergeToPzParts.Name = "btnTacMergeToPzParts"
    Me.btnTacMergeToPzParts.Size = New System.Drawing.Size(128, 23)
    Me.btnTacMergeToPzParts.TabIndex = 9
    Me.btnTacMergeToPzParts.Text = "Merge to Pz_Parts"
    Me.btnTacMergeToPzParts.UseVisualStyleBackColor = True
    '
    'btnRunDsTacMergedReport
    '
    Me.btnRunDsTacMergedReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnRunDsTacMergedReport.Enabled = False
    Me.btnRunDsTacMergedReport.Location = New System.Drawing.Point(559, 209)
    Me.btnRunDsTacMergedReport.Name = "btnRunDsTacMergedReport"
    Me.btnRunDsTacMergedReport.Size = New System.Drawing.Size(163, 23)
    Me.btnRunDsTacMergedReport.TabIndex = 7
    Me.btnRunDsTacMergedReport.Text = "Run DS/TAC Merged Report"
    Me.btnRunDsTacMergedReport.UseVisualStyleBackColor = True
    '
    'btnRunTacPricingReports
    '
    Me.btnRunTacPricingReports.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnRunTacPricingReports.Enabled = False
    Me.btnRunTacPricingReports.Location = New System.Drawing.Point(559, 180)
    Me.btnRunTacPricingReports.Name = "btnRunTacPricingReports"
    Me.btnRunTacPricingReports.Size = New System.Drawing.Size(163, 23)
    Me.btnRunTacPricingReports.TabIndex = 5
    Me.btnRunTacPricingReports.Text = "Run DS vs. TAC Reports"
    Me.btnRunTacPricingReports.UseVisualStyleBackColor = True
    '
    'btnTacPricingToolImport
    '
    Me.btnTacPricingToolImport.Location = New System.Drawing.Point(13, 42)
    Me.btnTacPricingToolImport.Name = "btnTacPricingToolImport"
    Me.btnTacPricingToolImport.Size = New System.Drawing.Size(230, 23)
    Me.btnTacPricingToolImport.TabIndex = 1
    Me.btnTacPricingToolImport.Text = "Import to SQL (Src_TacPricingToolParts)"
    Me.btnTacPricingToolImport.UseVisualStyleBackColor = True
    '
    'fnbTacPartsEx
    '
    Me.fnbTacPartsEx.AllowDirectEntry = False
    Me.fnbTacPartsEx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fnbTacPartsEx.CheckFileExists = True
    Me.fnbTacPartsEx.FileName = ""
    Me.fnbTacPartsEx.FolderName = ""
    Me.fnbTacPartsEx.LabelText = "TAC Parts Ex Workbook:"
    Me.fnbTacPartsEx.Location = New System.Drawing.Point(13, 84)
    Me.fnbTacPartsEx.Name = "fnbTacPartsEx"
    Me.fnbTacPartsEx.OpenDialogFilter = "Excel Files (*.xls)|*.xls"
    Me.fnbTacPartsEx.OpenDialogTitle = "Select a File"
    Me.fnbTacPartsEx.Size = New System.Drawing.Size(723, 24)
    Me.fnbTacPartsEx.TabIndex = 8
    '
    'fnbTacPricingToolXls
    '
    Me.fnbTacPricingToolXls.AllowDirectEntry = False
    Me.fnbTacPricingToolXls.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fnbTacPricingToolXls.CheckFileExists = True
    Me.fnbTacPricingToolXls.FileName = ""
    Me.fnbTacPricingToolXls.FolderName = ""
    Me.fnbTacPricingToolXls.LabelText = "Pricing Tool Workbook:"
    Me.fnbTacPricingToolXls.Location = New System.Drawing.Point(13, 12)
    Me.fnbTacPricingToolXls.Name = "fnbTacPricingToolXls"
    Me.fnbTacPricingToolXls.OpenDialogFilter = "Excel Files (*.xls)|*.xls"
    Me.fnbTacPricingToolXls.OpenDialogTitle = "Select a File"
    Me.fnbTacPricingToolXls.Size = New System.Drawing.Size(723, 24)
    Me.fnbTacPricingToolXls.TabIndex = 0
    '
    'tbpValidation
    '
    Me.tbpValidation.Controls.Add(Me.grpValidation)
    Me.tbpValidation.Location = New System.Drawing.Point(4, 22)
    Me.tbpValidation.Name = "tbpValidation"
    Me.tbpValidation.Padding = New System.Windows.Forms.Padding(3)
    Me.tbpValidation.Size = New System.Drawing.Size(743, 247)
    Me.tbpValidation.TabIndex = 1
    Me.tbpValidation.Text = "Validation"
    Me.tbpValidation.UseVisualStyleBackColor = True
    '
    'tbpCachePzToDs
    '
    Me.tbpCachePzToDs.Controls.Add(Me.GroupBox1)
    Me.tbpCachePzToDs.Controls.Add(Me.fnbDsPartsOriginal)
    Me.tbpCachePzToDs.Controls.Add(Me.fnbDsCacheTemplate)
    Me.tbpCachePzToDs.Controls.Add(Me.fnbDsCache)
    Me.tbpCachePzToDs.Location = New System.Drawing.Point(4, 22)
    Me.tbpCachePzToDs.Name = "tbpCachePzToDs"
    Me.tbpCachePzToDs.Padding = New System.Windows.Forms.Padding(3)
    Me.tbpCachePzToDs.Size = New System.Drawing.Size(743, 247)
    Me.tbpCachePzToDs.TabIndex = 0
    Me.tbpCachePzToDs.Text = "Cache Pz to Ds"
    Me.tbpCachePzToDs.UseVisualStyleBackColor = True
    '
    'fnbDsPartsOriginal
    '
    Me.fnbDsPartsOriginal.AllowDirectEntry = False
    Me.fnbDsPartsOriginal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fnbDsPartsOriginal.CheckFileExists = True
    Me.fnbDsPartsOriginal.FileName = ""
    Me.fnbDsPartsOriginal.FolderName = ""
    Me.fnbDsPartsOriginal.LabelText = "Parts_Original Database:"
    Me.fnbDsPartsOriginal.Location = New System.Drawing.Point(6, 66)
    Me.fnbDsPartsOriginal.Name = "fnbDsPartsOriginal"
    Me.fnbDsPartsOriginal.OpenDialogFilter = "Database Files (*.mdb)|*.*"
    Me.fnbDsPartsOriginal.OpenDialogTitle = "Select a File"
    Me.fnbDsPartsOriginal.Size = New System.Drawing.Size(731, 24)
    Me.fnbDsPartsOriginal.TabIndex = 9
    '
    'fnbDsCacheTemplate
    '
    Me.fnbDsCacheTemplate.AllowDirectEntry = False
    Me.fnbDsCacheTemplate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fnbDsCacheTemplate.CheckFileExists = True
    Me.fnbDsCacheTemplate.FileName = ""
    Me.fnbDsCacheTemplate.FolderName = ""
    Me.fnbDsCacheTemplate.LabelText = "PzDs Cache Database Template:"
    Me.fnbDsCacheTemplate.Location = New System.Drawing.Point(6, 6)
    Me.fnbDsCacheTemplate.Name = "fnbDsCacheTemplate"
    Me.fnbDsCacheTemplate.OpenDialogFilter = "Database Files (*.mdb)|*.*"
    Me.fnbDsCacheTemplate.OpenDialogTitle = "Select a File"
    Me.fnbDsCacheTemplate.Size = New System.Drawing.Size(731, 24)
    Me.fnbDsCacheTemplate.TabIndex = 13
    '
    'fnbDsCache
    '
    Me.fnbDsCache.AllowDirectEntry = False
    Me.fnbDsCache.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fnbDsCache.CheckFileExists = True
    Me.fnbDsCache.FileName = ""
    Me.fnbDsCache.FolderName = ""
    Me.fnbDsCache.LabelText = "Cached DS Database:"
    Me.fnbDsCache.Location = New System.Drawing.Point(6, 36)
    Me.fnbDsCache.Name = "fnbDsCache"
    Me.fnbDsCache.OpenDialogFilter = "Database Files (*.mdb)|*.*"
    Me.fnbDsCache.OpenDialogTitle = "Select a File"
    Me.fnbDsCache.Size = New System.Drawing.Size(731, 24)
    Me.fnbDsCache.TabIndex = 2
    '
    'tbpReports
    '
    Me.tbpReports.Controls.Add(Me.fnbCategoryLaborCodes)
    Me.tbpReports.Controls.Add(Me.GroupBox3)
    Me.tbpReports.Location = New System.Drawing.Point(4, 22)
    Me.tbpReports.Name = "tbpReports"
    Me.tbpReports.Size = New System.Drawing.Size(743, 247)
    Me.tbpReports.TabIndex = 3
    Me.tbpReports.Text = "Reports"
    Me.tbpReports.UseVisualStyleBackColor = True
    '
    'fnbCategoryLaborCodes
    '
    Me.fnbCategoryLaborCodes.AllowDirectEntry = False
    Me.fnbCategoryLaborCodes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.fnbCategoryLaborCodes.CheckFileExists = True
    Me.fnbCategoryLaborCodes.FileName = ""
    Me.fnbCategoryLaborCodes.FolderName = ""
    Me.fnbCategoryLaborCodes.LabelText = "Category Labor Codes"
    Me.fnbCategoryLaborCodes.Location = New System.Drawing.Point(9, 13)
    Me.fnbCategoryLaborCodes.Name = "fnbCategoryLaborCodes"
    Me.fnbCategoryLaborCodes.OpenDialogFilter = "Excel Files (*.xls)|*.*"
    Me.fnbCategoryLaborCodes.OpenDialogTitle = "Select a File"
    Me.fnbCategoryLaborCodes.Size = New System.Drawing.Size(731, 24)
    Me.fnbCategoryLaborCodes.TabIndex = 18
    '
    'VeltaLiaFormPartsDatabaseTest1
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(775, 528)
    Me.Controls.Add(Me.TabControl1)
    Me.Controls.Add(Me.txtOutput)
    Me.Controls.Add(Me.txtStatus)
    Me.Controls.Add(Me.pbStatus)
    Me.Name = "VeltaLiaFormPartsDatabaseTest1"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Parts Database Test 1"
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    Me.grpValidation.ResumeLayout(False)
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox2.PerformLayout()
    Me.GroupBox3.ResumeLayout(False)
    Me.GroupBox3.PerformLayout()
    Me.TabControl1.ResumeLayout(False)
    Me.tbpExportExcel.ResumeLayout(False)
    Me.tbpExportExcel.PerformLayout()
    Me.tcExport.ResumeLayout(False)
    Me.tbpTables.ResumeLayout(False)
    Me.tbpViews.ResumeLayout(False)
    Me.tbpImportExcel.ResumeLayout(False)
    Me.tbpImportExcel.PerformLayout()
    Me.GroupBox4.ResumeLayout(False)
    Me.GroupBox4.PerformLayout()
    Me.tbpImportIxvoto.ResumeLayout(False)
    Me.tbpImportTac.ResumeLayout(False)
    Me.tbpImportTac.PerformLayout()
    Me.tbpValidation.ResumeLayout(False)
    Me.tbpCachePzToDs.ResumeLayout(False)
    Me.tbpReports.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
End Class
