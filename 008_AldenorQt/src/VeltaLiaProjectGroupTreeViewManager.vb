' Binds a tree view to a hierarchy of project groups, with a built-in "All Projects" root (id 0)
' that gets one child node per loaded group. Edits made in the tree are passed on to the matching
' VeltaLiaProjectGroup object: adding, renaming, deleting, reordering, drag-and-drop reparenting
' and dropping projects onto a group. Groups come from the database when editing is enabled and
' from XML otherwise, and SaveGroupsToXml writes the root group back out. The WithEvents field
' sends the tree's label-edit and drag events to this class. The highlighted-node field is shared
' by DragOver, DragDrop and DragLeave, so the previous drop target is repainted before a new one
' is marked.
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Node.Projects


Public Class VeltaLiaProjectGroupTreeViewManager

    Public Event SelectedNodeChanged(ByVal sender As Object, ByVal e As ProjectGroupTreeViewEventArgs)

    ''' <summary>
    ''' Carries the node that the selection change refers to.
    ''' </summary>
    Public Class ProjectGroupTreeViewEventArgs
        Public SelectedNode As VeltaLiaProjectGroupTreeNode
        Sub New(ByVal tn As VeltaLiaProjectGroupTreeNode)
            SelectedNode = tn
        End Sub
    End Class

    Private WithEvents mvarTreeView As VeltaLiaTreeView
    Public Property TreeView() As VeltaLiaTreeView
        Get
            Return mvarTreeView
        End Get
        Set(ByVal value As VeltaLiaTreeView)
            mvarTreeView = value
        End Set
    End Property

    ''' <summary>
    ''' Relies on every node in the tree being a VeltaLiaProjectGroupTreeNode, because the tree's
    ''' selected node is converted implicitly.
    ''' </summary>
    Public ReadOnly Property SelectedGroupNode() As VeltaLiaProjectGroupTreeNode
        Get
            Return TreeView.SelectedNode
        End Get
    End Property

    ''' <summary>
    ''' Gates adding, deleting, moving and starting a drag, and also picks the database or XML
    ''' source when the groups are loaded.
    ''' </summary>
    Private mvarEnableEdit As Boolean
    Public Property EnableEdit() As Boolean
        Get
            Return mvarEnableEdit
        End Get
        Set(ByVal value As Boolean)
            mvarEnableEdit = value
        End Set
    End Property

    ''' <summary>
    ''' The node currently painted as the drag target, or Nothing when no drag is hovering over a
    ''' node.
    ''' </summary>
    Private mvarHighlightedNode As TreeNode


    ''' <summary>
    ''' Only the root has no parent, so this is True just when "All Projects" is selected.
    ''' </summary>
    Public ReadOnly Property AllProjectsSelected() As Boolean
        Get
            Return (SelectedGroupNode IsNot Nothing AndAlso SelectedGroupNode.Parent Is Nothing)
        End Get
    End Property

    ''' <summary>
    ''' TreeView and EnableEdit must be set before LoadProjectGroups runs, because loading reads
    ''' both.
    ''' </summary>
    Public Sub New(ByVal tv As VeltaLiaTreeView, ByVal listServerProjects As VeltaLiaProjectList, ByVal boolEnableEdit As Boolean)
        TreeView = tv
        TreeView.LabelEdit = boolEnableEdit
        EnableEdit = boolEnableEdit
        LoadProjectGroups(listServerProjects)
    End Sub

    ''' <summary>
    ''' BeginUpdate/EndUpdate stop the tree from repainting while it is cleared and rebuilt;
    ''' ExpandAll runs after EndUpdate so the whole tree shows once it is drawn.
    ''' </summary>
    Protected Sub LoadProjectGroups(ByVal listServerProjects As VeltaLiaProjectList)
        TreeView.BeginUpdate()

        TreeView.Nodes.Clear()

        Dim listGroups As VeltaLiaProjectGroupList
        ' The root group is built in memory rather than loaded, so the tree and SaveGroupsToXml
        ' have a single top object to hang the loaded groups from.
        Dim g As New VeltaLiaProjectGroup
        g.GroupName = "All Projects"
        g.ParentGroupId = 0
        g.GroupId = 0
        Dim tnGroup As New VeltaLiaProjectGroupTreeNode(g)

        listGroups = Nothing
        If EnableEdit Then
            listGroups = VeltaLiaProjectGroup.LoadGroupsFromDatabase(listServerProjects)
        Else
            listGroups = VeltaLiaProjectGroup.LoadGroupsFromXml(listServerProjects)
        End If

        For Each pg As VeltaLiaProjectGroup In listGroups
            tnGroup.Nodes.Add(New VeltaLiaProjectGroupTreeNode(pg))
            ' Keeps the root group's child list in step with the root node's children, so saving
            ' the root includes every loaded group.
            g.AddChildGroup(pg)
        Next

        TreeView.Nodes.Add(tnGroup)

        ' Selecting the root leaves SelectedGroupNode non-null straight after loading.
        TreeView.SelectedNode = tnGroup

        TreeView.EndUpdate()
        TreeView.ExpandAll()
    End Sub

    ''' <summary>
    ''' Expects a backslash-separated path such as "All Projects\Web\Tools"; an empty string leaves
    ''' the selection unchanged.
    ''' </summary>
    Public Sub SetSelectedProjectGroup(ByVal strProjectGroupNamePath As String)
        If strProjectGroupNamePath = String.Empty Then Return

        Dim nl As TreeNodeCollection = TreeView.Nodes
        Dim tn As TreeNode = Nothing
        Dim strNodeName As String
        Dim tnChild As TreeNode
        ' Walks one level per path segment, descending into each node whose text matches the
        ' segment.
        For Each strNodeName In strProjectGroupNamePath.Split("\")
            For Each tnChild In nl
                If tnChild.Text <> strNodeName Then Continue For
                tn = tnChild
                nl = tn.Nodes
            Next
        Next
        ' Selects only on an exact full-path match, so a path such as "All Projects\Missing" stops
        ' at the root and changes nothing.
        If tn IsNot Nothing AndAlso tn.FullPath = strProjectGroupNamePath Then
            TreeView.SelectedNode = tn
        End If

    End Sub


    Public Sub SaveGroupsToXml()
        ' Nodes(0) is the root, and its group holds the whole hierarchy.
        VeltaLiaProjectGroup.SaveToXml(CType(TreeView.Nodes(0), VeltaLiaProjectGroupTreeNode).ProjectGroup)
    End Sub

    ''' <summary>
    ''' The new group gets a unique placeholder name and a display order equal to the current child
    ''' count, so it sorts last. Label editing then opens and the final name is stored through
    ''' AfterLabelEdit.
    ''' </summary>
    Public Sub AddNewGroup()

        If Not EnableEdit Then Return

        Dim tnSelectedNode As VeltaLiaProjectGroupTreeNode = SelectedGroupNode
        If tnSelectedNode Is Nothing Then Return

        Dim newGroup As VeltaLiaProjectGroup
        Dim strNewGroupName As String = GetUniqueName(tnSelectedNode.Nodes)
        Dim strError As String = String.Empty
        newGroup = VeltaLiaProjectGroup.CreateNewGroup(strNewGroupName, tnSelectedNode.ProjectGroup, tnSelectedNode.Nodes.Count, strError)
        ' CreateNewGroup signals failure by returning Nothing, and strError is shown as the
        ' reason.
        If newGroup Is Nothing Then
            VeltaLiaMessageBox.ShowError("Unable to create the group: " & strError)
            Return
        End If

        Dim tnNewGroupNode As New VeltaLiaProjectGroupTreeNode(newGroup)
        tnSelectedNode.Nodes.Add(tnNewGroupNode)
        tnSelectedNode.Expand()
        tnNewGroupNode.BeginEdit()
    End Sub

    ''' <summary>
    ''' With siblings "New Group" and "New Group (1)", the loop tries "New Group (1)" (taken,
    ''' counter goes to 2) and then returns "New Group (2)".
    ''' </summary>
    Protected Function GetUniqueName(ByVal nl As TreeNodeCollection) As String
        Dim listNames As New List(Of String)
        Dim tn As TreeNode
        For Each tn In nl
            listNames.Add(tn.Text)
        Next

        Dim strName As String = "New Group"
        Dim intCtr As Integer = 1
        While listNames.Contains(strName)
            strName = String.Format("New Group ({0})", intCtr)
            intCtr += 1
        End While

        Return strName
    End Function

    Public Function DeleteSelectedGroup() As Boolean
        If Not EnableEdit Then Return Nothing

        Dim tn As VeltaLiaProjectGroupTreeNode = SelectedGroupNode
        ' The root cannot be deleted.
        If tn Is Nothing OrElse tn.Parent Is Nothing Then
            Return False
        End If

        If VeltaLiaMessageBox.ShowConfirmMessage(String.Format("Are you sure you want to permanently delete the Project Group '{0}'?  " & _
                    "This will not delete any of the projects from the server.", tn.Text) _
                 , MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Global.System.Windows.Forms.DialogResult.No Then
            Return False
        End If

        TreeView.BeginUpdate()

        ' The node leaves the tree before its group is deleted from storage, and both happen
        ' inside one BeginUpdate/EndUpdate pair.
        tn.Remove()

        tn.ProjectGroup.DeleteGroup()

        TreeView.EndUpdate()

        Return True
    End Function

    ''' <summary>
    ''' Swaps the selected group with its neighbour. For example, moving index 2 Up reinserts it at
    ''' 1, which pushes the old index-1 sibling to 2. Both display orders are then rewritten.
    ''' </summary>
    Public Sub MoveGroup(ByVal intMoveDirection As MoveGroupDirection)
        If Not EnableEdit Then Return

        Dim tn As VeltaLiaProjectGroupTreeNode = SelectedGroupNode
        Dim tnl As TreeNodeCollection = tn.ParentNodeList

        Dim intCurrentPosition As Integer = tn.Index
        Dim intNewPosition As Integer

        intNewPosition = tn.Index + If(intMoveDirection = MoveGroupDirection.Up, -1, 1)

        tnl.Remove(tn)
        tnl.Insert(intNewPosition, tn)
        tn.ProjectGroup.UpdateDisplayOrder(intNewPosition)

        ' After the reinsert, the displaced sibling sits at the moved node's old index.
        Dim tnNeighbor As VeltaLiaProjectGroupTreeNode = tnl(intCurrentPosition)
        tnNeighbor.ProjectGroup.UpdateDisplayOrder(intCurrentPosition)

        ' Removing the node from its collection can drop the selection, so the selection is
        ' restored and the tree is focused again.
        TreeView.SelectedNode = tn
        TreeView.Select()
    End Sub


    Public Sub SetGroupsAsCheckedForProject(ByVal qtProject As VeltaLiaProject)
        Dim tnBaseNode As TreeNode = TreeView.Nodes(0)
        If tnBaseNode Is Nothing Then Return
        SetGroupsAsCheckedForProject(tnBaseNode, qtProject)
    End Sub

    ''' <summary>
    ''' Pre-order walk: each node decides its own check state, then its children are visited.
    ''' </summary>
    Private Sub SetGroupsAsCheckedForProject(ByVal tnNode As VeltaLiaProjectGroupTreeNode, _
                                             ByVal qtProject As VeltaLiaProject)

        tnNode.CheckNodeIfContainsProject(qtProject)

        Dim tnChildNode As VeltaLiaProjectGroupTreeNode
        For Each tnChildNode In tnNode.Nodes
            SetGroupsAsCheckedForProject(tnChildNode, qtProject)
        Next

    End Sub

    ''' <summary>
    ''' Collects checked nodes depth-first from the root, parents before their children.
    ''' </summary>
    Public Function GetCheckedNodes() As List(Of VeltaLiaProjectGroupTreeNode)
        Dim listCheckedNodes As New List(Of VeltaLiaProjectGroupTreeNode)
        Dim tnBaseNode As VeltaLiaProjectGroupTreeNode = TreeView.Nodes(0)
        GetCheckedNodes(tnBaseNode, listCheckedNodes)
        Return listCheckedNodes
    End Function

    Private Sub GetCheckedNodes(ByVal tnNode As VeltaLiaProjectGroupTreeNode, ByVal listCheckedNodes As List(Of VeltaLiaProjectGroupTreeNode))
        If tnNode.Checked Then
            listCheckedNodes.Add(tnNode)
        End If

        Dim tnChildNode As VeltaLiaProjectGroupTreeNode
        For Each tnChildNode In tnNode.Nodes
            GetCheckedNodes(tnChildNode, listCheckedNodes)
        Next
    End Sub

    Private Sub mvarTreeView_AfterLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs) Handles mvarTreeView.AfterLabelEdit
        ' Label is Nothing when the user cancels or leaves the text unchanged, so nothing is
        ' persisted.
        If e.Label Is Nothing Then
            Return
        End If

        Dim tn As VeltaLiaProjectGroupTreeNode = e.Node
        Dim tnSibling As TreeNode
        ' Sibling names must be unique, and the node is skipped when compared against itself. On a
        ' clash the edit is cancelled and the old text stays.
        For Each tnSibling In tn.ParentNodeList
            If tn.Equals(tnSibling) Then Continue For
            If e.Label = tnSibling.Text Then
                VeltaLiaMessageBox.ShowError(String.Format("Cannot rename '{0}': A group with the name '{1}' already exists.", tn.Text, e.Label))
                e.CancelEdit = True
                Return
            End If
        Next

        ' The tree applies the new label itself once the handler returns with CancelEdit still
        ' False.
        tn.ProjectGroup.UpdateGroupName(e.Label)
    End Sub

    Private Sub mvarTreeView_BeforeLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs) Handles mvarTreeView.BeforeLabelEdit
        ' The root's "All Projects" label cannot be edited.
        If e.Node.Parent Is Nothing Then
            e.CancelEdit = True
        End If
    End Sub

    ''' <summary>
    ''' Handles two kinds of payload: a project list, where each project is added to the group under
    ''' the cursor, and a group node, which is reparented under that group.
    ''' </summary>
    Private Sub mvarTreeView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles mvarTreeView.DragDrop
        Dim pt As Point = TreeView.PointToClient(New Point(e.X, e.Y))
        Dim tn As VeltaLiaProjectGroupTreeNode = TreeView.GetNodeAt(pt)

        If e.Data.GetDataPresent(GetType(VeltaLiaProjectList).FullName, True) Then
            Dim listProjects As VeltaLiaProjectList = CType(e.Data.GetData(GetType(VeltaLiaProjectList).FullName), VeltaLiaProjectList)
            Dim pg As VeltaLiaProjectGroup = tn.ProjectGroup
            For Each project As VeltaLiaProject In listProjects
                pg.AddProject(project, True)
            Next
        ElseIf e.Data.GetDataPresent(GetType(VeltaLiaProjectGroupTreeNode).FullName, True) Then
            Dim nodeToMove As VeltaLiaProjectGroupTreeNode = CType(e.Data.GetData(GetType(VeltaLiaProjectGroupTreeNode).FullName), VeltaLiaProjectGroupTreeNode)

            'Cannot move A to A\apple\sauce
            If tn.FullPath = nodeToMove.FullPath OrElse _
               tn.FullPath.StartsWith(nodeToMove.FullPath & TreeView.PathSeparator) Then
                GoTo ResetSelection
            End If

            ' The node leaves its old parent before being added to the target, and the group
            ' object follows the tree change through MoveToNewParent.
            nodeToMove.Remove()
            tn.Nodes.Add(nodeToMove)
            tn.Expand()

            nodeToMove.ProjectGroup.MoveToNewParent(tn.ProjectGroup)
        End If

' Every path, including a refused move, ends here so the drop target's highlight is cleared.
ResetSelection:
        ResetPreviousSelectedNode()
        mvarHighlightedNode = Nothing
    End Sub

    Private Sub mvarTreeView_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mvarTreeView.DragLeave
        ResetPreviousSelectedNode()
        mvarHighlightedNode = Nothing
    End Sub

    ''' <summary>
    ''' Refuses any other payload. A project list may not land on the root, but a group may, which
    ''' moves it to the top level.
    ''' </summary>
    Private Sub mvarTreeView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles mvarTreeView.DragOver
        Dim blnIsProjectList As Boolean = e.Data.GetDataPresent(GetType(VeltaLiaProjectList).FullName, True)
        Dim blnIsProjectGroup As Boolean = e.Data.GetDataPresent(GetType(VeltaLiaProjectGroupTreeNode).FullName, True)
        If Not blnIsProjectList AndAlso Not blnIsProjectGroup Then
            e.Effect = DragDropEffects.None
            Return
        End If

        Dim pt As Point = TreeView.PointToClient(New Point(e.X, e.Y))
        Dim tnHoverNode As TreeNode = TreeView.GetNodeAt(pt)

        'Projects can only be dropped on child nodes (not 'All Projects')
        'Project groups can be moved to top level (all projects)
        If tnHoverNode Is Nothing OrElse (blnIsProjectList AndAlso tnHoverNode.Parent Is Nothing) Then
            e.Effect = DragDropEffects.None
        Else   'Else we're ok to paste
            e.Effect = DragDropEffects.All

            ' Repaints only when the hover target changes, restoring the old node's colours first.
            If mvarHighlightedNode Is Nothing OrElse Not mvarHighlightedNode.Equals(tnHoverNode) Then
                ResetPreviousSelectedNode()
                mvarHighlightedNode = tnHoverNode
                HighlightSelectedNode()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Paints the hover target with the system highlight colours.
    ''' </summary>
    Protected Sub HighlightSelectedNode()
        If mvarHighlightedNode Is Nothing Then Return

        If mvarHighlightedNode.BackColor <> SystemColors.Highlight AndAlso _
           mvarHighlightedNode.ForeColor <> Color.White Then
            mvarHighlightedNode.BackColor = SystemColors.Highlight
            mvarHighlightedNode.ForeColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Restores fixed white-on-black colours, not whatever colours the node had before.
    ''' </summary>
    Protected Sub ResetPreviousSelectedNode()
        If mvarHighlightedNode Is Nothing Then Return
        If mvarHighlightedNode.BackColor <> Color.White AndAlso _
           mvarHighlightedNode.ForeColor <> Color.Black Then
            mvarHighlightedNode.BackColor = Color.White
            mvarHighlightedNode.ForeColor = Color.Black
        End If
    End Sub

    Private Sub mvarTreeView_ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs) Handles mvarTreeView.ItemDrag
        ' Dragging groups starts only in edit mode, and never for the root.
        If Not EnableEdit Then Return

        Dim tn As VeltaLiaProjectGroupTreeNode = e.Item
        If tn.Parent Is Nothing Then
            Return
        End If
        ' The node itself is the payload, which DragOver and DragDrop recognise by its type's full
        ' name.
        TreeView.DoDragDrop(tn, DragDropEffects.Move)
    End Sub
End Class
