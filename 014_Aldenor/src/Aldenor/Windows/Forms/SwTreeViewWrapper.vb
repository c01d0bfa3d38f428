Namespace Aldenor.Windows.Forms


Public Class SwTreeViewWrapper

    Private mvarTreeView                    As System.Windows.Forms.TreeView
    Private mvarImageList                   As System.Windows.Forms.ImageList
    Private mvarContextMenu                 As System.Windows.Forms.ContextMenu
    Private mvarTreeNodeClassType           As Type                     ' TreeNode inheritor used with Drag-And-Drop
    Private mvarTreeNodeClassName           As String
    Private mvarFlags                       As SwTreeViewWrapperFlags
    Private mcollImageTags                  As New Collection

    Private Class ImageListItemInfo
        Public ResourceName                 As String       ' For use with LoadImageFromAssembly
        Public ImageTag                     As String
        Public ImageIndex                   As Integer
    End Class

    Private mvarClipboardTreeNode           As TreeNode
    Private mvarClipboardStatus             As SwTreeViewWrapperClipboardStatus

    Private mvarInDragDrop                  As Boolean  
    
    Public MenuItemAddNode                  As System.Windows.Forms.MenuItem
    Public MenuItemAddNodeSeparator         As System.Windows.Forms.MenuItem
    Public MenuItemCut                      As System.Windows.Forms.MenuItem
    Public MenuItemCopy                     As System.Windows.Forms.MenuItem
    Public MenuItemPaste                    As System.Windows.Forms.MenuItem
    Public MenuItemDeleteSeparator          As System.Windows.Forms.MenuItem
    Public MenuItemDelete                   As System.Windows.Forms.MenuItem
    Public MenuItemRename                   As System.Windows.Forms.MenuItem

    Public MenuItemPropertiesSeparator      As System.Windows.Forms.MenuItem
    Public MenuItemProperties               As System.Windows.Forms.MenuItem

    Public Event AfterItemSelect(ByVal sender As Object, ByVal e As SwTreeViewWrapperEventArgs)
    Public Event MenuPopup(ByVal sender As Object, ByVal e As SwTreeViewWrapperEventArgs)
    Public Event MenuAddNode(ByVal sender As Object, ByVal e As SwTreeViewWrapperAddNodeEventArgs)
    Public Event BeforeMenuCut(ByVal sender As Object, ByVal e As SwTreeViewWrapperEventArgs)
    Public Event AfterMenuCut(ByVal sender As Object, ByVal e As SwTreeViewWrapperEventArgs)
    Public Event BeforeMenuCopy(ByVal sender As Object, ByVal e As SwTreeViewWrapperEventArgs)
    Public Event AfterMenuCopy(ByVal sender As Object, ByVal e As SwTreeViewWrapperEventArgs)
    Public Event BeforeMenuPaste(ByVal sender As Object, ByVal e As SwTreeViewWrapperPasteEventArgs)
    Public Event AfterMenuPaste(ByVal sender As Object, ByVal e As SwTreeViewWrapperPasteEventArgs)
    Public Event BeforeMenuDelete(ByVal sender As Object, ByVal e As SwTreeViewWrapperDeleteEventArgs)
    Public Event AfterMenuDelete(ByVal sender As Object, ByVal e As SwTreeViewWrapperDeleteEventArgs)
    Public Event BeforeMenuRename(ByVal sender As Object, ByVal e As SwTreeViewWrapperEventArgs)
    Public Event BeforeLabelEdit(ByVal sender As Object, ByVal e As SwTreeViewWrapperLabelEditEventArgs)
    Public Event AfterLabelEdit(ByVal sender As Object, ByVal e As SwTreeViewWrapperLabelEditEventArgs)
    Public Event UpdateMoveUpDownControls(ByVal sender As Object, ByVal e As SwTreeViewWrapperEventArgs)
    Public Event UpdateClipboardControls(ByVal sender As Object, ByVal e As SwTreeViewWrapperEventArgs)
    Public Event ItemDrag(ByVal sender As Object, ByVal e As SwTreeViewWrapperDragDropEventArgs)
    Public Event DragOver(ByVal sender As Object, ByVal e As SwTreeViewWrapperDragDropEventArgs)
    Public Event DragDrop(ByVal sender As Object, ByVal e As SwTreeViewWrapperDragDropEventArgs)
    Public Event AfterCheck(ByVal sender As Object, ByVal e As SwTreeViewWrapperEventArgs)

    Private eArgsLabelEdit As SwTreeViewWrapperLabelEditEventArgs
    Private mvarDragDropEventArgs As SwTreeViewWrapperDragDropEventArgs

    Public Property TreeView() As System.Windows.Forms.TreeView
        Get
            Return mvarTreeView
        End Get
        Set(ByVal Value As System.Windows.Forms.TreeView)
            mvarTreeView = Value
        End Set
    End Property

    Public Property ImageList() As System.Windows.Forms.ImageList
        Get
            Return mvarImageList
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            mvarImageList = Value
        End Set
    End Property

    Public Property ContextMenu() As System.Windows.Forms.ContextMenu
        Get
            Return mvarContextMenu
        End Get
        Set(ByVal Value As System.Windows.Forms.ContextMenu)
            mvarContextMenu = Value
        End Set
    End Property

    Public Property Flags() As SwTreeViewWrapperFlags
        Get
            Return mvarFlags
        End Get
        Set(ByVal Value As SwTreeViewWrapperFlags)
            mvarFlags = Value
        End Set
    End Property

    Public Overridable Property TreeNodeClassType() As Type
        Get
            Return mvarTreeNodeClassType
        End Get
        Set(ByVal Value As Type)
            mvarTreeNodeClassType = Value
            ' Value must not be Nothing; the name is also the drag-and-drop data format.
            TreeNodeClassName = Value.FullName
        End Set
    End Property

    Public Overridable Property TreeNodeClassName() As String
        Get
            Return mvarTreeNodeClassName
        End Get
        Set(ByVal Value As String)
            mvarTreeNodeClassName = Value
        End Set
    End Property

    Public Property ConfirmDelete() As Boolean
        Get
            Return ((mvarFlags And SwTreeViewWrapperFlags.ConfirmDelete) > 0)
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                mvarFlags = mvarFlags Or SwTreeViewWrapperFlags.ConfirmDelete
            Else
                mvarFlags = mvarFlags And (Not SwTreeViewWrapperFlags.ConfirmDelete)
            End If
        End Set
    End Property

    Public Property InDragDrop() As Boolean
        Get
            Return mvarInDragDrop
        End Get
        Set(ByVal Value As Boolean)
            mvarInDragDrop = Value
        End Set
    End Property

    Public Sub New(ByVal tv As System.Windows.Forms.TreeView, ByVal mnuContext As System.Windows.Forms.ContextMenu, _
                            ByVal intFlags As SwTreeViewWrapperFlags, ByVal typeTreeNodeClassType As Type)
        TreeView = tv
        Flags = intFlags
        ContextMenu = mnuContext
        ' tv must not be Nothing. The image list is captured once; a list assigned to the tree
        ' later is not seen.
        ImageList = tv.ImageList

        TreeNodeClassType = typeTreeNodeClassType

        ' Menu items exist only for the actions enabled in Flags; the rest stay Nothing.
        If Not ContextMenu Is Nothing Then CreateContextMenuItems()

        AddHandler mvarTreeView.AfterLabelEdit, AddressOf Me.OnAfterLabelEdit
        AddHandler mvarTreeView.AfterSelect, AddressOf TreeView_AfterSelect
        AddHandler mvarTreeView.AfterCheck, AddressOf TreeView_AfterCheck

        ' Does nothing unless AllowDragAndDrop is in Flags.
        SetupDragAndDrop()
    End Sub

    Private Sub TreeView_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)

        ' DragOver changes SelectedNode as the pointer moves, so the selection updates are skipped
        ' until the drag ends.
        If InDragDrop Then Exit Sub

        RaiseUpdateMoveUpDownControls()
        RaiseUpdateClipboardControls()

        Dim Args As SwTreeViewWrapperEventArgs = New SwTreeViewWrapperEventArgs(e.Node)
        RaiseEvent AfterItemSelect(Me, Args)
        
    End Sub

    Public Property ClipboardTreeNode() As TreeNode
        Get
            Return mvarClipboardTreeNode
        End Get
        Set(ByVal Value As TreeNode)

            ' Unfade the icon (if faded) and set back to normal
            If Not (mvarClipboardTreeNode Is Nothing) Then
                mvarClipboardTreeNode.ImageIndex = GetUnfadedImageIndex( _
                                                                    mvarClipboardTreeNode.ImageIndex)
                mvarClipboardTreeNode.SelectedImageIndex = mvarClipboardTreeNode.ImageIndex
            End If

            mvarClipboardTreeNode = Value

            If mvarClipboardTreeNode Is Nothing Then
                ' Uses the field, not the property, so this does not call back into
                ' ClipboardTreeNode or raise UpdateClipboardControls.
                mvarClipboardStatus = SwTreeViewWrapperClipboardStatus.Empty
            End If

        End Set
    End Property

    Public Property ClipboardStatus() As SwTreeViewWrapperClipboardStatus
        Get
            Return mvarClipboardStatus
        End Get
        Set(ByVal Value As SwTreeViewWrapperClipboardStatus)
            mvarClipboardStatus = Value

            If Value = SwTreeViewWrapperClipboardStatus.Empty Then
                ClipboardTreeNode = Nothing
            End If

            RaiseUpdateClipboardControls()
        End Set
    End Property

    Public ReadOnly Property ClipboardControlsEnabled() As SwTreeViewWrapperClipboardControls
        Get
            ' When the tree does not have focus, nothing is enabled.
            If TreeView.Focused Then
                Dim intFlags As SwTreeViewWrapperClipboardControls
                If Not (TreeView.SelectedNode Is Nothing) Then

                    If ClipboardStatus <> SwTreeViewWrapperClipboardStatus.Empty Then
                        intFlags = intFlags Or SwTreeViewWrapperClipboardControls.Paste
                    End If

                    ' The root node cannot be cut or copied. Paste needs a selected node and a
                    ' non-empty clipboard.
                    If Not (TreeView.SelectedNode.Parent Is Nothing) Then
                        intFlags = intFlags Or SwTreeViewWrapperClipboardControls.Cut
                        intFlags = intFlags Or SwTreeViewWrapperClipboardControls.Copy
                    End If

                    Return intFlags
                Else
                    Return SwTreeViewWrapperClipboardControls.None
                End If
            Else
                Return SwTreeViewWrapperClipboardControls.None
            End If

        End Get

    End Property

    Private Sub RaiseUpdateClipboardControls()
        Dim Args As SwTreeViewWrapperEventArgs = New SwTreeViewWrapperEventArgs(TreeView.SelectedNode)
        RaiseEvent UpdateClipboardControls(Me, Args)
    End Sub

    Public Function LoadBitmapFromFile(ByVal strFileName As String, ByVal strImageTag As String) As Integer

        Dim intResult As Integer
        Dim strErrorString As String = String.Empty

        Dim bitmap As System.Drawing.Bitmap = Drawing.SwBitmap.LoadFromFile(strFileName, strErrorString)

        If bitmap Is Nothing Then
            intResult = 0

        Else
            ' Add image to list
            ImageList.Images.Add(bitmap)
            Dim intImageIndex As Integer = ImageList.Images.Count - 1

            intResult = intImageIndex
            Dim li As ImageListItemInfo = New ImageListItemInfo
            li.ImageTag = strImageTag
            li.ImageIndex = intImageIndex

            ' Keys must be unique; a repeated tag throws here, after the image has already been
            ' added.
            mcollImageTags.Add(li, strImageTag)

            ' Add faded image to end of list
            Dim bitmapFaded As System.Drawing.Bitmap = Drawing.SwImage.ConvertToGrayscale(bitmap, _
                                                                                          ImageList.TransparentColor, 0.5)
            ' Must directly follow its unfaded image, at index + 1, for the fade helpers to work.
            ImageList.Images.Add(bitmapFaded)

        End If

        Return intResult

    End Function

    Public Function LoadImageFromAssembly(ByVal strResourceName As String, ByVal strImageTag As String) As Integer

        Dim intResult As Integer
        Dim strErrorString As String = String.Empty

        Dim image As System.Drawing.Image = Drawing.SwImage.LoadImageFromAssembly(strResourceName, strErrorString)

        If image Is Nothing Then
            intResult = 0

        Else
            ' Add image to list
            ImageList.Images.Add(image)
            Dim intImageIndex As Integer = ImageList.Images.Count - 1

            intResult = intImageIndex
            Dim li As ImageListItemInfo = New ImageListItemInfo
            li.ResourceName = strResourceName
            li.ImageTag = strImageTag
            li.ImageIndex = intImageIndex

            mcollImageTags.Add(li, strImageTag)

            ' Add faded image to end of list
            Dim bitmapFaded As System.Drawing.Bitmap = Drawing.SwImage.ConvertToGrayscale(CType(image, System.Drawing.Bitmap), _
                                                                                          ImageList.TransparentColor, 0.5)
            ImageList.Images.Add(bitmapFaded)

        End If

        Return intResult

    End Function


    Public Function GetImageIndexByTag(ByVal strImageTag As String) As Integer
        Try
            Return DirectCast(mcollImageTags.Item(strImageTag), ImageListItemInfo).ImageIndex
        Catch ex As Exception
            ' -1 when no image was loaded under this tag.
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Linear scan of the loaded images. String.Empty means no match, which the fade helpers take
    ''' as a faded index, so a tag must not be empty.
    ''' </summary>
    Private Function GetImageTagByIndex(ByVal intImageIndex As Integer) As String
        For Each li As ImageListItemInfo In mcollImageTags

            If li.ImageIndex = intImageIndex Then
                Return li.ImageTag
            End If
        Next

        Return String.Empty

    End Function


    ''' <summary>
    ''' Loaded images come in pairs: an image at n and its faded copy at n + 1. Any index without a
    ''' tag counts as faded. Example: first image 0/1, second 2/3; GetUnfadedImageIndex(3) = 2.
    ''' </summary>
    Public Function GetUnfadedImageIndex(ByVal intImageIndex As Integer) As Integer
        ' If this index is unfaded return it unchanged.
        ' Else it is a faded index so return the one before it

        Dim strImageTag As String = GetImageTagByIndex(intImageIndex)

        If strImageTag = String.Empty Then
            ' Image is faded (Return the unfaded image before it)
            Return (intImageIndex - 1)
        Else
            Return intImageIndex
        End If

    End Function

    ''' <summary>
    ''' Example: with images at 0 and 2, GetFadedImageIndex(2) = 3 and GetFadedImageIndex(3) = 3.
    ''' </summary>
    Public Function GetFadedImageIndex(ByVal intImageIndex As Integer) As Integer
        ' If this index is faded return it unchanged.
        ' Else return the faded image that follows it
        Dim strImageTag As String = GetImageTagByIndex(intImageIndex)

        If strImageTag = String.Empty Then
            ' Image is already faded
            Return intImageIndex
        Else
            Return intImageIndex + 1
        End If

    End Function

    Private Sub CreateContextMenuItems()

        Dim mnu As System.Windows.Forms.ContextMenu = ContextMenu
        If mnu Is Nothing Then Exit Sub

        If (Flags And SwTreeViewWrapperFlags.CreateMenuAddNode) > 0 Then
            MenuItemAddNode = mnu.MenuItems.Add("Add Node", New EventHandler(AddressOf Me.mnuContextAddNode_Click))
            MenuItemAddNodeSeparator = mnu.MenuItems.Add("-")
        End If

        If (Flags And SwTreeViewWrapperFlags.CreateMenuClipboard) > 0 Then
            MenuItemCut = mnu.MenuItems.Add("Cut", New EventHandler(AddressOf Me.mnuContextCut_Click))
            MenuItemCopy = mnu.MenuItems.Add("Copy", New EventHandler(AddressOf Me.mnuContextCopy_Click))
            MenuItemPaste = mnu.MenuItems.Add("Paste", New EventHandler(AddressOf Me.mnuContextPaste_Click))
        End If

        If (Flags And SwTreeViewWrapperFlags.CreateMenuDelete) > 0 OrElse _
            (Flags And SwTreeViewWrapperFlags.CreateMenuRename) > 0 Then
            MenuItemDeleteSeparator = mnu.MenuItems.Add("-")
        End If

        If (Flags And SwTreeViewWrapperFlags.CreateMenuDelete) > 0 Then
            MenuItemDelete = mnu.MenuItems.Add("Delete", New EventHandler(AddressOf Me.mnuContextDelete_Click))
        End If

        If (Flags And SwTreeViewWrapperFlags.CreateMenuRename) > 0 Then
            MenuItemRename = mnu.MenuItems.Add("Rename", New EventHandler(AddressOf Me.mnuContextRename_Click))
        End If

        AddHandler mvarTreeView.MouseDown, AddressOf OnMouseDown

    End Sub

    Private Sub OnMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If e.Button = MouseButtons.Right Then
            Dim tnAtPoint As TreeNode = TreeView.GetNodeAt(e.X, e.Y)
            ' Right-clicking over empty space clears the selection and shows no menu.
            TreeView.SelectedNode = tnAtPoint

            If Not tnAtPoint Is Nothing Then
                ' Order matters: Pre resets every item, MenuPopup lets the host hide or disable
                ' items or cancel the menu, then Post hides separators left with nothing next to
                ' them.
                OnPreContextMenuPopup(tnAtPoint)

                Dim Args As SwTreeViewWrapperEventArgs = New SwTreeViewWrapperEventArgs(tnAtPoint)
                RaiseEvent MenuPopup(Me, Args)

                If Not Args.Cancel Then
                    OnPostContextMenuPopup(tnAtPoint)
                    ContextMenu.Show(TreeView, New Point(e.X, e.Y))
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' MenuItemPaste is created only when AllowCutAndPaste is in Flags; otherwise it is skipped.
    ''' </summary>
    Private Sub OnPreContextMenuPopup(ByVal tnSelected As TreeNode)

        ' Initialiase context menu items to their default "enabled/disabled" state

        For Each mnuItem As MenuItem In ContextMenu.MenuItems
            mnuItem.Visible = True
            mnuItem.Enabled = True
        Next

        If MenuItemPaste Is Nothing Then
        ElseIf ClipboardStatus <> SwTreeViewWrapperClipboardStatus.Empty Then
            ' Clipboard contains data from our tree
            MenuItemPaste.Visible = True

        Else
            MenuItemPaste.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Reads every menu item; an item that was not created counts as hidden.
    ''' </summary>
    Private Sub OnPostContextMenuPopup(ByVal tnSelected As TreeNode)

        If MenuItemAddNodeSeparator Is Nothing Then
        ElseIf Not ItemVisible(MenuItemAddNode) Then
            MenuItemAddNodeSeparator.Visible = False

        ElseIf Not (ItemVisible(MenuItemCut) OrElse ItemVisible(MenuItemCopy) OrElse ItemVisible(MenuItemPaste)) Then
            MenuItemAddNodeSeparator.Visible = False
        End If

        If MenuItemDeleteSeparator IsNot Nothing AndAlso _
            Not (ItemVisible(MenuItemDelete) OrElse ItemVisible(MenuItemRename)) Then
            MenuItemDeleteSeparator.Visible = False
        End If

    End Sub

    Private Function ItemVisible(ByVal mnuItem As System.Windows.Forms.MenuItem) As Boolean
        Return mnuItem IsNot Nothing AndAlso mnuItem.Visible
    End Function

    Private Sub mnuContextAddNode_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tnCurrent As TreeNode = TreeView.SelectedNode
        If tnCurrent Is Nothing Then Exit Sub

        Dim Args As SwTreeViewWrapperAddNodeEventArgs = New SwTreeViewWrapperAddNodeEventArgs(tnCurrent)
        RaiseEvent MenuAddNode(Me, Args)

        ' Both a cancel and a Nothing NodeToAdd leave the tree unchanged.
        If Not Args.Cancel AndAlso Not (Args.NodeToAdd Is Nothing) Then

            tnCurrent.Nodes.Add(Args.NodeToAdd)
            tnCurrent.Expand()

        End If

    End Sub

    Private Sub mnuContextCut_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tnCurrent As TreeNode = TreeView.SelectedNode
        If tnCurrent Is Nothing Then Exit Sub

        Dim Args As SwTreeViewWrapperEventArgs = New SwTreeViewWrapperEventArgs(tnCurrent)
        RaiseEvent BeforeMenuCut(Me, Args)
        If Args.Cancel Then Exit Sub

        ClipboardCut(tnCurrent)
        RaiseEvent AfterMenuCut(Me, Args)

    End Sub


    Public Sub ClipboardCut(ByVal tn As TreeNode)

        ' The node is assigned first, which unfades any earlier cut node, and only then is it
        ' faded. The status is set last so UpdateClipboardControls sees the faded icon.
        ClipboardTreeNode = tn

        ' Fade the icon to indicate a Cut operation
        tn.ImageIndex = GetFadedImageIndex(tn.ImageIndex)
        tn.SelectedImageIndex = mvarClipboardTreeNode.ImageIndex

        'Set the clipboard status
        ClipboardStatus = SwTreeViewWrapperClipboardStatus.Cut

    End Sub

    Private Sub mnuContextCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tnCurrent As TreeNode = TreeView.SelectedNode
        If tnCurrent Is Nothing Then Exit Sub

        Dim Args As SwTreeViewWrapperEventArgs = New SwTreeViewWrapperEventArgs(tnCurrent)
        RaiseEvent BeforeMenuCopy(Me, Args)
        If Args.Cancel Then Exit Sub

        ClipboardCopy(tnCurrent)
        RaiseEvent AfterMenuCopy(Me, Args)

    End Sub

    Public Sub ClipboardCopy(ByVal tn As TreeNode)
        ' A copied node keeps its normal icon; any earlier cut node is unfaded by this assignment.
        ClipboardTreeNode = tn

        ' Set the clipboard status
        ClipboardStatus = SwTreeViewWrapperClipboardStatus.Copy
    End Sub

    Private Sub mnuContextPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tnDestination As TreeNode = TreeView.SelectedNode
        If tnDestination Is Nothing Then Exit Sub

        Dim Args As SwTreeViewWrapperPasteEventArgs = New SwTreeViewWrapperPasteEventArgs(tnDestination)
        ' -1 appends the node after the existing children; a handler may set an insert position
        ' instead.
        Args.DestinationIndex = -1
        RaiseEvent BeforeMenuPaste(Me, Args)
        If Args.Cancel Then Exit Sub

        Dim strError As String = String.Empty
        ClipboardPaste(tnDestination, strError, Args.DestinationIndex)

        If strError <> "" Then
            System.Windows.Forms.MessageBox.Show(strError, "Unable to Paste", _
                                                 System.Windows.Forms.MessageBoxButtons.OK, _
                                                 System.Windows.Forms.MessageBoxIcon.Error)
        End If

        ' Raised even when the paste failed and an error was shown.
        RaiseEvent AfterMenuPaste(Me, Args)

    End Sub

    ''' <summary>
    ''' True when the two nodes are the same as well.
    ''' </summary>
    Public Function TreeNodeIsDescendant(ByVal tnDescendant As TreeNode, ByVal tnAncestor As TreeNode) As Boolean

        While Not (tnDescendant Is Nothing)
            If tnDescendant Is tnAncestor Then Return True
            tnDescendant = tnDescendant.Parent
        End While

        Return False
    End Function
    Public Function ClipboardPaste(ByVal tnDestination As TreeNode, ByRef strError As String, _
                                        Optional ByVal intDestinationIndex As Integer = -1) As Boolean
        ' intDestinationIndex = -1 if unspecified

        ' Returns True if pasteOperation successful
        ' Or False if it cant be pasted here (strError set)


        ' Check if operation permitted
        If ClipboardStatus <> SwTreeViewWrapperClipboardStatus.Cut And _
            ClipboardStatus <> SwTreeViewWrapperClipboardStatus.Copy Then Exit Function

        ' Do paste
        Dim tnFrom As TreeNode = ClipboardTreeNode
        If tnFrom Is Nothing Then Exit Function

        ' A node counts as its own descendant, so pasting a node onto itself is refused too.
        If TreeNodeIsDescendant(tnDestination, tnFrom) Then
            If ClipboardStatus = SwTreeViewWrapperClipboardStatus.Copy Then
                strError = "Cannot Copy: "
            Else : strError = "Cannot Cut: "
            End If
            strError = strError & "The destination folder is a child of the source folder"
            Return False
        End If

        Dim tnNew As TreeNode
        If ClipboardStatus = SwTreeViewWrapperClipboardStatus.Cut Then

            ' Detach the tree node from the tree (and adjust index if necessary)

            If intDestinationIndex <> -1 AndAlso _
                tnFrom.Parent Is tnDestination Then

                If tnFrom.Index < intDestinationIndex Then
                    intDestinationIndex = intDestinationIndex - 1
                End If
            End If

            tnFrom.Remove()
            tnNew = tnFrom
            ' The moved node leaves the clipboard; this also unfades its icon and sets the status
            ' to Empty.
            ClipboardTreeNode = Nothing
        Else
            ' Clipoard contains a copy of a treenode, so clone it.
            tnNew = CType(tnFrom.Clone(), TreeNode)
        End If

        If intDestinationIndex = -1 Then
            'Paste node at bottom of destination nodes collection
            tnDestination.Nodes.Add(tnNew)
        Else
            ' insert node at index=intDestinationIndex
            tnDestination.Nodes.Insert(intDestinationIndex, tnNew)
        End If


        tnDestination.Expand()
        RaiseUpdateMoveUpDownControls()
        RaiseUpdateClipboardControls()

        Return True
    End Function

    Private Sub mnuContextDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tnCurrent As TreeNode = TreeView.SelectedNode
        If tnCurrent Is Nothing Then Exit Sub

        Dim Args As SwTreeViewWrapperDeleteEventArgs = New SwTreeViewWrapperDeleteEventArgs(tnCurrent)
        ' Handlers may replace this text. It is shown only when ConfirmDelete is on.
        Args.ConfirmationMessage = _
            "Are you sure you want to permanently delete '" & tnCurrent.Text & "' ?"

        RaiseEvent BeforeMenuDelete(Me, Args)
        If Args.Cancel Then Exit Sub

        If DeleteNode(tnCurrent, Args.ConfirmationMessage) = False Then Exit Sub

        RaiseEvent AfterMenuDelete(Me, Args)
        RaiseUpdateMoveUpDownControls()

    End Sub
    Public Function DeleteNode(tn As TreeNode, ByVal strConfirmationMessage As String) As Boolean
        ' Return True if deleted the node

        If ConfirmDelete Then

            ' An empty message falls back to the default wording.
            If strConfirmationMessage = String.Empty Then
                strConfirmationMessage = "Are you sure you want to permanently delete '" & tn.Text & "' ?"
            End If

            If MessageBox.Show(strConfirmationMessage, "Confirm Delete", MessageBoxButtons.OKCancel, _
                                MessageBoxIcon.Warning) = DialogResult.Cancel Then

                Return False
            End If
        End If

        ' Any delete empties the clipboard, whichever node is removed. A cut node is unfaded
        ' first.
        ClipboardStatus = SwTreeViewWrapperClipboardStatus.Empty
        tn.Remove()

        Return True
    End Function

    Private Sub mnuContextRename_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tnCurrent As TreeNode = TreeView.SelectedNode
        If tnCurrent Is Nothing Then Exit Sub
        RenameNode(tnCurrent)
    End Sub
    Public Sub RenameNode(tnNode As TreeNode)

        Dim Args As SwTreeViewWrapperEventArgs = New SwTreeViewWrapperEventArgs(tnNode)
        RaiseEvent BeforeMenuRename(Me, Args)
        If Args.Cancel Then Exit Sub

        ' Go into rename mode if tv.LabelEdit = True
        OnBeforeLabelEdit(Me, New NodeLabelEditEventArgs(tnNode))

        tnNode.TreeView.LabelEdit = True
        tnNode.BeginEdit()

    End Sub

    Private Sub OnBeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs)

        Dim tn As TreeNode = e.Node
        If tn Is Nothing Then Exit Sub

        ' Raise BeforeLabelEdit event
        eArgsLabelEdit = New SwTreeViewWrapperLabelEditEventArgs(tn)
        eArgsLabelEdit.OriginalLabelText = tn.Text
        eArgsLabelEdit.CurrentLabelText = tn.Text
        ' Saved before RenameNode turns LabelEdit on, so OnAfterLabelEdit can put back the
        ' caller's setting.
        eArgsLabelEdit.TreeViewLabelEdit = tn.TreeView.LabelEdit

        RaiseEvent BeforeLabelEdit(Me, eArgsLabelEdit)

        If eArgsLabelEdit.Cancel Then
            e.CancelEdit = True
        Else
            ' Set the label text before rename
            tn.Text = eArgsLabelEdit.CurrentLabelText
        End If


    End Sub

    Private Sub OnAfterLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs)

        If eArgsLabelEdit Is Nothing Then
            'Renamed from other than here (e.g. F2)
            Exit Sub
        End If

        Dim tn As TreeNode = e.Node
        If tn Is Nothing Then
        Else

            ' Restore the treeview labeldesc value (restore it to the first instance of treeview)
            tn.TreeView.LabelEdit = eArgsLabelEdit.TreeViewLabelEdit


            ' Assign new value (if changed)
            If e.Label IsNot Nothing Then
                eArgsLabelEdit.CurrentLabelText = e.Label
            End If

            ' Raise after rename event 
            RaiseEvent AfterLabelEdit(Me, eArgsLabelEdit)

            If eArgsLabelEdit.Cancel Then
                ' CancelEdit is set in both branches so the tree never applies e.Label itself; the
                ' text always comes from CurrentLabelText, which an AfterLabelEdit handler may
                ' have replaced.
                e.CancelEdit = True
            Else
                ' Set the label text after rename
                e.CancelEdit = True
                tn.Text = eArgsLabelEdit.CurrentLabelText
            End If

        End If

        ' Cleared so that a later edit started elsewhere (such as F2) is ignored by the check at
        ' the top.
        eArgsLabelEdit = Nothing

    End Sub

    Public Function MoveNodeUpEnabled() As Boolean
        Dim tnThis As TreeNode = TreeView.SelectedNode
        If tnThis Is Nothing Then Return False
        ' Moves happen only within the parent's children; a top-level node never moves.
        If tnThis.Parent Is Nothing Then Return False           ' ROOT NODE CANNOT BE MOVED
        If tnThis.Index = 0 Then Return False
        Return True
    End Function

    Public Function MoveNodeDownEnabled() As Boolean
        Dim tnThis As TreeNode = TreeView.SelectedNode
        If tnThis Is Nothing Then Return False
        If tnThis.Parent Is Nothing Then Return False           ' ROOT NODE CANNOT BE MOVED
        ' The last child cannot move further down.
        If tnThis.Index >= (tnThis.Parent.Nodes.Count - 1) Then Return False
        Return True
    End Function

    Public Sub MoveNodeUp(ByVal boolRetainFocus As Boolean)

        ' MOVE THE NODE
        If MoveNodeUpEnabled() Then

            Dim tnThis As TreeNode = TreeView.SelectedNode
            Dim Nodes As TreeNodeCollection = tnThis.Parent.Nodes
            ' The index is read before Remove, which renumbers the siblings.
            Dim intIndex As Integer = tnThis.Index

            TreeView.BeginUpdate()
            Nodes.Remove(tnThis)
            Nodes.Insert(intIndex - 1, tnThis)
            ' Reselected because removing the node cleared the selection.
            TreeView.SelectedNode = tnThis
            TreeView.EndUpdate()

        End If

        If boolRetainFocus Then
            TreeView.Focus()
        End If

        RaiseUpdateMoveUpDownControls()
    End Sub

    Public Sub MoveNodeDown(ByVal boolRetainFocus As Boolean)

        ' MOVE THE NODE
        If MoveNodeDownEnabled() Then

            Dim tnThis As TreeNode = TreeView.SelectedNode
            Dim Nodes As TreeNodeCollection = tnThis.Parent.Nodes
            Dim intIndex As Integer = tnThis.Index

            TreeView.BeginUpdate()
            Nodes.Remove(tnThis)
            Nodes.Insert(intIndex + 1, tnThis)
            TreeView.SelectedNode = tnThis
            TreeView.EndUpdate()


        End If

        If boolRetainFocus Then
            TreeView.Focus()
        End If

        RaiseUpdateMoveUpDownControls()
    End Sub

    Private Sub RaiseUpdateMoveUpDownControls()
        Dim Args As SwTreeViewWrapperEventArgs = New SwTreeViewWrapperEventArgs(TreeView.SelectedNode)
        RaiseEvent UpdateMoveUpDownControls(Me, Args)
    End Sub

    Public Sub SetupDragAndDrop()

        If (Flags And SwTreeViewWrapperFlags.AllowDragAndDrop) = 0 Then
            Exit Sub
        End If

        TreeView.AllowDrop = True

        ' -------------------------------------
        'DRAG:
        'The drag operation starts when the user presses the mouse button and starts moving the mouse. 
        'That's when the ItemDrag event is fired. Within the event handler, we get the node associated
        'with the dragged item and initiate the drag operation by calling DoDragDrop() on the control using the node as the data to drag. 
        'We also specify that we want a Move operation:
        ' -------------------------------------

        AddHandler mvarTreeView.ItemDrag, AddressOf TreeView_ItemDrag
        AddHandler mvarTreeView.DragEnter, AddressOf TreeView_DragEnter
        AddHandler mvarTreeView.DragOver, AddressOf TreeView_DragOver
        AddHandler mvarTreeView.DragDrop, AddressOf TreeView_DragDrop
        AddHandler mvarTreeView.GiveFeedback, AddressOf TreeView_GiveFeedback

    End Sub

    Private Sub TreeView_MouseUp(sender As Object, e As MouseEventArgs)
        InDragDrop = False
        RemoveHandler mvarTreeView.MouseUp, AddressOf TreeView_MouseUp
    End Sub

    Public Sub TreeView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)

        ' It is the duty of the client code to add
        ' UpdateMoveUpDownControls event handler code which
        ' disables the move up / down controls (e.g. when one or more nodes are checked).

        ' Ignore Mouse RightClick.
        ' In VB if you right click while dragging it fires an ItemDrag event.
        If e.Button = MouseButtons.Right Then Exit Sub

        ' Raise ItemDrag event
        mvarDragDropEventArgs = New SwTreeViewWrapperDragDropEventArgs(CType(e.Item, TreeNode))
        RaiseEvent ItemDrag(Me, mvarDragDropEventArgs)

        If mvarDragDropEventArgs.Cancel Then Exit Sub

        ' Not used by this library:
        'InDragDrop     = Flag to make sure ignore MenuItemCut_Click, mnuContextCopy_Click
        '                 and mnuContextCopy_Click while dragging a node.
        InDragDrop = True
        ' The flag is cleared on mouse-up or when DoDragDrop returns, even when the drop is
        ' cancelled or leaves the tree; the handler is then removed.
        AddHandler mvarTreeView.MouseUp, AddressOf TreeView_MouseUp

        ' Set the drag node and initiate the DragDrop
        mvarTreeView.DoDragDrop(e.Item, DragDropEffects.Move)
        InDragDrop = False
        RemoveHandler mvarTreeView.MouseUp, AddressOf TreeView_MouseUp

    End Sub

    Public Sub TreeView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        'Determine whether tree node data exists in the drop data. If yes,
        'set the effect to Move.

        If e.Data.GetDataPresent(TreeNodeClassName, True) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub TreeView_GiveFeedback(sender As Object, e As System.Windows.Forms.GiveFeedbackEventArgs)

        ' Relies on mvarDragDropEventArgs, which is created in TreeView_ItemDrag.
        If Not mvarDragDropEventArgs.DropOkCursor Is Nothing Then
            e.UseDefaultCursors = False

            If (e.Effect And DragDropEffects.Move) = DragDropEffects.Move Then
                Cursor.Current = mvarDragDropEventArgs.DropOkCursor
            Else
                Cursor.Current = mvarDragDropEventArgs.DropNotOkCursor
            End If
        End If

    End Sub

    Public Sub TreeView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        'The DragOver event and functionality
        'This event occurs when a dragged object is moved over the drop target.
        ' Select the drop node

        'Retrieve the client coordinates of the drop location.
        'This step is necessary because the 
        'drop coordinates are the screen coordinates.
        'Therefore, if you call the PointToClient method
        'on the TreeView, it will convert the screen coordinates
        'to the corresponding client coordinates.

        'Select the node at the mouse pointer.
        'This step not only selects the target node
        'but also scrolls the control automatically
        'if necessary.

        ' Check that there is a TreeNode being dragged
        If Not e.Data.GetDataPresent(TreeNodeClassName, True) Then Return

        Dim tvThis As System.Windows.Forms.TreeView = CType(sender, System.Windows.Forms.TreeView)

        ' Retrieve the client coordinates of the drop location
        Dim pointTreeView As Point = tvThis.PointToClient(New Point(e.X, e.Y))
        Dim tnTargetNode As TreeNode = tvThis.GetNodeAt(pointTreeView)


        ' Select the node at the mouse pointer.

        ' Node selection only occurs automatically
        ' on the MouseDown and KeyDown events.
        ' So this overides the base behaviour
        ' This step is not as obvious as it may seem. During the drag-and-drop operation,
        ' the TreeView does not automatically select nodes when the mouse pointer moves over them.
        ' For example, the TreeView control selects a node under the pointer only when
        ' the pointer clicks on that node during normal behavior, except during a drag-and-drop operation. 
        If Not tvThis.SelectedNode Is tnTargetNode Then
            tvThis.SelectedNode = tnTargetNode

            'Check whether the drop location is a descendant of the
            'dragged node.
            Dim tnDragged As TreeNode = CType(e.Data.GetData(TreeNodeClassName), TreeNode) ' dragged node
            Dim tnTest As TreeNode = tnTargetNode  ' test each node to see if it's part of the dragged node 
            ' Refuses a drop onto the dragged node itself or any of its descendants. A Nothing
            ' target (empty space) passes.
            While Not (tnTest Is Nothing)
                If Not (tnTest Is tnDragged) Then
                    tnTest = tnTest.Parent ' traverse the target node parents to see if they're the same as the dragged node.
                Else
                    e.Effect = DragDropEffects.None
                    Exit Sub
                End If
            End While

            ' Check whether the DragOver approves this move
            mvarDragDropEventArgs.Cancel = False
            mvarDragDropEventArgs.SelectedNode = tnDragged
            mvarDragDropEventArgs.TargetNode = tnTargetNode
            RaiseEvent DragOver(Me, mvarDragDropEventArgs)

            If mvarDragDropEventArgs.Cancel Then
                e.Effect = DragDropEffects.None
                Exit Sub

            Else

                ' Set the effect to Move.
                e.Effect = DragDropEffects.Move
            End If

        End If

    End Sub

    Public Sub TreeView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        ' Check that there is a TreeNode being dragged
        If Not e.Data.GetDataPresent(TreeNodeClassName, True) Then Return

        Dim tvThis As System.Windows.Forms.TreeView = CType(sender, System.Windows.Forms.TreeView)

        ' The drop node is the currently selected node
        ' (set in the DragOver event)
        Dim tnDroppedNode As TreeNode = CType(e.Data.GetData(TreeNodeClassName), TreeNode)
        ' Nothing here means the pointer was over empty space, and the node goes to the root
        ' level.
        Dim tnTargetNode As TreeNode = tvThis.SelectedNode


        ' Raise DragDrop event and quit if the server method fails 
        mvarDragDropEventArgs.Cancel = False
        mvarDragDropEventArgs.SelectedNode = tnDroppedNode
        mvarDragDropEventArgs.TargetNode = tnTargetNode
        RaiseEvent DragDrop(Me, mvarDragDropEventArgs)


        If mvarDragDropEventArgs.Cancel Then
            ' Drop is not allowed (mvarDragDropEventArgs.CancelErrorMessage is set)
            InDragDrop = False

            Exit Sub

        Else
            ' Remove the drop node from its current location.
            tnDroppedNode.Remove()

            ' If the drop target is Nothing, add the dropped node to
            ' the root level. Otherwise add it as a child of the (course) target node. 
            If tnTargetNode Is Nothing Then
                tvThis.Nodes.Add(tnDroppedNode)
            Else
                tnTargetNode.Nodes.Add(tnDroppedNode)
            End If

            ' Confirm that the node was moved by showing it as selected.
            tnDroppedNode.EnsureVisible()
            ' Cleared before selecting so AfterSelect runs and the host controls update for the
            ' dropped node.
            InDragDrop = False
            tvThis.SelectedNode = tnDroppedNode

        End If

    End Sub

    Private Sub TreeView_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)

        ' Unknown means Checked was set by code. That includes the cascade's own assignments
        ' below, so they neither cascade again nor raise AfterCheck.
        If e.Action = TreeViewAction.Unknown Then Exit Sub

        If (Flags And SwTreeViewWrapperFlags.CascadeCheckboxSelections) > 0 Then
            mvarTreeView.BeginUpdate()          ' Stop flicker (?)
            CascadeCheckboxValueUp(e.Node)
            CascadeCheckboxValueDown(e.Node)
            e.Node.EnsureVisible()
            mvarTreeView.EndUpdate()
        End If

        ' Raise AfterCheck event
        Dim Args As SwTreeViewWrapperEventArgs = New SwTreeViewWrapperEventArgs(e.Node)
        RaiseEvent AfterCheck(Me, Args)

    End Sub

    ''' <summary>
    ''' Every descendant takes this node's value, whether it is checked or unchecked.
    ''' </summary>
    Private Sub CascadeCheckboxValueDown(ByVal tnNode As TreeNode)
        For Each tnChild As TreeNode In tnNode.Nodes
            tnChild.Checked = tnNode.Checked
            CascadeCheckboxValueDown(tnChild)           ' tnChild has all the same checkbox value as parent
        Next
    End Sub

    ''' <summary>
    ''' Unchecking a node unchecks every checked ancestor up the chain. Checking a node never checks
    ''' its parent.
    ''' </summary>
    Private Sub CascadeCheckboxValueUp(ByVal tnNode As TreeNode)

        If tnNode Is Nothing Then Exit Sub
        If tnNode.Checked Then Exit Sub

        If Not (tnNode.Parent Is Nothing) Then
            If tnNode.Parent.Checked = True Then
                tnNode.Parent.Checked = False
                CascadeCheckboxValueUp(tnNode.Parent)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Counts this node if checked, plus every checked node below it. tnNode must not be Nothing.
    ''' </summary>
    Public Function CheckedNodeCount(ByVal tnNode As TreeNode) As Integer
        ' Returns the number of checked nodes in the TreeNode collection 
        ' (counting subnodes cascaded down)
        Dim intCount As Integer = 0

        If tnNode.Checked Then intCount = 1

        For Each tnChildNode As TreeNode In tnNode.Nodes
            intCount = intCount + CheckedNodeCount(tnChildNode)
        Next

        Return intCount

    End Function

    ''' <summary>
    ''' Stops at the first checked node found, in depth-first order.
    ''' </summary>
    Public Function AnyCheckedNodes(ByVal tnNode As TreeNode) As Boolean
        If tnNode.Checked Then Return True

        For Each tnChildNode As TreeNode In tnNode.Nodes
            If AnyCheckedNodes(tnChildNode) Then Return True
        Next

        Return False

    End Function

End Class

End Namespace
