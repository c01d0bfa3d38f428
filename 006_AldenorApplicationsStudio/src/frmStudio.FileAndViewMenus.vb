' Handles the studio form's File and View menu commands. Each server action (add to server,
' download, upload, refresh indexes, check out, check in) first closes the open project, then
' calls a routine that returns an error string, reports any error, and reloads the project. The
' Recent and Favorites submenus are built from .stcmd launch-command files in shortcut subfolders.
' Each item's Tag holds the file path that LaunchProjectCommandFile later opens, either in this
' window or in a new process. View items flip global display flags, save some to the ini file, and
' refresh the affected trees, file lists or tabs.
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Qt
Imports Aldenor.Qt.UI
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.Clapton
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Excel
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Data
Imports Aldenor.Qt.UI.PropertyTabs
Imports System.Threading
Imports Aldenor.Qt.UI.Tree

Partial Public Class frmStudio
    Inherits System.Windows.Forms.Form
    Implements IVeltaLiaStudioForm

#Region " Private "
#End Region

#Region " Public "
#End Region

    Private Sub mnuFileAddProjectServer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileAddProjectServer.Click
        ' Kept in a local so AddProjectToServer gets the project that was open before CloseProject
        ' runs.
        Dim qtpd As VeltaLiaProject = Project
        CloseProject(False)
        Dim strError As String = VeltaLiaProjectManager.AddProjectToServer(qtpd, True)
        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to add project to server: " & strError, "", False, "")
        Else
            ' The project stays closed after a successful add, so the project list is offered
            ' again when the global setting asks for it.
            If VeltaLiaGlobals.Current.ShowOpenProjectList() Then
                DisplayProjectList(False)
            End If
        End If
        ' Runs on both branches, because the project was closed whether or not the add worked.
        SetTitleBarText()
    End Sub

    Private Sub mnuFileDownloadAllFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileDownloadAllFiles.Click
        ' If CloseProjectForReload returns False, the command stops before anything is sent to or
        ' fetched from the server. The other server handlers below start the same way.
        If Not CloseProjectForReload() Then Return
        Dim strError As String = VeltaLiaProjectManager.DownloadProjectDataFromServer(Project, True, True)
        If strError <> String.Empty Then VeltaLiaMessageBox.ShowError("Unable to Download Files: " & strError, "", False, "")
        ' The reload runs even after a failed download, so the form gets its project back either
        ' way.
        If Project IsNot Nothing Then Project.ReloadProject(True)
    End Sub

    Private Sub mnuFileRefreshIndexes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileRefreshIndexes.Click
        If Not CloseProjectForReload() Then Return
        Dim strError As String = VeltaLiaProjectManager.UpdateNodeDataIndexes(Project, True, True, False)
        If strError <> String.Empty Then VeltaLiaMessageBox.ShowError("Unable to Refresh Indexes: " & strError, "", False, "")
        ' The reload runs whether or not the index refresh reported an error.
        Project.ReloadProject(True)
    End Sub

    Private Sub mnuFileUploadAllFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileUploadAllFiles.Click
        If Not CloseProjectForReload() Then Return
        Dim strError As String = VeltaLiaProjectManager.UploadChangesToServer(Project, True, False, False, Nothing)
        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to Upload Files: " & strError, "", False, "")
        Else
        End If
        ' As with downloads, the project is reloaded after the upload even if an error was shown.
        If Project IsNot Nothing Then Project.ReloadProject(True)
    End Sub

    Private Sub mnuFileCheckOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileCheckOut.Click
        If Not CloseProjectForReload() Then Return
        ' A check-out is refused when a newer copy exists on the server. The user must reopen the
        ' project so the newer data is fetched before checking out.
        If Project.SspNeedsDownload() Then
            VeltaLiaMessageBox.ShowWarning("There is an updated version of the project available.  Please close the project and reopen it to check it out.", False, "")
            Return
        End If
        Dim strError As String = Project.CheckOutProject
        If strError <> String.Empty Then VeltaLiaMessageBox.ShowError("Unable to Check Out Project: " & strError, "", False, "")
        ' The project is reloaded whatever the check-out result, and the title bar is then
        ' refreshed.
        Project.ReloadProject(False)
        SetTitleBarText()
    End Sub

    Private Sub mnuFileCheckIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileCheckIn.Click
        If Not CloseProjectForReload() Then Return
        Dim strError As String = Project.CheckInProject
        If strError <> String.Empty Then VeltaLiaMessageBox.ShowError("Unable to Check In Project: " & strError, "", False, "")
        ' The reload and title refresh run whether or not the check-in reported an error.
        If Project IsNot Nothing Then Project.ReloadProject(True)
        SetTitleBarText()
    End Sub

    Private Sub mnuFileRemoteLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileRemoteLogin.Click
        Dim qtflg As New VeltaLiaFormRemoteLogIn
        Dim strError As String = String.Empty
        ' Initialize2 must run before the modal ShowDialog call.
        qtflg.Initialize2()
        qtflg.ShowDialog()
    End Sub

    Private Sub mnuFileLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileLicense.Click
        ' The news feed window is hidden while the modal license dialog is up, and shown again
        ' once it closes.
        HideNewsFeedWindow()
        Dim frmC As New VeltaLiaFormClapton
        frmC.Initialize()
        frmC.ShowDialog()
        ShowNewsFeedWindow()
    End Sub

    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds mnuParent's dropdown from the .stcmd files in the given subfolder of the studio
    ''' shortcuts path. The files are sorted with comparer and at most intMaxItems entries are
    ''' added. Files with account number 0 are skipped, and so are repeats of the same account, name
    ''' and id. Skipped files don't use up a number or count toward the limit.
    ''' </summary>
    Private Sub CreateProjectShortcutMenuItems(ByVal mnuParent As ToolStripMenuItem, ByVal strSubFolderName As String,
                                               ByVal comparer As Comparison(Of System.IO.FileInfo),
                                               Optional ByVal intMaxItems As Integer = 99)
        mnuParent.DropDownItems.Clear()
        ' The folder is created if missing, so the file listing works the first time.
        Dim strFolder As String = VeltaLiaGlobals.Current.StudioShorcutsPath(True) & strSubFolderName & "\"
        SwDirectory.DirectoryEnsureExists(strFolder)
        ' RemoteSites holds "account,label" pairs separated by semicolons. They label projects
        ' from other accounts. For example, "12,Plant A;34,Plant B" gives account 34 the suffix "
        ' [Plant B]".
        Dim strCustomers() As String = VeltaLiaGlobals.Current.IniFile.ReadDetailedEntry("Application", "RemoteSites", "").Split(";"c)
        Dim listFiles As List(Of System.IO.FileInfo) = SwDirectory.DirectoryGetFileInfo(strFolder, "*.stcmd", False, "")
        If listFiles IsNot Nothing Then
            listFiles.Sort(comparer)
            Dim listProjects As New List(Of String)
            Dim intItem As Integer = 1
            For Each fiFile As System.IO.FileInfo In listFiles
                ' intItem only grows when an item is added. With a limit of 8, the loop stops once
                ' eight unique, valid shortcuts are listed, however many files were skipped.
                If intItem > intMaxItems Then Exit For
                Dim strFile As String = fiFile.FullName
                Dim pj As New VeltaLiaLaunchCommands
                pj.LoadFromFile(fiFile.FullName, String.Empty)
                If pj.AccountNumber = 0 Then Continue For
                ' The key joins account number, project name and id. Two shortcut files for the
                ' same project give a single menu item, and the earlier one in sort order wins.
                If listProjects.Contains(pj.AccountNumber & " " & pj.ProjectName & " " & pj.ProjectId) Then Continue For
                listProjects.Add(pj.AccountNumber & " " & pj.ProjectName & " " & pj.ProjectId)
                ' Items 1 to 9 get a leading "&", so their digit becomes the keyboard access key.
                ' Item 3 reads "&3  Pump Station" and opens with the 3 key, while item 10 gets no
                ' access key.
                Dim strName As String = If(intItem < 10, "&", String.Empty) & intItem & "  " & pj.ProjectName
                ' Only shortcuts for an account other than the current customer's get a bracketed
                ' customer label.
                If pj.AccountNumber <> VeltaLiaGlobals.Current.CurrentCustomerAccountNumber Then
                    Dim strCustomer As String = String.Empty
                    For Each strC As String In strCustomers
                        If strC = String.Empty Then Continue For
                        ' The text before the first comma is parsed as the account number. The
                        ' first matching entry supplies its text after the comma as the label.
                        If pj.AccountNumber <> SwInteger.Parse(SwString.StrLeftBeforeString(strC, ",", ""), 0, "") Then Continue For
                        strCustomer = SwString.StrRightAfterString(strC, ",", "")
                        Exit For
                    Next
                    ' If no RemoteSites entry matches, the account name stored in the command file
                    ' is used. If that is empty too, no suffix is added.
                    If strCustomer = String.Empty Then strCustomer &= pj.AccountName
                    If strCustomer <> String.Empty Then strName &= " [" & strCustomer & "]"
                End If
                Dim mnuItem As New ToolStripMenuItem(strName, Nothing, AddressOf LaunchProjectCommandFile)
                ' The full path in Tag is what LaunchProjectCommandFile reads back when the item
                ' is clicked.
                mnuItem.Tag = strFile
                mnuParent.DropDownItems.Add(mnuItem)
                intItem += 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Opens a shortcut in this window only when no project is open and the shortcut belongs to the
    ''' current customer account. Otherwise it starts another copy of this executable with the
    ''' command file as its argument.
    ''' </summary>
    Private Sub LaunchProjectCommandFile(sender As Object, e As EventArgs)
        Dim strError As String = String.Empty
        Dim strCommandFile As String = DirectCast(sender, ToolStripMenuItem).Tag
        If VeltaLiaGlobals.Current.CurrentProject Is Nothing Then
            HideNewsFeedWindow()
            Dim pj As New VeltaLiaLaunchCommands
            pj.LoadFromFile(strCommandFile, String.Empty)
            If pj.AccountNumber = VeltaLiaGlobals.Current.CurrentCustomerAccountNumber Then
                ' GetQtProject fills strError when it can't resolve the project. A failure here or
                ' in OpenProject falls through to the error box below.
                Dim qtp As VeltaLiaProject = pj.GetQtProject(strError)
                If qtp IsNot Nothing Then
                    frmMain.OpenProject(pj, strError)
                    If strError = String.Empty Then
                        ' After a successful open the news feed is shown again only if no project
                        ' ended up loaded.
                        If Project Is Nothing Then ShowNewsFeedWindow()
                        Return
                    End If
                End If
                VeltaLiaMessageBox.ShowError(strError, "Unable to Open Project", False, "")
                Return
            End If
        End If

        ' The path is quoted so a command file whose path has spaces arrives as one argument.
        SwFile.FileLaunch(System.Windows.Forms.Application.ExecutablePath, """" & strCommandFile & """")
        VeltaLiaMessageBox.ShowError(strError, "Unable to Open Project", False, "")
    End Sub

    Private Sub CreateRecentProjectMenuItems()

        ' Recent projects
        Dim intMaxItems As Integer = VeltaLiaGlobals.Current.IniFile.ReadInteger("Application", "ShowMruProjectCount", 8)
        ' The comparison is negated so the newest files come first. A file written Wednesday sorts
        ' above one written Monday. The count comes from ShowMruProjectCount, 8 by default.
        CreateProjectShortcutMenuItems(mnuFileRecentProjects, "Recent", Function(p1, p2) p1.LastWriteTime.CompareTo(p2.LastWriteTime) * -1, intMaxItems)
        ' The Recent submenu is hidden when no valid shortcuts were found.
        mnuFileRecentProjects.Visible = mnuFileRecentProjects.DropDownItems.Count > 0

    End Sub

    Private Sub CreateFavoriteProjectMenuItems()

        ' Favorite projects
        CreateProjectShortcutMenuItems(mnuFileFavoriteProjects, "Favorites", Function(p1, p2) p1.Name.CompareTo(p2.Name))
        ' Favorites are sorted by file name with the default limit of 99. An empty list gets a
        ' help item, and a non-empty one gets a separator plus a Manage item that opens the
        ' folder.
        If mnuFileFavoriteProjects.DropDownItems.Count = 0 Then
            mnuFileFavoriteProjects.DropDownItems.Add("How do I add Favorite Projects?", Nothing,
                                            Sub()
                                                VeltaLiaMessageBox.ShowMessage("Right click on a project in the Open Project form and select ""Add to Favorites"".", False, "")
                                            End Sub)
        Else
            mnuFileFavoriteProjects.DropDownItems.Add(New ToolStripSeparator)
            mnuFileFavoriteProjects.DropDownItems.Add("Manage Favorite Projects...", Nothing,
                                            Sub()
                                                SwDirectory.OpenFolderInWindowsExplorer(VeltaLiaGlobals.Current.StudioShorcutsPath(True) & "Favorites\")
                                            End Sub)
        End If
        ' "Add Current Project" is offered only while a project is open and no favorites file
        ' named after it exists. The file name is "<ProjectName> Shortcut.stcmd", cleaned by
        ' FileSpecCleanFileName.
        If VeltaLiaGlobals.Current.CurrentProject IsNot Nothing Then
            Dim strFolder As String = VeltaLiaGlobals.Current.AppDataPath(True) & "Studio Shortcuts\Favorites\"
            Dim strName As String = SwFile.FileSpecCleanFileName(VeltaLiaGlobals.Current.CurrentProject.ProjectName & " Shortcut.stcmd", "_", Nothing)
            If Not SwFile.FileExists(strFolder & strName) Then
                mnuFileFavoriteProjects.DropDownItems.Add(New ToolStripSeparator)
                mnuFileFavoriteProjects.DropDownItems.Add("Add Current Project to Favorites...", Nothing,
                                                Sub()
                                                    frmOpenProjectList.SaveProjectShortcutToFolder(VeltaLiaGlobals.Current.CurrentProject, frmOpenProjectList.ShortcutFolder.Favorites)
                                                End Sub)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs each time the View menu opens, so item states always match the current project,
    ''' settings and selected node.
    ''' </summary>
    Private Sub mnuView_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView.DropDownOpening
        mnuViewDeviceDisplayFormats.Enabled = VeltaLiaGlobals.Current.CurrentProject IsNot Nothing
        mnuViewFileSubscriptions.Visible = VeltaLiaGlobals.Current.EnableFileNotifications

        Dim qtgn As VeltaLiaGraphNode = TabManager.CurrentNode
        Dim blnEnable As Boolean = False
        If qtgn IsNot Nothing Then
            ' The node's stored tab settings are CheckState values, so the menu can show all three
            ' states.
            mnuViewPropertiesTab.CheckState = qtgn.ShowPropertiesTab
            mnuViewTasksTab.CheckState = qtgn.ShowTasksTab
            mnuViewEmailsTab.CheckState = qtgn.ShowEmailsTab
            mnuViewPermissionsTab.CheckState = qtgn.ShowPermissionsTab
            blnEnable = True
        Else
            mnuViewPropertiesTab.CheckState = CheckState.Unchecked
            mnuViewTasksTab.CheckState = CheckState.Unchecked
            mnuViewEmailsTab.CheckState = CheckState.Unchecked
            blnEnable = False
        End If
        mnuViewPropertiesTab.Enabled = blnEnable
        mnuViewTasksTab.Enabled = blnEnable
        mnuViewEmailsTab.Enabled = blnEnable
        mnuViewPermissionsTab.Enabled = blnEnable
        ' The Permissions item is shown only to account managers, whether or not it is enabled.
        mnuViewPermissionsTab.Visible = VeltaLiaGlobals.Current.CurrentUser.IsAccountManager.Value
    End Sub

    Private Sub mnuViewToolbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewToolbar.Click
        ' Checked is flipped by hand and copied to the toolbar's visibility. The status bar item
        ' below works the same way.
        mnuViewToolbar.Checked = Not mnuViewToolbar.Checked
        tspMain.Visible = mnuViewToolbar.Checked
    End Sub

    Private Sub mnuViewStatusBar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewStatusBar.Click
        mnuViewStatusBar.Checked = Not mnuViewStatusBar.Checked
        StatusStrip.Visible = mnuViewStatusBar.Checked
    End Sub

    Private Sub mnuViewNetworkView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewNetworkView.Click
        ToggleNetworkViewVisible()
    End Sub

    Private Sub mnuViewSystemView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewProjectView.Click
        ToggleProjectViewVisible()
    End Sub

    Private Sub mnuViewPropertiesTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewPropertiesTab.Click
        ' The helper sets CheckState itself and also returns it. Assigning the result here leaves
        ' the item in the same state. The other three tab items below follow the same pattern.
        mnuViewPropertiesTab.CheckState = mnuViewXXTab_Click(mnuViewPropertiesTab, "Properties")
    End Sub

    Private Sub mnuViewTasksTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewTasksTab.Click
        mnuViewTasksTab.CheckState = mnuViewXXTab_Click(mnuViewTasksTab, "Tasks")
    End Sub

    Private Sub mnuViewEmailsTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewEmailsTab.Click
        mnuViewEmailsTab.CheckState = mnuViewXXTab_Click(mnuViewEmailsTab, "Emails")
    End Sub

    Private Sub mnuViewPermissionsTab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewPermissionsTab.Click
        mnuViewPermissionsTab.CheckState = mnuViewXXTab_Click(mnuViewPermissionsTab, "Permissions")
    End Sub

    ''' <summary>
    ''' Cycles the item's check state Checked → Unchecked → Indeterminate → Checked and stores the
    ''' new value on the current graph node. It then calls SetCurrentNode so the tab strip is
    ''' rebuilt for that node. strTabName must be one of the four Case labels; any other name leaves
    ''' the node's settings unchanged.
    ''' </summary>
    Private Function mnuViewXXTab_Click(ByVal mnuViewXXTab As ToolStripMenuItem, ByVal strTabName As String) As CheckState
        Dim cs As CheckState = mnuViewXXTab.CheckState
        If cs = CheckState.Checked Then
            cs = CheckState.Unchecked
        ElseIf cs = CheckState.Unchecked Then
            cs = CheckState.Indeterminate
        Else
            cs = CheckState.Checked
        End If
        mnuViewXXTab.CheckState = cs
        Dim qtn As VeltaLiaGraphNode = TabManager.CurrentNode.CastToGraphNode
        If qtn IsNot Nothing Then
            Select Case strTabName
                Case "Properties" : qtn.ShowPropertiesTab = cs
                Case "Tasks" : qtn.ShowTasksTab = cs
                Case "Emails" : qtn.ShowEmailsTab = cs
                Case "Permissions" : qtn.ShowPermissionsTab = cs
            End Select
            ' Re-selecting the same node makes the tab manager rebuild its tabs using the flag
            ' just changed.
            TabManager.SetCurrentNode(qtn, "", Nothing)
        End If
        Return cs
    End Function

    Private Sub mnuViewFileSynchStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewFileSynchStatus.Click
        ToggleShowFileSynchStatus()
    End Sub

    Private Sub mnuViewFileVersionNumber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewFileVersionNumber.Click
        ToggleShowFileVersionNumber()
    End Sub

    Private Sub mnuViewFileDocumentState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewFileDocumentState.Click
        ToggleShowFileDocumentState()
    End Sub

    Private Sub mnuViewQtnid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewIdNumbers.Click
        ToggleShowIdNumbers()
    End Sub

    Private Sub mnuViewPropertyNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewPropertyNames.Click
        ToggleShowPropertyNames()
    End Sub

    ''' <summary>
    ''' The toolbar button's checked state is flipped before TogglePanels runs, so the panel layout
    ''' is updated after the change.
    ''' </summary>
    Private Sub ToggleToolboxVisible()
        tsbToggleToolbox.Checked = Not tsbToggleToolbox.Checked
        TogglePanels()
    End Sub

    Private Sub ToggleShowFileSynchStatus()
        mnuViewFileSynchStatus.Checked = Not mnuViewFileSynchStatus.Checked
        ' This flag is only stored in the globals. The version-number and document-state toggles
        ' below also write theirs to the ini file.
        VeltaLiaGlobals.Current.ViewFileSyncStatus = mnuViewFileSynchStatus.Checked
        ' The current node's file list is refreshed so its entries pick up the new display flag.
        ' The next two toggles do the same.
        If TabManager.GetCurrentGraphNode IsNot Nothing Then TabManager.GetCurrentGraphNode.FileManager.RefreshList()
    End Sub

    Private Sub ToggleShowFileVersionNumber()
        mnuViewFileVersionNumber.Checked = Not mnuViewFileVersionNumber.Checked
        VeltaLiaGlobals.Current.ViewFileVersionNumber = mnuViewFileVersionNumber.Checked
        ' Saved under Settings as the Boolean's text, "True" or "False".
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Settings", "ViewFileVersionNumber", VeltaLiaGlobals.Current.ViewFileVersionNumber.ToString)
        If TabManager.GetCurrentGraphNode IsNot Nothing Then TabManager.GetCurrentGraphNode.FileManager.RefreshList()
    End Sub

    Private Sub ToggleShowFileDocumentState()
        mnuViewFileDocumentState.Checked = Not mnuViewFileDocumentState.Checked
        VeltaLiaGlobals.Current.ViewFileDocumentState = mnuViewFileDocumentState.Checked
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Settings", "ViewFileDocumentState", VeltaLiaGlobals.Current.ViewFileDocumentState.ToString)
        If TabManager.GetCurrentGraphNode IsNot Nothing Then TabManager.GetCurrentGraphNode.FileManager.RefreshList()
    End Sub

    Private Sub ToggleShowIdNumbers()
        mnuViewIdNumbers.Checked = Not mnuViewIdNumbers.Checked
        VeltaLiaGlobals.Current.ViewIdNumbers = mnuViewIdNumbers.Checked
        ' ID numbers are part of tree node text, so every node in both trees has its display text
        ' rebuilt.
        RefreshAllTreeNodeText(Me)
    End Sub

    Private Sub ToggleShowPropertyNames()
        mnuViewPropertyNames.Checked = Not mnuViewPropertyNames.Checked
        VeltaLiaGlobals.Current.ViewPropertyNames = mnuViewPropertyNames.Checked
        Dim qtn As VeltaLiaGraphNode = TabManager.GetCurrentGraphNode
        If qtn IsNot Nothing Then
            ' The property tab is flagged for refresh and then rebuilt, so property names appear
            ' or disappear straight away.
            qtn.TreeNode.TreeManager.PropertyTabManager.FlagToRefreshCurrentNode = True
            qtn.TreeNode.TreeManager.SetPropertyTabNode(True)
        End If
    End Sub

    ''' <summary>
    ''' Shows the hourglass on frmHourglass while the project tree and network tree have all their
    ''' node text recomputed.
    ''' </summary>
    Public Sub RefreshAllTreeNodeText(ByVal frmHourglass As Form) Implements IVeltaLiaStudioForm.RefreshAllTreeNodeText
        Aldenor.Windows.Forms.SwForm.HourglassOn(frmHourglass)
        RefreshAllTreeNodeText(VeltaLiaGlobals.Current.IStudioForm.ProjectTreeView)
        RefreshAllTreeNodeText(VeltaLiaGlobals.Current.IStudioForm.NetworkTreeView)
        Aldenor.Windows.Forms.SwForm.HourglassOff(frmHourglass, False)
    End Sub

    Private Sub RefreshAllTreeNodeText(ByVal qtTv As VeltaLiaTreeView)

        Dim qtnRoot As VeltaLiaTreeNode = qtTv.RootNode
        ' A tree with no root has nothing to refresh.
        If qtnRoot Is Nothing Then Return
        ' BeginUpdate/EndUpdate stop repainting during the bulk text change. Refresh then repaints
        ' the tree once.
        qtTv.BeginUpdate()
        Dim listNodes As VeltaLiaTreeNodeList = qtnRoot.GetDescendentNodes
        ' The root is added so its text is refreshed along with all its descendants.
        listNodes.Add(qtnRoot)
        For Each qtn As VeltaLiaTreeNode In listNodes
            qtn.DataNode.UpdateDisplayText()
        Next
        qtTv.EndUpdate()
        qtTv.Refresh()
    End Sub

    Private Sub mnuViewDeviceDisplayFormats_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewDeviceDisplayFormats.Click
        ' This item is enabled only while a project is open, as set in mnuView_DropDownOpening.
        VeltaLiaGlobals.Current.CurrentProject.DeviceFormatStringGenerator.ShowDialog()
    End Sub

#Region " Clipboard "
    Private Sub tsbClipboard_Click(sender As Object, e As EventArgs) Handles tsbClipboard.Click
        ShowClipboard()
    End Sub

    Private Sub mnuViewClipboard_Click(sender As Object, e As EventArgs) Handles mnuViewClipboard.Click
        ShowClipboard()
    End Sub

    ''' <summary>
    ''' Makes sure the Clipboard folder exists under the app data path. If a drive letter is set, it
    ''' shares the folder and maps the letter to it. It then creates shortcuts, writes a help note,
    ''' opens the folder in Explorer, and reports strError, which the caller can pass in and the
    ''' share steps can set.
    ''' </summary>
    Public Shared Sub ShowClipboard(Optional ByRef strError As String = "")
        Dim strClipboard As String = VeltaLiaGlobals.Current.AppDataPath(True) & "Clipboard"
        SwDirectory.DirectoryEnsureExists(strClipboard)
        Dim shrName As String = VeltaLiaGlobals.Current.ApplicationTitle & " Clipboard"
        Dim strDriveLetter As String = VeltaLiaGlobals.Current.IniFile.ReadEntry("Settings", "ClipboardDriveLetter", "", False)
        Dim strWinPath As String = "\\" & My.Computer.Name & "\" & shrName
        ' Like "[A-Za-z]" matches exactly one letter. "M" passes, while "M:" or "MN" skip sharing
        ' and mapping.
        If strDriveLetter <> String.Empty AndAlso strDriveLetter Like "[A-Za-z]" Then
            Try
                ' On Windows versions with major number 6 or above, the share is created with full
                ' access granted to Users. Earlier versions use the plain form.
                If Environment.OSVersion.Version.Major >= 6 Then
                    Shell("net share """ & shrName & """=""" & strClipboard & """ /Grant:Users,Full")
                Else
                    Shell("net share """ & shrName & """=""" & strClipboard)
                End If
                ' Maps the letter to the share's UNC path, \\<machine>\<application title>
                ' Clipboard.
                Shell("net use " & strDriveLetter & ": ""\\" & My.Computer.Name & "\" & shrName & """")
            Catch ex As Exception
                strError = ex.Message
            End Try
        End If
        ' A shortcut named after the share is created pointing at the clipboard folder.
        SwShortcut.CreateShortcutToFolder(strClipboard, shrName, strClipboard)

        ' Put in My Documents in case permissions won't let us put it on the clipboard (won't be editable)
        Dim strUserProfile As String = Environment.GetEnvironmentVariable("UserProfile")
        Try
            ' Any failure creating the My Documents shortcut is ignored, so the folder is still
            ' opened.
            SwShortcut.CreateShortcutToFolder(My.Computer.FileSystem.SpecialDirectories.MyDocuments, shrName, strClipboard)
        Catch ex As Exception
        End Try

        ' The help note is rewritten on every call.
        SwFile.FileWriteAll(strClipboard & "\How to Map a Drive Letter to this folder.txt", "You can map this folder to a Windows Drive Letter from Tools->Options on the Workstation tab.")
        SwDirectory.OpenFolderInWindowsExplorer(strClipboard)
        VeltaLiaMessageBox.ShowError(strError, "", False, "")
    End Sub
#End Region

#Region " Recycled Items "
    Private Sub tsbRecycledItems_Click(sender As Object, e As EventArgs) Handles tsbRecycledItems.Click
        ShowRecycledItems()
    End Sub

    Private Sub mnuViewRecycledItems_Click(sender As Object, e As EventArgs) Handles mnuViewRecycledItems.Click
        ShowRecycledItems()
    End Sub

    Private Sub ShowRecycledItems()
        Try
            ' Only one recycle bin window exists at a time. The first call creates it and hooks
            ' FormClosed, and later calls just reload its deleted-folders list. Exceptions are
            ' swallowed, so a failure just leaves the window unshown.
            If RecycledItemsBin Is Nothing Then
                RecycledItemsBin = New frmRecycleBin
                RecycledItemsBin.Initialize(Project, tnilImages)
                AddHandler RecycledItemsBin.FormClosed, AddressOf RecycledItemsBin_FormClosed
            Else
                RecycledItemsBin.LoadDeletedFoldersListView()
            End If
            RecycledItemsBin.Show()
            ' Restores the window if it was minimized, then brings it to the front.
            RecycledItemsBin.WindowState = FormWindowState.Normal
            RecycledItemsBin.BringToFront()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A closed modeless form is disposed. The handler is unhooked and the field cleared so the
    ''' next ShowRecycledItems call builds a fresh window.
    ''' </summary>
    Private Sub RecycledItemsBin_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        RemoveHandler RecycledItemsBin.FormClosed, AddressOf RecycledItemsBin_FormClosed
        RecycledItemsBin = Nothing
    End Sub

#End Region

End Class
