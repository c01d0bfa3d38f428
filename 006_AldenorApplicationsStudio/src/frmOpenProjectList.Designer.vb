Imports System.ComponentModel
Imports System.Windows.Forms
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Windows.Forms

Partial Class frmOpenProjectList
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOpenProjectList))
        Me.scLists = New System.Windows.Forms.SplitContainer()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtFilterLocalProjects = New System.Windows.Forms.TextBox()
        Me.btnImportDs2005 = New System.Windows.Forms.Button()
        Me.btnHideLocalProjects = New System.Windows.Forms.Button()
        Me.btnDeleteLocalProject = New System.Windows.Forms.Button()
        Me.lblLocal = New System.Windows.Forms.Label()
        Me.lvLocalProjects = New Aldenor.Qt.UI.Application.VeltaLiaListView()
        Me.colName = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colUpdated = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colLocalJobQuoteNumber = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.btnNew = New System.Windows.Forms.Button()
        Me.btnOpenLocalProject = New System.Windows.Forms.Button()
        Me.btnAddToServer = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbxFilterProjectTemplates = New System.Windows.Forms.ComboBox()
        Me.lnkDisconnectedReasons = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.btnCleanupAllServerProjects = New System.Windows.Forms.Button()
        Me.btnOpenParentProject = New System.Windows.Forms.Button()
        Me.lvServerProjects = New Aldenor.Qt.UI.Application.VeltaLiaListView()
        Me.colProjectName = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colJobQuoteNumber = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colLastOpened = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colLastUploaded = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colCheckedOutBy = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colCheckedOutDate = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.colTotalFileSize = New Aldenor.Windows.Forms.SwColumnHeader()
        Me.btnUploadAll = New System.Windows.Forms.Button()
        Me.btnOpenNetworkProject = New System.Windows.Forms.Button()
        Me.splProjectGroups = New System.Windows.Forms.Splitter()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lblCheckedProjectGroupCount = New System.Windows.Forms.Label()
        Me.cbxIntersectFilter = New System.Windows.Forms.ComboBox()
        Me.tvProjectGroups = New Aldenor.Qt.UI.Tree.VeltaLiaTreeView()
        Me.btnProjectGroups = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkIncludeChildProjects = New System.Windows.Forms.CheckBox()
        Me.btnDesignerSuite = New Aldenor.Qt.VeltaLiaCheckedFlatButton()
        Me.btnClearFilters = New System.Windows.Forms.Button()
        Me.btnAll = New Aldenor.Qt.VeltaLiaCheckedFlatButton()
        Me.btnLibrary = New Aldenor.Qt.VeltaLiaCheckedFlatButton()
        Me.btnEstimate = New Aldenor.Qt.VeltaLiaCheckedFlatButton()
        Me.btnJob = New Aldenor.Qt.VeltaLiaCheckedFlatButton()
        Me.btnCustomerSite = New Aldenor.Qt.VeltaLiaCheckedFlatButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkShowProjectGroups = New System.Windows.Forms.CheckBox()
        Me.btnViewLocalProjects = New System.Windows.Forms.Button()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.lblNetwork = New System.Windows.Forms.Label()
        Me.txtFilterServerProjects = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ttNetwork = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblLocalFileAlertMax = New System.Windows.Forms.Label()
        Me.lblLocalFileAlertMin = New System.Windows.Forms.Label()
        Me.btnSetQuota = New System.Windows.Forms.Button()
        Me.optShowDiskFreeSpace = New System.Windows.Forms.RadioButton()
        Me.lblTotalLocalFileSize = New System.Windows.Forms.Label()
        Me.txtTotalLocalFileSize = New System.Windows.Forms.TextBox()
        Me.optShowQuotaUsage = New System.Windows.Forms.RadioButton()
        Me.mnuServerProjectContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.pbLocalFileUsage = New Aldenor.Qt.UI.Application.VeltaLiaProgressBar()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        CType(Me.scLists, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scLists.Panel1.SuspendLayout()
        Me.scLists.Panel2.SuspendLayout()
        Me.scLists.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.btnDesignerSuite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnAll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnLibrary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnEstimate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnJob, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnCustomerSite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'scLists
        '
        Me.scLists.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.scLists.BackColor = System.Drawing.SystemColors.ControlLight
        Me.scLists.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scLists.Location = New System.Drawing.Point(0, 0)
        Me.scLists.Name = "scLists"
        Me.scLists.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scLists.Panel1
        '
        Me.scLists.Panel1.Controls.Add(Me.Panel1)
        '
        'scLists.Panel2
        '
        Me.scLists.Panel2.Controls.Add(Me.Panel2)
        Me.scLists.Size = New System.Drawing.Size(919, 537)
        Me.scLists.SplitterDistance = 229
        Me.scLists.TabIndex = 11
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.txtFilterLocalProjects)
        Me.Panel1.Controls.Add(Me.btnImportDs2005)
        Me.Panel1.Controls.Add(Me.btnHideLocalProjects)
        Me.Panel1.Controls.Add(Me.btnDeleteLocalProject)
        Me.Panel1.Controls.Add(Me.lblLocal)
        Me.Panel1.Controls.Add(Me.lvLocalProjects)
        Me.Panel1.Controls.Add(Me.btnNew)
        Me.Panel1.Controls.Add(Me.btnOpenLocalProject)
        Me.Panel1.Controls.Add(Me.btnAddToServer)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(919, 229)
        Me.Panel1.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(179, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(44, 13)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Search:"
        '
        'txtFilterLocalProjects
        '
        Me.txtFilterLocalProjects.Location = New System.Drawing.Point(229, 7)
        Me.txtFilterLocalProjects.Name = "txtFilterLocalProjects"
        Me.txtFilterLocalProjects.Size = New System.Drawing.Size(231, 20)
        Me.txtFilterLocalProjects.TabIndex = 16
        '
        'btnImportDs2005
        '
        Me.btnImportDs2005.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImportDs2005.Location = New System.Drawing.Point(125, 192)
        Me.btnImportDs2005.Name = "btnImportDs2005"
        Me.btnImportDs2005.Size = New System.Drawing.Size(148, 23)
        Me.btnImportDs2005.TabIndex = 6
        Me.btnImportDs2005.Text = "Import DS 2005 Project..."
        Me.btnImportDs2005.UseVisualStyleBackColor = True
        '
        'btnHideLocalProjects
        '
        Me.btnHideLocalProjects.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHideLocalProjects.Location = New System.Drawing.Point(770, 192)
        Me.btnHideLocalProjects.Name = "btnHideLocalProjects"
        Me.btnHideLocalProjects.Size = New System.Drawing.Size(135, 23)
        Me.btnHideLocalProjects.TabIndex = 5
        Me.btnHideLocalProjects.Text = "Hide Local Projects <<"
        Me.btnHideLocalProjects.UseVisualStyleBackColor = True
        '
        'btnDeleteLocalProject
        '
        Me.btnDeleteLocalProject.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteLocalProject.Location = New System.Drawing.Point(566, 192)
        Me.btnDeleteLocalProject.Name = "btnDeleteLocalProject"
        Me.btnDeleteLocalProject.Size = New System.Drawing.Size(105, 23)
        Me.btnDeleteLocalProject.TabIndex = 4
        Me.btnDeleteLocalProject.Text = "Delete Project"
        Me.btnDeleteLocalProject.UseVisualStyleBackColor = True
        '
        'lblLocal
        '
        Me.lblLocal.AutoSize = True
        Me.lblLocal.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLocal.Location = New System.Drawing.Point(12, 5)
        Me.lblLocal.Name = "lblLocal"
        Me.lblLocal.Size = New System.Drawing.Size(122, 20)
        Me.lblLocal.TabIndex = 1
        Me.lblLocal.Text = "Local Projects"
        '
        'lvLocalProjects
        '
        Me.lvLocalProjects.AlwaysShowSelection = True
        Me.lvLocalProjects.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvLocalProjects.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colUpdated, Me.colLocalJobQuoteNumber})
        Me.lvLocalProjects.ColumnSortingDisabled = False
        Me.lvLocalProjects.FullRowSelect = True
        Me.lvLocalProjects.Location = New System.Drawing.Point(12, 32)
        Me.lvLocalProjects.MultiSelect = False
        Me.lvLocalProjects.Name = "lvLocalProjects"
        Me.lvLocalProjects.Size = New System.Drawing.Size(893, 154)
        Me.lvLocalProjects.TabIndex = 0
        Me.lvLocalProjects.UseCompatibleStateImageBehavior = False
        Me.lvLocalProjects.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.String
        Me.colName.Text = "Project Name"
        Me.colName.Width = 183
        '
        'colUpdated
        '
        Me.colUpdated.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.SwDateTime
        Me.colUpdated.Text = "Last Modified Date"
        Me.colUpdated.Width = 152
        '
        'colLocalJobQuoteNumber
        '
        Me.colLocalJobQuoteNumber.Text = "Job/Quote #"
        Me.colLocalJobQuoteNumber.Width = 117
        '
        'btnNew
        '
        Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNew.Location = New System.Drawing.Point(12, 192)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(107, 23)
        Me.btnNew.TabIndex = 1
        Me.btnNew.Text = "New Project..."
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'btnOpenLocalProject
        '
        Me.btnOpenLocalProject.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOpenLocalProject.Location = New System.Drawing.Point(300, 192)
        Me.btnOpenLocalProject.Name = "btnOpenLocalProject"
        Me.btnOpenLocalProject.Size = New System.Drawing.Size(127, 23)
        Me.btnOpenLocalProject.TabIndex = 2
        Me.btnOpenLocalProject.Text = "Open Local Project"
        Me.btnOpenLocalProject.UseVisualStyleBackColor = True
        '
        'btnAddToServer
        '
        Me.btnAddToServer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddToServer.Location = New System.Drawing.Point(433, 192)
        Me.btnAddToServer.Name = "btnAddToServer"
        Me.btnAddToServer.Size = New System.Drawing.Size(127, 23)
        Me.btnAddToServer.TabIndex = 3
        Me.btnAddToServer.Text = "Add Project To Server"
        Me.btnAddToServer.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.cbxFilterProjectTemplates)
        Me.Panel2.Controls.Add(Me.lnkDisconnectedReasons)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.btnDesignerSuite)
        Me.Panel2.Controls.Add(Me.btnClearFilters)
        Me.Panel2.Controls.Add(Me.btnAll)
        Me.Panel2.Controls.Add(Me.btnLibrary)
        Me.Panel2.Controls.Add(Me.btnEstimate)
        Me.Panel2.Controls.Add(Me.btnJob)
        Me.Panel2.Controls.Add(Me.btnCustomerSite)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.chkShowProjectGroups)
        Me.Panel2.Controls.Add(Me.btnViewLocalProjects)
        Me.Panel2.Controls.Add(Me.lblFilter)
        Me.Panel2.Controls.Add(Me.lblNetwork)
        Me.Panel2.Controls.Add(Me.txtFilterServerProjects)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(919, 304)
        Me.Panel2.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(641, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(122, 13)
        Me.Label2.TabIndex = 43
        Me.Label2.Text = "Project Templates:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxFilterProjectTemplates
        '
        Me.cbxFilterProjectTemplates.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxFilterProjectTemplates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxFilterProjectTemplates.FormattingEnabled = True
        Me.cbxFilterProjectTemplates.Location = New System.Drawing.Point(769, 38)
        Me.cbxFilterProjectTemplates.Name = "cbxFilterProjectTemplates"
        Me.cbxFilterProjectTemplates.Size = New System.Drawing.Size(137, 21)
        Me.cbxFilterProjectTemplates.TabIndex = 42
        '
        'lnkDisconnectedReasons
        '
        Me.lnkDisconnectedReasons.AutoSize = True
        Me.lnkDisconnectedReasons.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkDisconnectedReasons.ForeColor = System.Drawing.Color.Blue
        Me.lnkDisconnectedReasons.Location = New System.Drawing.Point(465, 13)
        Me.lnkDisconnectedReasons.Name = "lnkDisconnectedReasons"
        Me.lnkDisconnectedReasons.Size = New System.Drawing.Size(128, 13)
        Me.lnkDisconnectedReasons.TabIndex = 41
        Me.lnkDisconnectedReasons.Text = "Why Am I Disconnected?"
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.Controls.Add(Me.Panel5)
        Me.Panel3.Controls.Add(Me.splProjectGroups)
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Location = New System.Drawing.Point(-1, 65)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(919, 238)
        Me.Panel3.TabIndex = 40
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.btnCleanupAllServerProjects)
        Me.Panel5.Controls.Add(Me.btnOpenParentProject)
        Me.Panel5.Controls.Add(Me.lvServerProjects)
        Me.Panel5.Controls.Add(Me.btnUploadAll)
        Me.Panel5.Controls.Add(Me.btnOpenNetworkProject)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(203, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(716, 238)
        Me.Panel5.TabIndex = 4
        '
        'btnCleanupAllServerProjects
        '
        Me.btnCleanupAllServerProjects.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCleanupAllServerProjects.Location = New System.Drawing.Point(524, 203)
        Me.btnCleanupAllServerProjects.Name = "btnCleanupAllServerProjects"
        Me.btnCleanupAllServerProjects.Size = New System.Drawing.Size(86, 23)
        Me.btnCleanupAllServerProjects.TabIndex = 5
        Me.btnCleanupAllServerProjects.Text = "Cleanup All"
        Me.btnCleanupAllServerProjects.UseVisualStyleBackColor = True
        '
        'btnOpenParentProject
        '
        Me.btnOpenParentProject.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOpenParentProject.Location = New System.Drawing.Point(130, 203)
        Me.btnOpenParentProject.Name = "btnOpenParentProject"
        Me.btnOpenParentProject.Size = New System.Drawing.Size(130, 23)
        Me.btnOpenParentProject.TabIndex = 4
        Me.btnOpenParentProject.Text = "Open Parent Project"
        Me.btnOpenParentProject.UseVisualStyleBackColor = True
        '
        'lvServerProjects
        '
        Me.lvServerProjects.AlwaysShowSelection = True
        Me.lvServerProjects.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvServerProjects.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colProjectName, Me.colJobQuoteNumber, Me.colLastOpened, Me.colLastUploaded, Me.colCheckedOutBy, Me.colCheckedOutDate, Me.colTotalFileSize})
        Me.lvServerProjects.ColumnSortingDisabled = False
        Me.lvServerProjects.FullRowSelect = True
        Me.lvServerProjects.Location = New System.Drawing.Point(12, 3)
        Me.lvServerProjects.MultiSelect = False
        Me.lvServerProjects.Name = "lvServerProjects"
        Me.lvServerProjects.Size = New System.Drawing.Size(690, 194)
        Me.lvServerProjects.TabIndex = 1
        Me.lvServerProjects.UseCompatibleStateImageBehavior = False
        Me.lvServerProjects.View = System.Windows.Forms.View.Details
        '
        'colProjectName
        '
        Me.colProjectName.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.String
        Me.colProjectName.Text = "Project Name"
        Me.colProjectName.Width = 199
        '
        'colJobQuoteNumber
        '
        Me.colJobQuoteNumber.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.String
        Me.colJobQuoteNumber.Text = "Job/Quote #"
        Me.colJobQuoteNumber.Width = 113
        '
        'colLastOpened
        '
        Me.colLastOpened.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.SwDateTime
        Me.colLastOpened.Text = "Last Opened"
        Me.colLastOpened.Width = 131
        '
        'colLastUploaded
        '
        Me.colLastUploaded.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.SwDateTimeUtc
        Me.colLastUploaded.Text = "Last Uploaded"
        Me.colLastUploaded.Width = 122
        '
        'colCheckedOutBy
        '
        Me.colCheckedOutBy.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.String
        Me.colCheckedOutBy.Text = "Checked Out By"
        Me.colCheckedOutBy.Width = 131
        '
        'colCheckedOutDate
        '
        Me.colCheckedOutDate.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.SwDateTime
        Me.colCheckedOutDate.Text = "Checked Out Date"
        Me.colCheckedOutDate.Width = 125
        '
        'colTotalFileSize
        '
        Me.colTotalFileSize.ColumnSortType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.SwSize
        Me.colTotalFileSize.Text = "Local File Size"
        Me.colTotalFileSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colTotalFileSize.Width = 87
        '
        'btnUploadAll
        '
        Me.btnUploadAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUploadAll.Enabled = False
        Me.btnUploadAll.Location = New System.Drawing.Point(616, 203)
        Me.btnUploadAll.Name = "btnUploadAll"
        Me.btnUploadAll.Size = New System.Drawing.Size(86, 23)
        Me.btnUploadAll.TabIndex = 3
        Me.btnUploadAll.Text = "Upload All"
        Me.btnUploadAll.UseVisualStyleBackColor = True
        '
        'btnOpenNetworkProject
        '
        Me.btnOpenNetworkProject.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOpenNetworkProject.Location = New System.Drawing.Point(12, 203)
        Me.btnOpenNetworkProject.Name = "btnOpenNetworkProject"
        Me.btnOpenNetworkProject.Size = New System.Drawing.Size(112, 23)
        Me.btnOpenNetworkProject.TabIndex = 1
        Me.btnOpenNetworkProject.Text = "Open Project"
        Me.btnOpenNetworkProject.UseVisualStyleBackColor = True
        '
        'splProjectGroups
        '
        Me.splProjectGroups.BackColor = System.Drawing.SystemColors.ControlLight
        Me.splProjectGroups.Location = New System.Drawing.Point(200, 0)
        Me.splProjectGroups.Name = "splProjectGroups"
        Me.splProjectGroups.Size = New System.Drawing.Size(3, 238)
        Me.splProjectGroups.TabIndex = 18
        Me.splProjectGroups.TabStop = False
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.lblCheckedProjectGroupCount)
        Me.Panel4.Controls.Add(Me.cbxIntersectFilter)
        Me.Panel4.Controls.Add(Me.tvProjectGroups)
        Me.Panel4.Controls.Add(Me.btnProjectGroups)
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Controls.Add(Me.chkIncludeChildProjects)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.MinimumSize = New System.Drawing.Size(200, 2)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(200, 238)
        Me.Panel4.TabIndex = 17
        '
        'lblCheckedProjectGroupCount
        '
        Me.lblCheckedProjectGroupCount.AutoSize = True
        Me.lblCheckedProjectGroupCount.Location = New System.Drawing.Point(25, 56)
        Me.lblCheckedProjectGroupCount.Name = "lblCheckedProjectGroupCount"
        Me.lblCheckedProjectGroupCount.Size = New System.Drawing.Size(127, 13)
        Me.lblCheckedProjectGroupCount.TabIndex = 21
        Me.lblCheckedProjectGroupCount.Text = "of the N checked Groups"
        '
        'cbxIntersectFilter
        '
        Me.cbxIntersectFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxIntersectFilter.FormattingEnabled = True
        Me.cbxIntersectFilter.Items.AddRange(New Object() {"Any", "All"})
        Me.cbxIntersectFilter.Location = New System.Drawing.Point(125, 31)
        Me.cbxIntersectFilter.Name = "cbxIntersectFilter"
        Me.cbxIntersectFilter.Size = New System.Drawing.Size(63, 21)
        Me.cbxIntersectFilter.TabIndex = 20
        '
        'tvProjectGroups
        '
        Me.tvProjectGroups.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvProjectGroups.CheckBoxes = True
        Me.tvProjectGroups.EnableOwnerDraw = False
        Me.tvProjectGroups.HideSelection = False
        Me.tvProjectGroups.Location = New System.Drawing.Point(3, 80)
        Me.tvProjectGroups.Name = "tvProjectGroups"
        Me.tvProjectGroups.Size = New System.Drawing.Size(190, 117)
        Me.tvProjectGroups.TabIndex = 19
        '
        'btnProjectGroups
        '
        Me.btnProjectGroups.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnProjectGroups.Location = New System.Drawing.Point(3, 203)
        Me.btnProjectGroups.Name = "btnProjectGroups"
        Me.btnProjectGroups.Size = New System.Drawing.Size(131, 23)
        Me.btnProjectGroups.TabIndex = 16
        Me.btnProjectGroups.Text = "Edit Project Groups..."
        Me.btnProjectGroups.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 34)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(121, 13)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Showing the Projects in "
        '
        'chkIncludeChildProjects
        '
        Me.chkIncludeChildProjects.AutoSize = True
        Me.chkIncludeChildProjects.Checked = True
        Me.chkIncludeChildProjects.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeChildProjects.Location = New System.Drawing.Point(9, 8)
        Me.chkIncludeChildProjects.Name = "chkIncludeChildProjects"
        Me.chkIncludeChildProjects.Size = New System.Drawing.Size(187, 17)
        Me.chkIncludeChildProjects.TabIndex = 18
        Me.chkIncludeChildProjects.Text = "Also Show Projects in Sub-Groups"
        Me.chkIncludeChildProjects.UseVisualStyleBackColor = True
        '
        'btnDesignerSuite
        '
        Me.btnDesignerSuite.ActAsRadioButton = True
        Me.btnDesignerSuite.Checked = False
        Me.btnDesignerSuite.ImageLocation = ""
        Me.btnDesignerSuite.IsMouseIn = False
        Me.btnDesignerSuite.Location = New System.Drawing.Point(360, 36)
        Me.btnDesignerSuite.Name = "btnDesignerSuite"
        Me.btnDesignerSuite.Size = New System.Drawing.Size(24, 23)
        Me.btnDesignerSuite.TabIndex = 37
        Me.btnDesignerSuite.TabStop = False
        Me.btnDesignerSuite.Text = "VeltaLiaCheckedFlatButton1"
        Me.ttNetwork.SetToolTip(Me.btnDesignerSuite, "Show Designer Projects")
        '
        'btnClearFilters
        '
        Me.btnClearFilters.Enabled = False
        Me.btnClearFilters.Location = New System.Drawing.Point(434, 36)
        Me.btnClearFilters.Name = "btnClearFilters"
        Me.btnClearFilters.Size = New System.Drawing.Size(91, 23)
        Me.btnClearFilters.TabIndex = 36
        Me.btnClearFilters.Text = "Clear Filters"
        Me.btnClearFilters.UseVisualStyleBackColor = True
        '
        'btnAll
        '
        Me.btnAll.ActAsRadioButton = True
        Me.btnAll.Checked = False
        Me.btnAll.ImageLocation = ""
        Me.btnAll.IsMouseIn = False
        Me.btnAll.Location = New System.Drawing.Point(240, 36)
        Me.btnAll.Name = "btnAll"
        Me.btnAll.Size = New System.Drawing.Size(24, 23)
        Me.btnAll.TabIndex = 35
        Me.btnAll.TabStop = False
        Me.btnAll.Text = "VeltaLiaCheckedFlatButton1"
        Me.ttNetwork.SetToolTip(Me.btnAll, "Show All")
        '
        'btnLibrary
        '
        Me.btnLibrary.ActAsRadioButton = True
        Me.btnLibrary.Checked = False
        Me.btnLibrary.ImageLocation = ""
        Me.btnLibrary.IsMouseIn = False
        Me.btnLibrary.Location = New System.Drawing.Point(390, 36)
        Me.btnLibrary.Name = "btnLibrary"
        Me.btnLibrary.Size = New System.Drawing.Size(24, 23)
        Me.btnLibrary.TabIndex = 34
        Me.btnLibrary.TabStop = False
        Me.btnLibrary.Text = "VeltaLiaCheckedFlatButton1"
        Me.ttNetwork.SetToolTip(Me.btnLibrary, "Show Library Projects")
        '
        'btnEstimate
        '
        Me.btnEstimate.ActAsRadioButton = True
        Me.btnEstimate.Checked = False
        Me.btnEstimate.ImageLocation = ""
        Me.btnEstimate.IsMouseIn = False
        Me.btnEstimate.Location = New System.Drawing.Point(330, 36)
        Me.btnEstimate.Name = "btnEstimate"
        Me.btnEstimate.Size = New System.Drawing.Size(24, 23)
        Me.btnEstimate.TabIndex = 33
        Me.btnEstimate.TabStop = False
        Me.btnEstimate.Text = "VeltaLiaCheckedFlatButton1"
        Me.ttNetwork.SetToolTip(Me.btnEstimate, "Show Estimates")
        '
        'btnJob
        '
        Me.btnJob.ActAsRadioButton = True
        Me.btnJob.Checked = False
        Me.btnJob.ImageLocation = ""
        Me.btnJob.IsMouseIn = False
        Me.btnJob.Location = New System.Drawing.Point(300, 36)
        Me.btnJob.Name = "btnJob"
        Me.btnJob.Size = New System.Drawing.Size(24, 23)
        Me.btnJob.TabIndex = 32
        Me.btnJob.TabStop = False
        Me.btnJob.Text = "VeltaLiaCheckedFlatButton1"
        Me.ttNetwork.SetToolTip(Me.btnJob, "Show Jobs")
        '
        'btnCustomerSite
        '
        Me.btnCustomerSite.ActAsRadioButton = True
        Me.btnCustomerSite.Checked = False
        Me.btnCustomerSite.ImageLocation = ""
        Me.btnCustomerSite.IsMouseIn = False
        Me.btnCustomerSite.Location = New System.Drawing.Point(270, 36)
        Me.btnCustomerSite.Name = "btnCustomerSite"
        Me.btnCustomerSite.Size = New System.Drawing.Size(24, 23)
        Me.btnCustomerSite.TabIndex = 31
        Me.btnCustomerSite.TabStop = False
        Me.btnCustomerSite.Text = "VeltaLiaCheckedFlatButton1"
        Me.ttNetwork.SetToolTip(Me.btnCustomerSite, "Show Customer Sites")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(164, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Project Type:"
        '
        'chkShowProjectGroups
        '
        Me.chkShowProjectGroups.AutoSize = True
        Me.chkShowProjectGroups.Checked = True
        Me.chkShowProjectGroups.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowProjectGroups.Location = New System.Drawing.Point(16, 39)
        Me.chkShowProjectGroups.Name = "chkShowProjectGroups"
        Me.chkShowProjectGroups.Size = New System.Drawing.Size(126, 17)
        Me.chkShowProjectGroups.TabIndex = 19
        Me.chkShowProjectGroups.Text = "Show Project Groups"
        Me.chkShowProjectGroups.UseVisualStyleBackColor = True
        '
        'btnViewLocalProjects
        '
        Me.btnViewLocalProjects.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnViewLocalProjects.Location = New System.Drawing.Point(770, 8)
        Me.btnViewLocalProjects.Name = "btnViewLocalProjects"
        Me.btnViewLocalProjects.Size = New System.Drawing.Size(135, 23)
        Me.btnViewLocalProjects.TabIndex = 2
        Me.btnViewLocalProjects.Text = "Show Local Projects >>"
        Me.btnViewLocalProjects.UseVisualStyleBackColor = True
        '
        'lblFilter
        '
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Location = New System.Drawing.Point(178, 13)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(44, 13)
        Me.lblFilter.TabIndex = 15
        Me.lblFilter.Text = "Search:"
        '
        'lblNetwork
        '
        Me.lblNetwork.AutoSize = True
        Me.lblNetwork.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNetwork.Location = New System.Drawing.Point(12, 8)
        Me.lblNetwork.Name = "lblNetwork"
        Me.lblNetwork.Size = New System.Drawing.Size(131, 20)
        Me.lblNetwork.TabIndex = 4
        Me.lblNetwork.Text = "Server Projects"
        '
        'txtFilterServerProjects
        '
        Me.txtFilterServerProjects.Location = New System.Drawing.Point(228, 10)
        Me.txtFilterServerProjects.Name = "txtFilterServerProjects"
        Me.txtFilterServerProjects.Size = New System.Drawing.Size(231, 20)
        Me.txtFilterServerProjects.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(833, 589)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 23)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblLocalFileAlertMax
        '
        Me.lblLocalFileAlertMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLocalFileAlertMax.Location = New System.Drawing.Point(642, 580)
        Me.lblLocalFileAlertMax.Name = "lblLocalFileAlertMax"
        Me.lblLocalFileAlertMax.Size = New System.Drawing.Size(66, 13)
        Me.lblLocalFileAlertMax.TabIndex = 18
        Me.lblLocalFileAlertMax.Text = "99.9 GB"
        Me.lblLocalFileAlertMax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblLocalFileAlertMin
        '
        Me.lblLocalFileAlertMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblLocalFileAlertMin.AutoSize = True
        Me.lblLocalFileAlertMin.Location = New System.Drawing.Point(175, 579)
        Me.lblLocalFileAlertMin.Name = "lblLocalFileAlertMin"
        Me.lblLocalFileAlertMin.Size = New System.Drawing.Size(50, 13)
        Me.lblLocalFileAlertMin.TabIndex = 17
        Me.lblLocalFileAlertMin.Text = "C:\ Drive"
        Me.lblLocalFileAlertMin.Visible = False
        '
        'btnSetQuota
        '
        Me.btnSetQuota.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSetQuota.Location = New System.Drawing.Point(719, 595)
        Me.btnSetQuota.Name = "btnSetQuota"
        Me.btnSetQuota.Size = New System.Drawing.Size(81, 20)
        Me.btnSetQuota.TabIndex = 15
        Me.btnSetQuota.Text = "Set Quota..."
        Me.btnSetQuota.UseVisualStyleBackColor = True
        Me.btnSetQuota.Visible = False
        '
        'optShowDiskFreeSpace
        '
        Me.optShowDiskFreeSpace.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.optShowDiskFreeSpace.AutoSize = True
        Me.optShowDiskFreeSpace.Checked = True
        Me.optShowDiskFreeSpace.Location = New System.Drawing.Point(16, 575)
        Me.optShowDiskFreeSpace.Name = "optShowDiskFreeSpace"
        Me.optShowDiskFreeSpace.Size = New System.Drawing.Size(134, 17)
        Me.optShowDiskFreeSpace.TabIndex = 19
        Me.optShowDiskFreeSpace.TabStop = True
        Me.optShowDiskFreeSpace.Text = "Show Disk Free Space"
        Me.optShowDiskFreeSpace.UseVisualStyleBackColor = True
        '
        'lblTotalLocalFileSize
        '
        Me.lblTotalLocalFileSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTotalLocalFileSize.AutoSize = True
        Me.lblTotalLocalFileSize.Location = New System.Drawing.Point(9, 550)
        Me.lblTotalLocalFileSize.Name = "lblTotalLocalFileSize"
        Me.lblTotalLocalFileSize.Size = New System.Drawing.Size(299, 13)
        Me.lblTotalLocalFileSize.TabIndex = 20
        Me.lblTotalLocalFileSize.Text = "The copies of the server files on your hard drive are taking up:"
        '
        'txtTotalLocalFileSize
        '
        Me.txtTotalLocalFileSize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtTotalLocalFileSize.Location = New System.Drawing.Point(314, 547)
        Me.txtTotalLocalFileSize.Name = "txtTotalLocalFileSize"
        Me.txtTotalLocalFileSize.ReadOnly = True
        Me.txtTotalLocalFileSize.Size = New System.Drawing.Size(66, 20)
        Me.txtTotalLocalFileSize.TabIndex = 21
        '
        'optShowQuotaUsage
        '
        Me.optShowQuotaUsage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.optShowQuotaUsage.AutoSize = True
        Me.optShowQuotaUsage.Location = New System.Drawing.Point(16, 598)
        Me.optShowQuotaUsage.Name = "optShowQuotaUsage"
        Me.optShowQuotaUsage.Size = New System.Drawing.Size(118, 17)
        Me.optShowQuotaUsage.TabIndex = 22
        Me.optShowQuotaUsage.Text = "Show Quota Usage"
        Me.optShowQuotaUsage.UseVisualStyleBackColor = True
        '
        'mnuServerProjectContext
        '
        Me.mnuServerProjectContext.Name = "mnuServerProjectContext"
        Me.mnuServerProjectContext.Size = New System.Drawing.Size(61, 4)
        '
        'pbLocalFileUsage
        '
        Me.pbLocalFileUsage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbLocalFileUsage.Location = New System.Drawing.Point(178, 596)
        Me.pbLocalFileUsage.Maximum = 0R
        Me.pbLocalFileUsage.Minimum = 0R
        Me.pbLocalFileUsage.Name = "pbLocalFileUsage"
        Me.pbLocalFileUsage.Size = New System.Drawing.Size(530, 16)
        Me.pbLocalFileUsage.TabIndex = 23
        Me.pbLocalFileUsage.Value = 0R
        Me.pbLocalFileUsage.Visible = False
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'frmOpenProjectList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(919, 620)
        Me.Controls.Add(Me.pbLocalFileUsage)
        Me.Controls.Add(Me.optShowQuotaUsage)
        Me.Controls.Add(Me.txtTotalLocalFileSize)
        Me.Controls.Add(Me.lblTotalLocalFileSize)
        Me.Controls.Add(Me.optShowDiskFreeSpace)
        Me.Controls.Add(Me.lblLocalFileAlertMin)
        Me.Controls.Add(Me.lblLocalFileAlertMax)
        Me.Controls.Add(Me.scLists)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSetQuota)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(935, 658)
        Me.Name = "frmOpenProjectList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Open Project"
        Me.scLists.Panel1.ResumeLayout(False)
        Me.scLists.Panel2.ResumeLayout(False)
        CType(Me.scLists, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scLists.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.btnDesignerSuite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnAll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnLibrary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnEstimate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnJob, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnCustomerSite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
