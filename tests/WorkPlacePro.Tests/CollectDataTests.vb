Imports System.Data.Odbc
Imports System.IO
Imports Aldenor.Applications.WorkPlacePro
Imports Xunit

' CollectData (auto-run) against the loopback station stand-in (station.py) into an Access file (SQLite here).
Public Class CollectDataTests
    Implements IDisposable

    Private ReadOnly mstrDir As String = Path.Combine(Path.GetTempPath(), "wpp-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mintPort As Integer
    Private ReadOnly mprocStation As Process

    Public Sub New()
        Directory.CreateDirectory(mstrDir)
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        mintPort = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        mprocStation = Process.Start(New ProcessStartInfo("python3", String.Format("""{0}"" {1} admin secret", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "station.py"), mintPort)) With {.UseShellExecute = False})
        For i As Integer = 1 To 50
            Try
                Using client As New Net.Sockets.TcpClient("127.0.0.1", mintPort)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not mprocStation.HasExited Then mprocStation.Kill()
        Directory.Delete(mstrDir, True)
    End Sub

    Private Function CollectData(strPassword As String) As String
        Dim strDb As String = Path.Combine(mstrDir, "Local.mdb")
        If Not File.Exists(strDb) Then File.WriteAllBytes(strDb, New Byte() {})
        Dim strWpc As String = Path.Combine(mstrDir, "Test.wpc")
        File.WriteAllText(strWpc, String.Format(
            "<wputilities version=""2.0"" xmlns=""WpcFile.xsd""><moduledata module=""datacollection"" version=""2.0"">" &
            "<localdatabase netprovider=""AccessOleDb"" filename=""{0}"" /><station collectfrom=""STATION"" url=""127.0.0.1:{1}"" />" &
            "<options retainfor=""FOREVER"" commandlogs=""False"" archivedatabasename=""ARCHIVE"" /><nodes>" &
            "<node name=""Station"" class=""tridium.foundation.station""><node name=""Logs"" class=""tridium.containers.bundlenode"">" &
            "<node name=""OA_Temp"" class=""tridium.apps.analoglognode"" alias=""OutsideAir"" checked=""True"" /></node></node>" &
            "</nodes></moduledata></wputilities>", strDb, mintPort))
        Dim wpu As New WpuInterface
        wpu.LaunchDataCollectionUtility(String.Format("127.0.0.1:{0}`admin`{1}`Station`es`10000", mintPort, strPassword), strWpc, True, "", "", 0, "")
        Return strDb
    End Function

    Private Shared Function Query(strDb As String, strSql As String) As Object
        Using conn As New OdbcConnection("Driver=SQLite3;Database=" & strDb & ";NoCreat=1")
            conn.Open()
            Using cmd As New OdbcCommand(strSql, conn)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    <Fact>
    Public Sub CollectsEveryArchivedRecordOnceIntoTheLogsTable()
        Dim strDb As String = CollectData("secret")
        Assert.Equal(24L, CLng(Query(strDb, "SELECT Count(*) FROM [Station_Logs_OutsideAir]")))
        Assert.Equal(20.0, CDbl(Query(strDb, "SELECT Value FROM [Station_Logs_OutsideAir] ORDER BY TStamp DESC LIMIT 1")))
        Assert.Equal("{ok}", CStr(Query(strDb, "SELECT Status FROM [Station_Logs_OutsideAir] LIMIT 1")))
        CollectData("secret")
        Assert.Equal(24L, CLng(Query(strDb, "SELECT Count(*) FROM [Station_Logs_OutsideAir]")))
    End Sub

    <Fact>
    Public Sub RefusedCredentialsLeaveTheNewTableEmpty()
        Dim strDb As String = CollectData("wrong")
        Assert.Equal(0L, CLng(Query(strDb, "SELECT Count(*) FROM [Station_Logs_OutsideAir]")))
    End Sub
End Class
