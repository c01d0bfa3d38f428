Partial Class frmStudioOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStudioOptions))
        Me.tcOptions = New System.Windows.Forms.TabControl()
        Me.tbpWorkstation = New System.Windows.Forms.TabPage()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.nudAutoSyncFilesTabFrequency = New System.Windows.Forms.NumericUpDown()
        Me.chkAutoSyncFilesTab = New System.Windows.Forms.CheckBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.btnClipboardApply = New System.Windows.Forms.Button()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.cbxClipboardDriveLetters = New System.Windows.Forms.ComboBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkTitleBarJobQuoteNumberFirst = New System.Windows.Forms.CheckBox()
        Me.chkHideTreeToolTips = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.nudAutosave = New System.Windows.Forms.NumericUpDown()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.nudMruProjectCount = New System.Windows.Forms.NumericUpDown()
        Me.chkShowOpenProjectOnStartup = New System.Windows.Forms.CheckBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.tbpLocalFiles = New System.Windows.Forms.TabPage()
        Me.lblApplicationDataFolder = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.btnDownloadOptions = New System.Windows.Forms.Button()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.grpLocalFileUsageAlert = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.nudLocalFileAlertGb = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblQuota = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtSpaceOnDrive = New System.Windows.Forms.TextBox()
        Me.lblSpaceOnDrive = New System.Windows.Forms.Label()
        Me.btnMoveLocalFilesFolder = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtLocalProjectPath = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbpServer = New System.Windows.Forms.TabPage()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.chkPromptForUserLogin = New System.Windows.Forms.CheckBox()
        Me.grpProxySettings = New System.Windows.Forms.GroupBox()
        Me.nudProxyPort = New System.Windows.Forms.NumericUpDown()
        Me.chkEnableProxy = New System.Windows.Forms.CheckBox()
        Me.txtProxyHost = New System.Windows.Forms.TextBox()
        Me.lblProxyPort = New System.Windows.Forms.Label()
        Me.lblProxyAddress = New System.Windows.Forms.Label()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.txtServerFilePath = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSqlServer = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnTestSqlConnection = New System.Windows.Forms.Button()
        Me.lblDatabaseVersion = New System.Windows.Forms.Label()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.btnRecoverFileInfo2 = New System.Windows.Forms.Button()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.pbStatusCollectServerFiles = New System.Windows.Forms.ProgressBar()
        Me.btnRecoverFileInfo = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.tbpConnectivity = New System.Windows.Forms.TabPage()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.lblHighSpeedConnection = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.nudMinimumNetworkSpeedForHighInK = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.nudProjectUploadTimeoutSeconds = New System.Windows.Forms.NumericUpDown()
        Me.chkCustomProjectUploadTimeout = New System.Windows.Forms.CheckBox()
        Me.btnCheckConnectivity = New System.Windows.Forms.Button()
        Me.nudPmServerTimeoutSeconds = New System.Windows.Forms.NumericUpDown()
        Me.nudSqlServerTimeoutSeconds = New System.Windows.Forms.NumericUpDown()
        Me.nudFileServerTimeoutSeconds = New System.Windows.Forms.NumericUpDown()
        Me.chkCustomPmServerTimeout = New System.Windows.Forms.CheckBox()
        Me.chkCustomSqlServerTimeout = New System.Windows.Forms.CheckBox()
        Me.lblConnectivity = New System.Windows.Forms.Label()
        Me.chkCustomFileServerTimeout = New System.Windows.Forms.CheckBox()
        Me.lblConnectivityTitle = New System.Windows.Forms.Label()
        Me.tbpPartsDatabase = New System.Windows.Forms.TabPage()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.chkPzBrowserShowSeRating = New System.Windows.Forms.CheckBox()
        Me.lblStudioDatabase = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.chkTestedParts = New System.Windows.Forms.CheckBox()
        Me.chkTopParts = New System.Windows.Forms.CheckBox()
        Me.grpPartsDatabaseDeveloper = New System.Windows.Forms.GroupBox()
        Me.optPartsDatabaseUseCache = New System.Windows.Forms.RadioButton()
        Me.optPartsDatabaseUseServer = New System.Windows.Forms.RadioButton()
        Me.tbpDesignerSuite = New System.Windows.Forms.TabPage()
        Me.GroupBox23 = New System.Windows.Forms.GroupBox()
        Me.chkDsAutoUpdatesScheduleShapes = New System.Windows.Forms.CheckBox()
        Me.chkDsAutoUpdatesUpgradeShapes = New System.Windows.Forms.CheckBox()
        Me.GroupBox22 = New System.Windows.Forms.GroupBox()
        Me.chkDsAutoUpdatesPanels = New System.Windows.Forms.CheckBox()
        Me.chkDsAutoUpdatesAutoInsert = New System.Windows.Forms.CheckBox()
        Me.chkDsAutoUpdatesBomShapes = New System.Windows.Forms.CheckBox()
        Me.lblDsTabTitle = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkDsDontOverrideShapeDescriptions = New System.Windows.Forms.CheckBox()
        Me.chkDsDontLoadEnterpriseShapeMenu = New System.Windows.Forms.CheckBox()
        Me.chkDsDontLoadDefaultShapeMenu = New System.Windows.Forms.CheckBox()
        Me.chkDsCleanDocumentStencilOnSave = New System.Windows.Forms.CheckBox()
        Me.chkDsShowSensorPointTabFirst = New System.Windows.Forms.CheckBox()
        Me.chkDsAlwaysBrowsePartsForSmartClones = New System.Windows.Forms.CheckBox()
        Me.grpDsTemplateFiles = New System.Windows.Forms.GroupBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.cbxDsTemplateDetailsDrawing = New System.Windows.Forms.ComboBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.lblAppDataCustomTemplates = New System.Windows.Forms.Label()
        Me.lblDsTemplatesIndicateDefault = New System.Windows.Forms.Label()
        Me.chkDsTemplateOverrideCompany = New System.Windows.Forms.CheckBox()
        Me.cbxDsTemplateValveLegend = New System.Windows.Forms.ComboBox()
        Me.cbxDsTemplateDamperSchedule = New System.Windows.Forms.ComboBox()
        Me.cbxDsTemplateAirFlowSchedule = New System.Windows.Forms.ComboBox()
        Me.cbxDsTemplateValveSchedule = New System.Windows.Forms.ComboBox()
        Me.cbxDsTemplateToc = New System.Windows.Forms.ComboBox()
        Me.cbxDsTemplateBlankDrawing = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.grpDsDiagnostic = New System.Windows.Forms.GroupBox()
        Me.chkDsRemoveStencilPathOnExit = New System.Windows.Forms.CheckBox()
        Me.chkDsUpdateVbaCodeOnOpen = New System.Windows.Forms.CheckBox()
        Me.tbpTemplateFiles = New System.Windows.Forms.TabPage()
        Me.lblTemplateFilesTitle = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.lnkCustomTemplates = New System.Windows.Forms.LinkLabel()
        Me.tbpSystemLibrary = New System.Windows.Forms.TabPage()
        Me.lnkLocalLibrary = New System.Windows.Forms.LinkLabel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.tbpPdfFiles = New System.Windows.Forms.TabPage()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.chkPdfSearchCustomFirst = New System.Windows.Forms.CheckBox()
        Me.fnbPdfFolder4 = New Aldenor.IO.FolderNameBrowser()
        Me.fnbPdfFolder2 = New Aldenor.IO.FolderNameBrowser()
        Me.fnbPdfFolder3 = New Aldenor.IO.FolderNameBrowser()
        Me.grpPdfFolders = New System.Windows.Forms.GroupBox()
        Me.chkPdfDontEverCheck = New System.Windows.Forms.CheckBox()
        Me.txtPdfFileCount = New System.Windows.Forms.TextBox()
        Me.lnkLocalPdfFolder = New System.Windows.Forms.LinkLabel()
        Me.btnPdfDownloadLatest = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tbpPdfGenerator = New System.Windows.Forms.TabPage()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnCutePdfInstall = New System.Windows.Forms.Button()
        Me.btnPostscriptPrinterRefreshList = New System.Windows.Forms.Button()
        Me.cbxPostscriptPrinter = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.btnAddPrinter = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblCutePdfInstall = New System.Windows.Forms.Label()
        Me.grpGhostscript = New System.Windows.Forms.GroupBox()
        Me.btnGhostscriptInstall = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblGhostscriptInstall = New System.Windows.Forms.Label()
        Me.tbpEstimating = New System.Windows.Forms.TabPage()
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.lblReportsServiceTasks = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.cbxEstTaskSheetRules = New System.Windows.Forms.ComboBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.cbxEstTaskSheetTemplate = New System.Windows.Forms.ComboBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.uctEstimateTemplates = New Aldenor.Qt.VeltaLiaUctEstimateModelTemplates()
        Me.tbpPrometheus = New System.Windows.Forms.TabPage()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.fnbPrometheusResourceOtherPath = New Aldenor.IO.FolderNameBrowser()
        Me.optPrometheusLocationOther = New System.Windows.Forms.RadioButton()
        Me.optPrometheusLocationLocal = New System.Windows.Forms.RadioButton()
        Me.optPrometheusLocationServer = New System.Windows.Forms.RadioButton()
        Me.tbpOtherSoftware = New System.Windows.Forms.TabPage()
        Me.grpPdfEditor = New System.Windows.Forms.GroupBox()
        Me.lblRecommedPdfEditorLink = New System.Windows.Forms.Label()
        Me.lblRecommended = New System.Windows.Forms.Label()
        Me.fnbPdfEditor = New Aldenor.IO.FileNameBrowser()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.chkOpenVsdWithVisioViewer = New System.Windows.Forms.CheckBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.btnWptCleanTempFiles = New System.Windows.Forms.Button()
        Me.fnbWptBlank = New Aldenor.IO.FileNameBrowser()
        Me.chkWptDontHideStencils = New System.Windows.Forms.CheckBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.nudWptTimeout = New System.Windows.Forms.NumericUpDown()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.grpXpsi = New System.Windows.Forms.GroupBox()
        Me.txtXpsiExe = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.fnbXpsiFolder = New Aldenor.IO.FolderNameBrowser()
        Me.tpImportExport = New System.Windows.Forms.TabPage()
        Me.GroupBox21 = New System.Windows.Forms.GroupBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.btnExportOptions = New System.Windows.Forms.Button()
        Me.btnImportOptions = New System.Windows.Forms.Button()
        Me.btnLoadOfficeDefaults = New System.Windows.Forms.Button()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnCopyLocalFilesToServer = New System.Windows.Forms.Button()
        Me.tcOptions.SuspendLayout()
        Me.tbpWorkstation.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        CType(Me.nudAutoSyncFilesTabFrequency, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        CType(Me.nudAutosave, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        CType(Me.nudMruProjectCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpLocalFiles.SuspendLayout()
        Me.grpLocalFileUsageAlert.SuspendLayout()
        CType(Me.nudLocalFileAlertGb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpServer.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        Me.grpProxySettings.SuspendLayout()
        CType(Me.nudProxyPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.tbpConnectivity.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        CType(Me.nudMinimumNetworkSpeedForHighInK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox9.SuspendLayout()
        CType(Me.nudProjectUploadTimeoutSeconds, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPmServerTimeoutSeconds, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSqlServerTimeoutSeconds, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudFileServerTimeoutSeconds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpPartsDatabase.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.grpPartsDatabaseDeveloper.SuspendLayout()
        Me.tbpDesignerSuite.SuspendLayout()
        Me.GroupBox23.SuspendLayout()
        Me.GroupBox22.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpDsTemplateFiles.SuspendLayout()
        Me.grpDsDiagnostic.SuspendLayout()
        Me.tbpTemplateFiles.SuspendLayout()
        Me.tbpSystemLibrary.SuspendLayout()
        Me.tbpPdfFiles.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.grpPdfFolders.SuspendLayout()
        Me.tbpPdfGenerator.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.grpGhostscript.SuspendLayout()
        Me.tbpEstimating.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.tbpPrometheus.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.tbpOtherSoftware.SuspendLayout()
        Me.grpPdfEditor.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        CType(Me.nudWptTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpXpsi.SuspendLayout()
        Me.tpImportExport.SuspendLayout()
        Me.GroupBox21.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcOptions
        '
        Me.tcOptions.Alignment = System.Windows.Forms.TabAlignment.Left
        Me.tcOptions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcOptions.Controls.Add(Me.tbpWorkstation)
        Me.tcOptions.Controls.Add(Me.tbpLocalFiles)
        Me.tcOptions.Controls.Add(Me.tbpServer)
        Me.tcOptions.Controls.Add(Me.tbpConnectivity)
        Me.tcOptions.Controls.Add(Me.tbpPartsDatabase)
        Me.tcOptions.Controls.Add(Me.tbpDesignerSuite)
        Me.tcOptions.Controls.Add(Me.tbpTemplateFiles)
        Me.tcOptions.Controls.Add(Me.tbpSystemLibrary)
        Me.tcOptions.Controls.Add(Me.tbpPdfFiles)
        Me.tcOptions.Controls.Add(Me.tbpPdfGenerator)
        Me.tcOptions.Controls.Add(Me.tbpEstimating)
        Me.tcOptions.Controls.Add(Me.tbpPrometheus)
        Me.tcOptions.Controls.Add(Me.tbpOtherSoftware)
        Me.tcOptions.Controls.Add(Me.tpImportExport)
        Me.tcOptions.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tcOptions.ItemSize = New System.Drawing.Size(30, 130)
        Me.tcOptions.Location = New System.Drawing.Point(12, 12)
        Me.tcOptions.Multiline = True
        Me.tcOptions.Name = "tcOptions"
        Me.tcOptions.SelectedIndex = 0
        Me.tcOptions.Size = New System.Drawing.Size(844, 518)
        Me.tcOptions.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.tcOptions.TabIndex = 0
        '
        'tbpWorkstation
        '
        Me.tbpWorkstation.Controls.Add(Me.GroupBox16)
        Me.tbpWorkstation.Controls.Add(Me.GroupBox14)
        Me.tbpWorkstation.Controls.Add(Me.GroupBox2)
        Me.tbpWorkstation.Controls.Add(Me.Label11)
        Me.tbpWorkstation.Controls.Add(Me.GroupBox13)
        Me.tbpWorkstation.Controls.Add(Me.GroupBox8)
        Me.tbpWorkstation.Location = New System.Drawing.Point(134, 4)
        Me.tbpWorkstation.Name = "tbpWorkstation"
        Me.tbpWorkstation.Size = New System.Drawing.Size(706, 510)
        Me.tbpWorkstation.TabIndex = 7
        Me.tbpWorkstation.Text = "Workstation"
        Me.tbpWorkstation.UseVisualStyleBackColor = True
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.nudAutoSyncFilesTabFrequency)
        Me.GroupBox16.Controls.Add(Me.chkAutoSyncFilesTab)
        Me.GroupBox16.Controls.Add(Me.Label44)
        Me.GroupBox16.Controls.Add(Me.Label45)
        Me.GroupBox16.Location = New System.Drawing.Point(296, 126)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(345, 89)
        Me.GroupBox16.TabIndex = 7
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Files Tab Auto-Sync"
        '
        'nudAutoSyncFilesTabFrequency
        '
        Me.nudAutoSyncFilesTabFrequency.Increment = New Decimal(New Integer() {30, 0, 0, 0})
        Me.nudAutoSyncFilesTabFrequency.Location = New System.Drawing.Point(182, 63)
        Me.nudAutoSyncFilesTabFrequency.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.nudAutoSyncFilesTabFrequency.Name = "nudAutoSyncFilesTabFrequency"
        Me.nudAutoSyncFilesTabFrequency.Size = New System.Drawing.Size(49, 20)
        Me.nudAutoSyncFilesTabFrequency.TabIndex = 8
        '
        'chkAutoSyncFilesTab
        '
        Me.chkAutoSyncFilesTab.Location = New System.Drawing.Point(15, 22)
        Me.chkAutoSyncFilesTab.Name = "chkAutoSyncFilesTab"
        Me.chkAutoSyncFilesTab.Size = New System.Drawing.Size(315, 30)
        Me.chkAutoSyncFilesTab.TabIndex = 10
        Me.chkAutoSyncFilesTab.Text = "Auto-Sync files on Files Tab when folder selected " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(high speed connectio" &
    "n recommended)"
        Me.chkAutoSyncFilesTab.UseVisualStyleBackColor = True
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(237, 65)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(47, 13)
        Me.Label44.TabIndex = 9
        Me.Label44.Text = "seconds"
        '
        'Label45
        '
        Me.Label45.Location = New System.Drawing.Point(34, 65)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(142, 13)
        Me.Label45.TabIndex = 7
        Me.Label45.Text = "Auto-refresh Files Tab every"
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.btnClipboardApply)
        Me.GroupBox14.Controls.Add(Me.Label41)
        Me.GroupBox14.Controls.Add(Me.cbxClipboardDriveLetters)
        Me.GroupBox14.Controls.Add(Me.Label40)
        Me.GroupBox14.Location = New System.Drawing.Point(13, 221)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(628, 101)
        Me.GroupBox14.TabIndex = 6
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Studio Clipboard Folder"
        '
        'btnClipboardApply
        '
        Me.btnClipboardApply.Location = New System.Drawing.Point(368, 69)
        Me.btnClipboardApply.Name = "btnClipboardApply"
        Me.btnClipboardApply.Size = New System.Drawing.Size(75, 23)
        Me.btnClipboardApply.TabIndex = 7
        Me.btnClipboardApply.Text = "Apply"
        Me.btnClipboardApply.UseVisualStyleBackColor = True
        '
        'Label41
        '
        Me.Label41.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label41.Location = New System.Drawing.Point(12, 22)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(607, 45)
        Me.Label41.TabIndex = 8
        Me.Label41.Text = resources.GetString("Label41.Text")
        '
        'cbxClipboardDriveLetters
        '
        Me.cbxClipboardDriveLetters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxClipboardDriveLetters.FormattingEnabled = True
        Me.cbxClipboardDriveLetters.Location = New System.Drawing.Point(320, 70)
        Me.cbxClipboardDriveLetters.Name = "cbxClipboardDriveLetters"
        Me.cbxClipboardDriveLetters.Size = New System.Drawing.Size(42, 21)
        Me.cbxClipboardDriveLetters.TabIndex = 6
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(92, 73)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(222, 13)
        Me.Label40.TabIndex = 5
        Me.Label40.Text = "Map Clipboard Folder to Drive Letter:"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkTitleBarJobQuoteNumberFirst)
        Me.GroupBox2.Controls.Add(Me.chkHideTreeToolTips)
        Me.GroupBox2.Location = New System.Drawing.Point(296, 43)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(345, 77)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Display Options"
        '
        'chkTitleBarJobQuoteNumberFirst
        '
        Me.chkTitleBarJobQuoteNumberFirst.AutoSize = True
        Me.chkTitleBarJobQuoteNumberFirst.Location = New System.Drawing.Point(15, 51)
        Me.chkTitleBarJobQuoteNumberFirst.Name = "chkTitleBarJobQuoteNumberFirst"
        Me.chkTitleBarJobQuoteNumberFirst.Size = New System.Drawing.Size(315, 17)
        Me.chkTitleBarJobQuoteNumberFirst.TabIndex = 1
        Me.chkTitleBarJobQuoteNumberFirst.Text = "In Title Bar, show Job/Quote Number BEFORE Project Name"
        Me.chkTitleBarJobQuoteNumberFirst.UseVisualStyleBackColor = True
        '
        'chkHideTreeToolTips
        '
        Me.chkHideTreeToolTips.AutoSize = True
        Me.chkHideTreeToolTips.Location = New System.Drawing.Point(15, 28)
        Me.chkHideTreeToolTips.Name = "chkHideTreeToolTips"
        Me.chkHideTreeToolTips.Size = New System.Drawing.Size(242, 17)
        Me.chkHideTreeToolTips.TabIndex = 0
        Me.chkHideTreeToolTips.Text = "Don't show descriptions as popup text in trees"
        Me.chkHideTreeToolTips.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(10, 10)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(160, 17)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Workstation Options "
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.Label29)
        Me.GroupBox13.Controls.Add(Me.nudAutosave)
        Me.GroupBox13.Controls.Add(Me.Label28)
        Me.GroupBox13.Location = New System.Drawing.Point(13, 143)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(277, 72)
        Me.GroupBox13.TabIndex = 3
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Autosave Options"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(197, 33)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(43, 13)
        Me.Label29.TabIndex = 6
        Me.Label29.Text = "minutes"
        '
        'nudAutosave
        '
        Me.nudAutosave.Location = New System.Drawing.Point(154, 31)
        Me.nudAutosave.Name = "nudAutosave"
        Me.nudAutosave.Size = New System.Drawing.Size(37, 20)
        Me.nudAutosave.TabIndex = 5
        Me.nudAutosave.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(12, 33)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(136, 13)
        Me.Label28.TabIndex = 4
        Me.Label28.Text = "Autosave Frequency:"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.nudMruProjectCount)
        Me.GroupBox8.Controls.Add(Me.chkShowOpenProjectOnStartup)
        Me.GroupBox8.Controls.Add(Me.Label43)
        Me.GroupBox8.Location = New System.Drawing.Point(13, 43)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(277, 94)
        Me.GroupBox8.TabIndex = 1
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Open Project Options"
        '
        'nudMruProjectCount
        '
        Me.nudMruProjectCount.Location = New System.Drawing.Point(225, 53)
        Me.nudMruProjectCount.Name = "nudMruProjectCount"
        Me.nudMruProjectCount.Size = New System.Drawing.Size(37, 20)
        Me.nudMruProjectCount.TabIndex = 8
        Me.nudMruProjectCount.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'chkShowOpenProjectOnStartup
        '
        Me.chkShowOpenProjectOnStartup.AutoSize = True
        Me.chkShowOpenProjectOnStartup.Checked = True
        Me.chkShowOpenProjectOnStartup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowOpenProjectOnStartup.Location = New System.Drawing.Point(15, 28)
        Me.chkShowOpenProjectOnStartup.Name = "chkShowOpenProjectOnStartup"
        Me.chkShowOpenProjectOnStartup.Size = New System.Drawing.Size(203, 17)
        Me.chkShowOpenProjectOnStartup.TabIndex = 0
        Me.chkShowOpenProjectOnStartup.Text = "Show Open Project Dialog on Startup"
        Me.chkShowOpenProjectOnStartup.UseVisualStyleBackColor = True
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(12, 55)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(207, 13)
        Me.Label43.TabIndex = 7
        Me.Label43.Text = "Recent Projects to Show on File menu:"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'tbpLocalFiles
        '
        Me.tbpLocalFiles.Controls.Add(Me.lblApplicationDataFolder)
        Me.tbpLocalFiles.Controls.Add(Me.Label54)
        Me.tbpLocalFiles.Controls.Add(Me.Label49)
        Me.tbpLocalFiles.Controls.Add(Me.Label48)
        Me.tbpLocalFiles.Controls.Add(Me.btnDownloadOptions)
        Me.tbpLocalFiles.Controls.Add(Me.Label39)
        Me.tbpLocalFiles.Controls.Add(Me.Label15)
        Me.tbpLocalFiles.Controls.Add(Me.Label10)
        Me.tbpLocalFiles.Controls.Add(Me.grpLocalFileUsageAlert)
        Me.tbpLocalFiles.Controls.Add(Me.btnMoveLocalFilesFolder)
        Me.tbpLocalFiles.Controls.Add(Me.Label2)
        Me.tbpLocalFiles.Controls.Add(Me.txtLocalProjectPath)
        Me.tbpLocalFiles.Controls.Add(Me.Label1)
        Me.tbpLocalFiles.Location = New System.Drawing.Point(134, 4)
        Me.tbpLocalFiles.Name = "tbpLocalFiles"
        Me.tbpLocalFiles.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpLocalFiles.Size = New System.Drawing.Size(706, 510)
        Me.tbpLocalFiles.TabIndex = 0
        Me.tbpLocalFiles.Text = "Local Files"
        Me.tbpLocalFiles.UseVisualStyleBackColor = True
        '
        'lblApplicationDataFolder
        '
        Me.lblApplicationDataFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblApplicationDataFolder.AutoSize = True
        Me.lblApplicationDataFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblApplicationDataFolder.ForeColor = System.Drawing.Color.Blue
        Me.lblApplicationDataFolder.Location = New System.Drawing.Point(308, 381)
        Me.lblApplicationDataFolder.Name = "lblApplicationDataFolder"
        Me.lblApplicationDataFolder.Size = New System.Drawing.Size(152, 13)
        Me.lblApplicationDataFolder.TabIndex = 40
        Me.lblApplicationDataFolder.Text = "Open [Application Data] Folder"
        '
        'Label54
        '
        Me.Label54.Location = New System.Drawing.Point(13, 353)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(662, 28)
        Me.Label54.TabIndex = 39
        Me.Label54.Text = "There are a number of folders where you can put customized resources, such as Tem" &
    "plates, Reports and Designer Stenicls.  They are stored on your local machine in " &
    "your Application Data folder."
        '
        'Label49
        '
        Me.Label49.Location = New System.Drawing.Point(13, 448)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(662, 24)
        Me.Label49.TabIndex = 38
        Me.Label49.Text = "You can control which files are automatically downloaded and updated automaticall" &
    "y.  Go to Tools-->Check for Updates for more details."
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.Location = New System.Drawing.Point(10, 419)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(187, 16)
        Me.Label48.TabIndex = 37
        Me.Label48.Text = "Downloadable Resources"
        '
        'btnDownloadOptions
        '
        Me.btnDownloadOptions.Location = New System.Drawing.Point(16, 475)
        Me.btnDownloadOptions.Name = "btnDownloadOptions"
        Me.btnDownloadOptions.Size = New System.Drawing.Size(128, 23)
        Me.btnDownloadOptions.TabIndex = 36
        Me.btnDownloadOptions.Text = "Download Options..."
        Me.btnDownloadOptions.UseVisualStyleBackColor = True
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(10, 327)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(123, 16)
        Me.Label39.TabIndex = 7
        Me.Label39.Text = "Application Data"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(10, 10)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(84, 16)
        Me.Label15.TabIndex = 6
        Me.Label15.Text = "Local Files"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(19, 158)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(648, 24)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "Certain other data files (such as PDF Files and System Library Files) are also sto" &
    "red in this folder." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'grpLocalFileUsageAlert
        '
        Me.grpLocalFileUsageAlert.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpLocalFileUsageAlert.Controls.Add(Me.Label7)
        Me.grpLocalFileUsageAlert.Controls.Add(Me.nudLocalFileAlertGb)
        Me.grpLocalFileUsageAlert.Controls.Add(Me.Label6)
        Me.grpLocalFileUsageAlert.Controls.Add(Me.lblQuota)
        Me.grpLocalFileUsageAlert.Controls.Add(Me.Label4)
        Me.grpLocalFileUsageAlert.Controls.Add(Me.txtSpaceOnDrive)
        Me.grpLocalFileUsageAlert.Controls.Add(Me.lblSpaceOnDrive)
        Me.grpLocalFileUsageAlert.Location = New System.Drawing.Point(10, 185)
        Me.grpLocalFileUsageAlert.Name = "grpLocalFileUsageAlert"
        Me.grpLocalFileUsageAlert.Size = New System.Drawing.Size(690, 126)
        Me.grpLocalFileUsageAlert.TabIndex = 4
        Me.grpLocalFileUsageAlert.TabStop = False
        Me.grpLocalFileUsageAlert.Text = "Local File Size Quota"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(321, 95)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(22, 13)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "GB"
        '
        'nudLocalFileAlertGb
        '
        Me.nudLocalFileAlertGb.DecimalPlaces = 1
        Me.nudLocalFileAlertGb.Location = New System.Drawing.Point(266, 93)
        Me.nudLocalFileAlertGb.Name = "nudLocalFileAlertGb"
        Me.nudLocalFileAlertGb.Size = New System.Drawing.Size(49, 20)
        Me.nudLocalFileAlertGb.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(321, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(22, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "GB"
        '
        'lblQuota
        '
        Me.lblQuota.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblQuota.Location = New System.Drawing.Point(6, 25)
        Me.lblQuota.Name = "lblQuota"
        Me.lblQuota.Size = New System.Drawing.Size(678, 33)
        Me.lblQuota.TabIndex = 4
        Me.lblQuota.Text = "% can alert you when your local files are nearing a pre-set limit.  Setting this v" &
    "alue will NOT reserve the space or otherwise prevent you from using this hard dr" &
    "ive space for other applications." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(115, 95)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(145, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Quota for Local Files:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtSpaceOnDrive
        '
        Me.txtSpaceOnDrive.Location = New System.Drawing.Point(266, 61)
        Me.txtSpaceOnDrive.Name = "txtSpaceOnDrive"
        Me.txtSpaceOnDrive.ReadOnly = True
        Me.txtSpaceOnDrive.Size = New System.Drawing.Size(49, 20)
        Me.txtSpaceOnDrive.TabIndex = 2
        '
        'lblSpaceOnDrive
        '
        Me.lblSpaceOnDrive.Location = New System.Drawing.Point(47, 64)
        Me.lblSpaceOnDrive.Name = "lblSpaceOnDrive"
        Me.lblSpaceOnDrive.Size = New System.Drawing.Size(213, 13)
        Me.lblSpaceOnDrive.TabIndex = 1
        Me.lblSpaceOnDrive.Text = "Current space available on C:\ Drive:"
        Me.lblSpaceOnDrive.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnMoveLocalFilesFolder
        '
        Me.btnMoveLocalFilesFolder.Location = New System.Drawing.Point(125, 115)
        Me.btnMoveLocalFilesFolder.Name = "btnMoveLocalFilesFolder"
        Me.btnMoveLocalFilesFolder.Size = New System.Drawing.Size(186, 23)
        Me.btnMoveLocalFilesFolder.TabIndex = 3
        Me.btnMoveLocalFilesFolder.Text = "Change/Move Local Files Folder"
        Me.btnMoveLocalFilesFolder.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(13, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(665, 33)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "When you are editing files on your computer, or if you need to work with files whe" &
    "n you are not connected to the network, copies of the files are stored on your c" &
    "omputer in your Local Files Folder." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'txtLocalProjectPath
        '
        Me.txtLocalProjectPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLocalProjectPath.Location = New System.Drawing.Point(125, 89)
        Me.txtLocalProjectPath.Name = "txtLocalProjectPath"
        Me.txtLocalProjectPath.ReadOnly = True
        Me.txtLocalProjectPath.Size = New System.Drawing.Size(545, 20)
        Me.txtLocalProjectPath.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 92)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Local Files Folder:"
        '
        'tbpServer
        '
        Me.tbpServer.Controls.Add(Me.GroupBox18)
        Me.tbpServer.Controls.Add(Me.grpProxySettings)
        Me.tbpServer.Controls.Add(Me.GroupBox17)
        Me.tbpServer.Controls.Add(Me.GroupBox15)
        Me.tbpServer.Controls.Add(Me.Label17)
        Me.tbpServer.Location = New System.Drawing.Point(134, 4)
        Me.tbpServer.Name = "tbpServer"
        Me.tbpServer.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpServer.Size = New System.Drawing.Size(706, 510)
        Me.tbpServer.TabIndex = 1
        Me.tbpServer.Text = "Server Settings"
        Me.tbpServer.UseVisualStyleBackColor = True
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.chkPromptForUserLogin)
        Me.GroupBox18.Location = New System.Drawing.Point(13, 289)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(345, 52)
        Me.GroupBox18.TabIndex = 14
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "Login Options"
        '
        'chkPromptForUserLogin
        '
        Me.chkPromptForUserLogin.AutoSize = True
        Me.chkPromptForUserLogin.Location = New System.Drawing.Point(15, 23)
        Me.chkPromptForUserLogin.Name = "chkPromptForUserLogin"
        Me.chkPromptForUserLogin.Size = New System.Drawing.Size(128, 17)
        Me.chkPromptForUserLogin.TabIndex = 5
        Me.chkPromptForUserLogin.Text = "Prompt for User Login"
        Me.chkPromptForUserLogin.UseVisualStyleBackColor = True
        '
        'grpProxySettings
        '
        Me.grpProxySettings.Controls.Add(Me.nudProxyPort)
        Me.grpProxySettings.Controls.Add(Me.chkEnableProxy)
        Me.grpProxySettings.Controls.Add(Me.txtProxyHost)
        Me.grpProxySettings.Controls.Add(Me.lblProxyPort)
        Me.grpProxySettings.Controls.Add(Me.lblProxyAddress)
        Me.grpProxySettings.Location = New System.Drawing.Point(13, 205)
        Me.grpProxySettings.Name = "grpProxySettings"
        Me.grpProxySettings.Size = New System.Drawing.Size(345, 78)
        Me.grpProxySettings.TabIndex = 13
        Me.grpProxySettings.TabStop = False
        Me.grpProxySettings.Text = "Proxy Server Settings"
        '
        'nudProxyPort
        '
        Me.nudProxyPort.Location = New System.Drawing.Point(272, 46)
        Me.nudProxyPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.nudProxyPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudProxyPort.Name = "nudProxyPort"
        Me.nudProxyPort.Size = New System.Drawing.Size(64, 20)
        Me.nudProxyPort.TabIndex = 8
        Me.nudProxyPort.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkEnableProxy
        '
        Me.chkEnableProxy.AutoSize = True
        Me.chkEnableProxy.Location = New System.Drawing.Point(15, 23)
        Me.chkEnableProxy.Name = "chkEnableProxy"
        Me.chkEnableProxy.Size = New System.Drawing.Size(122, 17)
        Me.chkEnableProxy.TabIndex = 4
        Me.chkEnableProxy.Text = "Enable Proxy Server"
        Me.chkEnableProxy.UseVisualStyleBackColor = True
        '
        'txtProxyHost
        '
        Me.txtProxyHost.Location = New System.Drawing.Point(66, 46)
        Me.txtProxyHost.Name = "txtProxyHost"
        Me.txtProxyHost.Size = New System.Drawing.Size(165, 20)
        Me.txtProxyHost.TabIndex = 2
        '
        'lblProxyPort
        '
        Me.lblProxyPort.AutoSize = True
        Me.lblProxyPort.Location = New System.Drawing.Point(237, 49)
        Me.lblProxyPort.Name = "lblProxyPort"
        Me.lblProxyPort.Size = New System.Drawing.Size(29, 13)
        Me.lblProxyPort.TabIndex = 1
        Me.lblProxyPort.Text = "Port:"
        '
        'lblProxyAddress
        '
        Me.lblProxyAddress.AutoSize = True
        Me.lblProxyAddress.Location = New System.Drawing.Point(12, 49)
        Me.lblProxyAddress.Name = "lblProxyAddress"
        Me.lblProxyAddress.Size = New System.Drawing.Size(48, 13)
        Me.lblProxyAddress.TabIndex = 0
        Me.lblProxyAddress.Text = "Address:"
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.txtServerFilePath)
        Me.GroupBox17.Controls.Add(Me.Label3)
        Me.GroupBox17.Controls.Add(Me.txtSqlServer)
        Me.GroupBox17.Controls.Add(Me.Label18)
        Me.GroupBox17.Controls.Add(Me.Label8)
        Me.GroupBox17.Controls.Add(Me.btnTestSqlConnection)
        Me.GroupBox17.Controls.Add(Me.lblDatabaseVersion)
        Me.GroupBox17.Location = New System.Drawing.Point(13, 43)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(670, 156)
        Me.GroupBox17.TabIndex = 12
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "Server Configuration"
        '
        'txtServerFilePath
        '
        Me.txtServerFilePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtServerFilePath.Location = New System.Drawing.Point(102, 71)
        Me.txtServerFilePath.Name = "txtServerFilePath"
        Me.txtServerFilePath.ReadOnly = True
        Me.txtServerFilePath.Size = New System.Drawing.Size(553, 20)
        Me.txtServerFilePath.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 74)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(85, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "File Server Path:"
        '
        'txtSqlServer
        '
        Me.txtSqlServer.Location = New System.Drawing.Point(102, 97)
        Me.txtSqlServer.Name = "txtSqlServer"
        Me.txtSqlServer.ReadOnly = True
        Me.txtSqlServer.Size = New System.Drawing.Size(192, 20)
        Me.txtSqlServer.TabIndex = 3
        '
        'Label18
        '
        Me.Label18.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label18.Location = New System.Drawing.Point(13, 25)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(642, 33)
        Me.Label18.TabIndex = 8
        Me.Label18.Text = resources.GetString("Label18.Text")
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(31, 100)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "SQL Server:"
        '
        'btnTestSqlConnection
        '
        Me.btnTestSqlConnection.Location = New System.Drawing.Point(102, 123)
        Me.btnTestSqlConnection.Name = "btnTestSqlConnection"
        Me.btnTestSqlConnection.Size = New System.Drawing.Size(116, 23)
        Me.btnTestSqlConnection.TabIndex = 4
        Me.btnTestSqlConnection.Text = "Test Connection"
        Me.btnTestSqlConnection.UseVisualStyleBackColor = True
        '
        'lblDatabaseVersion
        '
        Me.lblDatabaseVersion.AutoSize = True
        Me.lblDatabaseVersion.Location = New System.Drawing.Point(300, 100)
        Me.lblDatabaseVersion.Name = "lblDatabaseVersion"
        Me.lblDatabaseVersion.Size = New System.Drawing.Size(94, 13)
        Me.lblDatabaseVersion.TabIndex = 5
        Me.lblDatabaseVersion.Text = "Database Version:"
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.btnCopyLocalFilesToServer)
        Me.GroupBox15.Controls.Add(Me.btnRecoverFileInfo2)
        Me.GroupBox15.Controls.Add(Me.Label42)
        Me.GroupBox15.Controls.Add(Me.pbStatusCollectServerFiles)
        Me.GroupBox15.Controls.Add(Me.btnRecoverFileInfo)
        Me.GroupBox15.Location = New System.Drawing.Point(13, 347)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(670, 117)
        Me.GroupBox15.TabIndex = 10
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Emergency Server Recovery Tool"
        '
        'btnRecoverFileInfo2
        '
        Me.btnRecoverFileInfo2.Location = New System.Drawing.Point(16, 60)
        Me.btnRecoverFileInfo2.Name = "btnRecoverFileInfo2"
        Me.btnRecoverFileInfo2.Size = New System.Drawing.Size(193, 23)
        Me.btnRecoverFileInfo2.TabIndex = 12
        Me.btnRecoverFileInfo2.Text = "Collect Local Server File Data 2"
        Me.btnRecoverFileInfo2.UseVisualStyleBackColor = True
        '
        'Label42
        '
        Me.Label42.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label42.Location = New System.Drawing.Point(13, 24)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(651, 33)
        Me.Label42.TabIndex = 11
        Me.Label42.Text = resources.GetString("Label42.Text")
        '
        'pbStatusCollectServerFiles
        '
        Me.pbStatusCollectServerFiles.Location = New System.Drawing.Point(16, 89)
        Me.pbStatusCollectServerFiles.Name = "pbStatusCollectServerFiles"
        Me.pbStatusCollectServerFiles.Size = New System.Drawing.Size(639, 14)
        Me.pbStatusCollectServerFiles.TabIndex = 10
        '
        'btnRecoverFileInfo
        '
        Me.btnRecoverFileInfo.Location = New System.Drawing.Point(16, 60)
        Me.btnRecoverFileInfo.Name = "btnRecoverFileInfo"
        Me.btnRecoverFileInfo.Size = New System.Drawing.Size(193, 23)
        Me.btnRecoverFileInfo.TabIndex = 9
        Me.btnRecoverFileInfo.Text = "Collect Local Server File Data"
        Me.btnRecoverFileInfo.UseVisualStyleBackColor = True
        Me.btnRecoverFileInfo.Visible = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(10, 10)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(114, 16)
        Me.Label17.TabIndex = 7
        Me.Label17.Text = "Server Settings"
        '
        'tbpConnectivity
        '
        Me.tbpConnectivity.Controls.Add(Me.GroupBox19)
        Me.tbpConnectivity.Controls.Add(Me.GroupBox9)
        Me.tbpConnectivity.Controls.Add(Me.lblConnectivityTitle)
        Me.tbpConnectivity.Location = New System.Drawing.Point(134, 4)
        Me.tbpConnectivity.Name = "tbpConnectivity"
        Me.tbpConnectivity.Size = New System.Drawing.Size(706, 510)
        Me.tbpConnectivity.TabIndex = 12
        Me.tbpConnectivity.Text = "Connectivity"
        Me.tbpConnectivity.UseVisualStyleBackColor = True
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.lblHighSpeedConnection)
        Me.GroupBox19.Controls.Add(Me.Label47)
        Me.GroupBox19.Controls.Add(Me.Label46)
        Me.GroupBox19.Controls.Add(Me.nudMinimumNetworkSpeedForHighInK)
        Me.GroupBox19.Location = New System.Drawing.Point(13, 250)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(628, 100)
        Me.GroupBox19.TabIndex = 7
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "High Speed Connection"
        '
        'lblHighSpeedConnection
        '
        Me.lblHighSpeedConnection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHighSpeedConnection.Location = New System.Drawing.Point(12, 21)
        Me.lblHighSpeedConnection.Name = "lblHighSpeedConnection"
        Me.lblHighSpeedConnection.Size = New System.Drawing.Size(610, 35)
        Me.lblHighSpeedConnection.TabIndex = 12
        Me.lblHighSpeedConnection.Text = "If the connection isn't fast enough to be considered 'High Speed', % may treat it" &
    " as disconnected to avoid downloading larger files.  You can adjust this to use " &
    "lower speed connections anyway."
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(472, 63)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(31, 13)
        Me.Label47.TabIndex = 14
        Me.Label47.Text = "Kbps"
        '
        'Label46
        '
        Me.Label46.Location = New System.Drawing.Point(15, 63)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(381, 13)
        Me.Label46.TabIndex = 13
        Me.Label46.Text = "Minimum connection speed needed to be considered High Speed:"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'nudMinimumNetworkSpeedForHighInK
        '
        Me.nudMinimumNetworkSpeedForHighInK.Increment = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMinimumNetworkSpeedForHighInK.Location = New System.Drawing.Point(402, 61)
        Me.nudMinimumNetworkSpeedForHighInK.Maximum = New Decimal(New Integer() {10000000, 0, 0, 0})
        Me.nudMinimumNetworkSpeedForHighInK.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudMinimumNetworkSpeedForHighInK.Name = "nudMinimumNetworkSpeedForHighInK"
        Me.nudMinimumNetworkSpeedForHighInK.Size = New System.Drawing.Size(64, 20)
        Me.nudMinimumNetworkSpeedForHighInK.TabIndex = 12
        Me.nudMinimumNetworkSpeedForHighInK.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.nudProjectUploadTimeoutSeconds)
        Me.GroupBox9.Controls.Add(Me.chkCustomProjectUploadTimeout)
        Me.GroupBox9.Controls.Add(Me.btnCheckConnectivity)
        Me.GroupBox9.Controls.Add(Me.nudPmServerTimeoutSeconds)
        Me.GroupBox9.Controls.Add(Me.nudSqlServerTimeoutSeconds)
        Me.GroupBox9.Controls.Add(Me.nudFileServerTimeoutSeconds)
        Me.GroupBox9.Controls.Add(Me.chkCustomPmServerTimeout)
        Me.GroupBox9.Controls.Add(Me.chkCustomSqlServerTimeout)
        Me.GroupBox9.Controls.Add(Me.lblConnectivity)
        Me.GroupBox9.Controls.Add(Me.chkCustomFileServerTimeout)
        Me.GroupBox9.Location = New System.Drawing.Point(13, 43)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(628, 201)
        Me.GroupBox9.TabIndex = 6
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Optimize Connectivity"
        '
        'nudProjectUploadTimeoutSeconds
        '
        Me.nudProjectUploadTimeoutSeconds.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudProjectUploadTimeoutSeconds.DecimalPlaces = 3
        Me.nudProjectUploadTimeoutSeconds.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.nudProjectUploadTimeoutSeconds.Location = New System.Drawing.Point(298, 139)
        Me.nudProjectUploadTimeoutSeconds.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.nudProjectUploadTimeoutSeconds.Minimum = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.nudProjectUploadTimeoutSeconds.Name = "nudProjectUploadTimeoutSeconds"
        Me.nudProjectUploadTimeoutSeconds.Size = New System.Drawing.Size(64, 20)
        Me.nudProjectUploadTimeoutSeconds.TabIndex = 11
        Me.nudProjectUploadTimeoutSeconds.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'chkCustomProjectUploadTimeout
        '
        Me.chkCustomProjectUploadTimeout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkCustomProjectUploadTimeout.AutoSize = True
        Me.chkCustomProjectUploadTimeout.Location = New System.Drawing.Point(65, 140)
        Me.chkCustomProjectUploadTimeout.Name = "chkCustomProjectUploadTimeout"
        Me.chkCustomProjectUploadTimeout.Size = New System.Drawing.Size(227, 17)
        Me.chkCustomProjectUploadTimeout.TabIndex = 10
        Me.chkCustomProjectUploadTimeout.Text = "Custom Project Upload Timeout (seconds):"
        Me.chkCustomProjectUploadTimeout.UseVisualStyleBackColor = True
        '
        'btnCheckConnectivity
        '
        Me.btnCheckConnectivity.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCheckConnectivity.Location = New System.Drawing.Point(477, 163)
        Me.btnCheckConnectivity.Name = "btnCheckConnectivity"
        Me.btnCheckConnectivity.Size = New System.Drawing.Size(136, 23)
        Me.btnCheckConnectivity.TabIndex = 9
        Me.btnCheckConnectivity.Text = "Check Connectivity..."
        Me.btnCheckConnectivity.UseVisualStyleBackColor = True
        '
        'nudPmServerTimeoutSeconds
        '
        Me.nudPmServerTimeoutSeconds.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudPmServerTimeoutSeconds.DecimalPlaces = 3
        Me.nudPmServerTimeoutSeconds.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.nudPmServerTimeoutSeconds.Location = New System.Drawing.Point(298, 113)
        Me.nudPmServerTimeoutSeconds.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.nudPmServerTimeoutSeconds.Minimum = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.nudPmServerTimeoutSeconds.Name = "nudPmServerTimeoutSeconds"
        Me.nudPmServerTimeoutSeconds.Size = New System.Drawing.Size(64, 20)
        Me.nudPmServerTimeoutSeconds.TabIndex = 7
        Me.nudPmServerTimeoutSeconds.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'nudSqlServerTimeoutSeconds
        '
        Me.nudSqlServerTimeoutSeconds.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudSqlServerTimeoutSeconds.DecimalPlaces = 3
        Me.nudSqlServerTimeoutSeconds.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.nudSqlServerTimeoutSeconds.Location = New System.Drawing.Point(298, 87)
        Me.nudSqlServerTimeoutSeconds.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.nudSqlServerTimeoutSeconds.Minimum = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.nudSqlServerTimeoutSeconds.Name = "nudSqlServerTimeoutSeconds"
        Me.nudSqlServerTimeoutSeconds.Size = New System.Drawing.Size(64, 20)
        Me.nudSqlServerTimeoutSeconds.TabIndex = 5
        Me.nudSqlServerTimeoutSeconds.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'nudFileServerTimeoutSeconds
        '
        Me.nudFileServerTimeoutSeconds.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudFileServerTimeoutSeconds.DecimalPlaces = 3
        Me.nudFileServerTimeoutSeconds.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.nudFileServerTimeoutSeconds.Location = New System.Drawing.Point(298, 61)
        Me.nudFileServerTimeoutSeconds.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.nudFileServerTimeoutSeconds.Minimum = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.nudFileServerTimeoutSeconds.Name = "nudFileServerTimeoutSeconds"
        Me.nudFileServerTimeoutSeconds.Size = New System.Drawing.Size(64, 20)
        Me.nudFileServerTimeoutSeconds.TabIndex = 3
        Me.nudFileServerTimeoutSeconds.Value = New Decimal(New Integer() {75, 0, 0, 131072})
        '
        'chkCustomPmServerTimeout
        '
        Me.chkCustomPmServerTimeout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkCustomPmServerTimeout.AutoSize = True
        Me.chkCustomPmServerTimeout.Location = New System.Drawing.Point(51, 114)
        Me.chkCustomPmServerTimeout.Name = "chkCustomPmServerTimeout"
        Me.chkCustomPmServerTimeout.Size = New System.Drawing.Size(241, 17)
        Me.chkCustomPmServerTimeout.TabIndex = 6
        Me.chkCustomPmServerTimeout.Text = "Custom Aldenor Server Timeout (seconds):"
        Me.chkCustomPmServerTimeout.UseVisualStyleBackColor = True
        '
        'chkCustomSqlServerTimeout
        '
        Me.chkCustomSqlServerTimeout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkCustomSqlServerTimeout.AutoSize = True
        Me.chkCustomSqlServerTimeout.Location = New System.Drawing.Point(80, 88)
        Me.chkCustomSqlServerTimeout.Name = "chkCustomSqlServerTimeout"
        Me.chkCustomSqlServerTimeout.Size = New System.Drawing.Size(212, 17)
        Me.chkCustomSqlServerTimeout.TabIndex = 4
        Me.chkCustomSqlServerTimeout.Text = "Custom SQL Server Timeout (seconds):"
        Me.chkCustomSqlServerTimeout.UseVisualStyleBackColor = True
        '
        'lblConnectivity
        '
        Me.lblConnectivity.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblConnectivity.Location = New System.Drawing.Point(12, 21)
        Me.lblConnectivity.Name = "lblConnectivity"
        Me.lblConnectivity.Size = New System.Drawing.Size(610, 35)
        Me.lblConnectivity.TabIndex = 3
        Me.lblConnectivity.Text = "If, when using a slower connection, you find that % often opens in Disconnected M" &
    "ode or generates other error messages relating to 'timeouts', try specifying or " &
    "increasing these values."
        '
        'chkCustomFileServerTimeout
        '
        Me.chkCustomFileServerTimeout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkCustomFileServerTimeout.AutoSize = True
        Me.chkCustomFileServerTimeout.Location = New System.Drawing.Point(85, 62)
        Me.chkCustomFileServerTimeout.Name = "chkCustomFileServerTimeout"
        Me.chkCustomFileServerTimeout.Size = New System.Drawing.Size(207, 17)
        Me.chkCustomFileServerTimeout.TabIndex = 0
        Me.chkCustomFileServerTimeout.Text = "Custom File Server Timeout (seconds):"
        Me.chkCustomFileServerTimeout.UseVisualStyleBackColor = True
        '
        'lblConnectivityTitle
        '
        Me.lblConnectivityTitle.AutoSize = True
        Me.lblConnectivityTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblConnectivityTitle.Location = New System.Drawing.Point(10, 10)
        Me.lblConnectivityTitle.Name = "lblConnectivityTitle"
        Me.lblConnectivityTitle.Size = New System.Drawing.Size(96, 17)
        Me.lblConnectivityTitle.TabIndex = 5
        Me.lblConnectivityTitle.Text = "Connectivity"
        '
        'tbpPartsDatabase
        '
        Me.tbpPartsDatabase.Controls.Add(Me.GroupBox11)
        Me.tbpPartsDatabase.Controls.Add(Me.lblStudioDatabase)
        Me.tbpPartsDatabase.Controls.Add(Me.Label30)
        Me.tbpPartsDatabase.Controls.Add(Me.GroupBox12)
        Me.tbpPartsDatabase.Controls.Add(Me.grpPartsDatabaseDeveloper)
        Me.tbpPartsDatabase.Location = New System.Drawing.Point(134, 4)
        Me.tbpPartsDatabase.Name = "tbpPartsDatabase"
        Me.tbpPartsDatabase.Size = New System.Drawing.Size(706, 510)
        Me.tbpPartsDatabase.TabIndex = 3
        Me.tbpPartsDatabase.Text = "Parts Database"
        Me.tbpPartsDatabase.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.chkPzBrowserShowSeRating)
        Me.GroupBox11.Location = New System.Drawing.Point(195, 118)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(209, 82)
        Me.GroupBox11.TabIndex = 9
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Display Options"
        '
        'chkPzBrowserShowSeRating
        '
        Me.chkPzBrowserShowSeRating.AutoSize = True
        Me.chkPzBrowserShowSeRating.Location = New System.Drawing.Point(11, 25)
        Me.chkPzBrowserShowSeRating.Name = "chkPzBrowserShowSeRating"
        Me.chkPzBrowserShowSeRating.Size = New System.Drawing.Size(181, 17)
        Me.chkPzBrowserShowSeRating.TabIndex = 2
        Me.chkPzBrowserShowSeRating.Text = "Show Schneider Electric Ratings"
        '
        'lblStudioDatabase
        '
        Me.lblStudioDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStudioDatabase.Location = New System.Drawing.Point(13, 43)
        Me.lblStudioDatabase.Name = "lblStudioDatabase"
        Me.lblStudioDatabase.Size = New System.Drawing.Size(678, 62)
        Me.lblStudioDatabase.TabIndex = 0
        Me.lblStudioDatabase.Text = resources.GetString("lblStudioDatabase.Text")
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(10, 10)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(116, 16)
        Me.Label30.TabIndex = 8
        Me.Label30.Text = "Parts Database"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.chkTestedParts)
        Me.GroupBox12.Controls.Add(Me.chkTopParts)
        Me.GroupBox12.Location = New System.Drawing.Point(13, 118)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(176, 82)
        Me.GroupBox12.TabIndex = 4
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Defaults for Searching Parts"
        '
        'chkTestedParts
        '
        Me.chkTestedParts.AutoSize = True
        Me.chkTestedParts.Location = New System.Drawing.Point(11, 48)
        Me.chkTestedParts.Name = "chkTestedParts"
        Me.chkTestedParts.Size = New System.Drawing.Size(140, 17)
        Me.chkTestedParts.TabIndex = 1
        Me.chkTestedParts.Text = "Show Only Tested Parts"
        '
        'chkTopParts
        '
        Me.chkTopParts.AutoSize = True
        Me.chkTopParts.Location = New System.Drawing.Point(11, 25)
        Me.chkTopParts.Name = "chkTopParts"
        Me.chkTopParts.Size = New System.Drawing.Size(126, 17)
        Me.chkTopParts.TabIndex = 0
        Me.chkTopParts.Text = "Show Only Top Parts"
        '
        'grpPartsDatabaseDeveloper
        '
        Me.grpPartsDatabaseDeveloper.Controls.Add(Me.optPartsDatabaseUseCache)
        Me.grpPartsDatabaseDeveloper.Controls.Add(Me.optPartsDatabaseUseServer)
        Me.grpPartsDatabaseDeveloper.Location = New System.Drawing.Point(13, 206)
        Me.grpPartsDatabaseDeveloper.Name = "grpPartsDatabaseDeveloper"
        Me.grpPartsDatabaseDeveloper.Size = New System.Drawing.Size(284, 56)
        Me.grpPartsDatabaseDeveloper.TabIndex = 1
        Me.grpPartsDatabaseDeveloper.TabStop = False
        Me.grpPartsDatabaseDeveloper.Text = "Developer"
        '
        'optPartsDatabaseUseCache
        '
        Me.optPartsDatabaseUseCache.AutoSize = True
        Me.optPartsDatabaseUseCache.Location = New System.Drawing.Point(161, 29)
        Me.optPartsDatabaseUseCache.Name = "optPartsDatabaseUseCache"
        Me.optPartsDatabaseUseCache.Size = New System.Drawing.Size(105, 17)
        Me.optPartsDatabaseUseCache.TabIndex = 1
        Me.optPartsDatabaseUseCache.TabStop = True
        Me.optPartsDatabaseUseCache.Text = "Cache Database"
        Me.optPartsDatabaseUseCache.UseVisualStyleBackColor = True
        '
        'optPartsDatabaseUseServer
        '
        Me.optPartsDatabaseUseServer.AutoSize = True
        Me.optPartsDatabaseUseServer.Checked = True
        Me.optPartsDatabaseUseServer.Location = New System.Drawing.Point(16, 29)
        Me.optPartsDatabaseUseServer.Name = "optPartsDatabaseUseServer"
        Me.optPartsDatabaseUseServer.Size = New System.Drawing.Size(127, 17)
        Me.optPartsDatabaseUseServer.TabIndex = 0
        Me.optPartsDatabaseUseServer.TabStop = True
        Me.optPartsDatabaseUseServer.Text = "Company SQL Server"
        Me.optPartsDatabaseUseServer.UseVisualStyleBackColor = True
        '
        'tbpDesignerSuite
        '
        Me.tbpDesignerSuite.Controls.Add(Me.GroupBox23)
        Me.tbpDesignerSuite.Controls.Add(Me.GroupBox22)
        Me.tbpDesignerSuite.Controls.Add(Me.lblDsTabTitle)
        Me.tbpDesignerSuite.Controls.Add(Me.GroupBox1)
        Me.tbpDesignerSuite.Controls.Add(Me.grpDsTemplateFiles)
        Me.tbpDesignerSuite.Controls.Add(Me.grpDsDiagnostic)
        Me.tbpDesignerSuite.Location = New System.Drawing.Point(134, 4)
        Me.tbpDesignerSuite.Name = "tbpDesignerSuite"
        Me.tbpDesignerSuite.Size = New System.Drawing.Size(706, 510)
        Me.tbpDesignerSuite.TabIndex = 9
        Me.tbpDesignerSuite.Text = "%"
        Me.tbpDesignerSuite.UseVisualStyleBackColor = True
        '
        'GroupBox23
        '
        Me.GroupBox23.Controls.Add(Me.chkDsAutoUpdatesScheduleShapes)
        Me.GroupBox23.Controls.Add(Me.chkDsAutoUpdatesUpgradeShapes)
        Me.GroupBox23.Location = New System.Drawing.Point(392, 388)
        Me.GroupBox23.Name = "GroupBox23"
        Me.GroupBox23.Size = New System.Drawing.Size(297, 61)
        Me.GroupBox23.TabIndex = 37
        Me.GroupBox23.TabStop = False
        Me.GroupBox23.Text = "Offer Updates on Drawing Open"
        '
        'chkDsAutoUpdatesScheduleShapes
        '
        Me.chkDsAutoUpdatesScheduleShapes.AutoSize = True
        Me.chkDsAutoUpdatesScheduleShapes.Location = New System.Drawing.Point(19, 40)
        Me.chkDsAutoUpdatesScheduleShapes.Name = "chkDsAutoUpdatesScheduleShapes"
        Me.chkDsAutoUpdatesScheduleShapes.Size = New System.Drawing.Size(217, 17)
        Me.chkDsAutoUpdatesScheduleShapes.TabIndex = 4
        Me.chkDsAutoUpdatesScheduleShapes.Text = "Update Schedule Shapes with new data"
        Me.chkDsAutoUpdatesScheduleShapes.UseVisualStyleBackColor = True
        '
        'chkDsAutoUpdatesUpgradeShapes
        '
        Me.chkDsAutoUpdatesUpgradeShapes.AutoSize = True
        Me.chkDsAutoUpdatesUpgradeShapes.Location = New System.Drawing.Point(19, 17)
        Me.chkDsAutoUpdatesUpgradeShapes.Name = "chkDsAutoUpdatesUpgradeShapes"
        Me.chkDsAutoUpdatesUpgradeShapes.Size = New System.Drawing.Size(178, 17)
        Me.chkDsAutoUpdatesUpgradeShapes.TabIndex = 3
        Me.chkDsAutoUpdatesUpgradeShapes.Text = "Upgrade Shapes to best version"
        Me.chkDsAutoUpdatesUpgradeShapes.UseVisualStyleBackColor = True
        '
        'GroupBox22
        '
        Me.GroupBox22.Controls.Add(Me.chkDsAutoUpdatesPanels)
        Me.GroupBox22.Controls.Add(Me.chkDsAutoUpdatesAutoInsert)
        Me.GroupBox22.Controls.Add(Me.chkDsAutoUpdatesBomShapes)
        Me.GroupBox22.Location = New System.Drawing.Point(392, 290)
        Me.GroupBox22.Name = "GroupBox22"
        Me.GroupBox22.Size = New System.Drawing.Size(297, 92)
        Me.GroupBox22.TabIndex = 36
        Me.GroupBox22.TabStop = False
        Me.GroupBox22.Text = "Automatic Updates as Shapes are Added and Edited"
        '
        'chkDsAutoUpdatesPanels
        '
        Me.chkDsAutoUpdatesPanels.AutoSize = True
        Me.chkDsAutoUpdatesPanels.Location = New System.Drawing.Point(19, 69)
        Me.chkDsAutoUpdatesPanels.Name = "chkDsAutoUpdatesPanels"
        Me.chkDsAutoUpdatesPanels.Size = New System.Drawing.Size(199, 17)
        Me.chkDsAutoUpdatesPanels.TabIndex = 2
        Me.chkDsAutoUpdatesPanels.Text = "Update Panel Devices in Enclosures"
        Me.chkDsAutoUpdatesPanels.UseVisualStyleBackColor = True
        '
        'chkDsAutoUpdatesAutoInsert
        '
        Me.chkDsAutoUpdatesAutoInsert.AutoSize = True
        Me.chkDsAutoUpdatesAutoInsert.Location = New System.Drawing.Point(19, 46)
        Me.chkDsAutoUpdatesAutoInsert.Name = "chkDsAutoUpdatesAutoInsert"
        Me.chkDsAutoUpdatesAutoInsert.Size = New System.Drawing.Size(188, 17)
        Me.chkDsAutoUpdatesAutoInsert.TabIndex = 1
        Me.chkDsAutoUpdatesAutoInsert.Text = "Auto Insert of Points on Controllers"
        Me.chkDsAutoUpdatesAutoInsert.UseVisualStyleBackColor = True
        '
        'chkDsAutoUpdatesBomShapes
        '
        Me.chkDsAutoUpdatesBomShapes.AutoSize = True
        Me.chkDsAutoUpdatesBomShapes.Location = New System.Drawing.Point(19, 23)
        Me.chkDsAutoUpdatesBomShapes.Name = "chkDsAutoUpdatesBomShapes"
        Me.chkDsAutoUpdatesBomShapes.Size = New System.Drawing.Size(188, 17)
        Me.chkDsAutoUpdatesBomShapes.TabIndex = 0
        Me.chkDsAutoUpdatesBomShapes.Text = "Updating of Bill of Material Shapes"
        Me.chkDsAutoUpdatesBomShapes.UseVisualStyleBackColor = True
        '
        'lblDsTabTitle
        '
        Me.lblDsTabTitle.AutoSize = True
        Me.lblDsTabTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDsTabTitle.Location = New System.Drawing.Point(10, 10)
        Me.lblDsTabTitle.Name = "lblDsTabTitle"
        Me.lblDsTabTitle.Size = New System.Drawing.Size(186, 16)
        Me.lblDsTabTitle.TabIndex = 35
        Me.lblDsTabTitle.Text = "Designer Module Settings"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkDsDontOverrideShapeDescriptions)
        Me.GroupBox1.Controls.Add(Me.chkDsDontLoadEnterpriseShapeMenu)
        Me.GroupBox1.Controls.Add(Me.chkDsDontLoadDefaultShapeMenu)
        Me.GroupBox1.Controls.Add(Me.chkDsCleanDocumentStencilOnSave)
        Me.GroupBox1.Controls.Add(Me.chkDsShowSensorPointTabFirst)
        Me.GroupBox1.Controls.Add(Me.chkDsAlwaysBrowsePartsForSmartClones)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 290)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(373, 159)
        Me.GroupBox1.TabIndex = 34
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Options"
        '
        'chkDsDontOverrideShapeDescriptions
        '
        Me.chkDsDontOverrideShapeDescriptions.AutoSize = True
        Me.chkDsDontOverrideShapeDescriptions.Location = New System.Drawing.Point(19, 138)
        Me.chkDsDontOverrideShapeDescriptions.Name = "chkDsDontOverrideShapeDescriptions"
        Me.chkDsDontOverrideShapeDescriptions.Size = New System.Drawing.Size(324, 17)
        Me.chkDsDontOverrideShapeDescriptions.TabIndex = 5
        Me.chkDsDontOverrideShapeDescriptions.Text = "Don't Override Shape Descriptions With Database Descriptions"
        Me.chkDsDontOverrideShapeDescriptions.UseVisualStyleBackColor = True
        '
        'chkDsDontLoadEnterpriseShapeMenu
        '
        Me.chkDsDontLoadEnterpriseShapeMenu.AutoSize = True
        Me.chkDsDontLoadEnterpriseShapeMenu.Location = New System.Drawing.Point(19, 115)
        Me.chkDsDontLoadEnterpriseShapeMenu.Name = "chkDsDontLoadEnterpriseShapeMenu"
        Me.chkDsDontLoadEnterpriseShapeMenu.Size = New System.Drawing.Size(246, 17)
        Me.chkDsDontLoadEnterpriseShapeMenu.TabIndex = 4
        Me.chkDsDontLoadEnterpriseShapeMenu.Text = "Don't Load Enterprise Right-Click Shape Menu"
        Me.chkDsDontLoadEnterpriseShapeMenu.UseVisualStyleBackColor = True
        '
        'chkDsDontLoadDefaultShapeMenu
        '
        Me.chkDsDontLoadDefaultShapeMenu.AutoSize = True
        Me.chkDsDontLoadDefaultShapeMenu.Location = New System.Drawing.Point(19, 92)
        Me.chkDsDontLoadDefaultShapeMenu.Name = "chkDsDontLoadDefaultShapeMenu"
        Me.chkDsDontLoadDefaultShapeMenu.Size = New System.Drawing.Size(231, 17)
        Me.chkDsDontLoadDefaultShapeMenu.TabIndex = 3
        Me.chkDsDontLoadDefaultShapeMenu.Text = "Don't Load default Right-Click Shape Menu"
        Me.chkDsDontLoadDefaultShapeMenu.UseVisualStyleBackColor = True
        '
        'chkDsCleanDocumentStencilOnSave
        '
        Me.chkDsCleanDocumentStencilOnSave.AutoSize = True
        Me.chkDsCleanDocumentStencilOnSave.Location = New System.Drawing.Point(19, 69)
        Me.chkDsCleanDocumentStencilOnSave.Name = "chkDsCleanDocumentStencilOnSave"
        Me.chkDsCleanDocumentStencilOnSave.Size = New System.Drawing.Size(298, 17)
        Me.chkDsCleanDocumentStencilOnSave.TabIndex = 2
        Me.chkDsCleanDocumentStencilOnSave.Text = "Optimize Document Stencil when Drawing Files are saved"
        Me.chkDsCleanDocumentStencilOnSave.UseVisualStyleBackColor = True
        '
        'chkDsShowSensorPointTabFirst
        '
        Me.chkDsShowSensorPointTabFirst.AutoSize = True
        Me.chkDsShowSensorPointTabFirst.Location = New System.Drawing.Point(19, 46)
        Me.chkDsShowSensorPointTabFirst.Name = "chkDsShowSensorPointTabFirst"
        Me.chkDsShowSensorPointTabFirst.Size = New System.Drawing.Size(237, 17)
        Me.chkDsShowSensorPointTabFirst.TabIndex = 1
        Me.chkDsShowSensorPointTabFirst.Text = "For Sensor Shapes, select 'I/O Point' tab first"
        Me.chkDsShowSensorPointTabFirst.UseVisualStyleBackColor = True
        '
        'chkDsAlwaysBrowsePartsForSmartClones
        '
        Me.chkDsAlwaysBrowsePartsForSmartClones.AutoSize = True
        Me.chkDsAlwaysBrowsePartsForSmartClones.Location = New System.Drawing.Point(19, 23)
        Me.chkDsAlwaysBrowsePartsForSmartClones.Name = "chkDsAlwaysBrowsePartsForSmartClones"
        Me.chkDsAlwaysBrowsePartsForSmartClones.Size = New System.Drawing.Size(278, 17)
        Me.chkDsAlwaysBrowsePartsForSmartClones.TabIndex = 0
        Me.chkDsAlwaysBrowsePartsForSmartClones.Text = "For Smart Clone shapes, always show Part List button"
        Me.chkDsAlwaysBrowsePartsForSmartClones.UseVisualStyleBackColor = True
        '
        'grpDsTemplateFiles
        '
        Me.grpDsTemplateFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpDsTemplateFiles.Controls.Add(Me.Label50)
        Me.grpDsTemplateFiles.Controls.Add(Me.cbxDsTemplateDetailsDrawing)
        Me.grpDsTemplateFiles.Controls.Add(Me.Label51)
        Me.grpDsTemplateFiles.Controls.Add(Me.lblAppDataCustomTemplates)
        Me.grpDsTemplateFiles.Controls.Add(Me.lblDsTemplatesIndicateDefault)
        Me.grpDsTemplateFiles.Controls.Add(Me.chkDsTemplateOverrideCompany)
        Me.grpDsTemplateFiles.Controls.Add(Me.cbxDsTemplateValveLegend)
        Me.grpDsTemplateFiles.Controls.Add(Me.cbxDsTemplateDamperSchedule)
        Me.grpDsTemplateFiles.Controls.Add(Me.cbxDsTemplateAirFlowSchedule)
        Me.grpDsTemplateFiles.Controls.Add(Me.cbxDsTemplateValveSchedule)
        Me.grpDsTemplateFiles.Controls.Add(Me.cbxDsTemplateToc)
        Me.grpDsTemplateFiles.Controls.Add(Me.cbxDsTemplateBlankDrawing)
        Me.grpDsTemplateFiles.Controls.Add(Me.Label20)
        Me.grpDsTemplateFiles.Controls.Add(Me.Label23)
        Me.grpDsTemplateFiles.Controls.Add(Me.Label24)
        Me.grpDsTemplateFiles.Controls.Add(Me.Label25)
        Me.grpDsTemplateFiles.Controls.Add(Me.Label26)
        Me.grpDsTemplateFiles.Controls.Add(Me.Label27)
        Me.grpDsTemplateFiles.Location = New System.Drawing.Point(13, 43)
        Me.grpDsTemplateFiles.Name = "grpDsTemplateFiles"
        Me.grpDsTemplateFiles.Size = New System.Drawing.Size(676, 241)
        Me.grpDsTemplateFiles.TabIndex = 33
        Me.grpDsTemplateFiles.TabStop = False
        Me.grpDsTemplateFiles.Text = "% Template Files"
        '
        'Label50
        '
        Me.Label50.Location = New System.Drawing.Point(15, 208)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(355, 13)
        Me.Label50.TabIndex = 39
        Me.Label50.Text = "Custom Templates should be stored on your workstation in your:"
        Me.Label50.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cbxDsTemplateDetailsDrawing
        '
        Me.cbxDsTemplateDetailsDrawing.FormattingEnabled = True
        Me.cbxDsTemplateDetailsDrawing.Location = New System.Drawing.Point(122, 111)
        Me.cbxDsTemplateDetailsDrawing.Name = "cbxDsTemplateDetailsDrawing"
        Me.cbxDsTemplateDetailsDrawing.Size = New System.Drawing.Size(171, 21)
        Me.cbxDsTemplateDetailsDrawing.TabIndex = 38
        '
        'Label51
        '
        Me.Label51.Location = New System.Drawing.Point(16, 109)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(100, 23)
        Me.Label51.TabIndex = 37
        Me.Label51.Text = "Device Details:"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAppDataCustomTemplates
        '
        Me.lblAppDataCustomTemplates.AutoSize = True
        Me.lblAppDataCustomTemplates.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAppDataCustomTemplates.ForeColor = System.Drawing.Color.Blue
        Me.lblAppDataCustomTemplates.Location = New System.Drawing.Point(376, 208)
        Me.lblAppDataCustomTemplates.Name = "lblAppDataCustomTemplates"
        Me.lblAppDataCustomTemplates.Size = New System.Drawing.Size(183, 13)
        Me.lblAppDataCustomTemplates.TabIndex = 35
        Me.lblAppDataCustomTemplates.Text = "[Application Data]\Custom Templates"
        '
        'lblDsTemplatesIndicateDefault
        '
        Me.lblDsTemplatesIndicateDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblDsTemplatesIndicateDefault.AutoSize = True
        Me.lblDsTemplatesIndicateDefault.Location = New System.Drawing.Point(34, 151)
        Me.lblDsTemplatesIndicateDefault.Name = "lblDsTemplatesIndicateDefault"
        Me.lblDsTemplatesIndicateDefault.Size = New System.Drawing.Size(393, 13)
        Me.lblDsTemplatesIndicateDefault.TabIndex = 33
        Me.lblDsTemplatesIndicateDefault.Text = "Items shown with a * indicate the choice specified by your Company's Administator"
        '
        'chkDsTemplateOverrideCompany
        '
        Me.chkDsTemplateOverrideCompany.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkDsTemplateOverrideCompany.AutoSize = True
        Me.chkDsTemplateOverrideCompany.Location = New System.Drawing.Point(37, 170)
        Me.chkDsTemplateOverrideCompany.Name = "chkDsTemplateOverrideCompany"
        Me.chkDsTemplateOverrideCompany.Size = New System.Drawing.Size(314, 17)
        Me.chkDsTemplateOverrideCompany.TabIndex = 32
        Me.chkDsTemplateOverrideCompany.Text = "Override the Selections Specified by Company's Administrator"
        Me.chkDsTemplateOverrideCompany.UseVisualStyleBackColor = True
        '
        'cbxDsTemplateValveLegend
        '
        Me.cbxDsTemplateValveLegend.FormattingEnabled = True
        Me.cbxDsTemplateValveLegend.Location = New System.Drawing.Point(122, 84)
        Me.cbxDsTemplateValveLegend.Name = "cbxDsTemplateValveLegend"
        Me.cbxDsTemplateValveLegend.Size = New System.Drawing.Size(171, 21)
        Me.cbxDsTemplateValveLegend.TabIndex = 29
        '
        'cbxDsTemplateDamperSchedule
        '
        Me.cbxDsTemplateDamperSchedule.FormattingEnabled = True
        Me.cbxDsTemplateDamperSchedule.Location = New System.Drawing.Point(433, 84)
        Me.cbxDsTemplateDamperSchedule.Name = "cbxDsTemplateDamperSchedule"
        Me.cbxDsTemplateDamperSchedule.Size = New System.Drawing.Size(171, 21)
        Me.cbxDsTemplateDamperSchedule.TabIndex = 28
        '
        'cbxDsTemplateAirFlowSchedule
        '
        Me.cbxDsTemplateAirFlowSchedule.FormattingEnabled = True
        Me.cbxDsTemplateAirFlowSchedule.Location = New System.Drawing.Point(433, 57)
        Me.cbxDsTemplateAirFlowSchedule.Name = "cbxDsTemplateAirFlowSchedule"
        Me.cbxDsTemplateAirFlowSchedule.Size = New System.Drawing.Size(171, 21)
        Me.cbxDsTemplateAirFlowSchedule.TabIndex = 27
        '
        'cbxDsTemplateValveSchedule
        '
        Me.cbxDsTemplateValveSchedule.FormattingEnabled = True
        Me.cbxDsTemplateValveSchedule.Location = New System.Drawing.Point(433, 30)
        Me.cbxDsTemplateValveSchedule.Name = "cbxDsTemplateValveSchedule"
        Me.cbxDsTemplateValveSchedule.Size = New System.Drawing.Size(171, 21)
        Me.cbxDsTemplateValveSchedule.TabIndex = 26
        '
        'cbxDsTemplateToc
        '
        Me.cbxDsTemplateToc.FormattingEnabled = True
        Me.cbxDsTemplateToc.Location = New System.Drawing.Point(122, 57)
        Me.cbxDsTemplateToc.Name = "cbxDsTemplateToc"
        Me.cbxDsTemplateToc.Size = New System.Drawing.Size(171, 21)
        Me.cbxDsTemplateToc.TabIndex = 25
        '
        'cbxDsTemplateBlankDrawing
        '
        Me.cbxDsTemplateBlankDrawing.FormattingEnabled = True
        Me.cbxDsTemplateBlankDrawing.Location = New System.Drawing.Point(122, 30)
        Me.cbxDsTemplateBlankDrawing.Name = "cbxDsTemplateBlankDrawing"
        Me.cbxDsTemplateBlankDrawing.Size = New System.Drawing.Size(171, 21)
        Me.cbxDsTemplateBlankDrawing.TabIndex = 24
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(16, 82)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(100, 23)
        Me.Label20.TabIndex = 23
        Me.Label20.Text = "Valve Legend:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(327, 55)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(100, 23)
        Me.Label23.TabIndex = 19
        Me.Label23.Text = "Air Flow Schedule:"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(12, 28)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(104, 23)
        Me.Label24.TabIndex = 14
        Me.Label24.Text = "Blank Drawing:"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(327, 82)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(100, 23)
        Me.Label25.TabIndex = 21
        Me.Label25.Text = "Damper Schedule:"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(327, 28)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(100, 23)
        Me.Label26.TabIndex = 17
        Me.Label26.Text = "Valve Schedule:"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(12, 56)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(104, 23)
        Me.Label27.TabIndex = 15
        Me.Label27.Text = "Table of Contents:"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpDsDiagnostic
        '
        Me.grpDsDiagnostic.Controls.Add(Me.chkDsRemoveStencilPathOnExit)
        Me.grpDsDiagnostic.Controls.Add(Me.chkDsUpdateVbaCodeOnOpen)
        Me.grpDsDiagnostic.Location = New System.Drawing.Point(13, 455)
        Me.grpDsDiagnostic.Name = "grpDsDiagnostic"
        Me.grpDsDiagnostic.Size = New System.Drawing.Size(676, 49)
        Me.grpDsDiagnostic.TabIndex = 1
        Me.grpDsDiagnostic.TabStop = False
        Me.grpDsDiagnostic.Text = "Diagnostic"
        '
        'chkDsRemoveStencilPathOnExit
        '
        Me.chkDsRemoveStencilPathOnExit.AutoSize = True
        Me.chkDsRemoveStencilPathOnExit.Location = New System.Drawing.Point(19, 22)
        Me.chkDsRemoveStencilPathOnExit.Name = "chkDsRemoveStencilPathOnExit"
        Me.chkDsRemoveStencilPathOnExit.Size = New System.Drawing.Size(261, 17)
        Me.chkDsRemoveStencilPathOnExit.TabIndex = 1
        Me.chkDsRemoveStencilPathOnExit.Text = "Remove this Stencil Path from Visio on Studio Exit"
        Me.chkDsRemoveStencilPathOnExit.UseVisualStyleBackColor = True
        '
        'chkDsUpdateVbaCodeOnOpen
        '
        Me.chkDsUpdateVbaCodeOnOpen.AutoSize = True
        Me.chkDsUpdateVbaCodeOnOpen.Location = New System.Drawing.Point(303, 22)
        Me.chkDsUpdateVbaCodeOnOpen.Name = "chkDsUpdateVbaCodeOnOpen"
        Me.chkDsUpdateVbaCodeOnOpen.Size = New System.Drawing.Size(315, 17)
        Me.chkDsUpdateVbaCodeOnOpen.TabIndex = 0
        Me.chkDsUpdateVbaCodeOnOpen.Text = "Update VBA Module Code when Opening Drawing File (VSD)"
        Me.chkDsUpdateVbaCodeOnOpen.UseVisualStyleBackColor = True
        '
        'tbpTemplateFiles
        '
        Me.tbpTemplateFiles.Controls.Add(Me.lblTemplateFilesTitle)
        Me.tbpTemplateFiles.Controls.Add(Me.Label31)
        Me.tbpTemplateFiles.Controls.Add(Me.lnkCustomTemplates)
        Me.tbpTemplateFiles.Location = New System.Drawing.Point(134, 4)
        Me.tbpTemplateFiles.Name = "tbpTemplateFiles"
        Me.tbpTemplateFiles.Size = New System.Drawing.Size(706, 510)
        Me.tbpTemplateFiles.TabIndex = 11
        Me.tbpTemplateFiles.Text = "Template Files"
        Me.tbpTemplateFiles.UseVisualStyleBackColor = True
        '
        'lblTemplateFilesTitle
        '
        Me.lblTemplateFilesTitle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTemplateFilesTitle.Location = New System.Drawing.Point(13, 43)
        Me.lblTemplateFilesTitle.Name = "lblTemplateFilesTitle"
        Me.lblTemplateFilesTitle.Size = New System.Drawing.Size(678, 149)
        Me.lblTemplateFilesTitle.TabIndex = 37
        Me.lblTemplateFilesTitle.Text = resources.GetString("lblTemplateFilesTitle.Text")
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(10, 10)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(112, 16)
        Me.Label31.TabIndex = 36
        Me.Label31.Text = "Template Files"
        '
        'lnkCustomTemplates
        '
        Me.lnkCustomTemplates.AutoSize = True
        Me.lnkCustomTemplates.LinkArea = New System.Windows.Forms.LinkArea(62, 34)
        Me.lnkCustomTemplates.Location = New System.Drawing.Point(16, 152)
        Me.lnkCustomTemplates.Name = "lnkCustomTemplates"
        Me.lnkCustomTemplates.Size = New System.Drawing.Size(546, 17)
        Me.lnkCustomTemplates.TabIndex = 33
        Me.lnkCustomTemplates.TabStop = True
        Me.lnkCustomTemplates.Text = "Custom Templates should be stored on your workstation in your [Applcation Data]\C" &
    "ustom Templates folder."
        Me.lnkCustomTemplates.UseCompatibleTextRendering = True
        '
        'tbpSystemLibrary
        '
        Me.tbpSystemLibrary.Controls.Add(Me.lnkLocalLibrary)
        Me.tbpSystemLibrary.Controls.Add(Me.Label5)
        Me.tbpSystemLibrary.Controls.Add(Me.Label32)
        Me.tbpSystemLibrary.Location = New System.Drawing.Point(134, 4)
        Me.tbpSystemLibrary.Name = "tbpSystemLibrary"
        Me.tbpSystemLibrary.Size = New System.Drawing.Size(706, 510)
        Me.tbpSystemLibrary.TabIndex = 10
        Me.tbpSystemLibrary.Text = "System Library"
        Me.tbpSystemLibrary.UseVisualStyleBackColor = True
        '
        'lnkLocalLibrary
        '
        Me.lnkLocalLibrary.LinkArea = New System.Windows.Forms.LinkArea(49, 30)
        Me.lnkLocalLibrary.Location = New System.Drawing.Point(31, 150)
        Me.lnkLocalLibrary.Name = "lnkLocalLibrary"
        Me.lnkLocalLibrary.Size = New System.Drawing.Size(562, 24)
        Me.lnkLocalLibrary.TabIndex = 40
        Me.lnkLocalLibrary.TabStop = True
        Me.lnkLocalLibrary.Text = "Libraries for this workstation are stored in the [Local Files]\__System Library f" &
    "older."
        Me.lnkLocalLibrary.UseCompatibleTextRendering = True
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(13, 43)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(568, 74)
        Me.Label5.TabIndex = 41
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(10, 10)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(191, 16)
        Me.Label32.TabIndex = 36
        Me.Label32.Text = "Standard System Libraries"
        '
        'tbpPdfFiles
        '
        Me.tbpPdfFiles.Controls.Add(Me.Label33)
        Me.tbpPdfFiles.Controls.Add(Me.GroupBox6)
        Me.tbpPdfFiles.Controls.Add(Me.grpPdfFolders)
        Me.tbpPdfFiles.Location = New System.Drawing.Point(134, 4)
        Me.tbpPdfFiles.Name = "tbpPdfFiles"
        Me.tbpPdfFiles.Size = New System.Drawing.Size(706, 510)
        Me.tbpPdfFiles.TabIndex = 4
        Me.tbpPdfFiles.Text = "PDF Files"
        Me.tbpPdfFiles.UseVisualStyleBackColor = True
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(10, 10)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(235, 16)
        Me.Label33.TabIndex = 37
        Me.Label33.Text = "PDF Files for Product Information"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.chkPdfSearchCustomFirst)
        Me.GroupBox6.Controls.Add(Me.fnbPdfFolder4)
        Me.GroupBox6.Controls.Add(Me.fnbPdfFolder2)
        Me.GroupBox6.Controls.Add(Me.fnbPdfFolder3)
        Me.GroupBox6.Location = New System.Drawing.Point(13, 206)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(651, 157)
        Me.GroupBox6.TabIndex = 2
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Additional Search Paths"
        '
        'chkPdfSearchCustomFirst
        '
        Me.chkPdfSearchCustomFirst.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkPdfSearchCustomFirst.AutoSize = True
        Me.chkPdfSearchCustomFirst.Location = New System.Drawing.Point(25, 122)
        Me.chkPdfSearchCustomFirst.Name = "chkPdfSearchCustomFirst"
        Me.chkPdfSearchCustomFirst.Size = New System.Drawing.Size(336, 17)
        Me.chkPdfSearchCustomFirst.TabIndex = 6
        Me.chkPdfSearchCustomFirst.Text = "Search these folders first (to allow for overriding of standard PDFs)"
        Me.chkPdfSearchCustomFirst.UseVisualStyleBackColor = True
        '
        'fnbPdfFolder4
        '
        Me.fnbPdfFolder4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbPdfFolder4.BrowseButtonText = "Browse..."
        Me.fnbPdfFolder4.DefaultRootFolderName = ""
        Me.fnbPdfFolder4.EnableFolderNameEdit = False
        Me.fnbPdfFolder4.FolderName = ""
        Me.fnbPdfFolder4.LabelText = "PDF Search Folder 4:"
        Me.fnbPdfFolder4.Location = New System.Drawing.Point(6, 79)
        Me.fnbPdfFolder4.Name = "fnbPdfFolder4"
        Me.fnbPdfFolder4.OpenDialogTitle = "Select a Folder"
        Me.fnbPdfFolder4.ShowClearButton = True
        Me.fnbPdfFolder4.Size = New System.Drawing.Size(639, 24)
        Me.fnbPdfFolder4.TabIndex = 5
        '
        'fnbPdfFolder2
        '
        Me.fnbPdfFolder2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbPdfFolder2.BrowseButtonText = "Browse..."
        Me.fnbPdfFolder2.DefaultRootFolderName = ""
        Me.fnbPdfFolder2.EnableFolderNameEdit = False
        Me.fnbPdfFolder2.FolderName = ""
        Me.fnbPdfFolder2.LabelText = "PDF Search Folder 2:"
        Me.fnbPdfFolder2.Location = New System.Drawing.Point(6, 19)
        Me.fnbPdfFolder2.Name = "fnbPdfFolder2"
        Me.fnbPdfFolder2.OpenDialogTitle = "Select a Folder"
        Me.fnbPdfFolder2.ShowClearButton = True
        Me.fnbPdfFolder2.Size = New System.Drawing.Size(639, 24)
        Me.fnbPdfFolder2.TabIndex = 4
        '
        'fnbPdfFolder3
        '
        Me.fnbPdfFolder3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbPdfFolder3.BrowseButtonText = "Browse..."
        Me.fnbPdfFolder3.DefaultRootFolderName = ""
        Me.fnbPdfFolder3.EnableFolderNameEdit = False
        Me.fnbPdfFolder3.FolderName = ""
        Me.fnbPdfFolder3.LabelText = "PDF Search Folder 3:"
        Me.fnbPdfFolder3.Location = New System.Drawing.Point(6, 49)
        Me.fnbPdfFolder3.Name = "fnbPdfFolder3"
        Me.fnbPdfFolder3.OpenDialogTitle = "Select a Folder"
        Me.fnbPdfFolder3.ShowClearButton = True
        Me.fnbPdfFolder3.Size = New System.Drawing.Size(639, 24)
        Me.fnbPdfFolder3.TabIndex = 3
        '
        'grpPdfFolders
        '
        Me.grpPdfFolders.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPdfFolders.Controls.Add(Me.chkPdfDontEverCheck)
        Me.grpPdfFolders.Controls.Add(Me.txtPdfFileCount)
        Me.grpPdfFolders.Controls.Add(Me.lnkLocalPdfFolder)
        Me.grpPdfFolders.Controls.Add(Me.btnPdfDownloadLatest)
        Me.grpPdfFolders.Controls.Add(Me.Label16)
        Me.grpPdfFolders.Controls.Add(Me.Label9)
        Me.grpPdfFolders.Location = New System.Drawing.Point(13, 43)
        Me.grpPdfFolders.Name = "grpPdfFolders"
        Me.grpPdfFolders.Size = New System.Drawing.Size(681, 157)
        Me.grpPdfFolders.TabIndex = 1
        Me.grpPdfFolders.TabStop = False
        Me.grpPdfFolders.Text = "Part Information PDF File Storage"
        '
        'chkPdfDontEverCheck
        '
        Me.chkPdfDontEverCheck.AutoSize = True
        Me.chkPdfDontEverCheck.Location = New System.Drawing.Point(206, 125)
        Me.chkPdfDontEverCheck.Name = "chkPdfDontEverCheck"
        Me.chkPdfDontEverCheck.Size = New System.Drawing.Size(267, 17)
        Me.chkPdfDontEverCheck.TabIndex = 5
        Me.chkPdfDontEverCheck.Text = "Never Check for PDF Files to Download on Startup"
        Me.chkPdfDontEverCheck.UseVisualStyleBackColor = True
        Me.chkPdfDontEverCheck.Visible = False
        '
        'txtPdfFileCount
        '
        Me.txtPdfFileCount.Location = New System.Drawing.Point(252, 89)
        Me.txtPdfFileCount.Name = "txtPdfFileCount"
        Me.txtPdfFileCount.ReadOnly = True
        Me.txtPdfFileCount.Size = New System.Drawing.Size(72, 20)
        Me.txtPdfFileCount.TabIndex = 3
        Me.txtPdfFileCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtPdfFileCount.Visible = False
        '
        'lnkLocalPdfFolder
        '
        Me.lnkLocalPdfFolder.LinkArea = New System.Windows.Forms.LinkArea(24, 28)
        Me.lnkLocalPdfFolder.Location = New System.Drawing.Point(14, 51)
        Me.lnkLocalPdfFolder.Name = "lnkLocalPdfFolder"
        Me.lnkLocalPdfFolder.Size = New System.Drawing.Size(615, 24)
        Me.lnkLocalPdfFolder.TabIndex = 1
        Me.lnkLocalPdfFolder.TabStop = True
        Me.lnkLocalPdfFolder.Text = "They are stored in your [Local Projects]\__PDF Files folder.  Sub-folders are also" &
    " searched automatically."
        Me.lnkLocalPdfFolder.UseCompatibleTextRendering = True
        '
        'btnPdfDownloadLatest
        '
        Me.btnPdfDownloadLatest.Location = New System.Drawing.Point(330, 87)
        Me.btnPdfDownloadLatest.Name = "btnPdfDownloadLatest"
        Me.btnPdfDownloadLatest.Size = New System.Drawing.Size(156, 23)
        Me.btnPdfDownloadLatest.TabIndex = 4
        Me.btnPdfDownloadLatest.Text = "Check for New PDF Files..."
        Me.btnPdfDownloadLatest.UseVisualStyleBackColor = True
        Me.btnPdfDownloadLatest.Visible = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(165, 92)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(81, 13)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "PDF File Count:"
        Me.Label16.Visible = False
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(13, 25)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(645, 24)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "The PDF files for the parts in the Parts Database are stored on the server and co" &
    "pied to your workstation.  " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'tbpPdfGenerator
        '
        Me.tbpPdfGenerator.Controls.Add(Me.Label35)
        Me.tbpPdfGenerator.Controls.Add(Me.Label34)
        Me.tbpPdfGenerator.Controls.Add(Me.GroupBox3)
        Me.tbpPdfGenerator.Controls.Add(Me.grpGhostscript)
        Me.tbpPdfGenerator.Location = New System.Drawing.Point(134, 4)
        Me.tbpPdfGenerator.Name = "tbpPdfGenerator"
        Me.tbpPdfGenerator.Size = New System.Drawing.Size(706, 510)
        Me.tbpPdfGenerator.TabIndex = 5
        Me.tbpPdfGenerator.Text = "PDF Generator"
        Me.tbpPdfGenerator.UseVisualStyleBackColor = True
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(13, 43)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(584, 37)
        Me.Label35.TabIndex = 4
        Me.Label35.Text = "Some modules can generate their reports as PDF Files.  You must configure the Gho" &
    "stscript and PostScript drivers to enable this feature.  Refer to the Setup and " &
    "Administration Guide for more details."
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(10, 10)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(280, 16)
        Me.Label34.TabIndex = 37
        Me.Label34.Text = "PDF Generator Setup and Configuration"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnCutePdfInstall)
        Me.GroupBox3.Controls.Add(Me.btnPostscriptPrinterRefreshList)
        Me.GroupBox3.Controls.Add(Me.cbxPostscriptPrinter)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.btnAddPrinter)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.lblCutePdfInstall)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 211)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(596, 159)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "PostScript Printer Driver"
        '
        'btnCutePdfInstall
        '
        Me.btnCutePdfInstall.Location = New System.Drawing.Point(427, 74)
        Me.btnCutePdfInstall.Name = "btnCutePdfInstall"
        Me.btnCutePdfInstall.Size = New System.Drawing.Size(140, 23)
        Me.btnCutePdfInstall.TabIndex = 8
        Me.btnCutePdfInstall.Text = "Install CutePDF Writer"
        Me.btnCutePdfInstall.UseVisualStyleBackColor = True
        '
        'btnPostscriptPrinterRefreshList
        '
        Me.btnPostscriptPrinterRefreshList.Location = New System.Drawing.Point(457, 101)
        Me.btnPostscriptPrinterRefreshList.Name = "btnPostscriptPrinterRefreshList"
        Me.btnPostscriptPrinterRefreshList.Size = New System.Drawing.Size(110, 23)
        Me.btnPostscriptPrinterRefreshList.TabIndex = 7
        Me.btnPostscriptPrinterRefreshList.Text = "Refresh List"
        Me.btnPostscriptPrinterRefreshList.UseVisualStyleBackColor = True
        '
        'cbxPostscriptPrinter
        '
        Me.cbxPostscriptPrinter.FormattingEnabled = True
        Me.cbxPostscriptPrinter.Location = New System.Drawing.Point(134, 103)
        Me.cbxPostscriptPrinter.Name = "cbxPostscriptPrinter"
        Me.cbxPostscriptPrinter.Size = New System.Drawing.Size(317, 21)
        Me.cbxPostscriptPrinter.TabIndex = 6
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 106)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(122, 13)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "PostScript Printer Driver:"
        '
        'btnAddPrinter
        '
        Me.btnAddPrinter.Location = New System.Drawing.Point(9, 130)
        Me.btnAddPrinter.Name = "btnAddPrinter"
        Me.btnAddPrinter.Size = New System.Drawing.Size(137, 23)
        Me.btnAddPrinter.TabIndex = 4
        Me.btnAddPrinter.Text = "Add a Printer Driver..."
        Me.btnAddPrinter.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(6, 26)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(584, 37)
        Me.Label13.TabIndex = 4
        Me.Label13.Text = "A PostScript printer driver needs to be installed on your computer.  We recommend" &
    " CutePDF Writer." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "CutePDF Writer allows you to print directly to a PDF from any document."
        '
        'lblCutePdfInstall
        '
        Me.lblCutePdfInstall.AutoSize = True
        Me.lblCutePdfInstall.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCutePdfInstall.Location = New System.Drawing.Point(6, 79)
        Me.lblCutePdfInstall.Name = "lblCutePdfInstall"
        Me.lblCutePdfInstall.Size = New System.Drawing.Size(319, 13)
        Me.lblCutePdfInstall.TabIndex = 9
        Me.lblCutePdfInstall.Text = "CutePDF Writer needs to be installed on your computer"
        '
        'grpGhostscript
        '
        Me.grpGhostscript.Controls.Add(Me.btnGhostscriptInstall)
        Me.grpGhostscript.Controls.Add(Me.Label12)
        Me.grpGhostscript.Controls.Add(Me.lblGhostscriptInstall)
        Me.grpGhostscript.Location = New System.Drawing.Point(16, 83)
        Me.grpGhostscript.Name = "grpGhostscript"
        Me.grpGhostscript.Size = New System.Drawing.Size(596, 122)
        Me.grpGhostscript.TabIndex = 0
        Me.grpGhostscript.TabStop = False
        Me.grpGhostscript.Text = "Ghostscript"
        '
        'btnGhostscriptInstall
        '
        Me.btnGhostscriptInstall.Location = New System.Drawing.Point(427, 83)
        Me.btnGhostscriptInstall.Name = "btnGhostscriptInstall"
        Me.btnGhostscriptInstall.Size = New System.Drawing.Size(140, 23)
        Me.btnGhostscriptInstall.TabIndex = 3
        Me.btnGhostscriptInstall.Text = "Install Ghostscript 8.64"
        Me.btnGhostscriptInstall.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(6, 25)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(584, 37)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Ghostscript is a free, open-source program for generating PDF files.  It needs to" &
    " be installed on your computer before you can generate PDF files with Aldenor " &
    "Studio."
        '
        'lblGhostscriptInstall
        '
        Me.lblGhostscriptInstall.AutoSize = True
        Me.lblGhostscriptInstall.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGhostscriptInstall.Location = New System.Drawing.Point(6, 88)
        Me.lblGhostscriptInstall.Name = "lblGhostscriptInstall"
        Me.lblGhostscriptInstall.Size = New System.Drawing.Size(324, 13)
        Me.lblGhostscriptInstall.TabIndex = 4
        Me.lblGhostscriptInstall.Text = "Ghostscript 8.64 needs to be installed on your computer"
        '
        'tbpEstimating
        '
        Me.tbpEstimating.Controls.Add(Me.GroupBox20)
        Me.tbpEstimating.Controls.Add(Me.Label36)
        Me.tbpEstimating.Controls.Add(Me.GroupBox5)
        Me.tbpEstimating.Location = New System.Drawing.Point(134, 4)
        Me.tbpEstimating.Name = "tbpEstimating"
        Me.tbpEstimating.Size = New System.Drawing.Size(706, 510)
        Me.tbpEstimating.TabIndex = 6
        Me.tbpEstimating.Text = "Estimating Module"
        Me.tbpEstimating.UseVisualStyleBackColor = True
        '
        'GroupBox20
        '
        Me.GroupBox20.Controls.Add(Me.lblReportsServiceTasks)
        Me.GroupBox20.Controls.Add(Me.Label53)
        Me.GroupBox20.Controls.Add(Me.cbxEstTaskSheetRules)
        Me.GroupBox20.Controls.Add(Me.Label52)
        Me.GroupBox20.Controls.Add(Me.cbxEstTaskSheetTemplate)
        Me.GroupBox20.Controls.Add(Me.Label55)
        Me.GroupBox20.Location = New System.Drawing.Point(13, 329)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Size = New System.Drawing.Size(674, 127)
        Me.GroupBox20.TabIndex = 41
        Me.GroupBox20.TabStop = False
        Me.GroupBox20.Text = "Service Estimating Tasks"
        '
        'lblReportsServiceTasks
        '
        Me.lblReportsServiceTasks.AutoSize = True
        Me.lblReportsServiceTasks.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportsServiceTasks.ForeColor = System.Drawing.Color.Blue
        Me.lblReportsServiceTasks.Location = New System.Drawing.Point(312, 41)
        Me.lblReportsServiceTasks.Name = "lblReportsServiceTasks"
        Me.lblReportsServiceTasks.Size = New System.Drawing.Size(206, 13)
        Me.lblReportsServiceTasks.TabIndex = 44
        Me.lblReportsServiceTasks.Text = "[Application Data]\Reports\Service Tasks"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(121, 99)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(133, 13)
        Me.Label53.TabIndex = 42
        Me.Label53.Text = "Custom Task Sheet Rules:"
        '
        'cbxEstTaskSheetRules
        '
        Me.cbxEstTaskSheetRules.FormattingEnabled = True
        Me.cbxEstTaskSheetRules.Location = New System.Drawing.Point(260, 96)
        Me.cbxEstTaskSheetRules.Name = "cbxEstTaskSheetRules"
        Me.cbxEstTaskSheetRules.Size = New System.Drawing.Size(269, 21)
        Me.cbxEstTaskSheetRules.TabIndex = 41
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(104, 72)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(150, 13)
        Me.Label52.TabIndex = 40
        Me.Label52.Text = "Custom Task Sheet Template:"
        '
        'cbxEstTaskSheetTemplate
        '
        Me.cbxEstTaskSheetTemplate.FormattingEnabled = True
        Me.cbxEstTaskSheetTemplate.Location = New System.Drawing.Point(260, 69)
        Me.cbxEstTaskSheetTemplate.Name = "cbxEstTaskSheetTemplate"
        Me.cbxEstTaskSheetTemplate.Size = New System.Drawing.Size(269, 21)
        Me.cbxEstTaskSheetTemplate.TabIndex = 39
        '
        'Label55
        '
        Me.Label55.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label55.Location = New System.Drawing.Point(26, 25)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(642, 32)
        Me.Label55.TabIndex = 45
        Me.Label55.Text = "You can customize the Task Sheet template and the rules which group tasks togethe" &
    "r by copying the default file, renaming and modifying it, and selecting it here." &
    "  These files are found in:"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(10, 10)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(195, 16)
        Me.Label36.TabIndex = 38
        Me.Label36.Text = "Estimating Module Settings"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.uctEstimateTemplates)
        Me.GroupBox5.Location = New System.Drawing.Point(13, 43)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(599, 280)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Estimate Model Templates"
        '
        'uctEstimateTemplates
        '
        Me.uctEstimateTemplates.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uctEstimateTemplates.Location = New System.Drawing.Point(6, 19)
        Me.uctEstimateTemplates.Name = "uctEstimateTemplates"
        Me.uctEstimateTemplates.Size = New System.Drawing.Size(587, 255)
        Me.uctEstimateTemplates.TabIndex = 0
        '
        'tbpPrometheus
        '
        Me.tbpPrometheus.Controls.Add(Me.Label37)
        Me.tbpPrometheus.Controls.Add(Me.GroupBox4)
        Me.tbpPrometheus.Location = New System.Drawing.Point(134, 4)
        Me.tbpPrometheus.Name = "tbpPrometheus"
        Me.tbpPrometheus.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpPrometheus.Size = New System.Drawing.Size(706, 510)
        Me.tbpPrometheus.TabIndex = 2
        Me.tbpPrometheus.Text = "Prometheus"
        Me.tbpPrometheus.UseVisualStyleBackColor = True
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(10, 10)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(150, 16)
        Me.Label37.TabIndex = 38
        Me.Label37.Text = "Prometheus Settings"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.fnbPrometheusResourceOtherPath)
        Me.GroupBox4.Controls.Add(Me.optPrometheusLocationOther)
        Me.GroupBox4.Controls.Add(Me.optPrometheusLocationLocal)
        Me.GroupBox4.Controls.Add(Me.optPrometheusLocationServer)
        Me.GroupBox4.Enabled = False
        Me.GroupBox4.Location = New System.Drawing.Point(13, 43)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(603, 100)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Location for Prometheus Systems"
        '
        'fnbPrometheusResourceOtherPath
        '
        Me.fnbPrometheusResourceOtherPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbPrometheusResourceOtherPath.BrowseButtonText = "Browse..."
        Me.fnbPrometheusResourceOtherPath.DefaultRootFolderName = ""
        Me.fnbPrometheusResourceOtherPath.EnableFolderNameEdit = False
        Me.fnbPrometheusResourceOtherPath.FolderName = ""
        Me.fnbPrometheusResourceOtherPath.LabelText = ""
        Me.fnbPrometheusResourceOtherPath.Location = New System.Drawing.Point(99, 64)
        Me.fnbPrometheusResourceOtherPath.Name = "fnbPrometheusResourceOtherPath"
        Me.fnbPrometheusResourceOtherPath.OpenDialogTitle = "Select a Folder"
        Me.fnbPrometheusResourceOtherPath.ShowClearButton = False
        Me.fnbPrometheusResourceOtherPath.Size = New System.Drawing.Size(498, 24)
        Me.fnbPrometheusResourceOtherPath.TabIndex = 0
        '
        'optPrometheusLocationOther
        '
        Me.optPrometheusLocationOther.AutoSize = True
        Me.optPrometheusLocationOther.Location = New System.Drawing.Point(18, 67)
        Me.optPrometheusLocationOther.Name = "optPrometheusLocationOther"
        Me.optPrometheusLocationOther.Size = New System.Drawing.Size(79, 17)
        Me.optPrometheusLocationOther.TabIndex = 3
        Me.optPrometheusLocationOther.TabStop = True
        Me.optPrometheusLocationOther.Text = "Other Path:"
        Me.optPrometheusLocationOther.UseVisualStyleBackColor = True
        '
        'optPrometheusLocationLocal
        '
        Me.optPrometheusLocationLocal.AutoSize = True
        Me.optPrometheusLocationLocal.Location = New System.Drawing.Point(18, 21)
        Me.optPrometheusLocationLocal.Name = "optPrometheusLocationLocal"
        Me.optPrometheusLocationLocal.Size = New System.Drawing.Size(93, 17)
        Me.optPrometheusLocationLocal.TabIndex = 1
        Me.optPrometheusLocationLocal.TabStop = True
        Me.optPrometheusLocationLocal.Text = "This Computer"
        Me.optPrometheusLocationLocal.UseVisualStyleBackColor = True
        '
        'optPrometheusLocationServer
        '
        Me.optPrometheusLocationServer.AutoSize = True
        Me.optPrometheusLocationServer.Location = New System.Drawing.Point(18, 44)
        Me.optPrometheusLocationServer.Name = "optPrometheusLocationServer"
        Me.optPrometheusLocationServer.Size = New System.Drawing.Size(99, 17)
        Me.optPrometheusLocationServer.TabIndex = 2
        Me.optPrometheusLocationServer.TabStop = True
        Me.optPrometheusLocationServer.Text = "Network Server"
        Me.optPrometheusLocationServer.UseVisualStyleBackColor = True
        '
        'tbpOtherSoftware
        '
        Me.tbpOtherSoftware.Controls.Add(Me.grpPdfEditor)
        Me.tbpOtherSoftware.Controls.Add(Me.GroupBox7)
        Me.tbpOtherSoftware.Controls.Add(Me.Label38)
        Me.tbpOtherSoftware.Controls.Add(Me.GroupBox10)
        Me.tbpOtherSoftware.Controls.Add(Me.grpXpsi)
        Me.tbpOtherSoftware.Location = New System.Drawing.Point(134, 4)
        Me.tbpOtherSoftware.Name = "tbpOtherSoftware"
        Me.tbpOtherSoftware.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpOtherSoftware.Size = New System.Drawing.Size(706, 510)
        Me.tbpOtherSoftware.TabIndex = 8
        Me.tbpOtherSoftware.Text = "3rd Party Software"
        Me.tbpOtherSoftware.UseVisualStyleBackColor = True
        '
        'grpPdfEditor
        '
        Me.grpPdfEditor.Controls.Add(Me.lblRecommedPdfEditorLink)
        Me.grpPdfEditor.Controls.Add(Me.lblRecommended)
        Me.grpPdfEditor.Controls.Add(Me.fnbPdfEditor)
        Me.grpPdfEditor.Location = New System.Drawing.Point(13, 362)
        Me.grpPdfEditor.Name = "grpPdfEditor"
        Me.grpPdfEditor.Size = New System.Drawing.Size(652, 91)
        Me.grpPdfEditor.TabIndex = 41
        Me.grpPdfEditor.TabStop = False
        Me.grpPdfEditor.Text = "PDF Editor"
        '
        'lblRecommedPdfEditorLink
        '
        Me.lblRecommedPdfEditorLink.AutoSize = True
        Me.lblRecommedPdfEditorLink.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRecommedPdfEditorLink.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblRecommedPdfEditorLink.Location = New System.Drawing.Point(399, 30)
        Me.lblRecommedPdfEditorLink.Name = "lblRecommedPdfEditorLink"
        Me.lblRecommedPdfEditorLink.Size = New System.Drawing.Size(169, 13)
        Me.lblRecommedPdfEditorLink.TabIndex = 10
        Me.lblRecommedPdfEditorLink.Text = "http://www.tracker-software.com/"
        '
        'lblRecommended
        '
        Me.lblRecommended.AutoSize = True
        Me.lblRecommended.Location = New System.Drawing.Point(22, 30)
        Me.lblRecommended.Name = "lblRecommended"
        Me.lblRecommended.Size = New System.Drawing.Size(371, 13)
        Me.lblRecommended.TabIndex = 9
        Me.lblRecommended.Text = "Select an application to use to edit and annotate PDF Files.  We recommend:"
        '
        'fnbPdfEditor
        '
        Me.fnbPdfEditor.AllowDirectEntry = False
        Me.fnbPdfEditor.CheckFileExists = True
        Me.fnbPdfEditor.FileName = ""
        Me.fnbPdfEditor.FolderName = ""
        Me.fnbPdfEditor.LabelText = "PDF Editor:"
        Me.fnbPdfEditor.Location = New System.Drawing.Point(19, 55)
        Me.fnbPdfEditor.Name = "fnbPdfEditor"
        Me.fnbPdfEditor.OpenDialogFilter = "Executables (*.exe)|*.EXE"
        Me.fnbPdfEditor.OpenDialogTitle = "Select the PDF Editor Application"
        Me.fnbPdfEditor.Size = New System.Drawing.Size(624, 24)
        Me.fnbPdfEditor.TabIndex = 8
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.chkOpenVsdWithVisioViewer)
        Me.GroupBox7.Location = New System.Drawing.Point(13, 287)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(652, 69)
        Me.GroupBox7.TabIndex = 40
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Microsoft Visio"
        '
        'chkOpenVsdWithVisioViewer
        '
        Me.chkOpenVsdWithVisioViewer.AutoSize = True
        Me.chkOpenVsdWithVisioViewer.Location = New System.Drawing.Point(25, 29)
        Me.chkOpenVsdWithVisioViewer.Name = "chkOpenVsdWithVisioViewer"
        Me.chkOpenVsdWithVisioViewer.Size = New System.Drawing.Size(393, 17)
        Me.chkOpenVsdWithVisioViewer.TabIndex = 8
        Me.chkOpenVsdWithVisioViewer.Text = "Open Visio Files with Microsoft Visio Viewer 2010 (no editing or % functionality)"
        Me.chkOpenVsdWithVisioViewer.UseVisualStyleBackColor = True
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(10, 10)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(285, 16)
        Me.Label38.TabIndex = 39
        Me.Label38.Text = "Third Party Software Integration Settings"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.btnWptCleanTempFiles)
        Me.GroupBox10.Controls.Add(Me.fnbWptBlank)
        Me.GroupBox10.Controls.Add(Me.chkWptDontHideStencils)
        Me.GroupBox10.Controls.Add(Me.Label22)
        Me.GroupBox10.Controls.Add(Me.nudWptTimeout)
        Me.GroupBox10.Controls.Add(Me.Label21)
        Me.GroupBox10.Location = New System.Drawing.Point(13, 43)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(652, 137)
        Me.GroupBox10.TabIndex = 1
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "WorkPlace Tech"
        '
        'btnWptCleanTempFiles
        '
        Me.btnWptCleanTempFiles.Location = New System.Drawing.Point(25, 106)
        Me.btnWptCleanTempFiles.Name = "btnWptCleanTempFiles"
        Me.btnWptCleanTempFiles.Size = New System.Drawing.Size(146, 23)
        Me.btnWptCleanTempFiles.TabIndex = 8
        Me.btnWptCleanTempFiles.Text = "Clean WPT Temp Files.."
        Me.btnWptCleanTempFiles.UseVisualStyleBackColor = True
        '
        'fnbWptBlank
        '
        Me.fnbWptBlank.AllowDirectEntry = False
        Me.fnbWptBlank.CheckFileExists = True
        Me.fnbWptBlank.FileName = ""
        Me.fnbWptBlank.FolderName = ""
        Me.fnbWptBlank.LabelText = "Workplace Tech Blank Template"
        Me.fnbWptBlank.Location = New System.Drawing.Point(22, 77)
        Me.fnbWptBlank.Name = "fnbWptBlank"
        Me.fnbWptBlank.OpenDialogFilter = "Visio Templates (*.vst)|*.vst"
        Me.fnbWptBlank.OpenDialogTitle = "Select the WPBlank.vst File"
        Me.fnbWptBlank.Size = New System.Drawing.Size(624, 24)
        Me.fnbWptBlank.TabIndex = 7
        '
        'chkWptDontHideStencils
        '
        Me.chkWptDontHideStencils.AutoSize = True
        Me.chkWptDontHideStencils.Location = New System.Drawing.Point(25, 54)
        Me.chkWptDontHideStencils.Name = "chkWptDontHideStencils"
        Me.chkWptDontHideStencils.Size = New System.Drawing.Size(342, 17)
        Me.chkWptDontHideStencils.TabIndex = 5
        Me.chkWptDontHideStencils.Text = "Don't hide WorkPlace Tech's Visio stencil paths when Studio starts"
        Me.chkWptDontHideStencils.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(307, 30)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(47, 13)
        Me.Label22.TabIndex = 4
        Me.Label22.Text = "seconds"
        '
        'nudWptTimeout
        '
        Me.nudWptTimeout.Location = New System.Drawing.Point(243, 28)
        Me.nudWptTimeout.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.nudWptTimeout.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.nudWptTimeout.Name = "nudWptTimeout"
        Me.nudWptTimeout.Size = New System.Drawing.Size(58, 20)
        Me.nudWptTimeout.TabIndex = 3
        Me.nudWptTimeout.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(22, 30)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(213, 13)
        Me.Label21.TabIndex = 2
        Me.Label21.Text = "Time to wait for WorkPlace Tech to startup:"
        '
        'grpXpsi
        '
        Me.grpXpsi.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpXpsi.Controls.Add(Me.txtXpsiExe)
        Me.grpXpsi.Controls.Add(Me.Label19)
        Me.grpXpsi.Controls.Add(Me.fnbXpsiFolder)
        Me.grpXpsi.Location = New System.Drawing.Point(13, 186)
        Me.grpXpsi.Name = "grpXpsi"
        Me.grpXpsi.Size = New System.Drawing.Size(655, 95)
        Me.grpXpsi.TabIndex = 0
        Me.grpXpsi.TabStop = False
        Me.grpXpsi.Text = "XPSI"
        '
        'txtXpsiExe
        '
        Me.txtXpsiExe.Location = New System.Drawing.Point(107, 55)
        Me.txtXpsiExe.Name = "txtXpsiExe"
        Me.txtXpsiExe.Size = New System.Drawing.Size(116, 20)
        Me.txtXpsiExe.TabIndex = 2
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(19, 58)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(82, 13)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "Executable File:"
        '
        'fnbXpsiFolder
        '
        Me.fnbXpsiFolder.BrowseButtonText = "Browse..."
        Me.fnbXpsiFolder.DefaultRootFolderName = ""
        Me.fnbXpsiFolder.EnableFolderNameEdit = False
        Me.fnbXpsiFolder.FolderName = ""
        Me.fnbXpsiFolder.LabelText = "XPSI Folder:"
        Me.fnbXpsiFolder.Location = New System.Drawing.Point(19, 25)
        Me.fnbXpsiFolder.Name = "fnbXpsiFolder"
        Me.fnbXpsiFolder.OpenDialogTitle = "Select the XPSI Folder"
        Me.fnbXpsiFolder.ShowClearButton = False
        Me.fnbXpsiFolder.Size = New System.Drawing.Size(627, 24)
        Me.fnbXpsiFolder.TabIndex = 0
        '
        'tpImportExport
        '
        Me.tpImportExport.Controls.Add(Me.GroupBox21)
        Me.tpImportExport.Controls.Add(Me.Label56)
        Me.tpImportExport.Location = New System.Drawing.Point(134, 4)
        Me.tpImportExport.Name = "tpImportExport"
        Me.tpImportExport.Padding = New System.Windows.Forms.Padding(3)
        Me.tpImportExport.Size = New System.Drawing.Size(706, 510)
        Me.tpImportExport.TabIndex = 13
        Me.tpImportExport.Text = "Import / Export Options"
        Me.tpImportExport.UseVisualStyleBackColor = True
        '
        'GroupBox21
        '
        Me.GroupBox21.Controls.Add(Me.Label58)
        Me.GroupBox21.Controls.Add(Me.Label57)
        Me.GroupBox21.Controls.Add(Me.btnExportOptions)
        Me.GroupBox21.Controls.Add(Me.btnImportOptions)
        Me.GroupBox21.Controls.Add(Me.btnLoadOfficeDefaults)
        Me.GroupBox21.Location = New System.Drawing.Point(13, 43)
        Me.GroupBox21.Name = "GroupBox21"
        Me.GroupBox21.Size = New System.Drawing.Size(652, 157)
        Me.GroupBox21.TabIndex = 41
        Me.GroupBox21.TabStop = False
        Me.GroupBox21.Text = "Import and Export Your Workstation Options"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(32, 91)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(365, 13)
        Me.Label58.TabIndex = 4
        Me.Label58.Text = "If set up by your administrator, you can load your Company's default settings."
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(32, 28)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(469, 13)
        Me.Label57.TabIndex = 3
        Me.Label57.Text = "You can Export some of the options in this form to a file to be imported onto a d" &
    "ifferent workstation."
        '
        'btnExportOptions
        '
        Me.btnExportOptions.Location = New System.Drawing.Point(82, 53)
        Me.btnExportOptions.Name = "btnExportOptions"
        Me.btnExportOptions.Size = New System.Drawing.Size(146, 23)
        Me.btnExportOptions.TabIndex = 2
        Me.btnExportOptions.Text = "Export Options to a File..."
        Me.btnExportOptions.UseVisualStyleBackColor = True
        '
        'btnImportOptions
        '
        Me.btnImportOptions.Location = New System.Drawing.Point(234, 53)
        Me.btnImportOptions.Name = "btnImportOptions"
        Me.btnImportOptions.Size = New System.Drawing.Size(146, 23)
        Me.btnImportOptions.TabIndex = 1
        Me.btnImportOptions.Text = "Import Options from a File..."
        Me.btnImportOptions.UseVisualStyleBackColor = True
        '
        'btnLoadOfficeDefaults
        '
        Me.btnLoadOfficeDefaults.Location = New System.Drawing.Point(82, 116)
        Me.btnLoadOfficeDefaults.Name = "btnLoadOfficeDefaults"
        Me.btnLoadOfficeDefaults.Size = New System.Drawing.Size(146, 23)
        Me.btnLoadOfficeDefaults.TabIndex = 0
        Me.btnLoadOfficeDefaults.Text = "Load Company Defaults"
        Me.btnLoadOfficeDefaults.UseVisualStyleBackColor = True
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.Location = New System.Drawing.Point(10, 10)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(225, 16)
        Me.Label56.TabIndex = 40
        Me.Label56.Text = "Import / Export Options to a File"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(700, 536)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(781, 536)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnCopyLocalFilesToServer
        '
        Me.btnCopyLocalFilesToServer.Location = New System.Drawing.Point(462, 60)
        Me.btnCopyLocalFilesToServer.Name = "btnCopyLocalFilesToServer"
        Me.btnCopyLocalFilesToServer.Size = New System.Drawing.Size(193, 23)
        Me.btnCopyLocalFilesToServer.TabIndex = 13
        Me.btnCopyLocalFilesToServer.Text = "Copy Local Files To Server"
        Me.btnCopyLocalFilesToServer.UseVisualStyleBackColor = True
        '
        'frmStudioOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(868, 571)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.tcOptions)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStudioOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Aldenor Studio Options"
        Me.tcOptions.ResumeLayout(False)
        Me.tbpWorkstation.ResumeLayout(False)
        Me.tbpWorkstation.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        CType(Me.nudAutoSyncFilesTabFrequency, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        CType(Me.nudAutosave, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.nudMruProjectCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpLocalFiles.ResumeLayout(False)
        Me.tbpLocalFiles.PerformLayout()
        Me.grpLocalFileUsageAlert.ResumeLayout(False)
        Me.grpLocalFileUsageAlert.PerformLayout()
        CType(Me.nudLocalFileAlertGb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpServer.ResumeLayout(False)
        Me.tbpServer.PerformLayout()
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        Me.grpProxySettings.ResumeLayout(False)
        Me.grpProxySettings.PerformLayout()
        CType(Me.nudProxyPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.tbpConnectivity.ResumeLayout(False)
        Me.tbpConnectivity.PerformLayout()
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        CType(Me.nudMinimumNetworkSpeedForHighInK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.nudProjectUploadTimeoutSeconds, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPmServerTimeoutSeconds, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSqlServerTimeoutSeconds, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudFileServerTimeoutSeconds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpPartsDatabase.ResumeLayout(False)
        Me.tbpPartsDatabase.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.grpPartsDatabaseDeveloper.ResumeLayout(False)
        Me.grpPartsDatabaseDeveloper.PerformLayout()
        Me.tbpDesignerSuite.ResumeLayout(False)
        Me.tbpDesignerSuite.PerformLayout()
        Me.GroupBox23.ResumeLayout(False)
        Me.GroupBox23.PerformLayout()
        Me.GroupBox22.ResumeLayout(False)
        Me.GroupBox22.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpDsTemplateFiles.ResumeLayout(False)
        Me.grpDsTemplateFiles.PerformLayout()
        Me.grpDsDiagnostic.ResumeLayout(False)
        Me.grpDsDiagnostic.PerformLayout()
        Me.tbpTemplateFiles.ResumeLayout(False)
        Me.tbpTemplateFiles.PerformLayout()
        Me.tbpSystemLibrary.ResumeLayout(False)
        Me.tbpSystemLibrary.PerformLayout()
        Me.tbpPdfFiles.ResumeLayout(False)
        Me.tbpPdfFiles.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.grpPdfFolders.ResumeLayout(False)
        Me.grpPdfFolders.PerformLayout()
        Me.tbpPdfGenerator.ResumeLayout(False)
        Me.tbpPdfGenerator.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.grpGhostscript.ResumeLayout(False)
        Me.grpGhostscript.PerformLayout()
        Me.tbpEstimating.ResumeLayout(False)
        Me.tbpEstimating.PerformLayout()
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox20.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.tbpPrometheus.ResumeLayout(False)
        Me.tbpPrometheus.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.tbpOtherSoftware.ResumeLayout(False)
        Me.tbpOtherSoftware.PerformLayout()
        Me.grpPdfEditor.ResumeLayout(False)
        Me.grpPdfEditor.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        CType(Me.nudWptTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpXpsi.ResumeLayout(False)
        Me.grpXpsi.PerformLayout()
        Me.tpImportExport.ResumeLayout(False)
        Me.tpImportExport.PerformLayout()
        Me.GroupBox21.ResumeLayout(False)
        Me.GroupBox21.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
