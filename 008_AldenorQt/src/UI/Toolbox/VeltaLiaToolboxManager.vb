' Fills a toolbox tree from the stencil master list. The constructor adds every stencil category
' first, then passes each stencil master to CreateToolBoxItem. An item is created only for masters
' flagged to show in the toolbox. Each item shows a transparent copy of its master's normal image.
' That copy is stored in the tree's image list under a "_NormalT" key, so later masters with the
' same image name reuse it.
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.Node.Stencils

Namespace UI.Toolbox
    Public Class VeltaLiaToolboxManager
        Inherits Global.Aldenor.Qt.SwToolboxManager

#Region "   Internal Declarations"
        Protected WithEvents tsToolBox As ToolStrip
        Protected tnilImageList As ImageList
        Protected tnCurrentNode As VeltaLiaTreeNode
        Protected ptStartPoint As Point
        Protected rectDragBox As Rectangle

#End Region

#Region "   Constructor"
        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="tvTools"></param>
        ''' <param name="imgPlus"></param>
        ''' <param name="imgMinus"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal tvTools As VeltaLiaTreeView, ByVal imgPlus As Bitmap, ByVal imgMinus As Bitmap)
            MyBase.New(tvTools, imgPlus, imgMinus)

            'Add the categories to the toolbox.
            Dim strCategory As String
            ' Categories are added before any items, so every category is already present when an
            ' item is placed under one.
            For Each strCategory In VeltaLiaStencilMasterList.GetStencilMasterList.StencilCategories
                AddToolboxCategory(strCategory)
            Next

            'Get the items from the active stencils.
            Dim stencilMaster As VeltaLiaStencilMaster
            For Each stencilMaster In VeltaLiaStencilMasterList.GetStencilMasterList
                CreateToolBoxItem(stencilMaster)
            Next

            'Set the transparent color for the toolbox
            tvTools.ImageList.TransparentColor = Color.White

        End Sub
#End Region

#Region "   Methods"

        Protected Sub CreateToolBoxItem(ByVal stencilMaster As VeltaLiaStencilMaster)

            If stencilMaster.ShowInToolbox Then

                Dim bolAccelerate As Boolean = False

                Dim itmToolboxItem As New SwToolboxItem
                itmToolboxItem.Text = stencilMaster.DisplayName

                'Use the default image if our node specific image is nowhere to be found
                If Not tvToolbox.ImageList.Images.ContainsKey(stencilMaster.ImageName & "_Normal") Then
                    ' This changes the master itself, so its ImageName stays "Default" afterwards,
                    ' and a "Default_Normal" image is then expected in the image list.
                    stencilMaster.ImageName = "Default"
                End If
                ' The transparent variant is built once per image name: two masters both using
                ' "Default" share one "Default_NormalT" entry.
                If Not tvToolbox.ImageList.Images.ContainsKey(stencilMaster.ImageName & "_NormalT") Then
                    tvToolbox.ImageList.Images.Add(stencilMaster.ImageName & "_NormalT", CreateTransparentImage(tvToolbox.ImageList.Images(stencilMaster.ImageName & "_Normal")))
                End If

                itmToolboxItem.ImageKey = stencilMaster.ImageName & "_NormalT"
                itmToolboxItem.SelectedImageKey = stencilMaster.ImageName & "_NormalT"

                itmToolboxItem.Tag = stencilMaster
                AddToolboxItem(stencilMaster.ToolboxCategory, itmToolboxItem)

            End If
        End Sub

#End Region

    End Class
End Namespace
