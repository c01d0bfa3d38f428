' Shows a toolbox as a two-level tree, with category nodes at the root and item nodes under them.
' The manager paints category rows itself as a gradient bar with a plus or minus glyph. It toggles
' a category on a single click, highlights the item under the mouse, and starts a drag that
' carries the item's Tag. While the tree has focus, the manager registers itself as the current
' menu context and refuses every copy, cut, paste and delete. Items are added by category name,
' and the category is created on first use.
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.Drawing.Drawing2D

Imports Aldenor.Data
Imports Aldenor.Qt.UI.Application

Public Class SwToolboxManager
       Implements IVeltaLiaMenuContext
       Protected WithEvents tvToolbox As Aldenor.Qt.UI.Tree.VeltaLiaTreeView
       ''' <summary>
       ''' Opaque white, used only by CreateTransparentImage as the colour to key out.
       ''' </summary>
       Protected colorTransparent As Color
       ''' <summary>
       ''' The plus and minus glyphs are drawn at (8,3) in each category row: plus while collapsed,
       ''' minus while expanded.
       ''' </summary>
       Protected imgCatPlus As System.Drawing.Bitmap
       Protected imgCatMinus As System.Drawing.Bitmap

       ''' <summary>
       ''' OwnerDrawAll sends every node through DrawNode, and tree lines are turned off because
       ''' category bars replace them.
       ''' </summary>
       Public Sub New(ByVal tvTools As Aldenor.Qt.UI.Tree.VeltaLiaTreeView, _
                       ByVal imgPlus As System.Drawing.Bitmap, _
                       ByVal imgMinus As System.Drawing.Bitmap)

           tvToolbox = tvTools
           tvTools.DrawMode = TreeViewDrawMode.OwnerDrawAll
           tvTools.Indent = 16
           tvTools.ShowLines = False
           tvTools.ShowRootLines = False
           colorTransparent = Color.FromArgb(255, 255, 255, 255)
           tvTools.FullRowSelect = True

           imgCatMinus = imgMinus
           imgCatPlus = imgPlus
       End Sub

       ''' <summary>
       ''' A category row is composed in an off-screen bitmap the size of the node bounds and then
       ''' copied to the screen in one call. Every other node falls back to default drawing.
       ''' </summary>
       Protected Overridable Sub tvToolbox_DrawNode(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles tvToolbox.DrawNode
           If TypeOf e.Node Is SwToolboxCategory Then
               Dim imgIcon As Image = Nothing
               Dim grImage As Graphics = Nothing
               Try
                   Dim rectBar As Rectangle
                   Dim rectText As Rectangle
                   Dim fBrush As LinearGradientBrush
                   Dim fStringFormat As StringFormat

                   imgIcon = New Bitmap(e.Bounds.Width, e.Bounds.Height)
                   grImage = Graphics.FromImage(imgIcon)

                   rectBar = New Rectangle(0, 0, e.Bounds.Width, e.Bounds.Height)
                   ' The bar is inset by one pixel top and bottom, so a 20-pixel row gets a bar
                   ' from y=1 with height 18, leaving a gap between adjacent categories.
                   rectBar.Y += 1
                   rectBar.Height -= 2
                   fBrush = New Drawing2D.LinearGradientBrush(rectBar, Color.FromArgb(136, 170, 235), Color.Blue, LinearGradientMode.Vertical)
                   grImage.FillRectangle(fBrush, rectBar)
                   fBrush.Dispose()

                   fStringFormat = New StringFormat
                   fStringFormat.Alignment = StringAlignment.Near
                   fStringFormat.LineAlignment = StringAlignment.Center

                   rectText = New Rectangle(0, 0, e.Bounds.Width, e.Bounds.Height)
                   ' The text starts 20 pixels in, past the glyph at x=8, and loses 30 pixels of
                   ' width, so a 200-pixel row gives a text area from x=20 to x=190.
                   rectText.X += 20
                   rectText.Width -= 30
                   grImage.DrawString(e.Node.Text, Me.tvToolbox.Font, Brushes.White, rectText, fStringFormat)
                   fStringFormat.Dispose()

                   If e.Node.IsExpanded Then
                       grImage.DrawImageUnscaled(imgCatMinus, 8, 3)
                   Else
                       grImage.DrawImageUnscaled(imgCatPlus, 8, 3)
                   End If

                   e.Graphics.DrawImageUnscaled(imgIcon, e.Bounds)
               Catch ex As Exception
                   Dim strMsg As String

                   strMsg = ex.Message
               Finally
                   ' The graphics and bitmap are created on every paint, so they are released here
                   ' whether or not drawing succeeded.
                   If grImage IsNot Nothing Then grImage.Dispose()
                   If imgIcon IsNot Nothing Then imgIcon.Dispose()
               End Try
           Else
               e.DrawDefault = True
           End If
       End Sub

       ''' <summary>
       ''' Hovering selects the item under the pointer and clears the selection over a category.
       ''' Over empty space neither branch matches, so the selection is kept.
       ''' </summary>
       Protected Overridable Sub tvToolbox_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvToolbox.MouseMove
           Dim tnHitNode As TreeNode

           tnHitNode = tvToolbox.GetNodeAt(e.X, e.Y)
           If tnHitNode IsNot Nothing AndAlso TypeOf tnHitNode Is Aldenor.Qt.SwToolboxItem Then
               tvToolbox.SelectedNode = tnHitNode
           ElseIf TypeOf tnHitNode Is Aldenor.Qt.SwToolboxCategory Then
               tvToolbox.SelectedNode = Nothing
           End If
       End Sub

       ''' <summary>
       ''' A single click anywhere on a category row toggles it; clicks on items are ignored here.
       ''' </summary>
       Protected Overridable Sub tvToolbox_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvToolbox.MouseClick
           Dim tnHitNode As TreeNode

           tnHitNode = tvToolbox.GetNodeAt(e.X, e.Y)
           If tnHitNode IsNot Nothing AndAlso TypeOf tnHitNode Is Aldenor.Qt.SwToolboxCategory Then
               If tnHitNode.IsExpanded Then
                   tnHitNode.Collapse()
               Else
                   tnHitNode.Expand()
               End If
           End If
       End Sub

       ''' <summary>
       ''' Clears the hover highlight so no item stays selected once the pointer leaves the tree.
       ''' </summary>
       Protected Overridable Sub tvToolbox_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvToolbox.MouseLeave
           tvToolbox.SelectedNode = Nothing
       End Sub

       ''' <summary>
       ''' Only a left-button drag of an item node starts a drag. The item's Tag is stored in the
       ''' clipboard before DoDragDrop, which does not return until the drop ends.
       ''' </summary>
       Protected Overridable Sub tvToolbox_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvToolbox.ItemDrag
           If e.Button = Global.System.Windows.Forms.MouseButtons.Left Then
               If TypeOf e.Item Is SwToolboxItem Then
                   Dim tboxSelected As SwToolboxItem

                   tboxSelected = e.Item
                   VeltaLiaClipboard.CurrentObject = tboxSelected.Tag

                   tvToolbox.DoDragDrop(tboxSelected.Tag, DragDropEffects.All)
               End If
           End If
       End Sub
       ''' <summary>
       ''' The tree never accepts drops onto itself, so while over it GiveFeedback sees None and
       ''' shows the No cursor.
       ''' </summary>
       Protected Overridable Sub tvToolBox_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvToolbox.DragOver
           e.Effect = DragDropEffects.None
       End Sub

       ''' <summary>
       ''' Replaces the default drag cursors: No when the current target refuses the drop, UpArrow
       ''' otherwise.
       ''' </summary>
       Protected Overridable Sub tvToolBox_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles tvToolbox.GiveFeedback
           e.UseDefaultCursors = False
           If e.Effect = DragDropEffects.None Then
               Cursor.Current = Cursors.No
           Else
               Cursor.Current = Cursors.UpArrow
           End If
       End Sub

       ''' <summary>
       ''' Keys white out of a clone, so the caller's image is left unchanged and the returned
       ''' bitmap is a new object.
       ''' </summary>
       Protected Overridable Function CreateTransparentImage(ByVal imgIcon As System.Drawing.Image) As System.Drawing.Bitmap
           Dim bmpImage As System.Drawing.Bitmap

           bmpImage = imgIcon.Clone()
           bmpImage.MakeTransparent(colorTransparent)

           Return bmpImage
       End Function

       ''' <summary>
       ''' Appends a new root node without checking for an existing name; AddToolboxItem is what
       ''' reuses categories by name.
       ''' </summary>
       Public Overridable Function AddToolboxCategory(ByVal strCategory As String) As SwToolboxCategory
           Dim tcatCat As SwToolboxCategory

           tcatCat = New SwToolboxCategory()
           tcatCat.Text = strCategory
           tvToolbox.Nodes.Add(tcatCat)

           Return tcatCat
       End Function

       ''' <summary>
       ''' Each root node is cast to a category, so a root node of any other type raises an invalid
       ''' cast. The list is new, but it holds the same node objects as the tree.
       ''' </summary>
       Public Overridable Function GetToolboxCategories() As SwToolboxCategoryList
           Dim tcat As SwToolboxCategory
           Dim lstCat As SwToolboxCategoryList

           lstCat = New SwToolboxCategoryList
           For Each tcat In tvToolbox.Nodes
               lstCat.Add(tcat)
           Next

           Return lstCat
       End Function

       ''' <summary>
       ''' Searches the root nodes for the first one whose Text equals strCategory and creates the
       ''' category if none matches. Adding two items under "Shapes" therefore puts both under one
       ''' node.
       ''' </summary>
       Public Overridable Sub AddToolboxItem(ByVal strCategory As String, ByVal tbiItem As SwToolboxItem)
           Dim tn As TreeNode
           Dim tcatCategory As SwToolboxCategory
           tcatCategory = Nothing

           For Each tn In tvToolbox.Nodes
               If (tn.Text = strCategory) Then
                   tcatCategory = tn
                   Exit For
               End If
           Next

           If tcatCategory Is Nothing Then
               tcatCategory = AddToolboxCategory(strCategory)
           End If

           tcatCategory.Nodes.Add(tbiItem)
       End Sub

       ''' <summary>
       ''' All four Can functions return False, so the menu never enables these commands for the
       ''' toolbox.
       ''' </summary>
       Public Function CanCopy() As Boolean Implements UI.Application.IVeltaLiaMenuContext.CanCopy
           Return False
       End Function

       Public Function CanCut() As Boolean Implements UI.Application.IVeltaLiaMenuContext.CanCut
           Return False
       End Function

       Public Function CanPaste() As Boolean Implements UI.Application.IVeltaLiaMenuContext.CanPaste
           Return False
       End Function

       Public Function CanDelete() As Boolean Implements UI.Application.IVeltaLiaMenuContext.CanDelete
           Return False
       End Function

       ''' <summary>
       ''' Each Perform function changes nothing and only returns the message to show the user.
       ''' </summary>
       Public Function PerformCopy() As String Implements UI.Application.IVeltaLiaMenuContext.PerformCopy
           Return "Copy cannot be performed on the toolbox"
       End Function

       Public Function PerformCut() As String Implements UI.Application.IVeltaLiaMenuContext.PerformCut
           Return "Cut cannot be performed on the toolbox"
       End Function

       Public Function PerformPaste() As String Implements UI.Application.IVeltaLiaMenuContext.PerformPaste
           Return "Paste cannot be performed on the toolbox"
       End Function

       Public Function PerformDelete() As String Implements UI.Application.IVeltaLiaMenuContext.PerformDelete
           Return "Delete cannot be performed on the toolbox"
       End Function

       ''' <summary>
       ''' Focus makes this manager the menu context, and LostFocus below hands the context back.
       ''' </summary>
       Private Sub tvToolbox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvToolbox.GotFocus
           VeltaLiaMenuManager.MenuManager.CurrentMenuContext = Me
       End Sub

       Private Sub tvToolbox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvToolbox.LostFocus
           VeltaLiaMenuManager.MenuManager.ResetCurrentContext()
       End Sub
   End Class

   Public Class SwToolboxCategory
       Inherits TreeNode
       ''' <summary>
       ''' Casts every child node to an item, so a child of another type raises an invalid cast. The
       ''' returned list is new.
       ''' </summary>
       Public Overridable Function GetToolboxItems() As SwToolboxItemList
           Dim tbiItem As SwToolboxItem
           Dim lItems As SwToolboxItemList

           lItems = New SwToolboxItemList

           For Each tbiItem In Me.Nodes
               lItems.Add(tbiItem)
           Next

           Return lItems
       End Function
   End Class

   Public Class SwToolboxCategoryList
       Inherits List(Of SwToolboxCategory)

   End Class

   Public Class SwToolboxItem
       Inherits TreeNode
       ''' <summary>
       ''' Builds a drag image from the item's selected icon and its text on a highlight band. The
       ''' width is the node bounds plus 16, so bounds of 100x18 give a 116x18 bitmap. The node must
       ''' be in a tree that has an ImageList, and the caller owns the returned bitmap.
       ''' </summary>
       Public Overridable Function GetBaseCursor() As Bitmap
           Dim imgItem As Image
           Dim bmpCursor As Bitmap
           Dim fntFont As Font
           Dim grCursor As Graphics
           Dim sizeText As SizeF
           Dim fltImageWidth As Single
           Dim brshBack As SolidBrush
           Dim rectSource As Rectangle
           Dim fmtStringFormat As StringFormat

           rectSource = Me.Bounds

           fltImageWidth = rectSource.Width + 16
           bmpCursor = New Bitmap(CInt(fltImageWidth), rectSource.Height)
           bmpCursor.MakeTransparent(Color.Magenta)
           grCursor = Graphics.FromImage(bmpCursor)
           ' The icon is looked up by SelectedImageKey and drawn unscaled at the origin.
           imgItem = Me.TreeView.ImageList.Images.Item(Me.SelectedImageKey)
           grCursor.DrawImage(imgItem, 0, 0)

           fntFont = New Font("Microsoft Sans Serif", 8.25, FontStyle.Regular, GraphicsUnit.Point)
           sizeText = New SizeF
           sizeText = grCursor.MeasureString(Me.Text, fntFont)

           brshBack = New SolidBrush(SystemColors.Highlight)
           ' The band starts at x=19 and is two pixels wider and taller than the measured text,
           ' which is then drawn at (20,2) so it sits inside the band.
           grCursor.FillRectangle(brshBack, 19, 0, sizeText.Width + 2, sizeText.Height + 2)

           fmtStringFormat = New StringFormat
           fmtStringFormat.FormatFlags = StringFormatFlags.NoWrap
           grCursor.DrawString(Me.Text, fntFont, Brushes.White, 20, 2, fmtStringFormat)

           grCursor.Dispose()
           fmtStringFormat.Dispose()
           brshBack.Dispose()
           fntFont.Dispose()

           Return bmpCursor
       End Function

End Class

   Public Class SwToolboxItemList
       Inherits List(Of SwToolboxItem)

   End Class
