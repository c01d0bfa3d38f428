Partial Public Class frmStudio
   Inherits System.Windows.Forms.Form

   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.  
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()>
   Private Sub InitializeComponent()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStudio))
      Me.StatusStrip = New System.Windows.Forms.StatusStrip()
      Me.btnConnection = New System.Windows.Forms.ToolStripDropDownButton()
      Me.lblNetworkStatus = New System.Windows.Forms.ToolStripStatusLabel()
      Me.lblStatusBackground = New System.Windows.Forms.ToolStripStatusLabel()
      Me.lblMemory = New System.Windows.Forms.ToolStripStatusLabel()
      Me.tspMain = New System.Windows.Forms.ToolStrip()
      Me.tsbOpenProject = New System.Windows.Forms.ToolStripButton()
      Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
      Me.tsbBack = New System.Windows.Forms.ToolStripButton()
      Me.tsbForward = New System.Windows.Forms.ToolStripButton()
      Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
      Me.tsbCut = New System.Windows.Forms.ToolStripButton()
      Me.tsbCopy = New System.Windows.Forms.ToolStripButton()
      Me.tsbPaste = New System.Windows.Forms.ToolStripButton()
      Me.tsbDelete = New System.Windows.Forms.ToolStripButton()
      Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
      Me.tsbRefresh = New System.Windows.Forms.ToolStripButton()
      Me.tsbRecycledItems = New System.Windows.Forms.ToolStripButton()
      Me.tsbClipboard = New System.Windows.Forms.ToolStripButton()
      Me.mspMain = New System.Windows.Forms.MenuStrip()
      Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuFileNewProject = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuFileOpenProject = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuFileCloseProject = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuFileOpenCloseSeparator = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuFileSaveProject = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuFileSaveSeparator = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuFileAddProjectServer = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuFileDownloadAllFiles = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuFileRefreshIndexes = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuFileUploadAllFiles = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuFileServerSynchSeperator = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuFileCheckOut = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuFileCheckIn = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuFileCheckoutSeperator = New System.Windows.Forms.ToolStripSeparator()
      Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.PrintPreviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuFilePrintSeparator = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuFileRecentProjects = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuFileFavoriteProjects = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuFileProjectsSeparator = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuFileRemoteLogin = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuFileRemoteLoginSeparator = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuFileLicense = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuFileLicenseSeparator = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuEditUndo = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuEditRedo = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuEditCut = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuEditCopy = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuEditPaste = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuEditDelete = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
      Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuViewToolbar = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuViewStatusBar = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuViewProjectView = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuViewNetworkView = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuViewPropertiesTab = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuViewEmailsTab = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuViewTasksTab = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuViewPermissionsTab = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuViewFileSynchStatus = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuViewFileVersionNumber = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuViewFileDocumentState = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuViewIdNumbers = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuViewPropertyNames = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuViewDeviceDisplayFormats = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuViewClipboard = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuViewRecycledItems = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuViewFileSubscriptions = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsParts = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsBrowseAllParts = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsBrowseValves = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsBrowseSensors = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator27 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuToolsUserParts = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsUserPackages = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsUserPartImages = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuToolsReports = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsReportsSignatures = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuToolsSearchFiles = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsSearchFilesSeparator = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuToolsLibraries = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsLibrariesMfSystemLibrary = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuToolsPrometheus = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsPrometheusSystemEditor = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsPrometheusSeparator = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuToolsManagementBeta = New System.Windows.Forms.ToolStripMenuItem()
      Me.ReportsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperBobLaborForcastReport = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperBobRevenueForcastReport = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperBobSalesForcastReport = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperBobBbTester = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperBobCms = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsDiagnostic = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsDiagnosticActuatorShapeUtilities = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsDiagnosticConstellationShapeUtilities = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsDiagnosticExtPropShapeUtilities = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsDiagnosticMfPropertiesExport = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsDiagnosticSeparator = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuToolsCheckForUpdates = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuToolsOptions = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuSpecialCase = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuAdmin = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuAdminUserManagement = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuAdminPermissionsManagement = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuAdminSeparator1 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuAdminPartsDatabase = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuAdminLibraries = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuAdminSeparator2 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuAdminServerConfiguration = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuAdminEnterpriseServerManagement = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuAdminManagementModule = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuAdminCloudAccounts = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuAdminSeparator3 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuAdminWindowsService = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuAdminTaskScheduler = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuAdminSeparator4 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuAdminEmergencyRecover = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloper = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperCustomerAccounts = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperViewExceptions = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperBuildTools = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDevTaskReports = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
      Me.StudioUtilitiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperToggleDeveloperFlag = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperToggleSeBranchFlag = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperHideDeveloperMenu = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperToggleShowSystemPropertiesTab = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperViewFileSyncStatus = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuViewCustomScheduleRowNodes = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperToggleEstCalcFlag = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator30 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperChangeServer = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperDisconnectProject = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator32 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperStencilErrors = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperStencilReports = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperClearPzCache = New System.Windows.Forms.ToolStripMenuItem()
      Me.DSUtilitiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.TestbenchesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperDsUcTestBench = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperConstellationTestbench = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperDsControllerCompiler = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator34 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperDsStencilUtilities = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperActuatorShapeUtilities = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperConstellationShapeUtilities = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperExtPropShapeUtilities = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator33 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperControllerUtilities = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator25 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperTzWorkbench = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperWebServerTestBench = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperTaskScheduler = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator37 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperPzMgr = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperPzMgrBob = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperPzMgrOld = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperPzMgrEditParts = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperPzMgrAddCustomUserPart = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperPzMgrEditCompanies = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperPzMgrExportToExcel = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperPzMgrUpdateFromExcel = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperPzMgrAddSubRecords = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperPzMgrCacheToMdb = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperPzMgrCacheToDs = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperPzMgrValidateSchema = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperPzMgrImportTac = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperPzMgrTest1 = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperPzMgrClearCache = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperSqlDocumenter = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperAccessDbTimeTests = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperQtClassBrowser = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperQtUtilities = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator36 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperPrometheusTester = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperExpressionTester = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperPzExtProps = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperWorkPlaceTechUtilities = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDevGcCollect = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator26 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuDeveloperSteve = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperSteveTest = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperEldefen = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperClearTreeHistory = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperBob = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperBobTest = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperBobPromethiusTestbench = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperBobSmartEdge = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperJesse = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperJesseTest = New System.Windows.Forms.ToolStripMenuItem()
      Me.ScheduleColumnSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.TestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperRoss = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperFileDownload = New System.Windows.Forms.ToolStripMenuItem()
      Me.RyanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperRyanTest = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperJonBrowserActuators = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperJonTest = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperJonBrowseActuators = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperJonBrowseActuators2 = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperDon = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperDonBox = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDonTestCloudServerFunctions = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperDonDon = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDonTableLayoutTest = New System.Windows.Forms.ToolStripMenuItem()
      Me.JohnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperJohnVSTProject = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperAustin = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuDeveloperAustinTest = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuHelpUsersGuide = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuHelpEstimatingGuide = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuHelpServiceEstimating = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuHelpDesignerUsersGuide = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator24 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuHelpSetupGuide = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuHelpExpressionLanguage = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuHelpUpgradeDs2005Guide = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator38 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuHelpProjectBuilder = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuHelpSeparatorProjectBuilder = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuHelpEmailPartSupport = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuHelpEmailAdmins = New System.Windows.Forms.ToolStripMenuItem()
      Me.mnuHelpTeamviewer = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuHelpReleaseNotes = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripSeparator31 = New System.Windows.Forms.ToolStripSeparator()
      Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
      Me.ToolStripContainer = New System.Windows.Forms.ToolStripContainer()
      Me.pnlPropertyTabs = New Aldenor.Qt.UI.Application.VeltaLiaPanel()
      Me.tcTopTabControl = New System.Windows.Forms.TabControl()
      Me.Splitter3 = New System.Windows.Forms.Splitter()
      Me.pnlNetworkView = New Aldenor.Qt.UI.Application.VeltaLiaPanel()
      Me.tvNetworkView = New Aldenor.Qt.UI.Tree.VeltaLiaTreeView()
      Me.Splitter2 = New System.Windows.Forms.Splitter()
      Me.pnlProjectView = New Aldenor.Qt.UI.Application.VeltaLiaPanel()
      Me.tvProjectView = New Aldenor.Qt.UI.Tree.VeltaLiaTreeView()
      Me.Splitter1 = New System.Windows.Forms.Splitter()
      Me.pnlToolbox = New Aldenor.Qt.UI.Application.VeltaLiaPanel()
      Me.tvToolbox = New Aldenor.Qt.UI.Tree.VeltaLiaTreeView()
      Me.tsView = New System.Windows.Forms.ToolStrip()
      Me.tsbToggleToolbox = New System.Windows.Forms.ToolStripButton()
      Me.tsSeperatorView = New System.Windows.Forms.ToolStripSeparator()
      Me.tsbToggleProjectView = New System.Windows.Forms.ToolStripButton()
      Me.tsbToggleNetworkView = New System.Windows.Forms.ToolStripButton()
      Me.tspEstimating = New System.Windows.Forms.ToolStrip()
      Me.tsbEstimateSummary = New System.Windows.Forms.ToolStripButton()
      Me.ToolStripSeparator23 = New System.Windows.Forms.ToolStripSeparator()
      Me.tsbEstimateAddArea = New System.Windows.Forms.ToolStripButton()
      Me.tsbEstimateAddSystem = New System.Windows.Forms.ToolStripButton()
      Me.tspIncludeExcludeInEstimate = New System.Windows.Forms.ToolStripButton()
      Me.mnuDeveloperSteveCalendar = New System.Windows.Forms.ToolStripMenuItem()
      Me.StatusStrip.SuspendLayout()
      Me.tspMain.SuspendLayout()
      Me.mspMain.SuspendLayout()
      Me.ToolStripContainer.BottomToolStripPanel.SuspendLayout()
      Me.ToolStripContainer.ContentPanel.SuspendLayout()
      Me.ToolStripContainer.LeftToolStripPanel.SuspendLayout()
      Me.ToolStripContainer.TopToolStripPanel.SuspendLayout()
      Me.ToolStripContainer.SuspendLayout()
      Me.pnlPropertyTabs.SuspendLayout()
      Me.pnlNetworkView.SuspendLayout()
      Me.pnlProjectView.SuspendLayout()
      Me.pnlToolbox.SuspendLayout()
      Me.tsView.SuspendLayout()
      Me.tspEstimating.SuspendLayout()
      Me.SuspendLayout()
      '
      'StatusStrip
      '
      Me.StatusStrip.Dock = System.Windows.Forms.DockStyle.None
      Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnConnection, Me.lblNetworkStatus, Me.lblStatusBackground, Me.lblMemory})
      Me.StatusStrip.Location = New System.Drawing.Point(0, 0)
      Me.StatusStrip.Name = "StatusStrip"
      Me.StatusStrip.Size = New System.Drawing.Size(978, 22)
      Me.StatusStrip.TabIndex = 6
      Me.StatusStrip.Text = "StatusStrip"
      '
      'btnConnection
      '
      Me.btnConnection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.btnConnection.Image = CType(resources.GetObject("btnConnection.Image"), System.Drawing.Image)
      Me.btnConnection.ImageTransparentColor = System.Drawing.Color.White
      Me.btnConnection.Name = "btnConnection"
      Me.btnConnection.ShowDropDownArrow = False
      Me.btnConnection.Size = New System.Drawing.Size(20, 20)
      Me.btnConnection.Text = "Reconnect"
      '
      'lblNetworkStatus
      '
      Me.lblNetworkStatus.BorderStyle = System.Windows.Forms.Border3DStyle.Bump
      Me.lblNetworkStatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
      Me.lblNetworkStatus.Name = "lblNetworkStatus"
      Me.lblNetworkStatus.Size = New System.Drawing.Size(79, 17)
      Me.lblNetworkStatus.Text = "Disconnected"
      '
      'lblStatusBackground
      '
      Me.lblStatusBackground.ForeColor = System.Drawing.Color.Black
      Me.lblStatusBackground.Name = "lblStatusBackground"
      Me.lblStatusBackground.Padding = New System.Windows.Forms.Padding(60, 0, 0, 0)
      Me.lblStatusBackground.Size = New System.Drawing.Size(176, 17)
      Me.lblStatusBackground.Text = "lblStatusBackground"
      '
      'lblMemory
      '
      Me.lblMemory.Name = "lblMemory"
      Me.lblMemory.Size = New System.Drawing.Size(688, 17)
      Me.lblMemory.Spring = True
      Me.lblMemory.Text = "Handles:"
      Me.lblMemory.TextAlign = System.Drawing.ContentAlignment.MiddleRight
      Me.lblMemory.Visible = False
      '
      'tspMain
      '
      Me.tspMain.Anchor = System.Windows.Forms.AnchorStyles.Left
      Me.tspMain.Dock = System.Windows.Forms.DockStyle.None
      Me.tspMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
      Me.tspMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbOpenProject, Me.ToolStripSeparator3, Me.tsbBack, Me.tsbForward, Me.ToolStripSeparator9, Me.tsbCut, Me.tsbCopy, Me.tsbPaste, Me.tsbDelete, Me.ToolStripSeparator7, Me.tsbRefresh, Me.tsbRecycledItems, Me.tsbClipboard})
      Me.tspMain.Location = New System.Drawing.Point(3, 24)
      Me.tspMain.Name = "tspMain"
      Me.tspMain.Size = New System.Drawing.Size(327, 25)
      Me.tspMain.TabIndex = 0
      Me.tspMain.Text = "ToolStrip1"
      '
      'tsbOpenProject
      '
      Me.tsbOpenProject.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbOpenProject.Image = CType(resources.GetObject("tsbOpenProject.Image"), System.Drawing.Image)
      Me.tsbOpenProject.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbOpenProject.Name = "tsbOpenProject"
      Me.tsbOpenProject.Size = New System.Drawing.Size(23, 22)
      Me.tsbOpenProject.Text = "Open Project"
      '
      'ToolStripSeparator3
      '
      Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
      Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
      '
      'tsbBack
      '
      Me.tsbBack.Enabled = False
      Me.tsbBack.Image = CType(resources.GetObject("tsbBack.Image"), System.Drawing.Image)
      Me.tsbBack.ImageTransparentColor = System.Drawing.Color.Black
      Me.tsbBack.Name = "tsbBack"
      Me.tsbBack.Size = New System.Drawing.Size(52, 22)
      Me.tsbBack.Text = "Back"
      Me.tsbBack.ToolTipText = "Back to Previous Item"
      '
      'tsbForward
      '
      Me.tsbForward.Enabled = False
      Me.tsbForward.Image = CType(resources.GetObject("tsbForward.Image"), System.Drawing.Image)
      Me.tsbForward.ImageTransparentColor = System.Drawing.Color.Black
      Me.tsbForward.Name = "tsbForward"
      Me.tsbForward.Size = New System.Drawing.Size(70, 22)
      Me.tsbForward.Text = "Forward"
      '
      'ToolStripSeparator9
      '
      Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
      Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
      '
      'tsbCut
      '
      Me.tsbCut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbCut.Enabled = False
      Me.tsbCut.Image = My.Resources.FormIcons.Cut
      Me.tsbCut.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbCut.Name = "tsbCut"
      Me.tsbCut.Size = New System.Drawing.Size(23, 22)
      Me.tsbCut.Text = "Cut"
      '
      'tsbCopy
      '
      Me.tsbCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbCopy.Enabled = False
      Me.tsbCopy.Image = My.Resources.FormIcons.Copy
      Me.tsbCopy.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbCopy.Name = "tsbCopy"
      Me.tsbCopy.Size = New System.Drawing.Size(23, 22)
      Me.tsbCopy.Text = "Copy"
      '
      'tsbPaste
      '
      Me.tsbPaste.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbPaste.Enabled = False
      Me.tsbPaste.Image = My.Resources.FormIcons.Paste
      Me.tsbPaste.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbPaste.Name = "tsbPaste"
      Me.tsbPaste.Size = New System.Drawing.Size(23, 22)
      Me.tsbPaste.Text = "Paste"
      '
      'tsbDelete
      '
      Me.tsbDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbDelete.Enabled = False
      Me.tsbDelete.Image = My.Resources.FormIcons.Delete
      Me.tsbDelete.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbDelete.Name = "tsbDelete"
      Me.tsbDelete.Size = New System.Drawing.Size(23, 22)
      Me.tsbDelete.Text = "Delete"
      '
      'ToolStripSeparator7
      '
      Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
      Me.ToolStripSeparator7.Size = New System.Drawing.Size(6, 25)
      '
      'tsbRefresh
      '
      Me.tsbRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbRefresh.Image = CType(resources.GetObject("tsbRefresh.Image"), System.Drawing.Image)
      Me.tsbRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbRefresh.Name = "tsbRefresh"
      Me.tsbRefresh.Size = New System.Drawing.Size(23, 22)
      Me.tsbRefresh.Text = "Refresh"
      Me.tsbRefresh.ToolTipText = "Refresh"
      '
      'tsbRecycledItems
      '
      Me.tsbRecycledItems.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbRecycledItems.Image = My.Resources.FormIcons.Recycle
      Me.tsbRecycledItems.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbRecycledItems.Name = "tsbRecycledItems"
      Me.tsbRecycledItems.Size = New System.Drawing.Size(23, 22)
      Me.tsbRecycledItems.Text = "Recycled Items"
      '
      'tsbClipboard
      '
      Me.tsbClipboard.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbClipboard.Image = CType(resources.GetObject("tsbClipboard.Image"), System.Drawing.Image)
      Me.tsbClipboard.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbClipboard.Name = "tsbClipboard"
      Me.tsbClipboard.Size = New System.Drawing.Size(23, 22)
      Me.tsbClipboard.Text = "Clipboard"
      '
      'mspMain
      '
      Me.mspMain.Dock = System.Windows.Forms.DockStyle.None
      Me.mspMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuView, Me.mnuTools, Me.mnuSpecialCase, Me.mnuAdmin, Me.mnuDeveloper, Me.mnuHelp})
      Me.mspMain.Location = New System.Drawing.Point(0, 0)
      Me.mspMain.Name = "mspMain"
      Me.mspMain.Size = New System.Drawing.Size(978, 24)
      Me.mspMain.TabIndex = 0
      Me.mspMain.Text = "MenuStrip1"
      '
      'mnuFile
      '
      Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNewProject, Me.mnuFileOpenProject, Me.mnuFileCloseProject, Me.mnuFileOpenCloseSeparator, Me.mnuFileSaveProject, Me.mnuFileSaveSeparator, Me.mnuFileAddProjectServer, Me.mnuFileDownloadAllFiles, Me.mnuFileRefreshIndexes, Me.mnuFileUploadAllFiles, Me.mnuFileServerSynchSeperator, Me.mnuFileCheckOut, Me.mnuFileCheckIn, Me.mnuFileCheckoutSeperator, Me.PrintToolStripMenuItem, Me.PrintPreviewToolStripMenuItem, Me.mnuFilePrintSeparator, Me.mnuFileRecentProjects, Me.mnuFileFavoriteProjects, Me.mnuFileProjectsSeparator, Me.mnuFileRemoteLogin, Me.mnuFileRemoteLoginSeparator, Me.mnuFileLicense, Me.mnuFileLicenseSeparator, Me.mnuFileExit})
      Me.mnuFile.Name = "mnuFile"
      Me.mnuFile.Size = New System.Drawing.Size(37, 20)
      Me.mnuFile.Text = "&File"
      '
      'mnuFileNewProject
      '
      Me.mnuFileNewProject.Name = "mnuFileNewProject"
      Me.mnuFileNewProject.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
      Me.mnuFileNewProject.Size = New System.Drawing.Size(249, 22)
      Me.mnuFileNewProject.Text = "&New Project..."
      '
      'mnuFileOpenProject
      '
      Me.mnuFileOpenProject.Image = CType(resources.GetObject("mnuFileOpenProject.Image"), System.Drawing.Image)
      Me.mnuFileOpenProject.ImageTransparentColor = System.Drawing.Color.Black
      Me.mnuFileOpenProject.Name = "mnuFileOpenProject"
      Me.mnuFileOpenProject.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
      Me.mnuFileOpenProject.Size = New System.Drawing.Size(249, 22)
      Me.mnuFileOpenProject.Text = "&Open Project..."
      '
      'mnuFileCloseProject
      '
      Me.mnuFileCloseProject.Name = "mnuFileCloseProject"
      Me.mnuFileCloseProject.Size = New System.Drawing.Size(249, 22)
      Me.mnuFileCloseProject.Text = "&Close Project..."
      '
      'mnuFileOpenCloseSeparator
      '
      Me.mnuFileOpenCloseSeparator.Name = "mnuFileOpenCloseSeparator"
      Me.mnuFileOpenCloseSeparator.Size = New System.Drawing.Size(246, 6)
      '
      'mnuFileSaveProject
      '
      Me.mnuFileSaveProject.Enabled = False
      Me.mnuFileSaveProject.Image = CType(resources.GetObject("mnuFileSaveProject.Image"), System.Drawing.Image)
      Me.mnuFileSaveProject.ImageTransparentColor = System.Drawing.Color.Black
      Me.mnuFileSaveProject.Name = "mnuFileSaveProject"
      Me.mnuFileSaveProject.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
      Me.mnuFileSaveProject.Size = New System.Drawing.Size(249, 22)
      Me.mnuFileSaveProject.Text = "&Save Project"
      '
      'mnuFileSaveSeparator
      '
      Me.mnuFileSaveSeparator.Name = "mnuFileSaveSeparator"
      Me.mnuFileSaveSeparator.Size = New System.Drawing.Size(246, 6)
      '
      'mnuFileAddProjectServer
      '
      Me.mnuFileAddProjectServer.Name = "mnuFileAddProjectServer"
      Me.mnuFileAddProjectServer.Size = New System.Drawing.Size(249, 22)
      Me.mnuFileAddProjectServer.Text = "&Add Project To Server..."
      '
      'mnuFileDownloadAllFiles
      '
      Me.mnuFileDownloadAllFiles.Name = "mnuFileDownloadAllFiles"
      Me.mnuFileDownloadAllFiles.Size = New System.Drawing.Size(249, 22)
      Me.mnuFileDownloadAllFiles.Text = "&Download All Files From Server..."
      '
      'mnuFileRefreshIndexes
      '
      Me.mnuFileRefreshIndexes.Name = "mnuFileRefreshIndexes"
      Me.mnuFileRefreshIndexes.Size = New System.Drawing.Size(249, 22)
      Me.mnuFileRefreshIndexes.Text = "&Refresh All Indexes From Server..."
      '
      'mnuFileUploadAllFiles
      '
      Me.mnuFileUploadAllFiles.Name = "mnuFileUploadAllFiles"
      Me.mnuFileUploadAllFiles.Size = New System.Drawing.Size(249, 22)
      Me.mnuFileUploadAllFiles.Text = "&Upload Changed Files To Server..."
      '
      'mnuFileServerSynchSeperator
      '
      Me.mnuFileServerSynchSeperator.Name = "mnuFileServerSynchSeperator"
      Me.mnuFileServerSynchSeperator.Size = New System.Drawing.Size(246, 6)
      '
      'mnuFileCheckOut
      '
      Me.mnuFileCheckOut.Name = "mnuFileCheckOut"
      Me.mnuFileCheckOut.Size = New System.Drawing.Size(249, 22)
      Me.mnuFileCheckOut.Text = "C&heck Out Project..."
      Me.mnuFileCheckOut.Visible = False
      '
      'mnuFileCheckIn
      '
      Me.mnuFileCheckIn.Name = "mnuFileCheckIn"
      Me.mnuFileCheckIn.Size = New System.Drawing.Size(249, 22)
      Me.mnuFileCheckIn.Text = "Check &In Project..."
      Me.mnuFileCheckIn.Visible = False
      '
      'mnuFileCheckoutSeperator
      '
      Me.mnuFileCheckoutSeperator.Name = "mnuFileCheckoutSeperator"
      Me.mnuFileCheckoutSeperator.Size = New System.Drawing.Size(246, 6)
      '
      'PrintToolStripMenuItem
      '
      Me.PrintToolStripMenuItem.Enabled = False
      Me.PrintToolStripMenuItem.Image = CType(resources.GetObject("PrintToolStripMenuItem.Image"), System.Drawing.Image)
      Me.PrintToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Black
      Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
      Me.PrintToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
      Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(249, 22)
      Me.PrintToolStripMenuItem.Text = "&Print"
      Me.PrintToolStripMenuItem.Visible = False
      '
      'PrintPreviewToolStripMenuItem
      '
      Me.PrintPreviewToolStripMenuItem.Enabled = False
      Me.PrintPreviewToolStripMenuItem.Image = CType(resources.GetObject("PrintPreviewToolStripMenuItem.Image"), System.Drawing.Image)
      Me.PrintPreviewToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Black
      Me.PrintPreviewToolStripMenuItem.Name = "PrintPreviewToolStripMenuItem"
      Me.PrintPreviewToolStripMenuItem.Size = New System.Drawing.Size(249, 22)
      Me.PrintPreviewToolStripMenuItem.Text = "Print Pre&view"
      Me.PrintPreviewToolStripMenuItem.Visible = False
      '
      'mnuFilePrintSeparator
      '
      Me.mnuFilePrintSeparator.Name = "mnuFilePrintSeparator"
      Me.mnuFilePrintSeparator.Size = New System.Drawing.Size(246, 6)
      Me.mnuFilePrintSeparator.Visible = False
      '
      'mnuFileRecentProjects
      '
      Me.mnuFileRecentProjects.Name = "mnuFileRecentProjects"
      Me.mnuFileRecentProjects.Size = New System.Drawing.Size(249, 22)
      Me.mnuFileRecentProjects.Text = "Re&cent Projects"
      '
      'mnuFileFavoriteProjects
      '
      Me.mnuFileFavoriteProjects.Name = "mnuFileFavoriteProjects"
      Me.mnuFileFavoriteProjects.Size = New System.Drawing.Size(249, 22)
      Me.mnuFileFavoriteProjects.Text = "&Favorite Projects"
      '
      'mnuFileProjectsSeparator
      '
      Me.mnuFileProjectsSeparator.Name = "mnuFileProjectsSeparator"
      Me.mnuFileProjectsSeparator.Size = New System.Drawing.Size(246, 6)
      '
      'mnuFileRemoteLogin
      '
      Me.mnuFileRemoteLogin.Name = "mnuFileRemoteLogin"
      Me.mnuFileRemoteLogin.Size = New System.Drawing.Size(249, 22)
      Me.mnuFileRemoteLogin.Text = "Remote &Login..."
      '
      'mnuFileRemoteLoginSeparator
      '
      Me.mnuFileRemoteLoginSeparator.Name = "mnuFileRemoteLoginSeparator"
      Me.mnuFileRemoteLoginSeparator.Size = New System.Drawing.Size(246, 6)
      '
      'mnuFileLicense
      '
      Me.mnuFileLicense.Name = "mnuFileLicense"
      Me.mnuFileLicense.Size = New System.Drawing.Size(249, 22)
      Me.mnuFileLicense.Text = "Product &License Registration..."
      '
      'mnuFileLicenseSeparator
      '
      Me.mnuFileLicenseSeparator.Name = "mnuFileLicenseSeparator"
      Me.mnuFileLicenseSeparator.Size = New System.Drawing.Size(246, 6)
      '
      'mnuFileExit
      '
      Me.mnuFileExit.Name = "mnuFileExit"
      Me.mnuFileExit.Size = New System.Drawing.Size(249, 22)
      Me.mnuFileExit.Text = "E&xit"
      '
      'mnuEdit
      '
      Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditUndo, Me.mnuEditRedo, Me.ToolStripSeparator4, Me.mnuEditCut, Me.mnuEditCopy, Me.mnuEditPaste, Me.mnuEditDelete, Me.ToolStripSeparator5, Me.SelectAllToolStripMenuItem})
      Me.mnuEdit.Name = "mnuEdit"
      Me.mnuEdit.Size = New System.Drawing.Size(39, 20)
      Me.mnuEdit.Text = "&Edit"
      '
      'mnuEditUndo
      '
      Me.mnuEditUndo.Enabled = False
      Me.mnuEditUndo.Image = My.Resources.FormIcons.Undo
      Me.mnuEditUndo.ImageTransparentColor = System.Drawing.Color.Fuchsia
      Me.mnuEditUndo.Name = "mnuEditUndo"
      Me.mnuEditUndo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
      Me.mnuEditUndo.Size = New System.Drawing.Size(164, 22)
      Me.mnuEditUndo.Text = "&Undo"
      '
      'mnuEditRedo
      '
      Me.mnuEditRedo.Enabled = False
      Me.mnuEditRedo.Image = My.Resources.FormIcons.Redo
      Me.mnuEditRedo.ImageTransparentColor = System.Drawing.Color.Fuchsia
      Me.mnuEditRedo.Name = "mnuEditRedo"
      Me.mnuEditRedo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
      Me.mnuEditRedo.Size = New System.Drawing.Size(164, 22)
      Me.mnuEditRedo.Text = "&Redo"
      '
      'ToolStripSeparator4
      '
      Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
      Me.ToolStripSeparator4.Size = New System.Drawing.Size(161, 6)
      '
      'mnuEditCut
      '
      Me.mnuEditCut.Enabled = False
      Me.mnuEditCut.Image = My.Resources.FormIcons.Cut
      Me.mnuEditCut.ImageTransparentColor = System.Drawing.Color.Fuchsia
      Me.mnuEditCut.Name = "mnuEditCut"
      Me.mnuEditCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
      Me.mnuEditCut.Size = New System.Drawing.Size(164, 22)
      Me.mnuEditCut.Text = "Cu&t"
      '
      'mnuEditCopy
      '
      Me.mnuEditCopy.Enabled = False
      Me.mnuEditCopy.Image = My.Resources.FormIcons.Copy
      Me.mnuEditCopy.ImageTransparentColor = System.Drawing.Color.Fuchsia
      Me.mnuEditCopy.Name = "mnuEditCopy"
      Me.mnuEditCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
      Me.mnuEditCopy.Size = New System.Drawing.Size(164, 22)
      Me.mnuEditCopy.Text = "&Copy"
      '
      'mnuEditPaste
      '
      Me.mnuEditPaste.Enabled = False
      Me.mnuEditPaste.Image = My.Resources.FormIcons.Paste
      Me.mnuEditPaste.ImageTransparentColor = System.Drawing.Color.Fuchsia
      Me.mnuEditPaste.Name = "mnuEditPaste"
      Me.mnuEditPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
      Me.mnuEditPaste.Size = New System.Drawing.Size(164, 22)
      Me.mnuEditPaste.Text = "&Paste"
      '
      'mnuEditDelete
      '
      Me.mnuEditDelete.Enabled = False
      Me.mnuEditDelete.Image = My.Resources.FormIcons.Delete
      Me.mnuEditDelete.ImageTransparentColor = System.Drawing.Color.Fuchsia
      Me.mnuEditDelete.Name = "mnuEditDelete"
      Me.mnuEditDelete.Size = New System.Drawing.Size(164, 22)
      Me.mnuEditDelete.Text = "Delete"
      '
      'ToolStripSeparator5
      '
      Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
      Me.ToolStripSeparator5.Size = New System.Drawing.Size(161, 6)
      '
      'SelectAllToolStripMenuItem
      '
      Me.SelectAllToolStripMenuItem.Enabled = False
      Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
      Me.SelectAllToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
      Me.SelectAllToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
      Me.SelectAllToolStripMenuItem.Text = "Select &All"
      '
      'mnuView
      '
      Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewToolbar, Me.mnuViewStatusBar, Me.mnuViewProjectView, Me.mnuViewNetworkView, Me.ToolStripSeparator15, Me.mnuViewPropertiesTab, Me.mnuViewEmailsTab, Me.mnuViewTasksTab, Me.mnuViewPermissionsTab, Me.ToolStripMenuItem2, Me.mnuViewFileSynchStatus, Me.mnuViewFileVersionNumber, Me.mnuViewFileDocumentState, Me.mnuViewIdNumbers, Me.mnuViewPropertyNames, Me.ToolStripSeparator12, Me.mnuViewDeviceDisplayFormats, Me.ToolStripSeparator10, Me.mnuViewClipboard, Me.mnuViewRecycledItems, Me.mnuViewFileSubscriptions})
      Me.mnuView.Name = "mnuView"
      Me.mnuView.Size = New System.Drawing.Size(44, 20)
      Me.mnuView.Text = "&View"
      '
      'mnuViewToolbar
      '
      Me.mnuViewToolbar.Checked = True
      Me.mnuViewToolbar.CheckState = System.Windows.Forms.CheckState.Checked
      Me.mnuViewToolbar.Name = "mnuViewToolbar"
      Me.mnuViewToolbar.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewToolbar.Text = "&Toolbar"
      '
      'mnuViewStatusBar
      '
      Me.mnuViewStatusBar.Checked = True
      Me.mnuViewStatusBar.CheckState = System.Windows.Forms.CheckState.Checked
      Me.mnuViewStatusBar.Name = "mnuViewStatusBar"
      Me.mnuViewStatusBar.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewStatusBar.Text = "Status &Bar"
      '
      'mnuViewProjectView
      '
      Me.mnuViewProjectView.Checked = True
      Me.mnuViewProjectView.CheckState = System.Windows.Forms.CheckState.Checked
      Me.mnuViewProjectView.Name = "mnuViewProjectView"
      Me.mnuViewProjectView.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewProjectView.Text = "&Project View"
      '
      'mnuViewNetworkView
      '
      Me.mnuViewNetworkView.Checked = True
      Me.mnuViewNetworkView.CheckState = System.Windows.Forms.CheckState.Checked
      Me.mnuViewNetworkView.Name = "mnuViewNetworkView"
      Me.mnuViewNetworkView.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewNetworkView.Text = "&Network View"
      '
      'ToolStripSeparator15
      '
      Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
      Me.ToolStripSeparator15.Size = New System.Drawing.Size(202, 6)
      '
      'mnuViewPropertiesTab
      '
      Me.mnuViewPropertiesTab.Name = "mnuViewPropertiesTab"
      Me.mnuViewPropertiesTab.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewPropertiesTab.Text = "Properties Tab"
      '
      'mnuViewEmailsTab
      '
      Me.mnuViewEmailsTab.Name = "mnuViewEmailsTab"
      Me.mnuViewEmailsTab.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewEmailsTab.Text = "Emails Tab"
      '
      'mnuViewTasksTab
      '
      Me.mnuViewTasksTab.Name = "mnuViewTasksTab"
      Me.mnuViewTasksTab.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewTasksTab.Text = "Notes and Tasks Tab"
      '
      'mnuViewPermissionsTab
      '
      Me.mnuViewPermissionsTab.Name = "mnuViewPermissionsTab"
      Me.mnuViewPermissionsTab.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewPermissionsTab.Text = "Permissions Tab"
      '
      'ToolStripMenuItem2
      '
      Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
      Me.ToolStripMenuItem2.Size = New System.Drawing.Size(202, 6)
      '
      'mnuViewFileSynchStatus
      '
      Me.mnuViewFileSynchStatus.Name = "mnuViewFileSynchStatus"
      Me.mnuViewFileSynchStatus.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewFileSynchStatus.Text = "File Synch Status"
      '
      'mnuViewFileVersionNumber
      '
      Me.mnuViewFileVersionNumber.Name = "mnuViewFileVersionNumber"
      Me.mnuViewFileVersionNumber.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewFileVersionNumber.Text = "File Version Number"
      '
      'mnuViewFileDocumentState
      '
      Me.mnuViewFileDocumentState.Name = "mnuViewFileDocumentState"
      Me.mnuViewFileDocumentState.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewFileDocumentState.Text = "File Document State"
      '
      'mnuViewIdNumbers
      '
      Me.mnuViewIdNumbers.Name = "mnuViewIdNumbers"
      Me.mnuViewIdNumbers.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewIdNumbers.Text = "Folder ID Numbers"
      '
      'mnuViewPropertyNames
      '
      Me.mnuViewPropertyNames.Name = "mnuViewPropertyNames"
      Me.mnuViewPropertyNames.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewPropertyNames.Text = "Property Names"
      '
      'ToolStripSeparator12
      '
      Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
      Me.ToolStripSeparator12.Size = New System.Drawing.Size(202, 6)
      '
      'mnuViewDeviceDisplayFormats
      '
      Me.mnuViewDeviceDisplayFormats.Name = "mnuViewDeviceDisplayFormats"
      Me.mnuViewDeviceDisplayFormats.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewDeviceDisplayFormats.Text = "Device Display Formats..."
      '
      'ToolStripSeparator10
      '
      Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
      Me.ToolStripSeparator10.Size = New System.Drawing.Size(202, 6)
      '
      'mnuViewClipboard
      '
      Me.mnuViewClipboard.Name = "mnuViewClipboard"
      Me.mnuViewClipboard.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewClipboard.Text = "Clipboard..."
      '
      'mnuViewRecycledItems
      '
      Me.mnuViewRecycledItems.Name = "mnuViewRecycledItems"
      Me.mnuViewRecycledItems.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewRecycledItems.Text = "Recycle Bin..."
      '
      'mnuViewFileSubscriptions
      '
      Me.mnuViewFileSubscriptions.Name = "mnuViewFileSubscriptions"
      Me.mnuViewFileSubscriptions.Size = New System.Drawing.Size(205, 22)
      Me.mnuViewFileSubscriptions.Text = "File Subscriptions..."
      '
      'mnuTools
      '
      Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsParts, Me.ToolStripSeparator1, Me.mnuToolsReports, Me.ToolStripSeparator2, Me.mnuToolsSearchFiles, Me.mnuToolsSearchFilesSeparator, Me.mnuToolsLibraries, Me.ToolStripSeparator22, Me.mnuToolsPrometheus, Me.mnuToolsPrometheusSeparator, Me.mnuToolsManagementBeta, Me.mnuToolsDiagnostic, Me.mnuToolsDiagnosticSeparator, Me.mnuToolsCheckForUpdates, Me.mnuToolsOptions})
      Me.mnuTools.Name = "mnuTools"
      Me.mnuTools.Size = New System.Drawing.Size(47, 20)
      Me.mnuTools.Text = "&Tools"
      '
      'mnuToolsParts
      '
      Me.mnuToolsParts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsBrowseAllParts, Me.mnuToolsBrowseValves, Me.mnuToolsBrowseSensors, Me.ToolStripSeparator27, Me.mnuToolsUserParts, Me.mnuToolsUserPackages, Me.mnuToolsUserPartImages})
      Me.mnuToolsParts.Name = "mnuToolsParts"
      Me.mnuToolsParts.Size = New System.Drawing.Size(180, 22)
      Me.mnuToolsParts.Text = "&Parts"
      '
      'mnuToolsBrowseAllParts
      '
      Me.mnuToolsBrowseAllParts.Name = "mnuToolsBrowseAllParts"
      Me.mnuToolsBrowseAllParts.Size = New System.Drawing.Size(233, 22)
      Me.mnuToolsBrowseAllParts.Text = "Browse &All Parts..."
      '
      'mnuToolsBrowseValves
      '
      Me.mnuToolsBrowseValves.Name = "mnuToolsBrowseValves"
      Me.mnuToolsBrowseValves.Size = New System.Drawing.Size(233, 22)
      Me.mnuToolsBrowseValves.Text = "Browse &Valves and Actuators..."
      '
      'mnuToolsBrowseSensors
      '
      Me.mnuToolsBrowseSensors.Name = "mnuToolsBrowseSensors"
      Me.mnuToolsBrowseSensors.Size = New System.Drawing.Size(233, 22)
      Me.mnuToolsBrowseSensors.Text = "Browse &Sensors..."
      '
      'ToolStripSeparator27
      '
      Me.ToolStripSeparator27.Name = "ToolStripSeparator27"
      Me.ToolStripSeparator27.Size = New System.Drawing.Size(230, 6)
      '
      'mnuToolsUserParts
      '
      Me.mnuToolsUserParts.Name = "mnuToolsUserParts"
      Me.mnuToolsUserParts.Size = New System.Drawing.Size(233, 22)
      Me.mnuToolsUserParts.Text = "Manage My Parts..."
      '
      'mnuToolsUserPackages
      '
      Me.mnuToolsUserPackages.Name = "mnuToolsUserPackages"
      Me.mnuToolsUserPackages.Size = New System.Drawing.Size(233, 22)
      Me.mnuToolsUserPackages.Text = "Manage My Packages..."
      '
      'mnuToolsUserPartImages
      '
      Me.mnuToolsUserPartImages.Name = "mnuToolsUserPartImages"
      Me.mnuToolsUserPartImages.Size = New System.Drawing.Size(233, 22)
      Me.mnuToolsUserPartImages.Text = "Manage My Part Images..."
      '
      'ToolStripSeparator1
      '
      Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
      Me.ToolStripSeparator1.Size = New System.Drawing.Size(177, 6)
      '
      'mnuToolsReports
      '
      Me.mnuToolsReports.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsReportsSignatures})
      Me.mnuToolsReports.Name = "mnuToolsReports"
      Me.mnuToolsReports.Size = New System.Drawing.Size(180, 22)
      Me.mnuToolsReports.Text = "Reports"
      '
      'mnuToolsReportsSignatures
      '
      Me.mnuToolsReportsSignatures.Name = "mnuToolsReportsSignatures"
      Me.mnuToolsReportsSignatures.Size = New System.Drawing.Size(162, 22)
      Me.mnuToolsReportsSignatures.Text = "Signature Report"
      '
      'ToolStripSeparator2
      '
      Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
      Me.ToolStripSeparator2.Size = New System.Drawing.Size(177, 6)
      '
      'mnuToolsSearchFiles
      '
      Me.mnuToolsSearchFiles.Name = "mnuToolsSearchFiles"
      Me.mnuToolsSearchFiles.Size = New System.Drawing.Size(180, 22)
      Me.mnuToolsSearchFiles.Text = "&Search Files..."
      Me.mnuToolsSearchFiles.Visible = False
      '
      'mnuToolsSearchFilesSeparator
      '
      Me.mnuToolsSearchFilesSeparator.Name = "mnuToolsSearchFilesSeparator"
      Me.mnuToolsSearchFilesSeparator.Size = New System.Drawing.Size(177, 6)
      Me.mnuToolsSearchFilesSeparator.Visible = False
      '
      'mnuToolsLibraries
      '
      Me.mnuToolsLibraries.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsLibrariesMfSystemLibrary})
      Me.mnuToolsLibraries.Name = "mnuToolsLibraries"
      Me.mnuToolsLibraries.Size = New System.Drawing.Size(180, 22)
      Me.mnuToolsLibraries.Text = "&Libraries"
      '
      'mnuToolsLibrariesMfSystemLibrary
      '
      Me.mnuToolsLibrariesMfSystemLibrary.Name = "mnuToolsLibrariesMfSystemLibrary"
      Me.mnuToolsLibrariesMfSystemLibrary.Size = New System.Drawing.Size(260, 22)
      Me.mnuToolsLibrariesMfSystemLibrary.Text = "Manage &Multi-File System Library..."
      '
      'ToolStripSeparator22
      '
      Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
      Me.ToolStripSeparator22.Size = New System.Drawing.Size(177, 6)
      '
      'mnuToolsPrometheus
      '
      Me.mnuToolsPrometheus.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsPrometheusSystemEditor})
      Me.mnuToolsPrometheus.Name = "mnuToolsPrometheus"
      Me.mnuToolsPrometheus.Size = New System.Drawing.Size(180, 22)
      Me.mnuToolsPrometheus.Text = "Pro&metheus"
      '
      'mnuToolsPrometheusSystemEditor
      '
      Me.mnuToolsPrometheusSystemEditor.Name = "mnuToolsPrometheusSystemEditor"
      Me.mnuToolsPrometheusSystemEditor.Size = New System.Drawing.Size(155, 22)
      Me.mnuToolsPrometheusSystemEditor.Text = "System &Editor..."
      '
      'mnuToolsPrometheusSeparator
      '
      Me.mnuToolsPrometheusSeparator.Name = "mnuToolsPrometheusSeparator"
      Me.mnuToolsPrometheusSeparator.Size = New System.Drawing.Size(177, 6)
      '
      'mnuToolsManagementBeta
      '
      Me.mnuToolsManagementBeta.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReportsToolStripMenuItem, Me.mnuDeveloperBobBbTester, Me.mnuDeveloperBobCms})
      Me.mnuToolsManagementBeta.Name = "mnuToolsManagementBeta"
      Me.mnuToolsManagementBeta.Size = New System.Drawing.Size(180, 22)
      Me.mnuToolsManagementBeta.Text = "Management Beta"
      '
      'ReportsToolStripMenuItem
      '
      Me.ReportsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeveloperBobLaborForcastReport, Me.mnuDeveloperBobRevenueForcastReport, Me.mnuDeveloperBobSalesForcastReport})
      Me.ReportsToolStripMenuItem.Name = "ReportsToolStripMenuItem"
      Me.ReportsToolStripMenuItem.Size = New System.Drawing.Size(190, 22)
      Me.ReportsToolStripMenuItem.Text = "Reports"
      '
      'mnuDeveloperBobLaborForcastReport
      '
      Me.mnuDeveloperBobLaborForcastReport.Name = "mnuDeveloperBobLaborForcastReport"
      Me.mnuDeveloperBobLaborForcastReport.Size = New System.Drawing.Size(198, 22)
      Me.mnuDeveloperBobLaborForcastReport.Text = "Labor Forcast Report"
      '
      'mnuDeveloperBobRevenueForcastReport
      '
      Me.mnuDeveloperBobRevenueForcastReport.Name = "mnuDeveloperBobRevenueForcastReport"
      Me.mnuDeveloperBobRevenueForcastReport.Size = New System.Drawing.Size(198, 22)
      Me.mnuDeveloperBobRevenueForcastReport.Text = "Revenue Forcast Report"
      '
      'mnuDeveloperBobSalesForcastReport
      '
      Me.mnuDeveloperBobSalesForcastReport.Name = "mnuDeveloperBobSalesForcastReport"
      Me.mnuDeveloperBobSalesForcastReport.Size = New System.Drawing.Size(198, 22)
      Me.mnuDeveloperBobSalesForcastReport.Text = "Sales Forcast Report"
      '
      'mnuDeveloperBobBbTester
      '
      Me.mnuDeveloperBobBbTester.Name = "mnuDeveloperBobBbTester"
      Me.mnuDeveloperBobBbTester.Size = New System.Drawing.Size(190, 22)
      Me.mnuDeveloperBobBbTester.Text = "Quote Log"
      '
      'mnuDeveloperBobCms
      '
      Me.mnuDeveloperBobCms.Name = "mnuDeveloperBobCms"
      Me.mnuDeveloperBobCms.Size = New System.Drawing.Size(190, 22)
      Me.mnuDeveloperBobCms.Text = "Contact Management"
      '
      'mnuToolsDiagnostic
      '
      Me.mnuToolsDiagnostic.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsDiagnosticActuatorShapeUtilities, Me.mnuToolsDiagnosticConstellationShapeUtilities, Me.mnuToolsDiagnosticExtPropShapeUtilities, Me.mnuToolsDiagnosticMfPropertiesExport})
      Me.mnuToolsDiagnostic.Name = "mnuToolsDiagnostic"
      Me.mnuToolsDiagnostic.Size = New System.Drawing.Size(180, 22)
      Me.mnuToolsDiagnostic.Text = "&Diagnostic"
      '
      'mnuToolsDiagnosticActuatorShapeUtilities
      '
      Me.mnuToolsDiagnosticActuatorShapeUtilities.Name = "mnuToolsDiagnosticActuatorShapeUtilities"
      Me.mnuToolsDiagnosticActuatorShapeUtilities.Size = New System.Drawing.Size(256, 22)
      Me.mnuToolsDiagnosticActuatorShapeUtilities.Text = "Actuator Shape Utilities..."
      '
      'mnuToolsDiagnosticConstellationShapeUtilities
      '
      Me.mnuToolsDiagnosticConstellationShapeUtilities.Name = "mnuToolsDiagnosticConstellationShapeUtilities"
      Me.mnuToolsDiagnosticConstellationShapeUtilities.Size = New System.Drawing.Size(256, 22)
      Me.mnuToolsDiagnosticConstellationShapeUtilities.Text = "Combo Shape Utilities..."
      '
      'mnuToolsDiagnosticExtPropShapeUtilities
      '
      Me.mnuToolsDiagnosticExtPropShapeUtilities.Name = "mnuToolsDiagnosticExtPropShapeUtilities"
      Me.mnuToolsDiagnosticExtPropShapeUtilities.Size = New System.Drawing.Size(256, 22)
      Me.mnuToolsDiagnosticExtPropShapeUtilities.Text = "Extended Property Shape Utilities..."
      '
      'mnuToolsDiagnosticMfPropertiesExport
      '
      Me.mnuToolsDiagnosticMfPropertiesExport.Name = "mnuToolsDiagnosticMfPropertiesExport"
      Me.mnuToolsDiagnosticMfPropertiesExport.Size = New System.Drawing.Size(256, 22)
      Me.mnuToolsDiagnosticMfPropertiesExport.Text = "Multi-File Library Properties Export"
      '
      'mnuToolsDiagnosticSeparator
      '
      Me.mnuToolsDiagnosticSeparator.Name = "mnuToolsDiagnosticSeparator"
      Me.mnuToolsDiagnosticSeparator.Size = New System.Drawing.Size(177, 6)
      '
      'mnuToolsCheckForUpdates
      '
      Me.mnuToolsCheckForUpdates.Name = "mnuToolsCheckForUpdates"
      Me.mnuToolsCheckForUpdates.Size = New System.Drawing.Size(180, 22)
      Me.mnuToolsCheckForUpdates.Text = "Check for &Updates..."
      '
      'mnuToolsOptions
      '
      Me.mnuToolsOptions.Name = "mnuToolsOptions"
      Me.mnuToolsOptions.Size = New System.Drawing.Size(180, 22)
      Me.mnuToolsOptions.Text = "&Options..."
      '
      'mnuSpecialCase
      '
      Me.mnuSpecialCase.Name = "mnuSpecialCase"
      Me.mnuSpecialCase.Size = New System.Drawing.Size(94, 20)
      Me.mnuSpecialCase.Text = "SPECIAL CASE"
      '
      'mnuAdmin
      '
      Me.mnuAdmin.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdminUserManagement, Me.mnuAdminPermissionsManagement, Me.mnuAdminSeparator1, Me.mnuAdminPartsDatabase, Me.mnuAdminLibraries, Me.mnuAdminSeparator2, Me.mnuAdminServerConfiguration, Me.mnuAdminEnterpriseServerManagement, Me.mnuAdminManagementModule, Me.mnuAdminCloudAccounts, Me.mnuAdminSeparator3, Me.mnuAdminWindowsService, Me.mnuAdminTaskScheduler, Me.mnuAdminSeparator4, Me.mnuAdminEmergencyRecover})
      Me.mnuAdmin.Name = "mnuAdmin"
      Me.mnuAdmin.Size = New System.Drawing.Size(55, 20)
      Me.mnuAdmin.Text = "&Admin"
      '
      'mnuAdminUserManagement
      '
      Me.mnuAdminUserManagement.Name = "mnuAdminUserManagement"
      Me.mnuAdminUserManagement.Size = New System.Drawing.Size(275, 22)
      Me.mnuAdminUserManagement.Text = "&Users and Licenses..."
      '
      'mnuAdminPermissionsManagement
      '
      Me.mnuAdminPermissionsManagement.Name = "mnuAdminPermissionsManagement"
      Me.mnuAdminPermissionsManagement.Size = New System.Drawing.Size(275, 22)
      Me.mnuAdminPermissionsManagement.Text = "Per&missions..."
      '
      'mnuAdminSeparator1
      '
      Me.mnuAdminSeparator1.Name = "mnuAdminSeparator1"
      Me.mnuAdminSeparator1.Size = New System.Drawing.Size(272, 6)
      '
      'mnuAdminPartsDatabase
      '
      Me.mnuAdminPartsDatabase.Name = "mnuAdminPartsDatabase"
      Me.mnuAdminPartsDatabase.Size = New System.Drawing.Size(275, 22)
      Me.mnuAdminPartsDatabase.Text = "&Parts Database..."
      '
      'mnuAdminLibraries
      '
      Me.mnuAdminLibraries.Name = "mnuAdminLibraries"
      Me.mnuAdminLibraries.Size = New System.Drawing.Size(275, 22)
      Me.mnuAdminLibraries.Text = "&Libraries, Templates and Standards..."
      '
      'mnuAdminSeparator2
      '
      Me.mnuAdminSeparator2.Name = "mnuAdminSeparator2"
      Me.mnuAdminSeparator2.Size = New System.Drawing.Size(272, 6)
      '
      'mnuAdminServerConfiguration
      '
      Me.mnuAdminServerConfiguration.Name = "mnuAdminServerConfiguration"
      Me.mnuAdminServerConfiguration.Size = New System.Drawing.Size(275, 22)
      Me.mnuAdminServerConfiguration.Text = "&Server Configuration and Tools..."
      '
      'mnuAdminEnterpriseServerManagement
      '
      Me.mnuAdminEnterpriseServerManagement.Name = "mnuAdminEnterpriseServerManagement"
      Me.mnuAdminEnterpriseServerManagement.Size = New System.Drawing.Size(275, 22)
      Me.mnuAdminEnterpriseServerManagement.Text = "&Enterprise Management and Reports..."
      '
      'mnuAdminManagementModule
      '
      Me.mnuAdminManagementModule.Name = "mnuAdminManagementModule"
      Me.mnuAdminManagementModule.Size = New System.Drawing.Size(275, 22)
      Me.mnuAdminManagementModule.Text = "&Management Module..."
      '
      'mnuAdminCloudAccounts
      '
      Me.mnuAdminCloudAccounts.Name = "mnuAdminCloudAccounts"
      Me.mnuAdminCloudAccounts.Size = New System.Drawing.Size(275, 22)
      Me.mnuAdminCloudAccounts.Text = "&Cloud Accounts..."
      '
      'mnuAdminSeparator3
      '
      Me.mnuAdminSeparator3.Name = "mnuAdminSeparator3"
      Me.mnuAdminSeparator3.Size = New System.Drawing.Size(272, 6)
      '
      'mnuAdminWindowsService
      '
      Me.mnuAdminWindowsService.Name = "mnuAdminWindowsService"
      Me.mnuAdminWindowsService.Size = New System.Drawing.Size(275, 22)
      Me.mnuAdminWindowsService.Text = "Windows Service..."
      '
      'mnuAdminTaskScheduler
      '
      Me.mnuAdminTaskScheduler.Name = "mnuAdminTaskScheduler"
      Me.mnuAdminTaskScheduler.Size = New System.Drawing.Size(275, 22)
      Me.mnuAdminTaskScheduler.Text = "Task Scheduler..."
      '
      'mnuAdminSeparator4
      '
      Me.mnuAdminSeparator4.Name = "mnuAdminSeparator4"
      Me.mnuAdminSeparator4.Size = New System.Drawing.Size(272, 6)
      '
      'mnuAdminEmergencyRecover
      '
      Me.mnuAdminEmergencyRecover.Name = "mnuAdminEmergencyRecover"
      Me.mnuAdminEmergencyRecover.Size = New System.Drawing.Size(275, 22)
      Me.mnuAdminEmergencyRecover.Text = "&Emergency Recover..."
      '
      'mnuDeveloper
      '
      Me.mnuDeveloper.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeveloperCustomerAccounts, Me.mnuDeveloperViewExceptions, Me.ToolStripSeparator13, Me.mnuDeveloperBuildTools, Me.mnuDevTaskReports, Me.ToolStripMenuItem4, Me.StudioUtilitiesToolStripMenuItem, Me.DSUtilitiesToolStripMenuItem, Me.ToolStripSeparator25, Me.mnuDeveloperTzWorkbench, Me.mnuDeveloperWebServerTestBench, Me.mnuDeveloperTaskScheduler, Me.ToolStripSeparator37, Me.mnuDeveloperPzMgr, Me.mnuDeveloperSqlDocumenter, Me.mnuDeveloperAccessDbTimeTests, Me.ToolStripSeparator14, Me.mnuDeveloperQtClassBrowser, Me.mnuDeveloperQtUtilities, Me.ToolStripSeparator36, Me.mnuDeveloperPrometheusTester, Me.mnuDeveloperExpressionTester, Me.mnuDeveloperPzExtProps, Me.ToolStripMenuItem1, Me.mnuDeveloperWorkPlaceTechUtilities, Me.mnuDevGcCollect, Me.ToolStripSeparator26, Me.mnuDeveloperSteve, Me.mnuDeveloperBob, Me.mnuDeveloperJesse, Me.mnuDeveloperRoss, Me.RyanToolStripMenuItem, Me.mnuDeveloperJonBrowserActuators, Me.mnuDeveloperDon, Me.JohnToolStripMenuItem, Me.mnuDeveloperAustin})
      Me.mnuDeveloper.Name = "mnuDeveloper"
      Me.mnuDeveloper.Size = New System.Drawing.Size(72, 20)
      Me.mnuDeveloper.Text = "&Developer"
      '
      'mnuDeveloperCustomerAccounts
      '
      Me.mnuDeveloperCustomerAccounts.Name = "mnuDeveloperCustomerAccounts"
      Me.mnuDeveloperCustomerAccounts.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperCustomerAccounts.Text = "Customer Accounts..."
      '
      'mnuDeveloperViewExceptions
      '
      Me.mnuDeveloperViewExceptions.Name = "mnuDeveloperViewExceptions"
      Me.mnuDeveloperViewExceptions.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperViewExceptions.Text = "Exceptions..."
      '
      'ToolStripSeparator13
      '
      Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
      Me.ToolStripSeparator13.Size = New System.Drawing.Size(226, 6)
      '
      'mnuDeveloperBuildTools
      '
      Me.mnuDeveloperBuildTools.Name = "mnuDeveloperBuildTools"
      Me.mnuDeveloperBuildTools.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperBuildTools.Text = "Build Tools..."
      '
      'mnuDevTaskReports
      '
      Me.mnuDevTaskReports.Name = "mnuDevTaskReports"
      Me.mnuDevTaskReports.Size = New System.Drawing.Size(229, 22)
      Me.mnuDevTaskReports.Text = "Developer Task Reports..."
      '
      'ToolStripMenuItem4
      '
      Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
      Me.ToolStripMenuItem4.Size = New System.Drawing.Size(226, 6)
      '
      'StudioUtilitiesToolStripMenuItem
      '
      Me.StudioUtilitiesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeveloperToggleDeveloperFlag, Me.mnuDeveloperToggleSeBranchFlag, Me.mnuDeveloperHideDeveloperMenu, Me.mnuDeveloperToggleShowSystemPropertiesTab, Me.mnuDeveloperViewFileSyncStatus, Me.mnuViewCustomScheduleRowNodes, Me.mnuDeveloperToggleEstCalcFlag, Me.ToolStripSeparator30, Me.mnuDeveloperChangeServer, Me.mnuDeveloperDisconnectProject, Me.ToolStripSeparator32, Me.mnuDeveloperStencilErrors, Me.mnuDeveloperStencilReports, Me.ToolStripMenuItem3, Me.mnuDeveloperClearPzCache})
      Me.StudioUtilitiesToolStripMenuItem.Name = "StudioUtilitiesToolStripMenuItem"
      Me.StudioUtilitiesToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
      Me.StudioUtilitiesToolStripMenuItem.Text = "Studio Utilities"
      '
      'mnuDeveloperToggleDeveloperFlag
      '
      Me.mnuDeveloperToggleDeveloperFlag.Name = "mnuDeveloperToggleDeveloperFlag"
      Me.mnuDeveloperToggleDeveloperFlag.Size = New System.Drawing.Size(258, 22)
      Me.mnuDeveloperToggleDeveloperFlag.Text = "Toggle Developer &Flag"
      '
      'mnuDeveloperToggleSeBranchFlag
      '
      Me.mnuDeveloperToggleSeBranchFlag.Name = "mnuDeveloperToggleSeBranchFlag"
      Me.mnuDeveloperToggleSeBranchFlag.Size = New System.Drawing.Size(258, 22)
      Me.mnuDeveloperToggleSeBranchFlag.Text = "Toggle SE Branch Flag"
      '
      'mnuDeveloperHideDeveloperMenu
      '
      Me.mnuDeveloperHideDeveloperMenu.Name = "mnuDeveloperHideDeveloperMenu"
      Me.mnuDeveloperHideDeveloperMenu.Size = New System.Drawing.Size(258, 22)
      Me.mnuDeveloperHideDeveloperMenu.Text = "&Hide Developer Menu"
      '
      'mnuDeveloperToggleShowSystemPropertiesTab
      '
      Me.mnuDeveloperToggleShowSystemPropertiesTab.Name = "mnuDeveloperToggleShowSystemPropertiesTab"
      Me.mnuDeveloperToggleShowSystemPropertiesTab.Size = New System.Drawing.Size(258, 22)
      Me.mnuDeveloperToggleShowSystemPropertiesTab.Text = "View System Properties &Tab"
      '
      'mnuDeveloperViewFileSyncStatus
      '
      Me.mnuDeveloperViewFileSyncStatus.CheckOnClick = True
      Me.mnuDeveloperViewFileSyncStatus.Name = "mnuDeveloperViewFileSyncStatus"
      Me.mnuDeveloperViewFileSyncStatus.Size = New System.Drawing.Size(258, 22)
      Me.mnuDeveloperViewFileSyncStatus.Text = "View File Sync Status"
      '
      'mnuViewCustomScheduleRowNodes
      '
      Me.mnuViewCustomScheduleRowNodes.Name = "mnuViewCustomScheduleRowNodes"
      Me.mnuViewCustomScheduleRowNodes.Size = New System.Drawing.Size(258, 22)
      Me.mnuViewCustomScheduleRowNodes.Text = "View Custom Schedule Row Nodes"
      '
      'mnuDeveloperToggleEstCalcFlag
      '
      Me.mnuDeveloperToggleEstCalcFlag.Name = "mnuDeveloperToggleEstCalcFlag"
      Me.mnuDeveloperToggleEstCalcFlag.Size = New System.Drawing.Size(258, 22)
      Me.mnuDeveloperToggleEstCalcFlag.Text = "Toggle &Est Calc Flag"
      '
      'ToolStripSeparator30
      '
      Me.ToolStripSeparator30.Name = "ToolStripSeparator30"
      Me.ToolStripSeparator30.Size = New System.Drawing.Size(255, 6)
      '
      'mnuDeveloperChangeServer
      '
      Me.mnuDeveloperChangeServer.Name = "mnuDeveloperChangeServer"
      Me.mnuDeveloperChangeServer.Size = New System.Drawing.Size(258, 22)
      Me.mnuDeveloperChangeServer.Text = "Change Server Configuration..."
      '
      'mnuDeveloperDisconnectProject
      '
      Me.mnuDeveloperDisconnectProject.Name = "mnuDeveloperDisconnectProject"
      Me.mnuDeveloperDisconnectProject.Size = New System.Drawing.Size(258, 22)
      Me.mnuDeveloperDisconnectProject.Text = "Disconnect Project From Server..."
      '
      'ToolStripSeparator32
      '
      Me.ToolStripSeparator32.Name = "ToolStripSeparator32"
      Me.ToolStripSeparator32.Size = New System.Drawing.Size(255, 6)
      '
      'mnuDeveloperStencilErrors
      '
      Me.mnuDeveloperStencilErrors.Name = "mnuDeveloperStencilErrors"
      Me.mnuDeveloperStencilErrors.Size = New System.Drawing.Size(258, 22)
      Me.mnuDeveloperStencilErrors.Text = "Stencil Loading Errors..."
      '
      'mnuDeveloperStencilReports
      '
      Me.mnuDeveloperStencilReports.Name = "mnuDeveloperStencilReports"
      Me.mnuDeveloperStencilReports.Size = New System.Drawing.Size(258, 22)
      Me.mnuDeveloperStencilReports.Text = "Stencil Master Report..."
      '
      'ToolStripMenuItem3
      '
      Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
      Me.ToolStripMenuItem3.Size = New System.Drawing.Size(255, 6)
      '
      'mnuDeveloperClearPzCache
      '
      Me.mnuDeveloperClearPzCache.Name = "mnuDeveloperClearPzCache"
      Me.mnuDeveloperClearPzCache.Size = New System.Drawing.Size(258, 22)
      Me.mnuDeveloperClearPzCache.Text = "Clear Pz Cache"
      '
      'DSUtilitiesToolStripMenuItem
      '
      Me.DSUtilitiesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TestbenchesToolStripMenuItem, Me.mnuDeveloperDsControllerCompiler, Me.ToolStripSeparator34, Me.mnuDeveloperDsStencilUtilities, Me.mnuDeveloperActuatorShapeUtilities, Me.mnuDeveloperConstellationShapeUtilities, Me.mnuDeveloperExtPropShapeUtilities, Me.ToolStripSeparator33, Me.mnuDeveloperControllerUtilities})
      Me.DSUtilitiesToolStripMenuItem.Name = "DSUtilitiesToolStripMenuItem"
      Me.DSUtilitiesToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
      Me.DSUtilitiesToolStripMenuItem.Text = "DS Utilities"
      '
      'TestbenchesToolStripMenuItem
      '
      Me.TestbenchesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeveloperDsUcTestBench, Me.mnuDeveloperConstellationTestbench})
      Me.TestbenchesToolStripMenuItem.Name = "TestbenchesToolStripMenuItem"
      Me.TestbenchesToolStripMenuItem.Size = New System.Drawing.Size(257, 22)
      Me.TestbenchesToolStripMenuItem.Text = "Testbenches"
      '
      'mnuDeveloperDsUcTestBench
      '
      Me.mnuDeveloperDsUcTestBench.Name = "mnuDeveloperDsUcTestBench"
      Me.mnuDeveloperDsUcTestBench.Size = New System.Drawing.Size(264, 22)
      Me.mnuDeveloperDsUcTestBench.Text = "DS Universal Controller Test Bench..."
      '
      'mnuDeveloperConstellationTestbench
      '
      Me.mnuDeveloperConstellationTestbench.Name = "mnuDeveloperConstellationTestbench"
      Me.mnuDeveloperConstellationTestbench.Size = New System.Drawing.Size(264, 22)
      Me.mnuDeveloperConstellationTestbench.Text = "Constellation Testbench"
      '
      'mnuDeveloperDsControllerCompiler
      '
      Me.mnuDeveloperDsControllerCompiler.Name = "mnuDeveloperDsControllerCompiler"
      Me.mnuDeveloperDsControllerCompiler.Size = New System.Drawing.Size(257, 22)
      Me.mnuDeveloperDsControllerCompiler.Text = "DS Universal Controller Compiler..."
      '
      'ToolStripSeparator34
      '
      Me.ToolStripSeparator34.Name = "ToolStripSeparator34"
      Me.ToolStripSeparator34.Size = New System.Drawing.Size(254, 6)
      '
      'mnuDeveloperDsStencilUtilities
      '
      Me.mnuDeveloperDsStencilUtilities.Name = "mnuDeveloperDsStencilUtilities"
      Me.mnuDeveloperDsStencilUtilities.Size = New System.Drawing.Size(257, 22)
      Me.mnuDeveloperDsStencilUtilities.Text = "DS Stencil Utilities..."
      '
      'mnuDeveloperActuatorShapeUtilities
      '
      Me.mnuDeveloperActuatorShapeUtilities.Name = "mnuDeveloperActuatorShapeUtilities"
      Me.mnuDeveloperActuatorShapeUtilities.Size = New System.Drawing.Size(257, 22)
      Me.mnuDeveloperActuatorShapeUtilities.Text = "Actuator Shape Utilities..."
      '
      'mnuDeveloperConstellationShapeUtilities
      '
      Me.mnuDeveloperConstellationShapeUtilities.Name = "mnuDeveloperConstellationShapeUtilities"
      Me.mnuDeveloperConstellationShapeUtilities.Size = New System.Drawing.Size(257, 22)
      Me.mnuDeveloperConstellationShapeUtilities.Text = "Constellation Shape Utilities"
      '
      'mnuDeveloperExtPropShapeUtilities
      '
      Me.mnuDeveloperExtPropShapeUtilities.Name = "mnuDeveloperExtPropShapeUtilities"
      Me.mnuDeveloperExtPropShapeUtilities.Size = New System.Drawing.Size(257, 22)
      Me.mnuDeveloperExtPropShapeUtilities.Text = "ExtProp Shape Utilities..."
      '
      'ToolStripSeparator33
      '
      Me.ToolStripSeparator33.Name = "ToolStripSeparator33"
      Me.ToolStripSeparator33.Size = New System.Drawing.Size(254, 6)
      '
      'mnuDeveloperControllerUtilities
      '
      Me.mnuDeveloperControllerUtilities.Name = "mnuDeveloperControllerUtilities"
      Me.mnuDeveloperControllerUtilities.Size = New System.Drawing.Size(257, 22)
      Me.mnuDeveloperControllerUtilities.Text = "Controller Enumerator and Utilities"
      '
      'ToolStripSeparator25
      '
      Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
      Me.ToolStripSeparator25.Size = New System.Drawing.Size(226, 6)
      '
      'mnuDeveloperTzWorkbench
      '
      Me.mnuDeveloperTzWorkbench.Name = "mnuDeveloperTzWorkbench"
      Me.mnuDeveloperTzWorkbench.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperTzWorkbench.Text = "Tz Workbench..."
      '
      'mnuDeveloperWebServerTestBench
      '
      Me.mnuDeveloperWebServerTestBench.Name = "mnuDeveloperWebServerTestBench"
      Me.mnuDeveloperWebServerTestBench.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperWebServerTestBench.Text = "Web Server Test Bench..."
      '
      'mnuDeveloperTaskScheduler
      '
      Me.mnuDeveloperTaskScheduler.Name = "mnuDeveloperTaskScheduler"
      Me.mnuDeveloperTaskScheduler.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperTaskScheduler.Text = "Task Scheduler..."
      '
      'ToolStripSeparator37
      '
      Me.ToolStripSeparator37.Name = "ToolStripSeparator37"
      Me.ToolStripSeparator37.Size = New System.Drawing.Size(226, 6)
      '
      'mnuDeveloperPzMgr
      '
      Me.mnuDeveloperPzMgr.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeveloperPzMgrBob, Me.mnuDeveloperPzMgrOld})
      Me.mnuDeveloperPzMgr.Name = "mnuDeveloperPzMgr"
      Me.mnuDeveloperPzMgr.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperPzMgr.Text = "Parts Database Manager"
      '
      'mnuDeveloperPzMgrBob
      '
      Me.mnuDeveloperPzMgrBob.Name = "mnuDeveloperPzMgrBob"
      Me.mnuDeveloperPzMgrBob.Size = New System.Drawing.Size(255, 22)
      Me.mnuDeveloperPzMgrBob.Text = "RS2 Price Import (Sam)"
      '
      'mnuDeveloperPzMgrOld
      '
      Me.mnuDeveloperPzMgrOld.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeveloperPzMgrEditParts, Me.mnuDeveloperPzMgrAddCustomUserPart, Me.ToolStripSeparator18, Me.mnuDeveloperPzMgrEditCompanies, Me.ToolStripSeparator21, Me.mnuDeveloperPzMgrExportToExcel, Me.mnuDeveloperPzMgrUpdateFromExcel, Me.mnuDeveloperPzMgrAddSubRecords, Me.ToolStripSeparator17, Me.mnuDeveloperPzMgrCacheToMdb, Me.mnuDeveloperPzMgrCacheToDs, Me.ToolStripSeparator16, Me.mnuDeveloperPzMgrValidateSchema, Me.mnuDeveloperPzMgrImportTac, Me.ToolStripSeparator19, Me.mnuDeveloperPzMgrTest1, Me.ToolStripSeparator20, Me.mnuDeveloperPzMgrClearCache})
      Me.mnuDeveloperPzMgrOld.Name = "mnuDeveloperPzMgrOld"
      Me.mnuDeveloperPzMgrOld.Size = New System.Drawing.Size(255, 22)
      Me.mnuDeveloperPzMgrOld.Text = "Pz Parts Database Manager (Old)..."
      '
      'mnuDeveloperPzMgrEditParts
      '
      Me.mnuDeveloperPzMgrEditParts.Name = "mnuDeveloperPzMgrEditParts"
      Me.mnuDeveloperPzMgrEditParts.Size = New System.Drawing.Size(238, 22)
      Me.mnuDeveloperPzMgrEditParts.Text = "&Edit Parts..."
      '
      'mnuDeveloperPzMgrAddCustomUserPart
      '
      Me.mnuDeveloperPzMgrAddCustomUserPart.Name = "mnuDeveloperPzMgrAddCustomUserPart"
      Me.mnuDeveloperPzMgrAddCustomUserPart.Size = New System.Drawing.Size(238, 22)
      Me.mnuDeveloperPzMgrAddCustomUserPart.Text = "Add Custom User Part..."
      '
      'ToolStripSeparator18
      '
      Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
      Me.ToolStripSeparator18.Size = New System.Drawing.Size(235, 6)
      '
      'mnuDeveloperPzMgrEditCompanies
      '
      Me.mnuDeveloperPzMgrEditCompanies.Name = "mnuDeveloperPzMgrEditCompanies"
      Me.mnuDeveloperPzMgrEditCompanies.Size = New System.Drawing.Size(238, 22)
      Me.mnuDeveloperPzMgrEditCompanies.Text = "Edit &Companies..."
      '
      'ToolStripSeparator21
      '
      Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
      Me.ToolStripSeparator21.Size = New System.Drawing.Size(235, 6)
      '
      'mnuDeveloperPzMgrExportToExcel
      '
      Me.mnuDeveloperPzMgrExportToExcel.Name = "mnuDeveloperPzMgrExportToExcel"
      Me.mnuDeveloperPzMgrExportToExcel.Size = New System.Drawing.Size(238, 22)
      Me.mnuDeveloperPzMgrExportToExcel.Text = "E&xport to Excel..."
      '
      'mnuDeveloperPzMgrUpdateFromExcel
      '
      Me.mnuDeveloperPzMgrUpdateFromExcel.Name = "mnuDeveloperPzMgrUpdateFromExcel"
      Me.mnuDeveloperPzMgrUpdateFromExcel.Size = New System.Drawing.Size(238, 22)
      Me.mnuDeveloperPzMgrUpdateFromExcel.Text = "&Update from Excel..."
      '
      'mnuDeveloperPzMgrAddSubRecords
      '
      Me.mnuDeveloperPzMgrAddSubRecords.Name = "mnuDeveloperPzMgrAddSubRecords"
      Me.mnuDeveloperPzMgrAddSubRecords.Size = New System.Drawing.Size(238, 22)
      Me.mnuDeveloperPzMgrAddSubRecords.Text = "Add Sub-Records to Table..."
      '
      'ToolStripSeparator17
      '
      Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
      Me.ToolStripSeparator17.Size = New System.Drawing.Size(235, 6)
      '
      'mnuDeveloperPzMgrCacheToMdb
      '
      Me.mnuDeveloperPzMgrCacheToMdb.Name = "mnuDeveloperPzMgrCacheToMdb"
      Me.mnuDeveloperPzMgrCacheToMdb.Size = New System.Drawing.Size(238, 22)
      Me.mnuDeveloperPzMgrCacheToMdb.Text = "Create &Cache Version for User..."
      '
      'mnuDeveloperPzMgrCacheToDs
      '
      Me.mnuDeveloperPzMgrCacheToDs.Name = "mnuDeveloperPzMgrCacheToDs"
      Me.mnuDeveloperPzMgrCacheToDs.Size = New System.Drawing.Size(238, 22)
      Me.mnuDeveloperPzMgrCacheToDs.Text = "Create &DS Parts Database..."
      '
      'ToolStripSeparator16
      '
      Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
      Me.ToolStripSeparator16.Size = New System.Drawing.Size(235, 6)
      '
      'mnuDeveloperPzMgrValidateSchema
      '
      Me.mnuDeveloperPzMgrValidateSchema.Name = "mnuDeveloperPzMgrValidateSchema"
      Me.mnuDeveloperPzMgrValidateSchema.Size = New System.Drawing.Size(238, 22)
      Me.mnuDeveloperPzMgrValidateSchema.Text = "&Validate Schema..."
      '
      'mnuDeveloperPzMgrImportTac
      '
      Me.mnuDeveloperPzMgrImportTac.Name = "mnuDeveloperPzMgrImportTac"
      Me.mnuDeveloperPzMgrImportTac.Size = New System.Drawing.Size(238, 22)
      Me.mnuDeveloperPzMgrImportTac.Text = "Import &TAC Part Data..."
      '
      'ToolStripSeparator19
      '
      Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
      Me.ToolStripSeparator19.Size = New System.Drawing.Size(235, 6)
      '
      'mnuDeveloperPzMgrTest1
      '
      Me.mnuDeveloperPzMgrTest1.Name = "mnuDeveloperPzMgrTest1"
      Me.mnuDeveloperPzMgrTest1.Size = New System.Drawing.Size(238, 22)
      Me.mnuDeveloperPzMgrTest1.Text = "Pz Manager (Test 1)..."
      '
      'ToolStripSeparator20
      '
      Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
      Me.ToolStripSeparator20.Size = New System.Drawing.Size(235, 6)
      '
      'mnuDeveloperPzMgrClearCache
      '
      Me.mnuDeveloperPzMgrClearCache.Name = "mnuDeveloperPzMgrClearCache"
      Me.mnuDeveloperPzMgrClearCache.Size = New System.Drawing.Size(238, 22)
      Me.mnuDeveloperPzMgrClearCache.Text = "&Clear Cache"
      '
      'mnuDeveloperSqlDocumenter
      '
      Me.mnuDeveloperSqlDocumenter.Name = "mnuDeveloperSqlDocumenter"
      Me.mnuDeveloperSqlDocumenter.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperSqlDocumenter.Text = "SQL Documenter..."
      '
      'mnuDeveloperAccessDbTimeTests
      '
      Me.mnuDeveloperAccessDbTimeTests.Name = "mnuDeveloperAccessDbTimeTests"
      Me.mnuDeveloperAccessDbTimeTests.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperAccessDbTimeTests.Text = "Access Database Time Tests..."
      '
      'ToolStripSeparator14
      '
      Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
      Me.ToolStripSeparator14.Size = New System.Drawing.Size(226, 6)
      '
      'mnuDeveloperQtClassBrowser
      '
      Me.mnuDeveloperQtClassBrowser.Name = "mnuDeveloperQtClassBrowser"
      Me.mnuDeveloperQtClassBrowser.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperQtClassBrowser.Text = "Qt Class Browser..."
      '
      'mnuDeveloperQtUtilities
      '
      Me.mnuDeveloperQtUtilities.Name = "mnuDeveloperQtUtilities"
      Me.mnuDeveloperQtUtilities.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperQtUtilities.Text = "Qt Dx Property Utility"
      '
      'ToolStripSeparator36
      '
      Me.ToolStripSeparator36.Name = "ToolStripSeparator36"
      Me.ToolStripSeparator36.Size = New System.Drawing.Size(226, 6)
      '
      'mnuDeveloperPrometheusTester
      '
      Me.mnuDeveloperPrometheusTester.Name = "mnuDeveloperPrometheusTester"
      Me.mnuDeveloperPrometheusTester.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperPrometheusTester.Text = "Prometheus Tester..."
      '
      'mnuDeveloperExpressionTester
      '
      Me.mnuDeveloperExpressionTester.Name = "mnuDeveloperExpressionTester"
      Me.mnuDeveloperExpressionTester.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperExpressionTester.Text = "Expression Tester..."
      '
      'mnuDeveloperPzExtProps
      '
      Me.mnuDeveloperPzExtProps.Name = "mnuDeveloperPzExtProps"
      Me.mnuDeveloperPzExtProps.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperPzExtProps.Text = "Pz Ext Props Tester..."
      '
      'ToolStripMenuItem1
      '
      Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
      Me.ToolStripMenuItem1.Size = New System.Drawing.Size(226, 6)
      '
      'mnuDeveloperWorkPlaceTechUtilities
      '
      Me.mnuDeveloperWorkPlaceTechUtilities.Name = "mnuDeveloperWorkPlaceTechUtilities"
      Me.mnuDeveloperWorkPlaceTechUtilities.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperWorkPlaceTechUtilities.Text = "WorkPlace Tech Utilities..."
      '
      'mnuDevGcCollect
      '
      Me.mnuDevGcCollect.Name = "mnuDevGcCollect"
      Me.mnuDevGcCollect.Size = New System.Drawing.Size(229, 22)
      Me.mnuDevGcCollect.Text = "GC.Collect"
      '
      'ToolStripSeparator26
      '
      Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
      Me.ToolStripSeparator26.Size = New System.Drawing.Size(226, 6)
      '
      'mnuDeveloperSteve
      '
      Me.mnuDeveloperSteve.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeveloperSteveTest, Me.mnuDeveloperEldefen, Me.mnuDeveloperClearTreeHistory, Me.mnuDeveloperSteveCalendar})
      Me.mnuDeveloperSteve.Name = "mnuDeveloperSteve"
      Me.mnuDeveloperSteve.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperSteve.Text = "Alex"
      '
      'mnuDeveloperSteveTest
      '
      Me.mnuDeveloperSteveTest.Name = "mnuDeveloperSteveTest"
      Me.mnuDeveloperSteveTest.Size = New System.Drawing.Size(243, 22)
      Me.mnuDeveloperSteveTest.Text = "Alex Test"
      '
      'mnuDeveloperEldefen
      '
      Me.mnuDeveloperEldefen.Name = "mnuDeveloperEldefen"
      Me.mnuDeveloperEldefen.Size = New System.Drawing.Size(243, 22)
      Me.mnuDeveloperEldefen.Text = "Eldefen Martin Upgrader..."
      '
      'mnuDeveloperClearTreeHistory
      '
      Me.mnuDeveloperClearTreeHistory.Name = "mnuDeveloperClearTreeHistory"
      Me.mnuDeveloperClearTreeHistory.Size = New System.Drawing.Size(243, 22)
      Me.mnuDeveloperClearTreeHistory.Text = "Clear Tree Back/Forward History"
      '
      'mnuDeveloperBob
      '
      Me.mnuDeveloperBob.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeveloperBobTest, Me.mnuDeveloperBobPromethiusTestbench, Me.mnuDeveloperBobSmartEdge})
      Me.mnuDeveloperBob.Name = "mnuDeveloperBob"
      Me.mnuDeveloperBob.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperBob.Text = "Sam"
      '
      'mnuDeveloperBobTest
      '
      Me.mnuDeveloperBobTest.Name = "mnuDeveloperBobTest"
      Me.mnuDeveloperBobTest.Size = New System.Drawing.Size(216, 22)
      Me.mnuDeveloperBobTest.Text = "Sam Test"
      '
      'mnuDeveloperBobPromethiusTestbench
      '
      Me.mnuDeveloperBobPromethiusTestbench.Name = "mnuDeveloperBobPromethiusTestbench"
      Me.mnuDeveloperBobPromethiusTestbench.Size = New System.Drawing.Size(216, 22)
      Me.mnuDeveloperBobPromethiusTestbench.Text = "Sam Promethius Testbench"
      '
      'mnuDeveloperBobSmartEdge
      '
      Me.mnuDeveloperBobSmartEdge.Name = "mnuDeveloperBobSmartEdge"
      Me.mnuDeveloperBobSmartEdge.Size = New System.Drawing.Size(216, 22)
      Me.mnuDeveloperBobSmartEdge.Text = "SmartEdge Account"
      '
      'mnuDeveloperJesse
      '
      Me.mnuDeveloperJesse.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeveloperJesseTest, Me.ScheduleColumnSetupToolStripMenuItem, Me.TestToolStripMenuItem})
      Me.mnuDeveloperJesse.Name = "mnuDeveloperJesse"
      Me.mnuDeveloperJesse.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperJesse.Text = "Kim"
      '
      'mnuDeveloperJesseTest
      '
      Me.mnuDeveloperJesseTest.Name = "mnuDeveloperJesseTest"
      Me.mnuDeveloperJesseTest.Size = New System.Drawing.Size(201, 22)
      Me.mnuDeveloperJesseTest.Text = "New Service UI"
      '
      'ScheduleColumnSetupToolStripMenuItem
      '
      Me.ScheduleColumnSetupToolStripMenuItem.Name = "ScheduleColumnSetupToolStripMenuItem"
      Me.ScheduleColumnSetupToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
      Me.ScheduleColumnSetupToolStripMenuItem.Text = "Schedule Column Setup"
      '
      'TestToolStripMenuItem
      '
      Me.TestToolStripMenuItem.Name = "TestToolStripMenuItem"
      Me.TestToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
      Me.TestToolStripMenuItem.Text = "Test"
      '
      'mnuDeveloperRoss
      '
      Me.mnuDeveloperRoss.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeveloperFileDownload})
      Me.mnuDeveloperRoss.Name = "mnuDeveloperRoss"
      Me.mnuDeveloperRoss.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperRoss.Text = "Lee"
      '
      'mnuDeveloperFileDownload
      '
      Me.mnuDeveloperFileDownload.Name = "mnuDeveloperFileDownload"
      Me.mnuDeveloperFileDownload.Size = New System.Drawing.Size(149, 22)
      Me.mnuDeveloperFileDownload.Text = "File Download"
      '
      'RyanToolStripMenuItem
      '
      Me.RyanToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeveloperRyanTest})
      Me.RyanToolStripMenuItem.Name = "RyanToolStripMenuItem"
      Me.RyanToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
      Me.RyanToolStripMenuItem.Text = "Pat"
      '
      'mnuDeveloperRyanTest
      '
      Me.mnuDeveloperRyanTest.Name = "mnuDeveloperRyanTest"
      Me.mnuDeveloperRyanTest.Size = New System.Drawing.Size(124, 22)
      Me.mnuDeveloperRyanTest.Text = "Pat Test"
      '
      'mnuDeveloperJonBrowserActuators
      '
      Me.mnuDeveloperJonBrowserActuators.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeveloperJonTest, Me.mnuDeveloperJonBrowseActuators, Me.mnuDeveloperJonBrowseActuators2})
      Me.mnuDeveloperJonBrowserActuators.Name = "mnuDeveloperJonBrowserActuators"
      Me.mnuDeveloperJonBrowserActuators.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperJonBrowserActuators.Text = "Max"
      '
      'mnuDeveloperJonTest
      '
      Me.mnuDeveloperJonTest.Name = "mnuDeveloperJonTest"
      Me.mnuDeveloperJonTest.Size = New System.Drawing.Size(175, 22)
      Me.mnuDeveloperJonTest.Text = "Max Test"
      '
      'mnuDeveloperJonBrowseActuators
      '
      Me.mnuDeveloperJonBrowseActuators.Name = "mnuDeveloperJonBrowseActuators"
      Me.mnuDeveloperJonBrowseActuators.Size = New System.Drawing.Size(175, 22)
      Me.mnuDeveloperJonBrowseActuators.Text = "Browse Actuators"
      '
      'mnuDeveloperJonBrowseActuators2
      '
      Me.mnuDeveloperJonBrowseActuators2.Name = "mnuDeveloperJonBrowseActuators2"
      Me.mnuDeveloperJonBrowseActuators2.Size = New System.Drawing.Size(175, 22)
      Me.mnuDeveloperJonBrowseActuators2.Text = "Browse Actuators 2"
      '
      'mnuDeveloperDon
      '
      Me.mnuDeveloperDon.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeveloperDonBox, Me.mnuDonTestCloudServerFunctions, Me.mnuDeveloperDonDon, Me.mnuDonTableLayoutTest})
      Me.mnuDeveloperDon.Name = "mnuDeveloperDon"
      Me.mnuDeveloperDon.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperDon.Text = "Dana"
      '
      'mnuDeveloperDonBox
      '
      Me.mnuDeveloperDonBox.Name = "mnuDeveloperDonBox"
      Me.mnuDeveloperDonBox.Size = New System.Drawing.Size(223, 22)
      Me.mnuDeveloperDonBox.Text = "Box"
      '
      'mnuDonTestCloudServerFunctions
      '
      Me.mnuDonTestCloudServerFunctions.Name = "mnuDonTestCloudServerFunctions"
      Me.mnuDonTestCloudServerFunctions.Size = New System.Drawing.Size(223, 22)
      Me.mnuDonTestCloudServerFunctions.Text = "Test Clould Server Functions"
      '
      'mnuDeveloperDonDon
      '
      Me.mnuDeveloperDonDon.Name = "mnuDeveloperDonDon"
      Me.mnuDeveloperDonDon.Size = New System.Drawing.Size(223, 22)
      Me.mnuDeveloperDonDon.Text = "frmDon"
      '
      'mnuDonTableLayoutTest
      '
      Me.mnuDonTableLayoutTest.Name = "mnuDonTableLayoutTest"
      Me.mnuDonTableLayoutTest.Size = New System.Drawing.Size(223, 22)
      Me.mnuDonTableLayoutTest.Text = "Table Layout Test"
      '
      'JohnToolStripMenuItem
      '
      Me.JohnToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeveloperJohnVSTProject})
      Me.JohnToolStripMenuItem.Name = "JohnToolStripMenuItem"
      Me.JohnToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
      Me.JohnToolStripMenuItem.Text = "Chris"
      '
      'mnuDeveloperJohnVSTProject
      '
      Me.mnuDeveloperJohnVSTProject.Name = "mnuDeveloperJohnVSTProject"
      Me.mnuDeveloperJohnVSTProject.Size = New System.Drawing.Size(134, 22)
      Me.mnuDeveloperJohnVSTProject.Text = "VST Project"
      '
      'mnuDeveloperAustin
      '
      Me.mnuDeveloperAustin.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDeveloperAustinTest})
      Me.mnuDeveloperAustin.Name = "mnuDeveloperAustin"
      Me.mnuDeveloperAustin.Size = New System.Drawing.Size(229, 22)
      Me.mnuDeveloperAustin.Text = "Robin"
      '
      'mnuDeveloperAustinTest
      '
      Me.mnuDeveloperAustinTest.Name = "mnuDeveloperAustinTest"
      Me.mnuDeveloperAustinTest.Size = New System.Drawing.Size(132, 22)
      Me.mnuDeveloperAustinTest.Text = "Robin Test"
      '
      'mnuHelp
      '
      Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpUsersGuide, Me.mnuHelpEstimatingGuide, Me.mnuHelpServiceEstimating, Me.mnuHelpDesignerUsersGuide, Me.ToolStripSeparator24, Me.mnuHelpSetupGuide, Me.mnuHelpExpressionLanguage, Me.mnuHelpUpgradeDs2005Guide, Me.ToolStripSeparator38, Me.mnuHelpProjectBuilder, Me.mnuHelpSeparatorProjectBuilder, Me.mnuHelpEmailPartSupport, Me.mnuHelpEmailAdmins, Me.mnuHelpTeamviewer, Me.ToolStripSeparator6, Me.mnuHelpReleaseNotes, Me.ToolStripSeparator31, Me.mnuHelpAbout})
      Me.mnuHelp.Name = "mnuHelp"
      Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
      Me.mnuHelp.Text = "&Help"
      '
      'mnuHelpUsersGuide
      '
      Me.mnuHelpUsersGuide.Image = CType(resources.GetObject("mnuHelpUsersGuide.Image"), System.Drawing.Image)
      Me.mnuHelpUsersGuide.ImageTransparentColor = System.Drawing.Color.Fuchsia
      Me.mnuHelpUsersGuide.Name = "mnuHelpUsersGuide"
      Me.mnuHelpUsersGuide.Size = New System.Drawing.Size(276, 22)
      Me.mnuHelpUsersGuide.Text = "&User's Guide..."
      '
      'mnuHelpEstimatingGuide
      '
      Me.mnuHelpEstimatingGuide.Image = CType(resources.GetObject("mnuHelpEstimatingGuide.Image"), System.Drawing.Image)
      Me.mnuHelpEstimatingGuide.ImageTransparentColor = System.Drawing.Color.Fuchsia
      Me.mnuHelpEstimatingGuide.Name = "mnuHelpEstimatingGuide"
      Me.mnuHelpEstimatingGuide.Size = New System.Drawing.Size(276, 22)
      Me.mnuHelpEstimatingGuide.Text = "&Estimating Module User's Guide..."
      '
      'mnuHelpServiceEstimating
      '
      Me.mnuHelpServiceEstimating.Image = CType(resources.GetObject("mnuHelpServiceEstimating.Image"), System.Drawing.Image)
      Me.mnuHelpServiceEstimating.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.mnuHelpServiceEstimating.Name = "mnuHelpServiceEstimating"
      Me.mnuHelpServiceEstimating.Size = New System.Drawing.Size(276, 22)
      Me.mnuHelpServiceEstimating.Text = "&Service Estimating User's Guide..."
      '
      'mnuHelpDesignerUsersGuide
      '
      Me.mnuHelpDesignerUsersGuide.Image = CType(resources.GetObject("mnuHelpDesignerUsersGuide.Image"), System.Drawing.Image)
      Me.mnuHelpDesignerUsersGuide.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.mnuHelpDesignerUsersGuide.Name = "mnuHelpDesignerUsersGuide"
      Me.mnuHelpDesignerUsersGuide.Size = New System.Drawing.Size(276, 22)
      Me.mnuHelpDesignerUsersGuide.Text = "&Designer Module User's Guide..."
      '
      'ToolStripSeparator24
      '
      Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
      Me.ToolStripSeparator24.Size = New System.Drawing.Size(273, 6)
      '
      'mnuHelpSetupGuide
      '
      Me.mnuHelpSetupGuide.Image = CType(resources.GetObject("mnuHelpSetupGuide.Image"), System.Drawing.Image)
      Me.mnuHelpSetupGuide.ImageTransparentColor = System.Drawing.Color.Fuchsia
      Me.mnuHelpSetupGuide.Name = "mnuHelpSetupGuide"
      Me.mnuHelpSetupGuide.Size = New System.Drawing.Size(276, 22)
      Me.mnuHelpSetupGuide.Text = "&Setup and Administration Guide..."
      '
      'mnuHelpExpressionLanguage
      '
      Me.mnuHelpExpressionLanguage.Image = CType(resources.GetObject("mnuHelpExpressionLanguage.Image"), System.Drawing.Image)
      Me.mnuHelpExpressionLanguage.ImageTransparentColor = System.Drawing.Color.Fuchsia
      Me.mnuHelpExpressionLanguage.Name = "mnuHelpExpressionLanguage"
      Me.mnuHelpExpressionLanguage.Size = New System.Drawing.Size(276, 22)
      Me.mnuHelpExpressionLanguage.Text = "&Expression Language Reference..."
      '
      'mnuHelpUpgradeDs2005Guide
      '
      Me.mnuHelpUpgradeDs2005Guide.Image = CType(resources.GetObject("mnuHelpUpgradeDs2005Guide.Image"), System.Drawing.Image)
      Me.mnuHelpUpgradeDs2005Guide.ImageTransparentColor = System.Drawing.Color.Fuchsia
      Me.mnuHelpUpgradeDs2005Guide.Name = "mnuHelpUpgradeDs2005Guide"
      Me.mnuHelpUpgradeDs2005Guide.Size = New System.Drawing.Size(276, 22)
      Me.mnuHelpUpgradeDs2005Guide.Text = "Upgrading from Designer Suite 200&5..."
      '
      'ToolStripSeparator38
      '
      Me.ToolStripSeparator38.Name = "ToolStripSeparator38"
      Me.ToolStripSeparator38.Size = New System.Drawing.Size(273, 6)
      '
      'mnuHelpProjectBuilder
      '
      Me.mnuHelpProjectBuilder.Name = "mnuHelpProjectBuilder"
      Me.mnuHelpProjectBuilder.Size = New System.Drawing.Size(276, 22)
      Me.mnuHelpProjectBuilder.Text = "SE &Project Builder Help..."
      '
      'mnuHelpSeparatorProjectBuilder
      '
      Me.mnuHelpSeparatorProjectBuilder.Name = "mnuHelpSeparatorProjectBuilder"
      Me.mnuHelpSeparatorProjectBuilder.Size = New System.Drawing.Size(273, 6)
      '
      'mnuHelpEmailPartSupport
      '
      Me.mnuHelpEmailPartSupport.Name = "mnuHelpEmailPartSupport"
      Me.mnuHelpEmailPartSupport.Size = New System.Drawing.Size(276, 22)
      Me.mnuHelpEmailPartSupport.Text = "Report Par&t Database Issue..."
      '
      'mnuHelpEmailAdmins
      '
      Me.mnuHelpEmailAdmins.Name = "mnuHelpEmailAdmins"
      Me.mnuHelpEmailAdmins.Size = New System.Drawing.Size(276, 22)
      Me.mnuHelpEmailAdmins.Text = "E&mail My Administrator..."
      '
      'mnuHelpTeamviewer
      '
      Me.mnuHelpTeamviewer.Image = CType(resources.GetObject("mnuHelpTeamviewer.Image"), System.Drawing.Image)
      Me.mnuHelpTeamviewer.Name = "mnuHelpTeamviewer"
      Me.mnuHelpTeamviewer.Size = New System.Drawing.Size(276, 22)
      Me.mnuHelpTeamviewer.Text = "Aldenor &TeamViewer Screen Share..."
      '
      'ToolStripSeparator6
      '
      Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
      Me.ToolStripSeparator6.Size = New System.Drawing.Size(273, 6)
      '
      'mnuHelpReleaseNotes
      '
      Me.mnuHelpReleaseNotes.Image = CType(resources.GetObject("mnuHelpReleaseNotes.Image"), System.Drawing.Image)
      Me.mnuHelpReleaseNotes.ImageTransparentColor = System.Drawing.Color.Fuchsia
      Me.mnuHelpReleaseNotes.Name = "mnuHelpReleaseNotes"
      Me.mnuHelpReleaseNotes.Size = New System.Drawing.Size(276, 22)
      Me.mnuHelpReleaseNotes.Text = "&Release Notes (What's New)..."
      '
      'ToolStripSeparator31
      '
      Me.ToolStripSeparator31.Name = "ToolStripSeparator31"
      Me.ToolStripSeparator31.Size = New System.Drawing.Size(273, 6)
      '
      'mnuHelpAbout
      '
      Me.mnuHelpAbout.Image = CType(resources.GetObject("mnuHelpAbout.Image"), System.Drawing.Image)
      Me.mnuHelpAbout.Name = "mnuHelpAbout"
      Me.mnuHelpAbout.Size = New System.Drawing.Size(276, 22)
      Me.mnuHelpAbout.Text = "&About Aldenor Studio..."
      '
      'ToolStripContainer
      '
      '
      'ToolStripContainer.BottomToolStripPanel
      '
      Me.ToolStripContainer.BottomToolStripPanel.Controls.Add(Me.StatusStrip)
      '
      'ToolStripContainer.ContentPanel
      '
      Me.ToolStripContainer.ContentPanel.Controls.Add(Me.pnlPropertyTabs)
      Me.ToolStripContainer.ContentPanel.Controls.Add(Me.Splitter3)
      Me.ToolStripContainer.ContentPanel.Controls.Add(Me.pnlNetworkView)
      Me.ToolStripContainer.ContentPanel.Controls.Add(Me.Splitter2)
      Me.ToolStripContainer.ContentPanel.Controls.Add(Me.pnlProjectView)
      Me.ToolStripContainer.ContentPanel.Controls.Add(Me.Splitter1)
      Me.ToolStripContainer.ContentPanel.Controls.Add(Me.pnlToolbox)
      Me.ToolStripContainer.ContentPanel.Size = New System.Drawing.Size(978, 373)
      Me.ToolStripContainer.Dock = System.Windows.Forms.DockStyle.Fill
      '
      'ToolStripContainer.LeftToolStripPanel
      '
      Me.ToolStripContainer.LeftToolStripPanel.Controls.Add(Me.tsView)
      Me.ToolStripContainer.Location = New System.Drawing.Point(0, 0)
      Me.ToolStripContainer.Name = "ToolStripContainer"
      Me.ToolStripContainer.Size = New System.Drawing.Size(978, 469)
      Me.ToolStripContainer.TabIndex = 7
      Me.ToolStripContainer.Text = "ToolStripContainer1"
      '
      'ToolStripContainer.TopToolStripPanel
      '
      Me.ToolStripContainer.TopToolStripPanel.Controls.Add(Me.mspMain)
      Me.ToolStripContainer.TopToolStripPanel.Controls.Add(Me.tspMain)
      Me.ToolStripContainer.TopToolStripPanel.Controls.Add(Me.tspEstimating)
      '
      'pnlPropertyTabs
      '
      Me.pnlPropertyTabs.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
      Me.pnlPropertyTabs.Controls.Add(Me.tcTopTabControl)
      Me.pnlPropertyTabs.Dock = System.Windows.Forms.DockStyle.Fill
      Me.pnlPropertyTabs.IgnoreFocus = False
      Me.pnlPropertyTabs.ImageList = Nothing
      Me.pnlPropertyTabs.Location = New System.Drawing.Point(559, 0)
      Me.pnlPropertyTabs.Name = "pnlPropertyTabs"
      Me.pnlPropertyTabs.PanelSelectMode = Aldenor.Qt.UI.Application.VeltaLiaPanelSelectMode.ComponentSelectMode
      Me.pnlPropertyTabs.SelectedBackColor = System.Drawing.Color.Blue
      Me.pnlPropertyTabs.SelectedForeColor = System.Drawing.Color.White
      Me.pnlPropertyTabs.ShowButton = False
      Me.pnlPropertyTabs.Size = New System.Drawing.Size(419, 373)
      Me.pnlPropertyTabs.TabIndex = 8
      Me.pnlPropertyTabs.Title = "Properties"
      Me.pnlPropertyTabs.UnselectedBackColor = System.Drawing.Color.Silver
      Me.pnlPropertyTabs.UnselectedForeColor = System.Drawing.Color.Black
      '
      'tcTopTabControl
      '
      Me.tcTopTabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
               Or System.Windows.Forms.AnchorStyles.Left) _
               Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.tcTopTabControl.ItemSize = New System.Drawing.Size(88, 18)
      Me.tcTopTabControl.Location = New System.Drawing.Point(0, 16)
      Me.tcTopTabControl.Name = "tcTopTabControl"
      Me.tcTopTabControl.SelectedIndex = 0
      Me.tcTopTabControl.Size = New System.Drawing.Size(419, 356)
      Me.tcTopTabControl.TabIndex = 0
      '
      'Splitter3
      '
      Me.Splitter3.Location = New System.Drawing.Point(556, 0)
      Me.Splitter3.Name = "Splitter3"
      Me.Splitter3.Size = New System.Drawing.Size(3, 373)
      Me.Splitter3.TabIndex = 11
      Me.Splitter3.TabStop = False
      '
      'pnlNetworkView
      '
      Me.pnlNetworkView.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
      Me.pnlNetworkView.Controls.Add(Me.tvNetworkView)
      Me.pnlNetworkView.Dock = System.Windows.Forms.DockStyle.Left
      Me.pnlNetworkView.IgnoreFocus = False
      Me.pnlNetworkView.ImageList = Nothing
      Me.pnlNetworkView.Location = New System.Drawing.Point(356, 0)
      Me.pnlNetworkView.Name = "pnlNetworkView"
      Me.pnlNetworkView.PanelSelectMode = Aldenor.Qt.UI.Application.VeltaLiaPanelSelectMode.ComponentSelectMode
      Me.pnlNetworkView.SelectedBackColor = System.Drawing.Color.Blue
      Me.pnlNetworkView.SelectedForeColor = System.Drawing.Color.White
      Me.pnlNetworkView.ShowButton = True
      Me.pnlNetworkView.Size = New System.Drawing.Size(200, 373)
      Me.pnlNetworkView.TabIndex = 6
      Me.pnlNetworkView.Title = "Network View"
      Me.pnlNetworkView.UnselectedBackColor = System.Drawing.Color.Silver
      Me.pnlNetworkView.UnselectedForeColor = System.Drawing.Color.Black
      '
      'tvNetworkView
      '
      Me.tvNetworkView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
               Or System.Windows.Forms.AnchorStyles.Left) _
               Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.tvNetworkView.EnableOwnerDraw = False
      Me.tvNetworkView.HideSelection = False
      Me.tvNetworkView.Location = New System.Drawing.Point(0, 16)
      Me.tvNetworkView.Name = "tvNetworkView"
      Me.tvNetworkView.ShowNodeToolTips = True
      Me.tvNetworkView.Size = New System.Drawing.Size(200, 356)
      Me.tvNetworkView.TabIndex = 0
      '
      'Splitter2
      '
      Me.Splitter2.Location = New System.Drawing.Point(353, 0)
      Me.Splitter2.Name = "Splitter2"
      Me.Splitter2.Size = New System.Drawing.Size(3, 373)
      Me.Splitter2.TabIndex = 10
      Me.Splitter2.TabStop = False
      '
      'pnlProjectView
      '
      Me.pnlProjectView.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
      Me.pnlProjectView.Controls.Add(Me.tvProjectView)
      Me.pnlProjectView.Dock = System.Windows.Forms.DockStyle.Left
      Me.pnlProjectView.IgnoreFocus = False
      Me.pnlProjectView.ImageList = Nothing
      Me.pnlProjectView.Location = New System.Drawing.Point(153, 0)
      Me.pnlProjectView.Name = "pnlProjectView"
      Me.pnlProjectView.PanelSelectMode = Aldenor.Qt.UI.Application.VeltaLiaPanelSelectMode.ComponentSelectMode
      Me.pnlProjectView.SelectedBackColor = System.Drawing.Color.Blue
      Me.pnlProjectView.SelectedForeColor = System.Drawing.Color.White
      Me.pnlProjectView.ShowButton = True
      Me.pnlProjectView.Size = New System.Drawing.Size(200, 373)
      Me.pnlProjectView.TabIndex = 4
      Me.pnlProjectView.Title = "Project View"
      Me.pnlProjectView.UnselectedBackColor = System.Drawing.Color.Silver
      Me.pnlProjectView.UnselectedForeColor = System.Drawing.Color.Black
      '
      'tvProjectView
      '
      Me.tvProjectView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
               Or System.Windows.Forms.AnchorStyles.Left) _
               Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.tvProjectView.EnableOwnerDraw = False
      Me.tvProjectView.HideSelection = False
      Me.tvProjectView.Location = New System.Drawing.Point(0, 16)
      Me.tvProjectView.Name = "tvProjectView"
      Me.tvProjectView.ShowNodeToolTips = True
      Me.tvProjectView.Size = New System.Drawing.Size(200, 356)
      Me.tvProjectView.TabIndex = 0
      '
      'Splitter1
      '
      Me.Splitter1.Location = New System.Drawing.Point(150, 0)
      Me.Splitter1.Name = "Splitter1"
      Me.Splitter1.Size = New System.Drawing.Size(3, 373)
      Me.Splitter1.TabIndex = 9
      Me.Splitter1.TabStop = False
      '
      'pnlToolbox
      '
      Me.pnlToolbox.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
      Me.pnlToolbox.Controls.Add(Me.tvToolbox)
      Me.pnlToolbox.Dock = System.Windows.Forms.DockStyle.Left
      Me.pnlToolbox.IgnoreFocus = False
      Me.pnlToolbox.ImageList = Nothing
      Me.pnlToolbox.Location = New System.Drawing.Point(0, 0)
      Me.pnlToolbox.Name = "pnlToolbox"
      Me.pnlToolbox.PanelSelectMode = Aldenor.Qt.UI.Application.VeltaLiaPanelSelectMode.ComponentSelectMode
      Me.pnlToolbox.SelectedBackColor = System.Drawing.Color.Blue
      Me.pnlToolbox.SelectedForeColor = System.Drawing.Color.White
      Me.pnlToolbox.ShowButton = True
      Me.pnlToolbox.Size = New System.Drawing.Size(150, 373)
      Me.pnlToolbox.TabIndex = 2
      Me.pnlToolbox.Title = "Toolbox"
      Me.pnlToolbox.UnselectedBackColor = System.Drawing.Color.Silver
      Me.pnlToolbox.UnselectedForeColor = System.Drawing.Color.Black
      '
      'tvToolbox
      '
      Me.tvToolbox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
               Or System.Windows.Forms.AnchorStyles.Left) _
               Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
      Me.tvToolbox.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
      Me.tvToolbox.EnableOwnerDraw = False
      Me.tvToolbox.LineColor = System.Drawing.Color.White
      Me.tvToolbox.Location = New System.Drawing.Point(0, 16)
      Me.tvToolbox.Name = "tvToolbox"
      Me.tvToolbox.Size = New System.Drawing.Size(150, 356)
      Me.tvToolbox.TabIndex = 3
      '
      'tsView
      '
      Me.tsView.Dock = System.Windows.Forms.DockStyle.None
      Me.tsView.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.tsView.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
      Me.tsView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbToggleToolbox, Me.tsSeperatorView, Me.tsbToggleProjectView, Me.tsbToggleNetworkView})
      Me.tsView.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
      Me.tsView.Location = New System.Drawing.Point(0, 3)
      Me.tsView.Name = "tsView"
      Me.tsView.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
      Me.tsView.ShowItemToolTips = False
      Me.tsView.Size = New System.Drawing.Size(26, 260)
      Me.tsView.TabIndex = 2
      Me.tsView.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical90
      Me.tsView.Visible = False
      '
      'tsbToggleToolbox
      '
      Me.tsbToggleToolbox.Image = My.Resources.FormIcons.Toolbox
      Me.tsbToggleToolbox.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbToggleToolbox.Name = "tsbToggleToolbox"
      Me.tsbToggleToolbox.RightToLeft = System.Windows.Forms.RightToLeft.No
      Me.tsbToggleToolbox.Size = New System.Drawing.Size(24, 65)
      Me.tsbToggleToolbox.Text = "Toolbox"
      Me.tsbToggleToolbox.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical90
      Me.tsbToggleToolbox.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
      Me.tsbToggleToolbox.Visible = False
      '
      'tsSeperatorView
      '
      Me.tsSeperatorView.Name = "tsSeperatorView"
      Me.tsSeperatorView.Size = New System.Drawing.Size(24, 6)
      Me.tsSeperatorView.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical90
      '
      'tsbToggleProjectView
      '
      Me.tsbToggleProjectView.Image = CType(resources.GetObject("tsbToggleProjectView.Image"), System.Drawing.Image)
      Me.tsbToggleProjectView.ImageTransparentColor = System.Drawing.Color.Black
      Me.tsbToggleProjectView.Name = "tsbToggleProjectView"
      Me.tsbToggleProjectView.Size = New System.Drawing.Size(24, 86)
      Me.tsbToggleProjectView.Text = "Project View"
      Me.tsbToggleProjectView.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical90
      Me.tsbToggleProjectView.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
      Me.tsbToggleProjectView.ToolTipText = "Toggle Folders View"
      Me.tsbToggleProjectView.Visible = False
      '
      'tsbToggleNetworkView
      '
      Me.tsbToggleNetworkView.Image = CType(resources.GetObject("tsbToggleNetworkView.Image"), System.Drawing.Image)
      Me.tsbToggleNetworkView.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbToggleNetworkView.Margin = New System.Windows.Forms.Padding(2, 1, 0, 2)
      Me.tsbToggleNetworkView.Name = "tsbToggleNetworkView"
      Me.tsbToggleNetworkView.Size = New System.Drawing.Size(22, 92)
      Me.tsbToggleNetworkView.Text = "Network View"
      Me.tsbToggleNetworkView.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical90
      Me.tsbToggleNetworkView.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
      Me.tsbToggleNetworkView.Visible = False
      '
      'tspEstimating
      '
      Me.tspEstimating.Dock = System.Windows.Forms.DockStyle.None
      Me.tspEstimating.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
      Me.tspEstimating.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbEstimateSummary, Me.ToolStripSeparator23, Me.tsbEstimateAddArea, Me.tsbEstimateAddSystem, Me.tspIncludeExcludeInEstimate})
      Me.tspEstimating.Location = New System.Drawing.Point(3, 49)
      Me.tspEstimating.Name = "tspEstimating"
      Me.tspEstimating.Size = New System.Drawing.Size(156, 25)
      Me.tspEstimating.TabIndex = 1
      '
      'tsbEstimateSummary
      '
      Me.tsbEstimateSummary.Image = My.Resources.FormIcons.Estimate
      Me.tsbEstimateSummary.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbEstimateSummary.Name = "tsbEstimateSummary"
      Me.tsbEstimateSummary.Size = New System.Drawing.Size(78, 22)
      Me.tsbEstimateSummary.Text = "Summary"
      Me.tsbEstimateSummary.ToolTipText = "Go to Estimate Summary"
      '
      'ToolStripSeparator23
      '
      Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
      Me.ToolStripSeparator23.Size = New System.Drawing.Size(6, 25)
      '
      'tsbEstimateAddArea
      '
      Me.tsbEstimateAddArea.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbEstimateAddArea.Image = CType(resources.GetObject("tsbEstimateAddArea.Image"), System.Drawing.Image)
      Me.tsbEstimateAddArea.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbEstimateAddArea.Name = "tsbEstimateAddArea"
      Me.tsbEstimateAddArea.Size = New System.Drawing.Size(23, 22)
      Me.tsbEstimateAddArea.Text = "ToolStripButton1"
      Me.tsbEstimateAddArea.ToolTipText = "Add Area"
      '
      'tsbEstimateAddSystem
      '
      Me.tsbEstimateAddSystem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tsbEstimateAddSystem.Image = My.Resources.FormIcons.System
      Me.tsbEstimateAddSystem.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tsbEstimateAddSystem.Name = "tsbEstimateAddSystem"
      Me.tsbEstimateAddSystem.Size = New System.Drawing.Size(23, 22)
      Me.tsbEstimateAddSystem.Text = "ToolStripButton1"
      Me.tsbEstimateAddSystem.ToolTipText = "Add System"
      '
      'tspIncludeExcludeInEstimate
      '
      Me.tspIncludeExcludeInEstimate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
      Me.tspIncludeExcludeInEstimate.Image = CType(resources.GetObject("tspIncludeExcludeInEstimate.Image"), System.Drawing.Image)
      Me.tspIncludeExcludeInEstimate.ImageTransparentColor = System.Drawing.Color.Magenta
      Me.tspIncludeExcludeInEstimate.Name = "tspIncludeExcludeInEstimate"
      Me.tspIncludeExcludeInEstimate.Size = New System.Drawing.Size(23, 22)
      Me.tspIncludeExcludeInEstimate.Text = "Include/Exclude from Estimate"
      '
      'mnuDeveloperSteveCalendar
      '
      Me.mnuDeveloperSteveCalendar.Name = "mnuDeveloperSteveCalendar"
      Me.mnuDeveloperSteveCalendar.Size = New System.Drawing.Size(243, 22)
      Me.mnuDeveloperSteveCalendar.Text = "Calendar Test"
      '
      'frmStudio
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
      Me.ClientSize = New System.Drawing.Size(978, 469)
      Me.Controls.Add(Me.ToolStripContainer)
      Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
      Me.MainMenuStrip = Me.mspMain
      Me.Name = "frmStudio"
      Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
      Me.Text = "Aldenor Studio"
      Me.StatusStrip.ResumeLayout(False)
      Me.StatusStrip.PerformLayout()
      Me.tspMain.ResumeLayout(False)
      Me.tspMain.PerformLayout()
      Me.mspMain.ResumeLayout(False)
      Me.mspMain.PerformLayout()
      Me.ToolStripContainer.BottomToolStripPanel.ResumeLayout(False)
      Me.ToolStripContainer.BottomToolStripPanel.PerformLayout()
      Me.ToolStripContainer.ContentPanel.ResumeLayout(False)
      Me.ToolStripContainer.LeftToolStripPanel.ResumeLayout(False)
      Me.ToolStripContainer.LeftToolStripPanel.PerformLayout()
      Me.ToolStripContainer.TopToolStripPanel.ResumeLayout(False)
      Me.ToolStripContainer.TopToolStripPanel.PerformLayout()
      Me.ToolStripContainer.ResumeLayout(False)
      Me.ToolStripContainer.PerformLayout()
      Me.pnlPropertyTabs.ResumeLayout(False)
      Me.pnlNetworkView.ResumeLayout(False)
      Me.pnlProjectView.ResumeLayout(False)
      Me.pnlToolbox.ResumeLayout(False)
      Me.tsView.ResumeLayout(False)
      Me.tsView.PerformLayout()
      Me.tspEstimating.ResumeLayout(False)
      Me.tspEstimating.PerformLayout()
      Me.ResumeLayout(False)

   End Sub
End Class
