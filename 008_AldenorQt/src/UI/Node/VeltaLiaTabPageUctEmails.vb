' Shows the emails held by a graph node in a list view, with an HTML preview pane and an
' attachments panel for the clicked email. LoadPageFromNode resets the page and calls LoadEmails,
' which asks the node for its email lists, optionally recursively, and builds rows whose Tag holds
' the email node; every later action reads that Tag back. Clicking a row downloads the email if
' needed and previews it, recording it in ActiveEmail so that a later delete can clear the
' preview. Copy, cut, drag and paste go through the shared VeltaLiaClipboard state plus a Windows
' data object. The page registers itself as the current menu context on focus or selection, so
' menu commands reach its Can and Perform methods.
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Aldenor.Types

Imports Aldenor.Email
Imports Aldenor.IO
Imports Aldenor.Qt.Node.Communications
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Types.CollectionTypes
Imports Aldenor.Windows.Forms

Namespace UI.Node
Public Class VeltaLiaTabPageUctEmails
    Inherits VeltaLiaPropertyPageUserControl
    Implements IVeltaLiaMenuContext

    ''' <summary>
    ''' Decides whether LoadEmails also collects emails below this node. The chkRecursive
    ''' CheckStateChanged handler keeps it in step with the check box.
    ''' </summary>
    Private mvarRecursive As Boolean = False
    ''' <summary>
    ''' Remembers the location column's width while that column is hidden. For example, if the user
    ''' widens it to 150 and then unchecks Recursive, 150 is stored here and restored when Recursive
    ''' is checked again.
    ''' </summary>
    Private mvarLocationWidth As Integer = 100
    ''' <summary>
    ''' Holds the email last shown by ViewEmail. PerformDelete compares each deleted node to it by
    ''' reference to know when to blank the preview.
    ''' </summary>
    Private mvarActiveEmail As VeltaLiaEmailNode

    Public Property ActiveEmail() As VeltaLiaEmailNode
        Get
            Return mvarActiveEmail
        End Get
        Set(ByVal value As VeltaLiaEmailNode)

            mvarActiveEmail = value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()

        Me.lvEmails.FormatListView(View.Details, True, True)
        Me.lvEmails.FormatSetSortingArrows()

        ' The "EmailIcon" key must match the image key passed to each ListViewItem in LoadEmails.
        Me.lvEmails.SmallImageList.Images.Add("EmailIcon", My.Resources.Icons.EmailIcon)

    End Sub

    Public Overloads Property QtNode() As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode
        Get
            ' CType raises InvalidCastException if the base page holds a node of another type.
            Return CType(MyBase.QtNode, Aldenor.Qt.Node.Graph.VeltaLiaGraphNode)
        End Get
        Set(ByVal value As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode)
            MyBase.QtNode = value
        End Set
    End Property

    Private ReadOnly Property SelectedEmailNode() As VeltaLiaEmailNode
        Get
            Dim lvItem As ListViewItem = Nothing
            Dim gNode As VeltaLiaEmailNode

            ' With nothing selected, as after a Ctrl+click clears the only selection, Nothing is
            ' returned. With several selected, only the first one's node is returned.
            If Me.lvEmails.SelectedItems.Count > 0 Then lvItem = Me.lvEmails.SelectedItems(0)

            If lvItem IsNot Nothing Then
                ' LoadEmails sets each row's Tag to its email node, so this cast holds for every
                ' row in the list.
                gNode = CType(lvItem.Tag, VeltaLiaEmailNode)

                Return gNode

            Else

                Return Nothing

            End If

        End Get
    End Property

    Public Overrides Function LoadPageFromNode() As String


        ' Starts with the attachments panel collapsed until ViewEmail finds an email that has
        ' attachments.
        Me.scEmail.Panel1Collapsed = True
        ' Unchecking raises CheckStateChanged only if the box was checked. That handler then
        ' reloads non-recursively, before the LoadEmails call below runs.
        Me.chkRecursive.Checked = False
        Me.webEmail.DocumentText = ""

        ' Restores the saved column widths, with 100 as the default. HideControl writes them back.
        Aldenor.Windows.Forms.SwListView.LoadColumnWidthsFromIniFile(Me.ParentForm, Me.lvEmails, VeltaLiaGlobals.Current.IniFile, 100)

        Return LoadEmails()

    End Function

    Private Function LoadEmails() As String
        Dim key As String
        Dim dict As Dictionary(Of String, VeltaLiaEmailList)
        Dim emailList As VeltaLiaEmailList
        Dim emailPaths As List(Of String)

        ' With no node bound, the list is left as it is and no error text is returned.
        If Me.QtNode Is Nothing Then Return String.Empty

        If Not Me.mvarRecursive Then
            ' Hides the location column in non-recursive mode. In that mode every email comes from
            ' this node, so the column adds nothing.
            Me.colLocation.Width = 0
        End If

        Me.lvEmails.Items.Clear()


        dict = New Dictionary(Of String, VeltaLiaEmailList)
        ' Fills dict with one email list per key. Each key is written into its rows' third column.
        Me.QtNode.GetEmailList(Me.mvarRecursive, "", dict)

        emailPaths = New List(Of String)

        For Each key In dict.Keys

            emailList = dict(key)

            For Each emailManager As VeltaLiaEmailNode In emailList

                ' Emails marked Deleted stay in the node's lists but are never shown.
                If Not emailManager.EmailStatus.Value = VeltaLiaEmailStatus.Deleted Then

                    Dim message As SwEmailMessage = emailManager.EmailMessage

                    Dim objListViewItem As New ListViewItem(emailManager.Subject.Value, "EmailIcon")
                    objListViewItem.Name = emailManager.FileName.Value

                    ' Rows are keyed by the email's file name, so a file reached under two keys is
                    ' listed once, under whichever key the dictionary yields first.
                    If Not Me.lvEmails.Items.ContainsKey(objListViewItem.Name) Then


                        objListViewItem.SubItems.Add(emailManager.From.Value)
                        objListViewItem.SubItems.Add(key)

                        ' A Date compared with Nothing means its default value (1 January 0001),
                        ' so an unset received date shows as an empty cell.
                        If emailManager.ReceivedDate.Value <> Nothing Then
                            objListViewItem.SubItems.Add(emailManager.ReceivedDate.Value.ToShortDateString)
                        Else
                            objListViewItem.SubItems.Add("")
                        End If


                        ' The size column shows the formatted byte count with a " KB" suffix.
                        objListViewItem.SubItems.Add(SwString.StrFormatByteCountKB(emailManager.GetEmailFileSize) & " KB")

                        objListViewItem.Tag = emailManager

                        Me.lvEmails.Items.Add(objListViewItem)

                    End If

                End If

            Next

        Next

        ' Always returns an empty string, so LoadPageFromNode never reports an error from loading.
        Return String.Empty

    End Function

    Public Overrides Function SavePageToNode() As String
        ' If the box was checked, unchecking it raises the handler, which reloads the list
        ' non-recursively.
        Me.chkRecursive.Checked = False

        Return String.Empty
    End Function

    Public Overrides Function ValidatePage() As Boolean
        Return True

    End Function

    Protected Overrides Sub ClearControl()

        Me.lvEmails.Items.Clear()
        ' Resets the remembered sort column and removes the header arrow images, so a page shown
        ' again starts unsorted.
        Me.lvEmails.LastColumnClicked = -1
        Me.lvEmails.ClearHeaderImages()
        Me.webEmail.DocumentText = String.Empty
    End Sub

    Public Overrides Sub HideControl()
        ' Saves the current column widths so LoadPageFromNode can restore them the next time the
        ' page is shown.
        Aldenor.Windows.Forms.SwListView.SaveColumnWidthsToIniFile(Me.ParentForm, Me.lvEmails, VeltaLiaGlobals.Current.IniFile)

    End Sub

    ''' <summary>
    ''' A left click previews the clicked email; right clicks are handled in MouseUp.
    ''' </summary>
    Private Sub lvEmails_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvEmails.MouseClick
        If e.Button = MouseButtons.Left Then
            ViewEmail()
        End If

    End Sub

    Private Sub ViewEmail()
        Dim gNode As VeltaLiaEmailNode

        gNode = SelectedEmailNode
        ' Nothing is selected, for example after a Ctrl+click deselects the only row, so the
        ' preview is left unchanged.
        If gNode Is Nothing Then Exit Sub

        SwForm.HourglassOn(Me.ParentForm)

        Dim strEmailFileLocation As String = String.Empty

        ' Downloads the email file if needed. An empty return means success; anything else is
        ' error text.
        strEmailFileLocation = gNode.EnsureEmailExists

        If strEmailFileLocation <> String.Empty Then

            ' The wait cursor is turned off before the error box appears, so it does not stay on
            ' while the dialog waits.
            SwForm.HourglassOff(Me.ParentForm)
            VeltaLiaMessageBox.ShowError("Unable to download email: " & strEmailFileLocation)
            Exit Sub

        End If

        Me.webEmail.DocumentText = gNode.ToHtml

        Me.cbxAttachments.Items.Clear()
        Me.cbxAttachments.Text = ""
        ' The combo shows each attachment's FileName property while holding the attachment object
        ' itself.
        Me.cbxAttachments.DisplayMember = "FileName"

        If gNode.EmailMessage.Attachments.Count > 0 Then
            For Each attachment As SwEmailAttachment In gNode.EmailMessage.Attachments

                Me.cbxAttachments.Items.Add(attachment)

            Next
            ' Selecting the first attachment raises SelectedIndexChanged, which sets the
            ' attachment buttons' Enabled state.
            Me.cbxAttachments.SelectedIndex = 0
            Me.scEmail.Panel1Collapsed = False
        Else
            Me.scEmail.Panel1Collapsed = True
        End If

        ' Set only after a successful preview, so ActiveEmail always names the email in the
        ' preview pane.
        Me.ActiveEmail = gNode

        SwForm.HourglassOff(Me.ParentForm)


    End Sub

    Private Sub chkRecursive_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRecursive.CheckStateChanged

        ' Checking restores the saved location width before the reload. Unchecking saves the
        ' current width first, because LoadEmails then sets it to 0 in non-recursive mode.
        Me.mvarRecursive = Me.chkRecursive.Checked

        If Me.mvarRecursive Then
            Me.colLocation.Width = Me.mvarLocationWidth
        Else
            Me.mvarLocationWidth = Me.colLocation.Width
        End If

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        LoadEmails()
        System.Windows.Forms.Cursor.Current = Cursors.Arrow

    End Sub

    Private Sub lvEmails_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvEmails.MouseUp
        If e.Button = MouseButtons.Right Then

            Dim lvItem As ListViewItem
            Dim ctxMenu As ContextMenu

            ' A right click on a row offers item actions. A click on empty space offers only
            ' Paste, and only when the clipboard holds pasteable data.
            lvItem = Me.lvEmails.GetItemAt(e.X, e.Y)
            ctxMenu = New ContextMenu()

            If Not lvItem Is Nothing Then

                ' Open and the print commands act on one email, so they are offered only when
                ' exactly one row is selected.
                If Me.lvEmails.SelectedItems.Count = 1 Then
                    ContextMenuAddItem(ctxMenu, "Open")
                    ContextMenuAddSeperator(ctxMenu)
                End If

                ContextMenuAddItem(ctxMenu, "Cut")
                ContextMenuAddItem(ctxMenu, "Copy")
                ContextMenuAddSeperator(ctxMenu)

                If Me.lvEmails.SelectedItems.Count = 1 Then
                    ContextMenuAddItem(ctxMenu, "Print...")
                    ContextMenuAddItem(ctxMenu, "Print Preview...")
                    ContextMenuAddSeperator(ctxMenu)
                End If

                ContextMenuAddItem(ctxMenu, "Delete")

            Else

                If Me.CanPasteDataObject(Clipboard.GetDataObject) Then
                    ContextMenuAddItem(ctxMenu, "Paste")
                End If

            End If

            If ctxMenu.MenuItems.Count > 0 Then
                ' The menu is shown only if it has entries. The one-pixel offset places it just
                ' beside the pointer.
                ctxMenu.Show(Me.lvEmails, New System.Drawing.Point(e.X + 1, e.Y + 1))
            End If

        End If

    End Sub

    Protected Sub ContextMenuAddItem(ByVal ctMenu As ContextMenu, ByVal strItem As String)

        Dim mnu As MenuItem

        mnu = New MenuItem(strItem, AddressOf ContextMenu_OnClick)
        ' The Tag carries the same text as the caption. ContextMenu_OnClick dispatches on that
        ' Tag, so captions and the Case strings must match exactly.
        mnu.Tag = strItem

        ctMenu.MenuItems.Add(mnu)

    End Sub

    Protected Sub ContextMenuAddSeperator(ByVal ctMenu As ContextMenu)
        Dim mnu As MenuItem

        mnu = New MenuItem()
        ' In WinForms, a menu item whose text is "-" is drawn as a separator line.
        mnu.Text = "-"

        ctMenu.MenuItems.Add(mnu)

    End Sub

    Public Overridable Sub ContextMenu_OnClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim mnu As MenuItem
        Dim strMenuItem As String

        mnu = CType(sender, MenuItem)
        strMenuItem = CStr(mnu.Tag)

        ' An unmatched string falls through the Select with no action.
        Select Case strMenuItem

            Case "View"

                ViewEmail()

            Case "Open"

                OpenEmail()

            Case "Cut"

                PerformCut()

            Case "Copy"

                PerformCopy()

            Case "Paste"

                PerformPaste()

            Case "Print..."

                PrintEmail()

            Case "Print Preview..."

                PreviewPrintEmail()

            Case "Delete"

                PerformDelete()

        End Select

    End Sub

    Private Sub OpenEmail()
        Dim gNode As VeltaLiaEmailNode
        Dim strError As String

        gNode = SelectedEmailNode
        Try

            SwForm.HourglassOn(Me.ParentForm)

            ' Makes sure the file exists locally before the shell opens it with its associated
            ' program.
            strError = gNode.EnsureEmailExists

            If strError <> String.Empty Then
                VeltaLiaMessageBox.ShowError("Unable to download email: " & strError)
                SwForm.HourglassOff(Me.ParentForm)
                Exit Sub
            End If

            ' Any exception from starting the program is caught below and shown as a message.
            Process.Start(gNode.FullEmailPath)

            SwForm.HourglassOff(Me.ParentForm)

        Catch ex As Exception

            VeltaLiaMessageBox.ShowMessage("Error trying to view email file: " & ex.Message)

        End Try

    End Sub

    Private Sub PrintEmail()
        ' Prints whatever the preview pane holds, which is the email last shown by ViewEmail.
        Me.webEmail.ShowPrintDialog()
    End Sub

    Private Sub PreviewPrintEmail()
        Me.webEmail.ShowPrintPreviewDialog()
    End Sub

    Private Sub lvEmails_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvEmails.KeyDown
        If e.KeyCode = Keys.Delete Then
            ' Reloads after PerformDelete whether the user confirmed or cancelled the delete.
            PerformDelete()
            LoadEmails()
        End If
    End Sub

    Private Sub lvEmails_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvEmails.DragEnter
        ' Starts from None so that data CanPasteDataObject rejects shows the no-drop cursor.
        e.Effect = DragDropEffects.None
        If CanPasteDataObject(e.Data) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub lvEmails_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvEmails.DragDrop
        ' DragEnter set the effect to None for data that cannot be pasted, so such data is ignored
        ' here.
        If e.Effect <> DragDropEffects.None Then

            SwForm.HourglassOn(Me.ParentForm)
            ' A drop always adds the items as copies, whatever action is stored on the shared
            ' clipboard.
            Me.QtNode.AddItemsFromClipboardDataObject(e.Data, VeltaLiaClipboardAction.Copy)
            SwForm.HourglassOff(Me.ParentForm)
            LoadEmails()

        End If
    End Sub

    Private Sub lvEmails_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lvEmails.ItemDrag
        If e.Button = MouseButtons.Left Then

            Dim dataObj As DataObject
            Dim strError As String

            Me.lvEmails.CreateDragCursors()

            strError = String.Empty
            ' On a download failure this returns Nothing after showing the error, and no drag
            ' starts.
            dataObj = CreateFilledDataObject(strError)

            If dataObj Is Nothing Then Exit Sub

            ' Must come after CreateFilledDataObject, which sets the action to Copy. Setting it
            ' here marks items dragged from this list as a cut.
            VeltaLiaClipboard.Action = VeltaLiaClipboardAction.Cut

            Me.lvEmails.DoDragDrop(dataObj, DragDropEffects.All)

        End If
    End Sub

    Public Sub lvEmails_GiveFeedBack(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles lvEmails.GiveFeedback
        e.UseDefaultCursors = True
    End Sub

    Public Function CanCopy() As Boolean Implements Aldenor.Qt.UI.Application.IVeltaLiaMenuContext.CanCopy
        ' Copy, cut and delete are enabled whenever at least one row is selected.
        Return Me.lvEmails.SelectedItems.Count > 0

    End Function

    Public Function CanCut() As Boolean Implements Aldenor.Qt.UI.Application.IVeltaLiaMenuContext.CanCut
        Return Me.lvEmails.SelectedItems.Count > 0

    End Function

    Public Function CanPaste() As Boolean Implements Aldenor.Qt.UI.Application.IVeltaLiaMenuContext.CanPaste
        Return CanPasteDataObject(Clipboard.GetDataObject)

    End Function

    ''' <summary>
    ''' Accepts three kinds of data: Outlook messages always; file drops only when every file ends
    ''' in eml or msg; and this program's own email lists only when they come from another node. For
    ''' example, a drop of a.eml and b.txt is rejected at b.txt. An empty email list, or any other
    ''' data type, is rejected as well.
    ''' </summary>
    Protected Function CanPasteDataObject(ByVal dataObj As System.Windows.Forms.IDataObject) As Boolean
        Dim strFileDropList() As String
        Dim strExt As String
        Dim strFileName As String
        Dim emailList As VeltaLiaEmailList
        Dim dataObjType As VeltaLiaDataObjectType

        dataObjType = VeltaLiaClipboard.GetDataObjectType(dataObj)

        If dataObjType = VeltaLiaDataObjectType.OutlookMsg Then
            Return True

        ElseIf dataObjType = VeltaLiaDataObjectType.FileDrop Then

            strFileDropList = DirectCast(dataObj.GetData("FileDrop"), String())

            For Each strFileName In strFileDropList
                strExt = SwFile.FileSpecFileExt(strFileName)

                If strExt <> "eml" AndAlso strExt <> "msg" Then Return False
            Next

            Return True

        ElseIf dataObjType = VeltaLiaDataObjectType.QtEmailList Then

            emailList = DirectCast(VeltaLiaClipboard.CurrentObject, VeltaLiaEmailList)
            If emailList.Count > 0 Then
                ' Only the first email's node is checked. Pasting emails back onto the node they
                ' came from is refused.
                If emailList(0).EmailManager.QtNode.QTNID.Value = Me.QtNode.QTNID.Value Then
                    Return False
                Else
                    Return True
                End If
            End If

        End If

        Return False

    End Function

    Public Function CanDelete() As Boolean Implements Aldenor.Qt.UI.Application.IVeltaLiaMenuContext.CanDelete
        Return Me.lvEmails.SelectedItems.Count > 0
    End Function

    Public Function PerformCopy() As String Implements Aldenor.Qt.UI.Application.IVeltaLiaMenuContext.PerformCopy
        Dim dataObj As DataObject
        Dim strError As String

        strError = String.Empty
        SwForm.HourglassOn(Me.ParentForm)

        dataObj = CreateFilledDataObject(strError)

        ' CreateFilledDataObject has already turned off the wait cursor and shown the error in
        ' this case.
        If dataObj Is Nothing Then Return strError

        ' Passing False leaves the data on the clipboard only while this application is running.
        Clipboard.SetDataObject(dataObj, False)

        SwForm.HourglassOff(Me.ParentForm)

        Return String.Empty

    End Function

    ''' <summary>
    ''' Builds the clipboard payload from every selected row. Each email is downloaded first, and
    ''' the first failure stops the loop; its message is returned through the ByRef strError.
    ''' </summary>
    Private Function CreateFilledDataObject(ByRef strError As String) As DataObject
        Dim lvItem As ListViewItem
        Dim emailList As New VeltaLiaEmailList
        Dim clipParams As VeltaLiaClipboardParameters
        Dim emailPathList As New System.Collections.Specialized.StringCollection
        Dim dataObj As DataObject

        For Each lvItem In Me.lvEmails.SelectedItems
            Dim gNode As VeltaLiaEmailNode

            gNode = DirectCast(lvItem.Tag, VeltaLiaEmailNode)

            strError = gNode.EnsureEmailExists

            If strError <> String.Empty Then

                SwForm.HourglassOff(Me.ParentForm)
                VeltaLiaMessageBox.ShowError("Unable to download email: " & strError)
                Return Nothing

            End If

            emailList.Add(gNode)
            emailPathList.Add(gNode.FullEmailPath)
        Next

        ' Other pages read this shared object back when they see this program's email-list data.
        VeltaLiaClipboard.CurrentObject = emailList
        VeltaLiaClipboard.Action = VeltaLiaClipboardAction.Copy

        clipParams = VeltaLiaClipboardParameters.CreateParamsForObject(emailList, Me.QtNode.ParentProject)

        dataObj = New DataObject

        ' The data object carries a text marker, the local file paths as a standard file drop, and
        ' serialized parameters under the program's own format. Other programs can therefore
        ' receive the files too.
        dataObj.SetText("EmailList")
        dataObj.SetFileDropList(emailPathList)
        dataObj.SetData(VeltaLiaClipboard.ClipboardFormat, clipParams.ToString)

        Return dataObj

    End Function

    Public Function PerformCut() As String Implements Aldenor.Qt.UI.Application.IVeltaLiaMenuContext.PerformCut
        Dim strError As String

        strError = Me.PerformCopy()
        If strError <> String.Empty Then Return strError

        ' Cut is a copy with the shared action switched afterwards. The paste reads that action.
        VeltaLiaClipboard.Action = VeltaLiaClipboardAction.Cut

        Return String.Empty

    End Function

    Public Function PerformPaste() As String Implements Aldenor.Qt.UI.Application.IVeltaLiaMenuContext.PerformPaste
        Dim strError As String

        SwForm.HourglassOn(Me.ParentForm)

        ' The action passed here is Cut after PerformCut or a drag from this list, and Copy after
        ' PerformCopy or an attachment copy.
        strError = QtNode.AddItemsFromClipboardDataObject(Clipboard.GetDataObject, VeltaLiaClipboard.Action)

        SwForm.HourglassOff(Me.ParentForm)

        ' Reloads even when the paste returned an error, so the list matches whatever was added.
        LoadEmails()

        Return strError
    End Function

    Public Function PerformDelete() As String Implements Aldenor.Qt.UI.Application.IVeltaLiaMenuContext.PerformDelete
        Dim strError As String = String.Empty
        Dim result As DialogResult
        Dim strQuestion As String = String.Empty

        If Me.lvEmails.SelectedItems.Count = 1 Then
            ' The singular wording is used only when exactly one row is selected; any other count
            ' gets the plural.
            strQuestion = "this email?"
        Else
            strQuestion = "these emails?"
        End If

        result = VeltaLiaMessageBox.ShowConfirmMessage("Are you sure you want to delete " & strQuestion, MessageBoxButtons.OKCancel, MessageBoxIcon.Question)

        If result = DialogResult.OK Then
            For Each item As ListViewItem In Me.lvEmails.SelectedItems
                Dim gNode As VeltaLiaEmailNode
                gNode = DirectCast(item.Tag, VeltaLiaEmailNode)

                ' Clears the preview and attachments when the email being deleted is the one on
                ' show.
                If gNode Is Me.ActiveEmail Then
                    Me.webEmail.DocumentText = String.Empty
                    Me.cbxAttachments.Items.Clear()
                    Me.scEmail.Panel1Collapsed = True
                End If

                strError = gNode.Delete
                ' The first failed delete ends the loop and returns its error; the list is not
                ' reloaded on this path.
                If strError <> String.Empty Then Return strError

            Next
            LoadEmails()
        End If

        Return strError
    End Function

    Public Sub lvEmails_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvEmails.Enter
        ' Makes this page the target of the application's menu commands while the list has focus.
        VeltaLiaMenuManager.MenuManager.CurrentMenuContext = Me

    End Sub

    Public Sub lvEmails_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvEmails.Leave
        ' Releases the menu context when focus leaves the list.
        VeltaLiaMenuManager.MenuManager.ResetCurrentContext()
    End Sub

    Public Sub lvEmails_ItemSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvEmails.ItemSelectionChanged

        ' Re-registers on selection change, so menu state follows the list even when the list did
        ' not get focus through Enter.
        VeltaLiaMenuManager.MenuManager.CurrentMenuContext = Me

    End Sub

    Private Sub btnOpenAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenAttachment.Click
        Dim attachment As SwEmailAttachment
        Dim strFileSpec As String

        attachment = DirectCast(Me.cbxAttachments.SelectedItem, SwEmailAttachment)
        ' The attachment is written to a temporary file so the shell can open it with its
        ' associated program.
        strFileSpec = SaveAttachmentAsTemp(attachment)

        Try
            SwForm.HourglassOn(Me.ParentForm)
            Process.Start(strFileSpec)
            SwForm.HourglassOff(Me.ParentForm)
        Catch ex As Exception
            VeltaLiaMessageBox.ShowMessage("Unable to open attachment: " & ex.Message)
        End Try
    End Sub

    Private Function SaveAttachmentAsTemp(ByVal attachment As SwEmailAttachment) As String
        ' The returned folder is joined directly to the file name below, so it must already end
        ' with a path separator.
        Dim tempFolder As String = Me.QtNode.EmailManager.GetEmailFolder(True, True, "")
        ' GetFileName keeps only the last part of the attachment's name, so the file is always
        ' placed in the temporary folder.
        Dim strFileSpec As String = tempFolder & System.IO.Path.GetFileName(attachment.FileName)
        SwFile.BinaryFileSave(strFileSpec, attachment.FileData)
        Return strFileSpec
    End Function

    Private Sub btnSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAs.Click
        Dim attachment As SwEmailAttachment
        Dim strFileSpec As String

        attachment = DirectCast(Me.cbxAttachments.SelectedItem, SwEmailAttachment)

        ' Suggests the attachment's own name in the user's Documents folder. An empty result means
        ' the dialog was cancelled.
        strFileSpec = SwFile.GetFileSave(My.Computer.FileSystem.SpecialDirectories.MyDocuments, attachment.FileName, "Save Attachment As...", "All Files (*.*)|*.*", ".*")

        If strFileSpec <> String.Empty Then
            SwFile.BinaryFileSave(strFileSpec, attachment.FileData)
        End If
    End Sub

    Private Sub btnCopyAttachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyAttachment.Click
        Dim attachment As SwEmailAttachment = DirectCast(Me.cbxAttachments.SelectedItem, SwEmailAttachment)
        Dim strFileSpec As String = SaveAttachmentAsTemp(attachment)
        Dim fileCopyList As New Specialized.StringCollection
        fileCopyList.Add(strFileSpec)
        ' Clears the clipboard first so only the temporary file's drop list remains. The shared
        ' action is set to Copy so that a paste here adds a copy.
        Clipboard.Clear()
        Clipboard.SetFileDropList(fileCopyList)
        VeltaLiaClipboard.Action = VeltaLiaClipboardAction.Copy
    End Sub

    Private Sub cbxAttachments_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxAttachments.SelectedIndexChanged
        ' With no selected item the buttons keep their previous state. An attachment with an empty
        ' file name disables all three.
        If Not Me.cbxAttachments.SelectedItem Is Nothing Then
            Dim attachment As SwEmailAttachment
            Dim isAttachmentSelected As Boolean
            attachment = DirectCast(Me.cbxAttachments.SelectedItem, SwEmailAttachment)
            isAttachmentSelected = (attachment.FileName <> String.Empty)
            Me.btnOpenAttachment.Enabled = isAttachmentSelected
            Me.btnCopyAttachment.Enabled = isAttachmentSelected
            Me.btnSaveAs.Enabled = isAttachmentSelected
        End If
    End Sub

End Class
End Namespace
