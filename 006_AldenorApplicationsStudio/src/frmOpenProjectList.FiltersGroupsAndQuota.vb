' Handles the server-project side of the open-project window: deleting, uploading and clearing
' local copies of server projects, filtering the project list by text, type, template and group,
' showing a hover summary, showing local disk or quota usage, and checking other running instances
' for the same open project. Filtering always works from the full set of list items kept in
' ServerProjectListViewItems and rebuilds lvServerProjects from it. The flag
' mvarIgnoreFilterServerProjects is shared by the filter handlers so that batches of control
' changes trigger one reload instead of one per change. DisableHover and HoverTimer are shared by
' the modal dialogs and the hover code so no summary pops up while a dialog is open.
#Region " Imports "

Imports Aldenor.Applications.Studio.frmMain

Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.IO
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Graph

Imports System.Diagnostics.Process
Imports System.IO
Imports System.Collections.Generic

#End Region

Partial Public Class frmOpenProjectList
  Inherits System.Windows.Forms.Form

#Region " Methods - Private "

#Region " Upload / Delete "

  Private Sub DeleteServerProject(sender As Object, e As EventArgs)

    '** First verify that the user really does want to delete this server project

    Dim qtProject As VeltaLiaProject = SelectedServerProject
    ' Nothing selected means nothing to delete, so the user is not asked.
    If qtProject Is Nothing Then Exit Sub
    Dim dlgres As DialogResult = ShowConfirmMessage("Are you sure you want to delete the project " & qtProject.ProjectName & "?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
    If dlgres = DialogResult.Yes Then
      HourglassOn(Me)
      ' An empty result string means success; any other text is the error message shown to the
      ' user.
      Dim strResults As String = VeltaLiaProjectManager.DeleteServerProject(qtProject)
      HourglassOff(Me)
      If strResults = String.Empty Then
        ShowMessage("The project has been deleted.")
      Else
        ShowMessage("The following error occured while trying to delete the project: " & strResults)
      End If
      ' The list is reloaded whether or not the delete worked, so it matches the server either
      ' way.
      LoadServerProjectsListView(True)
    End If

  End Sub

  Private Sub UploadAll()

    '** Upload all the Server Projects that need it

    Dim strResult As String = String.Empty

    Dim dlgProgress As New VeltaLiaProgressForm

    ' Only items currently in lvServerProjects are scanned, so projects hidden by the active
    ' filters are not uploaded.
    Dim lstProjectsToUpload As New List(Of VeltaLiaProject)
    For Each lvi As ListViewItem In lvServerProjects.Items
      Dim qtProject As VeltaLiaProject = lvi.Tag
      If qtProject.NeedsUploading Then lstProjectsToUpload.Add(qtProject)
    Next

    ' With nothing to upload, the progress form is never shown; the jump still goes through the
    ' shared exit code so the "no projects" message appears.
    If lstProjectsToUpload.Count = 0 Then GoTo UploadExit

    dlgProgress.Initialize(False, True)
    dlgProgress.Text = "Uploading Server Projects"
    dlgProgress.MainMessage = "Uploading any changes to server projects..."
    dlgProgress.ResetMainProgress(lstProjectsToUpload.Count)
    dlgProgress.Show()
    dlgProgress.ShowOnTop()

    Dim intProjectsUploaded As Integer = 0
    For Each qtProject As VeltaLiaProject In lstProjectsToUpload
      dlgProgress.IncrementMainProgress()
      ' Abort is checked after the bar advances, so a cancel stops before the next project starts,
      ' not partway through one.
      If dlgProgress.Abort Then
        strResult = "Upload cancelled"
        Exit For
      End If
      strResult = VeltaLiaProjectManager.UploadChangesToServer(qtProject, False, True, True, Nothing)
      ' "Skipped" is treated as neither success nor error: it is cleared so the loop goes on, but
      ' the project is not counted, which is what later produces the "upload individually"
      ' message.
      If strResult = "Skipped" Then
        strResult = String.Empty
      ElseIf strResult = String.Empty Then
        intProjectsUploaded += 1
      Else
        strResult = "Error uploading project '" & qtProject.ProjectName & "': " & strResult
        ' The first real error stops the batch; projects after it are not tried.
        Exit For
      End If
    Next

UploadExit:
    dlgProgress.Close()

    If strResult <> String.Empty Then
      ShowError(strResult)
    Else
      If lstProjectsToUpload.Count = 0 Then
        ShowMessage("There were no projects that needed to be uploaded.")
      Else
        ' Example: 5 projects need uploading, 3 upload and 2 return "Skipped"; the counts 3 and 2
        ' go into the partial-success message below.
        If intProjectsUploaded = lstProjectsToUpload.Count Then
          ShowMessage("Files from " & SwString.StrPlural("project", intProjectsUploaded) & " uploaded successfully.")
        Else
          If intProjectsUploaded = 0 Then
            ShowMessage("There were no projects that could be uploaded without issue." & vbCrLf & "You will need to upload " & SwString.StrPlural("project", lstProjectsToUpload.Count) & " individually to review potential conflicts.")
          Else
            ShowMessage("Files from " & SwString.StrPlural("project", intProjectsUploaded) & " uploaded successfully." & vbCrLf & "You will need to upload " & SwString.StrPlural("project", lstProjectsToUpload.Count - intProjectsUploaded) & " individually to review potential conflicts.")
          End If
        End If
      End If
    End If

    LoadServerProjectsListView(True)

  End Sub

#End Region

#Region " Clean Up Local Files "

  Private Sub CleanupLocalFiles(sender As Object, e As EventArgs)
    ' The menu handler cleans up only the selected project; passing True instead cleans up every
    ' project that allows it.
    CleanupLocalFiles(False)
  End Sub

  Private Sub CleanupLocalFiles(boolCleanUpAll As Boolean)

    '** Delete the local files from currently-selected Server Project

    '** Get the Server Projects Listview item
    Dim strResult As String = String.Empty
    Dim qtProjectList As New VeltaLiaProjectList
    Dim lviSelected As ListViewItem = Nothing
    ' In the all-projects mode only projects whose CanCleanupLocalProjectFolder is true are
    ' collected; in single mode the selected project is added even when it is Nothing, which is
    ' checked below.
    If boolCleanUpAll Then
      If ServerProjects Is Nothing Then
        strResult = "Unable to get the list of Server Projects"
        GoTo CleanupExit
      End If
      For Each qtProject As VeltaLiaProject In ServerProjects
        If Not qtProject.CanCleanupLocalProjectFolder Then Continue For
        qtProjectList.Add(qtProject)
      Next qtProject
    Else
      lviSelected = SelectedServerProjectLvi
      qtProjectList.Add(SelectedServerProject)
    End If

    Dim strWarning As String = String.Empty
    ' The wording depends on the count, not the mode, so an all-projects cleanup that finds
    ' exactly one eligible project gets the single-project warning naming it.
    If qtProjectList.Count = 1 Then

      If qtProjectList.Item(0) Is Nothing Then
        strResult = "No project is selected"
        GoTo CleanupExit
      End If
      strWarning = "This will delete the local copies of all the files in Project '" & qtProjectList.Item(0).ProjectName & "'"

    Else
      strWarning = "This will delete the local copies of all the files for all of the Server Projects on your computer"
    End If

    '** Get confirmation
    Dim dlgResult As DialogResult = ShowConfirmMessage(strWarning & " and free up space on your hard drive." & vbCrLf & vbCrLf & "Be sure that you don't have any files from the project open in another application." & vbCrLf & vbCrLf & "This will NOT affect the files on the server.", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
    ' Both exits on cancel happen before HourglassOn, so there is no cursor state to restore.
    If dlgResult = DialogResult.Cancel Then Exit Sub

    Dim boolNeedsUploading As Boolean = False
    ' One project with pending uploads is enough to show the second, data-loss warning for the
    ' whole batch.
    For Each qtProject As VeltaLiaProject In qtProjectList

      If qtProject.NeedsUploading Then
        boolNeedsUploading = True
        Exit For
      End If

    Next

    If boolNeedsUploading Then

      If qtProjectList.Count = 1 Then
        strWarning = "This project has not been uploaded since it was last opened."
      Else
        strWarning = "Some projects have not been uploaded since they were last opened."
      End If

      '** Get confirmation
      dlgResult = ShowConfirmMessage(strWarning & vbCrLf & vbCrLf & "If there are any modified files which have not been uploaded, those changes will be lost when these local files are deleted." & vbCrLf & vbCrLf & "Are you sure you want to continue?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
      If dlgResult = DialogResult.No Then Exit Sub

    End If


    HourglassOn(Me)
    For Each qtProject As VeltaLiaProject In qtProjectList
      ' Deletion stops at the first failure; folders already deleted stay deleted, so in all mode
      ' the list is reloaded first to show that partial state.
      strResult = qtProject.DeleteLocalProjectFolder
      If strResult <> String.Empty Then
        If boolCleanUpAll Then LoadServerProjectsListView(True)
        GoTo CleanupExit
      End If
      ' Keeps the in-memory list of locally present projects in step with the folder that was just
      ' removed.
      ProjectsInLocalFolderList.RemoveProjectById(qtProject.ProjectID)
    Next
    If boolCleanUpAll Then
      LoadServerProjectsListView(True)
    Else
      ' Single mode updates the selected row in place instead of reloading the list, clearing its
      ' columns and marking the project as server-only to match its deleted local folder.
      lviSelected.SubItems.Item(2).Text = String.Empty
      lviSelected.SubItems.Item(3).Text = String.Empty
      lviSelected.SubItems.Item(6).Text = String.Empty
      SelectedServerProject.ProjectLocale = VeltaLiaProjectLocale.ServerOnly
    End If

CleanupExit:
    HourglassOff(Me)
    If strResult <> String.Empty Then
      strResult = "Unable to clean up project at this time: " & strResult
      ShowError(strResult)
    End If

  End Sub

#End Region

#Region " Check changes to Project CheckBox "

  Private Sub ChangeProjectUploadCheck(sender As Object, e As EventArgs)

    '** Reverse the ProjectUploadCheck flag

    If Not sender.GetType Is GetType(ToolStripMenuItem) Then Exit Sub
    Dim tsm As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
    ' The tag must be exactly VeltaLiaProject, since GetType comparison rejects subclasses.
    If tsm.Tag Is Nothing OrElse Not tsm.Tag.GetType Is GetType(VeltaLiaProject) Then Exit Sub
    Dim qtProject As VeltaLiaProject = CType(tsm.Tag, VeltaLiaProject)
    ' The ini value is flipped: its negation is written back, so a stored False becomes "True" and
    ' the reverse.
    Dim boolCheckIfUpdateRequired As Boolean = Not qtProject.IniFile.ReadBoolean("Settings", "DoNotCheckIfProjectUploadRequired")
    qtProject.IniFile.WriteEntry("Settings", "DoNotCheckIfProjectUploadRequired", boolCheckIfUpdateRequired.ToString)

  End Sub

#End Region

#Region " Filter Server Projects "

#Region " Object - Private "

  ''' <summary>
  ''' Holds the full, unfiltered set of server project items; the list view only ever shows a
  ''' filtered subset of it. It is created empty on first read, so callers never get Nothing.
  ''' </summary>
  Private Property ServerProjectListViewItems As List(Of ListViewItem)
    Get
      If mvarServerProjectListViewItems Is Nothing Then mvarServerProjectListViewItems = New List(Of ListViewItem)
      Return mvarServerProjectListViewItems
    End Get
    Set(ByVal value As List(Of ListViewItem))
      mvarServerProjectListViewItems = value

    End Set
  End Property

#End Region

  Private Sub txtFilterServerProjects_TextChanged(sender As Object, e As EventArgs) Handles txtFilterServerProjects.TextChanged
    FilterServerProjects()
  End Sub

  Private Sub FilterServerProjects()

    ' The guard stops re-entry and lets batch updates such as clearing all filters suppress the
    ' filter until they are done.
    If mvarIgnoreFilterServerProjects Then Exit Sub
    HourglassOn(Me)

    mvarIgnoreFilterServerProjects = True
    ' The search text is lower-cased here so the match does not depend on case.
    Dim strName As String = txtFilterServerProjects.Text.ToLower
    Dim lstProjectTypes As New List(Of VeltaLiaProjectType)
    ' Several type buttons are checked here, but SetProjectTypeFilterCheckStates keeps at most one
    ' checked, so in practice the list holds one type or none when All is on.
    If btnCustomerSite.Checked Then lstProjectTypes.Add(VeltaLiaProjectType.Customer)
    If btnJob.Checked Then lstProjectTypes.Add(VeltaLiaProjectType.Job)
    If btnEstimate.Checked Then lstProjectTypes.Add(VeltaLiaProjectType.Estimate)
    If btnDesignerSuite.Checked Then lstProjectTypes.Add(VeltaLiaProjectType.DesignerSuite)
    If btnLibrary.Checked Then lstProjectTypes.Add(VeltaLiaProjectType.Library)
    Dim selFilterProjectTemplates As VeltaLiaProjectList.FilterProjectTemplates = GetSelectedSwListBoxItemEnumValue(Of VeltaLiaProjectList.FilterProjectTemplates)(cbxFilterProjectTemplates)
    Dim lstFiltered As List(Of ListViewItem) = VeltaLiaProjectList.FilterProjectListViewItems(ServerProjectListViewItems, strName, lstProjectTypes, btnAll.Checked, selFilterProjectTemplates)
    lvServerProjects.BeginUpdate()
    lvServerProjects.Items.Clear()
    ' Sorting is off while items are added so the list is not re-sorted on each Add; setting
    ' Ascending afterwards sorts it once.
    lvServerProjects.Sorting = SortOrder.None
    For Each lvi As ListViewItem In lstFiltered
      ' An exception while adding one item is swallowed so the remaining items are still shown.
      Try
        lvServerProjects.Items.Add(lvi)
      Catch ex As Exception

      End Try
    Next
    lvServerProjects.Sorting = SortOrder.Ascending

    lvServerProjects.EndUpdate()
    mvarIgnoreFilterServerProjects = False
    HourglassOff(Me)

    ' With groups hidden, the group tree counts as "all selected" and does not keep the clear
    ' button enabled.
    Dim boolAllSelected As Boolean = Not chkShowProjectGroups.Checked OrElse ProjectGroupTreeViewManager.AllProjectsSelected
    ' Index 2 is the template choice that btnClearFilters restores, so the filters count as
    ' cleared only when every control is at the value that button sets.
    Dim boolAllSelectedAndNoFilters As Boolean = txtFilterServerProjects.Text.Trim = String.Empty AndAlso btnAll.Checked AndAlso cbxFilterProjectTemplates.SelectedIndex = 2 AndAlso boolAllSelected
    btnClearFilters.Enabled = Not boolAllSelectedAndNoFilters

  End Sub

  Private Sub txtFilterServerProjects_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFilterServerProjects.KeyDown
    ' Enter opens a project: the first visible item is selected when none is, so typing a filter
    ' and pressing Enter opens the top match.
    If e.KeyCode = Keys.Enter Then
      If lvServerProjects.Items.Count > 0 Then
        If lvServerProjects.SelectedItems.Count = 0 Then
          Try
            lvServerProjects.SelectedIndices.Add(0)
          Catch ex As Exception

          End Try
        End If
        OpenServerProject()
      End If
    End If
  End Sub

  Private Sub btnProjectTypeFilter_CheckedChanged(sender As Object, e As EventArgs)
    Dim btnChanged As VeltaLiaCheckedFlatButton = sender
    ' The type buttons act as a radio group: only the button becoming checked does work, and the
    ' buttons it unchecks re-enter here with Checked False and do nothing.
    If btnChanged.Checked Then
      ' When a batch update already owns the guard, the other buttons are just unchecked and
      ' filtering is left to the caller.
      If mvarIgnoreFilterServerProjects Then
        SetProjectTypeFilterCheckStates(btnChanged)
      Else
        mvarIgnoreFilterServerProjects = True
        SetProjectTypeFilterCheckStates(btnChanged)
        mvarIgnoreFilterServerProjects = False
        FilterServerProjects()
      End If
    End If
  End Sub

  Private Sub SetProjectTypeFilterCheckStates(btnChecked As VeltaLiaCheckedFlatButton)

    ' Every type button except the one just checked is cleared, so at most one of them stays
    ' checked.
    For Each btn In {btnAll, btnCustomerSite, btnJob, btnEstimate, btnDesignerSuite, btnLibrary}
      If btn.Equals(btnChecked) Then Continue For
      btn.Checked = False
    Next

  End Sub

  Private Sub cbxFilterProjectTemplates_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxFilterProjectTemplates.SelectedIndexChanged
    If mvarIgnoreFilterServerProjects Then Exit Sub
    FilterServerProjects()
  End Sub

  Private Sub btnClearFilters_Click(sender As Object, e As EventArgs) Handles btnClearFilters.Click
    ' The guard stays set while every filter control is reset, so none of their change handlers
    ' reloads the list; a single reload follows.
    mvarIgnoreFilterServerProjects = True
    txtFilterServerProjects.Text = String.Empty
    btnAll.Checked = True
    btnClearFilters.Enabled = False
    ' Index 2 is also the template value that FilterServerProjects treats as unfiltered.
    cbxFilterProjectTemplates.SelectedIndex = 2
    SwTreeView.ClearCheckedNodes(tvProjectGroups.Nodes.Item(0))
    cbxIntersectFilter.SelectedIndex = 0
    tvProjectGroups.SelectedNode = tvProjectGroups.Nodes.Item(0)
    LoadServerProjectsListView(True)
    mvarIgnoreFilterServerProjects = False
  End Sub

#End Region

#Region " Project Groups "

  Private Sub btnProjectGroups_Click(sender As Object, e As EventArgs) Handles btnProjectGroups.Click

    Dim strResult As String = String.Empty
    ' Blocks the hover summary for as long as the modal groups dialog is open; Timer_Tick checks
    ' this flag.
    DisableHover = True

    Dim frmProjectGroups As New VeltaLiaFormProjectGroups
    frmProjectGroups.Icon = Me.Icon
    frmProjectGroups.Initialize(ServerProjects, strResult)
    ' A failed Initialize skips the dialog; the error text is shown after cleanup below.
    If strResult <> String.Empty Then
    Else

      frmProjectGroups.ShowDialog()

      ' The group tree manager is cleared after the dialog, which may have changed groups, before
      ' the list is reloaded.
      ProjectGroupTreeViewManager = Nothing

      LoadServerProjectsListView(False)

    End If
    frmProjectGroups.Dispose()

    DisableHover = False
    ShowError(strResult)

  End Sub

  Private Sub tvProjectGroups_AfterSelect(sender As Object, e As TreeViewEventArgs)
    If mvarIgnoreFilterServerProjects Then Exit Sub
    LoadServerProjectsListView(False)
  End Sub

  Private Sub tvProjectGroups_AfterCheck(sender As Object, e As TreeViewEventArgs)
    If mvarIgnoreFilterServerProjects Then Exit Sub
    LoadServerProjectsListView(False)

    ' Once no group is checked, focus moves back to the tree.
    If SwTreeView.GetCheckedNodes(tvProjectGroups.Nodes.Item(0), True).Count = 0 Then
      tvProjectGroups.Focus()
    End If

  End Sub

  Private Sub cbxIntersectFilter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxIntersectFilter.SelectedIndexChanged
    If mvarIgnoreFilterServerProjects Then Exit Sub
    LoadServerProjectsListView(False)
  End Sub

  Private Sub chkFilterByGroups_CheckedChanged(sender As Object, e As EventArgs)
    ' The group tree and its panel are shown only when group filtering is on, and the list is
    ' reloaded since that switch changes which projects count as selected.
    splProjectGroups.Visible = chkShowProjectGroups.Checked
    Panel4.Visible = chkShowProjectGroups.Checked
    LoadServerProjectsListView(False)
  End Sub

  Private Sub chkIncludeChildProjects_CheckedChanged(sender As Object, e As EventArgs)
    LoadServerProjectsListView(False)
  End Sub

#End Region

#Region " Project Summary Timer "

  Public Sub lvServerProjects_MouseMove(sender As Object, e As EventArgs) Handles lvServerProjects.MouseMove

    If Not SwType.IsSameClassOrSubclass(sender, GetType(ListView)) Then Exit Sub
    Dim lvChanged As ListView = sender
    If lvChanged.Items.Count = 0 Then Exit Sub

    ' The mouse position is turned into list-view client coordinates by subtracting the control's
    ' screen position, half the form's border width and the top item's offset.
    Dim ptControl As Point = GetControlLocationRelativeToScreen(lvChanged)
    Dim ptMouse As Point = Control.MousePosition

    ' Half of the width difference is used as the border on each side; for example a form 816 wide
    ' with a client area 800 wide gives 8.
    Dim intBorder As Integer = (Me.Width - Me.ClientSize.Width) / 2

    Dim ptCursor As Point = New Point(ptMouse.X - ptControl.X - intBorder, ptMouse.Y - ptControl.Y - lvChanged.TopItem.Bounds.Top - intBorder)
    Dim lvi As ListViewItem = lvChanged.GetItemAt(ptCursor.X, ptCursor.Y)
    ' Moving to a different item (or to empty space) closes any open summary and restarts the
    ' wait; staying on the same item with the summary already visible leaves it alone.
    If lvi IsNot HoverItem Then
      VeltaLiaProjectSummaryDisplay.CloseForm()
      HoverItem = lvi
      HoverTimer.Stop()
    Else
      If VeltaLiaProjectSummaryDisplay.ProjectSummaryDisplayForm IsNot Nothing Then
        If VeltaLiaProjectSummaryDisplay.ProjectSummaryDisplayForm.Visible Then Exit Sub
      End If
    End If
    If lvi Is Nothing Then Exit Sub

    ' The summary appears only after the pointer stays on one item for 750 ms without moving to
    ' another.
    HoverTimer.Interval = 750
    HoverTimer.Enabled = True
    HoverTimer.Start()

    If HoverItem Is Nothing Then HoverItem = lvi

  End Sub

  Public Sub lvServerProjects_ItemMouseLeave(sender As Object, e As EventArgs) Handles lvServerProjects.MouseLeave
    HoverTimer.Stop()
    HoverItem = Nothing
    VeltaLiaProjectSummaryDisplay.CloseForm()
  End Sub

  Public Sub Timer_Tick() Handles HoverTimer.Tick

    ' The timer fires once per hover; each later show needs MouseMove to start it again.
    HoverTimer.Stop()
    If HoverItem Is Nothing Then Exit Sub
    If HoverItem.ListView Is Nothing Then Exit Sub
    ' No summary is shown when the hovered item has left the list (for example after refiltering),
    ' when the list is not focused, or while a modal dialog has set DisableHover.
    If Not HoverItem.ListView.Focused Then Exit Sub
    If DisableHover Then Exit Sub

    Dim qtProject As VeltaLiaProject = TryCast(HoverItem.Tag, VeltaLiaProject)
    If qtProject Is Nothing Then Exit Sub

    '*** Create the form
    Dim frmProjectSummary As Form = VeltaLiaProjectSummaryDisplay.GenerateForm(qtProject.ProjectType, qtProject.ProjectID)

    If frmProjectSummary Is Nothing Then Exit Sub
    frmProjectSummary.Show()
    '*** Move the form
    Dim pt As Point = Control.MousePosition
    ' Placing the form 17 pixels below the pointer keeps it from covering the item being hovered.
    pt.Offset(0, 17)
    frmProjectSummary.Location = pt

  End Sub

  Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

    Me.Close()

  End Sub

  Private Sub btnTestRunner_Click(sender As Object, e As EventArgs)

  End Sub

  Private Sub frmOpenProjectList_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

    ' Tells the main form this window has closed.
    frmMain.OpenProjectListClosed()

  End Sub

#End Region

#Region " Local File Quota and Disk Usage "

  Private Sub UpdateLocalFileSizeControls()

    '** Total Gb
    Dim dblTotalGb As Double = TotalLocalFileSize / 1073741824.0
    ' TotalLocalFileSize is divided by 1073741824 (2^30) to give gigabytes, shown to one decimal
    ' place.
    txtTotalLocalFileSize.Text = SwDouble.Format(dblTotalGb, "0.0") & " GB"
    ' The size text is placed 6 pixels to the right of its label, so it follows the label's width.
    txtTotalLocalFileSize.Location = New Point(lblTotalLocalFileSize.Location.X + lblTotalLocalFileSize.Width + 6, txtTotalLocalFileSize.Location.Y)

    '*** Progress bar
    If optShowDiskFreeSpace.Checked Then

      '** The user wants to see the available free space on the local files drive.
      '   Get the local file path, if it's in local mode, find the drive.
      '   If found, show the local file drive available bytes instead of the quota
      Dim strPath As String = SwFile.FileSpecDrive(VeltaLiaGlobals.Current.IniFile.ReadEntry("Settings", "LocalProjectPath"))
      Dim DriveInfoProjectPath As DriveInfo = Nothing
      ' Drive info is fetched only when the configured project path gives a drive; otherwise the
      ' bar is hidden.
      If strPath <> String.Empty Then DriveInfoProjectPath = My.Computer.FileSystem.GetDriveInfo(strPath)
      If DriveInfoProjectPath Is Nothing Then
        lblLocalFileAlertMin.Text = String.Empty
        lblLocalFileAlertMax.Text = String.Empty
        pbLocalFileUsage.Visible = False
      Else
        '** Actually show the drive info
        lblLocalFileAlertMin.Text = strPath & ":\ Drive"
        lblLocalFileAlertMax.Text = SwDouble.Format(DriveInfoProjectPath.TotalSize / 1073741824.0, "0.0") & " GB"
        pbLocalFileUsage.Visible = True
        ' The bar counts in megabytes (bytes / 1048576) so large drive sizes fit its Integer
        ' range; for example a 500 GB drive gives a Maximum of 512000.
        pbLocalFileUsage.Maximum = CInt(DriveInfoProjectPath.TotalSize / 1048576)
        pbLocalFileUsage.Value = CInt((DriveInfoProjectPath.TotalSize - DriveInfoProjectPath.AvailableFreeSpace) / 1048576)
        pbLocalFileUsage.Text = SwDouble.Format((DriveInfoProjectPath.TotalSize - DriveInfoProjectPath.AvailableFreeSpace) / 1073741824.0, "0.0") & " GB"
        '*** Alert the user if the space is running out
        If DriveInfoProjectPath.AvailableFreeSpace < 100000000 Then
          '* Less than 0.1 Gb available - suggest the user clean up unneeded files on the file system
          pbLocalFileUsage.ForeColor = System.Drawing.Color.Red
        ElseIf DriveInfoProjectPath.AvailableFreeSpace < 1000000000 Then
          '* Less than 1 Gb available - warn the user
          pbLocalFileUsage.ForeColor = System.Drawing.Color.Yellow
        Else
          pbLocalFileUsage.ForeColor = System.Drawing.Color.LightGreen
        End If
      End If

      ' The quota button only makes sense in quota mode, so it is hidden while drive space is
      ' shown.
      btnSetQuota.Visible = False

    Else

      '** The user wants to see the local file quota usage
      Dim dblQuota As Double = Global.Aldenor.Qt.VeltaLiaGlobals.Current.IniFile.ReadDouble("Settings", "LocalFileAlertGb")
      ' A quota of 0 means none is set, so the bar is hidden rather than showing an empty range.
      If dblQuota = 0 Then
        lblLocalFileAlertMin.Text = "Local File Quota has not been set"
        lblLocalFileAlertMax.Text = String.Empty
        pbLocalFileUsage.Value = 0
        pbLocalFileUsage.Maximum = 0
        pbLocalFileUsage.Text = String.Empty
        pbLocalFileUsage.Visible = False
      Else
        lblLocalFileAlertMin.Text = "Local Files"
        lblLocalFileAlertMax.Text = SwDouble.Format(dblQuota, "0.0") & " GB"
        ' Quota and usage are both converted from GB to MB (times 1024); usage is clamped to the
        ' quota so Value never exceeds Maximum.
        pbLocalFileUsage.Maximum = CInt(dblQuota * 1024)
        pbLocalFileUsage.Value = CInt(Math.Min(dblQuota * 1024, dblTotalGb * 1024))
        pbLocalFileUsage.Text = SwDouble.Format(dblTotalGb, "0.0") & " GB"
        pbLocalFileUsage.Visible = True

        ' The ratio is at most 1 because of the clamp; for example a 10 GB quota with 9.5 GB used
        ' gives 9728 / 10240 = 0.95, which is red.
        Dim dblPercentComplete As Double = (pbLocalFileUsage.Value / pbLocalFileUsage.Maximum)

        If dblPercentComplete >= 0.9 Then
          pbLocalFileUsage.ForeColor = System.Drawing.Color.Red
        ElseIf dblPercentComplete >= 0.8 Then
          pbLocalFileUsage.ForeColor = System.Drawing.Color.Yellow
        Else
          pbLocalFileUsage.ForeColor = System.Drawing.Color.LightGreen
        End If
      End If

      btnSetQuota.Visible = True

    End If

  End Sub

  Private Sub optShowDiskFreeSpace_CheckedChanged(sender As Object, e As EventArgs) Handles optShowDiskFreeSpace.CheckedChanged
    UpdateLocalFileSizeControls()
  End Sub

  Private Sub optShowQuotaUsage_CheckedChanged(sender As Object, e As EventArgs) Handles optShowQuotaUsage.CheckedChanged
    UpdateLocalFileSizeControls()
  End Sub

  Private Sub btnSetQuota_Click(sender As Object, e As EventArgs) Handles btnSetQuota.Click

    '** Bring up the options window

    DisableHover = True
    Dim frmOptions As New frmStudioOptions
    frmOptions.Initialize()
    frmOptions.tcOptions.SelectedTab = frmOptions.tbpLocalFiles
    frmOptions.ShowDialog()
    ' The bar is refreshed only when the options are accepted, since the quota may have changed
    ' there.
    If frmOptions.DialogResult = DialogResult.OK Then UpdateLocalFileSizeControls()
    frmOptions.Close()
    DisableHover = False

  End Sub

#End Region

#Region " Verify project not open in another instance of studio "

  Private Function IsProjectOpenInOtherStudio(qtProject As VeltaLiaProject) As Boolean

    ' When the program was started with a file ID, the check runs only in select-file-only mode;
    ' otherwise the function returns its default False.
    If Not VeltaLiaGlobals.Current.LaunchCommands.FileId = 0 Then
      If Not VeltaLiaGlobals.Current.LaunchCommands.SelectFileOnly Then Exit Function
    End If
    For Each studioProcess As System.Diagnostics.Process In VeltaLiaIpc.GetStudioProcesses()
      ' The current process is skipped so a project is not reported as open in the same instance
      ' that is checking.
      If GetCurrentProcess.Id = studioProcess.Id Then Continue For
      Dim ipcResponse As String = String.Empty
      Dim params As SwParameterCollection = VeltaLiaIpc.CheckOpenProject(studioProcess.Id, ipcResponse)
      ' A non-empty response means that instance could not be queried, so it is ignored rather
      ' than blocking the open.
      If Not ipcResponse = String.Empty Then Continue For

      Dim strProcessProjectName As String = params.GetParameterString("ProjectName", "")
      Dim intProcessProjectID As Integer = params.GetParameterInteger("ProjectId", 0)

      ' An empty name with ID 0 means that instance has no project open.
      If strProcessProjectName = String.Empty AndAlso intProcessProjectID = 0 Then Continue For

      ' Both the name and the ID must match before the open is refused; a same-named project with
      ' a different ID is allowed.
      If qtProject.ProjectName = strProcessProjectName Then
        If qtProject.ProjectID = intProcessProjectID Then
          ShowError("The project '" & qtProject.ProjectName & "' is already open in another instance of " & VeltaLiaGlobals.Current.ApplicationTitle & ".  You cannot open the same project in two separate instances of " & VeltaLiaGlobals.Current.ApplicationTitle & " at the same time.")
          Return True
        End If
      End If

    Next

    ' False means no other instance reported this project, so the caller may go on opening it.
    Return False

  End Function

#End Region

#End Region

End Class
