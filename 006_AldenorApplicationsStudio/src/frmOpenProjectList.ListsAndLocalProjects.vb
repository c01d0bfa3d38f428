' Builds and refreshes the project-picker form's two lists, one of projects stored on this machine
' and one of projects on the server, and handles opening, creating, importing, deleting and
' uploading them. PopulateListViews reloads the local list first, then rebuilds the server list,
' which is given the server-locale entries of that local list. Each row's Tag holds its
' VeltaLiaProject, and the Selected* properties read the project back from it. Rows are collected
' into master item lists and copied into the visible ListView by a filter step. Reentry is guarded
' by the mvarIgnoreFilter* flags. Both context menus are rebuilt on every click, using a shared
' strip and separator helpers.
Imports System.ComponentModel
Imports Aldenor.Calculations
Imports Aldenor.Interop
Imports Aldenor.IO
Imports Aldenor.Data
Imports Aldenor.Types.SwDate
Imports Aldenor.Types.SwString
Imports Aldenor.Windows.Forms
Imports Aldenor.Collections.Interop
Imports Aldenor.Applications
Imports Aldenor.Qt
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.Projects
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.UI
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.Controls
Imports Aldenor.Qt.VeltaLiaGlobals
Imports Aldenor.Qt.VeltaLiaGlobals.VeltaLiaMachineGlobalSettings
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Modules.JobCosting.Estimates
Imports Aldenor.Qt.VeltaLiaEstimateModelManager
Imports Aldenor.Qt.Modules
Imports Aldenor.Qt.Applications.Studio
Imports Aldenor.Qt.ReportServer.Server
Imports Aldenor.Qt.ReportServer.Server.VeltaLiaRsModule
Imports Aldenor.Qt.ReportServer.Server.VeltaLiaRsFormReportSelection
Partial Public Class frmOpenProjectList
    Inherits Form

#Region " Server "
    ''' <summary>
    ''' Rebuilds the server project rows and updates the group-filter controls. With
    ''' boolReloadProjectList False, the ServerProjects already held is reused and nothing is
    ''' fetched. If the fetch reports an error, every control is left as it was, and only the
    ''' hourglass and the filter flag are reset.
    ''' </summary>
    Public Sub LoadServerProjectsListView(Optional boolReloadProjectList As Boolean = True)
        ' load (refresh) info about server projects
        Dim strServerError = String.Empty

        SwForm.HourglassOn(Me)

        ' Kept True while rows are rebuilt. FilterServerProjects is called explicitly only after
        ' this is cleared, further down.
        mvarIgnoreFilterServerProjects = True

        ' before clearing the list of projects, remember the one selected
        Dim intSelectedProjectId As Integer
        ' The ID is captured before the rows are cleared, so that the same project can be
        ' reselected once the list is rebuilt. It stays 0 when nothing is selected.
        If SelectedServerProject IsNot Nothing Then
            intSelectedProjectId = SelectedServerProject.ProjectID
        End If

        Dim lviSelectedServerProject As ListViewItem = Nothing

        If boolReloadProjectList Then
            ' The server-locale entries of the local folder list are passed in. For that reason
            ' PopulateListViews loads ProjectsInLocalFolderList before calling this method.
            ServerProjects = VeltaLiaProjectList.GetServerProjectList(strServerError, ProjectsInLocalFolderList.GetProjectsByLocale(VeltaLiaProjectLocale.Server))
        End If
        If strServerError = String.Empty Then
            ' Starts disabled. It is enabled again below only when at least one listed project
            ' needs uploading and the network is reachable.
            btnUploadAll.Enabled = False

            ' The second argument is True only while the intersect combo reads "All", that is, a
            ' project must belong to every checked group, not just any of them.
            ProjectGroupTreeViewManager.GetCheckedProjects(chkIncludeChildProjects.Checked, (cbxIntersectFilter.Text = "All"))
            Dim intCheckedTreeNodeCount As Integer = ProjectGroupTreeViewManager.GetCheckedNodes.Count
            Label3.Visible = (intCheckedTreeNodeCount > 0)
            lblCheckedProjectGroupCount.Visible = (intCheckedTreeNodeCount > 0)
            cbxIntersectFilter.Visible = (intCheckedTreeNodeCount > 0)

            ' Both layouts end the tree 6 pixels above the button. For example, with the button at
            ' Y=400, the tree is either 80+314 or 32+362, and both reach 394. The extra 48 pixels
            ' at the top make room for the filter label and combo.
            If intCheckedTreeNodeCount > 0 Then
                tvProjectGroups.Height = btnProjectGroups.Location.Y - 86
                tvProjectGroups.Location = New Point(3, 80)
            Else
                tvProjectGroups.Location = New Point(3, 32)
                tvProjectGroups.Height = btnProjectGroups.Location.Y - 38
            End If

            ' The combo's items are replaced only when its enabled state changes. While more than
            ' one group stays checked, the user's Any/All choice therefore survives repeated
            ' reloads.
            If intCheckedTreeNodeCount > 1 Then
                If cbxIntersectFilter.Enabled = False Then
                    cbxIntersectFilter.Enabled = True
                    cbxIntersectFilter.Items.Clear()
                    cbxIntersectFilter.Items.AddRange(New Object() {"Any", "All"})
                    cbxIntersectFilter.SelectedIndex = 0
                End If
                lblCheckedProjectGroupCount.Text = "of the " & intCheckedTreeNodeCount & " checked Groups"
            Else
                If cbxIntersectFilter.Enabled Then
                    cbxIntersectFilter.Enabled = False
                    cbxIntersectFilter.Items.Clear()
                    cbxIntersectFilter.Items.Add("Only")
                    cbxIntersectFilter.SelectedIndex = 0
                End If
                lblCheckedProjectGroupCount.Text = "the checked Group"
            End If

            ' The view is cleared here, but the loop below adds rows only to
            ' ServerProjectListViewItems. The visible list is filled later by
            ' FilterServerProjects.
            lvServerProjects.BeginUpdate()
            lvServerProjects.Items.Clear()

            Dim boolNetworkAvailable As Boolean = VeltaLiaGlobals.Current.NetworkAvailable(False)
            Dim total As Long = 0
            ServerProjectListViewItems.Clear()

            ' A single identity for the current user is built once and reused for every permission
            ' check in the loop.
            Dim qtidentity As New VeltaLiaIdentity() With {.User = VeltaLiaGlobals.Current.CurrentUser}

            For Each qtProject As VeltaLiaProject In ServerProjects
                ' don't list inactive projects
                If qtProject.ProjectStatus <> "Normal" Then Continue For
                ' Group filtering applies only while the group panel is shown and the tree manager
                ' reports that not all projects are selected.
                If chkShowProjectGroups.Checked AndAlso Not ProjectGroupTreeViewManager.AllProjectsSelected Then
                    'Get the project from the treeview nodes.
                    If ProjectGroupTreeViewManager.MemberProjectsList.FindProjectById(qtProject.ProjectID) Is Nothing Then
                        'This project is not associated with the selected Project Group.
                        Continue For
                    End If
                End If

                'Only add projects the User can read.
                If Not VeltaLiaProjectPermissions.HasProjectPermission(qtidentity, qtProject, VeltaLiaProjectPermissionAction.Read, Nothing, False) Then
                    Continue For
                End If

                ' Each SubItems.Add below reassigns this variable. After the upload-date column it
                ' holds that column's subitem, so that is the cell recoloured later.
                Dim lvsiJob As ListViewItem.ListViewSubItem = Nothing

                Dim projectName As String = qtProject.ProjectName
                Dim formStudio As frmStudio = CType(VeltaLiaGlobals.Current.StudioForm, frmStudio)
                ' show project id, if developer mode is on, or else, if the Id Numbers menu item is visible (developer/admin menu has been unlocked)
                If VeltaLiaGlobals.Current.DeveloperMode OrElse (formStudio IsNot Nothing AndAlso formStudio.mnuViewIdNumbers.Checked) Then
                    projectName &= " [" & qtProject.ProjectID & "]"
                End If

                ' The first column is the name. Columns then follow in a fixed order: job/quote
                ' number, last opened, last uploaded, checkout user, checkout date and local size.
                ' Every branch adds exactly one subitem per column, so the columns stay aligned.
                Dim lviProject As New ListViewItem(projectName, "Project") With {.ImageKey = qtProject.DisplayImageName}

                ' Jobs show their job number and quotes their quote number. Any other type gets an
                ' empty cell, which keeps the column count fixed.
                If qtProject.ProjectType = VeltaLiaProjectType.Job Then
                    lvsiJob = lviProject.SubItems.Add(qtProject.JobNumber)
                ElseIf qtProject.ProjectType = VeltaLiaProjectType.Quote Then
                    lvsiJob = lviProject.SubItems.Add(qtProject.QuoteNumber)
                Else
                    lvsiJob = lviProject.SubItems.Add("")
                End If

                ' ... add columns Opened Date
                Dim dateLastOpened As Date = qtProject.LastOpenedLT
                ' LastOpenedLT is set by LoadStudio whenever a project is opened in this program.
                ' It is compared with the upload time to decide whether local changes may be
                ' pending.
                If IsNotEmptyDate(dateLastOpened) Then
                    lvsiJob = lviProject.SubItems.Add(dateLastOpened.ToString(DateTimeFormatLocalized(False)))
                Else
                    lvsiJob = lviProject.SubItems.Add("")
                End If

                ' ... add columns Uploaded Date
                Dim dateServerLastUpload As Date = qtProject.LastUploadedDataST
                ' The upload time is stored in server time and converted to local time before both
                ' the comparison and the display.
                If IsNotEmptyDate(dateServerLastUpload) Then
                    ' Last Upload happened
                    Dim dateServerLastUploadLocal As Date = VeltaLiaDatabase.ServerDateToLocalDate(dateServerLastUpload)
                    ' For example, a project opened at 10:00 local time and last uploaded at 09:30
                    ' (after conversion) is marked. Its cell then reads "* " followed by the 09:30
                    ' date. This code only ever sets NeedsUploading, so a project already flagged
                    ' stays flagged.
                    If IsNotEmptyDate(dateLastOpened) AndAlso dateLastOpened > dateServerLastUploadLocal Then
                        qtProject.NeedsUploading = True
                    End If
                    If qtProject.NeedsUploading Then
                        lvsiJob = lviProject.SubItems.Add("* " & dateServerLastUploadLocal.ToString(DateTimeFormatLocalized(False)))
                    Else
                        lvsiJob = lviProject.SubItems.Add(dateServerLastUploadLocal.ToString(DateTimeFormatLocalized(False)))
                    End If
                Else
                    ' Never Uploaded
                    If IsNotEmptyDate(dateLastOpened) Then
                        ' But is currently opened... 
                        qtProject.NeedsUploading = True
                        ' A project opened locally but never uploaded gets the text "* NEVER". A
                        ' project never opened gets a blank cell.
                        lvsiJob = lviProject.SubItems.Add("* NEVER")
                    Else
                        'Never opened, so no uploaded or the current record.
                        lvsiJob = lviProject.SubItems.Add("")
                    End If
                End If

                ' Turning off the item style is what lets the single upload-date cell show its own
                ' OrangeRed colour. Without it the subitem ForeColor would not be used.
                If qtProject.NeedsUploading Then
                    lviProject.UseItemStyleForSubItems = False
                    lvsiJob.ForeColor = Color.OrangeRed
                    btnUploadAll.Enabled = boolNetworkAvailable
                End If

                ' This loop only ever enables the cleanup button. Once any project can clean up
                ' its local folder, the button stays enabled.
                If Not btnCleanupAllServerProjects.Enabled AndAlso qtProject.CanCleanupLocalProjectFolder Then
                    btnCleanupAllServerProjects.Enabled = True
                End If

                ' The download time is compared in server time against the server check-in and
                ' last-modified-node dates. If either is later, the project needs downloading.
                Dim lastDownloaded As Date = qtProject.LastDownloadedDataST
                If IsNotEmptyDate(lastDownloaded) Then
                    Dim lastDownloadedLocal As Date = VeltaLiaDatabase.ServerDateToLocalDate(lastDownloaded)
                    If lastDownloaded < qtProject.ServerLastCheckInDate(boolNetworkAvailable) OrElse
                        lastDownloaded < qtProject.ServerLastModifiedNodeDate Then
                        qtProject.NeedsDownloading = True
                    End If
                End If

                ' The checkout column reads "user on computer". When no computer name is recorded,
                ' it shows just the user.
                If qtProject.CheckoutUserName <> String.Empty Then
                    lviProject.SubItems.Add(qtProject.CheckoutUserName & IIf(qtProject.CheckoutComputerName <> String.Empty, " on " & qtProject.CheckoutComputerName, "").ToString)
                Else
                    lviProject.SubItems.Add("")
                End If

                If Not IsEmptyDate(qtProject.CheckoutDate) Then
                    lviProject.SubItems.Add(qtProject.CheckoutDate.ToString(DateTimeFormatLocalized(False)))
                Else
                    lviProject.SubItems.Add("")
                End If

                ' Only projects with local files over zero bytes get a size cell, and those sizes
                ' are added to the running total. The same error string is passed in here.
                Dim l As Long = qtProject.TotalLocalFileSize(True, False, strServerError)

                If l > 0 Then
                    lviProject.SubItems.Add(StrFormatByteCountMB(l))
                    total += l
                Else
                    lviProject.SubItems.Add("")
                End If

                ' The project is stored on the row, and SelectedServerProject reads it back from
                ' the Tag.
                lviProject.Tag = qtProject

                ServerProjectListViewItems.Add(lviProject)

                ' Only the matching row is remembered here. It is actually selected after
                ' filtering, because the filter decides which rows are in the view.
                If qtProject.ProjectID = intSelectedProjectId Then lviSelectedServerProject = lviProject

            Next

            lvServerProjects.EndUpdate()
            lblNetwork.Enabled = True
            lvServerProjects.Enabled = True
            btnOpenNetworkProject.Enabled = True

            ' The view is sorted by the name column before filtering fills it.
            lvServerProjects.SortByColumn(0, False)

            mvarIgnoreFilterServerProjects = False
            FilterServerProjects()

            ' The previously chosen project is reselected only if it is still among the listed
            ' projects.
            If lviSelectedServerProject IsNot Nothing Then
                lviSelectedServerProject.Selected = True
                lviSelectedServerProject.EnsureVisible()
            End If
            lvServerProjects.Select()
            lvServerProjects.Focus()
            ' The summed local size of the listed server projects is stored on the form.
            TotalLocalFileSize = total
            SetEnabledServerButtons()
        End If

        mvarIgnoreFilterServerProjects = False
        SwForm.HourglassOff(Me, False)

    End Sub

    ''' <summary>
    ''' Performs a full refresh of both lists. The local list must be read first, because the server
    ''' rebuild uses its server-locale entries.
    ''' </summary>
    Public Sub PopulateListViews()
        SwForm.HourglassOn(Me)

        ProjectsInLocalFolderList = VeltaLiaProjectList.GetLocalProjectList
        LoadLocalProjetsListView()
        LoadServerProjectsListView(True)

        UpdateLocalFileSizeControls()

        SwForm.HourglassOff(Me, False)

    End Sub

    ''' <summary>
    ''' Shows up to two reminders: one for server projects flagged NeedsUploading, and one counting
    ''' local-only projects the user may upload. Nothing is shown when the network is down, when the
    ''' global ini switch is on, or when either list is missing.
    ''' </summary>
    Public Sub CheckIfProjectUploadsRequired()
        'do nothing if no network access
        If Not VeltaLiaGlobals.Current.NetworkAvailable(False) Then
            ' do not tell user if project needs uploading (perhaps offline for more than 24 hours) if
            ' there is no network to upload to ...
            Exit Sub
        End If

        Dim ini As SwIniFile = VeltaLiaGlobals.Current.IniFile
        If ini.ReadBoolean("Settings", "DoNotCheckIfProjectUploadRequired", False) Then Exit Sub

        ' NeedsUploading is set by LoadServerProjectsListView. This check is only meaningful after
        ' that method has run.
        If ServerProjects Is Nothing Then Exit Sub
        If ProjectsInLocalFolderList Is Nothing Then Exit Sub

        '******************************************************************************
        '* FIRST - check server projects
        '******************************************************************************

        Dim serverProjectsWithNewData As New VeltaLiaProjectList
        ' Only server-locale projects are checked. A project is skipped if its own ini file sets
        ' the same opt-out switch.
        Dim serverProjectList As VeltaLiaProjectList = ServerProjects.GetProjectsByLocale(VeltaLiaProjectLocale.Server)

        For Each project As Qt.Node.Projects.VeltaLiaProject In serverProjectList
            Dim projectIni As SwIniFile = project.IniFile
            If projectIni.ReadBoolean("Settings", "DoNotCheckIfProjectUploadRequired", False) Then
            ElseIf Not project.NeedsUploading Then
            Else
                serverProjectsWithNewData.Add(project)
            End If
        Next
        If serverProjectsWithNewData.Count > 0 Then
            ' Each reminder is shown in its own message box only when its count is above zero.
            ' With both counts non-zero the user sees two boxes, the server one first.
            Dim message As String = "There " & StrIsArePlural(serverProjectsWithNewData.Count, "server project", "s") & " that may have changes that need to be uploaded to the server." & vbCrLf & vbCrLf &
                                    "Please upload the changes to the server at your convenience." & vbCrLf & vbCrLf & "• Projects needing uploading show a red date (or 'NEVER') in the 'Last Uploaded' column." & vbCrLf &
                                    "• To sort by projects that need uploading, click the heading of the 'Last Uploaded' column." & vbCrLf &
                                    "• To check for and upload changes, right-click on a project in the list and select 'Upload Changes'."
            VeltaLiaMessageBox.ShowMessage(message, False, "")
        End If

        '******************************************************************************
        '* SECOND - check local projects
        '******************************************************************************

        Dim qtProjects As VeltaLiaProjectList = ProjectsInLocalFolderList.GetProjectsByLocale(VeltaLiaProjectLocale.Local)

        ' changes by another user will only be uploaded by this user if this user
        ' has upload permissions

        Dim numProjectsCurrentUserMustUpload As Integer = 0

        ' Every local project without the opt-out counts if the user holds UploadData permission
        ' on it. Projects the user cannot upload are ignored rather than reported.
        For Each project As Qt.Node.Projects.VeltaLiaProject In qtProjects
            Dim projectIni As SwIniFile = project.IniFile
            If projectIni.ReadBoolean("Settings", "DoNotCheckIfProjectUploadRequired", False) Then
            ElseIf VeltaLiaProjectPermissions.HasProjectPermission(VeltaLiaGlobals.Current.CurrentUser, project, VeltaLiaProjectPermissionAction.UploadData) Then
                numProjectsCurrentUserMustUpload += 1
            Else
                ' ignore other users changes
            End If
        Next

        ' create generic message
        If numProjectsCurrentUserMustUpload > 0 Then
            Dim message As String
            message = "There " & StrIsArePlural(numProjectsCurrentUserMustUpload, "local project", "s") & " that have not been uploaded to the server." & vbCrLf & vbCrLf &
                "Please upload " & StrItThem(numProjectsCurrentUserMustUpload) & " to the server at your convenience."

            VeltaLiaMessageBox.ShowMessage(message, False, "")
        End If

    End Sub

    ''' <summary>
    ''' Resolves the launch command to a project. A positive ProjectId opens it as a server project
    ''' using the Checkout flag, and anything else opens it locally. On the server path strError
    ''' keeps whatever GetQtProject set. On the local path it is replaced by OpenLocalProject's
    ''' result. The project is returned even when opening reports an error.
    ''' </summary>
    Public Function OpenProject(launch As VeltaLiaLaunchCommands, ByRef strError As String) As VeltaLiaProject
        Dim project As VeltaLiaProject = launch.GetQtProject(strError)

        If project Is Nothing Then
            'Unable to open the project
        ElseIf launch.ProjectId > 0 Then
            'Open a server project
            OpenServerProject(project, launch.Checkout)
        Else
            'Open a local project.
            strError = OpenLocalProject(project)
        End If
        Return project
    End Function

#End Region

#Region " Local "

    ''' <summary>
    ''' Returns the project behind the first selected local row, taken from the Tag, or Nothing when
    ''' no row is selected.
    ''' </summary>
    Public ReadOnly Property SelectedLocalProject As VeltaLiaProject
        Get
            If lvLocalProjects.SelectedItems.Count > 0 Then
                Return CType(lvLocalProjects.SelectedItems(0).Tag, VeltaLiaProject)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        ShowNewProjectForm()
    End Sub

    ''' <summary>
    ''' Shows the new-project dialog and, on OK, creates a project either from scratch or as a copy
    ''' of a server project. It then saves it locally, records a recent-project shortcut and opens
    ''' it in the studio. Returns the dialog's result.
    ''' </summary>
    Public Function ShowNewProjectForm() As DialogResult
        Dim strError As String = String.Empty
        ' Hover handling is switched off while the modal dialog is up, and reset at the
        ' ErrorDisplay label.
        DisableHover = True
        Dim form As New VeltaLiaFormNewProject
        ' Keeps a reference to the dialog on the form.
        mvarNewProjectForm = form
        form.Initialize(lvLocalProjects.SmallImageList)
        Dim dr As DialogResult = form.ShowDialog
        If dr <> DialogResult.OK Then

        Else
            Dim qtProject As VeltaLiaProject = Nothing
            Dim projectProperties As New Aldenor.Qt.Node.Projects.VeltaLiaProject.VeltaLiaProjectCreateNewProjectProperties(form, VeltaLiaProject.VeltaLiaProjectCreateNewLocalProjectAction.Properties)

            ' next render and save the new project
            Dim intDuplicateId As Integer = form.ProjectIdToDuplicate
            ' A zero ProjectIdToDuplicate means no copy was requested, so a blank project is built
            ' from the dialog's properties.
            If intDuplicateId = 0 Then
                qtProject = VeltaLiaProject.CreateNewLocalProject(projectProperties, strError)
                If qtProject Is Nothing Then GoTo ErrorDisplay 'show error
            Else
                'Create new project as a duplicate of an existing project and overlay deltas for the initial estimate model
                If ServerProjects Is Nothing Then
                    strError = "Unable to copy existing project: Unable to find get Server Project List"
                    GoTo ErrorDisplay
                End If
                Dim project As VeltaLiaProject = ServerProjects.FindProjectById(intDuplicateId)
                If project Is Nothing Then
                    strError = "Unable to copy existing project: Unable to find project to duplicate in Server Project List"
                    GoTo ErrorDisplay
                End If
                ' The action is switched to DuplicateAsNew before the copy is made, so that the
                ' properties object describes a duplicate rather than new properties.
                projectProperties.Action = VeltaLiaProject.VeltaLiaProjectCreateNewLocalProjectAction.DuplicateAsNew
                qtProject = VeltaLiaProject.DuplicateServerProjectAsNewLocalProject(project, form.ProjectName.Trim, projectProperties, True, False, strError)
                If qtProject Is Nothing Then GoTo ErrorDisplay
                ' Only quotes and express order proposals get the selected estimate model
                ' overlaid, and only when a template name is set.
                If qtProject.ProjectType = VeltaLiaProjectType.Quote OrElse qtProject.ProjectType = VeltaLiaProjectType.ExpressOrderProposal Then
                    ' Convert default estimate model to project overlay deltas (for properties - linked XRef's are created on demand and not saved to the Initial Estimate at this point.
                    If CreateNewEstimateTemplateName <> String.Empty Then qtProject.OverlaySelectedEstimateModelForNewProject()
                End If
            End If

            ' The project is saved to the local folder before the shortcut is written and the
            ' studio loads it.
            qtProject.SaveProjectToLocalFolder(Nothing)

            SaveRecentProjectShortcut(qtProject)

            LoadStudio(qtProject)
        End If

' Both the error jumps and the normal path reach this label, so DisableHover is reset on every
' path.
ErrorDisplay:

        DisableHover = False
        VeltaLiaMessageBox.ShowError(strError, "", False, "")

        Return dr
    End Function

    ''' <summary>
    ''' Imports a project through its own dialog. On OK the project is opened in the studio and its
    ''' root project node is expanded.
    ''' </summary>
    Private Sub btnImportDs2005_Click(sender As Object, e As EventArgs) Handles btnImportDs2005.Click

        DisableHover = True

        Dim form As New VeltaLiaFormImportDs2005Project
        form.Initialize()
        Dim dr As DialogResult = form.ShowDialog
        If dr = DialogResult.OK Then
            Dim project As VeltaLiaProject = form.Project
            LoadStudio(project)
            project.ProjectGraph.RootProject.Expand(False)
        End If

        DisableHover = False

    End Sub

    Private Sub btnOpenLocalProject_Click(sender As Object, e As EventArgs) Handles btnOpenLocalProject.Click
        OpenSelectedLocalProject(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Has an event-handler signature so that it can serve as the Open Project context-menu
    ''' handler. Does nothing when no local row is selected.
    ''' </summary>
    Private Sub OpenSelectedLocalProject(sender As Object, e As EventArgs)
        Dim strError As String = String.Empty

        If SelectedLocalProject Is Nothing Then Exit Sub

        strError = OpenLocalProject(SelectedLocalProject)

        If strError <> String.Empty Then
        End If

        If strError <> String.Empty Then
            Dim strMessage As String = "Unable to Open Project: " & strError
            VeltaLiaMessageBox.ShowError(strMessage, "", False, "")
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string on success or when the project is already open in another studio;
    ''' otherwise it returns the error text. When the project is open elsewhere, nothing is loaded
    ''' and no error is returned.
    ''' </summary>
    Public Function OpenLocalProject(qtProject As VeltaLiaProject) As String
        Dim strError As String = String.Empty

        SwForm.HourglassOn(Me)

        ' Load the latest version of the project's data model from the local store
        If IsProjectOpenInOtherStudio(qtProject) Then
        Else
            strError = qtProject.OpenLocalProject()
            ' On error, the studio load and the shortcut are skipped, and only the hourglass is
            ' turned off.
            If strError <> String.Empty Then GoTo ErrorDisplay
            LoadStudio(qtProject)

            ' add shortcut of project to studio's StudioShortcutsDirectory, if it exists
            ' - this allows automatic creation of a shortcut to the project that is located
            '   in the same folder as the Studio launch icon ...
            SaveRecentProjectShortcut(qtProject)
        End If
ErrorDisplay:
        SwForm.HourglassOff(Me, False)
        Return strError
    End Function

    ''' <summary>
    ''' Stamping LastOpenedLT here is what LoadServerProjectsListView later compares with the last
    ''' upload time to flag NeedsUploading.
    ''' </summary>
    Public Sub LoadStudio(qtProject As VeltaLiaProject)
        qtProject.LastOpenedLT = Now()
        ' Show the new/current studio with focus on the new/open project
        frmMain.LoadProject(qtProject)
    End Sub

    Private Sub btnAddToServer_Click(sender As Object, e As EventArgs) Handles btnAddToServer.Click
        AddProjectToServer(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Also serves as the context-menu handler. The lists are refreshed after the upload attempt
    ''' whether or not it failed.
    ''' </summary>
    Private Sub AddProjectToServer(sender As Object, e As EventArgs)
        If SelectedLocalProject Is Nothing Then Exit Sub

        Dim strError As String = VeltaLiaProjectManager.AddProjectToServer(SelectedLocalProject, True)
        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to upload the project to the server: " & strError, "", False, "")
        End If

        ' For account managers the group tree manager is cleared before the full refresh.
        If VeltaLiaGlobals.Current.CurrentUser.IsAccountManager.Value Then
            ProjectGroupTreeViewManager = Nothing
        End If
        PopulateListViews()
    End Sub

    Private Sub btnDeleteLocalProject_Click(sender As Object, e As EventArgs) Handles btnDeleteLocalProject.Click
        DeleteLocalProject(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Asks the user to confirm, then deletes the selected project's local folder. The local list
    ''' is re-read from disk even if the delete reported an error, so the list matches what is
    ''' actually there.
    ''' </summary>
    Private Sub DeleteLocalProject(sender As Object, e As EventArgs)
        Dim strError As String = String.Empty
        If SelectedLocalProject Is Nothing Then Exit Sub

        ' give user a chance to abort
        If VeltaLiaMessageBox.ShowConfirmMessage("This will permanently delete project '" & SelectedLocalProject.ProjectName & "' and all its files and data",
                               MessageBoxButtons.OKCancel,
                               MessageBoxIcon.Exclamation, False, "") = DialogResult.Cancel Then Exit Sub

        strError = SelectedLocalProject.DeleteLocalProjectFolder
        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to delete the local project: " & strError, "", False, "")
        End If

        ' refresh list of local projects
        ProjectsInLocalFolderList = VeltaLiaProjectList.GetLocalProjectList

        LoadLocalProjetsListView()
    End Sub

    Private Sub lvLocalProjects_DoubleClick(sender As Object, e As EventArgs) Handles lvLocalProjects.DoubleClick
        OpenSelectedLocalProject(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' SelectedIndexChanged has no Handles clause, so a click is what updates the buttons and
    ''' rebuilds the context menu.
    ''' </summary>
    Private Sub lvLocalProjects_Click(sender As Object, e As EventArgs) Handles lvLocalProjects.Click
        lvLocalProjects_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub lvLocalProjects_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' enable/disable buttons
        SetEnabledLocalButtons()
        CreateLocalProjectContextMenu()
    End Sub

    ''' <summary>
    ''' Open, Add to Server and Delete are enabled only while a local row is selected.
    ''' </summary>
    Private Sub SetEnabledLocalButtons()
        Dim boolEnabled As Boolean = (lvLocalProjects.SelectedItems.Count > 0)

        btnOpenLocalProject.Enabled = boolEnabled
        btnAddToServer.Enabled = boolEnabled
        btnDeleteLocalProject.Enabled = boolEnabled

    End Sub

    Private Sub btnHideLocalProjects_Click(sender As Object, e As EventArgs) Handles btnHideLocalProjects.Click
        ' Collapsing Panel1 hides the local list. The view button is visible only while it is
        ' collapsed.
        scLists.Panel1Collapsed = True
        btnViewLocalProjects.Visible = True
    End Sub

    Private Sub btnViewLocalProjects_Click(sender As Object, e As EventArgs) Handles btnViewLocalProjects.Click
        scLists.Panel1Collapsed = False
        btnViewLocalProjects.Visible = False
    End Sub

    Private Sub txtFilterLocalProjects_TextChanged(sender As Object, e As EventArgs) Handles txtFilterLocalProjects.TextChanged
        FilterLocalProjects()
    End Sub

    ''' <summary>
    ''' Rebuilds the visible local rows from the LocalProjectListViewItems master list, using the
    ''' lower-cased filter text. The flag stops a nested call from starting a second rebuild.
    ''' </summary>
    Private Sub FilterLocalProjects()
        If mvarIgnoreFilterLocalProjects Then Exit Sub

        SwForm.HourglassOn(Me)

        mvarIgnoreFilterLocalProjects = True

        Dim filter As String = txtFilterLocalProjects.Text.ToLower
        Dim filteredProjects As List(Of ListViewItem) = VeltaLiaProjectList.FilterProjectListViewItems(LocalProjectListViewItems,
                                                                                                   filter,
                                                                                                   Nothing,
                                                                                                   False, VeltaLiaProjectList.FilterProjectTemplates.Unset)
        lvLocalProjects.BeginUpdate()
        lvLocalProjects.Items.Clear()
        ' Sorting is turned off while rows are added, so they are not re-sorted on each Add.
        ' Setting it back to Ascending sorts the list once at the end.
        lvLocalProjects.Sorting = SortOrder.None

        For Each lviProject As ListViewItem In filteredProjects
            lvLocalProjects.Items.Add(lviProject)
        Next

        lvLocalProjects.Sorting = SortOrder.Ascending
        lvLocalProjects.EndUpdate()

        mvarIgnoreFilterLocalProjects = False

        SwForm.HourglassOff(Me, False)
    End Sub

    ''' <summary>
    ''' Rebuilds the local list's context menu for the current selection. With no selection the list
    ''' gets no menu.
    ''' </summary>
    Private Sub CreateLocalProjectContextMenu()

        Dim hasItems As Boolean = (SelectedLocalProject IsNot Nothing)
        If Not hasItems Then
            lvLocalProjects.ContextMenuStrip = Nothing
        Else
            Dim selectedProject As VeltaLiaProject = SelectedLocalProject
            '
            ' initialize menu
            '
            Dim contextMenu As ContextMenuStrip = Me.mnuServerProjectContext
            contextMenu.Items.Clear()

            contextMenu.Items.Add("Open Project", Nothing, AddressOf OpenSelectedLocalProject)
            ' project executables - view shortcuts to Studio
            contextMenu.Items.Add("Create Studio Shortcut", Nothing, AddressOf mnuLocalProjectContext_CreateShortcut)
            contextMenu.Items.Add("Add to Favorites", Nothing, AddressOf mnuLocalProjectContext_AddToFavorites)
            ' AddToolBarSeparator adds a separator only after a non-separator item, so consecutive
            ' groups never produce doubled separators.
            AddToolBarSeparator(contextMenu.Items)

            ' upload button. Upload is always possible for a local project (if it is to be uploaded)
            contextMenu.Items.Add("Add Project To Server...", Nothing, AddressOf AddProjectToServer)
            AddToolBarSeparator(contextMenu.Items)
            ' Local project management operations that create a new local project

            contextMenu.Items.Add("Duplicate Project...", Nothing, AddressOf DuplicateLocalProject)
            contextMenu.Items.Add("View Previous Project Versions...", Nothing, AddressOf mnuLocalProjectContextVerMgmt_Click)
            AddToolBarSeparator(contextMenu.Items)
            ''-------------------------------------------------------------------------------
            ' Project deletion..., etc.
            ''-------------------------------------------------------------------------------

            contextMenu.Items.Add("Delete Project", Nothing, AddressOf DeleteLocalProject)

            ' The Admin submenu is added only when the IsSeBranch flag is set and the user is an
            ' account manager.
            If Aldenor.Qt.VeltaLiaGlobals.Current.IsSeBranch AndAlso VeltaLiaGlobals.Current.CurrentUser.IsAccountManager.Value Then

                ' START - ADMIN ITEMS
                AddToolBarSeparator(contextMenu.Items)

                ' add new   --- Is only be used to correct badly managed projects.
                Dim newObjectMenu = New ToolStripMenuItem("Admin")
                contextMenu.Items.Add(newObjectMenu)

                Dim adminObject As ToolStripItem
                ' The label reflects the project's current ini switch, offering the opposite
                ' setting. The project is put on the menu item's Tag for ChangeProjectUploadCheck.
                If (selectedProject.IniFile.ReadBoolean("Settings", "DoNotCheckIfProjectUploadRequired", False)) Then
                    'ADMIN: Ensure that User is Asked to upload changes on Open.
                    adminObject = newObjectMenu.DropDownItems.Add("Ensure Project Upload Check", Nothing, AddressOf ChangeProjectUploadCheck)
                Else
                    'ADMIN: Ensure that User is NOT Asked to upload changes on Open.
                    adminObject = newObjectMenu.DropDownItems.Add("Prevent Project Upload Check", Nothing, AddressOf ChangeProjectUploadCheck)
                End If
                adminObject.Tag = selectedProject
            End If

            ' finally, remove unwanted seperator items if necessary

            RemoveDanglingSeperators(contextMenu.Items)

            If contextMenu.Items.Count > 0 Then
                lvLocalProjects.ContextMenuStrip = contextMenu
            Else
                lvLocalProjects.ContextMenuStrip = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves a shortcut for the selected local project to the Custom shortcut folder. The Favorites
    ''' handler below differs only in the folder it uses.
    ''' </summary>
    Private Sub mnuLocalProjectContext_CreateShortcut(sender As Object, e As System.EventArgs)
        SaveProjectShortcutToFolder(SelectedLocalProject, ShortcutFolder.Custom)
    End Sub

    Private Sub mnuLocalProjectContext_AddToFavorites(sender As Object, e As System.EventArgs)
        SaveProjectShortcutToFolder(SelectedLocalProject, ShortcutFolder.Favorites)
    End Sub


#End Region

#Region " Server "

    ''' <summary>
    ''' Returns the first selected server row itself, or Nothing when no row is selected.
    ''' </summary>
    Public ReadOnly Property SelectedServerProjectLvi As ListViewItem
        Get
            If lvServerProjects.SelectedItems.Count > 0 Then
                Return lvServerProjects.SelectedItems(0)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the project stored in the Tag of the first selected server row, or Nothing when none
    ''' is selected.
    ''' </summary>
    Public ReadOnly Property SelectedServerProject As VeltaLiaProject
        Get
            If lvServerProjects.SelectedItems.Count > 0 Then
                Return CType(lvServerProjects.SelectedItems(0).Tag, VeltaLiaProject)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Private Sub btnOpenNetworkProject_Click(sender As Object, e As EventArgs) Handles btnOpenNetworkProject.Click
        OpenServerProject()
    End Sub

    Private Sub lvServerProjects_DoubleClick(sender As Object, e As EventArgs) Handles lvServerProjects.DoubleClick
        OpenServerProject()
    End Sub

    ''' <summary>
    ''' Has no Handles clause. It runs from the Click handler below, refreshing both the buttons and
    ''' the context menu.
    ''' </summary>
    Private Sub lvServerProjects_SelectedIndexChanged(sender As Object, e As EventArgs)
        SetEnabledServerButtons()
        CreateServerProjectContextMenu()
    End Sub

    Private Sub lvServerProjects_Click(sender As Object, e As EventArgs) Handles lvServerProjects.Click
        lvServerProjects_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub btnUploadAll_Click(sender As Object, e As EventArgs) Handles btnUploadAll.Click
        UploadAll()
    End Sub

    Private Sub btnCleanupAllServerProjects_Click(sender As Object, e As EventArgs) Handles btnCleanupAllServerProjects.Click
        CleanupLocalFiles(True)
    End Sub

    ''' <summary>
    ''' Enter opens the selected server project, the same as double-click and the Open button.
    ''' </summary>
    Private Sub lvServerProjects_KeyDown(sender As Object, e As KeyEventArgs) Handles lvServerProjects.KeyDown
        If e.KeyCode = Keys.Enter Then
            OpenServerProject()
        End If
    End Sub

    Private Sub lnkDisconnectedReasons_LinkClicked(sender As Object, e As EventArgs) Handles lnkDisconnectedReasons.Click
        DisableHover = True
        Dim form As New VeltaLiaFormConnectivity
        form.Initialize()
        form.ShowDialog()
        ' The colon puts both calls on the If line, so both the reload and the status update run
        ' only when the network is available after the dialog closes.
        If VeltaLiaGlobals.Current.NetworkAvailable(False) Then LoadServerProjectsListView(True) : UpdateBasedOnConnectionStatus()
        DisableHover = False
    End Sub
#End Region

    ''' <summary>
    ''' Adds nothing to an empty collection, and adds nothing after an item that already is a
    ''' separator or a subclass of one.
    ''' </summary>
    Private Sub AddToolBarSeparator(listMenuItems As ToolStripItemCollection)
        If listMenuItems.Count = 0 Then Exit Sub
        If SwType.IsSameClassOrSubclass(listMenuItems(listMenuItems.Count - 1), GetType(ToolStripSeparator)) Then Exit Sub
        listMenuItems.Add(New ToolStripSeparator)
    End Sub

    ''' <summary>
    ''' Removes separators from the end until the last item is something else. For example, [Open,
    ''' Separator, Delete, Separator] becomes [Open, Separator, Delete].
    ''' </summary>
    Private Sub RemoveDanglingSeperators(listMenuItems As ToolStripItemCollection)
        If listMenuItems.Count < 1 Then Exit Sub
        While SwType.IsSameClassOrSubclass(listMenuItems(listMenuItems.Count - 1), GetType(ToolStripSeparator))
            listMenuItems.RemoveAt(listMenuItems.Count - 1)
        End While
    End Sub

End Class
