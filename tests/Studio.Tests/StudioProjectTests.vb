' Drives the running Studio from xUnit tests the way a user would. Each test calls a Studio entry
' point inside Try_, such as a menu handler, a form method or a project call, and every window
' that appears while it runs gets an answer. A test can supply a callback that fills fields and
' posts button clicks; otherwise message boxes are confirmed and other windows are closed, so a
' chain of modal dialogs never blocks the test. Reflection reaches private controls, handlers and
' the My.Forms default instance. Asserts then read the global current project, files on disk, the
' server database or the window names Try_ returns.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Aldenor.Qt
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Applications.Studio
Imports Xunit

''' <summary>
''' Project jobs of the started Studio, each begun just behind the licence check: the handlers that the
''' File menu's New/Open Project guard, with the windows they open answered as a user would.
''' </summary>
<Collection("Studio")>
Public Class StudioProjectTests

    ''' <summary>
    ''' Holds the fixture passed to the constructor; tests reach the running Studio form, UI-thread
    ''' calls and named members through it.
    ''' </summary>
    Private ReadOnly S As StudioFixture

    ''' <summary>
    ''' xUnit passes the one fixture of the "Studio" collection, and tests in one collection run one
    ''' after another, so the Studio and its current project carry over from test to test.
    ''' </summary>
    Public Sub New(fixture As StudioFixture)
        S = fixture
    End Sub

#Region "Try helpers"
    ''' <summary>
    ''' Returns the default frmMain instance kept by the Studio assembly's My.Forms. The
    ''' My.MyProject type is looked up by name in that assembly, and its Forms property is read as a
    ''' static non-public member with reflection. The frmMain property of the object Forms returns
    ''' then gives the form.
    ''' </summary>
    Private Function Main() As frmMain
        Dim objForms As Object = GetType(frmStudio).Assembly.GetType("Aldenor.Applications.Studio.My.MyProject").GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Return CType(objForms.GetType().GetProperty("frmMain").GetValue(objForms), frmMain)
    End Function

    ''' <summary>
    ''' Reads a property or field by name at any level of the object's class chain. DeclaredOnly
    ''' limits each lookup to one class, so the loop climbs BaseType until something matches; this
    ''' finds private members declared on base classes. At each level a property wins over a field
    ''' of the same name, so VB WithEvents controls come back through their property. The value is
    ''' converted with CType to T.
    ''' </summary>
    Private Shared Function Field(Of T)(o As Object, strName As String) As T
        Dim ty As Type = o.GetType()
        While ty IsNot Nothing
            Dim p As PropertyInfo = ty.GetProperty(strName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            If p IsNot Nothing Then Return CType(p.GetValue(o), T)
            Dim f As FieldInfo = ty.GetField(strName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            If f IsNot Nothing Then Return CType(f.GetValue(o), T)
            ty = ty.BaseType
        End While
        ' Reached only after BaseType becomes Nothing with no match; the exception names the
        ' object's own runtime type and the member asked for.
        Throw New MissingMemberException(o.GetType().Name, strName)
    End Function

    ''' <summary>
    ''' Runs act on the UI thread. Each window it opens is handed once to answer (which may click its buttons); a window
    ''' still open after its answer (or after a second look) is closed. Returns the type names (and texts of message
    ''' boxes) of the windows seen.
    ''' </summary>
    Private Function Try_(act As Action, Optional answer As Func(Of Form, Boolean) = Nothing) As List(Of String)
        ' A tree selection loads the property tabs on a timer tick with the project busy. A step that a
        ' DoEvents of that load runs would find a close refused, so the step waits for the load (10 s at most).
        Dim listSeen As List(Of String) = Nothing
        ' Up to 100 tries, 100 ms apart, which is about 10 seconds. Tries 1 to 99 pass True, so a
        ' busy project makes TryNow return Nothing and the loop waits. Try 100 passes False and
        ' runs the action whatever the project state, so that try never comes back Nothing because
        ' of busyness.
        For intWait As Integer = 1 To 100
            listSeen = TryNow(act, answer, intWait < 100)
            If listSeen IsNot Nothing Then Exit For
            ' The sleep happens outside the UI call, leaving the UI thread free to finish the load
            ' that keeps the project busy.
            Threading.Thread.Sleep(100)
        Next
        Return listSeen
    End Function

    ''' <summary>
    ''' Makes one attempt through S.OnUi. When waiting is asked for and the current project reports
    ''' ProjectIsBusy, it returns Nothing before touching anything. Otherwise it runs act with the
    ''' answering timer armed and returns the names of the windows seen.
    ''' </summary>
    Private Function TryNow(act As Action, answer As Func(Of Form, Boolean), boolWaitWhileBusy As Boolean) As List(Of String)
        Return S.OnUi(Function()
                          If boolWaitWhileBusy AndAlso VeltaLiaGlobals.Current.CurrentProject IsNot Nothing AndAlso VeltaLiaGlobals.Current.CurrentProject.ProjectIsBusy Then Return Nothing
                          ' Windows already visible before act starts are ignored by every tick,
                          ' so the Studio's own windows are never answered or closed; only windows
                          ' opened during act are handled.
                          Dim listBefore As List(Of Form) = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList()
                          Dim listSeen As New List(Of String)
                          Dim listAnswered As New List(Of Form)
                          ' A WinForms Timer ticks on the UI thread only while messages are
                          ' pumped, and act runs on that same thread. The ticks therefore fire
                          ' while act sits in a modal dialog's loop or in Application.DoEvents. An
                          ' act that neither shows a dialog nor pumps finishes before any tick and
                          ' yields an empty list.
                          Dim tmr As New Timer With {.Interval = 300}
                          AddHandler tmr.Tick, Sub()
                                                   ' ToList copies OpenForms first, because closing a
                                                   ' form during the loop would change
                                                   ' Application.OpenForms while it is being
                                                   ' enumerated.
                                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                                       ' Invisible forms are skipped, so a dialog that is
                                                       ' hidden but not yet closed is neither recorded nor
                                                       ' answered.
                                                       If listBefore.Contains(f) OrElse Not f.Visible Then Continue For
                                                       ' A form answered on an earlier tick and still open
                                                       ' is closed now; this is the second look. For
                                                       ' example, the New Project dialog left open after an
                                                       ' empty name is refused is shut about 300 ms later.
                                                       If listAnswered.Contains(f) Then
                                                           f.Close()
                                                           Continue For
                                                       End If
                                                       listAnswered.Add(f)
                                                       ' Records the type name. A MessageBoxForm adds ":"
                                                       ' and its private msgbox_text, and the message
                                                       ' collection viewer adds ":" and its rtfResults
                                                       ' text. This lets tests match entries such as
                                                       ' "MessageBoxForm:Signal Backup Imported
                                                       ' Successfully".
                                                       listSeen.Add(f.GetType().Name & If(f.GetType().Name = "MessageBoxForm", ":" & Field(Of String)(f, "msgbox_text"), If(TypeOf f Is VeltaLiaMessageCollectionViewer, ":" & Field(Of RichTextBox)(f, "rtfResults").Text, "")))
                                                       Try
                                                           ' An answer that returns True has taken over the
                                                           ' window, usually by posting a click, and the
                                                           ' default below is skipped. False, or an exception,
                                                           ' falls through to the default. An exception is
                                                           ' recorded as "answer failed: ..." instead of being
                                                           ' thrown, so a missing list item shows up in the
                                                           ' assertion messages.
                                                           If answer IsNot Nothing AndAlso answer(f) Then Continue For
                                                       Catch ex As Exception
                                                           listSeen.Add("answer failed: " & ex.Message)
                                                       End Try
                                                       ' A question is answered OK/Yes, as a user goes on with the job.
                                                       Dim btnYes As Button = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "OK" OrElse b.Text.Replace("&", "") = "Yes")
                                                       ' Close-project options and the message collection
                                                       ' viewer are confirmed with their btnOK. A message
                                                       ' box with an OK or Yes button gets a posted click.
                                                       ' Any other window, including a message box with
                                                       ' neither button, is closed without an answer.
                                                       If TypeOf f Is frmCloseProjectOptions OrElse TypeOf f Is VeltaLiaMessageCollectionViewer Then
                                                           Click(f, "btnOK")
                                                       ElseIf f.GetType().Name = "MessageBoxForm" AndAlso btnYes IsNot Nothing Then
                                                           ' Posted with BeginInvoke rather than clicked inside
                                                           ' the tick, so the click runs after this tick
                                                           ' returns and any window it opens is met by a later
                                                           ' tick.
                                                           f.BeginInvoke(New Action(AddressOf btnYes.PerformClick))
                                                       Else
                                                           f.Close()
                                                       End If
                                                   Next
                                               End Sub
                          ' The timer starts before act so that dialogs act opens modally are
                          ' answered. The Finally disposes it even when act throws, so no stray
                          ' tick closes windows during a later call.
                          tmr.Start()
                          Try
                              act()
                          Finally
                              tmr.Dispose()
                          End Try
                          Return listSeen
                      End Function)
    End Function

    ''' <summary>Clicks the button after the answering tick has ended, so that a window the click opens is answered too.</summary>
    Private Shared Sub Click(f As Form, strButton As String)
        ' Field runs inside the posted action, so a wrong button name throws there, outside the
        ' answer's Try, and is not recorded as a failed answer.
        f.BeginInvoke(New Action(Sub() Field(Of Button)(f, strButton).PerformClick()))
    End Sub

    ''' <summary>Raises a window's event handler (a double click on a list, a menu item) as Click does.</summary>
    Private Shared Sub Raise(f As Form, strHandler As String, Optional sender As Object = Nothing)
        ' The handler is found by name among instance methods of any visibility on the form's
        ' runtime type. It is invoked with (sender, EventArgs.Empty), so it must take exactly two
        ' parameters of those shapes; sender defaults to Nothing.
        Dim m As MethodInfo = f.GetType().GetMethod(strHandler, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
        f.BeginInvoke(New Action(Sub() m.Invoke(f, {sender, EventArgs.Empty})))
    End Sub
#End Region

    <Fact>
    Public Sub OpenProjectList_OpensAndListsTheLocalProjects()
        ' Starts at -1, so the check below proves the answer really ran on frmOpenProjectList: any
        ' item count, even zero, lifts it to 0 or more.
        Dim intLocal As Integer = -1
        Dim listSeen As List(Of String) = Try_(Sub() Main().ShowOpenProjectList(True),
                                               Function(f)
                                                   ' Returning False hands the list to the default
                                                   ' handling, which closes it, so ShowOpenProjectList
                                                   ' returns.
                                                   If TypeOf f Is frmOpenProjectList Then intLocal = Field(Of ListView)(f, "lvLocalProjects").Items.Count
                                                   Return False
                                               End Function)
        Assert.Contains("frmOpenProjectList", listSeen)
        Assert.True(intLocal >= 0)
    End Sub
    ''' <summary>File > New Project behind the licence check: the dialog answered with a type and a name.</summary>
    Private Function NewProject(strName As String, intType As VeltaLiaProjectType) As List(Of String)
        ' The answer sets the type and name on the New Project dialog, posts btnCreate and returns
        ' True. If a refused name keeps the dialog open, the next tick closes it, so the call
        ' returns either way. The result holds the dialog's name plus any message box it raised.
        Return Try_(Sub() Main().ShowNewProjectList(),
                    Function(f)
                        If Not TypeOf f Is Aldenor.Qt.Projects.VeltaLiaFormNewProject Then Return False
                        Dim frm As Aldenor.Qt.Projects.VeltaLiaFormNewProject = CType(f, Aldenor.Qt.Projects.VeltaLiaFormNewProject)
                        frm.SelectedProjectType = intType
                        Field(Of TextBox)(frm, "txtProjectName").Text = strName
                        Click(frm, "btnCreate")
                        Return True
                    End Function)
    End Function

    <Fact>
    Public Sub NewProject_RefusesAnEmptyName_AndCreatesFolderSspIniAndRecentShortcut()
        ' An empty name must raise a message box, which the default confirms; the dialog it leaves
        ' open is then closed on the second look.
        Dim listSeen As List(Of String) = NewProject("", VeltaLiaProjectType.Job)
        Assert.Contains(listSeen, Function(strWin) strWin.Contains("Please Enter a Project Name"))

        ' Now.Ticks makes the name unique, so the folder, ini entries and recent shortcut checked
        ' below cannot be left over from an earlier run.
        Dim strName As String = "Test New " & Now.Ticks
        listSeen = NewProject(strName, VeltaLiaProjectType.Job)
        Dim project As VeltaLiaProject = VeltaLiaGlobals.Current.CurrentProject
        ' The joined window list is the assertion message, so a failure shows which dialogs
        ' appeared on the way.
        Assert.True(project IsNot Nothing, String.Join(" | ", listSeen))
        Assert.True(strName = project.ProjectName, String.Join(" | ", listSeen))
        Dim strFolder As String = project.GetProjectFolderName(True)
        Assert.True(File.Exists(project.GetSspFileFullPath()), project.GetSspFileFullPath())
        ' The project's ini must store the type by its enum name, here "Job", and the name exactly
        ' as typed.
        Assert.Equal("Job", project.IniFile.ReadEntry("ProjectData", "ProjectType", "", False))
        Assert.Equal(strName, project.IniFile.ReadEntry("ProjectData", "ProjectName", "", False))
        ' Recent shortcuts are *.stcmd files under Studio Shortcuts/Recent in the application data
        ' path; any one of them containing the project name is enough.
        Assert.True(Directory.GetFiles(VeltaLiaGlobals.Current.AppDataPath(True) & "Studio Shortcuts/Recent", "*.stcmd").Any(Function(f) File.ReadAllText(f).Contains(strName)))
    End Sub
    <Fact>
    Public Sub TwoStudios_TheOtherStudioProcessIsFound_AndAnswersWhichProjectIsOpen()
        ' The other Studio runs the same executable as this one, found beside the Studio assembly.
        Dim strExe As String = Path.Combine(Path.GetDirectoryName(GetType(frmStudio).Assembly.Location), "Aldenor Studio.exe")
        ' Started through a wrapper (timeout), as a start script may: the Studio it runs is listed, the wrapper not.
        Dim psi As New ProcessStartInfo("timeout", "60 mono """ & strExe & """") With {.UseShellExecute = False, .WorkingDirectory = Path.GetDirectoryName(strExe)}
        ' MONO_IOMAP=all is set for the child's environment only; under Mono it makes file path
        ' lookups case-insensitive.
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        ' other is the timeout wrapper process; the Studio it runs is its child.
        Dim other As Process = Process.Start(psi)
        Try
            ' Gives the child three seconds to start before the Studio processes are listed.
            Threading.Thread.Sleep(3000)
            Dim listIds As List(Of Integer) = Aldenor.Qt.Ipc.VeltaLiaIpc.GetStudioProcesses().Select(Function(p) p.Id).ToList
            ' On Linux, /proc/<id>/status holds a line "PPid:<tab><parent id>", and Contains on
            ' the lines array needs that exact line. Exactly one listed Studio must therefore be
            ' the wrapper's child. The next two asserts check that neither the wrapper nor this
            ' test process is listed.
            Assert.Single(listIds.Where(Function(id) File.ReadAllLines("/proc/" & id & "/status").Contains("PPid:" & vbTab & other.Id)))
            Assert.DoesNotContain(other.Id, listIds)
            Assert.DoesNotContain(Process.GetCurrentProcess().Id, listIds)
        Finally
            ' Ends the wrapper with kill's default signal and waits only for the kill command
            ' itself to exit.
            Process.Start("kill", CStr(other.Id)).WaitForExit()
        End Try

        ' The question the Open Project list asks each other Studio, answered by this one's IPC service.
        If VeltaLiaGlobals.Current.CurrentProject Is Nothing Then NewProject("Test Ipc " & Now.Ticks, VeltaLiaProjectType.Job)
        Dim strError As String = String.Empty
        ' CheckOpenProject asks the Studio with the given process id over IPC which project it has
        ' open. Aimed at this process, the answer must carry the current project's name and leave
        ' strError empty. The If above makes sure a project exists to report.
        Dim params = Aldenor.Qt.Ipc.VeltaLiaIpc.CheckOpenProject(Process.GetCurrentProcess().Id, strError)
        Assert.Equal("", strError)
        Assert.Equal(VeltaLiaGlobals.Current.CurrentProject.ProjectName, params.GetParameterString("ProjectName", ""))
    End Sub
    <Fact>
    Public Sub ThreeStudios_OneThatDoesNotAnswer_DoesNotHideTheOneThatHoldsTheProject()
        Dim strName As String = "Test Held " & Now.Ticks
        NewProject(strName, VeltaLiaProjectType.Job)
        ' Two more Studios left at their licence dialog: the first started never answers; the second's IPC channel is
        ' served by this Studio's IPC service, so it answers as the Studio that holds this project.
        Dim strExe As String = Path.Combine(Path.GetDirectoryName(GetType(frmStudio).Assembly.Location), "Aldenor Studio.exe")
        ' Each call starts another Studio directly under mono, with no wrapper, from the
        ' executable's folder.
        Dim fnStart = Function() Process.Start(New ProcessStartInfo("mono", """" & strExe & """") With {.UseShellExecute = False, .WorkingDirectory = Path.GetDirectoryName(strExe)})
        ' silent is started first and its port is never served; holder's port is claimed below by
        ' this process.
        Dim silent As Process = fnStart(), holder As Process = fnStart()
        Try
            ' Two seconds for both Studios to appear in the Studio process list before the channel
            ' is registered.
            Threading.Thread.Sleep(2000)
            ' Registers this process as the server for the IPC port built from "AldenorStudio:"
            ' and holder's process id. The channel is named "holder" so the Finally can find and
            ' unregister it by name.
            Dim channel As New Runtime.Remoting.Channels.Ipc.IpcChannel(New Hashtable From {{"name", "holder"}, {"portName", "AldenorStudio:" & holder.Id}}, Nothing, Nothing)
            Runtime.Remoting.Channels.ChannelServices.RegisterChannel(channel, False)
            ' The result must contain the "already open in another instance" message, which the
            ' default answer confirms.
            Dim listSeen As List(Of String) = OpenLocal(strName)
            Assert.Contains(listSeen, Function(strWin) strWin.Contains("is already open in another instance"))
        Finally
            ' The Finally releases the channel before the kills even when an assert above fails,
            ' so the port name is not left registered for later tests.
            Runtime.Remoting.Channels.ChannelServices.UnregisterChannel(Runtime.Remoting.Channels.ChannelServices.GetChannel("holder"))
            silent.Kill()
            holder.Kill()
        End Try
    End Sub
    ''' <summary>The local project of that name opened from the Open Project list (select it, click Open).</summary>
    Private Function OpenLocal(strName As String) As List(Of String)
        ' The answer selects the first item whose text equals the name and posts the list's
        ' double-click handler. If no item matches, First throws; TryNow records "answer failed:
        ' ..." and closes the list by default.
        Return Try_(Sub() Main().ShowOpenProjectList(True),
                    Function(f)
                        If Not TypeOf f Is frmOpenProjectList Then Return False
                        Dim lv As ListView = Field(Of ListView)(f, "lvLocalProjects")
                        lv.Items.Cast(Of ListViewItem).First(Function(li) li.Text = strName).Selected = True
                        Raise(f, "lvLocalProjects_DoubleClick")
                        Return True
                    End Function)
    End Function

    ''' <summary>A File menu handler of the Studio called as its (licence-guarded) menu item calls it.</summary>
    Private Function Menu(strHandler As String) As List(Of String)
        ' No answer is given, so every window the handler opens gets the default: OK/Yes
        ' confirmations, btnOK on close options and the message viewer, and closing for the rest.
        Return Try_(Sub() CallHandler(strHandler))
    End Function

    Private Sub CallHandler(strHandler As String)
        ' The handler is invoked on the fixture's Studio form with a Nothing sender and
        ' EventArgs.Empty. It is found with non-public as well as public flags.
        GetType(frmStudio).GetMethod(strHandler, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(S.Studio, {Nothing, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub Server_AddProject_OpenIt_CheckOutUploadRefreshDownloadCheckIn()
        Dim strName As String = "Test Server " & Now.Ticks
        NewProject(strName, VeltaLiaProjectType.Job)
        ' Adds the new local project to the server through the File menu handler. The windows this
        ' raises are kept for the assertion message below.
        Dim listSeen As List(Of String) = Menu("mnuFileAddProjectServer_Click")
        ' Runs one scalar query on a fresh ODBC connection built from the application's server
        ' connection string. ODBC binds parameters by position, so the single ? in each query
        ' takes strName whatever the parameter is called. No row gives Nothing, which becomes "".
        ' Values are compared as strings, so a bit column reads "True".
        Dim fnRow = Function(strSql As String)
                        Using conn As New System.Data.Odbc.OdbcConnection(Aldenor.Qt.Server.VeltaLiaDatabase.GetConnection().ConnectionString)
                            conn.Open()
                            Dim cmd As New System.Data.Odbc.OdbcCommand(strSql, conn)
                            cmd.Parameters.AddWithValue("n", strName)
                            Return If(cmd.ExecuteScalar(), "").ToString()
                        End Using
                    End Function
        Dim intId As Integer = CInt(fnRow("SELECT ProjectId FROM VeltaLiaProjects WHERE ProjectName = ?"))
        Assert.True(intId > 0, String.Join(" | ", listSeen))
        ' The graph node with QTNID 1 among this project's rows must carry the project's name.
        Assert.Equal(strName, fnRow("SELECT Name FROM VeltaLiaGraphNodes WHERE QTNID = 1 AND ProjectId = (SELECT ProjectId FROM VeltaLiaProjects WHERE ProjectName = ?)"))

        ' Open it from the server list, connected and checked out.
        listSeen = Try_(Sub() Main().ShowOpenProjectList(False),
                        Function(f)
                            ' The server row is double-clicked, then frmOpenProjectOptions is
                            ' confirmed with btnOpenProject. Both answers return True, so the
                            ' default is skipped for them.
                            If TypeOf f Is frmOpenProjectList Then
                                Dim lvS As ListView = Field(Of ListView)(f, "lvServerProjects")
                                lvS.Items.Cast(Of ListViewItem).First(Function(li) li.Text = strName).Selected = True
                                Raise(f, "lvServerProjects_DoubleClick")
                                Return True
                            ElseIf TypeOf f Is frmOpenProjectOptions Then
                                Click(f, "btnOpenProject")
                                Return True
                            End If
                            ' Any other window, message boxes included, falls to the default
                            ' answer.
                            Return False
                        End Function)
        Dim project As VeltaLiaProject = VeltaLiaGlobals.Current.CurrentProject
        Assert.True(project IsNot Nothing AndAlso project.ProjectName = strName, String.Join(" | ", listSeen))

        ' None of these File menu steps may show a window whose text contains "Unable"; the step's
        ' name heads the assertion message.
        For Each strMenu As String In {"mnuFileCheckOut_Click", "mnuFileUploadAllFiles_Click", "mnuFileRefreshIndexes_Click", "mnuFileDownloadAllFiles_Click"}
            listSeen = Menu(strMenu)
            Assert.False(listSeen.Any(Function(w) w.Contains("Unable")), strMenu & ": " & String.Join(" | ", listSeen))
        Next
        ' After the loop, the history must hold a row with IsCheckedOut = 1 for this project, read
        ' back as "True".
        Assert.Equal("True", fnRow("SELECT IsCheckedOut FROM VeltaLiaProjectCheckOutHistory h JOIN VeltaLiaProjects p ON p.ProjectId = h.ProjectId WHERE p.ProjectName = ? AND IsCheckedOut = 1"))
        listSeen = Menu("mnuFileCheckIn_Click")
        ' After check-in no such row is left, so the scalar is Nothing and fnRow returns "".
        Assert.Equal("", fnRow("SELECT IsCheckedOut FROM VeltaLiaProjectCheckOutHistory h JOIN VeltaLiaProjects p ON p.ProjectId = h.ProjectId WHERE p.ProjectName = ? AND IsCheckedOut = 1"))

        ' Closing a server project while online asks through frmCloseProjectOptions.
        listSeen = Menu("mnuFileCloseProject_Click")
        ' The default answer clicks btnOK on frmCloseProjectOptions, and the close must then leave
        ' no current project.
        Assert.Contains("frmCloseProjectOptions", listSeen)
        Assert.Null(VeltaLiaGlobals.Current.CurrentProject)
    End Sub

    <Fact>
    Public Sub OpenProjectList_DuplicatesALocalProjectWithItsFiles()
        Dim strName As String = "Test Source " & Now.Ticks
        NewProject(strName, VeltaLiaProjectType.Job)
        ' The project folder is taken as the folder holding the .ssp file; the copy is looked for
        ' beside it.
        Dim strSourceFolder As String = Path.GetDirectoryName(VeltaLiaGlobals.Current.CurrentProject.GetSspFileFullPath())
        ' A file written straight into the File System folder shows whether the copy takes the
        ' files on disk and not only the project's own records.
        File.WriteAllText(Path.Combine(strSourceFolder, "File System", "note26.txt"), "kept")
        Dim listSeen As List(Of String) = Try_(Sub() Main().ShowOpenProjectList(True),
                                               Function(f)
                                                   If TypeOf f Is frmOpenProjectList Then
                                                       Field(Of ListView)(f, "lvLocalProjects").Items.Cast(Of ListViewItem).First(Function(li) li.Text = strName).Selected = True
                                                       ' DuplicateLocalProject is raised as a handler, with
                                                       ' a Nothing sender, after the row is selected.
                                                       Raise(f, "DuplicateLocalProject")
                                                       Return True
                                                   ElseIf TypeOf f Is VeltaLiaFormDuplicateProject Then
                                                       Field(Of TextBox)(f, "txtProjectName").Text = strName & " Copy"
                                                       Click(f, "btnDuplicate")
                                                       Return True
                                                   End If
                                                   Return False
                                               End Function)
        ' The pattern allows any suffix after " Copy". SingleOrDefault gives Nothing when no
        ' folder matches and throws when more than one does.
        Dim strCopy As String = Directory.GetDirectories(Path.GetDirectoryName(strSourceFolder), strName & " Copy*").SingleOrDefault()
        Assert.True(strCopy IsNot Nothing, String.Join(" | ", listSeen))
        Assert.Equal("kept", File.ReadAllText(Path.Combine(strCopy, "File System", "note26.txt")))
        ' The copy's _~Project.ssp must carry the new name in its ProjectName element.
        Assert.Contains("<ProjectName>" & strName & " Copy</ProjectName>", File.ReadAllText(Path.Combine(strCopy, "_~Project.ssp")))
    End Sub

    <Fact>
    Public Sub ServerProjectPermissions_DeniedActionsAreSavedPerUser()
        Dim strName As String = "Test Permissions " & Now.Ticks
        NewProject(strName, VeltaLiaProjectType.Job)
        ' The permissions editor is opened from the server list, so the project is added to the
        ' server first.
        Menu("mnuFileAddProjectServer_Click")
        Dim intId As Integer = 0
        Dim listSeen As List(Of String) = Try_(Sub() Main().ShowOpenProjectList(False),
                                               Function(f)
                                                   If TypeOf f Is frmOpenProjectList Then
                                                       Dim li As ListViewItem = Field(Of ListView)(f, "lvServerProjects").Items.Cast(Of ListViewItem).First(Function(i) i.Text = strName)
                                                       li.Selected = True
                                                       ' The row's Tag holds a VeltaLiaProject, and its
                                                       ' ProjectID is kept for the checks below.
                                                       intId = CType(li.Tag, VeltaLiaProject).ProjectID
                                                       Raise(f, "mnuEditProjectPermissions")
                                                       Return True
                                                   ElseIf TypeOf f Is VeltaLiaFormPermissionsProjectLevel Then
                                                       Dim dgv As DataGridView = Field(Of DataGridView)(f, "dgvPermissions")
                                                       ' Ticks UploadData on the first grid row and saves.
                                                       ' The assertions expect this to be stored as a
                                                       ' denied UploadData entry for the first user, with
                                                       ' no Read entry for the project.
                                                       dgv.Rows(0).Cells("UploadData").Value = True
                                                       Click(f, "btnSave")
                                                       Return True
                                                   End If
                                                   Return False
                                               End Function)
        ' The list read back from the database is filtered by this project's id, so entries of
        ' other projects do not affect the checks.
        Dim listDenied As VeltaLiaProjectPermissions = VeltaLiaProjectPermissions.GetIdentityProjectPermissionsListFromDatabase("")
        ' UserList(0) is paired with the first grid row; its CustomerUserNumber must be the user
        ' number on the saved entry.
        Dim user As VeltaLiaUserNode = VeltaLiaGlobals.Current.UserList(0)
        Assert.True(listDenied.Exists(Function(p) p.ProjectId = intId AndAlso p.Action = VeltaLiaProjectPermissionAction.UploadData AndAlso p.UserNumber = user.CustomerUserNumber.Value), String.Join(" | ", listSeen))
        Assert.False(listDenied.Exists(Function(p) p.ProjectId = intId AndAlso p.Action = VeltaLiaProjectPermissionAction.Read))
    End Sub

    <Fact>
    Public Sub OpenProjectList_ImportsADesignerSuite2005Folder()
        ' Builds a temporary folder with a .ds2 file at its top and a 01Drawings subfolder holding
        ' a .vsd file, the layout this import reads.
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "Test Ds2005 " & Now.Ticks)
        Directory.CreateDirectory(Path.Combine(strFolder, "01Drawings"))
        File.WriteAllText(Path.Combine(strFolder, "Sample.ds2"), "ds2")
        File.WriteAllText(Path.Combine(strFolder, "01Drawings", "Page1.vsd"), "vsd")
        Dim listSeen As List(Of String) = Try_(Sub() Main().ShowOpenProjectList(True),
                                               Function(f)
                                                   If TypeOf f Is frmOpenProjectList Then
                                                       ' The list's import button handler is posted. The
                                                       ' import dialog it opens is then given the folder
                                                       ' path, and its btnImport is clicked.
                                                       Raise(f, "btnImportDs2005_Click")
                                                       Return True
                                                   ElseIf TypeOf f Is VeltaLiaFormImportDs2005Project Then
                                                       Field(Of TextBox)(f, "txtFolder").Text = strFolder
                                                       Click(f, "btnImport")
                                                       Return True
                                                   End If
                                                   Return False
                                               End Function)
        Dim project As VeltaLiaProject = VeltaLiaGlobals.Current.CurrentProject
        ' The imported project is named after the folder's last path part, "Test Ds2005 <ticks>",
        ' and has type DesignerSuite.
        Assert.True(project IsNot Nothing AndAlso project.ProjectName = Path.GetFileName(strFolder), String.Join(" | ", listSeen))
        Assert.Equal(VeltaLiaProjectType.DesignerSuite, project.ProjectType)
        ' Top-level files go into the root node's folder; the plain concatenation relies on
        ' GetNodeFolderPath ending with a separator.
        Assert.True(File.Exists(project.ProjectGraph.RootProject.FileManager.GetNodeFolderPath() & "Sample.ds2"))
        ' Each subfolder must become a child node of the root named after the folder, holding its
        ' files. Single throws if there is no such child or more than one.
        Dim drawings As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode = project.ProjectGraph.RootProject.GetChildNodes().Single(Function(n) n.Name.Value = "01Drawings")
        Assert.Equal("vsd", File.ReadAllText(drawings.FileManager.GetNodeFolderPath() & "Page1.vsd"))
    End Sub

    <Fact>
    Public Sub NewProject_FromATemplateDuplicatesTheServerTemplate()
        Dim strTemplate As String = "Test Template " & Now.Ticks
        NewProject(strTemplate, VeltaLiaProjectType.Estimate)
        ' Selects the root so that the estimate bar's Add Area acts on it; the template project
        ' then has one Area child before it is added to the server.
        Try_(Sub() SelectNode(ProjectTree().Nodes(0)))
        Menu("tsbEstimateAddArea_Click")
        Menu("mnuFileAddProjectServer_Click")
        Try_(Sub() Main().ShowOpenProjectList(False),
             Function(f)
                 If Not TypeOf f Is frmOpenProjectList Then Return False
                 Dim qtTemplate As Object = Field(Of ListView)(f, "lvServerProjects").Items.Cast(Of ListViewItem).First(Function(li) li.Text = strTemplate).Tag
                 ' Makes the server project a new-project template by invoking the list's private
                 ' menu method directly with the row's Tag. Returning False then lets the default
                 ' close the list.
                 f.GetType().GetMethod("mnuMakeProjectNewProjectTemplate", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {qtTemplate})
                 Return False
             End Function)

        Dim strName As String = "Test From Template " & Now.Ticks
        Dim listSeen As List(Of String) = Try_(Sub() Main().ShowNewProjectList(),
                                               Function(f)
                                                   If Not TypeOf f Is Aldenor.Qt.Projects.VeltaLiaFormNewProject Then Return False
                                                   Dim frm As Aldenor.Qt.Projects.VeltaLiaFormNewProject = CType(f, Aldenor.Qt.Projects.VeltaLiaFormNewProject)
                                                   frm.SelectedProjectType = VeltaLiaProjectType.Estimate
                                                   Field(Of TextBox)(frm, "txtProjectName").Text = strName
                                                   ' The template combo holds VeltaLiaProject items;
                                                   ' the one named after the template is selected
                                                   ' before Create is posted.
                                                   Dim cbx As ComboBox = Field(Of ComboBox)(frm, "cbxTemplate")
                                                   cbx.SelectedItem = cbx.Items.OfType(Of VeltaLiaProject).First(Function(p) p.ProjectName = strTemplate)
                                                   Click(frm, "btnCreate")
                                                   Return True
                                               End Function)
        Dim project As VeltaLiaProject = VeltaLiaGlobals.Current.CurrentProject
        Assert.True(project IsNot Nothing AndAlso project.ProjectName = strName, String.Join(" | ", listSeen))
        ' The project made from the template must have the same single Area child, and its root
        ' must be an estimate node with OverrideDefaultEstimateModel set.
        Assert.Equal("Area", project.ProjectGraph.RootProject.GetChildNodes().Single().StencilMaster.StencilMasterName)
        Assert.True(CType(project.ProjectGraph.RootProject, Aldenor.Qt.Node.Engineering.VeltaLiaEstimateNode).OverrideDefaultEstimateModel.Value)
    End Sub

    <Fact>
    Public Sub RecentAndFavouriteProjects_OpenFromTheFileMenu()
        Dim strName As String = "Test Favourite " & Now.Ticks
        NewProject(strName, VeltaLiaProjectType.CustomerSite)
        Dim listSeen As List(Of String) = Try_(Sub() Main().ShowOpenProjectList(True),
                                               Function(f)
                                                   If Not TypeOf f Is frmOpenProjectList Then Return False
                                                   Field(Of ListView)(f, "lvLocalProjects").Items.Cast(Of ListViewItem).First(Function(li) li.Text = strName).Selected = True
                                                   ' Adds the selected row to the favourites through
                                                   ' the context menu handler. The confirmation message
                                                   ' box is recorded and confirmed by the default.
                                                   Raise(f, "mnuLocalProjectContext_AddToFavorites")
                                                   Return True
                                               End Function)
        Assert.Contains(listSeen, Function(w) w.Contains("Project Added to Favorites List."))

        ' Runs once for the Recent menu and once for the Favorite menu. Each round closes the
        ' project and rebuilds the menu's items with the private CreateRecentProjectMenuItems or
        ' CreateFavoriteProjectMenuItems. It then clicks the item whose text ends with two spaces
        ' and the name, which must reopen the project.
        For Each strList As String In {"Recent", "Favorite"}
            ' listSeen is replaced each round, so an assertion message shows only that round's
            ' windows.
            listSeen = Try_(Sub() S.Studio.CloseProject(True))
            Assert.Null(VeltaLiaGlobals.Current.CurrentProject)
            listSeen.AddRange(Try_(Sub()
                                       GetType(frmStudio).GetMethod("Create" & strList & "ProjectMenuItems", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(S.Studio, Nothing)
                                       ' The match needs the item text to end with two spaces and
                                       ' the project name; First throws if no item does.
                                       S.Member(Of ToolStripMenuItem)("mnuFile" & strList & "Projects").DropDownItems.Cast(Of ToolStripItem).First(Function(m) m.Text.EndsWith("  " & strName)).PerformClick()
                                   End Sub))
            Assert.True(VeltaLiaGlobals.Current.CurrentProject IsNot Nothing AndAlso VeltaLiaGlobals.Current.CurrentProject.ProjectName = strName, strList & ": " & String.Join(" | ", listSeen))
        Next
    End Sub

    ''' <summary>
    ''' Adds a Folder under the project root through the tree's context menu. A right click is fed
    ''' to the tree manager 2 pixels inside the root node's bounds, which gives the root a context
    ''' menu. The Folder item is searched anywhere under the first top-level item that has subitems
    ''' and "Add" in its text.
    ''' </summary>
    Private Function AddFolderToRoot() As List(Of String)
        Return Try_(Sub()
                        Dim tnRoot As TreeNode = ProjectTree().Nodes(0)
                        Dim mgr As Aldenor.Qt.UI.Tree.VeltaLiaProjectTreeViewManager = Field(Of Aldenor.Qt.UI.Tree.VeltaLiaProjectTreeViewManager)(S.Studio, "mvarProjectViewManager")
                        ' Calling the manager's handler with a MouseEventArgs replaces a real
                        ' click; the point lies inside the root row, so a hit test there finds the
                        ' root.
                        mgr.tvManagedTree_MouseClicked(ProjectTree(), New MouseEventArgs(MouseButtons.Right, 1, tnRoot.Bounds.X + 2, tnRoot.Bounds.Y + 2, 0))
                        Dim mnuAdd As ToolStripMenuItem = tnRoot.ContextMenuStrip.Items.OfType(Of ToolStripMenuItem).First(Function(m) m.DropDownItems.Count > 0 AndAlso m.Text.Contains("Add"))
                        ' Declared as Nothing first so that the lambda below can call itself
                        ' through this variable.
                        Dim fnAll As Func(Of ToolStripMenuItem, IEnumerable(Of ToolStripMenuItem)) = Nothing
                        ' Yields the item itself, then, recursively and depth first, every
                        ' ToolStripMenuItem under it; separators and other item kinds drop out
                        ' through OfType.
                        fnAll = Function(m) {m}.Concat(m.DropDownItems.OfType(Of ToolStripMenuItem).SelectMany(fnAll))
                        ' First throws if no item is titled exactly "Folder". The click runs
                        ' inside Try_, so any window it opens is answered.
                        fnAll(mnuAdd).First(Function(m) m.Text = "Folder").PerformClick()
                    End Sub)
    End Function

    <Fact>
    Public Sub RecycleBin_ListsADeletedFolder_AndPurgesIt()
        NewProject("Test Recycle " & Now.Ticks, VeltaLiaProjectType.Job)
        Dim listSeen As List(Of String) = AddFolderToRoot()
        Dim graph As Aldenor.Qt.Node.Projects.VeltaLiaProjectGraph = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph
        listSeen.AddRange(Try_(Sub()
                                   ' The root's first child is the folder just added; the Delete
                                   ' key sent to the tree manager moves it into the graph's
                                   ' recycled nodes.
                                   SelectNode(ProjectTree().Nodes(0).Nodes(0))
                                   Field(Of Aldenor.Qt.UI.Tree.VeltaLiaProjectTreeViewManager)(S.Studio, "mvarProjectViewManager").tvManagedTree_KeyPressed(ProjectTree(), New KeyEventArgs(Keys.Delete))
                               End Sub))
        ' Exactly one recycled node, the deleted folder.
        Assert.Equal(1, graph.RecycledNodes.Count)
        Dim listRecycled As New List(Of String)
        listSeen.AddRange(Try_(Sub()
                                   ' SelectNode(Nothing) keeps the selection and only pumps
                                   ' messages for half a second. This gives the timer ticks in
                                   ' which to answer a window that does not block the handler.
                                   CallHandler("mnuViewRecycledItems_Click")
                                   SelectNode(Nothing)
                               End Sub,
                               Function(f)
                                   If Not TypeOf f Is frmRecycleBin Then Return False
                                   ' Captures the listed item texts first, then switches to the
                                   ' deleted-folders tab and posts Select and then Delete, which
                                   ' run in that order after the tick.
                                   listRecycled.AddRange(Field(Of ListView)(f, "lvRecycledItems").Items.Cast(Of ListViewItem).Select(Function(li) li.Text))
                                   Field(Of TabControl)(f, "tcDeletedItems").SelectedTab = Field(Of TabPage)(f, "tpDeletedFolders")
                                   Click(f, "btnSelect")
                                   Click(f, "btnDelete")
                                   Return True
                               End Function))
        ' The list must have held just "Folder", and purging must leave no recycled nodes.
        Assert.True(listRecycled.SequenceEqual({"Folder"}), String.Join(" | ", listSeen))
        Assert.True(graph.RecycledNodes.Count = 0, String.Join(" | ", listSeen))
    End Sub

    <Fact>
    Public Sub Options_OpenProjectListAndTreeToolTipsFollowTheOptionsDialog()
        ' Opens Tools > Options through its menu item, sets the two checkboxes and confirms with
        ' btnOK.
        Dim fnSetOptions = Sub(boolShowList As Boolean, boolHideTips As Boolean)
                               Try_(Sub() S.Member(Of ToolStripItem)("mnuToolsOptions").PerformClick(),
                                    Function(f)
                                        If Not TypeOf f Is frmStudioOptions Then Return False
                                        Field(Of CheckBox)(f, "chkShowOpenProjectOnStartup").Checked = boolShowList
                                        Field(Of CheckBox)(f, "chkHideTreeToolTips").Checked = boolHideTips
                                        Click(f, "btnOK")
                                        Return True
                                    End Function)
                           End Sub
        ' Start-up list off and tips hidden first, so both trees must stop showing node tooltips;
        ' the second call reverses both settings.
        fnSetOptions(False, True)
        Assert.False(VeltaLiaGlobals.Current.ShowOpenProjectList)
        ' Both tree views are read on the UI thread through the fixture.
        Assert.False(S.OnUi(Function() S.Studio.NetworkTreeView.ShowNodeToolTips OrElse S.Studio.ProjectTreeView.ShowNodeToolTips))
        fnSetOptions(True, False)
        Assert.True(VeltaLiaGlobals.Current.ShowOpenProjectList)
        Assert.True(S.OnUi(Function() S.Studio.NetworkTreeView.ShowNodeToolTips AndAlso S.Studio.ProjectTreeView.ShowNodeToolTips))
    End Sub

    <Fact>
    Public Sub OpenProjectList_AfterAClose_OpensAndFiltersTheLocalListByText()
        Dim strName As String = "Test Filter " & Now.Ticks
        NewProject(strName, VeltaLiaProjectType.Job)
        ' The root is selected and the project closed before the list opens, so the list comes up
        ' after a close that had a tree selection.
        Try_(Sub() SelectNode(ProjectTree().Nodes(0)))
        Try_(Sub() S.Studio.CloseProject(True))
        Dim listFiltered As New List(Of String)
        Dim listSeen As List(Of String) = Try_(Sub() Main().ShowOpenProjectList(True),
                                               Function(f)
                                                   If Not TypeOf f Is frmOpenProjectList Then Return False
                                                   ' The items are read straight after the filter text
                                                   ' is set, in the same answer, so the list must
                                                   ' refilter at once. With the unique name, only this
                                                   ' project should remain.
                                                   Field(Of TextBox)(f, "txtFilterLocalProjects").Text = strName
                                                   listFiltered.AddRange(Field(Of ListView)(f, "lvLocalProjects").Items.Cast(Of ListViewItem).Select(Function(li) li.Text))
                                                   ' False lets the default close the list after the
                                                   ' items are read.
                                                   Return False
                                               End Function)
        Assert.True(listFiltered.SequenceEqual({strName}), String.Join(" | ", listSeen))
    End Sub

    <Fact>
    Public Sub EstimateBar_AddsAreaAndSystem_BackForwardRefresh_AndViewItems()
        NewProject("Test Estimate " & Now.Ticks, VeltaLiaProjectType.Estimate)
        Dim estimate As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.RootProject
        Dim listSeen As New List(Of String)
        ' Each selection runs in its own Try_, so the half-second pump after it and any window it
        ' opens are handled.
        Dim fnSelect = Sub(n As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode) listSeen.AddRange(Try_(Sub() SelectNode(n.TreeNode)))
        fnSelect(estimate)
        ' Add Area on the selected estimate root must leave it one child, made from the Area
        ' stencil master.
        listSeen.AddRange(Menu("tsbEstimateAddArea_Click"))
        Dim area As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode = estimate.GetChildNodes().Single()
        Assert.Equal("Area", area.StencilMaster.StencilMasterName)
        fnSelect(area)
        ' With the area selected, Add System must put a single System node under it.
        listSeen.AddRange(Menu("tsbEstimateAddSystem_Click"))
        Assert.Equal("System", area.GetChildNodes().Single().StencilMaster.StencilMasterName)
        listSeen.AddRange(Menu("tsbEstimateSummary_Click"))

        ' Back leaves the node shown last, Forward returns to it.
        Dim fnShown = Function() S.OnUi(Function() S.Studio.TabManager.CurrentNode)
        ' SelectNode(Nothing) only pumps, so the tab manager has settled before CurrentNode is
        ' read as the node shown last.
        listSeen.AddRange(Try_(Sub() SelectNode(Nothing)))
        Dim shown As Aldenor.Qt.Node.Base.VeltaLiaNode = fnShown()
        listSeen.AddRange(Try_(Sub() Menu("tsbBack_Click")))
        listSeen.AddRange(Try_(Sub() SelectNode(Nothing)))
        ' Back must change the shown node, read after another pump. Forward must bring back the
        ' very same node object, hence Same rather than Equal.
        Assert.NotSame(shown, fnShown())
        listSeen.AddRange(Try_(Sub() Menu("tsbForward_Click")))
        listSeen.AddRange(Try_(Sub() SelectNode(Nothing)))
        Assert.Same(shown, fnShown())
        listSeen.AddRange(Menu("tsbRefresh_Click"))

        ' Only the window's presence is checked; the default answer closes it.
        Assert.Contains("VeltaLiaFormDeviceFormatStrings", Menu("mnuViewDeviceDisplayFormats_Click"))
        ' Toggled twice: the setting must be on after the first call, and the second call flips it
        ' again.
        listSeen.AddRange(Menu("mnuViewCustomScheduleRowNodes_Click"))
        Assert.True(VeltaLiaGlobals.Current.ShowCustomScheduleRowsInTreeView)
        listSeen.AddRange(Menu("mnuViewCustomScheduleRowNodes_Click"))
        ' No exception dialog and no message box may have appeared in any step.
        Assert.DoesNotContain(listSeen, Function(w) w.StartsWith("frmApplicationException") OrElse w.StartsWith("MessageBoxForm"))
    End Sub

    <Fact>
    Public Sub DeviceDisplayFormats_AnUntickedDefaultRowStaysUntickedOnReload_AndCancelDropsTheEdits()
        NewProject("Test Formats " & Now.Ticks, VeltaLiaProjectType.Job)
        Dim project As VeltaLiaProject = VeltaLiaGlobals.Current.CurrentProject
        ' The Devices checkbox must sit directly in the form's Controls with the text "Devices:";
        ' First throws otherwise.
        Dim fnDevices = Function(frm As Form) frm.Controls.OfType(Of CheckBox).First(Function(c) c.Text = "Devices:")
        ' Calls the form's private OK or Cancel click handler without showing the form.
        Dim fnHandler = Sub(frm As Form, strHandler As String) GetType(VeltaLiaFormDeviceFormatStrings).GetMethod(strHandler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, {Nothing, EventArgs.Empty})
        Dim listTicked As List(Of Boolean) = S.OnUi(Function()
                                                        Dim list As New List(Of Boolean)
                                                        ' The Devices row defaults to {PN}; unticked and saved with OK.
                                                        Using frm As New VeltaLiaFormDeviceFormatStrings()
                                                            ' Two forms are loaded from the same project in
                                                            ' turn, so the second shows what the first saved.
                                                            frm.Initialize(project)
                                                            fnDevices(frm).Checked = False
                                                            fnHandler(frm, "btnOK_Click")
                                                        End Using
                                                        Using frm As New VeltaLiaFormDeviceFormatStrings()
                                                            frm.Initialize(project)
                                                            list.Add(fnDevices(frm).Checked)
                                                            ' Ticked again, then Cancel.
                                                            fnDevices(frm).Checked = True
                                                            fnHandler(frm, "btnCancel_Click")
                                                            ' Read after Cancel: the expected False means Cancel
                                                            ' puts the box back to its saved state instead of
                                                            ' keeping the tick.
                                                            list.Add(fnDevices(frm).Checked)
                                                        End Using
                                                        Return list
                                                    End Function)
        ' Expected values: unticked when reloaded, and still unticked after the cancelled edit.
        Assert.Equal({False, False}, listTicked)
    End Sub

    <Fact>
    Public Sub SignalDatabase_ImportsABackupsMonitorListIntoTheShippedTemplate()
        Dim node As Aldenor.Qt.Node.Devices.Signal.VeltaLiaSignalSystemNode = Nothing
        ' The backup holds DS_LIST.DAT as CSV with a header line and one data row.
        Dim listSeen As List(Of String) = ImportSignalBackup(node, "DS_LIST.DAT", "FileName,Description" & vbLf & "LOBBY.SSF,Main lobby" & vbLf)
        Assert.Contains("MessageBoxForm:Signal Backup Imported Successfully", listSeen)
        Dim strError As String = String.Empty
        ' Reads the imported row from the node's signal database as "FileName|Description".
        ' strError is appended, so a failing query shows its error in the mismatch.
        Assert.Equal("LOBBY.SSF|Main lobby", New Aldenor.Data.SwDbConnection(node.SignalDatabaseFullPath).ExecuteScalarString("SELECT FileName || '|' || Description FROM DSLIST", strError) & strError)
    End Sub

    <Fact>
    Public Sub SignalDatabase_ABackupWithoutAMonitorList_ShowsTheImportError()
        ' Removes DS_LIST.DAT from the application's Signal DsList Import resources before
        ' importing a backup that holds only FILE.DDF, so neither place supplies that table.
        File.Delete(Path.Combine(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash, "Resources", "Databases", "Signal DsList Import", "DS_LIST.DAT"))
        Dim listSeen As List(Of String) = ImportSignalBackup(Nothing, "FILE.DDF", "")
        Assert.DoesNotContain("MessageBoxForm:Signal Backup Imported Successfully", listSeen)
        ' The error must name the table that could not be opened.
        Assert.Contains(listSeen, Function(strWin) strWin.Contains("Unable to open table 'DS_LIST.DAT'"))
    End Sub

    ''' <summary>A new project's Signal node imports a backup zip among its files that holds one file (the Btrieve stand-in's tables are CSV).</summary>
    Private Function ImportSignalBackup(ByRef node As Aldenor.Qt.Node.Devices.Signal.VeltaLiaSignalSystemNode, strFile As String, strText As String) As List(Of String)
        ' Each call makes its own project and its own uniquely named temp folder and zip.
        NewProject("Test Signal " & Now.Ticks, VeltaLiaProjectType.Job)
        Dim strBackup As String = Path.Combine(Path.GetTempPath(), "Test Signal " & Now.Ticks)
        Directory.CreateDirectory(strBackup)
        File.WriteAllText(Path.Combine(strBackup, strFile), strText)
        ' The zip is written beside the folder, with the folder's single file as its only entry.
        IO.Compression.ZipFile.CreateFromDirectory(strBackup, strBackup & ".zip")
        Dim nodeNew As Aldenor.Qt.Node.Devices.Signal.VeltaLiaSignalSystemNode = Nothing
        Dim listSeen As List(Of String) = Try_(Sub()
                                                   ' Studio.sss has no Signal master (nothing creates one by name): the node comes from a master as a stencil file holds it.
                                                   Dim xml As New Xml.XmlDocument
                                                   ' The stencil master XML names the node class by
                                                   ' namespace and class name, so CreateNode builds a
                                                   ' VeltaLiaSignalSystemNode from it; the CType cast
                                                   ' fails otherwise.
                                                   xml.LoadXml("<QtStencilMaster Name=""Signal""><MasterInfo BaseNameSpace=""Aldenor.Qt.Node.Devices.Signal"" ClassName=""VeltaLiaSignalSystemNode"" NodeType=""Device"" /></QtStencilMaster>")
                                                   Dim graph As VeltaLiaProjectGraph = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph
                                                   nodeNew = CType(graph.CreateNode(New Aldenor.Qt.Node.Stencils.VeltaLiaStencilMaster(xml.DocumentElement)), Aldenor.Qt.Node.Devices.Signal.VeltaLiaSignalSystemNode)
                                                   graph.RootProject.AddChildNode(nodeNew)
                                                   nodeNew.AddFile(strBackup & ".zip", Nothing, True)
                                                   ' A database tab page is built only to click its
                                                   ' wizard button for the new node. The two
                                                   ' SelectNode(Nothing) calls then pump messages for
                                                   ' about a second, so the timer can answer the wizard
                                                   ' and the windows its import opens.
                                                   Field(Of Button)(New Aldenor.Qt.Node.Devices.Signal.VeltaLiaTabPageUctSignalDatabase With {.QtNode = nodeNew}, "btnOpenSignalWizard").PerformClick()
                                                   SelectNode(Nothing)
                                                   SelectNode(Nothing)
                                               End Sub,
                                               Function(f)
                                                   If Not TypeOf f Is Aldenor.Qt.Node.Devices.Signal.VeltaLiaFormSignalDatabase Then Return False
                                                   ' btnImportBackupFile is posted; the import's result
                                                   ' box is recorded and confirmed by the default.
                                                   Click(f, "btnImportBackupFile")
                                                   Return True
                                               End Function)
        ' The ByRef node is set after Try_ returns, so callers get the created node even when the
        ' import reports an error.
        node = nodeNew
        Return listSeen
    End Function

    <Fact>
    Public Sub FileClose_WhileTheTreeLoadsTheTabs_IsRefused_AndClosesWhenAskedAgain()
        NewProject("Test Close " & Now.Ticks, VeltaLiaProjectType.Job)
        Dim listSeen As List(Of String) = AddFolderToRoot()
        ' The Close click waits in the queue while the selection timer's load runs: the load's DoEvents (LoadFiles) runs it.
        listSeen.AddRange(Try_(Sub()
                                   ' SelectedNode is set directly, without SelectNode's pump, so
                                   ' the selection timer has not yet run when the Close click is
                                   ' queued.
                                   ProjectTree().SelectedNode = ProjectTree().Nodes(0).Nodes(0)
                                   S.Studio.BeginInvoke(New Action(Sub() CallHandler("mnuFileCloseProject_Click")))
                                   ' SetPropertyTabNode(False) runs the tab load now, with the
                                   ' project busy; the queued close runs from that load's DoEvents
                                   ' and is refused.
                                   Field(Of Aldenor.Qt.UI.Tree.VeltaLiaProjectTreeViewManager)(S.Studio, "mvarProjectViewManager").SetPropertyTabNode(False)
                               End Sub))
        ' The refused close must leave the project open; the second close, through Try_, waits out
        ' the busy state and must succeed.
        Assert.True(VeltaLiaGlobals.Current.CurrentProject IsNot Nothing, String.Join(" | ", listSeen))
        listSeen.AddRange(Menu("mnuFileCloseProject_Click"))
        Assert.True(VeltaLiaGlobals.Current.CurrentProject Is Nothing, String.Join(" | ", listSeen))
    End Sub

    ''' <summary>Selects a tree node (Nothing: keeps the selection) and waits while the tree's timer hands it to the property tabs.</summary>
    Private Sub SelectNode(tn As TreeNode)
        ' Nothing skips the selection but still pumps: about 25 rounds of DoEvents plus a 20 ms
        ' sleep fill the 500 ms.
        If tn IsNot Nothing Then ProjectTree().SelectedNode = tn
        Dim dtEnd As Date = Now.AddMilliseconds(500)
        While Now < dtEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Private Function ProjectTree() As Aldenor.Qt.UI.Tree.VeltaLiaTreeView
        Return S.Studio.ProjectTreeView
    End Function

    <Fact>
    Public Sub ProjectTree_RootMenuAddsAFolder_SaveAndReopenKeepIt()
        Dim strName As String = "Test Tree " & Now.Ticks
        NewProject(strName, VeltaLiaProjectType.Job)
        Dim listSeen As List(Of String) = AddFolderToRoot()
        Dim project As VeltaLiaProject = VeltaLiaGlobals.Current.CurrentProject
        ' The root menu must have added a child whose stencil master is Folder.
        Assert.True(project.ProjectGraph.RootProject.GetChildNodes().Any(Function(n) n.StencilMaster.StencilMasterName = "Folder"), String.Join(" | ", listSeen))

        ' Each tab of the new node opens (Properties, Emails, Tasks, Permissions).
        listSeen.AddRange(Try_(Sub() SelectNode(ProjectTree().Nodes(0).Nodes(0))))
        ' Selecting the new folder loads its tabs; no exception window may appear while they load.
        Assert.DoesNotContain(listSeen, Function(w) w.StartsWith("frmApplicationException"))

        ' Saving through the File menu item must write the folder's stencil master name into the
        ' .ssp.
        listSeen.AddRange(Try_(Sub() S.Member(Of ToolStripItem)("mnuFileSaveProject").PerformClick()))
        Assert.Contains("StencilMasterName=""Folder""", File.ReadAllText(project.GetSspFileFullPath()))
        listSeen.AddRange(Try_(Sub() S.Studio.CloseProject(True)))
        Assert.Null(VeltaLiaGlobals.Current.CurrentProject)

        ' Reopened from the Open Project list; the tree's root must again list a child named
        ' Folder.
        listSeen.AddRange(OpenLocal(strName))
        Assert.True(VeltaLiaGlobals.Current.CurrentProject IsNot Nothing, String.Join(" | ", listSeen))
        Assert.Equal(strName, VeltaLiaGlobals.Current.CurrentProject.ProjectName)
        Assert.Contains("Folder", S.OnUi(Function() ProjectTree().Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToList()))
    End Sub

    <Fact>
    Public Sub OpenProjectOptions_AProjectAwaitingAdminCheckIn_IsCheckedInWhenOpenedOnTheNetwork()
        Dim strSeen As String = S.OnUi(Function()
                                           Using form As New frmOpenProjectOptions
                                               ' The project exists only in memory, with a type and
                                               ' the admin check-in status; the form is initialised
                                               ' without being shown.
                                               form.Initialize(New VeltaLiaProject With {.ProjectType = VeltaLiaProjectType.Job, .CheckoutStatus = VeltaLiaProjectCheckoutStatus.SPR_CS_ADMIN_CHECKIN})
                                               ' ConnectionType and DoCheckin are joined with a
                                               ' space, so the expected "Network True" checks both
                                               ' in one comparison.
                                               Return form.ConnectionType & " " & form.DoCheckin.ToString
                                           End Using
                                       End Function)
        Assert.Equal("Network True", strSeen)
    End Sub

    <Fact>
    Public Sub Tasks_AnUnreadableTaskFileIsNotOverwrittenByTheNextSave()
        NewProject("Test Tasks " & Now.Ticks, VeltaLiaProjectType.Job)
        Dim root As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.RootProject
        ' The tasks file of the root node is overwritten with XML whose elements are never closed.
        Dim strTaskFile As String = root.FileManager.GetNodeManagedFile("_~Tasks.xml", True)
        File.WriteAllText(strTaskFile, "<Tasks TaskId=""-2""><Task TaskId=""-1"">")
        Dim manager As New Aldenor.Qt.Node.Tasks.VeltaLiaTaskManager(root)
        ' The Tasks tab lists the tasks before one is created.
        S.OnUi(Function() manager.GetTaskList())
        ' Both calls run on the UI thread and their results are ignored; only the file's content
        ' afterwards matters.
        S.OnUi(Function() manager.CreateTask("Check the damper"))
        ' The file must still hold the exact unreadable text, so creating the task did not replace
        ' it.
        Assert.Equal("<Tasks TaskId=""-2""><Task TaskId=""-1"">", File.ReadAllText(strTaskFile))
    End Sub

    <Fact>
    Public Sub PropertySheetGrid_FillDownPasteAndDelete_LeaveTheReadOnlyCellsAndTheirNodesAlone()
        NewProject("Test Sheet " & Now.Ticks, VeltaLiaProjectType.Job)
        AddFolderToRoot()
        AddFolderToRoot()
        Dim root As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.RootProject
        ' The two Add Folder runs must give the root exactly two children.
        Dim listFolders As List(Of Aldenor.Qt.Node.Graph.VeltaLiaGraphNode) = root.GetChildNodes().Cast(Of Aldenor.Qt.Node.Graph.VeltaLiaGraphNode).ToList()
        Assert.Equal(2, listFolders.Count)
        Dim frm As Form = Nothing
        Dim dgv As DataGridView = Nothing
        Dim mgr As VeltaLiaDataGridViewManager = Nothing
        S.OnUi(Function()
                   ' Distinct names make any change by fill down, paste or delete visible in
                   ' fnNames.
                   listFolders(0).Name.Value = "Alpha"
                   listFolders(1).Name.Value = "Beta"
                   Dim listTreeNodes As New Aldenor.Qt.UI.Tree.VeltaLiaTreeNodeList
                   ' The grid's rows come from the root's tree nodes.
                   listTreeNodes.AddRange(ProjectTree().Nodes(0).Nodes.Cast(Of Aldenor.Qt.UI.Tree.VeltaLiaTreeNode))
                   frm = New Form
                   dgv = New DataGridView With {.Dock = DockStyle.Fill}
                   frm.Controls.Add(dgv)
                   ' The grid is hosted in a shown form of its own, apart from the Studio, so its
                   ' rows and cells exist to be selected.
                   frm.Show()
                   ' The sheet of a read-only project: every property column is read-only.
                   mgr = New VeltaLiaDataGridViewManager(VeltaLiaGlobals.Current.CurrentProject)
                   mgr.Initialize(Of Aldenor.Qt.Node.Containers.VeltaLiaFolderNode)(dgv, listTreeNodes, New List(Of String) From {"Name"}, True)
                   Application.DoEvents()
                   Return True
               End Function)
        Dim listSeen As New List(Of String)
        Try
            ' Selects the Name cell in every row, the range that fill down, paste and delete then
            ' act on.
            Dim fnSelectAll = Sub()
                                  dgv.ClearSelection()
                                  For Each row As DataGridViewRow In dgv.Rows
                                      row.Cells(dgv.Columns("Name").Index).Selected = True
                                  Next
                              End Sub
            ' Returns the step name followed by the current folder names, for example "Paste
            ' Alpha,Beta" when nothing changed.
            Dim fnNames = Function(strStep As String) strStep & " " & String.Join(",", listFolders.Select(Function(f) f.Name.Value))
            listSeen.AddRange(Try_(Sub()
                                       fnSelectAll()
                                       mgr.EditFillDown()
                                       listSeen.Add(fnNames("FillDown"))
                                       ' Runs on the UI thread, as the clipboard requires. "Gamma"
                                       ' would replace both names if paste wrote to the read-only
                                       ' cells.
                                       Clipboard.SetText("Gamma")
                                       fnSelectAll()
                                       mgr.EditPaste()
                                       listSeen.Add(fnNames("Paste"))
                                       fnSelectAll()
                                       ' OnKeyDown is protected, so the Delete key is delivered
                                       ' through reflection, as the grid itself would receive it.
                                       dgv.GetType().GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(dgv, {New KeyEventArgs(Keys.Delete)})
                                       listSeen.Add(fnNames("Delete"))
                                   End Sub))
        Finally
            ' The host form is closed on the UI thread even when a step throws.
            S.OnUi(Function()
                       frm.Close()
                       Return True
                   End Function)
        End Try
        ' The step entries are added inside act, before Try_'s window list is appended. An exact
        ' three-item sequence therefore also means no window appeared.
        Assert.True(listSeen.SequenceEqual({"FillDown Alpha,Beta", "Paste Alpha,Beta", "Delete Alpha,Beta"}), String.Join(" | ", listSeen))
    End Sub

    <Fact>
    Public Sub LoadSspFile_AVersionThatCannotBeConvertedIsReportedAsAnError()
        NewProject("Test Version " & Now.Ticks, VeltaLiaProjectType.Job)
        ' A temporary copy is used, so the project's own .ssp is left intact.
        Dim strSsp As String = Path.GetTempFileName()
        ' Turns the saved Version="2" attribute into Version="0"; a fresh VeltaLiaProject loading
        ' the copy must return an error text naming an unknown version number.
        File.WriteAllText(strSsp, File.ReadAllText(VeltaLiaGlobals.Current.CurrentProject.GetSspFileFullPath()).Replace("Version=""2""", "Version=""0"""))
        Dim strError As String = S.OnUi(Function() New VeltaLiaProject().LoadSspFile(strSsp))
        Assert.Contains("Unknown Version Number", strError)
    End Sub

    <Fact>
    Public Sub NewProject_ASecondLocalProjectOfTheSameNameKeepsItsConflictFolderWhenClosed()
        Dim strName As String = "Test Twin " & Now.Ticks
        NewProject(strName, VeltaLiaProjectType.Job)
        Try_(Sub() S.Studio.CloseProject(True))
        NewProject(strName, VeltaLiaProjectType.Job)
        ' A second local project of the same name gets a root path containing "Name Conflict 1".
        Dim strRoot As String = VeltaLiaGlobals.Current.CurrentProject.FileManager.ProjectRoot
        Assert.Contains("Name Conflict 1", strRoot)
        Try_(Sub() S.Studio.CloseProject(True))
        ' Closing that project must not remove its conflict folder.
        Assert.True(Directory.Exists(strRoot), strRoot)
    End Sub

    <Fact>
    Public Sub CloseProject_AClosingListenerThatCancelsOnceLeavesTheNextCloseFree()
        NewProject("Test Veto " & Now.Ticks, VeltaLiaProjectType.Job)
        ' A ProjectClosing handler that cancels every close it sees; it is removed after one
        ' close.
        Dim veto As Aldenor.Qt.UI.Application.IVeltaLiaStudioForm.ProjectClosingEventHandler = Sub(sender As Object, e As FormClosingEventArgs) e.Cancel = True
        ' Starts True, so the False check below proves CloseProject ran and returned False.
        Dim boolClosed As Boolean = True
        AddHandler S.Studio.ProjectClosing, veto
        Try_(Sub() boolClosed = S.Studio.CloseProject(True))
        RemoveHandler S.Studio.ProjectClosing, veto
        Assert.False(boolClosed)
        ' With the handler removed, the next close must go through and clear the current project.
        Try_(Sub() boolClosed = S.Studio.CloseProject(True))
        Assert.True(boolClosed)
        Assert.Null(VeltaLiaGlobals.Current.CurrentProject)
    End Sub
    <Fact>
    Public Sub DisconnectProject_CancelledAtTheCloseQuestion_KeepsTheFileIndexesAndSaysNoDisconnect()
        NewProject("Test Disconnect " & Now.Ticks, VeltaLiaProjectType.Job)
        Dim project As VeltaLiaProject = VeltaLiaGlobals.Current.CurrentProject
        project.ProjectLocale = VeltaLiaProjectLocale.Remote
        ' An index file _~Files.xml is placed under a Folder subfolder of the project's file
        ' system root; the cancelled disconnect must leave it in place.
        Dim strIndex As String = Path.Combine(project.FileManager.ProjectFileSystemRoot, "Folder", "_~Files.xml")
        Directory.CreateDirectory(Path.GetDirectoryName(strIndex))
        File.WriteAllText(strIndex, "<Files />")
        Dim listSeen As List(Of String) = Try_(Sub() CallHandler("mnuDeveloperDisconnectProject_Click"),
                                               Function(f)
                                                   ' Only the message box asking to close the current
                                                   ' project is answered here, with a posted Cancel
                                                   ' click; every other window gets the default OK/Yes.
                                                   If f.GetType().Name <> "MessageBoxForm" OrElse Not Field(Of String)(f, "msgbox_text").Contains("close the current project") Then Return False
                                                   f.BeginInvoke(New Action(Sub() f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Cancel").PerformClick()))
                                                   Return True
                                               End Function)
        Assert.True(File.Exists(strIndex), String.Join(" | ", listSeen))
        ' No message box may report that the project was disconnected.
        Assert.DoesNotContain("MessageBoxForm:The project has been disconnected", listSeen)
    End Sub
    <Fact>
    Public Sub WorkPlaceTechClose_KeepsAChangedFileItCannotCapture()
        NewProject("Test Wpt " & Now.Ticks, VeltaLiaProjectType.Job)
        Dim wpt As VeltaLiaWorkPlaceTechController = VeltaLiaGlobals.Current.CurrentProject.WorkPlaceTechController
        ' The file lies in the controller's folder, which is fetched on the UI thread.
        Dim strFile As String = S.OnUi(Function() wpt.WorkPlaceTechFolder(True)) & "Ahu1.vsd"
        ' A control file with no root node: a new file has no destination and is to be got manually.
        File.WriteAllText(S.OnUi(Function() wpt.WorkPlaceTechControlFileFullPath()), "<SsControl RootQtnid=""0""><Nodes /></SsControl>")
        File.WriteAllText(strFile, "changed in WorkPlace Tech")
        ' OnWtpProcessExited is called directly, as if the external process had ended; the close
        ' dialog it shows is confirmed with btnOK.
        Dim listSeen As List(Of String) = Try_(Sub() wpt.OnWtpProcessExited(),
                                               Function(f)
                                                   If Not TypeOf f Is Aldenor.Qt.UI.Tools.frmWorkPlaceTechClose Then Return False
                                                   Click(f, "btnOK")
                                                   Return True
                                               End Function)
        ' The changed file must still exist, and no recapture may be left pending.
        Assert.True(File.Exists(strFile), String.Join(" | ", listSeen))
        Assert.False(wpt.RecaptureIsPending())
    End Sub
End Class
