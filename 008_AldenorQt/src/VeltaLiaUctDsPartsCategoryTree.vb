''' <summary>
''' Pop-up UserControl that shows the parts category tree and reports the user's choice. Initialize
''' clears the TreeView, adds a "Categories" root that carries Nothing, and mirrors
''' VeltaLiaDsPartsDbInterface.CategoryList recursively. Each tree node keeps a reference to its
''' category. Selecting any node hides the control and raises CategorySelected with that node's
''' category, so choosing the root sends Nothing. When HideIfLosesFocus is set, Leave or LostFocus
''' on either the control or the tree also hides it. Otherwise it stays visible until a node is
''' selected.
''' </summary>
Public Class VeltaLiaUctDsPartsCategoryTree
    Public Event CategorySelected( ByVal sender As Object, ByVal e As CategoryTreeEventArgs )
    Private mvarHideIfLosesFocus As Boolean
    Public Class CategoryTreeEventArgs
        Inherits System.EventArgs
        Public Category As Aldenor.Qt.VeltaLiaDsPartsCategory = Nothing
        Public Sub New( ByVal cat As Aldenor.Qt.VeltaLiaDsPartsCategory )
            Me.Category = cat
        End Sub
    End Class
    Public Class VeltaLiaUctDsPartsCategoryTreeNode
        Inherits TreeNode
        Public Category As Aldenor.Qt.VeltaLiaDsPartsCategory = Nothing
        Public Sub New( ByVal cat As Aldenor.Qt.VeltaLiaDsPartsCategory )
            Me.Category = cat
            If Not cat Is Nothing Then
                Me.Text = cat.DisplayName
            End If
        End Sub
    End Class
    Public Sub Initialize( )
        ' Initializes all base category nodes for the tree.  If cats have been added to the catlist later, then the manipulating code must 
        ' reinitalize the tree to get the nodes added.
        Dim strCatToSelect As String = String.Empty
        ' Nodes are cleared first, so each call builds a single "Categories" root. The root
        ' carries no category.
        Me.tvCategories.Nodes.Clear( )
        Dim oRootNode As New Aldenor.Qt.VeltaLiaUctDsPartsCategoryTree.VeltaLiaUctDsPartsCategoryTreeNode( Nothing )
        oRootNode.Text = "Categories"
        Me.tvCategories.Nodes.Add( oRootNode )
        Dim listCategories As VeltaLiaDsPartsCategoryList = Aldenor.Qt.VeltaLiaDsPartsDbInterface.CategoryList
        If Not listCategories Is Nothing Then
            Me.AddCategoryNodeToTree( listCategories, oRootNode.Nodes )
        End If
        Me.Width = 300
        Me.Height = 400
        Me.tvCategories.ExpandAll( )
    End Sub
    Private Sub AddCategoryNodeToTree( ByVal listCategories As VeltaLiaDsPartsCategoryList, ByVal collTreeNodes As TreeNodeCollection )
        For Each oCat As Aldenor.Qt.VeltaLiaDsPartsCategory In listCategories
            Dim oChildNode As System.Windows.Forms.TreeNode
            oChildNode = New Aldenor.Qt.VeltaLiaUctDsPartsCategoryTree.VeltaLiaUctDsPartsCategoryTreeNode( oCat )
            collTreeNodes.Add( oChildNode )
            AddCategoryNodeToTree( oCat.SubCategories, oChildNode.Nodes )
        Next
    End Sub

    Private Sub tvCategories_AfterSelect( ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs ) Handles tvCategories.AfterSelect
        Me.Hide( )
        Dim oNode As Aldenor.Qt.VeltaLiaUctDsPartsCategoryTree.VeltaLiaUctDsPartsCategoryTreeNode = CType( Me.tvCategories.SelectedNode, Aldenor.Qt.VeltaLiaUctDsPartsCategoryTree.VeltaLiaUctDsPartsCategoryTreeNode )
        If oNode Is Nothing Then
            Return
        End If
        RaiseEvent CategorySelected( Me, New Aldenor.Qt.VeltaLiaUctDsPartsCategoryTree.CategoryTreeEventArgs( oNode.Category ) )
    End Sub

    Private Sub tvCategories_Leave( ByVal sender As Object, ByVal e As System.EventArgs ) Handles tvCategories.Leave
        If Me.HideIfLosesFocus = False Then
            Return
        End If

        Me.Hide( )
    End Sub

    Private Sub tvCategories_LostFocus( ByVal sender As Object, ByVal e As System.EventArgs ) Handles tvCategories.LostFocus
        If Me.HideIfLosesFocus = False Then
            Return
        End If

        Me.Hide( )
    End Sub

    Public Property HideIfLosesFocus( ) As Boolean
        Get
            Return Me.mvarHideIfLosesFocus
        End Get
        Set( ByVal value As Boolean )
            Me.mvarHideIfLosesFocus = value
        End Set
    End Property

    Private Sub VeltaLiaUctDsPartsCategoryTree_Leave( ByVal sender As Object, ByVal e As System.EventArgs ) Handles Me.Leave
        If Me.HideIfLosesFocus = False Then
            Return
        End If
        Me.Hide( )
    End Sub

    Private Sub VeltaLiaUctDsPartsCategoryTree_LostFocus( ByVal sender As Object, ByVal e As System.EventArgs ) Handles Me.LostFocus
        If Me.HideIfLosesFocus = False Then
            Return
        End If
        Me.Hide( )
    End Sub
End Class
