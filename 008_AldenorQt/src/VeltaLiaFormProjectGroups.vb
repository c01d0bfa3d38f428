' Lets the user arrange server projects into a tree of groups. The tree on the left is driven by a
' VeltaLiaProjectGroupTreeViewManager. One list shows the projects of the selected group, and
' another shows server projects that belong to no group, filled from a database query filtered
' against ServerProjects. Initialize must run first, because it builds the tree manager that the
' tree, toolbar and group-list handlers use. Projects move between the two lists by drag and drop,
' which adds them to or removes them from the selected group, while toolbar buttons, context menus
' and keys add, delete, rename and reorder groups. On closing, the form saves the groups to XML
' along with its size and splitter position.
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.UI.Application

Public Class VeltaLiaFormProjectGroups

    ''' <summary>
    ''' Created in Initialize and used by the tree, toolbar and group-list handlers, so it is
    ''' Nothing until Initialize runs.
    ''' </summary>
    Private mvarTreeViewManager As VeltaLiaProjectGroupTreeViewManager
    ''' <summary>
    ''' The one context menu in use for both the tree and the group list; each new menu disposes the
    ''' previous one before replacing it.
    ''' </summary>
    Private mvarContextMenu As ContextMenu
    ''' <summary>
    ''' True only while a drag that started in the group list is in progress, so DragOver refuses to
    ''' drop those projects back onto the same list.
    ''' </summary>
    Private mvarDraggingGroupProjects As Boolean
    Public Property ServerProjects() As VeltaLiaProjectList
        Get
            Return mvarServerProjects
        End Get
        Set(ByVal value As VeltaLiaProjectList)
            mvarServerProjects = value
        End Set
    End Property
    ''' <summary>
    ''' Server project list passed to Initialize; only these projects are walked when the
    ''' unassociated list is filled, so query rows for other ids are never shown.
    ''' </summary>
    Private mvarServerProjects As VeltaLiaProjectList

    Public Property TreeViewManager() As VeltaLiaProjectGroupTreeViewManager
        Get
            Return mvarTreeViewManager
        End Get
        Set(ByVal value As VeltaLiaProjectGroupTreeViewManager)
            mvarTreeViewManager = value
        End Set
    End Property

    ''' <summary>
    ''' Saves the groups first, then the form size. The string returned by SaveFormSizeToIniFile
    ''' prefixes the splitter key, and Load reads that key back with the prefix
    ''' LoadFormSizeFromIniFile returns.
    ''' </summary>
    Private Sub VeltaLiaFormProjectGroups_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.TreeViewManager.SaveGroupsToXml()
        Dim sFormSize As String = Aldenor.Windows.Forms.SwForm.SaveFormSizeToIniFile(Me, VeltaLiaGlobals.Current.IniFile)

        VeltaLiaGlobals.Current.IniFile.WriteEntry("Dialogs", sFormSize & "MainSplitterDistance", Me.scMain.SplitterDistance.ToString)
    End Sub

    Private Sub VeltaLiaFormProjectGroups_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sFormSize As String = Aldenor.Windows.Forms.SwForm.LoadFormSizeFromIniFile(Me, VeltaLiaGlobals.Current.IniFile)
        ' Falls back to the designer's splitter distance when the INI file has no entry.
        scMain.SplitterDistance = VeltaLiaGlobals.Current.IniFile.ReadInteger("Dialogs", sFormSize & "MainSplitterDistance", Me.scMain.SplitterDistance)
    End Sub

    ''' <summary>
    ''' ServerProjects is set before LoadUnassociatedServerProjects runs because that method
    ''' iterates it. The tree manager must exist before any selection or drag event reaches the
    ''' handlers.
    ''' </summary>
    Public Sub Initialize(ByVal listServerProjects As VeltaLiaProjectList)
        InitializeForm()
        ' Each list has a single column, widened to the list's own width.
        colInGroupProjectName.Width = lvGroupProjects.Width
        colProjectName.Width = lvUnassociatedProjects.Width
        ServerProjects = listServerProjects
        TreeViewManager = New VeltaLiaProjectGroupTreeViewManager(tvGroups, listServerProjects, True)
        LoadUnassociatedServerProjects()
    End Sub

    Private Sub InitializeForm()
        Dim oImages As ImageList = VeltaLiaGlobals.Current.IStudioForm.Images
        tvGroups.ImageList = oImages
        lvUnassociatedProjects.SmallImageList = oImages
        lvGroupProjects.SmallImageList = oImages

        InitializeButton(Me.tsbNewGroup, "NewFolder", oImages)
        InitializeButton(Me.tsbDeleteGroup, "Delete", oImages)
        InitializeButton(Me.tsbMoveGroupUp, "ToolbarMoveUp", oImages)
        InitializeButton(Me.tsbMoveGroupDown, "ToolbarMoveDown", oImages)

    End Sub

    ''' <summary>
    ''' Disables the control and, if the image list has the key, gives it a clone of that image with
    ''' magenta made transparent, and clears its text. Cloning leaves the shared list image
    ''' unchanged. The control stays disabled until EnableButtons turns it on.
    ''' </summary>
    Protected Overloads Sub InitializeButton(ByVal btn As System.Windows.Forms.Button, ByVal strImageName As String, ByVal images As ImageList)
        btn.Enabled = False
        If Not images.Images.ContainsKey(strImageName) Then
            Return
        End If

        Dim imgButtonImage As Bitmap = CType(images.Images(strImageName).Clone(), Bitmap)
        imgButtonImage.MakeTransparent(Color.Magenta)
        btn.Image = CType(imgButtonImage, Image)
        btn.Text = ""
    End Sub

    ''' <summary>
    ''' Same steps as the Button overload, for toolbar buttons; the four group toolbar buttons all
    ''' go through this one.
    ''' </summary>
    Protected Overloads Sub InitializeButton(ByVal btn As System.Windows.Forms.ToolStripButton, ByVal strImageName As String, ByVal images As ImageList)
        btn.Enabled = False
        If Not images.Images.ContainsKey(strImageName) Then
            Return
        End If

        Dim imgButtonImage As Bitmap = CType(images.Images(strImageName).Clone(), Bitmap)
        imgButtonImage.MakeTransparent(Color.Magenta)
        btn.Image = CType(imgButtonImage, Image)
        btn.Text = ""
    End Sub

    ''' <summary>
    ''' Queries the ids of projects with no group association. It then shows each ServerProjects
    ''' entry whose id is in that result and whose status is not "Deleted". If the query yields
    ''' Nothing, the method returns before clearing, so the list keeps its previous items.
    ''' </summary>
    Protected Sub LoadUnassociatedServerProjects()
        Dim strSql As String = "SELECT ProjectId FROM VeltaLiaProjects WHERE ProjectId NOT IN (SELECT DISTINCT ProjectId FROM VeltaLiaProjectGroupAssociations)"
        Dim strError As String = String.Empty
        Dim dtgData As DataTable = VeltaLiaDatabase.GetConnection().ExecuteDataTable(strSql, "Associations", strError)
        If (dtgData Is Nothing) Then
            Return
        End If
        lvUnassociatedProjects.BeginUpdate()
        lvUnassociatedProjects.Items.Clear()

        For Each oProject As VeltaLiaProject In ServerProjects
            ' An empty DataTable.Select result means the project has a group association, so it is
            ' skipped. Example: for projects 1, 2 and 3 with only 2 associated, the query returns
            ' 1 and 3, and project 2 is left out.
            If dtgData.Select("ProjectId = " & oProject.ProjectID).Length = 0 Then Continue For
            If oProject.ProjectStatus = "Deleted" Then Continue For
            Dim o As New ListViewItem(oProject.ProjectName)
            o.Tag = oProject
            o.ImageKey = "ProjectOpen_Normal"
            ' RemoveByKey after a drag finds items by this name, so every item is keyed by its
            ' project name.
            o.Name = oProject.ProjectName
            lvUnassociatedProjects.Items.Add(o)
        Next

        lvUnassociatedProjects.SortByColumn(0)
        lvUnassociatedProjects.EndUpdate()
    End Sub

    ''' <summary>
    ''' Sets the toolbar state by whichever of the three controls has focus; if none has focus, the
    ''' buttons keep their current state.
    ''' </summary>
    Protected Sub EnableButtons()
        If tvGroups.Focused Then
            Dim oNode As VeltaLiaProjectGroupTreeNode = TreeViewManager.SelectedGroupNode
            ' The root node stands for the whole tree and cannot be deleted.
            Dim fIsRootNode As Boolean = (oNode.Parent Is Nothing)
            tsbDeleteGroup.Enabled = Not fIsRootNode
            tsbDeleteGroup.ToolTipText = "Delete Group"
            tsbNewGroup.Enabled = True
            ' Example: a node at index 0 with a following sibling gets Up disabled and Down
            ' enabled; the last of several siblings gets the reverse.
            tsbMoveGroupUp.Enabled = oNode.Index > 0
            tsbMoveGroupDown.Enabled = oNode.NextNode Is Nothing = False

        ElseIf lvUnassociatedProjects.Focused Then
            tsbDeleteGroup.Enabled = False
            tsbNewGroup.Enabled = False
            tsbMoveGroupUp.Enabled = False
            tsbMoveGroupDown.Enabled = False

        ElseIf lvGroupProjects.Focused Then
            tsbDeleteGroup.Enabled = lvGroupProjects.SelectedItems.Count > 0
            ' In this list the Delete button means "remove from group", and its tooltip follows
            ' the selection count.
            tsbDeleteGroup.ToolTipText = "Remove Project" & Aldenor.Types.SwString.StrPlural(lvGroupProjects.SelectedItems.Count) & " from Group"
            tsbNewGroup.Enabled = False
            tsbMoveGroupUp.Enabled = False
            tsbMoveGroupDown.Enabled = False

        End If
    End Sub

    Private Sub tsbNewGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNewGroup.Click
        TreeViewManager.AddNewGroup()
    End Sub

    ''' <summary>
    ''' The action depends on focus: it deletes a group in the tree or removes the selected projects
    ''' in the group list. After a successful group deletion the unassociated list is requeried from
    ''' the database.
    ''' </summary>
    Private Sub tsbDeleteGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDeleteGroup.Click
        If tvGroups.Focused Then
            If TreeViewManager.DeleteSelectedGroup() Then LoadUnassociatedServerProjects()
        ElseIf lvGroupProjects.Focused Then
            RemoveSelectedProjects()
        End If
    End Sub

    Private Sub tsbMoveGroupUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbMoveGroupUp.Click
        TreeViewManager.MoveGroup(MoveGroupDirection.Up)
    End Sub

    Private Sub tsbMoveGroupDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbMoveGroupDown.Click
        TreeViewManager.MoveGroup(MoveGroupDirection.Down)
    End Sub

    ''' <summary>
    ''' Runs after the selection changes: it refreshes the buttons and label, subscribes to the new
    ''' group's member changes, then fills the group list.
    ''' </summary>
    Private Sub tvGroups_SelectedNodeChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvGroups.AfterSelect
        EnableButtons()

        Dim oNode As VeltaLiaProjectGroupTreeNode = TreeViewManager.SelectedGroupNode
        lblProjectsInGroup.Text = "Projects in Group '" & oNode.ProjectGroup.GroupName & "'"

        ' Paired with the RemoveHandler in BeforeSelect, so that only the selected group's event
        ' is handled at a time.
        AddHandler TreeViewManager.SelectedGroupNode.ProjectGroup.MemberProjectListChanged, AddressOf SelectedNode_MemberGroupListChanged

        LoadProjectListFromGroup()
    End Sub

    Private Sub tvGroups_BeforeSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvGroups.BeforeSelect
        ' Before the first selection there is no node, so there is nothing to unsubscribe.
        If TreeViewManager.SelectedGroupNode Is Nothing Then Return

        RemoveHandler TreeViewManager.SelectedGroupNode.ProjectGroup.MemberProjectListChanged, AddressOf SelectedNode_MemberGroupListChanged
    End Sub

    Protected Sub SelectedNode_MemberGroupListChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        LoadProjectListFromGroup()
    End Sub


    ''' <summary>
    ''' The root node shows an empty list; any other node lists its group's member projects, sorted
    ''' by the first column.
    ''' </summary>
    Protected Sub LoadProjectListFromGroup()
        Dim oNode As VeltaLiaProjectGroupTreeNode = TreeViewManager.SelectedGroupNode
        Dim fIsRootNode As Boolean = (oNode.Parent Is Nothing)

        lvGroupProjects.BeginUpdate()
        lvGroupProjects.Items.Clear()

        If Not fIsRootNode Then
            For Each oProject As VeltaLiaProject In oNode.ProjectGroup.MemberProjects
                Dim o As New ListViewItem(oProject.ProjectName)
                o.Tag = oProject
                o.ImageKey = "ProjectOpen_Normal"
                o.Name = oProject.ProjectName
                lvGroupProjects.Items.Add(o)
            Next
            lvGroupProjects.SortByColumn(0)
        End If

        lvGroupProjects.EndUpdate()

    End Sub

    Private Sub tvGroups_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvGroups.MouseClick
        ' Any button other than the left one opens the menu.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then Return
        Dim oNode As TreeNode = tvGroups.GetNodeAt(e.Location)
        ' Selects the node under the pointer, or clears the selection when the click lands on
        ' empty space.
        tvGroups.SelectedNode = oNode

        Dim oMenu As New ContextMenu
        If mvarContextMenu IsNot Nothing Then mvarContextMenu.Dispose()
        mvarContextMenu = oMenu
        oMenu.MenuItems.Add("Add Group", New System.EventHandler(AddressOf tvGroups_ContextMenu_AddGroup))
        ' Delete is offered only for a non-root node.
        If oNode IsNot Nothing AndAlso oNode.Parent Is Nothing = False Then
            oMenu.MenuItems.Add("Delete Group", New System.EventHandler(AddressOf tvGroups_ContextMenu_DeleteGroup))
        End If
        oMenu.Show(tvGroups, e.Location)

    End Sub
    Protected Sub tvGroups_ContextMenu_AddGroup(ByVal sender As Object, ByVal e As System.EventArgs)
        TreeViewManager.AddNewGroup()
    End Sub

    Protected Sub tvGroups_ContextMenu_DeleteGroup(ByVal sender As Object, ByVal e As System.EventArgs)
        If TreeViewManager.DeleteSelectedGroup() Then LoadUnassociatedServerProjects()
    End Sub

    ''' <summary>
    ''' F2 starts renaming and Delete removes the group, both only for a non-root selected node; a
    ''' successful delete requeries the unassociated list.
    ''' </summary>
    Private Sub tvGroups_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvGroups.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.F2 Then
            If Not TreeViewManager.SelectedGroupNode Is Nothing AndAlso Not TreeViewManager.SelectedGroupNode.Parent Is Nothing Then
                TreeViewManager.SelectedGroupNode.BeginEdit()
            End If
        ElseIf e.KeyCode = System.Windows.Forms.Keys.Delete Then
            If Not TreeViewManager.SelectedGroupNode Is Nothing Then
                If Not TreeViewManager.SelectedGroupNode.Parent Is Nothing Then
                    If TreeViewManager.DeleteSelectedGroup() Then LoadUnassociatedServerProjects()
                End If
            End If
        End If
    End Sub

    Private Sub lvUnassociatedProjects_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvUnassociatedProjects.GotFocus
        EnableButtons()

    End Sub

    ''' <summary>
    ''' Drags the selected unassociated projects as one list. When the drop reports any effect other
    ''' than None, they are removed from this list by their name key.
    ''' </summary>
    Private Sub lvUnassociatedProjects_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lvUnassociatedProjects.ItemDrag
        If lvUnassociatedProjects.SelectedItems.Count = 0 Then Return
        Dim oProjects As New VeltaLiaProjectList
        For Each o As ListViewItem In lvUnassociatedProjects.SelectedItems
            oProjects.Add(CType(o.Tag, VeltaLiaProject))
        Next
        ' The drop target identifies the data by the full type name of VeltaLiaProjectList.
        Dim iEffect As DragDropEffects = lvUnassociatedProjects.DoDragDrop(oProjects, DragDropEffects.All)
        If iEffect <> System.Windows.Forms.DragDropEffects.None Then
            lvUnassociatedProjects.BeginUpdate()
            For Each oProject As VeltaLiaProject In oProjects
                lvUnassociatedProjects.Items.RemoveByKey(oProject.ProjectName)
            Next
            lvUnassociatedProjects.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Adds each dropped project to the selected group, then rebuilds the group list from the
    ''' group's members.
    ''' </summary>
    Private Sub lvGroupProjects_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvGroupProjects.DragDrop
        Dim oProjects As VeltaLiaProjectList = CType(e.Data.GetData(GetType(VeltaLiaProjectList).FullName), VeltaLiaProjectList)
        Dim oGroup As VeltaLiaProjectGroup = TreeViewManager.SelectedGroupNode.ProjectGroup
        For Each oProject As VeltaLiaProject In oProjects
            oGroup.AddProject(oProject, False)
        Next

        LoadProjectListFromGroup()
    End Sub


    Private Sub lvGroupProjects_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvGroupProjects.DragOver
        ' Accepts a move only for a project list dragged from another control, and only when a
        ' non-root group is selected; otherwise the drop is refused.
        If Not mvarDraggingGroupProjects AndAlso e.Data.GetDataPresent(GetType(VeltaLiaProjectList).FullName, True) AndAlso TreeViewManager.SelectedGroupNode IsNot Nothing AndAlso TreeViewManager.SelectedGroupNode.Parent Is Nothing = False Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub lvGroupProjects_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvGroupProjects.GotFocus
        EnableButtons()
    End Sub

    ''' <summary>
    ''' Drags selected group members out, with the flag set around DoDragDrop so they cannot drop
    ''' back onto this list. If a target accepts them, the projects are removed from both the list
    ''' and the group.
    ''' </summary>
    Private Sub lvGroupProjects_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lvGroupProjects.ItemDrag
        If lvGroupProjects.SelectedItems.Count = 0 Then Return
        Dim oProjects As New VeltaLiaProjectList
        For Each o As ListViewItem In lvGroupProjects.SelectedItems
            oProjects.Add(CType(o.Tag, VeltaLiaProject))
        Next
        Dim oGroup As VeltaLiaProjectGroup = TreeViewManager.SelectedGroupNode.ProjectGroup
        If oGroup Is Nothing Then Return

        mvarDraggingGroupProjects = True
        Dim iEffect As DragDropEffects = lvGroupProjects.DoDragDrop(oProjects, DragDropEffects.All)
        mvarDraggingGroupProjects = False
        If iEffect <> System.Windows.Forms.DragDropEffects.None Then
            lvGroupProjects.BeginUpdate()
            For Each oProject As VeltaLiaProject In oProjects
                lvGroupProjects.Items.RemoveByKey(oProject.ProjectName)
                oGroup.RemoveProject(oProject)
            Next
            lvGroupProjects.EndUpdate()
        End If

    End Sub

    Private Sub lvGroupProjects_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvGroupProjects.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Delete AndAlso lvGroupProjects.SelectedItems.Count > 0 Then
            RemoveSelectedProjects()
        End If
    End Sub

    ''' <summary>
    ''' Shows the menu only when a project is selected, and its text follows the selection count.
    ''' </summary>
    Private Sub lvGroupProjects_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvGroupProjects.MouseClick
        If e.Button = System.Windows.Forms.MouseButtons.Left Then Return
        If lvGroupProjects.SelectedItems.Count = 0 Then Return

        Dim oMenu As New ContextMenu
        If mvarContextMenu IsNot Nothing Then mvarContextMenu.Dispose()
        mvarContextMenu = oMenu
        oMenu.MenuItems.Add("Remove Project" & Aldenor.Types.SwString.StrPlural(lvGroupProjects.SelectedItems.Count) & " from Group", New System.EventHandler(AddressOf lvGroupProjects_ContextMenu_RemoveProject))
        oMenu.Show(lvGroupProjects, e.Location)

    End Sub

    Protected Sub lvGroupProjects_ContextMenu_RemoveProject(ByVal sender As Object, ByVal e As System.EventArgs)
        RemoveSelectedProjects()
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then removes each selected project from the group and from the list,
    ''' and requeries the unassociated list. The prompt says "this project" for one selected item
    ''' and "these projects" for two or more. Only a No answer cancels.
    ''' </summary>
    Protected Sub RemoveSelectedProjects()
        Dim strMessage As String = String.Format("Are you sure you want to remove {0} from the group?", If(lvGroupProjects.SelectedItems.Count = 1, "this project", "these projects"))
        If VeltaLiaMessageBox.ShowConfirmMessage(strMessage, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No Then Return

        Dim oGroup As VeltaLiaProjectGroup = TreeViewManager.SelectedGroupNode.ProjectGroup
        lvGroupProjects.BeginUpdate()
        For Each o As ListViewItem In lvGroupProjects.SelectedItems
            Dim oProject As VeltaLiaProject = CType(o.Tag, VeltaLiaProject)
            oGroup.RemoveProject(oProject)
            lvGroupProjects.Items.Remove(o)
        Next
        lvGroupProjects.EndUpdate()
        LoadUnassociatedServerProjects()
    End Sub

    Private Sub lvGroupProjects_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvGroupProjects.SelectedIndexChanged
        EnableButtons()
    End Sub

End Class
