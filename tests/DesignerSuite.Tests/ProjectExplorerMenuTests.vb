Imports System.Data.Odbc
Imports System.Windows.Forms
Imports Aldenor.Applications.DesignerSuite
Imports Xunit

Public Class ProjectExplorerMenuTests
  Private Shared Function MenuItem(ds As DsStart, strMenu As String, strItem As String) As ToolStripMenuItem
    Return CType(CType(ds.Explorer.MainMenuStrip.Items(strMenu), ToolStripMenuItem).DropDownItems(strItem), ToolStripMenuItem)
  End Function

  Private Shared Function Query(strDb As String, strSql As String) As Object
    Using conn As New OdbcConnection("Driver=SQLite3;Database=" & strDb.Replace("\", "/"))
      conn.Open()
      Using cmd As New OdbcCommand(strSql, conn)
        Return cmd.ExecuteScalar()
      End Using
    End Using
  End Function

  <Fact>
  Public Sub ScanWritesTheDrawingsPagesIntoTheProjectDatabase()
    Dim ds As DsStart = DsStart.Open("i21scan")
    ds.Explorer.Show()
    MenuItem(ds, "mnuProject", "mnuProjectScan").PerformClick()
    Dim strDb As String = ds.Globals.Project.ProjectDbFullPath()
    Assert.Equal("Page-1", Query(strDb, "SELECT PageName FROM VsdPages INNER JOIN VsdFiles ON VsdPages.FileID = VsdFiles.FileID WHERE VsdFiles.FileName = '01Drawings\Sample Drawing.vsd'"))
    Assert.NotNull(Query(strDb, "SELECT TSPagesLastScanned FROM VsdFiles WHERE FileName = '01Drawings\Sample Drawing.vsd'"))
    ds.Explorer.Dispose()
  End Sub
End Class
