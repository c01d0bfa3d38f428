' Runs an import script from the project explorer's Tools > Import Scripts window, as a user who
' types a script path and clicks Import. The test builds a source database with two valve rows,
' writes a script that creates Parts.mdb from it, shows the explorer and lets a timer fill in the
' window once it appears. After the window closes, Parts.mdb is read back and must hold both
' valves with their descriptions.
Imports System.Data.Odbc
Imports System.IO
Imports System.Windows.Forms
Imports Xunit

Public Class ImportScriptsWindowTests
  <Fact>
  Public Sub ScriptChosenByItsAbsolutePathImportsTheSourceRows()
    Dim ds As DsStart = DsStart.Open("rcimport")
    ' A source Access file (SQLite stand-in) with two valves, and a script that builds Parts.mdb from it.
    Dim strSrc As String = Path.Combine(ds.ProjectDir, "Source.mdb")
    Dim strOut As String = Path.Combine(ds.ProjectDir, "Parts.mdb")
    ' The source file is made through the SQLite ODBC driver, and the script's two database
    ' entries name both files by their absolute paths.
    Using conn As New OdbcConnection("Driver=SQLite3;Database=" & strSrc)
      conn.Open()
      Using cmd As New OdbcCommand("CREATE TABLE Valves (PN TEXT, D TEXT); INSERT INTO Valves VALUES ('VRC-1', 'Ball valve'); INSERT INTO Valves VALUES ('VRC-2', 'Globe valve')", conn)
        cmd.ExecuteNonQuery()
      End Using
    End Using
    Dim strScript As String = Path.Combine(ds.ProjectDir, "ImportValves.xml")
    File.WriteAllText(strScript,
      "<importscript xmlns=""SwImportScript.xsd"">" & vbLf &
      "  <databases>" & vbLf &
      "    <database tag=""src"" netprovider=""AccessOleDb"" filename=""" & strSrc & """ />" & vbLf &
      "    <database tag=""out"" netprovider=""AccessOleDb"" filename=""" & strOut & """ />" & vbLf &
      "  </databases>" & vbLf &
      "  <actions>" & vbLf &
      "    <selectdatabase database=""out"" />" & vbLf &
      "    <createdatabase database=""out"" />" & vbLf &
      "    <createtable class=""Database.Part"" tabledest=""Parts"" />" & vbLf &
      "    <action action=""importrecords"" class=""Database.Part"" querydb=""src"" querysql=""SELECT PN, D FROM Valves"" tabledest=""Parts"" keyfields=""MfgPartNumber"">" & vbLf &
      "      <fields>" & vbLf &
      "        <field name=""MfgPartNumber"" value=""PN"" />" & vbLf &
      "        <field name=""Description"" value=""D"" />" & vbLf &
      "      </fields>" & vbLf &
      "    </action>" & vbLf &
      "  </actions>" & vbLf &
      "</importscript>")

    ds.Explorer.Show()
    ' Tools > Import Scripts...: the script's path is typed and run as a user would, not interactively.
    Dim mnu As ToolStripMenuItem = CType(CType(ds.Explorer.MainMenuStrip.Items("mnuTools"), ToolStripMenuItem).DropDownItems("mnuToolsImportScripts"), ToolStripMenuItem)
    ' boolRan makes the handler fill and run the window only once, although the timer keeps
    ' ticking while the window is open.
    Dim boolRan As Boolean = False
    Using tmr As New Timer With {.Interval = 300}
      AddHandler tmr.Tick, Sub()
                             For Each frm As Aldenor.DbManager.frmImportScripts In Application.OpenForms.OfType(Of Aldenor.DbManager.frmImportScripts)().ToArray()
                               If frm.Visible AndAlso Not boolRan Then
                                 boolRan = True
                                 frm.Controls.Find("txtFileName", True)(0).Text = strScript
                                 CType(frm.Controls.Find("chkInteractive", True)(0), CheckBox).Checked = False
                                 ' The click runs the script synchronously inside this tick
                                 ' handler; setting DialogResult afterwards ends the modal window.
                                 CType(frm.Controls.Find("btnImportScript", True)(0), Button).PerformClick()
                                 frm.DialogResult = DialogResult.Cancel
                               End If
                             Next
                           End Sub
      tmr.Start()
      ' The menu click opens the window modally and returns only after DialogResult has ended it.
      mnu.PerformClick()
    End Using
    ds.Explorer.Dispose()

    ' boolRan shows the window appeared; without it, a window that never opened would show up only
    ' as missing rows.
    Assert.True(boolRan)
    Using conn As New OdbcConnection("Driver=SQLite3;Database=" & strOut)
      conn.Open()
      ' The subquery sorts the rows by part number before group_concat joins them with ";", so the
      ' expected text does not depend on the order of insertion.
      Using cmd As New OdbcCommand("SELECT group_concat(MfgPartNumber || '=' || Description, ';') FROM (SELECT * FROM Parts ORDER BY MfgPartNumber)", conn)
        Assert.Equal("VRC-1=Ball valve;VRC-2=Globe valve", cmd.ExecuteScalar())
      End Using
    End Using
  End Sub
End Class
