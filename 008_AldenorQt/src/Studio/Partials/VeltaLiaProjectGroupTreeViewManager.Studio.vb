' Binds a tree of project groups, mirrors its expanded and checked states as comma-separated group
' ids, and merges the members of the checked groups into one project list. Every method after
' Initialize walks the tree through AllGroupNodes. The ids written by GetExpandedTreeNodeIds and
' GetCheckedTreeNodeIds are the strings that ExpandTree and CheckTree read back.
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.UI.Tree

Partial Public Class VeltaLiaProjectGroupTreeViewManager

    ''' <summary>The projects of the checked groups, as last computed by GetCheckedProjects.</summary>
    Public Property MemberProjectsList As New VeltaLiaProjectList

    Public Sub New()
    End Sub

    ''' <summary>
    ''' TreeView and EnableEdit are set before loading, so they hold even when loading throws. The
    ''' exception becomes strError, which is left untouched on success.
    ''' </summary>
    Public Sub Initialize(tv As VeltaLiaTreeView, listServerProjects As VeltaLiaProjectList, boolEnableEdit As Boolean, ByRef strError As String)
        TreeView = tv
        TreeView.LabelEdit = boolEnableEdit
        EnableEdit = boolEnableEdit
        Try
            LoadProjectGroups(listServerProjects)
        Catch ex As Exception
            strError = "Unable to load the project groups: " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Pre-order walk: a node is yielded before its children, e.g. A, A1, A2, B. Each node is cast
    ''' to VeltaLiaProjectGroupTreeNode, so a node of any other type in the tree throws.
    ''' </summary>
    Private Iterator Function AllGroupNodes(nodes As TreeNodeCollection) As IEnumerable(Of VeltaLiaProjectGroupTreeNode)
        For Each tn As VeltaLiaProjectGroupTreeNode In nodes
            Yield tn
            For Each tnChild As VeltaLiaProjectGroupTreeNode In AllGroupNodes(tn.Nodes)
                Yield tnChild
            Next
        Next
    End Function

    ''' <summary>The group ids of the expanded nodes, comma separated.</summary>
    Public Function GetExpandedTreeNodeIds() As String
        Return String.Join(",", AllGroupNodes(TreeView.Nodes).Where(Function(tn) tn.IsExpanded).Select(Function(tn) tn.ProjectGroup.GroupId.ToString))
    End Function

    Public Function GetCheckedTreeNodeIds() As String
        Return String.Join(",", AllGroupNodes(TreeView.Nodes).Where(Function(tn) tn.Checked).Select(Function(tn) tn.ProjectGroup.GroupId.ToString))
    End Function

    Public Sub ExpandTree(strIds As String)
        ' An empty string leaves every node as it is rather than collapsing them all. Ids match by
        ' exact text, so "3, 7" does not expand group 7.
        If strIds = String.Empty Then Exit Sub
        Dim ids As New List(Of String)(strIds.Split(","c))
        For Each tn As VeltaLiaProjectGroupTreeNode In AllGroupNodes(TreeView.Nodes)
            If ids.Contains(tn.ProjectGroup.GroupId.ToString) Then tn.Expand() Else tn.Collapse()
        Next
    End Sub

    Public Sub CheckTree(strIds As String)
        Dim ids As New List(Of String)(strIds.Split(","c))
        For Each tn As VeltaLiaProjectGroupTreeNode In AllGroupNodes(TreeView.Nodes)
            tn.Checked = ids.Contains(tn.ProjectGroup.GroupId.ToString)
        Next
    End Sub

    ''' <summary>
    ''' The projects of the checked groups (of the selected group when none is checked): in every
    ''' checked group when boolIntersect, else in any of them.
    ''' </summary>
    Public Function GetCheckedProjects(boolIncludeChildren As Boolean, boolIntersect As Boolean) As VeltaLiaProjectList
        Dim listGroups As New List(Of VeltaLiaProjectGroup)
        For Each tn As VeltaLiaProjectGroupTreeNode In GetCheckedNodes()
            listGroups.Add(tn.ProjectGroup)
        Next
        ' The selected group stands in only when nothing is checked. With neither, the result is
        ' an empty list.
        If listGroups.Count = 0 AndAlso SelectedGroupNode IsNot Nothing Then listGroups.Add(SelectedGroupNode.ProjectGroup)

        Dim result As VeltaLiaProjectList = Nothing
        For Each g As VeltaLiaProjectGroup In listGroups
            Dim members As VeltaLiaProjectList = g.GetMemberProjects(boolIncludeChildren)
            ' The first group's members go into a new list, so RemoveAll never alters a list a
            ' group returned. Example: A {1,2,3} and B {2,3,4} give {2,3} when intersecting;
            ' otherwise they give {1,2,3,4}, with A's order first and B's new projects appended.
            If result Is Nothing Then
                result = New VeltaLiaProjectList
                result.AddRange(members)
            ElseIf boolIntersect Then
                result.RemoveAll(Function(p) members.FindProjectById(p.ProjectID) Is Nothing)
            Else
                For Each p As VeltaLiaProject In members
                    If result.FindProjectById(p.ProjectID) Is Nothing Then result.Add(p)
                Next
            End If
        Next
        MemberProjectsList = If(result, New VeltaLiaProjectList)
        Return MemberProjectsList
    End Function

End Class
