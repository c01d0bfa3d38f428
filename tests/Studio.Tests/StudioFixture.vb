' Starts the Studio once on its own single-threaded apartment thread and then keeps that thread in
' a message loop. Tests on other threads reach the Studio only through Invoke, by way of OnUi and
' Click. The constructor blocks until Run has either finished the start or caught its error, and
' then rethrows that error wrapped. CloseDialogsDuring runs an action on the UI thread while a
' timer closes every visible form the action opens, and it reports their type names. Run uses it
' for the licence and login checks, and Click uses it for menu items.
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Aldenor.IO
Imports Aldenor.Qt
Imports Aldenor.Applications.Studio

''' <summary>
''' The Studio started as its Sub Main starts it (settings, licence check, login, frmMain.Start) on one UI thread, once
''' for all tests; the site.ini files are the ones the Studio's build writes beside its exe.
''' </summary>
Public Class StudioFixture
    Public Property Studio As frmStudio
    ''' <summary>
    ''' Run signals this once, on success or failure, so the constructor never waits past the start;
    ''' mvarError is written before the signal and read only after it.
    ''' </summary>
    Private ReadOnly mvarReady As New ManualResetEvent(False)
    Private mvarError As Exception

    Public Sub New()
        Dim t As New Thread(AddressOf Run)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        mvarReady.WaitOne()
        If mvarError IsNot Nothing Then Throw New InvalidOperationException("The Studio did not start", mvarError)
    End Sub

    Private Sub Run()
        Try
            Dim asm As Assembly = GetType(frmStudio).Assembly
            Dim strDir As String = Path.GetDirectoryName(asm.Location)
            Dim strServer As String = Path.Combine(strDir, "Server")
            Directory.CreateDirectory(strServer)
            ' Each site.ini is written only when absent, so files already beside the exe stay as
            ' they are; the first points the network root at the Server folder created above, into
            ' which the second is written.
            If Not File.Exists(Path.Combine(strDir, "site.ini")) Then File.WriteAllText(Path.Combine(strDir, "site.ini"), "[Network]" & vbLf & "NetworkRootPath=" & strServer & vbLf)
            If Not File.Exists(Path.Combine(strServer, "site.ini")) Then File.WriteAllText(Path.Combine(strServer, "site.ini"), "[Database]" & vbLf & "ConnectionString=Data Source=127.0.0.1;Initial Catalog=aldenortest;Integrated Security=True" & vbLf)
            Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Aldenor Studio", "Config"))

            SwFile.ApplicationPathSet(strDir)
            Application.EnableVisualStyles()
            VeltaLiaGlobals.Current = New VeltaLiaGlobals()
            VeltaLiaGlobals.Current.Initialize(Nothing)
            Dim typeMain As Type = asm.GetType("Aldenor.Applications.Studio.modMain")
            ' modMain's methods are called by name through reflection, public or not, with no
            ' arguments; a name GetMethod cannot find makes the call throw, which the Catch turns
            ' into mvarError.
            Dim fnMain = Function(strName As String) typeMain.GetMethod(strName, BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(Nothing, Nothing)
            ' A failed licence check does not stop the start: it only sets InvalidLicense, which
            ' the menu tests expect to find True.
            CloseDialogsDuring(Sub() If Not CBool(fnMain("ValidateLicense")) Then VeltaLiaGlobals.Current.InvalidLicense = True)
            Dim boolUser As Boolean
            CloseDialogsDuring(Sub() boolUser = CBool(fnMain("ValidateUser")))
            If Not boolUser Then Throw New InvalidOperationException("No user for this login in VeltaLiaUsers (.ci/mariadb)")
            Aldenor.Qt.Ipc.VeltaLiaIpc.RegisterIpc()
            Dim objForms As Object = asm.GetType("Aldenor.Applications.Studio.My.MyProject").GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
            CType(objForms.GetType().GetProperty("frmMain").GetValue(objForms), frmMain).Start()
            ' Studio is whatever the globals' StudioForm holds once frmMain.Start has returned.
            Studio = CType(VeltaLiaGlobals.Current.StudioForm, frmStudio)
        Catch ex As Exception
            mvarError = ex
        End Try
        mvarReady.Set()
        ' Application.Run without a form pumps messages on this thread for the life of the
        ' process, which Invoke from the tests and the dialog-closing timers rely on; after a
        ' failed start the thread just ends.
        If mvarError Is Nothing Then Application.Run()
    End Sub

    ''' <summary>A control of frmStudio by its field name (menu items, status strip).</summary>
    Public Function Member(Of T)(strName As String) As T
        ' Looks the name up as an instance property of frmStudio, public or not, and reads it from
        ' Studio; a name with no such property throws. It does not switch threads, so callers wrap
        ' it in OnUi or Click.
        Return CType(GetType(frmStudio).GetProperty(strName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(Studio), T)
    End Function

    ''' <summary>Clicks the menu item on the UI thread; returns the type names of the windows it opened (each is closed).</summary>
    Public Function Click(strItem As String) As List(Of String)
        Return CType(Studio.Invoke(Function() CloseDialogsDuring(Sub() Member(Of ToolStripItem)(strItem).PerformClick())), List(Of String))
    End Function

    Public Function OnUi(Of T)(fn As Func(Of T)) As T
        ' Invoke runs fn on the UI thread and waits, and its Object result is cast back to T; an
        ' exception in fn is rethrown to the caller.
        Return CType(Studio.Invoke(fn), T)
    End Function

    Private Shared Function CloseDialogsDuring(act As Action) As List(Of String)
        Dim listBefore As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList()
        Dim listOpened As New List(Of String)
        Dim closeNew As Action = Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                         ' Hidden forms are skipped and stay open; a type opened
                                         ' twice is listed twice.
                                         If listBefore.Contains(f) OrElse Not f.Visible Then Continue For
                                         listOpened.Add(f.GetType().Name)
                                         f.Close()
                                     Next
                                 End Sub
        ' A Windows Forms timer ticks through the calling thread's message loop, so a modal dialog
        ' shown inside act, which pumps its own loop, is closed after about half a second and act
        ' can return; the method therefore has to run on the UI thread.
        Dim tmr As New System.Windows.Forms.Timer With {.Interval = 500}
        AddHandler tmr.Tick, Sub() closeNew()
        tmr.Start()
        Try
            act()
        Finally
            tmr.Dispose()
        End Try
        ' One last pass after act catches forms that were shown without blocking after the last
        ' tick.
        closeNew()
        Return listOpened
    End Function
End Class

''' <summary>One Studio for every test class of this project: Mono's Windows Forms keeps one UI thread per process.</summary>
<Xunit.CollectionDefinition("Studio")>
Public Class StudioCollection
    Implements Xunit.ICollectionFixture(Of StudioFixture)
End Class
