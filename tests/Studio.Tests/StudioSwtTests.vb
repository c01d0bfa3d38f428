' Runs the Studio's account-server client against a separate server process started from the build
' output: an added user comes back in the account's user list and can log in, the start path
' round-trips, and licence registration is refused. Each test gets its own process and fresh data
' folder, since xUnit makes a new class instance per test and calls Dispose after it.
Imports System.Diagnostics
Imports System.IO
Imports Aldenor.Qt
Imports Aldenor.Qt.SwtServer
Imports Xunit

''' <summary>
''' The Studio's account-server client ([SwtServer] Url) against the SWT stand-in of stubs/SwtServer on
''' this machine: users it is given come back in the account's user list (Help - Email Admins, Users and Licenses);
''' licence actions are refused.
''' </summary>
<Collection("Studio")>
Public Class StudioSwtTests
    Implements IDisposable

    Private ReadOnly mvarServer As Process

    Public Sub New(fixture As StudioFixture)
        Dim strExe As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(StudioSwtTests).Assembly.Location), "../../../../stubs/SwtServer/bin/Debug/SwtServer.exe"))
        Dim strData As String = Path.Combine(Path.GetTempPath(), "swt18-" & Guid.NewGuid.ToString("N"))
        ' The server is started under mono with a port and a fresh data folder; reading its first
        ' output line waits for the process before any request, and the ini Url then points the
        ' client at that same port.
        mvarServer = Process.Start(New ProcessStartInfo("mono", """" & strExe & """ 8718 """ & strData & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        mvarServer.StandardOutput.ReadLine()
        VeltaLiaGlobals.Current.IniFile.WriteEntry("SwtServer", "Url", "http://127.0.0.1:8718/")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The process is killed after each test, so the next test starts its own.
        mvarServer.Kill()
    End Sub

    <Fact>
    Public Sub AddedUserIsListedForItsAccount_AndStartPathIsKept()
        Dim client As New VeltaLiaClientSwt
        Dim user As New VeltaLiaUserNode
        user.FirstName.Value = "Ada18"
        user.EmailAddress.Value = "ada18@example.test"
        user.IsAccountManager.Value = True
        Dim strError As String = ""
        Dim intNumber As Integer = client.AddUser(1818, user, "pw18", strError)
        Assert.Equal("", strError)
        Assert.Equal(1, intNumber)
        Dim list As VeltaLiaUserList = VeltaLiaClientSwt.GetUsers(1818, strError)
        Assert.Equal("ada18@example.test", list.Single().EmailAddress.Value)
        Assert.True(list.Single().IsAccountManager.Value)
        Assert.Equal("ada18@example.test", client.LoginUser("ada18@example.test", "pw18", strError).EmailAddress.Value)
        Assert.Null(client.LoginUser("ada18@example.test", "wrong", strError))
        Assert.Equal("", client.SetStudioStartPath(1818, "/srv/studio18"))
        Assert.Equal("/srv/studio18", client.GetStudioStartPath(1818, strError))
    End Sub

    <Fact>
    Public Sub LicenceActionsAreRefused()
        Dim strError As String = ""
        Assert.Equal(0, New VeltaLiaClientSwt().RegisterLicense(New VeltaLiaUserNode, "pw", "code", "machine", "host", strError))
        Assert.Contains("refused", strError)
    End Sub
End Class
