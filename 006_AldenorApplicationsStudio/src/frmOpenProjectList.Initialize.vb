' Sets up and tears down a project-opening dialog. Initialize restores layout, filters and
' visibility from the "Dialogs" section of the INI file, wires event handlers, fills the list
' views and then adjusts the form to the network state. FormClosing writes those same keys back.
' The project group tree manager is built lazily on the first read of ProjectGroupTreeViewManager:
' it loads server projects once, restores the tree state and attaches the tree handlers. Setting
' the property to Nothing detaches those handlers so that the next read rebuilds everything.
' LoadLocalProjetsListView rebuilds the local list, and UpdateProjectPermissions refreshes
' permission files once after enforcement is switched on.
Imports System.Drawing.Printing
Imports Aldenor.Drawing
Imports Aldenor.Qt
Imports Aldenor.Qt.Net
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.Server.Accounts
Imports Aldenor.Qt.Server.Projects
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Windows.Forms

Partial Public Class frmOpenProjectList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Initialize resets this to False. Only UpdateBasedOnConnectionStatus sets it to True, when
    ''' the network is available and the database version is at least 1.1.3. Initialize reads it
    ''' afterwards to decide whether the template filter combo is shown.
    ''' </summary>
    Private Property EnableNewProjectTemplates As Boolean
    Private Property IsInitialized As Boolean

    ''' <summary>
    ''' When True, Initialize shows the local projects panel whatever the saved HideLocalProjects
    ''' value is.
    ''' </summary>
    Public Property ForceShowLocalProjects As Boolean

    Public Property ProjectGroupTreeViewManager As VeltaLiaProjectGroupTreeViewManager
        Get
            ' Collects errors from loading the server project list and from initializing the
            ' manager, then passes them to the warning box in one call.
            Dim errorMessage As String = String.Empty

            ' Lazy creation: after the first read, every later read returns the same manager until
            ' the setter is given Nothing.
            If mvarProjectGroupTreeViewManager IsNot Nothing Then Return mvarProjectGroupTreeViewManager

            mvarProjectGroupTreeViewManager = New VeltaLiaProjectGroupTreeViewManager

            ' The server project list is fetched only when ServerProjects is empty, so a rebuilt
            ' manager reuses the list already loaded. Projects already cached locally with the
            ' server locale are passed into the fetch.
            If ServerProjects Is Nothing Then ServerProjects = VeltaLiaProjectList.GetServerProjectList(
                                errorMessage, ProjectsInLocalFolderList.GetProjectsByLocale(VeltaLiaProjectLocale.ServerProjects))

            mvarProjectGroupTreeViewManager.Initialize(tvProjectGroups, ServerProjects, False, errorMessage)

            SwMessageBox.ShowWarning(errorMessage)

            ' These keys must be built the same way as in FormClosing; otherwise the saved
            ' expansion, check and selection state would never be found again.
            Dim modulePrefix As String = Me.GetType().Name & "."
            Dim iniKeyExpanded As String = modulePrefix & "ExpandedProjectGroups"
            Dim iniKeyChecked As String = modulePrefix & "CheckedProjectGroups"
            Dim iniKeySelected As String = modulePrefix & "SelectedProjectGroup"

            ' For a remote login, the account number is appended so each remote customer keeps
            ' separate tree state. For example, account 42 gives
            ' "frmOpenProjectList.CheckedProjectGroups42".
            If VeltaLiaGlobals.Current.IsRemotelyLogin Then
                iniKeyExpanded &= VeltaLiaGlobals.Current.RemoteCustomerAccountNumber.ToString
                iniKeyChecked &= VeltaLiaGlobals.Current.RemoteCustomerAccountNumber.ToString
                iniKeySelected &= VeltaLiaGlobals.Current.RemoteCustomerAccountNumber.ToString
            End If

            ' A missing key yields an empty string, which is passed to the manager to expand,
            ' check or select.
            mvarProjectGroupTreeViewManager.ExpandTree(VeltaLiaGlobals.Current.IniFile.ReadEntry("Dialogs", iniKeyExpanded, "", False))
            mvarProjectGroupTreeViewManager.CheckTree(VeltaLiaGlobals.Current.IniFile.ReadEntry("Dialogs", iniKeyChecked, "", False))
            mvarProjectGroupTreeViewManager.SetSelectedProjectGroup(VeltaLiaGlobals.Current.IniFile.ReadEntry("Dialogs", iniKeySelected, "", False))

            ' Handlers are attached only after the saved state has been applied, so these
            ' programmatic expand, check and select calls do not reach them.
            AddHandler tvProjectGroups.AfterSelect, AddressOf tvProjectGroups_AfterSelect
            AddHandler tvProjectGroups.AfterCheck, AddressOf tvProjectGroups_AfterCheck

            Return mvarProjectGroupTreeViewManager
        End Get

        Set(ByVal value As VeltaLiaProjectGroupTreeViewManager)
            ' Detaching on Nothing stops the next getter call from subscribing the same handlers a
            ' second time. A non-Nothing value is stored without attaching any handlers.
            If value Is Nothing Then
                RemoveHandler tvProjectGroups.AfterSelect, AddressOf tvProjectGroups_AfterSelect
                RemoveHandler tvProjectGroups.AfterCheck, AddressOf tvProjectGroups_AfterCheck
            End If

            mvarProjectGroupTreeViewManager = value
        End Set
    End Property

    Private Sub frmOpenProjectList_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The returned prefix is the one Initialize gets from LoadFormSizeFromIniFile, so each key
        ' written here matches the key read on load.
        Dim modulePrefix As String = Windows.Forms.SwForm.SaveFormSizeToIniFile(Me, VeltaLiaGlobals.Current.IniFile, "")

        VeltaLiaGlobals.Current.IniFile.WriteEntry("Dialogs", modulePrefix & "ShowQuotaUsage", optShowQuotaUsage.Checked.ToString)
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Dialogs", modulePrefix & "HideLocalProjects", scLists.Panel1Collapsed.ToString)
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Dialogs", modulePrefix & "IncludeChildProjects", chkIncludeChildProjects.Checked.ToString)
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Dialogs", modulePrefix & "FilterProjectsByGroup", chkShowProjectGroups.Checked.ToString)
        ' Panel4's width is stored under the splitter distance key, and Initialize reads it back
        ' into Panel4.Width.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Dialogs", modulePrefix & "ProjectsByGroupSplitterDistance", Panel4.Width.ToString)

        Aldenor.Windows.Forms.SwListView.SaveColumnWidthsToIniFile(Me, lvServerProjects, VeltaLiaGlobals.Current.IniFile)
        Aldenor.Windows.Forms.SwListView.SaveColumnWidthsToIniFile(Me, lvLocalProjects, VeltaLiaGlobals.Current.IniFile)

        ' State is saved only when the tree has nodes. The first node stands in for a missing
        ' selection so that SelectedNode.FullPath can be read.
        If tvProjectGroups.Nodes.Count > 0 Then
            If tvProjectGroups.SelectedNode Is Nothing Then tvProjectGroups.SelectedNode = tvProjectGroups.Nodes(0)

            Dim iniKeySelected As String = modulePrefix & "SelectedProjectGroup"
            Dim iniKeyExpanded As String = modulePrefix & "ExpandedProjectGroups"
            Dim iniKeyChecked As String = modulePrefix & "CheckedProjectGroups"

            If VeltaLiaGlobals.Current.IsRemotelyLogin Then
                iniKeySelected &= VeltaLiaGlobals.Current.RemoteCustomerAccountNumber.ToString
                iniKeyExpanded &= VeltaLiaGlobals.Current.RemoteCustomerAccountNumber.ToString
                iniKeyChecked &= VeltaLiaGlobals.Current.RemoteCustomerAccountNumber.ToString
            End If

            VeltaLiaGlobals.Current.IniFile.WriteEntry("Dialogs", iniKeySelected, tvProjectGroups.SelectedNode.FullPath)
            ' Reading ProjectGroupTreeViewManager here builds the manager, and loads server
            ' projects, if nothing has read it yet.
            VeltaLiaGlobals.Current.IniFile.WriteEntry("Dialogs", iniKeyExpanded, ProjectGroupTreeViewManager.GetExpandedTreeNodeIds)
            VeltaLiaGlobals.Current.IniFile.WriteEntry("Dialogs", iniKeyChecked, ProjectGroupTreeViewManager.GetCheckedTreeNodeIds)
        End If
    End Sub

    Public Function Initialize() As String
        Dim errorMessage As String = String.Empty

        ' Clearing the manager detaches the tree handlers and forces a full rebuild the next time
        ' the property is read.
        ProjectGroupTreeViewManager = Nothing

        VeltaLiaGlobals.SetFormIconToStudioIcon(Me)

        ' The project groups button appears only for an account manager while the SQL server is
        ' reachable.
        btnProjectGroups.Visible = VeltaLiaGlobals.Current.CurrentUser.IsAccountManager.Value AndAlso VeltaLiaGlobals.Current.SqlServerAvailable(False)

        Dim modulePrefix As String = Windows.Forms.SwForm.LoadFormSizeFromIniFile(Me, VeltaLiaGlobals.Current.IniFile, "")

        If VeltaLiaGlobals.Current.IniFile.ReadBoolean("Dialogs", modulePrefix & "ShowQuotaUsage", False) Then optShowQuotaUsage.Checked = True

        Aldenor.Windows.Forms.SwListView.LoadColumnWidthsFromIniFile(Me, lvServerProjects, VeltaLiaGlobals.Current.IniFile, 0)
        Aldenor.Windows.Forms.SwListView.LoadColumnWidthsFromIniFile(Me, lvLocalProjects, VeltaLiaGlobals.Current.IniFile, 0)

        Dim localProjectsVisible As Boolean

        ' The default of True means the local panel starts hidden when nothing has been saved yet.
        ' ForceShowLocalProjects overrides the saved value.
        If Not ForceShowLocalProjects Then localProjectsVisible = Not VeltaLiaGlobals.Current.IniFile.ReadBoolean("Dialogs", modulePrefix & "HideLocalProjects", True) _
        Else localProjectsVisible = True

        ' The view-local button is shown only while the local panel is collapsed, so the user can
        ' always reopen it.
        If localProjectsVisible Then
            scLists.Panel1Collapsed = False
            btnViewLocalProjects.Visible = False
        Else
            scLists.Panel1Collapsed = True
            btnViewLocalProjects.Visible = True
        End If

        chkIncludeChildProjects.Checked = VeltaLiaGlobals.Current.IniFile.ReadBoolean("Dialogs", modulePrefix & "IncludeChildProjects", True)
        chkShowProjectGroups.Checked = VeltaLiaGlobals.Current.IniFile.ReadBoolean("Dialogs", modulePrefix & "FilterProjectsByGroup", False)
        Panel4.Width = VeltaLiaGlobals.Current.IniFile.ReadInteger("Dialogs", modulePrefix & "ProjectsByGroupSplitterDistance", Panel4.Width)

        ' The group tree splitter and panel follow the restored checkbox; the checkbox handler is
        ' not attached yet, so setting them here does not run it.
        splProjectGroups.Visible = chkShowProjectGroups.Checked
        Panel4.Visible = chkShowProjectGroups.Checked

        ' Images are assigned only when a studio form exists; otherwise the controls keep whatever
        ' images they already have.
        If VeltaLiaGlobals.Current IsNot Nothing AndAlso VeltaLiaGlobals.Current.IStudioForm IsNot Nothing Then
            Dim images = VeltaLiaGlobals.Current.IStudioForm.Images

            lvLocalProjects.SmallImageList = images
            lvServerProjects.SmallImageList = images
            tvProjectGroups.ImageList = images

            mnuServerProjectContext.ImageList = images

            btnCustomerSite.Image = SwImage.MakeTransparent(images.Images("CustomerSite_Normal"))
            btnJob.Image = SwImage.MakeTransparent(images.Images("Job_Normal"))
            btnEstimate.Image = SwImage.MakeTransparent(images.Images("Estimate_Normal"))

            If VeltaLiaGlobals.Current.IsStudio360 Then
                btnDesignerSuite.Image = SwImage.MakeTransparent(images.Images("Design360_Normal"))
                ttNetwork.SetToolTip(Me.btnDesignerSuite, "Show Design360 Projects")
            Else
                btnDesignerSuite.Image = SwImage.MakeTransparent(images.Images("DesignerSuite_Normal"))
            End If

            btnLibrary.Image = SwImage.MakeTransparent(images.Images("Library_Normal"))
        End If

        ' In local-only mode the server panel is collapsed and the local list widened. The delete
        ' button moves into the place of the hidden add-to-server button.
        If VeltaLiaGlobals.Current.LocalOnly Then
            lvLocalProjects.Width = Me.Width - 34
            btnDeleteLocalProject.Left = btnAddToServer.Left
            scLists.Panel2Collapsed = True
            btnAddToServer.Visible = False
            btnHideLocalProjects.Visible = False
        End If

        txtFilterServerProjects.Text = ""
        txtFilterLocalProjects.Text = ""

        ' The handler is detached while the index is reset to 0, so the reset does not trigger it,
        ' and attached again afterwards.
        RemoveHandler cbxIntersectFilter.SelectedIndexChanged, AddressOf cbxIntersectFilter_SelectedIndexChanged
        cbxIntersectFilter.SelectedIndex = 0
        AddHandler cbxIntersectFilter.SelectedIndexChanged, AddressOf cbxIntersectFilter_SelectedIndexChanged

        btnAll.Text = "All"

        Dim typeChecked As Boolean = False

        ' Removing before adding leaves exactly one subscription per toolbar button, even when
        ' Initialize runs more than once. The loop also records whether any type button is already
        ' checked.
        For Each tb In {btnAll, btnCustomerSite, btnJob, btnEstimate, btnDesignerSuite, btnLibrary}
            RemoveHandler tb.CheckedChanged, AddressOf btnProjectTypeFilter_CheckedChanged
            AddHandler tb.CheckedChanged, AddressOf btnProjectTypeFilter_CheckedChanged

            If tb.Checked Then typeChecked = True
        Next

        ' When no type is checked, All is checked. mvarIgnoreFilterServerProjects is True only for
        ' the duration of that assignment.
        If Not typeChecked Then
            mvarIgnoreFilterServerProjects = True
            btnAll.Checked = True
            mvarIgnoreFilterServerProjects = False
        End If

        ' Reset before populating, so that only the connection check that follows can turn
        ' templates on for this run.
        EnableNewProjectTemplates = False
        PopulateListViews()

        Aldenor.Windows.Forms.SwListView.SetMinimumColumnSize(lvLocalProjects, 20)
        Aldenor.Windows.Forms.SwListView.SetMinimumColumnSize(lvServerProjects, 20)

        ' This has to run before the combo visibility below, because it is what may set
        ' EnableNewProjectTemplates.
        UpdateBasedOnConnectionStatus()

        cbxFilterProjectTemplates.Visible = EnableNewProjectTemplates

        ' Each item carries a value: 1 for Hide Templates, 2 for Only Show Templates, 0 for Show
        ' All. Index 0 makes Hide Templates the default.
        cbxFilterProjectTemplates.Items.Clear()
        cbxFilterProjectTemplates.Items.Add(New SwListBoxItem("Hide Templates", 1))
        cbxFilterProjectTemplates.Items.Add(New SwListBoxItem("Only Show Templates", 2))
        cbxFilterProjectTemplates.Items.Add(New SwListBoxItem("Show All", 0))
        cbxFilterProjectTemplates.SelectedIndex = 0

        ' The server filter box gets focus only while the server panel is visible.
        If Not scLists.Panel2Collapsed Then txtFilterServerProjects.Select()

        ' These handlers are attached last, so restoring the checkbox values earlier did not fire
        ' them. Removing before adding prevents duplicate subscriptions.
        RemoveHandler chkIncludeChildProjects.CheckedChanged, AddressOf chkIncludeChildProjects_CheckedChanged
        RemoveHandler chkShowProjectGroups.CheckedChanged, AddressOf chkFilterByGroups_CheckedChanged

        AddHandler chkIncludeChildProjects.CheckedChanged, AddressOf chkIncludeChildProjects_CheckedChanged
        AddHandler chkShowProjectGroups.CheckedChanged, AddressOf chkFilterByGroups_CheckedChanged

        Return errorMessage
    End Function

    Private Sub UpdateBasedOnConnectionStatus()
        ' When connected, stored project permissions are refreshed and template support is
        ' decided. When disconnected, the label turns red and the link explaining why becomes
        ' visible.
        If VeltaLiaGlobals.Current.NetworkAvailable(False) Then
            lblNetwork.Text = "Server Projects"
            lblNetwork.ForeColor = Color.Black
            lnkDisconnectedReasons.Visible = False
            UpdateProjectPermissions()
            EnableNewProjectTemplates = VeltaLiaDatabase.DatabaseVersionIsAtLeast("1.1.3")
        Else
            lblNetwork.Text = "Server Projects - Disconnected Only"
            lblNetwork.ForeColor = Color.Red
            lnkDisconnectedReasons.Visible = True
        End If

        ' Lays the header out left to right from the label's current width: filter label 35 px
        ' after it, text box 6 px after that, link 6 px after that. For example, lblNetwork at
        ' X=10 with width 100 puts lblFilter at X=145.
        lblFilter.Location = New Point(lblNetwork.Location.X + lblNetwork.Width + 35, lblFilter.Location.Y)
        txtFilterServerProjects.Location = New Point(lblFilter.Location.X + lblFilter.Width + 6, txtFilterServerProjects.Location.Y)
        lnkDisconnectedReasons.Location = New Point(txtFilterServerProjects.Location.X + txtFilterServerProjects.Width + 6, lnkDisconnectedReasons.Location.Y)
    End Sub

    Private Sub frmOpenProjectList_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The static flag is set only when the upload check actually runs, so a Shown event that
        ' skips the check leaves it free to run on a later Shown.
        Static shownOnce As Boolean = False

        If shownOnce Then Exit Sub

        If VeltaLiaGlobals.Current.IsSeBranch OrElse VeltaLiaGlobals.Current.IniFile.ReadBoolean("Settings", "CheckIfProjectUploadRequired", False) Then
            CheckIfProjectUploadsRequired()
            shownOnce = True
        End If
    End Sub

    ''' <summary>Updates the permissions file statuses if permissions are enforced, but were previously not enforced.</summary>
    Protected Sub UpdateProjectPermissions()
        Dim errorMessage As String = String.Empty
        Dim progressForm As VeltaLiaProgressForm = Nothing

        ' Runs only on the change from "not previously enforced" in the INI file to enforcement
        ' being on now.
        If Not VeltaLiaGlobals.Current.IniFile.ReadBoolean("Application", "PermissionsPreviouslyEnforced", False) AndAlso VeltaLiaGlobals.Current.EnforcePermissions Then
            Dim projectCount As Integer

            ' Server-locale projects are counted first so the progress bar can be sized to them.
            If ServerProjects IsNot Nothing Then
                For Each project In ServerProjects
                    If project.ProjectLocale = VeltaLiaProjectLocale.ServerProjects Then
                        projectCount += 1
                    End If
                Next
            End If

            If projectCount > 0 Then
                progressForm = New VeltaLiaProgressForm
                progressForm.Initialize(False, True)
                progressForm.Text = "Updating Project Permissions"
                progressForm.MainMessage = "Updating all server project permission tables..."
                progressForm.ResetMainProgress(projectCount)
                progressForm.Show()
                progressForm.ShowOnTop()

                ' Each server project's permissions are loaded from the database and then saved as
                ' encrypted XML. The first error ends the loop.
                For Each project In ServerProjects
                    If project.ProjectLocale = VeltaLiaProjectLocale.ServerProjects Then
                        progressForm.IncrementMainProgress()
                        errorMessage = project.PermissionsManager.LoadFromDatabase()

                        If errorMessage <> String.Empty Then
                            Exit For
                        End If

                        errorMessage = project.PermissionsManager.SaveToEncryptedXml()

                        If errorMessage <> String.Empty Then
                            Exit For
                        End If
                    End If
                Next

                ' On success the progress form is closed here; on error it stays open until the
                ' error branch below closes it.
                If errorMessage = String.Empty Then progressForm.Close()
            End If
        End If

        ' The flag is written only without an error, so a failed update is tried again the next
        ' time. It is also written when there were no server projects at all.
        If errorMessage = String.Empty AndAlso VeltaLiaGlobals.Current.EnforcePermissions Then VeltaLiaGlobals.Current.IniFile.WriteEntry("Application", "PermissionsPreviouslyEnforced", "True")

        If errorMessage <> String.Empty Then
            If progressForm IsNot Nothing Then progressForm.Close()
            VeltaLiaMessageBox.ShowError("Unable to update permissions: " & errorMessage, "", False, "")
            Exit Sub
        End If
    End Sub

    Protected Sub LoadLocalProjetsListView()
        Dim selectedProjectName As String

        ' The selection is remembered by the text of its first column, which is the project name,
        ' so it can be restored after the list is rebuilt.
        If lvLocalProjects.SelectedItems.Count > 0 Then selectedProjectName = lvLocalProjects.SelectedItems.Item(0).SubItems(0).Text Else selectedProjectName = String.Empty
        lvLocalProjects.Items.Clear()

        Dim localProjectsList As VeltaLiaProjectList = ProjectsInLocalFolderList.GetProjectsByLocale(VeltaLiaProjectLocale.LocalProjects)
        Dim listItemToSelect As ListViewItem = Nothing

        For Each project In localProjectsList
            Dim li As New ListViewItem(project.ProjectName, "Project")
            ' Every row gets the same three columns: modified date, then the job number, quote
            ' number or a blank, depending on project type.
            li.SubItems.Add(project.LocalSspFileModifiedDate.ToString(Aldenor.Types.SwDate.DateTimeFormatLocalized(False)))

            If project.ProjectType = VeltaLiaProjectType.Job Then
                li.SubItems.Add(project.JobNumber)
            ElseIf project.ProjectType = VeltaLiaProjectType.Quote Then
                li.SubItems.Add(project.QuoteNumber)
            Else
                li.SubItems.Add("")
            End If

            li.ImageKey = project.DisplayImageName
            li.Tag = project

            lvLocalProjects.Items.Add(li)

            ' If several projects share the selected name, the last one added is the one
            ' reselected.
            If project.ProjectName = selectedProjectName Then
                listItemToSelect = li
            End If
        Next

        ' LocalProjectListViewItems is filled after sorting, so it holds the rows in sorted order.
        lvLocalProjects.SortByColumn(0, False)
        LocalProjectListViewItems = New List(Of ListViewItem)

        For Each item As ListViewItem In lvLocalProjects.Items
            LocalProjectListViewItems.Add(item)
        Next

        If listItemToSelect IsNot Nothing Then
            listItemToSelect.Selected = True
            listItemToSelect.EnsureVisible()
        End If

        lvLocalProjects.Select()
        lvLocalProjects.Focus()

        ' The local buttons are updated last, once the selection has been restored.
        SetEnabledLocalButtons()
    End Sub
End Class
