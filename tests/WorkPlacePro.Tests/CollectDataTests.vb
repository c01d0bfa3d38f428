' Drives data collection end to end: each test writes a .wpc for some logs, runs the host's
' CollectData command against the station from StationTestBase, then reads the tables it fills in
' Local.mdb through Query. A log's table name joins its node path with underscores, so
' Station/Logs/OATemp lands in Station_Logs_OATemp. The last two tests open the utility's forms in
' this process instead and read their private controls through reflection.
Imports System.Data.Odbc
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Aldenor.Applications.WorkPlacePro
Imports Xunit

' CollectData as the host starts it (each run in its own process, ended after 90 s), and the local data it leaves.
Public Class CollectDataTests
    Inherits StationTestBase

    <Fact>
    Public Sub CollectsEveryArchivedRecordOfEachLogOnce()
        ' Each log is one request to the station: a response left open holds its connection (two per host), so a third log waits.
        RunHost(WriteWpc(Logs), "CollectData")
        Dim strDb As String = Path.Combine(Folder, "Local.mdb")
        For i As Integer = 0 To Logs.Length - 1
            ' The station holds 24 hourly records per log, so a first run must leave exactly 24
            ' rows in each table.
            Assert.Equal(24L, CLng(Query(strDb, "SELECT Count(*) FROM [Station_Logs_" & Logs(i) & "]")))
            ' Log i holds the values 10*i+h for hours 0 to 23, so the newest rows hold 23, 33 and
            ' 43 for OATemp, RATemp and SATemp.
            Assert.Equal(10.0 * i + 23, CDbl(Query(strDb, "SELECT Value FROM [Station_Logs_" & Logs(i) & "] ORDER BY TStamp DESC LIMIT 1")))
        Next
        ' The Status text arrives as the station wrote it, braces included.
        Assert.Equal("{ok}", CStr(Query(strDb, "SELECT Status FROM [Station_Logs_OATemp] LIMIT 1")))
        ' A second run over the same logs must add only records newer than the newest local one,
        ' so the count stays at 24 rather than doubling.
        RunHost(WriteWpc(Logs), "CollectData")
        Assert.Equal(24L, CLng(Query(strDb, "SELECT Count(*) FROM [Station_Logs_OATemp]")))
    End Sub

    <Fact>
    Public Sub ARecordOneSecondNewerThanTheNewestLocalOneIsCollected()
        ' The newest local record is one second older than the station's newest, as in a log that records every second.
        RunHost(WriteWpc("OATemp"), "CollectData")
        Dim strDb As String = Path.Combine(Folder, "Local.mdb")
        ' Moving the newest local row (hour 23, value 23) back one second leaves a newest local
        ' record just older than the station's hour-23 record. Only that record is newer, so the
        ' next run adds it: 24 + 1 = 25.
        Query(strDb, "UPDATE [Station_Logs_OATemp] SET TStamp = '2026-12-14 22:59:59' WHERE Value = 23")
        RunHost(WriteWpc("OATemp"), "CollectData")
        Assert.Equal(25L, CLng(Query(strDb, "SELECT Count(*) FROM [Station_Logs_OATemp]")))
    End Sub

    <Fact>
    Public Sub RefusedCredentialsLeaveTheNewTableEmpty()
        Dim strDb As String = Path.Combine(Folder, "Local.mdb")
        ' This is set before RunHost writes the host's config, so the run signs in with a password
        ' the station refuses. RunHost still requires a zero exit code, and the table is created
        ' but left empty.
        HostPassword = "wrong"
        RunHost(WriteWpc(Logs), "CollectData")
        Assert.Equal(0L, CLng(Query(strDb, "SELECT Count(*) FROM [Station_Logs_OATemp]")))
    End Sub

    <Fact>
    Public Sub ALogTheStationDoesNotHoldGetsNoRowsWhileTheOthersAreCollected()
        ' NoSuch names no log on the station, yet the run must still succeed and fill OATemp.
        RunHost(WriteWpc("OATemp", "NoSuch"), "CollectData")
        Dim strDb As String = Path.Combine(Folder, "Local.mdb")
        Assert.Equal(24L, CLng(Query(strDb, "SELECT Count(*) FROM [Station_Logs_OATemp]")))
        Assert.Equal(0L, CLng(Query(strDb, "SELECT Count(*) FROM [Station_Logs_NoSuch]")))
    End Sub

    <Fact>
    Public Sub AWpcItsSchemaRefusesIsReportedToTheHost()
        Dim strWpc As String = WriteWpc(Logs)
        ' Replace renames both the opening and the closing nodes tag, so the file stays
        ' well-formed XML that only the schema refuses.
        File.WriteAllText(strWpc, File.ReadAllText(strWpc).Replace("nodes>", "nodez>"))
        ' The returned text is the error, and it must name the element the schema refused.
        Assert.Contains("'nodez'", New WpuInterface().LaunchDataCollectionUtility(AddressList("secret"), strWpc, True, "", "", 0, ""))
        ' A report or batch file that its schema refuses (the .wpc is neither) is reported too.
        Assert.StartsWith("Unable to load", New WpuInterface().LaunchReportGeneratorUtility(strWpc, True, "", "", 0, "", Path.GetTempPath()))
        ' Appending an empty string turns Nothing into "", so a Nothing result fails as well.
        Assert.NotEqual("", New WpuInterface().LaunchBatchFileUtility(strWpc, True, "") & "")
    End Sub

    <Fact>
    Public Sub LogViewShowsTheLocalRowsOfTheSelectedLog()
        RunHost(WriteWpc(Logs), "CollectData")
        Call New WpuInterface().LaunchDataCollectionUtility(AddressList("secret"), WriteWpc(Logs), False, "", "", 0, "")
        Dim frm As Form = Application.OpenForms.Cast(Of Form).First(Function(f) f.GetType().Name = "frmDataCollectionUtility")
        ' Reads a form's private instance field whose name is the control name with a leading
        ' underscore.
        Dim fnField = Function(o As Object, strName As String) o.GetType().GetField("_" & strName, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(o)
        Dim tv As TreeView = CType(fnField(frm, "tv"), TreeView)
        ' This selects Station, then Logs, then its second child, RATemp, following the node order
        ' in the .wpc.
        tv.SelectedNode = tv.Nodes(0).Nodes(0).Nodes(1)
        CType(fnField(frm, "mnuLogViewData"), MenuItem).PerformClick()
        Dim view As Form = Application.OpenForms.Cast(Of Form).First(Function(f) f.GetType().Name = "frmLogView")
        ' RATemp holds 24 records valued 10 to 33, so the expected text is the count followed by
        ' the first grid row's value, the newest one, 33.
        Dim strRecords As String = CType(fnField(view, "txtRecordCount"), TextBox).Text & " " & CType(CType(fnField(view, "dgLog"), DataGrid).DataSource, DataTable).Rows(0)("Value").ToString()
        ' Every open form is disposed before asserting, so no form stays open when the assertion
        ' fails.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        Assert.Equal("24 33", strRecords)
    End Sub

    <Fact>
    Public Sub ClosingTheStatusFormKeepsItsAbortWhenEnableAbortIsRead()
        Using frm As New frmDataCollectionStatus
            frm.Show()
            frm.Close()
            ' Reading EnableAbort after the form has closed must not clear the Abort flag that
            ' closing set.
            Dim boolEnabled As Boolean = frm.EnableAbort
            Assert.True(frm.Abort)
        End Using
    End Sub
End Class
