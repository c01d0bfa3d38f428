Partial Class frmDataCollectionUtility
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Windows Form Designer generated code
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataCollectionUtility))
        Me.imgList = New System.Windows.Forms.ImageList(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileNew = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenWpc = New System.Windows.Forms.MenuItem
        Me.mnuFileSaveWpc = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuFileOpenNiagara = New System.Windows.Forms.MenuItem
        Me.mnuFileSynchNiagara = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuData = New System.Windows.Forms.MenuItem
        Me.mnuDataSelectDatabase = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuDataCheckForTables = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.mnuDataSelectLogs = New System.Windows.Forms.MenuItem
        Me.mnuDataEditOptions = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuDataCollectData = New System.Windows.Forms.MenuItem
        Me.mnuLog = New System.Windows.Forms.MenuItem
        Me.mnuLogDeleteNode = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.mnuLogCreateTable = New System.Windows.Forms.MenuItem
        Me.mnuLogClearTable = New System.Windows.Forms.MenuItem
        Me.mnuLogDeleteTable = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.mnuLogGetData = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.mnuLogViewData = New System.Windows.Forms.MenuItem
        Me.mnuLogUpdateFromSynchSep = New System.Windows.Forms.MenuItem
        Me.mnuLogUpdateFromSynch = New System.Windows.Forms.MenuItem
        Me.mnuLogSynchIncludeNode = New System.Windows.Forms.MenuItem
        Me.mnuLogSynchKeepNode = New System.Windows.Forms.MenuItem
        Me.mnuLogSynchRemoveNode = New System.Windows.Forms.MenuItem
        Me.mnuContainer = New System.Windows.Forms.MenuItem
        Me.mnuContainerInclude = New System.Windows.Forms.MenuItem
        Me.mnuContainerIncludeAll = New System.Windows.Forms.MenuItem
        Me.mnuContainerKeep = New System.Windows.Forms.MenuItem
        Me.mnuContainerKeepAll = New System.Windows.Forms.MenuItem
        Me.mnuContainerSep1 = New System.Windows.Forms.MenuItem
        Me.mnuContainerRemoveAll = New System.Windows.Forms.MenuItem
        Me.mnuSynch = New System.Windows.Forms.MenuItem
        Me.mnuSynchAdded = New System.Windows.Forms.MenuItem
        Me.mnuSynchAddedShowAll = New System.Windows.Forms.MenuItem
        Me.MenuItem23 = New System.Windows.Forms.MenuItem
        Me.mnuSynchAddedIncludeAll = New System.Windows.Forms.MenuItem
        Me.mnuSynchAddedRemoveAll = New System.Windows.Forms.MenuItem
        Me.mnuSynchMissing = New System.Windows.Forms.MenuItem
        Me.mnuSynchMissingShowAll = New System.Windows.Forms.MenuItem
        Me.MenuItem20 = New System.Windows.Forms.MenuItem
        Me.mnuSynchMissingKeepAll = New System.Windows.Forms.MenuItem
        Me.mnuSynchMissingRemoveAll = New System.Windows.Forms.MenuItem
        Me.panTree = New System.Windows.Forms.Panel
        Me.tv = New System.Windows.Forms.TreeView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.panNodeProperties = New System.Windows.Forms.Panel
        Me.grpNodeProperties = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtTableNameArchive = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtTableNameLocal = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtAliasSwid = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtAlias = New System.Windows.Forms.TextBox
        Me.txtNodeClass = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtNodeName = New System.Windows.Forms.TextBox
        Me.txtSwid = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.panOther = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtEmailSubject = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtEmailFrom = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtEmailTo = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtNiagaraXmlFileName = New System.Windows.Forms.TextBox
        Me.optCollectFromNiagaraXml = New System.Windows.Forms.RadioButton
        Me.optCollectFromStation = New System.Windows.Forms.RadioButton
        Me.lbxStation = New System.Windows.Forms.ComboBox
        Me.btnNiagaraXmlBrowse = New System.Windows.Forms.Button
        Me.btnLocalDatabaseSelect = New System.Windows.Forms.Button
        Me.txtLocalDatabase = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.mnuTreeNodeContext = New System.Windows.Forms.ContextMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtNodeDescription = New System.Windows.Forms.TextBox
        Me.panTree.SuspendLayout()
        Me.panNodeProperties.SuspendLayout()
        Me.grpNodeProperties.SuspendLayout()
        Me.panOther.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'imgList
        '
        Me.imgList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgList.TransparentColor = System.Drawing.Color.Transparent
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuData, Me.mnuLog, Me.mnuContainer, Me.mnuSynch})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileNew, Me.MenuItem3, Me.mnuFileOpenWpc, Me.mnuFileSaveWpc, Me.MenuItem6, Me.mnuFileOpenNiagara, Me.mnuFileSynchNiagara, Me.MenuItem9, Me.mnuFileExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Index = 0
        Me.mnuFileNew.Text = "&New"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 1
        Me.MenuItem3.Text = "-"
        '
        'mnuFileOpenWpc
        '
        Me.mnuFileOpenWpc.Index = 2
        Me.mnuFileOpenWpc.Text = "&Open WPC File..."
        '
        'mnuFileSaveWpc
        '
        Me.mnuFileSaveWpc.Index = 3
        Me.mnuFileSaveWpc.Text = "&Save WPC File..."
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 4
        Me.MenuItem6.Text = "-"
        '
        'mnuFileOpenNiagara
        '
        Me.mnuFileOpenNiagara.Index = 5
        Me.mnuFileOpenNiagara.Text = "O&pen Niagara XML File..."
        '
        'mnuFileSynchNiagara
        '
        Me.mnuFileSynchNiagara.Index = 6
        Me.mnuFileSynchNiagara.Text = "S&ynch with Niagara XML File..."
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 7
        Me.MenuItem9.Text = "-"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 8
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuData
        '
        Me.mnuData.Index = 1
        Me.mnuData.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDataSelectDatabase, Me.MenuItem4, Me.mnuDataCheckForTables, Me.MenuItem7, Me.mnuDataSelectLogs, Me.mnuDataEditOptions, Me.MenuItem5, Me.mnuDataCollectData})
        Me.mnuData.Text = "&Data"
        '
        'mnuDataSelectDatabase
        '
        Me.mnuDataSelectDatabase.Index = 0
        Me.mnuDataSelectDatabase.Text = "Select &Database"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 1
        Me.MenuItem4.Text = "-"
        '
        'mnuDataCheckForTables
        '
        Me.mnuDataCheckForTables.Index = 2
        Me.mnuDataCheckForTables.Text = "Check for Existing &Tables"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 3
        Me.MenuItem7.Text = "-"
        '
        'mnuDataSelectLogs
        '
        Me.mnuDataSelectLogs.Index = 4
        Me.mnuDataSelectLogs.Text = "Select &Logs for Collection"
        '
        'mnuDataEditOptions
        '
        Me.mnuDataEditOptions.Index = 5
        Me.mnuDataEditOptions.Text = "Edit Collection &Options"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 6
        Me.MenuItem5.Text = "-"
        '
        'mnuDataCollectData
        '
        Me.mnuDataCollectData.Enabled = False
        Me.mnuDataCollectData.Index = 7
        Me.mnuDataCollectData.Text = "&Collect Data"
        '
        'mnuLog
        '
        Me.mnuLog.Index = 2
        Me.mnuLog.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLogDeleteNode, Me.MenuItem12, Me.mnuLogCreateTable, Me.mnuLogClearTable, Me.mnuLogDeleteTable, Me.MenuItem11, Me.mnuLogGetData, Me.MenuItem16, Me.mnuLogViewData, Me.mnuLogUpdateFromSynchSep, Me.mnuLogUpdateFromSynch})
        Me.mnuLog.Text = "&Log"
        Me.mnuLog.Visible = False
        '
        'mnuLogDeleteNode
        '
        Me.mnuLogDeleteNode.Index = 0
        Me.mnuLogDeleteNode.Text = "&Delete from Tree"
        Me.mnuLogDeleteNode.Visible = False
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 1
        Me.MenuItem12.Text = "-"
        Me.MenuItem12.Visible = False
        '
        'mnuLogCreateTable
        '
        Me.mnuLogCreateTable.Index = 2
        Me.mnuLogCreateTable.Text = "&Create Local Table"
        '
        'mnuLogClearTable
        '
        Me.mnuLogClearTable.Index = 3
        Me.mnuLogClearTable.Text = "C&lear Local Table"
        '
        'mnuLogDeleteTable
        '
        Me.mnuLogDeleteTable.Index = 4
        Me.mnuLogDeleteTable.Text = "&Delete Local Table"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 5
        Me.MenuItem11.Text = "-"
        '
        'mnuLogGetData
        '
        Me.mnuLogGetData.Index = 6
        Me.mnuLogGetData.Text = "Collect Dat&a"
        '
        'MenuItem16
        '
        Me.MenuItem16.Index = 7
        Me.MenuItem16.Text = "-"
        '
        'mnuLogViewData
        '
        Me.mnuLogViewData.Index = 8
        Me.mnuLogViewData.Text = "&View Local Data"
        '
        'mnuLogUpdateFromSynchSep
        '
        Me.mnuLogUpdateFromSynchSep.Index = 9
        Me.mnuLogUpdateFromSynchSep.Text = "-"
        '
        'mnuLogUpdateFromSynch
        '
        Me.mnuLogUpdateFromSynch.Index = 10
        Me.mnuLogUpdateFromSynch.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuLogSynchIncludeNode, Me.mnuLogSynchKeepNode, Me.mnuLogSynchRemoveNode})
        Me.mnuLogUpdateFromSynch.Text = "&Update from Synch"
        '
        'mnuLogSynchIncludeNode
        '
        Me.mnuLogSynchIncludeNode.Index = 0
        Me.mnuLogSynchIncludeNode.Text = "&Include Log"
        '
        'mnuLogSynchKeepNode
        '
        Me.mnuLogSynchKeepNode.Index = 1
        Me.mnuLogSynchKeepNode.Text = "&Keep Log"
        '
        'mnuLogSynchRemoveNode
        '
        Me.mnuLogSynchRemoveNode.Index = 2
        Me.mnuLogSynchRemoveNode.Text = "&Remove Log"
        '
        'mnuContainer
        '
        Me.mnuContainer.Index = 3
        Me.mnuContainer.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuContainerInclude, Me.mnuContainerIncludeAll, Me.mnuContainerKeep, Me.mnuContainerKeepAll, Me.mnuContainerSep1, Me.mnuContainerRemoveAll})
        Me.mnuContainer.Text = "&Container"
        Me.mnuContainer.Visible = False
        '
        'mnuContainerInclude
        '
        Me.mnuContainerInclude.Index = 0
        Me.mnuContainerInclude.Text = "&Include Container"
        '
        'mnuContainerIncludeAll
        '
        Me.mnuContainerIncludeAll.Index = 1
        Me.mnuContainerIncludeAll.Text = "Includ&e Container and All Logs"
        '
        'mnuContainerKeep
        '
        Me.mnuContainerKeep.Index = 2
        Me.mnuContainerKeep.Text = "&Keep Container"
        '
        'mnuContainerKeepAll
        '
        Me.mnuContainerKeepAll.Index = 3
        Me.mnuContainerKeepAll.Text = "Kee&p Container and All Logs"
        '
        'mnuContainerSep1
        '
        Me.mnuContainerSep1.Index = 4
        Me.mnuContainerSep1.Text = "-"
        '
        'mnuContainerRemoveAll
        '
        Me.mnuContainerRemoveAll.Index = 5
        Me.mnuContainerRemoveAll.Text = "&Remove Container and All Logs"
        '
        'mnuSynch
        '
        Me.mnuSynch.Index = 4
        Me.mnuSynch.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSynchAdded, Me.mnuSynchMissing})
        Me.mnuSynch.Text = "&Synch"
        Me.mnuSynch.Visible = False
        '
        'mnuSynchAdded
        '
        Me.mnuSynchAdded.Index = 0
        Me.mnuSynchAdded.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSynchAddedShowAll, Me.MenuItem23, Me.mnuSynchAddedIncludeAll, Me.mnuSynchAddedRemoveAll})
        Me.mnuSynchAdded.Text = "&Added Nodes"
        '
        'mnuSynchAddedShowAll
        '
        Me.mnuSynchAddedShowAll.Index = 0
        Me.mnuSynchAddedShowAll.Text = "&Show All"
        '
        'MenuItem23
        '
        Me.MenuItem23.Index = 1
        Me.MenuItem23.Text = "-"
        '
        'mnuSynchAddedIncludeAll
        '
        Me.mnuSynchAddedIncludeAll.Index = 2
        Me.mnuSynchAddedIncludeAll.Text = "&Include All"
        '
        'mnuSynchAddedRemoveAll
        '
        Me.mnuSynchAddedRemoveAll.Index = 3
        Me.mnuSynchAddedRemoveAll.Text = "&Remove All"
        '
        'mnuSynchMissing
        '
        Me.mnuSynchMissing.Index = 1
        Me.mnuSynchMissing.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSynchMissingShowAll, Me.MenuItem20, Me.mnuSynchMissingKeepAll, Me.mnuSynchMissingRemoveAll})
        Me.mnuSynchMissing.Text = "&Missing Nodes"
        '
        'mnuSynchMissingShowAll
        '
        Me.mnuSynchMissingShowAll.Index = 0
        Me.mnuSynchMissingShowAll.Text = "&Show All"
        '
        'MenuItem20
        '
        Me.MenuItem20.Index = 1
        Me.MenuItem20.Text = "-"
        '
        'mnuSynchMissingKeepAll
        '
        Me.mnuSynchMissingKeepAll.Index = 2
        Me.mnuSynchMissingKeepAll.Text = "&Keep All"
        '
        'mnuSynchMissingRemoveAll
        '
        Me.mnuSynchMissingRemoveAll.Index = 3
        Me.mnuSynchMissingRemoveAll.Text = "&Remove All"
        '
        'panTree
        '
        Me.panTree.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.panTree.Controls.Add(Me.tv)
        Me.panTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.panTree.Location = New System.Drawing.Point(0, 0)
        Me.panTree.Name = "panTree"
        Me.panTree.Size = New System.Drawing.Size(240, 446)
        Me.panTree.TabIndex = 3
        '
        'tv
        '
        Me.tv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tv.ImageIndex = 0
        Me.tv.ImageList = Me.imgList
        Me.tv.Location = New System.Drawing.Point(0, 0)
        Me.tv.Name = "tv"
        Me.tv.SelectedImageIndex = 0
        Me.tv.Size = New System.Drawing.Size(240, 446)
        Me.tv.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Splitter1.Location = New System.Drawing.Point(240, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(8, 446)
        Me.Splitter1.TabIndex = 4
        Me.Splitter1.TabStop = False
        '
        'panNodeProperties
        '
        Me.panNodeProperties.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.panNodeProperties.Controls.Add(Me.grpNodeProperties)
        Me.panNodeProperties.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panNodeProperties.Location = New System.Drawing.Point(248, 246)
        Me.panNodeProperties.Name = "panNodeProperties"
        Me.panNodeProperties.Size = New System.Drawing.Size(528, 200)
        Me.panNodeProperties.TabIndex = 1
        '
        'grpNodeProperties
        '
        Me.grpNodeProperties.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpNodeProperties.Controls.Add(Me.Label12)
        Me.grpNodeProperties.Controls.Add(Me.txtNodeDescription)
        Me.grpNodeProperties.Controls.Add(Me.Label7)
        Me.grpNodeProperties.Controls.Add(Me.txtTableNameArchive)
        Me.grpNodeProperties.Controls.Add(Me.Label6)
        Me.grpNodeProperties.Controls.Add(Me.txtTableNameLocal)
        Me.grpNodeProperties.Controls.Add(Me.Label5)
        Me.grpNodeProperties.Controls.Add(Me.txtAliasSwid)
        Me.grpNodeProperties.Controls.Add(Me.Label4)
        Me.grpNodeProperties.Controls.Add(Me.txtAlias)
        Me.grpNodeProperties.Controls.Add(Me.txtNodeClass)
        Me.grpNodeProperties.Controls.Add(Me.Label3)
        Me.grpNodeProperties.Controls.Add(Me.Label2)
        Me.grpNodeProperties.Controls.Add(Me.txtNodeName)
        Me.grpNodeProperties.Controls.Add(Me.txtSwid)
        Me.grpNodeProperties.Controls.Add(Me.Label1)
        Me.grpNodeProperties.Location = New System.Drawing.Point(8, 8)
        Me.grpNodeProperties.Name = "grpNodeProperties"
        Me.grpNodeProperties.Size = New System.Drawing.Size(512, 180)
        Me.grpNodeProperties.TabIndex = 0
        Me.grpNodeProperties.TabStop = False
        Me.grpNodeProperties.Text = "Node Properties"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 16)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Archive Table:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTableNameArchive
        '
        Me.txtTableNameArchive.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTableNameArchive.Location = New System.Drawing.Point(88, 72)
        Me.txtTableNameArchive.Name = "txtTableNameArchive"
        Me.txtTableNameArchive.ReadOnly = True
        Me.txtTableNameArchive.Size = New System.Drawing.Size(416, 20)
        Me.txtTableNameArchive.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 128)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 16)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Local Table:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTableNameLocal
        '
        Me.txtTableNameLocal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTableNameLocal.Location = New System.Drawing.Point(88, 128)
        Me.txtTableNameLocal.Name = "txtTableNameLocal"
        Me.txtTableNameLocal.ReadOnly = True
        Me.txtTableNameLocal.Size = New System.Drawing.Size(416, 20)
        Me.txtTableNameLocal.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(176, 104)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 16)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Alias Swid:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAliasSwid
        '
        Me.txtAliasSwid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAliasSwid.Location = New System.Drawing.Point(240, 104)
        Me.txtAliasSwid.Name = "txtAliasSwid"
        Me.txtAliasSwid.ReadOnly = True
        Me.txtAliasSwid.Size = New System.Drawing.Size(264, 20)
        Me.txtAliasSwid.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Alias:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAlias
        '
        Me.txtAlias.Location = New System.Drawing.Point(88, 104)
        Me.txtAlias.Name = "txtAlias"
        Me.txtAlias.Size = New System.Drawing.Size(80, 20)
        Me.txtAlias.TabIndex = 4
        '
        'txtNodeClass
        '
        Me.txtNodeClass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNodeClass.Location = New System.Drawing.Point(216, 24)
        Me.txtNodeClass.Name = "txtNodeClass"
        Me.txtNodeClass.ReadOnly = True
        Me.txtNodeClass.Size = New System.Drawing.Size(288, 20)
        Me.txtNodeClass.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(176, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Class:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Swid:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNodeName
        '
        Me.txtNodeName.Location = New System.Drawing.Point(88, 24)
        Me.txtNodeName.Name = "txtNodeName"
        Me.txtNodeName.ReadOnly = True
        Me.txtNodeName.Size = New System.Drawing.Size(80, 20)
        Me.txtNodeName.TabIndex = 0
        '
        'txtSwid
        '
        Me.txtSwid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSwid.Location = New System.Drawing.Point(88, 48)
        Me.txtSwid.Name = "txtSwid"
        Me.txtSwid.ReadOnly = True
        Me.txtSwid.Size = New System.Drawing.Size(416, 20)
        Me.txtSwid.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Node Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'panOther
        '
        Me.panOther.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.panOther.Controls.Add(Me.GroupBox2)
        Me.panOther.Controls.Add(Me.GroupBox1)
        Me.panOther.Controls.Add(Me.btnLocalDatabaseSelect)
        Me.panOther.Controls.Add(Me.txtLocalDatabase)
        Me.panOther.Controls.Add(Me.Label8)
        Me.panOther.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panOther.Location = New System.Drawing.Point(248, 0)
        Me.panOther.Name = "panOther"
        Me.panOther.Size = New System.Drawing.Size(528, 246)
        Me.panOther.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.txtEmailSubject)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.txtEmailFrom)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.txtEmailTo)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 128)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(512, 112)
        Me.GroupBox2.TabIndex = 29
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Email Log Report"
        '
        'txtEmailSubject
        '
        Me.txtEmailSubject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEmailSubject.Location = New System.Drawing.Point(64, 78)
        Me.txtEmailSubject.Name = "txtEmailSubject"
        Me.txtEmailSubject.Size = New System.Drawing.Size(440, 20)
        Me.txtEmailSubject.TabIndex = 2
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 80)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 16)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Subject:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEmailFrom
        '
        Me.txtEmailFrom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEmailFrom.Location = New System.Drawing.Point(64, 50)
        Me.txtEmailFrom.Name = "txtEmailFrom"
        Me.txtEmailFrom.Size = New System.Drawing.Size(440, 20)
        Me.txtEmailFrom.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 52)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(48, 16)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "From:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtEmailTo
        '
        Me.txtEmailTo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEmailTo.Location = New System.Drawing.Point(64, 22)
        Me.txtEmailTo.Name = "txtEmailTo"
        Me.txtEmailTo.Size = New System.Drawing.Size(440, 20)
        Me.txtEmailTo.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 16)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "To:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.txtNiagaraXmlFileName)
        Me.GroupBox1.Controls.Add(Me.optCollectFromNiagaraXml)
        Me.GroupBox1.Controls.Add(Me.optCollectFromStation)
        Me.GroupBox1.Controls.Add(Me.lbxStation)
        Me.GroupBox1.Controls.Add(Me.btnNiagaraXmlBrowse)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(512, 80)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Data Collection Source"
        '
        'txtNiagaraXmlFileName
        '
        Me.txtNiagaraXmlFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNiagaraXmlFileName.Location = New System.Drawing.Point(152, 48)
        Me.txtNiagaraXmlFileName.Name = "txtNiagaraXmlFileName"
        Me.txtNiagaraXmlFileName.Size = New System.Drawing.Size(272, 20)
        Me.txtNiagaraXmlFileName.TabIndex = 3
        '
        'optCollectFromNiagaraXml
        '
        Me.optCollectFromNiagaraXml.Location = New System.Drawing.Point(16, 50)
        Me.optCollectFromNiagaraXml.Name = "optCollectFromNiagaraXml"
        Me.optCollectFromNiagaraXml.Size = New System.Drawing.Size(136, 16)
        Me.optCollectFromNiagaraXml.TabIndex = 2
        Me.optCollectFromNiagaraXml.Text = "Station Xml Backup:"
        '
        'optCollectFromStation
        '
        Me.optCollectFromStation.Checked = True
        Me.optCollectFromStation.Location = New System.Drawing.Point(16, 24)
        Me.optCollectFromStation.Name = "optCollectFromStation"
        Me.optCollectFromStation.Size = New System.Drawing.Size(64, 16)
        Me.optCollectFromStation.TabIndex = 0
        Me.optCollectFromStation.TabStop = True
        Me.optCollectFromStation.Text = "Station:"
        '
        'lbxStation
        '
        Me.lbxStation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxStation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lbxStation.Location = New System.Drawing.Point(80, 22)
        Me.lbxStation.Name = "lbxStation"
        Me.lbxStation.Size = New System.Drawing.Size(424, 21)
        Me.lbxStation.TabIndex = 1
        '
        'btnNiagaraXmlBrowse
        '
        Me.btnNiagaraXmlBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNiagaraXmlBrowse.Location = New System.Drawing.Point(432, 48)
        Me.btnNiagaraXmlBrowse.Name = "btnNiagaraXmlBrowse"
        Me.btnNiagaraXmlBrowse.Size = New System.Drawing.Size(72, 20)
        Me.btnNiagaraXmlBrowse.TabIndex = 4
        Me.btnNiagaraXmlBrowse.Text = "Browse..."
        '
        'btnLocalDatabaseSelect
        '
        Me.btnLocalDatabaseSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLocalDatabaseSelect.Location = New System.Drawing.Point(448, 8)
        Me.btnLocalDatabaseSelect.Name = "btnLocalDatabaseSelect"
        Me.btnLocalDatabaseSelect.Size = New System.Drawing.Size(72, 20)
        Me.btnLocalDatabaseSelect.TabIndex = 1
        Me.btnLocalDatabaseSelect.Text = "Select..."
        '
        'txtLocalDatabase
        '
        Me.txtLocalDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLocalDatabase.Location = New System.Drawing.Point(96, 8)
        Me.txtLocalDatabase.Name = "txtLocalDatabase"
        Me.txtLocalDatabase.ReadOnly = True
        Me.txtLocalDatabase.Size = New System.Drawing.Size(344, 20)
        Me.txtLocalDatabase.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(85, 13)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "Local Database:"
        '
        'mnuTreeNodeContext
        '
        Me.mnuTreeNodeContext.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "Context Item 1"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "Context Item 2"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(16, 153)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(72, 16)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "Description:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNodeDescription
        '
        Me.txtNodeDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNodeDescription.Location = New System.Drawing.Point(88, 152)
        Me.txtNodeDescription.Name = "txtNodeDescription"
        Me.txtNodeDescription.Size = New System.Drawing.Size(416, 20)
        Me.txtNodeDescription.TabIndex = 13
        '
        'frmDataCollectionUtility
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(776, 446)
        Me.Controls.Add(Me.panOther)
        Me.Controls.Add(Me.panNodeProperties)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.panTree)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimumSize = New System.Drawing.Size(784, 480)
        Me.Name = "frmDataCollectionUtility"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WorkPlace Pro Utilities - Data Collection Utility"
        Me.panTree.ResumeLayout(False)
        Me.panNodeProperties.ResumeLayout(False)
        Me.grpNodeProperties.ResumeLayout(False)
        Me.grpNodeProperties.PerformLayout()
        Me.panOther.ResumeLayout(False)
        Me.panOther.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpenWpc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSaveWpc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileOpenNiagara As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileSynchNiagara As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents panTree As System.Windows.Forms.Panel
    Friend WithEvents tv As System.Windows.Forms.TreeView
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents panNodeProperties As System.Windows.Forms.Panel
    Friend WithEvents grpNodeProperties As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtTableNameArchive As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtTableNameLocal As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtAliasSwid As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtAlias As System.Windows.Forms.TextBox
    Friend WithEvents txtNodeClass As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtNodeName As System.Windows.Forms.TextBox
    Friend WithEvents txtSwid As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents mnuData As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDataSelectDatabase As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDataSelectLogs As System.Windows.Forms.MenuItem
    Friend WithEvents panOther As System.Windows.Forms.Panel
    Friend WithEvents btnLocalDatabaseSelect As System.Windows.Forms.Button
    Friend WithEvents txtLocalDatabase As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents mnuTreeNodeContext As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLog As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLogDeleteNode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLogCreateTable As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLogClearTable As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLogDeleteTable As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLogViewData As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDataCheckForTables As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDataEditOptions As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDataCollectData As System.Windows.Forms.MenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnNiagaraXmlBrowse As System.Windows.Forms.Button
    Friend WithEvents txtNiagaraXmlFileName As System.Windows.Forms.TextBox
    Friend WithEvents lbxStation As System.Windows.Forms.ComboBox
    Friend WithEvents optCollectFromStation As System.Windows.Forms.RadioButton
    Friend WithEvents optCollectFromNiagaraXml As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtEmailTo As System.Windows.Forms.TextBox
    Friend WithEvents txtEmailFrom As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtEmailSubject As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents mnuLogGetData As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents mnuSynchAdded As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynchMissing As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynchAddedShowAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynchAddedIncludeAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynchAddedRemoveAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynchMissingShowAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem20 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynchMissingKeepAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynchMissingRemoveAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLogUpdateFromSynch As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLogSynchIncludeNode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLogSynchKeepNode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynch As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLogUpdateFromSynchSep As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLogSynchRemoveNode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuContainer As System.Windows.Forms.MenuItem
    Friend WithEvents mnuContainerInclude As System.Windows.Forms.MenuItem
    Friend WithEvents mnuContainerIncludeAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuContainerKeep As System.Windows.Forms.MenuItem
    Friend WithEvents mnuContainerKeepAll As System.Windows.Forms.MenuItem
    Friend WithEvents mnuContainerRemoveAll As System.Windows.Forms.MenuItem
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtNodeDescription As System.Windows.Forms.TextBox
    Friend WithEvents mnuContainerSep1 As System.Windows.Forms.MenuItem
End Class
