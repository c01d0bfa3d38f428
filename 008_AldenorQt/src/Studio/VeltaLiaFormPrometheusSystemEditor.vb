' Shows the Prometheus system catalog as a tree and opens the Prometheus editor for a chosen
' catalog system. The editor is opened against the system node selected in the studio's project
' tree. Initialize fills the tree recursively, keeping each catalog item in its node's Tag, and
' selecting a node enables Open only when that item is a system. OpenSystem needs both selections
' and locates the node's managed system file. It then initializes a VeltaLiaFormPrometheus, loads
' the file when it already exists and shows the editor.
Imports Aldenor.Qt.Prometheus
Imports Aldenor.Qt.Node.Engineering
Imports Aldenor.Qt.UI.Application

''' <summary>
''' The Prometheus system catalog (the Systems folder of the Prometheus resources) as a tree; Open
''' starts the Prometheus editor on the chosen system for the system node selected in the project
''' tree, as the system node's own Prometheus menu does.
''' </summary>
Public Class VeltaLiaFormPrometheusSystemEditor
    Inherits VeltaLiaFormStudioTool

    Private WithEvents tvSystems As New TreeView
    Private WithEvents btnOpen As New Button
    Private WithEvents lblInfo As New Label

    Public Sub New()
        Me.Text = "Prometheus System Editor"
        tvSystems.HideSelection = False
        tvSystems.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        tvSystems.SetBounds(12, 12, 600, 360)
        lblInfo.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblInfo.SetBounds(12, 380, 600, 20)
        btnOpen.Text = "Open"
        btnOpen.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnOpen.SetBounds(459, 410, 75, 23)
        Me.Controls.AddRange(New Control() {tvSystems, lblInfo, btnOpen})
    End Sub

    Public Overrides Function Initialize() As String
        Dim strError As String = String.Empty
        If VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        Dim catalog As VeltaLiaPrometheusSystemCatalog = VeltaLiaPrometheus.SystemCatalog(strError)
        ' strError is passed by reference and carries the reason when no catalog comes back.
        If catalog Is Nothing Then Return strError
        tvSystems.Nodes.Clear()
        AddItems(tvSystems.Nodes, catalog.RootItems)
        ' ExpandAll shows the whole catalog at once. The info label shows the systems folder until
        ' a system is picked.
        tvSystems.ExpandAll()
        lblInfo.Text = VeltaLiaPrometheus.PrometheusSystemsPath(False)
        ' Clearing and rebuilding the nodes leaves no selection, so Open starts disabled.
        btnOpen.Enabled = False
        Return String.Empty
    End Function

    ''' <summary>
    ''' Recurses once per level of ChildItems, so the tree mirrors the catalog's nesting. Each
    ''' node's Tag keeps its item for SelectedSystem.
    ''' </summary>
    Private Shared Sub AddItems(nodes As TreeNodeCollection, items As VeltaLiaPrometheusSystemCatalogItemList)
        For Each item As VeltaLiaPrometheusSystemCatalogItem In items
            Dim tn As TreeNode = nodes.Add(item.MenuText)
            tn.Tag = item
            AddItems(tn.Nodes, item.ChildItems)
        Next
    End Sub

    Private ReadOnly Property SelectedSystem As VeltaLiaPrometheusSystemCatalogItem
        Get
            If tvSystems.SelectedNode Is Nothing Then Return Nothing
            Dim item As VeltaLiaPrometheusSystemCatalogItem = CType(tvSystems.SelectedNode.Tag, VeltaLiaPrometheusSystemCatalogItem)
            ' Catalog entries that are not systems yield Nothing, so Open stays disabled for them.
            If Not item.IsSystem Then Return Nothing
            Return item
        End Get
    End Property

    Private Sub tvSystems_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvSystems.AfterSelect
        btnOpen.Enabled = SelectedSystem IsNot Nothing
        If SelectedSystem IsNot Nothing Then lblInfo.Text = SelectedSystem.FullPath & " (" & SelectedSystem.SystemID & ")"
    End Sub

    ''' <summary>The system node selected in the open project's tree, or Nothing.</summary>
    Private Shared Function SelectedProjectSystemNode() As VeltaLiaSystemNode
        ' The studio form or its project tree may be absent, and either case gives Nothing.
        If VeltaLiaGlobals.Current.IStudioForm Is Nothing OrElse VeltaLiaGlobals.Current.IStudioForm.ProjectTreeView Is Nothing Then Return Nothing
        Dim tn As UI.Tree.VeltaLiaTreeNode = TryCast(VeltaLiaGlobals.Current.IStudioForm.ProjectTreeView.SelectedNode, UI.Tree.VeltaLiaTreeNode)
        If tn Is Nothing Then Return Nothing
        ' A selected node that is not a VeltaLiaTreeNode, or whose data node is not a system node,
        ' also gives Nothing.
        Return TryCast(tn.DataNode, VeltaLiaSystemNode)
    End Function

    ''' <summary>Opens the editor on the chosen system for the selected system node; returns the error, or an empty string.</summary>
    Public Function OpenSystem() As String
        Dim item As VeltaLiaPrometheusSystemCatalogItem = SelectedSystem
        If item Is Nothing Then Return "Select a system of the catalog."
        Dim qtnSystem As VeltaLiaSystemNode = SelectedProjectSystemNode()
        If qtnSystem Is Nothing Then Return "Select the system in the project tree that the Prometheus system is for."
        ' The path is fetched even when the file does not exist yet. The editor is initialized
        ' with it, but LoadFile runs only when the file is already there, so a new system starts
        ' empty.
        Dim strManagedFile As String = qtnSystem.FileManager.GetNodeManagedFile(VeltaLiaPrometheus.ManagedFileNames.DefinedSystemFileName, True)
        Dim qtForm As New VeltaLiaFormPrometheus()
        qtForm.ResourcesPath = item.FullPath
        qtForm.CommonDataXlsFile = VeltaLiaPrometheus.PrometheusCommonPath(True) & "System Data.xls"
        Dim strError As String = qtForm.Initialize(item.SystemID, qtnSystem, strManagedFile)
        ' Any initialization error returns before the form is shown.
        If strError <> String.Empty Then Return strError
        If Aldenor.IO.SwFile.FileExists(strManagedFile) Then
            strError = qtForm.LoadFile(False)
            If strError <> String.Empty Then Return strError
        End If
        ' Show rather than ShowDialog opens the editor modeless, so OpenSystem returns
        ' immediately.
        qtForm.Show()
        Return String.Empty
    End Function

    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
        VeltaLiaMessageBox.ShowError(OpenSystem())
    End Sub
End Class
