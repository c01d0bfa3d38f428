' Drives the project explorer's menus and the import wizard's forms as a user would, on projects
' set up by DsStart.Open, and checks what the dialogs show and what they write to databases, XML
' and INI files. A modal dialog blocks PerformClick, so ClickShows starts a Windows Forms timer
' before the click. Its ticks run inside the dialog's message loop, close any message box in the
' way, read the target form once through a callback and cancel it so the click returns. Query
' opens a separate SQLite ODBC connection per call, both to seed source files and to read results.
Imports System.Data.Odbc
Imports System.Windows.Forms
Imports Aldenor.Applications.DesignerSuite
Imports Xunit

Public Class ProjectExplorerMenuTests
  ''' <summary>
  ''' Looks up a top-level menu and one of its drop-down items by control name; a missing name gives
  ''' Nothing, which surfaces as a NullReferenceException here or at the caller's PerformClick.
  ''' </summary>
  Private Shared Function MenuItem(ds As DsStart, strMenu As String, strItem As String) As ToolStripMenuItem
    Return CType(CType(ds.Explorer.MainMenuStrip.Items(strMenu), ToolStripMenuItem).DropDownItems(strItem), ToolStripMenuItem)
  End Function

  ''' <summary>
  ''' Returns the first column of the first row, or Nothing when there is none; the seeding calls
  ''' pass several semicolon-separated statements in one text, and opening creates the file when it
  ''' does not exist yet.
  ''' </summary>
  Private Shared Function Query(strDb As String, strSql As String) As Object
    Using conn As New OdbcConnection("Driver=SQLite3;Database=" & strDb.Replace("\", "/"))
      conn.Open()
      Using cmd As New OdbcCommand(strSql, conn)
        Return cmd.ExecuteScalar()
      End Using
    End Using
  End Function

  ''' <summary>Clicks a menu item that shows a modal dialog; fnSeen reads the dialog once shown, then it is cancelled.</summary>
  Private Shared Function ClickShows(Of T As Form)(mnu As ToolStripMenuItem, fnSeen As Func(Of T, String)) As String
    ' Stays Nothing if no visible T was seen before the click returned.
    Dim strSeen As String = Nothing
    ' The timer ticks on the UI thread, so while PerformClick is still blocked, its handler runs
    ' every 300 ms from the modal dialog's own message loop.
    Using tmr As New Timer With {.Interval = 300}
      AddHandler tmr.Tick, Sub()
                             ' A snapshot array is taken because closing a form during the loop
                             ' changes Application.OpenForms.
                             Dim afrm As Form() = Application.OpenForms.Cast(Of Form).ToArray()
                             ' A message box on the way is answered OK, as a user would; the dialog is read on a later tick.
                             Dim frmBox As Form = afrm.FirstOrDefault(Function(f) f.GetType.Name = "MessageBoxForm")
                             ' Returning right after the close means the target form is never read
                             ' while a box is still in front of it.
                             If frmBox IsNot Nothing Then frmBox.Close() : Return
                             For Each frm As T In afrm.OfType(Of T)()
                               ' strSeen keeps only the first reading, so neither later ticks
                               ' before the modal loop ends nor further T forms call fnSeen again;
                               ' setting DialogResult ends ShowDialog, which lets PerformClick
                               ' return.
                               If frm.Visible AndAlso strSeen Is Nothing Then strSeen = fnSeen(frm) : frm.DialogResult = DialogResult.Cancel
                             Next
                           End Sub
      tmr.Start()
      ' Blocks until the dialog is dismissed; the Using block then disposes the timer, so no tick
      ' fires after this method returns.
      mnu.PerformClick()
    End Using
    Return strSeen
  End Function

  <Fact>
  Public Sub LicenseDialogShowsTheRefusal()
    Dim ds As DsStart = DsStart.Open("license")
    ds.Explorer.Show()
    ' The licence stand-in refuses every request with its system error.
    Assert.Equal("License Error: " & CStr(&H80041001),
                 ClickShows(Of frmLicense)(MenuItem(ds, "mnuHelp", "mnuHelpLicense"), Function(frm) frm.Controls.Find("lblStatus1", True)(0).Text))
    ds.Explorer.Dispose()
  End Sub

  <Fact>
  Public Sub ImportScriptsAndWizardOpenFromTheToolsMenu()
    Dim ds As DsStart = DsStart.Open("importtools")
    ds.Explorer.Show()
    ' An empty file-name box is what the import scripts dialog shows when opened from the menu.
    Assert.Equal("", ClickShows(Of Aldenor.DbManager.frmImportScripts)(MenuItem(ds, "mnuTools", "mnuToolsImportScripts"), Function(frm) frm.Controls.Find("txtFileName", True)(0).Text))
    ' The wizard lists the import sets of the DbManager folder (the start's Parts set).
    Assert.Equal("Parts", ClickShows(Of Aldenor.DbManager.frmImportWizard)(MenuItem(ds, "mnuTools", "mnuToolsImportWizard"),
                                                                          Function(frm) CType(frm.Controls.Find("lvImportSets", True)(0), ListView).Items(0).SubItems(1).Text))
    ds.Explorer.Dispose()
  End Sub

  <Fact>
  Public Sub ImportWizardRunUpdatesAddsTheSetsDatabaseNameAndItsNewParts()
    Dim ds As DsStart = DsStart.Open("importwizardrun")
    ' The start's Parts import set, run on a copy of the start's parts database as the current one.
    Dim strDb As String = IO.Path.Combine(ds.ProjectDir, "Parts.mdb")
    ' The set runs against a copy inside the project, so the file under StartBin stays unchanged.
    IO.File.Copy(IO.Path.Combine(DsStart.StartBin, "Db", "Parts.mdb"), strDb)
    ' These two settings make the wizard write into the copied database and read its sets from the
    ' project's DbManager folder.
    ds.Globals.Application.PartsDatabasePath = strDb
    ds.Globals.Application.DbManagerPath = ds.ProjectDir & "/DbManager/"
    ' The Parts subfolder must exist before Query creates NewParts.mdb and before ImportWizard.xml
    ' is written into it.
    IO.Directory.CreateDirectory(ds.ProjectDir & "/DbManager/Parts")
    ' The set given an Add New Parts action on a table of three parts in its folder, each field valued with its source column
    ' in brackets, as the action's copy button writes it.
    Query(ds.ProjectDir & "/DbManager/Parts/NewParts.mdb", "CREATE TABLE NewParts (MfgID TEXT, MfgPartNumber TEXT, Description TEXT); " &
          "INSERT INTO NewParts VALUES ('ACME', 'NP-1', 'One'), ('ACME', 'NP-2', 'Two'), ('ACME', 'NP-3', 'Three')")
    ' Each field becomes one element whose Value is its column name in brackets, e.g.
    ' FieldName="MfgID" Value="[MfgID]".
    Dim strFields As String = String.Concat({"MfgID", "MfgPartNumber", "Description"}.Select(Function(f) "<ImportWizardActionField FieldName=""" & f & """ Value=""[" & f & "]"" IsIncluded=""True"" />"))
    ' The shipped set file is copied with the new action spliced in right after its <Actions> tag,
    ' ahead of any actions already listed there.
    IO.File.WriteAllText(ds.ProjectDir & "/DbManager/Parts/ImportWizard.xml", IO.File.ReadAllText(IO.Path.Combine(DsStart.StartBin, "DbManager", "Parts", "ImportWizard.xml")).Replace("<Actions>",
      "<Actions><ImportWizardAction ActionName=""New Parts"" ActionType=""AddNewParts"" IsEnabled=""True"" FileName=""NewParts.mdb"" QueryType=""Table"" TableName=""NewParts"" DatabaseClass=""Database.Part""><Fields>" & strFields & "</Fields></ImportWizardAction>"))
    ds.Explorer.Show()
    ' Tools > Import Wizard...: the set is ticked and Run Updates clicked; the log it shows is read.
    ClickShows(Of Aldenor.DbManager.frmImportWizard)(MenuItem(ds, "mnuTools", "mnuToolsImportWizard"),
                                                    Function(frm)
                                                      ' Ticking the first set, Parts, and clicking Run
                                                      ' Updates happen inside the callback while the
                                                      ' wizard is still shown; returning "" then lets
                                                      ' ClickShows cancel the wizard.
                                                      CType(frm.Controls.Find("lvImportSets", True)(0), ListView).Items(0).Checked = True
                                                      CType(frm.Controls.Find("btnRunUpdates", True)(0), Button).PerformClick()
                                                      Return ""
                                                    End Function)
    ' Single asserts that exactly one output log is open; it stays open after the wizard is
    ' cancelled, so the test disposes it itself.
    Dim frmLog As Form = Application.OpenForms.OfType(Of Aldenor.DbManager.frmImportWizardOutputLog)().Single()
    Assert.Equal("The Import Wizard completed successfully", frmLog.Controls.Find("lblResultHeader", True)(0).Text)
    ' SQLite returns integers as 64-bit values, hence 1L for the search priority of the newly
    ' registered 'Parts' name.
    Assert.Equal(1L, Query(strDb, "SELECT DatabaseSearchPriority FROM DatabaseNames WHERE DatabaseName = 'Parts'"))
    ' group_concat over the ordered subquery folds the new rows into one string, so a single
    ' assertion checks their count, part numbers and descriptions.
    Assert.Equal("NP-1=One;NP-2=Two;NP-3=Three", Query(strDb, "SELECT group_concat(MfgPartNumber || '=' || Description, ';') FROM (SELECT * FROM Parts WHERE DatabaseName = 'Parts' ORDER BY MfgPartNumber)"))
    frmLog.Dispose()
    ds.Explorer.Dispose()
  End Sub

  <Fact>
  Public Sub ImportWizardCreateNewMakesASetFromTheShippedTemplate()
    Dim ds As DsStart = DsStart.Open("importwizardcreate")
    ds.Globals.Application.DbManagerPath = ds.ProjectDir & "/DbManager/"
    ' The template is copied into Templates\Parts under the project's DbManager path, and the add
    ' dialog picks the entry at index 0.
    IO.Directory.CreateDirectory(ds.ProjectDir & "/DbManager/Templates/Parts")
    IO.File.Copy(IO.Path.Combine(DsStart.StartBin, "DbManager", "Templates", "Parts", "ImportWizard.xml"), ds.ProjectDir & "/DbManager/Templates/Parts/ImportWizard.xml")
    ds.Explorer.Show()
    ' Tools > Import Wizard... > Create New...: a set name and database name typed, the start's template picked, OK.
    Dim strSets As String = ClickShows(Of Aldenor.DbManager.frmImportWizard)(MenuItem(ds, "mnuTools", "mnuToolsImportWizard"),
      Function(frm)
        ' The add dialog is modal too, so a second timer, nested in the first dialog's callback,
        ' fills it from inside its own message loop.
        Using tmr As New Timer With {.Interval = 300}
          AddHandler tmr.Tick, Sub()
                                 For Each frmAdd In Application.OpenForms.OfType(Of Aldenor.DbManager.frmImportWizardSetAdd)().Where(Function(f) f.Visible).ToArray()
                                   ' The timer is stopped first, so the form is filled and OK
                                   ' clicked only once, even if the click lasts longer than a
                                   ' tick.
                                   tmr.Stop()
                                   frmAdd.Controls.Find("txtImportSetName", True)(0).Text = "Wizard Set"
                                   frmAdd.Controls.Find("txtDatabaseName", True)(0).Text = "WIZARD"
                                   CType(frmAdd.Controls.Find("lbxTemplateName", True)(0), ListBox).SelectedIndex = 0
                                   CType(frmAdd.Controls.Find("btnOK", True)(0), Button).PerformClick()
                                 Next
                               End Sub
          tmr.Start()
          CType(frm.Controls.Find("btnImportSetAdd", True)(0), Button).PerformClick()
        End Using
        ' Read after the add dialog has closed; joining every row's database name also makes the
        ' assertion fail if any other set is listed.
        Return String.Join(";", CType(frm.Controls.Find("lvImportSets", True)(0), ListView).Items.Cast(Of ListViewItem).Select(Function(lvi) lvi.SubItems(1).Text))
      End Function)
    Assert.Equal("WIZARD", strSets)
    ' The new set's folder takes the typed set name, and its XML carries the typed database name.
    Assert.Contains("DatabaseName=""WIZARD""", IO.File.ReadAllText(ds.ProjectDir & "/DbManager/Wizard Set/ImportWizard.xml"))
    ds.Explorer.Dispose()
  End Sub

  <Fact>
  Public Sub ImportWizardAddActionGivesTheChosenTypeAndItsFields()
    ' The forms are built directly, with an empty action collection, without opening the explorer.
    Using frmSet As New Aldenor.DbManager.frmImportWizardSet With {.Actions = New Aldenor.DbManager.ImportWizardActionCollection},
          frmAdd As New Aldenor.DbManager.frmImportWizardActionAdd
      frmAdd.Initialize(frmSet)
      frmAdd.Show()
      ' Adding Basic Parts is the first group; its third type is Add New Parts.
      CType(frmAdd.Controls.Find("lbxActionTypes", True)(0), ListBox).SelectedIndex = 2
      ' OK fills Action from the selected type, and the class name Database.Part comes with it
      ' without being typed.
      CType(frmAdd.Controls.Find("btnOK", True)(0), Button).PerformClick()
      Assert.Equal(Aldenor.DbManager.ImportWizardActionType.AddNewParts, frmAdd.Action.ActionType)
      Assert.Equal("Database.Part", frmAdd.Action.DatabaseClass)
    End Using
  End Sub

  <Fact>
  Public Sub ImportWizardSetShownAndSavedKeepsItsPriority()
    ' A new folder for each run lets the copy keep the file name ImportWizard.xml.
    Dim strXml As String = IO.Path.Combine(IO.Path.GetTempPath(), "ImportWizardSet-" & Guid.NewGuid.ToString("N"), "ImportWizard.xml")
    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(strXml))
    IO.File.Copy(IO.Path.Combine(DsStart.StartBin, "DbManager", "Parts", "ImportWizard.xml"), strXml)
    Dim iwz As New Aldenor.DbManager.ImportWizard("Designer Suite 2005", Nothing, "", New Aldenor.IO.SwIniFile(strXml & ".ini"), "ImportWizard", "")
    Using frmSet As New Aldenor.DbManager.frmImportWizardSet
      frmSet.Initialize(iwz, strXml)
      frmSet.Show()
      ' OK saves the set back to strXml, so the assertion below checks that the priority survives
      ' loading and saving.
      CType(frmSet.Controls.Find("btnOK", True)(0), Button).PerformClick()
    End Using
    ' The start's Parts set has priority 1.
    Assert.Contains("DatabasePriority=""1""", IO.File.ReadAllText(strXml))
  End Sub

  <Fact>
  Public Sub ImportWizardActionListsTheTablesAndViewsOfAnAccessSource()
    Dim ds As DsStart = DsStart.Open("tablesandviews")
    Dim strDb As String = IO.Path.Combine(ds.ProjectDir, "Parts.mdb")
    IO.File.Copy(IO.Path.Combine(DsStart.StartBin, "Db", "Parts.mdb"), strDb)
    Dim strXml As String = ds.ProjectDir & "/DbManager/Parts/ImportWizard.xml"
    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(strXml))
    IO.File.Copy(IO.Path.Combine(DsStart.StartBin, "DbManager", "Parts", "ImportWizard.xml"), strXml)
    ' The AUTOINCREMENT table and its insert make SQLite create its internal sqlite_sequence table
    ' beside the two user tables and the view.
    Query(IO.Path.GetDirectoryName(strXml) & "/Source.mdb", "CREATE TABLE valves (Id INTEGER PRIMARY KEY AUTOINCREMENT); CREATE TABLE Pumps (Id TEXT); " &
          "INSERT INTO valves DEFAULT VALUES; CREATE VIEW AllParts AS SELECT Id FROM Pumps")
    Dim iwz As New Aldenor.DbManager.ImportWizard("Designer Suite 2005", Nothing, strDb, New Aldenor.IO.SwIniFile(strXml & ".ini"), "ImportWizard", ds.ProjectDir & "/DbManager/")
    Using frmSet As New Aldenor.DbManager.frmImportWizardSet, frmAction As New Aldenor.DbManager.frmImportWizardAction
      frmSet.Initialize(iwz, strXml)
      frmAction.Initialize(frmSet, New Aldenor.DbManager.ImportWizardAction With {.ActionName = "New Parts", .ActionType = Aldenor.DbManager.ImportWizardActionType.AddNewParts, .DatabaseClass = "Database.Part"})
      frmAction.Show()
      ' Picking the file is what fills cbxTableName from Source.mdb in the set's folder.
      CType(frmAction.Controls.Find("cbxDatabaseFile", True)(0), ComboBox).SelectedItem = "Source.mdb"
      ' Tables first, then the view (an Access saved query), each sorted without case; SQLite's own sqlite_sequence is left out.
      Assert.Equal({"Pumps", "valves", "AllParts"}, CType(frmAction.Controls.Find("cbxTableName", True)(0), ComboBox).Items.Cast(Of String).ToArray())
    End Using
  End Sub

  <Fact>
  Public Sub DrawingOpenedFromTheExplorerTakesItsMacroCode()
    Dim ds As DsStart = DsStart.Open("drawingmacros")
    ds.Explorer.Show()
    ' The drawings folder selected and its drawing double-clicked; no message box comes on the way (one would be answered).
    ds.Explorer.ProjectTreeView.SelectedNode = ds.Explorer.ProjectTreeView.Nodes(0).Nodes(0)
    Dim lv As ListView = CType(ds.Explorer.Controls.Find("lvFiles", True)(0), ListView)
    lv.Items(0).Selected = True
    Dim strBox As String = ""
    Using tmr As New Timer With {.Interval = 300}
      AddHandler tmr.Tick, Sub()
                             ' Each message box is recorded by its title and closed, so a box that
                             ' appears fails the assertion below instead of blocking the
                             ' double-click.
                             For Each frm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType.Name = "MessageBoxForm").ToArray()
                               strBox &= frm.Text : frm.Close()
                             Next
                           End Sub
      tmr.Start()
      ' OnDoubleClick is protected, so reflection is used to raise the ListView's DoubleClick
      ' event; the call runs synchronously while the timer answers any box.
      GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lv, {EventArgs.Empty})
    End Using
    Assert.Equal("", strBox)
    ' Written once the drawing's ThisDocument has its code, just before its load hook is called.
    Assert.Equal(ds.ProjectDir & "/Sample.ds2", ds.Globals.Application.IniFile.ReadEntry("temp", "CurrentDs2File", "", False))
    ds.Explorer.Dispose()
  End Sub

  <Fact>
  Public Sub ScanWritesTheDrawingsPagesAndTheSchedulesPartsIntoTheProjectDatabase()
    Dim ds As DsStart = DsStart.Open("scan")
    ' A valve schedule from the start's template with one valve in its first data row.
    Dim strXls As String = IO.Path.Combine(ds.ProjectDir, "02Schedules", "Valves.xls")
    Dim strTemplate As String = IO.Path.Combine(DsStart.StartDir, "Templates", "Spreadsheets", "Valve Schedule.xls")
    ' The template's text is edited directly: cells for tag V-1 (column 1) and part VX-050-24
    ' (column 2) in row 5 are inserted just before the end of the worksheet that precedes
    ' DsScheduleProperties.
    IO.File.WriteAllText(strXls, IO.File.ReadAllText(strTemplate).Replace("  </Worksheet>" & vbLf & "  <Worksheet Name=""DsScheduleProperties""",
      "    <Cell R=""5"" C=""1"" T=""String"" V=""V-1"" />" & vbLf & "    <Cell R=""5"" C=""2"" T=""String"" V=""VX-050-24"" />" & vbLf &
      "  </Worksheet>" & vbLf & "  <Worksheet Name=""DsScheduleProperties"""))
    ' The .dsoprops.xml side file is copied along with the workbook under the matching name.
    IO.File.Copy(strTemplate & ".dsoprops.xml", strXls & ".dsoprops.xml")
    ds.Explorer.Show()
    ' The scan runs within the click, so the project database can be queried right afterwards.
    MenuItem(ds, "mnuProject", "mnuProjectScan").PerformClick()
    Dim strDb As String = ds.Globals.Project.ProjectDbFullPath()
    ' Stored file names are relative to the project folder and use backslashes, e.g.
    ' '01Drawings\Sample Drawing.vsd'.
    Assert.Equal("Page-1", Query(strDb, "SELECT PageName FROM VsdPages INNER JOIN VsdFiles ON VsdPages.FileID = VsdFiles.FileID WHERE VsdFiles.FileName = '01Drawings\Sample Drawing.vsd'"))
    Assert.NotNull(Query(strDb, "SELECT TSPagesLastScanned FROM VsdFiles WHERE FileName = '01Drawings\Sample Drawing.vsd'"))
    ' Schedule rows are stored in VsdParts, linked to the workbook's VsdFiles row, with the tag
    ' column as BomTag.
    Assert.Equal("V-1", Query(strDb, "SELECT BomTag FROM VsdParts INNER JOIN VsdFiles ON VsdParts.VsdFileID = VsdFiles.FileID WHERE VsdFiles.FileName = '02Schedules\Valves.xls' AND PartNumber = 'VX-050-24'"))
    ds.Explorer.Dispose()
  End Sub
End Class
