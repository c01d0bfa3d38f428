' Checks that the project database follows the project folder: the drawing list is synched with
' the files on disk, and an older database version is upgraded. Each test opens a project through
' DsStart, edits its database directly over the SQLite ODBC driver with Query, then calls
' ProjectDb and reads the result back.
Imports System.Data.Odbc
Imports System.IO
Imports Aldenor.Applications.DesignerSuite
Imports Xunit

Public Class ProjectDbSynchTests
  Private Shared Function Query(strDb As String, strSql As String) As Object
    ' Backslashes become "/" in the path handed to the driver.
    Using conn As New OdbcConnection("Driver=SQLite3;Database=" & strDb.Replace("\", "/"))
      conn.Open()
      Using cmd As New OdbcCommand(strSql, conn)
        Return cmd.ExecuteScalar()
      End Using
    End Using
  End Function

  <Fact>
  Public Sub SynchListsTheProjectsDrawingsAndDropsVanishedOnes()
    Dim ds As DsStart = DsStart.Open("synch")
    Dim strDb As String = ds.Globals.Project.ProjectDbFullPath()
    ' The row names a drawing that is not in 01Drawings, so the synch has a row to drop.
    Query(strDb, "INSERT INTO VsdFiles (FileName, DisplayOrder, IsFileFound) VALUES ('01Drawings\Gone.vsd', 1, 1)")

    Dim pdb As New ProjectDb(ds.Globals)
    Dim strError As String = ""
    Dim tblFiles As ProjectDbVsdFileTable = pdb.LoadAndSynchVsdFileTable(strError)
    Assert.Equal("", strError)
    ' After the synch the missing drawing's row is gone, while the sample drawing, the only .vsd
    ' copied in, has a row marked as found.
    Assert.Equal(0L, CLng(Query(strDb, "SELECT COUNT(*) FROM VsdFiles WHERE FileName = '01Drawings\Gone.vsd'")))
    Assert.Equal(1L, CLng(Query(strDb, "SELECT COUNT(*) FROM VsdFiles WHERE FileName = '01Drawings\Sample Drawing.vsd' AND IsFileFound")))
    ' A full path with "/" finds its row.
    Dim tblNow As New ProjectDbVsdFileTable(pdb.ProjectDbConnection)
    Assert.Equal("", tblNow.LoadFromDatabase("SELECT * FROM VsdFiles", ProjectDbVsdFileTableGeneratedBase.LoadFromDatabaseFlags.None))
    ' The lookup by full path goes through the snapshot tree root and uses a path built with "/",
    ' the separator DsStart writes.
    Assert.NotNull(tblNow.FindByFileNameFullPath(pdb.SnapshotTreeRoot, ds.ProjectDir & "/01Drawings/Sample Drawing.vsd", strError))
  End Sub

  <Fact>
  Public Sub UpgradesA401DatabaseToTheCurrentVersion()
    Dim ds As DsStart = DsStart.Open("upgrade")
    Dim strDb As String = ds.Globals.Project.ProjectDbFullPath()
    ' The version is set back to 4.01 directly; EnsureDatabaseIsCurrent is expected to bring it up
    ' to 4.04.
    Query(strDb, "UPDATE Constants SET DatabaseVersion = 4.01")
    Dim pdb As New ProjectDb(ds.Globals)
    Assert.Equal("", pdb.EnsureDatabaseIsCurrent(ProjectDb.CurrentDatabaseVersion))
    Assert.Equal(4.04, CDbl(Query(strDb, "SELECT DatabaseVersion FROM Constants")))
  End Sub
End Class
