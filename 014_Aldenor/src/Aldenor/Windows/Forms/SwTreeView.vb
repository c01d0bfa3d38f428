' Walks TreeNode hierarchies depth-first, adding each node before its children. The recursion
' passes one shared collection or list down, so every level appends to the same result.
' Event-argument classes follow, which share a selected node and a Cancel flag, and each adds
' fields for one kind of operation.
Namespace Aldenor.Windows.Forms
Public Class SwTreeView

    ''' <summary>
    ''' gets a collection of tree nodes contained in the root element passed (including the root element itself)
    ''' </summary>
    ''' <param name="tnRoot"></param>
    ''' <param name="collNodes">Pass null to start a new collection, or pass an existing collection</param>
    ''' <returns>Collection of treenodes</returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllNodes(tnRoot As TreeNode, Optional ByVal collNodes As Collection = Nothing) As Collection
        ' The result is a one-based VB Collection. For a root A with children B, which holds C,
        ' and D, the order is A, B, C, D.
        If collNodes Is Nothing Then
            collNodes = New Collection
        End If
        If tnRoot IsNot Nothing Then
            collNodes.Add(tnRoot)
            For Each tnChild As TreeNode In tnRoot.Nodes
                GetAllNodes(tnChild, collNodes)
            Next
        End If
        Return collNodes
    End Function

    ''' <summary>
    ''' gets a list of tree nodes contained in the root element passed (including the root element itself)
    ''' </summary>
    ''' <param name="tnRoot"></param>
    ''' <param name="listNodes">Pass null to start a new collection, or pass an existing collection</param>
    ''' <returns>Collection of treenodes</returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllNodesAsList(tnRoot As TreeNode, Optional ByVal listNodes As List(Of TreeNode) = Nothing) As List(Of TreeNode)
        If listNodes Is Nothing Then
            listNodes = New List(Of TreeNode)
        End If
        If tnRoot IsNot Nothing Then
            listNodes.Add(tnRoot)
            For Each tnChild As TreeNode In tnRoot.Nodes
                GetAllNodesAsList(tnChild, listNodes)
            Next
        End If
        Return listNodes
    End Function

    ''' <summary>
    ''' Visits each top-level node in turn, so the list covers the whole tree, and an empty tree
    ''' gives an empty list.
    ''' </summary>
    Public Shared Function GetAllNodesAsList(tv As TreeView) As List(Of TreeNode)
        Dim listNodes As New List(Of TreeNode)
        For Each tnRoot As TreeNode In tv.Nodes
            GetAllNodesAsList(tnRoot, listNodes)
        Next
        Return listNodes
    End Function

    ''' <summary>
    ''' Unchecked nodes are always searched below. When the flag is false, the search stops at a
    ''' checked node, so for A checked with a checked child B, true returns A and B but false
    ''' returns only A.
    ''' </summary>
    Public Shared Function GetCheckedNodes(tnRoot As TreeNode, _
                                           Optional ByVal boolIncludeChildrenOfCheckedNodes As Boolean = True, _
                                           Optional ByVal collNodes As Collection = Nothing) As Collection
        If collNodes Is Nothing Then collNodes = New Collection

        If tnRoot IsNot Nothing Then
            If tnRoot.Checked Then collNodes.Add(tnRoot)
            If boolIncludeChildrenOfCheckedNodes OrElse Not tnRoot.Checked Then
                For Each tnChild As TreeNode In tnRoot.Nodes
                    GetCheckedNodes(tnChild, boolIncludeChildrenOfCheckedNodes, collNodes)
                Next
            End If

        End If
        Return collNodes
    End Function

    ''' <summary>
    ''' Unlike the gathering helpers, this one has no Nothing check, so tnRoot must not be Nothing.
    ''' </summary>
    Public Shared Sub ClearCheckedNodes(tnRoot As TreeNode)
        tnRoot.Checked = False
        For Each tnChild As TreeNode In tnRoot.Nodes
            ClearCheckedNodes(tnChild)
        Next
    End Sub

    ''' <summary>
    ''' Inserts before the first sibling whose text is greater under VB's string &gt;, which follows
    ''' Option Compare. An equal text goes after its equals. For siblings "Apple" and "Cherry",
    ''' "Banana" lands at index 1, and the order holds only if the siblings were already sorted.
    ''' </summary>
    Public Shared Sub InsertNodeSortedByText(ByVal tnParent As TreeNode, ByVal tnToInsert As TreeNode)
        For j As Integer = 0 To tnParent.Nodes.Count - 1
            If tnParent.Nodes(j).Text > tnToInsert.Text Then
                tnParent.Nodes.Insert(j, tnToInsert)
                Exit Sub
            End If
        Next
        tnParent.Nodes.Add(tnToInsert)
    End Sub


End Class

''' <summary>
''' Cancel starts False, and a handler sets it to True to stop the operation.
''' </summary>
Public Class SwTreeViewWrapperEventArgs
    Inherits EventArgs

    Public SelectedNode As TreeNode
    Public Cancel As Boolean

    Sub New(tnSelected As TreeNode)
        SelectedNode = tnSelected
        Cancel = False
    End Sub

End Class

''' <summary>
''' NodeToAdd is left Nothing by the constructor and is filled in after construction.
''' </summary>
Public Class SwTreeViewWrapperAddNodeEventArgs
    Inherits SwTreeViewWrapperEventArgs

    Public NodeToAdd As TreeNode

    Sub New(tnSelected As TreeNode)
        MyBase.new(tnSelected)
    End Sub

End Class

Public Class SwTreeViewWrapperPasteEventArgs
    Inherits SwTreeViewWrapperEventArgs

    ''' <summary>
    ''' DestinationIndex starts at 0 until it is assigned.
    ''' </summary>
    Public DestinationIndex As Integer


    Sub New(tnSelected As TreeNode)
        MyBase.new(tnSelected)
    End Sub

End Class

Public Class SwTreeViewWrapperDeleteEventArgs
    Inherits SwTreeViewWrapperEventArgs

    Public ConfirmationMessage As String

    Sub New(tnSelected As TreeNode)
        MyBase.new(tnSelected)
    End Sub

End Class

Public Class SwTreeViewWrapperLabelEditEventArgs
    Inherits SwTreeViewWrapperEventArgs

    Public OriginalLabelText As String
    Public CurrentLabelText As String
    Public TreeViewLabelEdit As Boolean

    Sub New(tnSelected As TreeNode)
        MyBase.new(tnSelected)
    End Sub


End Class

Public Class SwTreeViewWrapperDragDropEventArgs
    Inherits SwTreeViewWrapperEventArgs

    Public TargetNode As TreeNode
    Public DropOkCursor As Cursor
    Public DropNotOkCursor As Cursor

    Sub New(tnSelected As TreeNode)
        MyBase.new(tnSelected)
    End Sub


End Class

End Namespace
