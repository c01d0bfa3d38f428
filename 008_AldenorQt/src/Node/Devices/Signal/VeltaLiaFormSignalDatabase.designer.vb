Namespace Node.Devices.Signal
Partial Class VeltaLiaFormSignalDatabase
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VeltaLiaFormSignalDatabase))
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.DataGridView1 = New System.Windows.Forms.DataGridView
        Me.DataGridView2 = New System.Windows.Forms.DataGridView
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button9 = New System.Windows.Forms.Button
        Me.DataGridView3 = New System.Windows.Forms.DataGridView
        Me.tbpMonitorScreens = New System.Windows.Forms.TabPage
        Me.btnExportToExcel = New System.Windows.Forms.Button
        Me.btnMonitorScreensDeleteAll = New System.Windows.Forms.Button
        Me.btnMonitorScreensRefresh = New System.Windows.Forms.Button
        Me.dgvMonitorScreens = New System.Windows.Forms.DataGridView
        Me.tbpImportBackup = New System.Windows.Forms.TabPage
        Me.btnReimportSignalBackup = New System.Windows.Forms.Button
        Me.btnLoadData = New System.Windows.Forms.Button
        Me.lblSigbackImportStatus = New System.Windows.Forms.Label
        Me.grpImportSignalBackup = New System.Windows.Forms.GroupBox
        Me.pbImportStatus = New System.Windows.Forms.ProgressBar
        Me.Label11 = New System.Windows.Forms.Label
        Me.btnImportBackupFile = New System.Windows.Forms.Button
        Me.cbxImportFileName = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblBlockDatabaseMessage = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tbpImportMonitorScreens = New System.Windows.Forms.TabPage
        Me.chkShowAllSsfFiles = New System.Windows.Forms.CheckBox
        Me.lbxImportMonitorFileList = New System.Windows.Forms.ListBox
        Me.btnImportMonitorFilesUnselectAll = New System.Windows.Forms.Button
        Me.btnImportMonitorFilesSelectAll = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnImportSelectedMonitorFiles = New System.Windows.Forms.Button
        Me.tbpProjectDatabase = New System.Windows.Forms.TabPage
        Me.panProjectTreeRecord = New System.Windows.Forms.Panel
        Me.tpanProjectTreeRecord = New Aldenor.Qt.UI.Application.VeltaLiaTableLayoutPanel
        Me.panProjectTree = New System.Windows.Forms.Panel
        Me.spcProjectTree1 = New System.Windows.Forms.SplitContainer
        Me.spcProjectTree2 = New System.Windows.Forms.SplitContainer
        Me.spcProjectTree3 = New System.Windows.Forms.SplitContainer
        Me.spcProjectTree4 = New System.Windows.Forms.SplitContainer
        Me.Label14 = New System.Windows.Forms.Label
        Me.lbxProjectList = New System.Windows.Forms.ListBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.lbxSiteList = New System.Windows.Forms.ListBox
        Me.lblGatewayList = New System.Windows.Forms.Label
        Me.lbxGatewayList = New System.Windows.Forms.ListBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.lbxPanelList = New System.Windows.Forms.ListBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.lbxPointList = New System.Windows.Forms.ListBox
        Me.btnImportProjectDatabase = New System.Windows.Forms.Button
        Me.tbpScreenReports = New System.Windows.Forms.TabPage
        Me.btnGeneratePointExceptionSummary = New System.Windows.Forms.Button
        Me.btnImportDsList = New System.Windows.Forms.Button
        Me.chkBlockReportOnlyPoints = New System.Windows.Forms.CheckBox
        Me.chkBlockReportOnlyExceptions = New System.Windows.Forms.CheckBox
        Me.lblGenerateGxPagesCopyToEs = New System.Windows.Forms.Label
        Me.chkGenerateGxPagesCopyToEs = New System.Windows.Forms.CheckBox
        Me.btnGenerateSignalClearPmGenFields = New System.Windows.Forms.Button
        Me.chkGenerateGxPagesSaveStations = New System.Windows.Forms.CheckBox
        Me.chkGenerateGxPagesUpdateBlockDatabase = New System.Windows.Forms.CheckBox
        Me.chkGenerateGxPagesUnloadStations = New System.Windows.Forms.CheckBox
        Me.nudMinimumReportCode = New System.Windows.Forms.NumericUpDown
        Me.btnGenerateSignalUpdateBlockDatabase = New System.Windows.Forms.Button
        Me.Label13 = New System.Windows.Forms.Label
        Me.btnGenerateSignalBlockReport = New System.Windows.Forms.Button
        Me.btnGenerateGxPages = New System.Windows.Forms.Button
        Me.btnGenerateGxPageBackgroundGifs = New System.Windows.Forms.Button
        Me.btnGenerateCollectProofSheets = New System.Windows.Forms.Button
        Me.txtGenerateScreenStatus = New System.Windows.Forms.TextBox
        Me.btnGenerateSignalValidateBlocks = New System.Windows.Forms.Button
        Me.btnGenerateSignalBlocksToDatabase = New System.Windows.Forms.Button
        Me.pbGenerateScreensStatus = New System.Windows.Forms.ProgressBar
        Me.btnGenerateProofSheets = New System.Windows.Forms.Button
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpMonitorScreens.SuspendLayout()
        CType(Me.dgvMonitorScreens, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpImportBackup.SuspendLayout()
        Me.grpImportSignalBackup.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tbpImportMonitorScreens.SuspendLayout()
        Me.tbpProjectDatabase.SuspendLayout()
        Me.panProjectTreeRecord.SuspendLayout()
        Me.panProjectTree.SuspendLayout()
        Me.spcProjectTree1.Panel1.SuspendLayout()
        Me.spcProjectTree1.Panel2.SuspendLayout()
        Me.spcProjectTree1.SuspendLayout()
        Me.spcProjectTree2.Panel1.SuspendLayout()
        Me.spcProjectTree2.Panel2.SuspendLayout()
        Me.spcProjectTree2.SuspendLayout()
        Me.spcProjectTree3.Panel1.SuspendLayout()
        Me.spcProjectTree3.Panel2.SuspendLayout()
        Me.spcProjectTree3.SuspendLayout()
        Me.spcProjectTree4.Panel1.SuspendLayout()
        Me.spcProjectTree4.Panel2.SuspendLayout()
        Me.spcProjectTree4.SuspendLayout()
        Me.tbpScreenReports.SuspendLayout()
        CType(Me.nudMinimumReportCode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.Button4)
        Me.TabPage1.Controls.Add(Me.Button5)
        Me.TabPage1.Controls.Add(Me.Button6)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(664, 418)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Block Database"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.ComboBox1)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 153)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(575, 122)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Import Block Database"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(402, 93)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(78, 23)
        Me.Button3.TabIndex = 8
        Me.Button3.Text = "Import"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(191, 95)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(205, 21)
        Me.ComboBox1.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(36, 98)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(149, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Block Database File to Import:"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(509, 301)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 5
        Me.Button4.Text = "Button4"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(18, 68)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(75, 23)
        Me.Button5.TabIndex = 1
        Me.Button5.Text = "Load Blocks"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(361, 343)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(161, 23)
        Me.Button6.TabIndex = 4
        Me.Button6.Text = "Update Device Addresses"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.Location = New System.Drawing.Point(6, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(652, 94)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "The GCM's Block Database has not yet been imported into the Project."
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.CheckBox1)
        Me.TabPage2.Controls.Add(Me.DataGridView1)
        Me.TabPage2.Controls.Add(Me.DataGridView2)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(664, 418)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "All Blocks"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Enabled = False
        Me.CheckBox1.Location = New System.Drawing.Point(540, 5)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(121, 17)
        Me.CheckBox1.TabIndex = 6
        Me.CheckBox1.Text = "Edit Attribute Values"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(3, 28)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.Size = New System.Drawing.Size(323, 387)
        Me.DataGridView1.TabIndex = 2
        '
        'DataGridView2
        '
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.AllowUserToDeleteRows = False
        Me.DataGridView2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Location = New System.Drawing.Point(332, 28)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.ReadOnly = True
        Me.DataGridView2.Size = New System.Drawing.Size(329, 387)
        Me.DataGridView2.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(329, 12)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(51, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Attributes"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 12)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Blocks"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Button7)
        Me.TabPage3.Controls.Add(Me.Button8)
        Me.TabPage3.Controls.Add(Me.Button9)
        Me.TabPage3.Controls.Add(Me.DataGridView3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(682, 454)
        Me.TabPage3.TabIndex = 1
        Me.TabPage3.Text = "Device Blocks"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button7.Location = New System.Drawing.Point(87, 334)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(75, 23)
        Me.Button7.TabIndex = 8
        Me.Button7.Text = "Unselect All"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button8.Location = New System.Drawing.Point(6, 334)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(75, 23)
        Me.Button8.TabIndex = 7
        Me.Button8.Text = "Select All"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button9.Location = New System.Drawing.Point(298, 361)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(143, 23)
        Me.Button9.TabIndex = 6
        Me.Button9.Text = "Create Device Nodes"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'DataGridView3
        '
        Me.DataGridView3.AllowUserToAddRows = False
        Me.DataGridView3.AllowUserToDeleteRows = False
        Me.DataGridView3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView3.Location = New System.Drawing.Point(50, 50)
        Me.DataGridView3.Name = "DataGridView3"
        Me.DataGridView3.ReadOnly = True
        Me.DataGridView3.Size = New System.Drawing.Size(670, 322)
        Me.DataGridView3.TabIndex = 5
        '
        'tbpMonitorScreens
        '
        Me.tbpMonitorScreens.Controls.Add(Me.btnExportToExcel)
        Me.tbpMonitorScreens.Controls.Add(Me.btnMonitorScreensDeleteAll)
        Me.tbpMonitorScreens.Controls.Add(Me.btnMonitorScreensRefresh)
        Me.tbpMonitorScreens.Controls.Add(Me.dgvMonitorScreens)
        Me.tbpMonitorScreens.Location = New System.Drawing.Point(4, 22)
        Me.tbpMonitorScreens.Name = "tbpMonitorScreens"
        Me.tbpMonitorScreens.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpMonitorScreens.Size = New System.Drawing.Size(779, 546)
        Me.tbpMonitorScreens.TabIndex = 1
        Me.tbpMonitorScreens.Text = "(Monitor Screens)"
        Me.tbpMonitorScreens.UseVisualStyleBackColor = True
        '
        'btnExportToExcel
        '
        Me.btnExportToExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExportToExcel.Location = New System.Drawing.Point(103, 517)
        Me.btnExportToExcel.Name = "btnExportToExcel"
        Me.btnExportToExcel.Size = New System.Drawing.Size(99, 23)
        Me.btnExportToExcel.TabIndex = 8
        Me.btnExportToExcel.Text = "Export To Excel"
        Me.btnExportToExcel.UseVisualStyleBackColor = True
        '
        'btnMonitorScreensDeleteAll
        '
        Me.btnMonitorScreensDeleteAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnMonitorScreensDeleteAll.Location = New System.Drawing.Point(208, 517)
        Me.btnMonitorScreensDeleteAll.Name = "btnMonitorScreensDeleteAll"
        Me.btnMonitorScreensDeleteAll.Size = New System.Drawing.Size(106, 23)
        Me.btnMonitorScreensDeleteAll.TabIndex = 7
        Me.btnMonitorScreensDeleteAll.Text = "Delete All Screens"
        Me.btnMonitorScreensDeleteAll.UseVisualStyleBackColor = True
        '
        'btnMonitorScreensRefresh
        '
        Me.btnMonitorScreensRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnMonitorScreensRefresh.Location = New System.Drawing.Point(5, 517)
        Me.btnMonitorScreensRefresh.Name = "btnMonitorScreensRefresh"
        Me.btnMonitorScreensRefresh.Size = New System.Drawing.Size(92, 23)
        Me.btnMonitorScreensRefresh.TabIndex = 6
        Me.btnMonitorScreensRefresh.Text = "Refresh List"
        Me.btnMonitorScreensRefresh.UseVisualStyleBackColor = True
        '
        'dgvMonitorScreens
        '
        Me.dgvMonitorScreens.AllowUserToAddRows = False
        Me.dgvMonitorScreens.AllowUserToDeleteRows = False
        Me.dgvMonitorScreens.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMonitorScreens.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMonitorScreens.Location = New System.Drawing.Point(6, 6)
        Me.dgvMonitorScreens.Name = "dgvMonitorScreens"
        Me.dgvMonitorScreens.ReadOnly = True
        Me.dgvMonitorScreens.Size = New System.Drawing.Size(767, 505)
        Me.dgvMonitorScreens.TabIndex = 5
        '
        'tbpImportBackup
        '
        Me.tbpImportBackup.Controls.Add(Me.btnReimportSignalBackup)
        Me.tbpImportBackup.Controls.Add(Me.btnLoadData)
        Me.tbpImportBackup.Controls.Add(Me.lblSigbackImportStatus)
        Me.tbpImportBackup.Controls.Add(Me.grpImportSignalBackup)
        Me.tbpImportBackup.Controls.Add(Me.lblBlockDatabaseMessage)
        Me.tbpImportBackup.Location = New System.Drawing.Point(4, 22)
        Me.tbpImportBackup.Name = "tbpImportBackup"
        Me.tbpImportBackup.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpImportBackup.Size = New System.Drawing.Size(779, 546)
        Me.tbpImportBackup.TabIndex = 0
        Me.tbpImportBackup.Text = "Import Signal Backup"
        Me.tbpImportBackup.UseVisualStyleBackColor = True
        '
        'btnReimportSignalBackup
        '
        Me.btnReimportSignalBackup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReimportSignalBackup.Location = New System.Drawing.Point(616, 124)
        Me.btnReimportSignalBackup.Name = "btnReimportSignalBackup"
        Me.btnReimportSignalBackup.Size = New System.Drawing.Size(151, 23)
        Me.btnReimportSignalBackup.TabIndex = 12
        Me.btnReimportSignalBackup.Text = "Reimport Signal Backup"
        Me.btnReimportSignalBackup.UseVisualStyleBackColor = True
        Me.btnReimportSignalBackup.Visible = False
        '
        'btnLoadData
        '
        Me.btnLoadData.Location = New System.Drawing.Point(9, 118)
        Me.btnLoadData.Name = "btnLoadData"
        Me.btnLoadData.Size = New System.Drawing.Size(116, 23)
        Me.btnLoadData.TabIndex = 11
        Me.btnLoadData.Text = "Load Signal Data"
        Me.btnLoadData.UseVisualStyleBackColor = True
        Me.btnLoadData.Visible = False
        '
        'lblSigbackImportStatus
        '
        Me.lblSigbackImportStatus.AutoSize = True
        Me.lblSigbackImportStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSigbackImportStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSigbackImportStatus.Location = New System.Drawing.Point(6, 14)
        Me.lblSigbackImportStatus.Margin = New System.Windows.Forms.Padding(3, 0, 5, 0)
        Me.lblSigbackImportStatus.Name = "lblSigbackImportStatus"
        Me.lblSigbackImportStatus.Padding = New System.Windows.Forms.Padding(3, 5, 3, 3)
        Me.lblSigbackImportStatus.Size = New System.Drawing.Size(145, 23)
        Me.lblSigbackImportStatus.TabIndex = 10
        Me.lblSigbackImportStatus.Text = "lblSigbackImportStatus"
        '
        'grpImportSignalBackup
        '
        Me.grpImportSignalBackup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpImportSignalBackup.Controls.Add(Me.pbImportStatus)
        Me.grpImportSignalBackup.Controls.Add(Me.Label11)
        Me.grpImportSignalBackup.Controls.Add(Me.btnImportBackupFile)
        Me.grpImportSignalBackup.Controls.Add(Me.cbxImportFileName)
        Me.grpImportSignalBackup.Controls.Add(Me.Label3)
        Me.grpImportSignalBackup.Enabled = False
        Me.grpImportSignalBackup.Location = New System.Drawing.Point(9, 158)
        Me.grpImportSignalBackup.Name = "grpImportSignalBackup"
        Me.grpImportSignalBackup.Size = New System.Drawing.Size(764, 196)
        Me.grpImportSignalBackup.TabIndex = 8
        Me.grpImportSignalBackup.TabStop = False
        Me.grpImportSignalBackup.Text = "Import Signal Backup"
        '
        'pbImportStatus
        '
        Me.pbImportStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbImportStatus.Location = New System.Drawing.Point(489, 166)
        Me.pbImportStatus.Name = "pbImportStatus"
        Me.pbImportStatus.Size = New System.Drawing.Size(269, 14)
        Me.pbImportStatus.TabIndex = 11
        '
        'Label11
        '
        Me.Label11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.Location = New System.Drawing.Point(6, 27)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(752, 132)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = resources.GetString("Label11.Text")
        '
        'btnImportBackupFile
        '
        Me.btnImportBackupFile.Enabled = False
        Me.btnImportBackupFile.Location = New System.Drawing.Point(405, 162)
        Me.btnImportBackupFile.Name = "btnImportBackupFile"
        Me.btnImportBackupFile.Size = New System.Drawing.Size(78, 23)
        Me.btnImportBackupFile.TabIndex = 8
        Me.btnImportBackupFile.Text = "Import"
        Me.btnImportBackupFile.UseVisualStyleBackColor = True
        '
        'cbxImportFileName
        '
        Me.cbxImportFileName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxImportFileName.FormattingEnabled = True
        Me.cbxImportFileName.Location = New System.Drawing.Point(194, 163)
        Me.cbxImportFileName.Name = "cbxImportFileName"
        Me.cbxImportFileName.Size = New System.Drawing.Size(205, 21)
        Me.cbxImportFileName.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(39, 166)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(142, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Signal Backup File to Import:"
        '
        'lblBlockDatabaseMessage
        '
        Me.lblBlockDatabaseMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBlockDatabaseMessage.Location = New System.Drawing.Point(6, 56)
        Me.lblBlockDatabaseMessage.Name = "lblBlockDatabaseMessage"
        Me.lblBlockDatabaseMessage.Size = New System.Drawing.Size(643, 45)
        Me.lblBlockDatabaseMessage.TabIndex = 9
        Me.lblBlockDatabaseMessage.Text = resources.GetString("lblBlockDatabaseMessage.Text")
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tbpImportBackup)
        Me.TabControl1.Controls.Add(Me.tbpImportMonitorScreens)
        Me.TabControl1.Controls.Add(Me.tbpProjectDatabase)
        Me.TabControl1.Controls.Add(Me.tbpScreenReports)
        Me.TabControl1.Controls.Add(Me.tbpMonitorScreens)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.MinimumSize = New System.Drawing.Size(787, 572)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(787, 572)
        Me.TabControl1.TabIndex = 6
        '
        'tbpImportMonitorScreens
        '
        Me.tbpImportMonitorScreens.Controls.Add(Me.chkShowAllSsfFiles)
        Me.tbpImportMonitorScreens.Controls.Add(Me.lbxImportMonitorFileList)
        Me.tbpImportMonitorScreens.Controls.Add(Me.btnImportMonitorFilesUnselectAll)
        Me.tbpImportMonitorScreens.Controls.Add(Me.btnImportMonitorFilesSelectAll)
        Me.tbpImportMonitorScreens.Controls.Add(Me.Label1)
        Me.tbpImportMonitorScreens.Controls.Add(Me.btnImportSelectedMonitorFiles)
        Me.tbpImportMonitorScreens.Location = New System.Drawing.Point(4, 22)
        Me.tbpImportMonitorScreens.Name = "tbpImportMonitorScreens"
        Me.tbpImportMonitorScreens.Size = New System.Drawing.Size(779, 546)
        Me.tbpImportMonitorScreens.TabIndex = 2
        Me.tbpImportMonitorScreens.Text = "Import Monitor Screens"
        Me.tbpImportMonitorScreens.UseVisualStyleBackColor = True
        '
        'chkShowAllSsfFiles
        '
        Me.chkShowAllSsfFiles.AutoSize = True
        Me.chkShowAllSsfFiles.Location = New System.Drawing.Point(18, 100)
        Me.chkShowAllSsfFiles.Name = "chkShowAllSsfFiles"
        Me.chkShowAllSsfFiles.Size = New System.Drawing.Size(259, 17)
        Me.chkShowAllSsfFiles.TabIndex = 17
        Me.chkShowAllSsfFiles.Text = "Show all Available .SSF Files in MONITOR Folder"
        Me.chkShowAllSsfFiles.UseVisualStyleBackColor = True
        '
        'lbxImportMonitorFileList
        '
        Me.lbxImportMonitorFileList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbxImportMonitorFileList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbxImportMonitorFileList.FormattingEnabled = True
        Me.lbxImportMonitorFileList.Location = New System.Drawing.Point(18, 123)
        Me.lbxImportMonitorFileList.Name = "lbxImportMonitorFileList"
        Me.lbxImportMonitorFileList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbxImportMonitorFileList.Size = New System.Drawing.Size(565, 264)
        Me.lbxImportMonitorFileList.Sorted = True
        Me.lbxImportMonitorFileList.TabIndex = 11
        '
        'btnImportMonitorFilesUnselectAll
        '
        Me.btnImportMonitorFilesUnselectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImportMonitorFilesUnselectAll.Location = New System.Drawing.Point(99, 393)
        Me.btnImportMonitorFilesUnselectAll.Name = "btnImportMonitorFilesUnselectAll"
        Me.btnImportMonitorFilesUnselectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnImportMonitorFilesUnselectAll.TabIndex = 10
        Me.btnImportMonitorFilesUnselectAll.Text = "Unselect All"
        Me.btnImportMonitorFilesUnselectAll.UseVisualStyleBackColor = True
        '
        'btnImportMonitorFilesSelectAll
        '
        Me.btnImportMonitorFilesSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImportMonitorFilesSelectAll.Location = New System.Drawing.Point(18, 393)
        Me.btnImportMonitorFilesSelectAll.Name = "btnImportMonitorFilesSelectAll"
        Me.btnImportMonitorFilesSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnImportMonitorFilesSelectAll.TabIndex = 9
        Me.btnImportMonitorFilesSelectAll.Text = "Select All"
        Me.btnImportMonitorFilesSelectAll.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(15, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(586, 86)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'btnImportSelectedMonitorFiles
        '
        Me.btnImportSelectedMonitorFiles.Enabled = False
        Me.btnImportSelectedMonitorFiles.Location = New System.Drawing.Point(351, 393)
        Me.btnImportSelectedMonitorFiles.Name = "btnImportSelectedMonitorFiles"
        Me.btnImportSelectedMonitorFiles.Size = New System.Drawing.Size(232, 23)
        Me.btnImportSelectedMonitorFiles.TabIndex = 1
        Me.btnImportSelectedMonitorFiles.Text = "Import Selected Monitor Files as Screens"
        Me.btnImportSelectedMonitorFiles.UseVisualStyleBackColor = True
        '
        'tbpProjectDatabase
        '
        Me.tbpProjectDatabase.Controls.Add(Me.panProjectTreeRecord)
        Me.tbpProjectDatabase.Controls.Add(Me.panProjectTree)
        Me.tbpProjectDatabase.Controls.Add(Me.btnImportProjectDatabase)
        Me.tbpProjectDatabase.Location = New System.Drawing.Point(4, 22)
        Me.tbpProjectDatabase.Name = "tbpProjectDatabase"
        Me.tbpProjectDatabase.Size = New System.Drawing.Size(779, 546)
        Me.tbpProjectDatabase.TabIndex = 3
        Me.tbpProjectDatabase.Text = "Project Database"
        Me.tbpProjectDatabase.UseVisualStyleBackColor = True
        '
        'panProjectTreeRecord
        '
        Me.panProjectTreeRecord.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panProjectTreeRecord.AutoScroll = True
        Me.panProjectTreeRecord.Controls.Add(Me.tpanProjectTreeRecord)
        Me.panProjectTreeRecord.Location = New System.Drawing.Point(460, 19)
        Me.panProjectTreeRecord.Name = "panProjectTreeRecord"
        Me.panProjectTreeRecord.Size = New System.Drawing.Size(316, 495)
        Me.panProjectTreeRecord.TabIndex = 5
        '
        'tpanProjectTreeRecord
        '
        Me.tpanProjectTreeRecord.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tpanProjectTreeRecord.AutoSize = True
        Me.tpanProjectTreeRecord.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.tpanProjectTreeRecord.ColumnCount = 2
        Me.tpanProjectTreeRecord.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tpanProjectTreeRecord.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tpanProjectTreeRecord.Location = New System.Drawing.Point(3, 5)
        Me.tpanProjectTreeRecord.Name = "tpanProjectTreeRecord"
        Me.tpanProjectTreeRecord.RowCount = 2
        Me.tpanProjectTreeRecord.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tpanProjectTreeRecord.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tpanProjectTreeRecord.Size = New System.Drawing.Size(310, 39)
        Me.tpanProjectTreeRecord.TabIndex = 0
        '
        'panProjectTree
        '
        Me.panProjectTree.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.panProjectTree.Controls.Add(Me.spcProjectTree1)
        Me.panProjectTree.Location = New System.Drawing.Point(9, 19)
        Me.panProjectTree.Name = "panProjectTree"
        Me.panProjectTree.Size = New System.Drawing.Size(445, 495)
        Me.panProjectTree.TabIndex = 4
        '
        'spcProjectTree1
        '
        Me.spcProjectTree1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.spcProjectTree1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcProjectTree1.Location = New System.Drawing.Point(0, 0)
        Me.spcProjectTree1.Name = "spcProjectTree1"
        Me.spcProjectTree1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcProjectTree1.Panel1
        '
        Me.spcProjectTree1.Panel1.Controls.Add(Me.spcProjectTree2)
        Me.spcProjectTree1.Panel1MinSize = 300
        '
        'spcProjectTree1.Panel2
        '
        Me.spcProjectTree1.Panel2.Controls.Add(Me.Label17)
        Me.spcProjectTree1.Panel2.Controls.Add(Me.lbxPointList)
        Me.spcProjectTree1.Panel2MinSize = 75
        Me.spcProjectTree1.Size = New System.Drawing.Size(445, 495)
        Me.spcProjectTree1.SplitterDistance = 366
        Me.spcProjectTree1.TabIndex = 3
        '
        'spcProjectTree2
        '
        Me.spcProjectTree2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.spcProjectTree2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcProjectTree2.Location = New System.Drawing.Point(0, 0)
        Me.spcProjectTree2.Name = "spcProjectTree2"
        Me.spcProjectTree2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcProjectTree2.Panel1
        '
        Me.spcProjectTree2.Panel1.Controls.Add(Me.spcProjectTree3)
        Me.spcProjectTree2.Panel1MinSize = 225
        '
        'spcProjectTree2.Panel2
        '
        Me.spcProjectTree2.Panel2.Controls.Add(Me.Label16)
        Me.spcProjectTree2.Panel2.Controls.Add(Me.lbxPanelList)
        Me.spcProjectTree2.Panel2MinSize = 75
        Me.spcProjectTree2.Size = New System.Drawing.Size(445, 366)
        Me.spcProjectTree2.SplitterDistance = 244
        Me.spcProjectTree2.TabIndex = 0
        '
        'spcProjectTree3
        '
        Me.spcProjectTree3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.spcProjectTree3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcProjectTree3.Location = New System.Drawing.Point(0, 0)
        Me.spcProjectTree3.Name = "spcProjectTree3"
        Me.spcProjectTree3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcProjectTree3.Panel1
        '
        Me.spcProjectTree3.Panel1.Controls.Add(Me.spcProjectTree4)
        Me.spcProjectTree3.Panel1MinSize = 150
        '
        'spcProjectTree3.Panel2
        '
        Me.spcProjectTree3.Panel2.Controls.Add(Me.lblGatewayList)
        Me.spcProjectTree3.Panel2.Controls.Add(Me.lbxGatewayList)
        Me.spcProjectTree3.Panel2MinSize = 75
        Me.spcProjectTree3.Size = New System.Drawing.Size(445, 244)
        Me.spcProjectTree3.SplitterDistance = 159
        Me.spcProjectTree3.TabIndex = 0
        '
        'spcProjectTree4
        '
        Me.spcProjectTree4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.spcProjectTree4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spcProjectTree4.Location = New System.Drawing.Point(0, 0)
        Me.spcProjectTree4.Name = "spcProjectTree4"
        Me.spcProjectTree4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spcProjectTree4.Panel1
        '
        Me.spcProjectTree4.Panel1.Controls.Add(Me.Label14)
        Me.spcProjectTree4.Panel1.Controls.Add(Me.lbxProjectList)
        Me.spcProjectTree4.Panel1MinSize = 75
        '
        'spcProjectTree4.Panel2
        '
        Me.spcProjectTree4.Panel2.Controls.Add(Me.Label15)
        Me.spcProjectTree4.Panel2.Controls.Add(Me.lbxSiteList)
        Me.spcProjectTree4.Panel2MinSize = 75
        Me.spcProjectTree4.Size = New System.Drawing.Size(445, 159)
        Me.spcProjectTree4.SplitterDistance = 77
        Me.spcProjectTree4.TabIndex = 0
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(83, 4)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(85, 16)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "Project List"
        '
        'lbxProjectList
        '
        Me.lbxProjectList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxProjectList.FormattingEnabled = True
        Me.lbxProjectList.Location = New System.Drawing.Point(83, 27)
        Me.lbxProjectList.Name = "lbxProjectList"
        Me.lbxProjectList.Size = New System.Drawing.Size(277, 43)
        Me.lbxProjectList.TabIndex = 0
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(63, 4)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(63, 16)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Site List"
        '
        'lbxSiteList
        '
        Me.lbxSiteList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxSiteList.FormattingEnabled = True
        Me.lbxSiteList.Location = New System.Drawing.Point(63, 27)
        Me.lbxSiteList.Name = "lbxSiteList"
        Me.lbxSiteList.Size = New System.Drawing.Size(317, 43)
        Me.lbxSiteList.TabIndex = 2
        '
        'lblGatewayList
        '
        Me.lblGatewayList.AutoSize = True
        Me.lblGatewayList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGatewayList.Location = New System.Drawing.Point(43, 4)
        Me.lblGatewayList.Name = "lblGatewayList"
        Me.lblGatewayList.Size = New System.Drawing.Size(96, 16)
        Me.lblGatewayList.TabIndex = 5
        Me.lblGatewayList.Text = "Gateway List"
        '
        'lbxGatewayList
        '
        Me.lbxGatewayList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxGatewayList.FormattingEnabled = True
        Me.lbxGatewayList.Location = New System.Drawing.Point(46, 27)
        Me.lbxGatewayList.Name = "lbxGatewayList"
        Me.lbxGatewayList.Size = New System.Drawing.Size(354, 43)
        Me.lbxGatewayList.TabIndex = 4
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(23, 4)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(76, 16)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "Panel List"
        '
        'lbxPanelList
        '
        Me.lbxPanelList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxPanelList.FormattingEnabled = True
        Me.lbxPanelList.Location = New System.Drawing.Point(23, 27)
        Me.lbxPanelList.Name = "lbxPanelList"
        Me.lbxPanelList.Size = New System.Drawing.Size(397, 82)
        Me.lbxPanelList.TabIndex = 6
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(3, 4)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(71, 16)
        Me.Label17.TabIndex = 9
        Me.Label17.Text = "Point List"
        '
        'lbxPointList
        '
        Me.lbxPointList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxPointList.FormattingEnabled = True
        Me.lbxPointList.Location = New System.Drawing.Point(3, 27)
        Me.lbxPointList.Name = "lbxPointList"
        Me.lbxPointList.Size = New System.Drawing.Size(437, 82)
        Me.lbxPointList.TabIndex = 8
        '
        'btnImportProjectDatabase
        '
        Me.btnImportProjectDatabase.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImportProjectDatabase.Location = New System.Drawing.Point(3, 520)
        Me.btnImportProjectDatabase.Name = "btnImportProjectDatabase"
        Me.btnImportProjectDatabase.Size = New System.Drawing.Size(151, 23)
        Me.btnImportProjectDatabase.TabIndex = 0
        Me.btnImportProjectDatabase.Text = "Import Project Database"
        Me.btnImportProjectDatabase.UseVisualStyleBackColor = True
        '
        'tbpScreenReports
        '
        Me.tbpScreenReports.Controls.Add(Me.btnGeneratePointExceptionSummary)
        Me.tbpScreenReports.Controls.Add(Me.btnImportDsList)
        Me.tbpScreenReports.Controls.Add(Me.chkBlockReportOnlyPoints)
        Me.tbpScreenReports.Controls.Add(Me.chkBlockReportOnlyExceptions)
        Me.tbpScreenReports.Controls.Add(Me.lblGenerateGxPagesCopyToEs)
        Me.tbpScreenReports.Controls.Add(Me.chkGenerateGxPagesCopyToEs)
        Me.tbpScreenReports.Controls.Add(Me.btnGenerateSignalClearPmGenFields)
        Me.tbpScreenReports.Controls.Add(Me.chkGenerateGxPagesSaveStations)
        Me.tbpScreenReports.Controls.Add(Me.chkGenerateGxPagesUpdateBlockDatabase)
        Me.tbpScreenReports.Controls.Add(Me.chkGenerateGxPagesUnloadStations)
        Me.tbpScreenReports.Controls.Add(Me.nudMinimumReportCode)
        Me.tbpScreenReports.Controls.Add(Me.btnGenerateSignalUpdateBlockDatabase)
        Me.tbpScreenReports.Controls.Add(Me.Label13)
        Me.tbpScreenReports.Controls.Add(Me.btnGenerateSignalBlockReport)
        Me.tbpScreenReports.Controls.Add(Me.btnGenerateGxPages)
        Me.tbpScreenReports.Controls.Add(Me.btnGenerateGxPageBackgroundGifs)
        Me.tbpScreenReports.Controls.Add(Me.btnGenerateCollectProofSheets)
        Me.tbpScreenReports.Controls.Add(Me.txtGenerateScreenStatus)
        Me.tbpScreenReports.Controls.Add(Me.btnGenerateSignalValidateBlocks)
        Me.tbpScreenReports.Controls.Add(Me.btnGenerateSignalBlocksToDatabase)
        Me.tbpScreenReports.Controls.Add(Me.pbGenerateScreensStatus)
        Me.tbpScreenReports.Controls.Add(Me.btnGenerateProofSheets)
        Me.tbpScreenReports.Location = New System.Drawing.Point(4, 22)
        Me.tbpScreenReports.Name = "tbpScreenReports"
        Me.tbpScreenReports.Size = New System.Drawing.Size(779, 546)
        Me.tbpScreenReports.TabIndex = 4
        Me.tbpScreenReports.Text = "Screen Reports"
        Me.tbpScreenReports.UseVisualStyleBackColor = True
        '
        'btnGeneratePointExceptionSummary
        '
        Me.btnGeneratePointExceptionSummary.Location = New System.Drawing.Point(24, 248)
        Me.btnGeneratePointExceptionSummary.Name = "btnGeneratePointExceptionSummary"
        Me.btnGeneratePointExceptionSummary.Size = New System.Drawing.Size(205, 23)
        Me.btnGeneratePointExceptionSummary.TabIndex = 20
        Me.btnGeneratePointExceptionSummary.Text = "Generate Point Exception Summary"
        Me.btnGeneratePointExceptionSummary.UseVisualStyleBackColor = True
        '
        'btnImportDsList
        '
        Me.btnImportDsList.Enabled = False
        Me.btnImportDsList.Location = New System.Drawing.Point(419, 58)
        Me.btnImportDsList.Name = "btnImportDsList"
        Me.btnImportDsList.Size = New System.Drawing.Size(151, 23)
        Me.btnImportDsList.TabIndex = 19
        Me.btnImportDsList.Text = "Import DS_LIST"
        Me.btnImportDsList.UseVisualStyleBackColor = True
        Me.btnImportDsList.Visible = False
        '
        'chkBlockReportOnlyPoints
        '
        Me.chkBlockReportOnlyPoints.AutoSize = True
        Me.chkBlockReportOnlyPoints.Location = New System.Drawing.Point(58, 136)
        Me.chkBlockReportOnlyPoints.Name = "chkBlockReportOnlyPoints"
        Me.chkBlockReportOnlyPoints.Size = New System.Drawing.Size(109, 17)
        Me.chkBlockReportOnlyPoints.TabIndex = 18
        Me.chkBlockReportOnlyPoints.Text = "Only Show Points"
        Me.chkBlockReportOnlyPoints.UseVisualStyleBackColor = True
        '
        'chkBlockReportOnlyExceptions
        '
        Me.chkBlockReportOnlyExceptions.AutoSize = True
        Me.chkBlockReportOnlyExceptions.Location = New System.Drawing.Point(58, 159)
        Me.chkBlockReportOnlyExceptions.Name = "chkBlockReportOnlyExceptions"
        Me.chkBlockReportOnlyExceptions.Size = New System.Drawing.Size(132, 17)
        Me.chkBlockReportOnlyExceptions.TabIndex = 17
        Me.chkBlockReportOnlyExceptions.Text = "Only Show Exceptions"
        Me.chkBlockReportOnlyExceptions.UseVisualStyleBackColor = True
        '
        'lblGenerateGxPagesCopyToEs
        '
        Me.lblGenerateGxPagesCopyToEs.AutoSize = True
        Me.lblGenerateGxPagesCopyToEs.Enabled = False
        Me.lblGenerateGxPagesCopyToEs.Location = New System.Drawing.Point(602, 211)
        Me.lblGenerateGxPagesCopyToEs.Name = "lblGenerateGxPagesCopyToEs"
        Me.lblGenerateGxPagesCopyToEs.Size = New System.Drawing.Size(153, 13)
        Me.lblGenerateGxPagesCopyToEs.TabIndex = 16
        Me.lblGenerateGxPagesCopyToEs.Text = "lblGenerateGxPagesCopyToEs"
        Me.lblGenerateGxPagesCopyToEs.Visible = False
        '
        'chkGenerateGxPagesCopyToEs
        '
        Me.chkGenerateGxPagesCopyToEs.AutoSize = True
        Me.chkGenerateGxPagesCopyToEs.Checked = True
        Me.chkGenerateGxPagesCopyToEs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGenerateGxPagesCopyToEs.Enabled = False
        Me.chkGenerateGxPagesCopyToEs.Location = New System.Drawing.Point(434, 210)
        Me.chkGenerateGxPagesCopyToEs.Name = "chkGenerateGxPagesCopyToEs"
        Me.chkGenerateGxPagesCopyToEs.Size = New System.Drawing.Size(155, 17)
        Me.chkGenerateGxPagesCopyToEs.TabIndex = 15
        Me.chkGenerateGxPagesCopyToEs.Text = "Copy GIFs to Station Folder"
        Me.chkGenerateGxPagesCopyToEs.UseVisualStyleBackColor = True
        Me.chkGenerateGxPagesCopyToEs.Visible = False
        '
        'btnGenerateSignalClearPmGenFields
        '
        Me.btnGenerateSignalClearPmGenFields.Enabled = False
        Me.btnGenerateSignalClearPmGenFields.Location = New System.Drawing.Point(419, 116)
        Me.btnGenerateSignalClearPmGenFields.Name = "btnGenerateSignalClearPmGenFields"
        Me.btnGenerateSignalClearPmGenFields.Size = New System.Drawing.Size(205, 23)
        Me.btnGenerateSignalClearPmGenFields.TabIndex = 14
        Me.btnGenerateSignalClearPmGenFields.Text = "Clear PmGen Fields in Database"
        Me.btnGenerateSignalClearPmGenFields.UseVisualStyleBackColor = True
        Me.btnGenerateSignalClearPmGenFields.Visible = False
        '
        'chkGenerateGxPagesSaveStations
        '
        Me.chkGenerateGxPagesSaveStations.AutoSize = True
        Me.chkGenerateGxPagesSaveStations.Checked = True
        Me.chkGenerateGxPagesSaveStations.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGenerateGxPagesSaveStations.Enabled = False
        Me.chkGenerateGxPagesSaveStations.Location = New System.Drawing.Point(435, 295)
        Me.chkGenerateGxPagesSaveStations.Name = "chkGenerateGxPagesSaveStations"
        Me.chkGenerateGxPagesSaveStations.Size = New System.Drawing.Size(92, 17)
        Me.chkGenerateGxPagesSaveStations.TabIndex = 13
        Me.chkGenerateGxPagesSaveStations.Text = "Save Stations"
        Me.chkGenerateGxPagesSaveStations.UseVisualStyleBackColor = True
        Me.chkGenerateGxPagesSaveStations.Visible = False
        '
        'chkGenerateGxPagesUpdateBlockDatabase
        '
        Me.chkGenerateGxPagesUpdateBlockDatabase.AutoSize = True
        Me.chkGenerateGxPagesUpdateBlockDatabase.Checked = True
        Me.chkGenerateGxPagesUpdateBlockDatabase.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGenerateGxPagesUpdateBlockDatabase.Enabled = False
        Me.chkGenerateGxPagesUpdateBlockDatabase.Location = New System.Drawing.Point(434, 187)
        Me.chkGenerateGxPagesUpdateBlockDatabase.Name = "chkGenerateGxPagesUpdateBlockDatabase"
        Me.chkGenerateGxPagesUpdateBlockDatabase.Size = New System.Drawing.Size(172, 17)
        Me.chkGenerateGxPagesUpdateBlockDatabase.TabIndex = 12
        Me.chkGenerateGxPagesUpdateBlockDatabase.Text = "Update Signal Block Database"
        Me.chkGenerateGxPagesUpdateBlockDatabase.UseVisualStyleBackColor = True
        Me.chkGenerateGxPagesUpdateBlockDatabase.Visible = False
        '
        'chkGenerateGxPagesUnloadStations
        '
        Me.chkGenerateGxPagesUnloadStations.AutoSize = True
        Me.chkGenerateGxPagesUnloadStations.Checked = True
        Me.chkGenerateGxPagesUnloadStations.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGenerateGxPagesUnloadStations.Enabled = False
        Me.chkGenerateGxPagesUnloadStations.Location = New System.Drawing.Point(435, 272)
        Me.chkGenerateGxPagesUnloadStations.Name = "chkGenerateGxPagesUnloadStations"
        Me.chkGenerateGxPagesUnloadStations.Size = New System.Drawing.Size(189, 17)
        Me.chkGenerateGxPagesUnloadStations.TabIndex = 11
        Me.chkGenerateGxPagesUnloadStations.Text = "Unload Stations before Generating"
        Me.chkGenerateGxPagesUnloadStations.UseVisualStyleBackColor = True
        Me.chkGenerateGxPagesUnloadStations.Visible = False
        '
        'nudMinimumReportCode
        '
        Me.nudMinimumReportCode.Location = New System.Drawing.Point(185, 182)
        Me.nudMinimumReportCode.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudMinimumReportCode.Name = "nudMinimumReportCode"
        Me.nudMinimumReportCode.Size = New System.Drawing.Size(85, 20)
        Me.nudMinimumReportCode.TabIndex = 6
        '
        'btnGenerateSignalUpdateBlockDatabase
        '
        Me.btnGenerateSignalUpdateBlockDatabase.Enabled = False
        Me.btnGenerateSignalUpdateBlockDatabase.Location = New System.Drawing.Point(419, 326)
        Me.btnGenerateSignalUpdateBlockDatabase.Name = "btnGenerateSignalUpdateBlockDatabase"
        Me.btnGenerateSignalUpdateBlockDatabase.Size = New System.Drawing.Size(205, 23)
        Me.btnGenerateSignalUpdateBlockDatabase.TabIndex = 10
        Me.btnGenerateSignalUpdateBlockDatabase.Text = "Update Signal Block Database"
        Me.btnGenerateSignalUpdateBlockDatabase.UseVisualStyleBackColor = True
        Me.btnGenerateSignalUpdateBlockDatabase.Visible = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(76, 184)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(103, 13)
        Me.Label13.TabIndex = 7
        Me.Label13.Text = "Only show codes >="
        '
        'btnGenerateSignalBlockReport
        '
        Me.btnGenerateSignalBlockReport.Location = New System.Drawing.Point(23, 107)
        Me.btnGenerateSignalBlockReport.Name = "btnGenerateSignalBlockReport"
        Me.btnGenerateSignalBlockReport.Size = New System.Drawing.Size(205, 23)
        Me.btnGenerateSignalBlockReport.TabIndex = 8
        Me.btnGenerateSignalBlockReport.Text = "Generate Signal Block Report"
        Me.btnGenerateSignalBlockReport.UseVisualStyleBackColor = True
        '
        'btnGenerateGxPages
        '
        Me.btnGenerateGxPages.Enabled = False
        Me.btnGenerateGxPages.Location = New System.Drawing.Point(419, 239)
        Me.btnGenerateGxPages.Name = "btnGenerateGxPages"
        Me.btnGenerateGxPages.Size = New System.Drawing.Size(205, 23)
        Me.btnGenerateGxPages.TabIndex = 7
        Me.btnGenerateGxPages.Text = "Generate GxPages"
        Me.btnGenerateGxPages.UseVisualStyleBackColor = True
        Me.btnGenerateGxPages.Visible = False
        '
        'btnGenerateGxPageBackgroundGifs
        '
        Me.btnGenerateGxPageBackgroundGifs.Enabled = False
        Me.btnGenerateGxPageBackgroundGifs.Location = New System.Drawing.Point(419, 151)
        Me.btnGenerateGxPageBackgroundGifs.Name = "btnGenerateGxPageBackgroundGifs"
        Me.btnGenerateGxPageBackgroundGifs.Size = New System.Drawing.Size(205, 23)
        Me.btnGenerateGxPageBackgroundGifs.TabIndex = 6
        Me.btnGenerateGxPageBackgroundGifs.Text = "Generate GxPage Background GIFs"
        Me.btnGenerateGxPageBackgroundGifs.UseVisualStyleBackColor = True
        Me.btnGenerateGxPageBackgroundGifs.Visible = False
        '
        'btnGenerateCollectProofSheets
        '
        Me.btnGenerateCollectProofSheets.Enabled = False
        Me.btnGenerateCollectProofSheets.Location = New System.Drawing.Point(419, 15)
        Me.btnGenerateCollectProofSheets.Name = "btnGenerateCollectProofSheets"
        Me.btnGenerateCollectProofSheets.Size = New System.Drawing.Size(187, 23)
        Me.btnGenerateCollectProofSheets.TabIndex = 5
        Me.btnGenerateCollectProofSheets.Text = "Collect Proof Sheets"
        Me.btnGenerateCollectProofSheets.UseVisualStyleBackColor = True
        Me.btnGenerateCollectProofSheets.Visible = False
        '
        'txtGenerateScreenStatus
        '
        Me.txtGenerateScreenStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGenerateScreenStatus.Location = New System.Drawing.Point(3, 523)
        Me.txtGenerateScreenStatus.Name = "txtGenerateScreenStatus"
        Me.txtGenerateScreenStatus.Size = New System.Drawing.Size(773, 20)
        Me.txtGenerateScreenStatus.TabIndex = 4
        '
        'btnGenerateSignalValidateBlocks
        '
        Me.btnGenerateSignalValidateBlocks.Location = New System.Drawing.Point(24, 15)
        Me.btnGenerateSignalValidateBlocks.Name = "btnGenerateSignalValidateBlocks"
        Me.btnGenerateSignalValidateBlocks.Size = New System.Drawing.Size(205, 23)
        Me.btnGenerateSignalValidateBlocks.TabIndex = 3
        Me.btnGenerateSignalValidateBlocks.Text = "Validate Signal Monitor File Blocks"
        Me.btnGenerateSignalValidateBlocks.UseVisualStyleBackColor = True
        '
        'btnGenerateSignalBlocksToDatabase
        '
        Me.btnGenerateSignalBlocksToDatabase.Enabled = False
        Me.btnGenerateSignalBlocksToDatabase.Location = New System.Drawing.Point(419, 87)
        Me.btnGenerateSignalBlocksToDatabase.Name = "btnGenerateSignalBlocksToDatabase"
        Me.btnGenerateSignalBlocksToDatabase.Size = New System.Drawing.Size(205, 23)
        Me.btnGenerateSignalBlocksToDatabase.TabIndex = 2
        Me.btnGenerateSignalBlocksToDatabase.Text = "Export Signal Blocks to Database"
        Me.btnGenerateSignalBlocksToDatabase.UseVisualStyleBackColor = True
        Me.btnGenerateSignalBlocksToDatabase.Visible = False
        '
        'pbGenerateScreensStatus
        '
        Me.pbGenerateScreensStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbGenerateScreensStatus.Location = New System.Drawing.Point(3, 499)
        Me.pbGenerateScreensStatus.Name = "pbGenerateScreensStatus"
        Me.pbGenerateScreensStatus.Size = New System.Drawing.Size(773, 18)
        Me.pbGenerateScreensStatus.TabIndex = 1
        '
        'btnGenerateProofSheets
        '
        Me.btnGenerateProofSheets.Location = New System.Drawing.Point(24, 58)
        Me.btnGenerateProofSheets.Name = "btnGenerateProofSheets"
        Me.btnGenerateProofSheets.Size = New System.Drawing.Size(205, 23)
        Me.btnGenerateProofSheets.TabIndex = 0
        Me.btnGenerateProofSheets.Text = "Generate Proof Sheets"
        Me.btnGenerateProofSheets.UseVisualStyleBackColor = True
        '
        'VeltaLiaFormSignalDatabase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(811, 596)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "VeltaLiaFormSignalDatabase"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Signal Project Database"
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpMonitorScreens.ResumeLayout(False)
        CType(Me.dgvMonitorScreens, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpImportBackup.ResumeLayout(False)
        Me.tbpImportBackup.PerformLayout()
        Me.grpImportSignalBackup.ResumeLayout(False)
        Me.grpImportSignalBackup.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.tbpImportMonitorScreens.ResumeLayout(False)
        Me.tbpImportMonitorScreens.PerformLayout()
        Me.tbpProjectDatabase.ResumeLayout(False)
        Me.panProjectTreeRecord.ResumeLayout(False)
        Me.panProjectTreeRecord.PerformLayout()
        Me.panProjectTree.ResumeLayout(False)
        Me.spcProjectTree1.Panel1.ResumeLayout(False)
        Me.spcProjectTree1.Panel2.ResumeLayout(False)
        Me.spcProjectTree1.Panel2.PerformLayout()
        Me.spcProjectTree1.ResumeLayout(False)
        Me.spcProjectTree2.Panel1.ResumeLayout(False)
        Me.spcProjectTree2.Panel2.ResumeLayout(False)
        Me.spcProjectTree2.Panel2.PerformLayout()
        Me.spcProjectTree2.ResumeLayout(False)
        Me.spcProjectTree3.Panel1.ResumeLayout(False)
        Me.spcProjectTree3.Panel2.ResumeLayout(False)
        Me.spcProjectTree3.Panel2.PerformLayout()
        Me.spcProjectTree3.ResumeLayout(False)
        Me.spcProjectTree4.Panel1.ResumeLayout(False)
        Me.spcProjectTree4.Panel1.PerformLayout()
        Me.spcProjectTree4.Panel2.ResumeLayout(False)
        Me.spcProjectTree4.Panel2.PerformLayout()
        Me.spcProjectTree4.ResumeLayout(False)
        Me.tbpScreenReports.ResumeLayout(False)
        Me.tbpScreenReports.PerformLayout()
        CType(Me.nudMinimumReportCode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
