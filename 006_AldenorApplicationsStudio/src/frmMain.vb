' Starts the studio and routes the user to a project, either through the project list dialog or
' straight from launch commands that name a project, node and file. The studio window is created
' lazily and then shared by every method here, while the project list form is rebuilt whenever it
' has been disposed. ShowStudio must run before any method that reaches into the studio window;
' Start calls it first. When launch commands name a file to open, Start opens it, waits for the
' editor to finish, closes the project and ends the process through Shutdown.
Imports System.Linq
Imports Aldenor.Qt
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.UI.Node
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Windows.Forms

Public Class frmMain
    Private boolCheckedDpi As Boolean = False
    ''' <summary>
    ''' Stays Nothing until ShowStudio creates it. Most methods dereference it without a check, so
    ''' they depend on ShowStudio having run already.
    ''' </summary>
    Private StudioForm As frmStudio
    ''' <summary>
    ''' Built together with the main form. ShowOpenProjectList, ShowNewProjectList and OpenProject
    ''' swap in a fresh instance if this one has been disposed.
    ''' </summary>
    Private OpenProjectListForm As frmOpenProjectList = New frmOpenProjectList()
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Function GetNewInstanceOfOpenProjectList() As frmOpenProjectList
        Return New frmOpenProjectList
    End Function

    ''' <summary>
    ''' The news feed is hidden while the list dialog is shown modally. The flag is set on the form
    ''' before Initialize so that initialization can see it.
    ''' </summary>
    Public Sub ShowOpenProjectList(ByVal boolForceShowLocalProjects As Boolean)
        If OpenProjectListForm.IsDisposed Then
            OpenProjectListForm = GetNewInstanceOfOpenProjectList()
        End If

        StudioForm.HideNewsFeedWindow()

        Call SwForm.HourglassOn(StudioForm)

        OpenProjectListForm.ForceShowLocalProjects = boolForceShowLocalProjects

        ' Errors from Initialize or the dialog are shown as a message instead of propagating. This
        ' lets the news feed and hourglass handling below still run.
        Try
            OpenProjectListForm.Enabled = True
            OpenProjectListForm.Initialize()

            OpenProjectListForm.Enabled = True
            OpenProjectListForm.ShowDialog()
        Catch ex As Exception
            VeltaLiaMessageBox.ShowError(ex.Message, "")
        End Try

        ' The news feed comes back only when the dialog closed without a project being loaded into
        ' the studio.
        If StudioForm.Project Is Nothing Then
            StudioForm.ShowNewsFeedWindow()
        End If

        OpenProjectListForm.Enabled = False

        Call SwForm.HourglassOff(StudioForm, False)
    End Sub

    ''' <summary>
    ''' The news feed is restored only when the new-project form returns something other than OK,
    ''' which is the case where no new project replaces it.
    ''' </summary>
    Public Sub ShowNewProjectList()
        If OpenProjectListForm.IsDisposed Then
            OpenProjectListForm = GetNewInstanceOfOpenProjectList()
        End If

        StudioForm.HideNewsFeedWindow()

        Call SwForm.HourglassOn()

        OpenProjectListForm.Initialize()
        If OpenProjectListForm.ShowNewProjectForm() <> DialogResult.OK Then StudioForm.ShowNewsFeedWindow()

        Call SwForm.HourglassOff()
    End Sub

    ''' <summary>
    ''' If the list is closed before any studio window exists, there is nothing to return to, so the
    ''' application exits.
    ''' </summary>
    Public Sub OpenProjectListClosed()
        If StudioForm Is Nothing Then
            Application.Exit()
        End If
    End Sub

    Public Sub HideOpenProjectList()
        OpenProjectListForm.Close()
    End Sub

    ''' <summary>
    ''' The new project is loaded, the list hidden and the studio shown only when CloseProject
    ''' reports that the current project was closed. Otherwise nothing changes.
    ''' </summary>
    Public Sub LoadProject(ByVal qtProject As VeltaLiaProject)
        If StudioForm.CloseProject(False) = True Then
            StudioForm.LoadProject(qtProject)
            HideOpenProjectList()
            ShowStudio()
        End If
    End Sub

    ''' <summary>
    ''' Each Shutdown call below ends the process at once. Later checks such as qtNode.TreeNode
    ''' therefore only run once the earlier checks have passed.
    ''' </summary>
    Public Sub Start()
        Dim strError As String = String.Empty

        SwForm.HourglassOn()

        ShowStudio()

        ' A FileId of 0 means no file launch, so the studio is shown right away. With a file id,
        ' the window stays hidden unless the select-only path or the final Show below displays it.
        If VeltaLiaGlobals.Current.LaunchCommands.FileId = 0 Then
            StudioForm.Show()
            VeltaLiaGlobals.WriteLine("StudioForm.Show Done")
        End If

        VeltaLiaGlobals.WriteLine("Studio Shown")

        ' With an invalid license, all project and shortcut handling is skipped. Only the final
        ' Show and hourglass reset run.
        If VeltaLiaGlobals.Current.InvalidLicense = False Then
            ' A project is requested either by a non-empty name or by a positive id.
            If VeltaLiaGlobals.Current.LaunchCommands.ProjectName <> String.Empty OrElse VeltaLiaGlobals.Current.LaunchCommands.ProjectId > 0 Then
                VeltaLiaGlobals.Current.IStudioForm.HideNewsFeedWindow()

                Dim qtProject As VeltaLiaProject = OpenProjectListForm.OpenProject(VeltaLiaGlobals.Current.LaunchCommands, strError)
                If qtProject Is Nothing Then
                    'The project wasn't open and could not be opened
                    VeltaLiaMessageBox.ShowError(strError, "")
                    Shutdown()
                End If

                If VeltaLiaGlobals.Current.CurrentProject Is Nothing Then Shutdown()

                ' A NodeId of 0 means only the project was requested.
                If VeltaLiaGlobals.Current.LaunchCommands.NodeId <> 0 Then
                    Dim qtNode As VeltaLiaGraphNode = qtProject.ProjectGraph.FindNodeByQtnid(VeltaLiaGlobals.Current.LaunchCommands.NodeId)
                    If qtNode Is Nothing Then
                        strError = "Unable to find the node (ID=" & VeltaLiaGlobals.Current.LaunchCommands.NodeId.ToString & ") to open."
                        VeltaLiaMessageBox.ShowError(strError, "")
                        Shutdown()
                    ElseIf qtNode.TreeNode Is Nothing Then
                        strError = "Unable to find the treenode (ID=" & VeltaLiaGlobals.Current.LaunchCommands.NodeId.ToString & ") to open.  You may not have permissions."
                        VeltaLiaMessageBox.ShowError(strError, "")
                        Shutdown()
                    End If

                    ' The tree view holding the node is made visible before the node is selected,
                    ' so the selection is shown to the user.
                    If qtNode.TreeNode.TreeView Is StudioForm.NetworkTreeView AndAlso StudioForm.pnlNetworkView.Visible = False Then
                        StudioForm.ToggleNetworkViewVisible()
                    ElseIf qtNode.TreeNode.TreeView Is StudioForm.ProjectTreeView AndAlso StudioForm.pnlProjectView.Visible = False Then
                        StudioForm.ToggleProjectViewVisible()
                    End If

                    qtNode.TreeNode.TreeView.SelectedNode = qtNode.TreeNode

                    If VeltaLiaGlobals.Current.LaunchCommands.FileId <> 0 Then
                        Dim qtFile As VeltaLiaFileNode = qtNode.FileManager.GetFileList().FindByFileId(VeltaLiaGlobals.Current.LaunchCommands.FileId)
                        ' A negative FileId together with a file name means a lookup by name. For
                        ' example, FileId -1 and FileName "a.txt" matching a file with id 57
                        ' stores 57 and saves the launch file. Later launches then find the file
                        ' by its id.
                        If qtFile Is Nothing AndAlso
                            VeltaLiaGlobals.Current.LaunchCommands.FileId < 0 AndAlso
                            VeltaLiaGlobals.Current.LaunchCommands.FileName <> String.Empty Then
                            qtFile = qtNode.FileManager.GetFileList.FindByFileName(VeltaLiaGlobals.Current.LaunchCommands.FileName)
                            If qtFile IsNot Nothing Then
                                VeltaLiaGlobals.Current.LaunchCommands.FileId = qtFile.FileId
                                VeltaLiaGlobals.Current.LaunchCommands.SaveToFile(VeltaLiaGlobals.Current.LaunchCommands.LaunchFileName)
                            End If
                            'If the file doesn't exist and you launch a workbench file from the command line, this prevents
                            'message boxes from popping back up later after you've opened the desired node.
                        End If

                        If qtFile Is Nothing Then
                            strError = "Unable to find the file (ID=" & VeltaLiaGlobals.Current.LaunchCommands.FileId.ToString & ") to open."
                            VeltaLiaMessageBox.ShowError(strError, "")
                            Shutdown()
                        End If

                        ' When no network is available, the local copy is used as is. An error
                        ' left in strError afterwards ends the process.
                        If VeltaLiaGlobals.Current.NetworkAvailable() Then
                            qtFile.EnsureLatestVersion(strError, False, Nothing, True)
                        End If

                        If strError <> String.Empty Then
                            strError = "We were unable to get the latest version of the file." & vbCrLf &
                                       "Error: " & strError
                            VeltaLiaMessageBox.ShowError(strError, "")
                            Shutdown()
                        End If

                        ' The studio is shown and pending messages are handled before the files
                        ' tab is loaded and the file is selected within it.
                        If VeltaLiaGlobals.Current.LaunchCommands.SelectFileOnly = True Then
                            Dim tabFiles As VeltaLiaTabPageUctFiles = qtNode.GetTabPageUctFiles()
                            If tabFiles IsNot Nothing Then
                                StudioForm.Show()
                                Application.DoEvents()
                                tabFiles.QtNode = qtNode
                                tabFiles.LoadPageFromNode()
                                tabFiles.SelectFile(qtFile.FileId)
                            End If
                        Else
                            ' The file is opened through the node's files tab first. If that
                            ' throws, the file path is handed to Process.Start as a fallback.
                            Dim pr As System.Diagnostics.Process = Nothing
                            Try
                                Dim tb As VeltaLiaTabPageUctFiles = qtNode.GetTabPageUctFiles()
                                tb.QtNode = qtNode
                                tb.OpenFile(qtFile, False)
                                pr = tb.LastProcessStarted
                            Catch ex As Exception
                                Try
                                    pr = Process.Start(qtFile.FileFullPath)
                                Catch ex1 As Exception
                                    VeltaLiaMessageBox.ShowError("Unable to open the file." & vbCrLf & "Error: " & ex1.Message, "")
                                End Try
                            End Try

                            SwForm.HourglassOff()

                            ' Without a process to wait on, the loop tries every 5 seconds to open
                            ' the file with FileShare.None. It finishes only once no other handle
                            ' keeps the file open, which is taken as the sign that the editor is
                            ' done.
                            If pr Is Nothing Then
                                Do
                                    Try
                                        Dim f As System.IO.FileStream = System.IO.File.Open(qtFile.FileFullPath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.None)
                                        f.Close()
                                    Catch ex As Exception
                                        Threading.Thread.Sleep(5000)
                                        Continue Do
                                    End Try
                                    Exit Do
                                Loop
                            Else
                                pr.WaitForExit()
                            End If

                            ' In this mode the process serves just the one file. Once editing
                            ' ends, the connection state is recorded, the project is closed and
                            ' the application exits.
                            qtProject.WorkConnected = VeltaLiaGlobals.Current.NetworkAvailable(True)
                            StudioForm.CloseProject(True)
                            Shutdown()
                        End If
                    End If
                End If
            Else
                ' No project was named on launch, so startup falls back to the project list or the
                ' developer workbench, depending on settings.
                VeltaLiaGlobals.WriteLine("Shortcut Stuff Done")

                If VeltaLiaGlobals.Current.ShowOpenProjectList() = True Then
                    ShowOpenProjectList(False)

                    VeltaLiaGlobals.WriteLine("ShowOpenProjectList Done")
                ElseIf VeltaLiaGlobals.Current.IniFile.ReadBoolean("Developer", "TzShowWorkbenchOnLaunch") Then
                    StudioForm.mnuDeveloperTzWorkbench_Click(Nothing, Nothing)
                End If
            End If
        End If

        ' Show is called only when the window still exists and has not been disposed by the paths
        ' above.
        If StudioForm Is Nothing = False AndAlso StudioForm.IsDisposed = False Then
            StudioForm.Show()
        End If

        SwForm.HourglassOff()

        VeltaLiaMessageBox.ShowError(strError, "")
    End Sub

    ''' <summary>
    ''' Creates and initializes the studio window, with its size restored from the ini file, the
    ''' first time only. Later calls do nothing, and the window is not shown here.
    ''' </summary>
    Public Sub ShowStudio()
        If StudioForm Is Nothing Then
            StudioForm = New frmStudio
            SwForm.LoadFormSizeFromIniFile(StudioForm, VeltaLiaGlobals.Current.IniFile, "")
            StudioForm.Initialize()

            ' Studio360 installations swap the studio window's default icon for a dedicated one.
            If VeltaLiaGlobals.Current.IsStudio360 Then
                'Switch from default studio icon to teh Studio360 icon.
                Dim ico As New Icon(VeltaLiaGlobals.Current.IconsPath(True) & "Studio360Icon.ico")
                StudioForm.Icon = ico
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stops at the first step that leaves an error in strError, which the ByRef parameter passes
    ''' back to the caller.
    ''' </summary>
    Public Sub OpenProject(ByVal launch As VeltaLiaLaunchCommands, ByRef strError As String)
        If OpenProjectListForm.IsDisposed Then
            OpenProjectListForm = GetNewInstanceOfOpenProjectList()
        End If

        SwForm.HourglassOn(StudioForm)

        strError = OpenProjectListForm.Initialize()

        SwForm.HourglassOff(StudioForm, False)

        If strError <> String.Empty Then
            Exit Sub
        End If

        OpenProjectListForm.OpenProject(launch, strError)
        If strError <> String.Empty Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The order is IPC unregistration, the exit path adjustment, then drive mapping removal. The
    ''' End statement stops the process immediately, so nothing after a Shutdown call runs.
    ''' </summary>
    Public Shared Sub Shutdown()
        SwIpc.UnregisterIpc()
        AdjustVisioStencilPathsOnExit()
        RemoveDriveMappings()
        End
    End Sub

    ''' <summary>
    ''' Letters that other running studio instances report as mapped are removed from this process's
    ''' list. If that query returns Nothing, the list is left unchanged.
    ''' </summary>
    Private Shared Sub RemoveDriveMappings()
        Dim strError As String = String.Empty

        Dim aryMyDriveMappings As List(Of String) = SwDriveMappings.MappedDriveLetters
        Dim aryOtherDriveMappings As List(Of String) = VeltaLiaIpc.GetOtherStudioDriveMappings(strError)

        If aryOtherDriveMappings IsNot Nothing Then
            For Each strDriveLetter As String In aryOtherDriveMappings
                If aryMyDriveMappings.Contains(strDriveLetter) Then
                    aryMyDriveMappings.Remove(strDriveLetter)
                End If
            Next
        End If

        'Only remove mappings in this process.
        Call SwDriveMappings.RemoveAllSubstDrivesFromThisProcess()
    End Sub
End Class
