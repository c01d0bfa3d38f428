' Handles the server-project list of the open-project form. It builds the right-click menu for the
' selected server project, sets the open buttons, and runs the actions those menu items and
' buttons call. Most actions read the selection through SelectedServerProject and call a project
' or project-manager method that reports failure as a non-empty error string. They show that
' string in a message box and then reload the list with LoadServerProjectsListView(True). Opening
' goes through OpenServerProject, which picks offline or connected mode and checks in, checks out
' or downloads as requested. It then loads the studio, writes a recent shortcut and starts
' auto-save.
Option Explicit On
Option Strict On
Option Compare Binary

Imports Aldenor
Imports Aldenor.Types
Imports Aldenor.Types.Dx
Imports Aldenor.Data
Imports Aldenor.Server.Database
Imports Aldenor.Node
Imports Aldenor.Server.Node
Imports Aldenor.Windows.Forms
Imports Aldenor.IO
Imports Aldenor.Types.Graph
Imports Aldenor.Data.IO
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node
Imports Aldenor.Types.Server
Imports Aldenor.Qt.Server
Imports Aldenor.Qt
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.UI.Application

Partial Public Class frmOpenProjectList
    Inherits System.Windows.Forms.Form

#Region " Server Projects "
    ''' <summary>
    ''' Rebuilds the shared context menu from scratch on each call, so every item reflects the
    ''' current selection, network state and user roles at that moment. Items are grouped by
    ''' separators added after each section, and a section that adds nothing leaves two separators
    ''' side by side for the final pass to handle. With no selection the list view gets no menu at
    ''' all.
    ''' </summary>
    Private Sub CreateServerProjectContextMenu()
        Dim blnProjectSelected As Boolean = SelectedServerProject IsNot Nothing
        ' Network availability is only queried when a project is selected; with no selection the
        ' short-circuit leaves this False.
        Dim blnNetworkAvailable As Boolean = blnProjectSelected _
                AndAlso VeltaLiaGlobals.Current.NetworkAvailable(False)

        If Not blnProjectSelected Then
            lvServerProjects.ContextMenuStrip = Nothing
            Exit Sub
        End If

        ' The lambdas below capture this local, so their clicks act on the project selected when
        ' the menu was built rather than re-reading SelectedServerProject.
        Dim qtProject As VeltaLiaProject = SelectedServerProject
        With mnuServerProjectContext
            ' Clearing first keeps items from a previous selection from piling up on the reused
            ' menu strip.
            .Items.Clear()
            '------------------------------------------------------------------------------------------
            .Items.Add("Open Project", Nothing, AddressOf OpenServerProject)
            '------------------------------------------------------------------------------------------
            If qtProject.ParentProjects.Count > 0 Then
                Dim mnuParent As New ToolStripMenuItem("Open Parent Project")

                ' One submenu entry per parent project; the project itself is kept in Tag so the
                ' single shared click handler can tell which parent was chosen.
                For Each pProject As VeltaLiaProject In qtProject.ParentProjects
                    Dim newMenuItem As New ToolStripMenuItem(pProject.ProjectName)
                    ' The image is looked up by key in the menu strip's ImageList, so that
                    ' ImageList must be assigned before this menu is built.
                    newMenuItem.Image = .ImageList.Images(pProject.DisplayImageName)
                    newMenuItem.Tag = pProject
                    AddHandler newMenuItem.Click, AddressOf mnuServerProjectContext_OpenParentProject
                    mnuParent.DropDownItems.Add(newMenuItem)
                Next

                .Items.Add(mnuParent)
            End If

            ' Both shortcut items act on SelectedServerProject at click time, unlike the lambda
            ' items further down.
            .Items.Add("Create Studio Shortcut...", Nothing, AddressOf mnuServerProjectContext_CreateShortcut)
            .Items.Add("Add to Favorites", Nothing, AddressOf mnuServerProjectContext_AddToFavorites)
            AddToolBarSeparator(.Items)
            '------------------------------------------------------------------------------------------
            ' Do only if the project is synced with the server
            If blnNetworkAvailable AndAlso qtProject.ProjectLocale = VeltaLiaProjectLocale.syncLocalAndNetwork Then
                .Items.Add("Upload Changes", Nothing, AddressOf UploadChanges)
            End If

            If blnNetworkAvailable Then
                .Items.Add("Download All Files", Nothing, AddressOf DownloadAllFiles)
            End If
            AddToolBarSeparator(.Items)
            '------------------------------------------------------------------------------------------
            If qtProject.CheckoutStatus = VeltaLiaProjectCheckoutStatus.CheckedOutByCurrentUser Then
                .Items.Add("Check In Project", Nothing, AddressOf CheckinProject)
            End If

            If qtProject.CheckoutStatus = VeltaLiaProjectCheckoutStatus.NotCheckedOut Then
                .Items.Add("Check Out Project", Nothing, AddressOf CheckoutProject)
            End If

            If qtProject.CheckoutStatus = VeltaLiaProjectCheckoutStatus.CheckedOutByCurrentUser _
                    OrElse qtProject.CheckoutStatus = VeltaLiaProjectCheckoutStatus.CheckedOutByOtherUser Then
                ' If the project was checked out by you or if your an admin.
                If Not (Not VeltaLiaGlobals.Current.CurrentUser.IsAccountManager.Value _
                        AndAlso Not VeltaLiaGlobals.Current.CurrentUser.IsITAdmin.Value) _
                        OrElse qtProject.CheckoutUserId = VeltaLiaGlobals.Current.CurrentUser.UserId.Value Then
                    .Items.Add("Undo Checkout", Nothing, AddressOf UndoCheckout)
                End If
            End If
            AddToolBarSeparator(.Items)
            '------------------------------------------------------------------------------------------
            If qtProject.TotalLocalFileSize(False, False, String.Empty) > 1 _
                    AndAlso qtProject.CheckoutStatus <> VeltaLiaProjectCheckoutStatus.CheckedOutByCurrentUser Then
                .Items.Add("Clean Up Local Files", Nothing, AddressOf CleanupLocalFiles)
            End If
            AddToolBarSeparator(.Items)
            '------------------------------------------------------------------------------------------
            .Items.Add("Duplicate Project...", Nothing, AddressOf DuplicateServerProject)

            ' A lambda passes the captured project straight to the handler instead of looking up
            ' the selection when clicked.
            .Items.Add("View Previous Project Versions...", Nothing,
                       (Sub(sender As Object, e As EventArgs)
                            mnuViewPreviousProjectVersions(qtProject)
                        End Sub))
            AddToolBarSeparator(.Items)
            '------------------------------------------------------------------------------------------
            Dim mnuAdmin As New ToolStripMenuItem("Admin")

            ' Editing permissions is limited to account managers while the network is available.
            If VeltaLiaGlobals.Current.NetworkAvailable(False) AndAlso VeltaLiaGlobals.Current.CurrentUser.IsAccountManager.Value Then
                mnuAdmin.DropDownItems.Add("Edit Project's Permissions...", Nothing, AddressOf mnuEditProjectPermissions)
            End If

            ' Group associations can be edited by account managers or by users holding the
            ' EditGroupProjectAssociation permission on this project, and only while online.
            If VeltaLiaGlobals.Current.NetworkAvailable(False) _
                    AndAlso (VeltaLiaGlobals.Current.CurrentUser.IsAccountManager.Value _
                        OrElse VeltaLiaProjectPermissions.HasProjectPermission(
                            VeltaLiaGlobals.Current.CurrentUser, qtProject, VeltaLiaProjectPermissionAction.EditGroupProjectAssociation)) Then
                mnuAdmin.DropDownItems.Add("Edit Project's Group Associations...", Nothing, AddressOf mnuEditProjectGroupAssociations)

                ' Add Make this project a new project template or Unmark this project as a new project template.
                If EnableNewProjectTemplates Then

                    ' Both template items call the same method, which flips IsNewProjectTemplate,
                    ' so only the label is chosen here from the current flag.
                    If Not qtProject.IsNewProjectTemplate Then
                        mnuAdmin.DropDownItems.Add("Make Project a New Project Template",
                                                   (Sub(sender As Object, e As EventArgs)
                                                        mnuMakeProjectNewProjectTemplate(qtProject)
                                                    End Sub))
                    Else
                        mnuAdmin.DropDownItems.Add("Unmark Project as New Project Template",
                                                   (Sub(sender As Object, e As EventArgs)
                                                        mnuMakeProjectNewProjectTemplate(qtProject)
                                                    End Sub))
                    End If

                End If

                AddToolBarSeparator(mnuAdmin.DropDownItems)
            End If

            ' Deletion is offered whenever the network is available; no role is checked at this
            ' point.
            If VeltaLiaGlobals.Current.NetworkAvailable(False) _
                    Then mnuAdmin.DropDownItems.Add("Delete Server Project", Nothing, AddressOf DeleteServerProject)

            ' The upload-check toggle is shown only on an SE branch, only to account managers, and
            ' only for projects synced both locally and with the network.
            Dim blnSeBranch As Boolean = (VeltaLiaGlobals.Current.IsSeBranch AndAlso VeltaLiaGlobals.Current.CurrentUser.IsAccountManager.Value AndAlso
                qtProject.ProjectLocale = VeltaLiaProjectLocale.syncLocalAndNetwork)
            If blnSeBranch Then
                AddToolBarSeparator(mnuAdmin.DropDownItems)
                Dim itmUploadCheck As ToolStripItem
                ' The label names the action a click will take. If the ini setting currently
                ' disables the upload check, the item offers to restore it; otherwise it offers to
                ' disable it. The project travels in Tag to ChangeProjectUploadCheck.
                If qtProject.IniFile.ReadBoolean("Settings", "DoNotCheckIfProjectUploadRequired", False) Then
                    itmUploadCheck = mnuAdmin.DropDownItems.Add("Ensure Project Upload Check", Nothing, AddressOf ChangeProjectUploadCheck)
                Else
                    itmUploadCheck = mnuAdmin.DropDownItems.Add("Prevent Project Upload Check", Nothing, AddressOf ChangeProjectUploadCheck)
                End If
                itmUploadCheck.Tag = qtProject
            End If
            '------------------------------------------------------------------------------------------
            If mnuAdmin.DropDownItems.Count > 0 Then
                RemoveDanglingSeperators(mnuAdmin.DropDownItems)
                .Items.Add(mnuAdmin)
            End If
            '------------------------------------------------------------------------------------------
            ' Removes any seperators used for grouping if they are next to one again.
            RemoveDanglingSeperators(.Items)

            If .Items.Count > 0 Then
                lvServerProjects.ContextMenuStrip = mnuServerProjectContext
            Else
                lvServerProjects.ContextMenuStrip = Nothing
            End If

        End With

    End Sub

    ''' <summary>
    ''' Enable or disable project server buttons based on if a project is selected and has a parent.
    ''' </summary>
    Private Sub SetEnabledServerButtons()
        btnOpenNetworkProject.Enabled = SelectedServerProject IsNot Nothing

        btnOpenParentProject.Enabled = SelectedServerProject IsNot Nothing _
            AndAlso SelectedServerProject.ParentProjects IsNot Nothing _
            AndAlso SelectedServerProject.ParentProjects.Count > 0

    End Sub

    ''' <summary>
    ''' Uses the tag property of the menu option to open the project and its parent projects.
    ''' </summary>
    Private Sub mnuServerProjectContext_OpenParentProject(sender As Object, e As EventArgs)
        ' Every parent entry shares this handler, so the sender's Tag, set when the menu was
        ' built, identifies the parent. The default checkout argument means the open-options
        ' dialog will be shown.
        Dim mnuOption As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim qtProject As VeltaLiaProject = CType(mnuOption.Tag, VeltaLiaProject)
        OpenServerProject(qtProject)
    End Sub

    ''' <summary>
    ''' Custom maps to no fixed folder in SaveProjectShortcutToFolder, which makes it ask the user
    ''' where to save.
    ''' </summary>
    Private Sub mnuServerProjectContext_CreateShortcut(sender As Object, e As EventArgs)
        SaveProjectShortcutToFolder(SelectedServerProject, ShortcutFolder.Custom)
    End Sub

    Private Sub mnuServerProjectContext_AddToFavorites(sender As Object, e As EventArgs)
        SaveProjectShortcutToFolder(SelectedServerProject, ShortcutFolder.Favorites)
    End Sub

    ''' <summary>
    ''' Saves a shortcut for the given qtProject into the specified folder.
    ''' </summary>
    ''' <param name="qtProject">The VeltaLiaProject to save a shortcut for.</param>
    ''' <param name="intFolder">
    ''' The <see cref="ShortcutFolder"/> to save the the qtProject to. 
    ''' If the intFolder is <see cref="ShortcutFolder.Custom"/> then a 
    ''' dialog shows up and asks the user where to save it.
    ''' </param>
    Public Shared Sub SaveProjectShortcutToFolder(qtProject As VeltaLiaProject,
                                                  intFolder As ShortcutFolder)
        ' Save errors are collected here and shown once at the Cleanup label. The early exits for
        ' a missing project, an undefined checkout choice or a cancelled save dialog show no
        ' message.
        Dim strError As String = String.Empty
        If qtProject Is Nothing Then Exit Sub

        ' Get project shortcuts directory.
        Dim strFolder As String = String.Empty
        ' Only Recent and Favorites map to a fixed folder under the application data path. Any
        ' other value, such as Custom, leaves strFolder empty, which later selects the save
        ' dialog.
        Select Case intFolder
            Case ShortcutFolder.Recent
                strFolder = VeltaLiaGlobals.Current.AppDataPath(True) & "Studio Shortcuts\Recent\"
            Case ShortcutFolder.Favorites
                strFolder = VeltaLiaGlobals.Current.AppDataPath(True) & "Studio Shortcuts\Favorites\"
        End Select

        ' Build open command.
        Dim qtOpenCmd As New VeltaLiaLaunchCommands
        ' The shortcut records the account number and name along with the project id and name.
        qtOpenCmd.AccountNumber = VeltaLiaGlobals.Current.CurrentCustomerAccountNumber
        qtOpenCmd.AccountName = VeltaLiaGlobals.Current.RemoteCustomerName
        qtOpenCmd.ProjectId = qtProject.ProjectID
        qtOpenCmd.ProjectName = qtProject.ProjectName

        ' Local-only projects carry no checkout choice. Recent shortcuts store AskUser so the
        ' choice is made at launch. Other shortcuts ask now through GetCheckoutValue, and an
        ' Undefined result is treated as a cancel, so nothing is saved.
        If qtProject.ProjectLocale <> VeltaLiaProjectLocale.syncLocalOnly Then
            If intFolder = ShortcutFolder.Recent Then
                qtOpenCmd.Checkout = VeltaLiaLaunchCommands.CheckoutEnum.AskUser
            Else
                qtOpenCmd.GetCheckoutValue()
                If qtOpenCmd.Checkout = VeltaLiaLaunchCommands.CheckoutEnum.Undefined Then
                    Exit Sub
                End If
            End If
        End If

        ' Get file name.
        Dim strFilename As String = SwFile.FileSpecCleanFileName(qtProject.ProjectName & " Shortcut.stcmd", "_", Nothing)
        If strFolder = String.Empty Then
            strFilename = SwFile.GetFileSave(".", strFilename, "Save " & VeltaLiaGlobals.Current.ApplicationTitle & " Shortcut", "Studio Command Files (*.stcmd)|*.stcmd", "*.stcmd")
            If strFilename = String.Empty Then Exit Sub
        Else
            ' Fixed folders are created on demand, so the first Favorites or Recent shortcut works
            ' even when the folder does not yet exist.
            SwDirectory.DirectoryEnsureExists(strFolder)
            strFilename = SwFile.FileSpecWithTrailingSlash(strFolder) & strFilename
        End If

        ' Save the file.
        qtOpenCmd.SaveToFile(strFilename, strError)
        ' A save failure jumps straight to Cleanup, skipping the folder opening and the Favorites
        ' confirmation.
        If strError <> String.Empty Then GoTo Cleanup

        ' After a user-chosen save the containing folder is opened in Explorer. Favorites confirms
        ' with a message. Recent saves silently because it runs on every project open.
        If strFolder = String.Empty Then
            SwDirectory.OpenFolderInWindowsExplorer(SwFile.FileSpecPath(strFilename, True))
        Else
            If intFolder = ShortcutFolder.Favorites Then VeltaLiaMessageBox.ShowMessage("Project Added to Favorites List.", False, "")
        End If

Cleanup:
        If strError <> String.Empty Then VeltaLiaMessageBox.ShowError("Unable to create shortcut: " & strError, "", False, "")
    End Sub

    ''' <summary>
    ''' Writes a Recent shortcut for the project just opened, then trims the Recent folder to the 50
    ''' most recently written shortcut files. The same project name yields the same file name, so
    ''' reopening a project reuses its entry.
    ''' </summary>
    Private Sub SaveRecentProjectShortcut(qtProject As VeltaLiaProject)
        Dim strRecentDir As String = VeltaLiaGlobals.Current.AppDataPath(True) & "Studio Shortcuts\Recent\"

        SaveProjectShortcutToFolder(qtProject, ShortcutFolder.Recent)

        Dim intNum As Integer
        Dim lstFileNames As List(Of System.IO.FileInfo) = SwDirectory.DirectoryGetFileInfo(strRecentDir, "*.stcmd", False, "")

        If lstFileNames Is Nothing Then Exit Sub

        ' Multiplying the comparison by -1 sorts newest first, so indices 50 and above hold the
        ' oldest files. For example, with 53 files, indices 50, 51 and 52 (the three oldest) are
        ' deleted; with 50 or fewer the loop body never runs.
        lstFileNames.Sort(Function(p1, p2) p1.LastWriteTime.CompareTo(p2.LastWriteTime) * -1)

        ' Get a list and sort it by last saved date, then delete 
        ' everything over a certain existing file count. 
        For intNum = 50 To lstFileNames.Count - 1
            Dim fiInfo As System.IO.FileInfo = lstFileNames(intNum)
            SwFile.FileDelete(fiInfo.FullName, False, "")
        Next

    End Sub

    ''' <summary>
    ''' Event-handler form used by the Open Project menu item; it defers to the selection-based
    ''' overload.
    ''' </summary>
    Private Sub OpenServerProject(sender As Object, e As EventArgs)
        OpenServerProject()
    End Sub

    ''' <summary>
    ''' Opens the currently selected project.
    ''' </summary>
    Private Sub OpenServerProject()
        Dim qtProject As VeltaLiaProject = SelectedServerProject
        If qtProject Is Nothing Then Exit Sub

        OpenServerProject(qtProject)
    End Sub

    ''' <summary>
    ''' Opens a project in the studio. Leaving intCheckout at Undefined shows the open-options
    ''' dialog; CheckoutAlways or DoNotCheckout skip that dialog and configure it directly. Every
    ''' exit passes through Cleanup, which restores hover and the cursor and hands any collected
    ''' error text to the message box.
    ''' </summary>
    Public Sub OpenServerProject(qtProject As VeltaLiaProject,
                                 Optional intCheckout As VeltaLiaLaunchCommands.CheckoutEnum = VeltaLiaLaunchCommands.CheckoutEnum.Undefined)
        Dim strError As String = String.Empty
        ' Hover handling is suspended while dialogs and network work run and is restored at
        ' Cleanup.
        DisableHover = True

        If Not qtProject.CurrentUserHasProjectPermission(VeltaLiaProjectPermissionAction.OpenProject) Then
            strError = "You do not have permission to open this project."
            GoTo Cleanup
        End If

        ' A project already open in another studio stops here without setting any error text.
        If IsProjectOpenInOtherStudio(qtProject) Then GoTo Cleanup

        ' Without a network the request is forced to DoNotCheckout. This also bypasses the options
        ' dialog and gives the connection list only the Offline entry below.
        If Not VeltaLiaGlobals.Current.NetworkAvailable(False) Then
            intCheckout = VeltaLiaLaunchCommands.CheckoutEnum.DoNotCheckout
        End If

        Dim frmConnect As New frmOpenProjectOptions
        Select Case intCheckout
            Case VeltaLiaLaunchCommands.CheckoutEnum.CheckoutAlways,
                VeltaLiaLaunchCommands.CheckoutEnum.DoNotCheckout
                ' The options form is used without being shown. DoCheckout is True only for
                ' CheckoutAlways, and the connection list is reduced to exactly one entry, Network
                ' when online and Offline otherwise, which is then selected.
                frmConnect.DoCheckout = intCheckout = VeltaLiaLaunchCommands.CheckoutEnum.CheckoutAlways
                frmConnect.cbxConnection.Items.Clear()
                If VeltaLiaGlobals.Current.NetworkAvailable(False) Then
                    frmConnect.cbxConnection.Items.Add(New SwListBoxItem("Connected", "Network"))
                Else
                    frmConnect.cbxConnection.Items.Add(New SwListBoxItem("Disconnected", "Offline"))
                End If
                frmConnect.cbxConnection.SelectedIndex = 0
            Case Else
                frmConnect.Initialize(qtProject)
                If frmConnect.ShowDialog = DialogResult.Cancel Then GoTo Cleanup
        End Select

        SwForm.HourglassOn(Me)

        ' Offline opens rely on the locally stored graph and on permissions previously cached to
        ' encrypted XML. The connected download path below writes that cache after loading
        ' permissions from the database.
        If frmConnect.ConnectionType = "Offline" Then
            ' No need to checkin or checkout a project in offline mode. 
            qtProject.WorkConnected = False

            strError = qtProject.EnsureGraphIsLoaded()
            If String.IsNullOrEmpty(strError) = False Then
                strError = "Unable to open project: " & strError
                GoTo Cleanup
            End If
            strError = qtProject.PermissionsManager.LoadFromEncryptedXml()
            If String.IsNullOrEmpty(strError) = False Then
                strError = "Unable to open project: " & strError
                GoTo Cleanup
            End If

        Else ' Connected.

            qtProject.WorkConnected = True

            ' Upload project if to checkout.
            If frmConnect.DoCheckin Then
                strError = qtProject.CheckInProject()
                If String.IsNullOrEmpty(strError) = False Then
                    strError = "Unable to check in project: " & strError
                    GoTo Cleanup
                End If
            End If

            ' Checking out and downloading are alternatives. Without a checkout, the project data
            ' is downloaded and permissions are loaded from the database. They are then saved to
            ' encrypted XML for a later offline open.
            If frmConnect.DoCheckout Then
                strError = qtProject.CheckOutProject()
                If String.IsNullOrEmpty(strError) = False Then
                    strError = "Unable to check out project: " & strError
                    GoTo Cleanup
                End If
            Else
                strError = qtProject.DownloadSspFromServer
                If String.IsNullOrEmpty(strError) = False Then
                    strError = "Unable to download project: " & strError
                    GoTo Cleanup
                End If

                strError = qtProject.PermissionsManager.LoadFromDatabase()
                If String.IsNullOrEmpty(strError) = False Then
                    strError = "Unable to open project: " & strError
                    GoTo Cleanup
                End If

                qtProject.PermissionsManager.SaveToEncryptedXml()
            End If

            ' Store whether a server project already exists and update its project locale.
            ' This information may be used by some methods below.
            Dim blnServerProjectExists As Boolean = (qtProject.ProjectLocale = VeltaLiaProjectLocale.syncDownloadOnly)
            qtProject.ProjectLocale = VeltaLiaProjectLocale.syncLocalAndNetwork
            ' Make all project's node data indexes up to date. In case anything was updated since downloading the project.
            strError = VeltaLiaProjectManager.UpdateNodeDataIndexes(qtProject, False, True, blnServerProjectExists)
            If strError <> String.Empty Then
                strError = "Unable to update the project data indexes: " & strError
                GoTo Cleanup
            End If

            ' DateTime.MinValue is taken to mean no server date was obtained, in which case the
            ' previous LastDownloadedIndexesST is kept.
            Dim tmDate As DateTime = VeltaLiaDatabase.GetServerDate()
            If tmDate <> DateTime.MinValue Then
                qtProject.LastDownloadedIndexesST = tmDate
            End If

            ' Saves all project meta data. Everything but the actual graph information
            ' which is saved in LoadStudio with all other changed graphs.
            qtProject.SaveProjectIniData()
        End If

        ' Need this information to open the project.
        qtProject.GetSignatureInfo(strError)
        If String.IsNullOrEmpty(strError) = False Then
            strError = "Unable to get project signature info:" & vbCrLf & strError
        End If

        ' Only a path with no earlier failure reaches this point, so the recent-shortcut list and
        ' auto-save are touched only for projects actually loaded.
        LoadStudio(qtProject)
        SaveRecentProjectShortcut(qtProject)

        ' Start the auto save timer.
        qtProject.AutoSaveStart()

Cleanup:
        DisableHover = False
        SwForm.HourglassOff(Me, False)
        VeltaLiaMessageBox.ShowError(strError, "", False, "")
    End Sub

    ''' <summary>
    ''' When the selected project has parents, the user picks one in a selection dialog; cancelling
    ''' opens nothing. The chosen parent opens with the default checkout argument, so the options
    ''' dialog still appears.
    ''' </summary>
    Private Sub btnOpenParentProject_Click(sender As Object, e As EventArgs) Handles btnOpenParentProject.Click
        DisableHover = True
        If SelectedServerProject IsNot Nothing _
            AndAlso SelectedServerProject.ParentProjects IsNot Nothing _
            AndAlso SelectedServerProject.ParentProjects.Count > 0 Then

            Dim frmSelectProject As New VeltaLiaFormSelectShortcut
            frmSelectProject.Text = "Select Project To Open"
            frmSelectProject.Initialize(SelectedServerProject.ParentProjects)

            If frmSelectProject.ShowDialog = DialogResult.OK Then
                OpenServerProject(frmSelectProject.SelectedProject)
            End If
        End If
        DisableHover = False
    End Sub

    ''' <summary>
    ''' Download all files for the project
    ''' </summary>
    ''' <remarks>
    ''' Downloads all files for the project, replacing the current files
    ''' </remarks>
    Private Sub DownloadAllFiles(sender As Object, e As EventArgs)
        ' The action requires the OpenProject permission, the same right needed to open the
        ' project.
        Dim qtProject As VeltaLiaProject = SelectedServerProject
        If qtProject Is Nothing Then Exit Sub

        If Not qtProject.CurrentUserHasProjectPermission(VeltaLiaProjectPermissionAction.OpenProject) Then
            VeltaLiaMessageBox.ShowError("You do not have permission to perform this action.", "", False, "")
            Exit Sub
        End If

        Dim strError As String = String.Empty
        strError = VeltaLiaProjectManager.DownloadProjectDataFromServer(qtProject, False, True)

        'update local file size
        qtProject.TotalLocalFileSize(True, True, String.Empty)

        ' The local size is recalculated before this check, so it is refreshed whether or not the
        ' download reported an error. The list view is reloaded only when there was no error.
        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Error retrieving project: " & strError, "", False, "")
            Exit Sub
        End If

        ' refresh projects listview
        LoadServerProjectsListView(True)
    End Sub

    ''' <summary>
    ''' Reads the project from the first selected list item's Tag rather than SelectedServerProject.
    ''' The list is reloaded even after an upload error.
    ''' </summary>
    Private Sub UploadChanges(sender As Object, e As EventArgs)
        If lvServerProjects.SelectedItems.Count <= 0 Then Exit Sub

        Dim qtProject As VeltaLiaProject = CType(lvServerProjects.SelectedItems(0).Tag, VeltaLiaProject)
        Dim strError As String = String.Empty

        strError = VeltaLiaProjectManager.UploadChangesToServer(qtProject, True, True, False, Nothing)
        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Error uploading project: " & strError, "", False, "")
        End If

        LoadServerProjectsListView(True)

    End Sub

    ''' <summary>
    ''' Checks out the project.
    ''' </summary>
    ''' <remarks>
    ''' Checks the server to make sure no one else is checked out besides this user.  If no one
    '''  else is checked out, the server row is updated to indicate this user has the project
    '''  checked out.  This should update some type of lock variable in sw_index server.
    ''' </remarks>
    Private Sub CheckoutProject(sender As Object, e As EventArgs)
        ' After the checkout call, permissions are reloaded from the database. Each error message
        ' is shown after the hourglass is turned off, so the cursor is normal while the box is
        ' open. The list is reloaded afterwards in every case.
        If lvServerProjects.SelectedItems.Count <= 0 Then Exit Sub

        SwForm.HourglassOn(Me)

        Dim qtProject As VeltaLiaProject = SelectedServerProject
        Dim strError As String = String.Empty

        strError = qtProject.CheckOutProject()
        If strError <> String.Empty Then
            SwForm.HourglassOff(Me, False)
            VeltaLiaMessageBox.ShowError("Unable to check out project: " & strError, "", False, "")
        End If

        strError = qtProject.PermissionsManager.LoadFromDatabase()
        If strError <> String.Empty Then
            SwForm.HourglassOff(Me, False)
            VeltaLiaMessageBox.ShowError("Unable to check out project: " & strError, "", False, "")
        End If

        ' refresh projects list view
        LoadServerProjectsListView(True)

        SwForm.HourglassOff(Me, False)
    End Sub

    ''' <summary>
    ''' Checks in the project.
    ''' </summary>
    Private Sub CheckinProject(sender As Object, e As EventArgs)
        ' The hourglass is cleared before any error box appears, and the list is reloaded in every
        ' case so the checkout state shown comes from the server.
        If lvServerProjects.SelectedItems.Count <= 0 Then Exit Sub

        SwForm.HourglassOn(Me)
        Dim qtProject As VeltaLiaProject = SelectedServerProject
        Dim strError As String = String.Empty

        strError = qtProject.CheckInProject()
        If strError <> String.Empty Then
            SwForm.HourglassOff(Me, False)
            VeltaLiaMessageBox.ShowError("Error checking in project: " & strError, "Upload Error", False, "")
        End If

        ' refresh projects list view
        LoadServerProjectsListView(True)

        SwForm.HourglassOff(Me, False)
    End Sub

    ''' <summary>
    ''' Undoes the checkout of the project.
    ''' </summary>
    ''' <remarks>
    ''' cleans/removes the user/machine id associated with the checked-out project in sw_index server.
    '''  does not re-download anything.
    ''' </remarks>
    Private Sub UndoCheckout(sender As Object, e As EventArgs)
        If lvServerProjects.SelectedItems.Count <= 0 Then Exit Sub

        Dim qtProject As VeltaLiaProject = SelectedServerProject
        Dim strError As String = String.Empty
        ' The warning names whose changes will be lost: the user's own when they hold the
        ' checkout, otherwise the holder's name. strError carries the prompt text here before any
        ' error is stored in it.
        If qtProject.CheckoutUserId = VeltaLiaGlobals.Current.CurrentUser.UserId.Value Then
            strError = "This will cause any changes you have made to the Project View or the Network View to be lost."
        Else
            strError = "This will cause any changes made by '"
            strError &= qtProject.CheckoutUserName & "' to the Project View or the Network View to be lost."
        End If
        strError &= vbCrLf & vbCrLf & "Are you sure you want to continue?"

        ' Answering No leaves the checkout untouched and skips the hourglass and the reload.
        If VeltaLiaMessageBox.ShowConfirmMessage(strError, MessageBoxButtons.YesNo, MessageBoxIcon.Question, False, "") =
            DialogResult.No Then Exit Sub

        SwForm.HourglassOn(Me)
        strError = qtProject.UndoCheckout()
        If strError <> String.Empty Then
            SwForm.HourglassOff(Me, False)
            VeltaLiaMessageBox.ShowError("Unable to undo checkout: " & strError, "", False, "")
        End If

        ' refresh projects list view
        LoadServerProjectsListView(True)

        SwForm.HourglassOff(Me, False)
    End Sub

    ''' <summary>
    ''' Initializing the duplicate form is bracketed by the hourglass. Only an OK result rebuilds
    ''' the local project list, and RefreshLocal then decides whether the local or the server list
    ''' view is redrawn.
    ''' </summary>
    Private Sub DuplicateProject(qtProject As VeltaLiaProject)
        Dim strError As String = String.Empty
        DisableHover = True

        ' Get user input for the location of the new project.
        Dim frmDuplicateProject As New VeltaLiaFormDuplicateProject
        SwForm.HourglassOn(Me)
        strError = frmDuplicateProject.Initialize(qtProject)
        SwForm.HourglassOff(Me, False)

        If strError <> String.Empty Then
        ElseIf frmDuplicateProject.ShowDialog = DialogResult.OK Then
            ' Project was duplicated so reload local projects.
            ProjectsInLocalFolderList = VeltaLiaProjectList.GetLocalProjectList()

            If frmDuplicateProject.RefreshLocal Then
                LoadLocalProjetsListView()
            Else
                LoadServerProjectsListView(True)
            End If
        End If
        DisableHover = False
        VeltaLiaMessageBox.ShowError(strError, "", False, "")
    End Sub

    Private Sub DuplicateServerProject(sender As Object, e As EventArgs)
        DuplicateProject(SelectedServerProject)
    End Sub

    Private Sub DuplicateLocalProject(sender As Object, e As EventArgs)
        DuplicateProject(SelectedLocalProject)
    End Sub

    ''' <summary>
    ''' Edit the user group permissions at a project level or a network level. 
    ''' </summary>
    ''' <remarks>
    ''' Edit the user group permissions at a project level or a network level. 
    ''' Actually opens <see cref="VeltaLiaFormPermissionsProjectLevel" /> which 
    ''' handles setting the projectgroup through <see cref="VeltaLiaFormProjectGroupFilter" />. 
    ''' </remarks>
    Private Sub mnuEditProjectPermissions(sender As Object, e As EventArgs)
        ' Hover is suspended for the duration of the modal dialog, which also takes this form's
        ' icon.
        DisableHover = True

        Dim qtProject As VeltaLiaProject = SelectedServerProject
        Dim frmForm As New VeltaLiaFormPermissionsProjectLevel
        frmForm.InitializeForProject(qtProject)
        frmForm.Icon = Icon
        frmForm.ShowDialog()

        DisableHover = False
    End Sub

    ''' <summary>
    ''' An initialization error takes precedence over the missing-group message. The dialog is shown
    ''' only when a group node is selected in the group tree. Afterwards the tree view manager
    ''' reference is cleared and the server list is reloaded.
    ''' </summary>
    Private Sub mnuEditProjectGroupAssociations(sender As Object, e As EventArgs)
        Dim strError As String = String.Empty

        Dim qtProject As VeltaLiaProject = SelectedServerProject
        Dim frmAsociation As New VeltaLiaFormAddProjectToGroups
        frmAsociation.Initialize(qtProject, ServerProjects, strError)

        If strError <> String.Empty Then
        ElseIf ProjectGroupTreeViewManager Is Nothing OrElse ProjectGroupTreeViewManager.SelectedGroupNode() Is Nothing Then
            strError = "Please select a Project Group"
        Else
            frmAsociation.ShowDialog()
            ProjectGroupTreeViewManager = Nothing
            LoadServerProjectsListView(True)
        End If

        VeltaLiaMessageBox.ShowError(strError, "", False, "")
    End Sub

    ''' <summary>
    ''' Flips the template flag by writing the negated value to the project's row. Both the Make and
    ''' the Unmark menu items call this method. For a project that is not yet a template, the value
    ''' written is True.
    ''' </summary>
    Private Sub mnuMakeProjectNewProjectTemplate(qtProject As VeltaLiaProject)
        Dim strError As String = String.Empty
        If qtProject Is Nothing Then Exit Sub

        Dim blnNewProjectTemplate As Boolean = Not qtProject.IsNewProjectTemplate
        Dim strSql As String = "UPDATE VeltaLiaProjects SET IsNewProjectTemplate = " & SwString.StrSql(blnNewProjectTemplate, False) & " WHERE ProjectId = " & qtProject.ProjectID

        Dim cnn As SwDbConnection = VeltaLiaDatabase.GetConnection()
        cnn.ExecuteNonQuery(strSql, strError)

        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to update project status: " & strError, "", False, "")
            Exit Sub
        End If

        ' The in-memory flag is set only after the update succeeded.
        qtProject.IsNewProjectTemplate = blnNewProjectTemplate

        ' The filter is read as the enum value of the item selected in the template filter combo
        ' box.
        Dim intFilter As VeltaLiaProjectList.FilterProjectTemplates = cbxFilterProjectTemplates.GetSelectedSwListBoxItemEnumValue(Of VeltaLiaProjectList.FilterProjectTemplates)()
        ' Only reload the project list if the selected filter is not All Project Templates.
        ' otherwise the project doesn't actually change so it is pointless. 
        If intFilter <> 0 Then LoadServerProjectsListView(True)
    End Sub
#End Region

End Class
