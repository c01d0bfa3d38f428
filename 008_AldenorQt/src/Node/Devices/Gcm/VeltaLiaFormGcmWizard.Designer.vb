Namespace Node.Devices.Gcm
Partial Class VeltaLiaFormGcmWizard
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VeltaLiaFormGcmWizard))
        Me.dgvBlocks = New System.Windows.Forms.DataGridView
        Me.dgvAttributes = New System.Windows.Forms.DataGridView
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tbpBlockDatabaseNotImported = New System.Windows.Forms.TabPage
        Me.btnReimportBlockDatabase = New System.Windows.Forms.Button
        Me.btnLoadBlocks = New System.Windows.Forms.Button
        Me.lblBlockDatabaseImportStatus = New System.Windows.Forms.Label
        Me.grpImportBlockDatabase = New System.Windows.Forms.GroupBox
        Me.pbImportStatus = New System.Windows.Forms.ProgressBar
        Me.lblImportBlockDatabase = New System.Windows.Forms.Label
        Me.btnImportFile = New System.Windows.Forms.Button
        Me.cbxImportFileName = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblBlockDatabaseMessage = New System.Windows.Forms.Label
        Me.tbpAllBlocks = New System.Windows.Forms.TabPage
        Me.chkEditAttributeValues = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbpDeviceBlocks = New System.Windows.Forms.TabPage
        Me.btnUpdateFLO2s = New System.Windows.Forms.Button
        Me.btnDevicesRefresh = New System.Windows.Forms.Button
        Me.btnDevicesUnselectAll = New System.Windows.Forms.Button
        Me.btnDevicesSelectAll = New System.Windows.Forms.Button
        Me.btnCreateDeviceNodes = New System.Windows.Forms.Button
        Me.dgvDeviceBlocks = New System.Windows.Forms.DataGridView
        Me.tbpSimBlocks = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.btnLoadLonProfileInformation = New System.Windows.Forms.Button
        Me.cbxLonStationFileName = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnSimBlockImportNvInfo = New System.Windows.Forms.Button
        Me.tbpBlockReports = New System.Windows.Forms.TabPage
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.chkReportSave = New System.Windows.Forms.CheckBox
        Me.chkFillDownPageAndBlockNames = New System.Windows.Forms.CheckBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.nudReportCodeSpecific = New System.Windows.Forms.NumericUpDown
        Me.nudReportCodeMinimum = New System.Windows.Forms.NumericUpDown
        Me.optReportShowAttributesWithException = New System.Windows.Forms.RadioButton
        Me.optReportShowAttributesAll = New System.Windows.Forms.RadioButton
        Me.optReportShowAttributesWithMinimumReportCode = New System.Windows.Forms.RadioButton
        Me.optReportShowAttributesWithSpecificCode = New System.Windows.Forms.RadioButton
        Me.pbStatus = New System.Windows.Forms.ProgressBar
        Me.btnRunReport = New System.Windows.Forms.Button
        Me.btnLoadBlockList = New System.Windows.Forms.Button
        Me.btnUnselectAll = New System.Windows.Forms.Button
        Me.btnSelectAll = New System.Windows.Forms.Button
        Me.lbxBlocks = New System.Windows.Forms.CheckedListBox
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
        Me.optReportShowAttributesWithExceptionBrief = New System.Windows.Forms.RadioButton
        Me.lblBlockErrorCount = New System.Windows.Forms.Label
        Me.lblAttributeErrorCount = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        CType(Me.dgvBlocks, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvAttributes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.tbpBlockDatabaseNotImported.SuspendLayout()
        Me.grpImportBlockDatabase.SuspendLayout()
        Me.tbpAllBlocks.SuspendLayout()
        Me.tbpDeviceBlocks.SuspendLayout()
        CType(Me.dgvDeviceBlocks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpSimBlocks.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tbpBlockReports.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.nudReportCodeSpecific, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudReportCodeMinimum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvBlocks
        '
        Me.dgvBlocks.AllowUserToAddRows = False
        Me.dgvBlocks.AllowUserToDeleteRows = False
        Me.dgvBlocks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dgvBlocks.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvBlocks.Location = New System.Drawing.Point(3, 28)
        Me.dgvBlocks.Name = "dgvBlocks"
        Me.dgvBlocks.ReadOnly = True
        Me.dgvBlocks.Size = New System.Drawing.Size(323, 334)
        Me.dgvBlocks.TabIndex = 2
        '
        'dgvAttributes
        '
        Me.dgvAttributes.AllowUserToAddRows = False
        Me.dgvAttributes.AllowUserToDeleteRows = False
        Me.dgvAttributes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvAttributes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvAttributes.Location = New System.Drawing.Point(332, 28)
        Me.dgvAttributes.Name = "dgvAttributes"
        Me.dgvAttributes.ReadOnly = True
        Me.dgvAttributes.Size = New System.Drawing.Size(384, 334)
        Me.dgvAttributes.TabIndex = 3
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tbpBlockDatabaseNotImported)
        Me.TabControl1.Controls.Add(Me.tbpAllBlocks)
        Me.TabControl1.Controls.Add(Me.tbpDeviceBlocks)
        Me.TabControl1.Controls.Add(Me.tbpSimBlocks)
        Me.TabControl1.Controls.Add(Me.tbpBlockReports)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(727, 391)
        Me.TabControl1.TabIndex = 6
        '
        'tbpBlockDatabaseNotImported
        '
        Me.tbpBlockDatabaseNotImported.Controls.Add(Me.btnReimportBlockDatabase)
        Me.tbpBlockDatabaseNotImported.Controls.Add(Me.btnLoadBlocks)
        Me.tbpBlockDatabaseNotImported.Controls.Add(Me.lblBlockDatabaseImportStatus)
        Me.tbpBlockDatabaseNotImported.Controls.Add(Me.grpImportBlockDatabase)
        Me.tbpBlockDatabaseNotImported.Controls.Add(Me.lblBlockDatabaseMessage)
        Me.tbpBlockDatabaseNotImported.Location = New System.Drawing.Point(4, 22)
        Me.tbpBlockDatabaseNotImported.Name = "tbpBlockDatabaseNotImported"
        Me.tbpBlockDatabaseNotImported.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpBlockDatabaseNotImported.Size = New System.Drawing.Size(719, 365)
        Me.tbpBlockDatabaseNotImported.TabIndex = 0
        Me.tbpBlockDatabaseNotImported.Text = "Block Database"
        Me.tbpBlockDatabaseNotImported.UseVisualStyleBackColor = True
        '
        'btnReimportBlockDatabase
        '
        Me.btnReimportBlockDatabase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReimportBlockDatabase.Location = New System.Drawing.Point(556, 123)
        Me.btnReimportBlockDatabase.Name = "btnReimportBlockDatabase"
        Me.btnReimportBlockDatabase.Size = New System.Drawing.Size(151, 23)
        Me.btnReimportBlockDatabase.TabIndex = 12
        Me.btnReimportBlockDatabase.Text = "Reimport Block Database"
        Me.btnReimportBlockDatabase.UseVisualStyleBackColor = True
        Me.btnReimportBlockDatabase.Visible = False
        '
        'btnLoadBlocks
        '
        Me.btnLoadBlocks.Location = New System.Drawing.Point(9, 118)
        Me.btnLoadBlocks.Name = "btnLoadBlocks"
        Me.btnLoadBlocks.Size = New System.Drawing.Size(116, 23)
        Me.btnLoadBlocks.TabIndex = 11
        Me.btnLoadBlocks.Text = "Load Block Data"
        Me.btnLoadBlocks.UseVisualStyleBackColor = True
        Me.btnLoadBlocks.Visible = False
        '
        'lblBlockDatabaseImportStatus
        '
        Me.lblBlockDatabaseImportStatus.AutoSize = True
        Me.lblBlockDatabaseImportStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblBlockDatabaseImportStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBlockDatabaseImportStatus.Location = New System.Drawing.Point(6, 14)
        Me.lblBlockDatabaseImportStatus.Margin = New System.Windows.Forms.Padding(3, 0, 5, 0)
        Me.lblBlockDatabaseImportStatus.Name = "lblBlockDatabaseImportStatus"
        Me.lblBlockDatabaseImportStatus.Padding = New System.Windows.Forms.Padding(3, 5, 3, 3)
        Me.lblBlockDatabaseImportStatus.Size = New System.Drawing.Size(185, 23)
        Me.lblBlockDatabaseImportStatus.TabIndex = 10
        Me.lblBlockDatabaseImportStatus.Text = "lblBlockDatabaseImportStatus"
        '
        'grpImportBlockDatabase
        '
        Me.grpImportBlockDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpImportBlockDatabase.Controls.Add(Me.pbImportStatus)
        Me.grpImportBlockDatabase.Controls.Add(Me.lblImportBlockDatabase)
        Me.grpImportBlockDatabase.Controls.Add(Me.btnImportFile)
        Me.grpImportBlockDatabase.Controls.Add(Me.cbxImportFileName)
        Me.grpImportBlockDatabase.Controls.Add(Me.Label3)
        Me.grpImportBlockDatabase.Enabled = False
        Me.grpImportBlockDatabase.Location = New System.Drawing.Point(9, 158)
        Me.grpImportBlockDatabase.Name = "grpImportBlockDatabase"
        Me.grpImportBlockDatabase.Size = New System.Drawing.Size(704, 196)
        Me.grpImportBlockDatabase.TabIndex = 8
        Me.grpImportBlockDatabase.TabStop = False
        Me.grpImportBlockDatabase.Text = "Import Block Database"
        '
        'pbImportStatus
        '
        Me.pbImportStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbImportStatus.Location = New System.Drawing.Point(489, 166)
        Me.pbImportStatus.Name = "pbImportStatus"
        Me.pbImportStatus.Size = New System.Drawing.Size(209, 14)
        Me.pbImportStatus.TabIndex = 11
        '
        'lblImportBlockDatabase
        '
        Me.lblImportBlockDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblImportBlockDatabase.Location = New System.Drawing.Point(6, 27)
        Me.lblImportBlockDatabase.Name = "lblImportBlockDatabase"
        Me.lblImportBlockDatabase.Size = New System.Drawing.Size(692, 107)
        Me.lblImportBlockDatabase.TabIndex = 10
        Me.lblImportBlockDatabase.Text = resources.GetString("lblImportBlockDatabase.Text")
        '
        'btnImportFile
        '
        Me.btnImportFile.Enabled = False
        Me.btnImportFile.Location = New System.Drawing.Point(405, 162)
        Me.btnImportFile.Name = "btnImportFile"
        Me.btnImportFile.Size = New System.Drawing.Size(78, 23)
        Me.btnImportFile.TabIndex = 8
        Me.btnImportFile.Text = "Import"
        Me.btnImportFile.UseVisualStyleBackColor = True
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
        Me.Label3.Size = New System.Drawing.Size(149, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Block Database File to Import:"
        '
        'lblBlockDatabaseMessage
        '
        Me.lblBlockDatabaseMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblBlockDatabaseMessage.Location = New System.Drawing.Point(6, 56)
        Me.lblBlockDatabaseMessage.Name = "lblBlockDatabaseMessage"
        Me.lblBlockDatabaseMessage.Size = New System.Drawing.Size(707, 45)
        Me.lblBlockDatabaseMessage.TabIndex = 9
        Me.lblBlockDatabaseMessage.Text = resources.GetString("lblBlockDatabaseMessage.Text")
        '
        'tbpAllBlocks
        '
        Me.tbpAllBlocks.Controls.Add(Me.chkEditAttributeValues)
        Me.tbpAllBlocks.Controls.Add(Me.dgvBlocks)
        Me.tbpAllBlocks.Controls.Add(Me.dgvAttributes)
        Me.tbpAllBlocks.Controls.Add(Me.Label2)
        Me.tbpAllBlocks.Controls.Add(Me.Label1)
        Me.tbpAllBlocks.Location = New System.Drawing.Point(4, 22)
        Me.tbpAllBlocks.Name = "tbpAllBlocks"
        Me.tbpAllBlocks.Size = New System.Drawing.Size(719, 365)
        Me.tbpAllBlocks.TabIndex = 2
        Me.tbpAllBlocks.Text = "All Blocks"
        Me.tbpAllBlocks.UseVisualStyleBackColor = True
        '
        'chkEditAttributeValues
        '
        Me.chkEditAttributeValues.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkEditAttributeValues.AutoSize = True
        Me.chkEditAttributeValues.Enabled = False
        Me.chkEditAttributeValues.Location = New System.Drawing.Point(553, 5)
        Me.chkEditAttributeValues.Name = "chkEditAttributeValues"
        Me.chkEditAttributeValues.Size = New System.Drawing.Size(121, 17)
        Me.chkEditAttributeValues.TabIndex = 6
        Me.chkEditAttributeValues.Text = "Edit Attribute Values"
        Me.chkEditAttributeValues.UseVisualStyleBackColor = True
        Me.chkEditAttributeValues.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(329, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Attributes"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Blocks"
        '
        'tbpDeviceBlocks
        '
        Me.tbpDeviceBlocks.Controls.Add(Me.btnUpdateFLO2s)
        Me.tbpDeviceBlocks.Controls.Add(Me.btnDevicesRefresh)
        Me.tbpDeviceBlocks.Controls.Add(Me.btnDevicesUnselectAll)
        Me.tbpDeviceBlocks.Controls.Add(Me.btnDevicesSelectAll)
        Me.tbpDeviceBlocks.Controls.Add(Me.btnCreateDeviceNodes)
        Me.tbpDeviceBlocks.Controls.Add(Me.dgvDeviceBlocks)
        Me.tbpDeviceBlocks.Location = New System.Drawing.Point(4, 22)
        Me.tbpDeviceBlocks.Name = "tbpDeviceBlocks"
        Me.tbpDeviceBlocks.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpDeviceBlocks.Size = New System.Drawing.Size(719, 365)
        Me.tbpDeviceBlocks.TabIndex = 1
        Me.tbpDeviceBlocks.Text = "Device Blocks"
        Me.tbpDeviceBlocks.UseVisualStyleBackColor = True
        '
        'btnUpdateFLO2s
        '
        Me.btnUpdateFLO2s.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUpdateFLO2s.Location = New System.Drawing.Point(315, 336)
        Me.btnUpdateFLO2s.Name = "btnUpdateFLO2s"
        Me.btnUpdateFLO2s.Size = New System.Drawing.Size(93, 23)
        Me.btnUpdateFLO2s.TabIndex = 10
        Me.btnUpdateFLO2s.Text = "Update FLO2s"
        Me.btnUpdateFLO2s.UseVisualStyleBackColor = True
        '
        'btnDevicesRefresh
        '
        Me.btnDevicesRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDevicesRefresh.Location = New System.Drawing.Point(183, 336)
        Me.btnDevicesRefresh.Name = "btnDevicesRefresh"
        Me.btnDevicesRefresh.Size = New System.Drawing.Size(126, 23)
        Me.btnDevicesRefresh.TabIndex = 9
        Me.btnDevicesRefresh.Text = "Refresh Device List"
        Me.btnDevicesRefresh.UseVisualStyleBackColor = True
        '
        'btnDevicesUnselectAll
        '
        Me.btnDevicesUnselectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDevicesUnselectAll.Location = New System.Drawing.Point(87, 336)
        Me.btnDevicesUnselectAll.Name = "btnDevicesUnselectAll"
        Me.btnDevicesUnselectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnDevicesUnselectAll.TabIndex = 8
        Me.btnDevicesUnselectAll.Text = "Unselect All"
        Me.btnDevicesUnselectAll.UseVisualStyleBackColor = True
        '
        'btnDevicesSelectAll
        '
        Me.btnDevicesSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDevicesSelectAll.Location = New System.Drawing.Point(6, 336)
        Me.btnDevicesSelectAll.Name = "btnDevicesSelectAll"
        Me.btnDevicesSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnDevicesSelectAll.TabIndex = 7
        Me.btnDevicesSelectAll.Text = "Select All"
        Me.btnDevicesSelectAll.UseVisualStyleBackColor = True
        '
        'btnCreateDeviceNodes
        '
        Me.btnCreateDeviceNodes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCreateDeviceNodes.Enabled = False
        Me.btnCreateDeviceNodes.Location = New System.Drawing.Point(444, 336)
        Me.btnCreateDeviceNodes.Name = "btnCreateDeviceNodes"
        Me.btnCreateDeviceNodes.Size = New System.Drawing.Size(266, 23)
        Me.btnCreateDeviceNodes.TabIndex = 6
        Me.btnCreateDeviceNodes.Text = "Create Selected Devices on GCM's Asd Bus"
        Me.btnCreateDeviceNodes.UseVisualStyleBackColor = True
        '
        'dgvDeviceBlocks
        '
        Me.dgvDeviceBlocks.AllowUserToAddRows = False
        Me.dgvDeviceBlocks.AllowUserToDeleteRows = False
        Me.dgvDeviceBlocks.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvDeviceBlocks.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDeviceBlocks.Location = New System.Drawing.Point(6, 6)
        Me.dgvDeviceBlocks.Name = "dgvDeviceBlocks"
        Me.dgvDeviceBlocks.ReadOnly = True
        Me.dgvDeviceBlocks.Size = New System.Drawing.Size(707, 324)
        Me.dgvDeviceBlocks.TabIndex = 5
        '
        'tbpSimBlocks
        '
        Me.tbpSimBlocks.Controls.Add(Me.GroupBox3)
        Me.tbpSimBlocks.Controls.Add(Me.GroupBox2)
        Me.tbpSimBlocks.Location = New System.Drawing.Point(4, 22)
        Me.tbpSimBlocks.Name = "tbpSimBlocks"
        Me.tbpSimBlocks.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpSimBlocks.Size = New System.Drawing.Size(719, 365)
        Me.tbpSimBlocks.TabIndex = 3
        Me.tbpSimBlocks.Text = "SIM Blocks"
        Me.tbpSimBlocks.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.btnLoadLonProfileInformation)
        Me.GroupBox3.Controls.Add(Me.cbxLonStationFileName)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Location = New System.Drawing.Point(11, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(696, 152)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Load Lon Profile Information"
        '
        'Label10
        '
        Me.Label10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.Location = New System.Drawing.Point(4, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(686, 49)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "To retreve the Lon Profile information for each of the Lon Devices associated wit" & _
            "h the SIM blocks, you will need a Niagara station containing the ""learned"" shadow" & _
            " objects with the learned NVs."
        '
        'btnLoadLonProfileInformation
        '
        Me.btnLoadLonProfileInformation.Enabled = False
        Me.btnLoadLonProfileInformation.Location = New System.Drawing.Point(4, 115)
        Me.btnLoadLonProfileInformation.Name = "btnLoadLonProfileInformation"
        Me.btnLoadLonProfileInformation.Size = New System.Drawing.Size(233, 23)
        Me.btnLoadLonProfileInformation.TabIndex = 4
        Me.btnLoadLonProfileInformation.Text = "Load Lon Profiles from Learned Station"
        Me.btnLoadLonProfileInformation.UseVisualStyleBackColor = True
        '
        'cbxLonStationFileName
        '
        Me.cbxLonStationFileName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxLonStationFileName.FormattingEnabled = True
        Me.cbxLonStationFileName.Location = New System.Drawing.Point(241, 76)
        Me.cbxLonStationFileName.Name = "cbxLonStationFileName"
        Me.cbxLonStationFileName.Size = New System.Drawing.Size(196, 21)
        Me.cbxLonStationFileName.TabIndex = 3
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 79)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(229, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Niagara Station File with Learned Lon Devices:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.btnSimBlockImportNvInfo)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 186)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(696, 127)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Load Network Variable Information for SIM Blocks"
        '
        'Label8
        '
        Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.Location = New System.Drawing.Point(6, 26)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(684, 63)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = resources.GetString("Label8.Text")
        '
        'btnSimBlockImportNvInfo
        '
        Me.btnSimBlockImportNvInfo.Location = New System.Drawing.Point(9, 92)
        Me.btnSimBlockImportNvInfo.Name = "btnSimBlockImportNvInfo"
        Me.btnSimBlockImportNvInfo.Size = New System.Drawing.Size(233, 23)
        Me.btnSimBlockImportNvInfo.TabIndex = 0
        Me.btnSimBlockImportNvInfo.Text = "Load SIM Block NV/SNVT Information"
        Me.btnSimBlockImportNvInfo.UseVisualStyleBackColor = True
        '
        'tbpBlockReports
        '
        Me.tbpBlockReports.Controls.Add(Me.GroupBox4)
        Me.tbpBlockReports.Location = New System.Drawing.Point(4, 22)
        Me.tbpBlockReports.Name = "tbpBlockReports"
        Me.tbpBlockReports.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpBlockReports.Size = New System.Drawing.Size(719, 365)
        Me.tbpBlockReports.TabIndex = 4
        Me.tbpBlockReports.Text = "Compiler Reports"
        Me.tbpBlockReports.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.GroupBox6)
        Me.GroupBox4.Controls.Add(Me.chkReportSave)
        Me.GroupBox4.Controls.Add(Me.chkFillDownPageAndBlockNames)
        Me.GroupBox4.Controls.Add(Me.GroupBox5)
        Me.GroupBox4.Controls.Add(Me.pbStatus)
        Me.GroupBox4.Controls.Add(Me.btnRunReport)
        Me.GroupBox4.Controls.Add(Me.btnLoadBlockList)
        Me.GroupBox4.Controls.Add(Me.btnUnselectAll)
        Me.GroupBox4.Controls.Add(Me.btnSelectAll)
        Me.GroupBox4.Controls.Add(Me.lbxBlocks)
        Me.GroupBox4.Location = New System.Drawing.Point(6, 15)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(707, 344)
        Me.GroupBox4.TabIndex = 12
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Compiler Reports"
        '
        'chkReportSave
        '
        Me.chkReportSave.AutoSize = True
        Me.chkReportSave.Checked = True
        Me.chkReportSave.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkReportSave.Location = New System.Drawing.Point(191, 224)
        Me.chkReportSave.Name = "chkReportSave"
        Me.chkReportSave.Size = New System.Drawing.Size(205, 17)
        Me.chkReportSave.TabIndex = 24
        Me.chkReportSave.Text = "Save Report to Gcm Device's File List"
        Me.chkReportSave.UseVisualStyleBackColor = True
        '
        'chkFillDownPageAndBlockNames
        '
        Me.chkFillDownPageAndBlockNames.AutoSize = True
        Me.chkFillDownPageAndBlockNames.Checked = True
        Me.chkFillDownPageAndBlockNames.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkFillDownPageAndBlockNames.Location = New System.Drawing.Point(191, 201)
        Me.chkFillDownPageAndBlockNames.Name = "chkFillDownPageAndBlockNames"
        Me.chkFillDownPageAndBlockNames.Size = New System.Drawing.Size(222, 17)
        Me.chkFillDownPageAndBlockNames.TabIndex = 22
        Me.chkFillDownPageAndBlockNames.Text = "Fill Down Page and Block Name Columns"
        Me.chkFillDownPageAndBlockNames.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.optReportShowAttributesWithExceptionBrief)
        Me.GroupBox5.Controls.Add(Me.nudReportCodeSpecific)
        Me.GroupBox5.Controls.Add(Me.nudReportCodeMinimum)
        Me.GroupBox5.Controls.Add(Me.optReportShowAttributesWithException)
        Me.GroupBox5.Controls.Add(Me.optReportShowAttributesAll)
        Me.GroupBox5.Controls.Add(Me.optReportShowAttributesWithMinimumReportCode)
        Me.GroupBox5.Controls.Add(Me.optReportShowAttributesWithSpecificCode)
        Me.GroupBox5.Location = New System.Drawing.Point(181, 19)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(324, 163)
        Me.GroupBox5.TabIndex = 21
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Show Specific Attribute Report Codes"
        '
        'nudReportCodeSpecific
        '
        Me.nudReportCodeSpecific.Location = New System.Drawing.Point(238, 137)
        Me.nudReportCodeSpecific.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudReportCodeSpecific.Name = "nudReportCodeSpecific"
        Me.nudReportCodeSpecific.Size = New System.Drawing.Size(66, 20)
        Me.nudReportCodeSpecific.TabIndex = 14
        '
        'nudReportCodeMinimum
        '
        Me.nudReportCodeMinimum.Location = New System.Drawing.Point(249, 114)
        Me.nudReportCodeMinimum.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudReportCodeMinimum.Name = "nudReportCodeMinimum"
        Me.nudReportCodeMinimum.Size = New System.Drawing.Size(66, 20)
        Me.nudReportCodeMinimum.TabIndex = 6
        '
        'optReportShowAttributesWithException
        '
        Me.optReportShowAttributesWithException.AutoSize = True
        Me.optReportShowAttributesWithException.Location = New System.Drawing.Point(17, 53)
        Me.optReportShowAttributesWithException.Name = "optReportShowAttributesWithException"
        Me.optReportShowAttributesWithException.Size = New System.Drawing.Size(183, 17)
        Me.optReportShowAttributesWithException.TabIndex = 13
        Me.optReportShowAttributesWithException.Text = "Exception Report (with all Blocks)"
        Me.optReportShowAttributesWithException.UseVisualStyleBackColor = True
        '
        'optReportShowAttributesAll
        '
        Me.optReportShowAttributesAll.AutoSize = True
        Me.optReportShowAttributesAll.Checked = True
        Me.optReportShowAttributesAll.Location = New System.Drawing.Point(17, 19)
        Me.optReportShowAttributesAll.Name = "optReportShowAttributesAll"
        Me.optReportShowAttributesAll.Size = New System.Drawing.Size(169, 17)
        Me.optReportShowAttributesAll.TabIndex = 12
        Me.optReportShowAttributesAll.TabStop = True
        Me.optReportShowAttributesAll.Text = "Show All Blocks and Attributes"
        Me.optReportShowAttributesAll.UseVisualStyleBackColor = True
        '
        'optReportShowAttributesWithMinimumReportCode
        '
        Me.optReportShowAttributesWithMinimumReportCode.AutoSize = True
        Me.optReportShowAttributesWithMinimumReportCode.Location = New System.Drawing.Point(17, 114)
        Me.optReportShowAttributesWithMinimumReportCode.Name = "optReportShowAttributesWithMinimumReportCode"
        Me.optReportShowAttributesWithMinimumReportCode.Size = New System.Drawing.Size(226, 17)
        Me.optReportShowAttributesWithMinimumReportCode.TabIndex = 9
        Me.optReportShowAttributesWithMinimumReportCode.Text = "Only show Attributes with Report Codes >="
        Me.optReportShowAttributesWithMinimumReportCode.UseVisualStyleBackColor = True
        '
        'optReportShowAttributesWithSpecificCode
        '
        Me.optReportShowAttributesWithSpecificCode.AutoSize = True
        Me.optReportShowAttributesWithSpecificCode.Location = New System.Drawing.Point(17, 137)
        Me.optReportShowAttributesWithSpecificCode.Name = "optReportShowAttributesWithSpecificCode"
        Me.optReportShowAttributesWithSpecificCode.Size = New System.Drawing.Size(215, 17)
        Me.optReportShowAttributesWithSpecificCode.TabIndex = 10
        Me.optReportShowAttributesWithSpecificCode.Text = "Only show Attributes with Report Code ="
        Me.optReportShowAttributesWithSpecificCode.UseVisualStyleBackColor = True
        '
        'pbStatus
        '
        Me.pbStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbStatus.Location = New System.Drawing.Point(6, 319)
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(695, 16)
        Me.pbStatus.TabIndex = 20
        '
        'btnRunReport
        '
        Me.btnRunReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRunReport.Enabled = False
        Me.btnRunReport.Location = New System.Drawing.Point(609, 290)
        Me.btnRunReport.Name = "btnRunReport"
        Me.btnRunReport.Size = New System.Drawing.Size(92, 23)
        Me.btnRunReport.TabIndex = 19
        Me.btnRunReport.Text = "Run Report"
        Me.btnRunReport.UseVisualStyleBackColor = True
        '
        'btnLoadBlockList
        '
        Me.btnLoadBlockList.Location = New System.Drawing.Point(11, 19)
        Me.btnLoadBlockList.Name = "btnLoadBlockList"
        Me.btnLoadBlockList.Size = New System.Drawing.Size(111, 23)
        Me.btnLoadBlockList.TabIndex = 18
        Me.btnLoadBlockList.Text = "Load Device List"
        Me.btnLoadBlockList.UseVisualStyleBackColor = True
        '
        'btnUnselectAll
        '
        Me.btnUnselectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUnselectAll.Enabled = False
        Me.btnUnselectAll.Location = New System.Drawing.Point(88, 290)
        Me.btnUnselectAll.Name = "btnUnselectAll"
        Me.btnUnselectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnUnselectAll.TabIndex = 17
        Me.btnUnselectAll.Text = "Unselect All"
        Me.btnUnselectAll.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.Enabled = False
        Me.btnSelectAll.Location = New System.Drawing.Point(6, 290)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectAll.TabIndex = 16
        Me.btnSelectAll.Text = "Select All"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'lbxBlocks
        '
        Me.lbxBlocks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbxBlocks.CheckOnClick = True
        Me.lbxBlocks.FormattingEnabled = True
        Me.lbxBlocks.Location = New System.Drawing.Point(11, 48)
        Me.lbxBlocks.Name = "lbxBlocks"
        Me.lbxBlocks.Size = New System.Drawing.Size(152, 229)
        Me.lbxBlocks.TabIndex = 15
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
        'optReportShowAttributesWithExceptionBrief
        '
        Me.optReportShowAttributesWithExceptionBrief.AutoSize = True
        Me.optReportShowAttributesWithExceptionBrief.Location = New System.Drawing.Point(17, 76)
        Me.optReportShowAttributesWithExceptionBrief.Name = "optReportShowAttributesWithExceptionBrief"
        Me.optReportShowAttributesWithExceptionBrief.Size = New System.Drawing.Size(137, 17)
        Me.optReportShowAttributesWithExceptionBrief.TabIndex = 15
        Me.optReportShowAttributesWithExceptionBrief.Text = "Exception Report (Brief)"
        Me.optReportShowAttributesWithExceptionBrief.UseVisualStyleBackColor = True
        '
        'lblBlockErrorCount
        '
        Me.lblBlockErrorCount.AutoSize = True
        Me.lblBlockErrorCount.Location = New System.Drawing.Point(6, 21)
        Me.lblBlockErrorCount.Name = "lblBlockErrorCount"
        Me.lblBlockErrorCount.Size = New System.Drawing.Size(76, 13)
        Me.lblBlockErrorCount.TabIndex = 25
        Me.lblBlockErrorCount.Text = "Block Errors: 0"
        '
        'lblAttributeErrorCount
        '
        Me.lblAttributeErrorCount.AutoSize = True
        Me.lblAttributeErrorCount.Location = New System.Drawing.Point(6, 43)
        Me.lblAttributeErrorCount.Name = "lblAttributeErrorCount"
        Me.lblAttributeErrorCount.Size = New System.Drawing.Size(88, 13)
        Me.lblAttributeErrorCount.TabIndex = 26
        Me.lblAttributeErrorCount.Text = "Attribute Errors: 0"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.lblBlockErrorCount)
        Me.GroupBox6.Controls.Add(Me.lblAttributeErrorCount)
        Me.GroupBox6.Location = New System.Drawing.Point(511, 19)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(190, 70)
        Me.GroupBox6.TabIndex = 27
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Last Results"
        '
        'VeltaLiaFormGcmWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(751, 415)
        Me.Controls.Add(Me.TabControl1)
        Me.MinimumSize = New System.Drawing.Size(759, 449)
        Me.Name = "VeltaLiaFormGcmWizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GCM Block Database"
        CType(Me.dgvBlocks, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvAttributes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.tbpBlockDatabaseNotImported.ResumeLayout(False)
        Me.tbpBlockDatabaseNotImported.PerformLayout()
        Me.grpImportBlockDatabase.ResumeLayout(False)
        Me.grpImportBlockDatabase.PerformLayout()
        Me.tbpAllBlocks.ResumeLayout(False)
        Me.tbpAllBlocks.PerformLayout()
        Me.tbpDeviceBlocks.ResumeLayout(False)
        CType(Me.dgvDeviceBlocks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpSimBlocks.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.tbpBlockReports.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.nudReportCodeSpecific, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudReportCodeMinimum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
