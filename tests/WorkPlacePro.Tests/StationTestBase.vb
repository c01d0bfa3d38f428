' Gives each test a fresh temp folder and a station process on a free loopback port. It also
' provides helpers that write the data collection file, build the station address list, run the
' host program and query the local database. The constructor writes station.json, starts
' station.py with it and waits for the port to accept connections; Dispose kills that process and
' deletes the folder. HostPassword is read when RunHost writes the host's config, so a test
' changes it before calling RunHost.
Imports System.Data.Odbc
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Aldenor.Applications.WorkPlacePro
Imports Xunit

' The loopback station stand-in (station.py) holding three logs of 24 hourly records, a folder for the utilities' files and
' their Access file (SQLite here), and the example host that does the host program's part.
Public MustInherit Class StationTestBase
    Implements IDisposable

    ''' <summary>
    ''' The order matters: log i gets the values 10*i+h, and tests address logs by index and by tree
    ''' position.
    ''' </summary>
    Protected Shared ReadOnly Logs() As String = {"OATemp", "RATemp", "SATemp"}
    ''' <summary>
    ''' Each instance gets its own folder, so each test's database, files and scheduler jobs stay
    ''' apart.
    ''' </summary>
    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "wpp-" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly Port As Integer
    Protected HostPassword As String = "secret"
    Private ReadOnly mprocStation As Process

    Public Sub New()
        Directory.CreateDirectory(Folder)
        ' Binding to port 0 lets the system pick a free port; the listener is then stopped so the
        ' station can bind that port.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        ' Each log holds 24 records, one per hour from 00:00 to 23:00 of one day, valued 10*i+h
        ' with status {ok}: OATemp 0 to 23, RATemp 10 to 33, SATemp 20 to 43.
        Dim strLogs As String = String.Join(",", Logs.Select(Function(strLog, i) """Station/Logs/" & strLog & """: [" & String.Join(",",
            Enumerable.Range(0, 24).Select(Function(h) String.Format("{{""TStamp"": ""2026-12-14 {0:00}:00:00"", ""Value"": {1}, ""Status"": ""{{ok}}""}}", h, 10 * i + h))) & "]"))
        File.WriteAllText(Path.Combine(Folder, "station.json"), "{""hostId"": ""J5-TEST"", ""stationName"": ""Station"", ""logs"": {" & strLogs & "}}")
        ' The station gets its data file, the port, and the user and password it accepts, admin
        ' and secret, which AddressList and the default HostPassword match.
        mprocStation = Process.Start(New ProcessStartInfo("python3", String.Format("""{0}"" ""{1}"" {2} admin secret",
            Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "station.py"), Path.Combine(Folder, "station.json"), Port)) With {.UseShellExecute = False})
        ' Tries to connect up to 50 times, 100 ms apart (about five seconds in all), so tests
        ' start once the station listens.
        For i As Integer = 1 To 50
            Try
                Using client As New Net.Sockets.TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill throws on a process that has already exited, so the process is checked first.
        If Not mprocStation.HasExited Then mprocStation.Kill()
        Directory.Delete(Folder, True)
    End Sub

    Protected Function WriteWpc(ParamArray logNames() As String) As String
        Dim strDb As String = Path.Combine(Folder, "Local.mdb")
        ' The empty file is created only when it is missing, so a database from an earlier run in
        ' the same test is kept.
        If Not File.Exists(strDb) Then File.WriteAllBytes(strDb, New Byte() {})
        ' Every call rewrites the same Test.wpc, so the latest call decides which logs the next
        ' run collects.
        Dim strWpc As String = Path.Combine(Folder, "Test.wpc")
        File.WriteAllText(strWpc, String.Format(
            "<wputilities version=""2.0"" xmlns=""WpcFile.xsd""><moduledata module=""datacollection"" version=""2.0"">" &
            "<localdatabase netprovider=""AccessOleDb"" filename=""{0}"" /><station collectfrom=""STATION"" url=""127.0.0.1:{1}"" />" &
            "<options retainfor=""FOREVER"" commandlogs=""True"" archivedatabasename=""ARCHIVE"" /><nodes>" &
            "<node name=""Station"" class=""tridium.foundation.station""><node name=""Logs"" class=""tridium.containers.bundlenode"">{2}</node></node>" &
            "</nodes></moduledata></wputilities>", strDb, Port,
            String.Concat(logNames.Select(Function(n) "<node name=""" & n & """ class=""tridium.apps.analoglognode"" checked=""True"" />"))))
        Return strWpc
    End Function

    Protected Function AddressList(strPassword As String) As String
        ' The fields are separated by backticks: the address with its port, the user, the
        ' password, the station name, then two fixed values.
        Return String.Format("127.0.0.1:{0}`admin`{1}`Station`es`10000", Port, strPassword)
    End Function

    ' The example host (doing the host program's part) on this station; a run still going after 90 s is ended and fails.
    Protected Function RunHost(ParamArray args() As String) As String
        ' The config sits next to the host program in the shared output folder and is rewritten on
        ' every run, so it always carries the current HostPassword.
        Dim strExe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WorkPlaceProHost.exe")
        File.WriteAllText(strExe & ".config", "<configuration><appSettings><add key=""StationAddressList"" value=""" & AddressList(HostPassword) & """ /></appSettings></configuration>")
        ' Each argument is quoted so a path with spaces stays one argument, and the working
        ' directory is the test folder.
        Using proc As Process = Process.Start(New ProcessStartInfo("mono", """" & strExe & """ " & String.Join(" ", args.Select(Function(a) """" & a & """"))) With {.UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = Folder})
            ' Output is read asynchronously before the wait, so a full output pipe cannot stall
            ' the host while this waits for it.
            Dim output As Threading.Tasks.Task(Of String) = proc.StandardOutput.ReadToEndAsync()
            If Not proc.WaitForExit(90000) Then proc.Kill()
            ' The second wait lets a killed process finish exiting, so its ExitCode can be read.
            proc.WaitForExit()
            Assert.True(proc.ExitCode = 0, "The host did not finish: " & output.Result)
            Return output.Result
        End Using
    End Function

    Protected Shared Function Query(strDb As String, strSql As String) As Object
        ' NoCreat=1 makes opening a missing file fail instead of creating an empty database.
        Using conn As New OdbcConnection("Driver=SQLite3;Database=" & strDb & ";NoCreat=1")
            conn.Open()
            Using cmd As New OdbcCommand(strSql, conn)
                ' Returns the first column of the first row, or Nothing when there are no rows, so
                ' statements such as UPDATE can also be run through it.
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function
End Class
