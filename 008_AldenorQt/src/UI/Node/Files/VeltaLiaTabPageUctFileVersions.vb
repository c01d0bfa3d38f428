' Shows a file node's version history in a list view and offers actions for each version through a
' right-click menu. LoadPageFromNode fills the list and stores each version node in its item's
' Tag. The mouse-up handler builds a menu whose item tags pass through ContextMenu_OnClick to
' view, make-current or resolve-conflict actions, each acting on the first selected item.
' Make-current and conflict resolution both end by asking the file manager to refresh its list.
' Option Strict Off lets the untyped Tag values be assigned to version nodes without casts.
Option Strict Off
Option Explicit On

Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.WbsApp
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.WinForm
Imports Aldenor.Windows.Forms

Namespace UI.Node.Files


    Public Class VeltaLiaTabPageUctFileVersions
        Inherits VeltaLiaPropertyPageUserControl


        ''' <summary>
        ''' Shadows the base property only to expose it as a file node, and reads and writes
        ''' straight through to the base, so both views share one node.
        ''' </summary>
        Public Shadows Property QtNode() As VeltaLiaFileNode
            Get
                Return MyBase.QtNode
            End Get
            Set(ByVal value As VeltaLiaFileNode)
                MyBase.QtNode = value
            End Set
        End Property
        ''' <summary>
        ''' Reads back the version node stored in the first selected item's Tag, or returns Nothing
        ''' when no item is selected.
        ''' </summary>
        Protected ReadOnly Property SelectedVersion() As VeltaLiaFileVersionNode
            Get
                If lvVersions.SelectedItems.Count > 0 Then
                    Return lvVersions.SelectedItems(0).Tag
                Else
                    Return Nothing
                End If
            End Get
        End Property
        ''' <summary>
        ''' Returns an empty string on success, or the error text from GetVersionHistory. The list
        ''' is cleared only after the history loads without error, so a failed load leaves the
        ''' previous rows in place.
        ''' </summary>
        Public Overrides Function LoadPageFromNode() As String
            Dim qtVersions As VeltaLiaFileVersionList
            Dim qtVersion As VeltaLiaFileVersionNode
            Dim qtUser As VeltaLiaUserNode
            Dim lviItem As ListViewItem
            Dim strError As String

            strError = ""
            qtVersions = Me.QtNode.GetVersionHistory(strError)
            If strError <> String.Empty Then Return strError
            Me.lvVersions.Items.Clear()
            For Each qtVersion In qtVersions
                lviItem = New ListViewItem(qtVersion.VersionNumber.ToString)
                ' The same two conflict statuses that turn the first menu entry into Resolve
                ' Conflict also draw the whole row, sub-items included, in red.
                If qtVersion.ConflictStatus.Value = VeltaLiaFileConflictStatus.DeleteConflict _
                    OrElse qtVersion.ConflictStatus.Value = VeltaLiaFileConflictStatus.ModifiedConflict Then
                    lviItem.UseItemStyleForSubItems = True
                    lviItem.ForeColor = Color.Red
                End If
                ' Columns after the version number are date, modifier and action message, in the
                ' order the sub-items are added.
                lviItem.SubItems.Add(qtVersion.VersionDate.ToString(Global.Aldenor.Types.SwDate.DateTimeFormat))
                ' A ModifiedBy of -1 is shown as FTP Service without a user lookup. Any other id
                ' that is not in the user list is shown as Unknown User.
                If qtVersion.ModifiedBy.Value = -1 Then
                    lviItem.SubItems.Add("FTP Service")
                Else
                    qtUser = VeltaLiaGlobals.Current.UserList.FindByUserId(qtVersion.ModifiedBy.Value)
                    If qtUser IsNot Nothing Then
                        lviItem.SubItems.Add(qtUser.GetDisplayName)
                    Else
                        lviItem.SubItems.Add("Unknown User")
                    End If
                End If
                lviItem.SubItems.Add(qtVersion.ActionMessage.Value)
                ' SelectedVersion and the context menu read this Tag back to find the version to
                ' act on.
                lviItem.Tag = qtVersion
                Me.lvVersions.Items.Add(lviItem)
            Next

            Return String.Empty

        End Function


        ''' <summary>
        ''' Nothing on this page is saved back, so the dirty check and the save are both left to the
        ''' base class.
        ''' </summary>
        Public Overrides Function IsPageDirty() As Boolean
            Return MyBase.IsPageDirty
        End Function
        Public Overrides Function SavePageToNode() As String

            Return MyBase.SavePageToNode

        End Function


        ''' <summary>
        ''' Downloads the version and opens the returned path with its associated program through
        ''' Process.Start. Either an error text or an empty path stops the method with a message box
        ''' before anything is launched.
        ''' </summary>
        Private Sub OpenVersion(ByVal qtVersion As VeltaLiaFileVersionNode)
            Dim strError As String
            Dim strTempFile As String
            Dim e As Exception

            strError = String.Empty
            strTempFile = String.Empty
            strTempFile = qtVersion.DownloadFile(strError)
            If strError <> String.Empty Then
                VeltaLiaMessageBox.ShowError(strError)
                Exit Sub
            ElseIf strTempFile = String.Empty Then
                VeltaLiaMessageBox.ShowError("The file was not found.")
                Exit Sub
            End If
            Try
                ' Edit version of file in its program
                SwForm.HourglassOn(Me.ParentForm)
                Diagnostics.Process.Start(strTempFile)
                SwForm.HourglassOff(Me.ParentForm)
            Catch e
                ' The hourglass is turned off on the failure path too, so the cursor does not stay
                ' busy after the error message.
                SwForm.HourglassOff(Me.ParentForm)
                VeltaLiaMessageBox.ShowError("There was an error trying to open the file '" & strTempFile & "': " & e.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Acts only when this version's number differs from the parent file's current number.
        ''' Picking the current version just shows a notice.
        ''' </summary>
        Private Sub MakeCurrent(ByVal qtVersion As VeltaLiaFileVersionNode)
            Dim strError As String
            Dim strMessage As String
            Dim drConfirm As DialogResult

            strError = String.Empty
            strMessage = String.Empty
            If qtVersion.VersionNumber.Value <> qtVersion.ParentFile.VersionNumber.Value Then
                ' If trying to make current and someone has modified working file, ask for confirmation.
                If qtVersion.ParentFile.FileHasChangedSinceLastSync Then
                    drConfirm = VeltaLiaMessageBox.ShowConfirmMessage("This will cause any modifications made to the file to be lost. Are you sure you want to continue?", _
                            MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If drConfirm = DialogResult.No Then Exit Sub
                End If

                ' MakeCurrent returns error text, and an empty string means success. The list is
                ' refreshed only after it succeeds.
                strError = qtVersion.MakeCurrent
                If strError <> String.Empty Then
                    VeltaLiaMessageBox.ShowError("Unable to make this the current version: " & strError)
                    Exit Sub
                End If

                ' FileVersion Table is cascade updated, so refresh list.
                Me.QtNode.FileManager.RefreshList()
            Else
                VeltaLiaMessageBox.ShowMessage("This is already the most recent version.")
            End If

        End Sub
        Private Sub VeltaLiaTabPageUctFileVersions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Me.lvVersions.FormatListView(View.Details, True, False)
            Me.lvVersions.FormatSetSortingArrows()
        End Sub

        Private Sub lvVersions_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvVersions.SelectedIndexChanged

        End Sub

        ''' <summary>
        ''' A new menu is built on each right-click for the item under the pointer, which is found
        ''' from client coordinates. The item's conflict status decides whether the first entry is
        ''' Resolve Conflict or Make Current, and View follows a separator.
        ''' </summary>
        Private Sub lvVersions_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvVersions.MouseUp
            Dim ctMenu As ContextMenu
            Dim lviSelected As ListViewItem
            Dim qtVersion As VeltaLiaFileVersionNode
            Dim ctLoc As Point

            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                ' GetItemAt requires client coordinates.
                lviSelected = lvVersions.GetItemAt(e.X, e.Y)
                ctMenu = New ContextMenu
                If lviSelected Is Nothing Then Exit Sub
                qtVersion = lviSelected.Tag
                If qtVersion.ConflictStatus.Value = VeltaLiaFileConflictStatus.DeleteConflict OrElse _
                    qtVersion.ConflictStatus.Value = VeltaLiaFileConflictStatus.ModifiedConflict Then
                    Call ContextMenuAddItem(ctMenu, "Resolve Conflict...")
                Else
                    Call ContextMenuAddItem(ctMenu, "Make Current")
                End If
                ctMenu.MenuItems.Add("-")
                Call ContextMenuAddItem(ctMenu, "View")
                If ctMenu.MenuItems.Count > 0 Then
                    ' The menu opens one pixel below and to the right of the pointer, in the list
                    ' view's own coordinates.
                    ctLoc = New Point(e.X + 1, e.Y + 1)
                    ctMenu.Show(lvVersions, ctLoc)
                End If

            End If

        End Sub


        ''' <summary>
        ''' Each menu item's Tag is its caption, which ContextMenu_OnClick matches exactly. Changing
        ''' a caption here means changing the matching Case as well.
        ''' </summary>
        Protected Sub ContextMenuAddItem(ByVal ctMenu As ContextMenu, ByVal strItem As String)
            Dim ctMI As MenuItem
            Dim ctHandler As EventHandler

            ctHandler = AddressOf ContextMenu_OnClick
            ctMI = New MenuItem(strItem, ctHandler)
            ctMI.Tag = strItem
            ctMenu.MenuItems.Add(ctMI)

        End Sub
        ''' <summary>
        ''' Dispatches on the clicked item's caption tag, applying the chosen action to the current
        ''' selection. A tag that matches no Case does nothing.
        ''' </summary>
        Public Overridable Sub ContextMenu_OnClick(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim ctMI As MenuItem
            Dim strTag As String
            Dim qtVersion As VeltaLiaFileVersionNode

            ctMI = DirectCast(sender, MenuItem)
            strTag = ctMI.Tag
            qtVersion = Me.SelectedVersion
            Select Case strTag
                Case "View" : OpenVersion(qtVersion)
                Case "Resolve Conflict..." : ResolveConflict(qtVersion)
                Case "Make Current" : MakeCurrent(qtVersion)
            End Select

        End Sub

        ''' <summary>
        ''' Shows the resolve dialog, seeded with the version's conflict status and message. On OK,
        ''' the ignore option only records a message. Otherwise the version is made current first,
        ''' and a failure there stops before the status is touched. Either path then writes Resolved
        ''' and the new message to this version's row.
        ''' </summary>
        Private Sub ResolveConflict(ByVal qtVersion As VeltaLiaFileVersionNode)
            Dim dlgResolveFile As VeltaLiaFormResolveFileConflicts
            Dim strError As String
            Dim strMessage As String
            Dim strSql As String
            Dim dbCommand As Data.SwDbConnection

            strError = String.Empty
            dlgResolveFile = New VeltaLiaFormResolveFileConflicts
            dlgResolveFile.Initialize(qtVersion.ConflictStatus.Value, qtVersion.ActionMessage.Value)
            If dlgResolveFile.ShowDialog = DialogResult.OK Then
                If dlgResolveFile.optIgnoreConflict.Checked Then
                    strMessage = "The conflict has been resolved.  No other changes were made."
                Else
                    ' Restore previous version to working version.
                    strError = qtVersion.MakeCurrent
                    If strError <> String.Empty Then
                        VeltaLiaMessageBox.ShowError("Unable to update file: " & strError)
                        Exit Sub
                    End If
                    strMessage = "The conflict has been resolved.  The selected previous version" _
                            & " was copied back to become the current version."
                End If

                dbCommand = Server.VeltaLiaDatabase.GetConnection()
                ' The target row is picked by the parent file's FileId and this version's number.
                ' The message text is passed through StrSqlParam before it is joined into the
                ' statement.
                strSql = "Update VeltaLiaFileVersions SET ActionMessage = " _
                        & Global.Aldenor.Types.SwString.StrSqlParam(strMessage, False) _
                        & "ConflictStatus = 'Resolved' WHERE FileId = " _
                        & qtVersion.ParentFile.FileId.Value _
                        & " AND VersionNumber = " & qtVersion.VersionNumber.Value

                dbCommand.ExecuteNonQuery(strSql, strError)
                ' A failed status update is reported, but the list is still refreshed afterwards.
                If strError <> String.Empty Then VeltaLiaMessageBox.ShowError("Unable to update file status: " & strError)
                Me.QtNode.FileManager.RefreshList()
            End If
        End Sub
    End Class
End Namespace
