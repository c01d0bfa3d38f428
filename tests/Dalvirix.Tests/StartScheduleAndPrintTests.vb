' Builds a fresh parts database and settings file for each test, then drives the program's forms
' directly from code to check schedule totals, row editing and deleting, saving and reopening
' projects, printing, help, the damper selector, first-run settings, the PDF offer and the
' updater. Every test starts with CreateGlobals, which must run before any form is made because
' the forms read DalvirixGlobals.Current. Grid and button handlers are called directly, and
' Application.DoEvents is pumped so queued UI work runs before the asserts. Outside programs are
' reached through a script on PATH that logs its arguments and through a local HTTP listener that
' serves fixed bytes, so the tests need sqlite3, a /proc file system and a shell.
Imports System.IO
Imports System.Windows.Forms
Imports Aldenor.Dalvirix
Imports Aldenor.Data
Imports Aldenor.IO
Imports Xunit

' The PDF offer and updater at start, schedule totals and links, edit, print, documents, damper selector,
' translations and the first-run settings file.
Public Class StartScheduleAndPrintTests

    ''' <summary>
    ''' The test output folder; the database, ini, .bel files, fake bin folder and updater folder
    ''' all live under it and are reused across tests, so each test overwrites or deletes what it
    ''' needs.
    ''' </summary>
    Private Shared ReadOnly mstrFolder As String = AppDomain.CurrentDomain.BaseDirectory

    ' The parts database from the program's script, the shipped ini plus what the test names, and the globals as Main makes them.
    Private Shared Sub CreateGlobals(ByVal strIniExtra As String)
        ' Fixing the culture makes currency and number text predictable, so totals read as
        ' "$800.00" and the free-space label uses comma group separators.
        Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.GetCultureInfo("en-US")
        Dim strDatabase As String = Path.Combine(mstrFolder, "Resources", "Dalvirix.mdb")
        ' The old database is removed so sqlite3 builds it from the script alone and no rows added
        ' by an earlier test remain; File.Delete does not throw when the file is absent.
        File.Delete(strDatabase)
        ' sqlite3 must be on PATH; the script is fed through standard input rather than passed as
        ' an argument.
        Dim psi As New ProcessStartInfo("sqlite3", """" & strDatabase & """") With {.UseShellExecute = False, .RedirectStandardInput = True}
        Using p As Process = Process.Start(psi)
            p.StandardInput.Write(File.ReadAllText(Path.Combine(mstrFolder, "Resources", "Dalvirix_Original.sql")))
            ' Closing standard input ends the script so sqlite3 exits, and waiting for the exit
            ' keeps the connection below from opening a half-built file.
            p.StandardInput.Close()
            p.WaitForExit()
        End Using
        ' The ini is rewritten on every call, so settings that one test adds through strIniExtra
        ' never carry into the next; strIniExtra is appended raw and must bring its own section
        ' header and line breaks.
        File.WriteAllText(Path.Combine(mstrFolder, "Dalvirix PSST.ini"), "[Locale]" & vbCrLf & "Region=AM" & vbCrLf & "Language=EN" & vbCrLf & strIniExtra)
        SwFile.ApplicationPathSet(mstrFolder)
        ' Constructed last because the globals take the ini name and the open connection; the
        ' shipped-settings test shows that Region and Language come from the ini given here.
        DalvirixGlobals.Current = New DalvirixGlobals(DalvirixGlobals.ApplicationLocale.Windows, False, "Dalvirix PSST.ini", New SwDbConnection(strDatabase))
    End Sub

    Private Shared Function FindControl(Of T As Control)(ByVal parent As Control, ByVal strName As String) As T
        ' Searches all nested children and takes the first match; if no control has the name, the
        ' empty result makes the (0) index throw.
        Return CType(parent.Controls.Find(strName, True)(0), T)
    End Function

    ' Types a flow and pressure drop into the water selector, waits for its Cv and picks a valve in its grid.
    Private Shared Sub ChooseWaterValve(ByVal selector As uctWaterAssemblyPartSelection, ByVal strValve As String, Optional ByVal dblFlow As Double = 10)
        selector.Flow = dblFlow
        selector.DifferentialPressure = 4
        Dim dtmUntil As Date = Now.AddSeconds(10)
        ' The Cv is not set at once when Flow changes, so the loop pumps messages until it is
        ' nonzero; after 10 seconds the loop just ends and the method goes on with whatever the
        ' grid holds.
        Do While selector.CvKvs = 0 AndAlso Now < dtmUntil
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Dim dgvValves As DataGridView = FindControl(Of DataGridView)(selector, "dgvValves")
        ' Every cell is compared, so if the part number appears more than once the last match
        ' becomes current; if none matches, the current cell is left unchanged.
        For Each dgvRow As DataGridViewRow In dgvValves.Rows
            For Each dgvCell As DataGridViewCell In dgvRow.Cells
                If Convert.ToString(dgvCell.Value) = strValve Then dgvValves.CurrentCell = dgvCell
            Next
        Next
        ' Lets the selection-change handling run so the selector's chosen valve and actuator list
        ' follow the new current cell before the caller adds to the schedule.
        Application.DoEvents()
    End Sub

    ' Opens the sizer and puts the valve, sized at the given flow, on the water schedule.
    Private Shared Function AddWaterRow(ByVal frm As frmValveSizer, ByVal strValve As String, Optional ByVal dblFlow As Double = 10) As uctWaterAssemblyPartSelection
        ' Initialize runs before Show, matching the order the tests use everywhere; the returned
        ' selector gives callers its ScheduleManager.
        frm.Initialize()
        frm.Show()
        ChooseWaterValve(frm.WaterAssemblyPartSelector, strValve, dblFlow)
        frm.WaterAssemblyPartSelector.ScheduleManager.AddWaterValveToSchedule(frm.WaterAssemblyPartSelector)
        Return frm.WaterAssemblyPartSelector
    End Function

    <Fact>
    Public Sub TwoAddedWaterRowsGiveTheirSumAndLinkTheirAccessoryCells()
        CreateGlobals("")
        Using frm As New frmValveSizer
            frm.Initialize()
            frm.Show()
            Application.DoEvents()
            Dim selector As uctWaterAssemblyPartSelection = frm.WaterAssemblyPartSelector
            ChooseWaterValve(selector, "B220")
            selector.ScheduleManager.AddWaterValveToSchedule(selector)
            ChooseWaterValve(selector, "B225")
            selector.ScheduleManager.AddWaterValveToSchedule(selector)
            Application.DoEvents()

            ' B220+LF24-SR lists at 380 and B225+LF24-SR at 420.
            Assert.Equal("$800.00", FindControl(Of TextBox)(selector.ScheduleManager, "txtGrandTotal").Text)
            ' The grand total and application total both come to 800, the sum of the two rows at
            ' 380 and 420.
            Assert.Equal("$800.00", FindControl(Of TextBox)(selector.ScheduleManager, "txtApplicationTotal").Text)
            Dim dgv As DataGridView = FindControl(Of DataGridView)(selector.ScheduleManager, "dgvScheduleWater")
            ' The accessory column is found by its bound property rather than by header text or
            ' position, so reordering or relabeling the columns does not break the test.
            Dim dgcAccessory As DataGridViewColumn = dgv.Columns.Cast(Of DataGridViewColumn).First(Function(c) c.DataPropertyName = "AccessoryMfgPartNumber")
            ' An underlined font on the accessory cell is what the test takes as the mark of a
            ' link.
            Assert.True(dgv.Rows(0).Cells(dgcAccessory.Index).Style.Font.Underline)
        End Using
    End Sub

    ' A stand-in for xdg-open first on PATH that writes what it gets into xdg-open.log.
    Private Shared Function FakeXdgOpen() As String
        ' The script folder sits under the test folder and is reused by every test that needs it.
        Dim strBin As String = Path.Combine(mstrFolder, "fakebin")
        Directory.CreateDirectory(strBin)
        Dim strLog As String = Path.Combine(strBin, "xdg-open.log")
        File.Delete(strLog)
        ' The script appends all its arguments as one line to the log, so each call leaves a line.
        File.WriteAllText(Path.Combine(strBin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$@"" >> '" & strLog & "'" & vbLf)
        ' The script is made executable; otherwise PATH lookup would skip it.
        Process.Start("chmod", "+x """ & Path.Combine(strBin, "xdg-open") & """").WaitForExit()
        ' Environment changes last for the whole test process, so the folder is prepended only
        ' once.
        If Not Environment.GetEnvironmentVariable("PATH").StartsWith(strBin) Then Environment.SetEnvironmentVariable("PATH", strBin & ":" & Environment.GetEnvironmentVariable("PATH"))
        Return strLog
    End Function

    ''' <summary>
    ''' Polls every 100 ms for up to 10 seconds, then reads anyway, so a file that never appears
    ''' ends in a read exception rather than an empty string.
    ''' </summary>
    Private Shared Function WaitForFile(ByVal strFile As String) As String
        Dim dtmUntil As Date = Now.AddSeconds(10)
        Do While Not File.Exists(strFile) AndAlso Now < dtmUntil
            Threading.Thread.Sleep(100)
        Loop
        Return File.ReadAllText(strFile)
    End Function

    ''' <summary>
    ''' Depth first through all submenus; Nothing when no item has the name, which ClickMenu would
    ''' then dereference and throw.
    ''' </summary>
    Private Shared Function FindMenuItem(ByVal items As ToolStripItemCollection, ByVal strName As String) As ToolStripMenuItem
        For Each item As ToolStripMenuItem In items.OfType(Of ToolStripMenuItem)()
            If item.Name = strName Then Return item
            Dim found As ToolStripMenuItem = FindMenuItem(item.DropDownItems, strName)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Shared Sub ClickMenu(ByVal frm As Form, ByVal strName As String)
        FindMenuItem(FindControl(Of MenuStrip)(frm, "mnuStripParent").Items, strName).PerformClick()
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub EditingARowSelectsItsOwnValveAgain()
        CreateGlobals("")
        Using frm As New frmValveSizer
            frm.Initialize()
            frm.Show()
            Dim selector As uctWaterAssemblyPartSelection = frm.WaterAssemblyPartSelector
            ChooseWaterValve(selector, "B225")
            selector.ScheduleManager.AddWaterValveToSchedule(selector)
            ChooseWaterValve(selector, "B217")
            Dim dgv As DataGridView = FindControl(Of DataGridView)(selector.ScheduleManager, "dgvScheduleWater")
            ' The click handler is called directly with the Edit column index and row 0, which
            ' holds B225; the selector had been moved to B217 just before, so the assert proves
            ' Edit reselects the row's own valve.
            selector.ScheduleManager.dgv_CellClick(dgv, New DataGridViewCellEventArgs(dgv.Columns("Edit").Index, 0))
            Application.DoEvents()
            Assert.Equal("B225", selector.SelectedValveMfgPartNumber)
        End Using
    End Sub

    ' At Cv 2 the grid lists B215 before B217, and Edit loads the B217 row's own actuators (B217+LF24 lists at 320, B215+LF24 at 310).
    <Fact>
    Public Sub UpdatingAnEditedRowTakesTheActuatorOfItsOwnValve()
        CreateGlobals("")
        Using frm As New frmValveSizer
            ' A flow of 4 at the fixed pressure drop of 4 gives Cv 4 / sqrt(4) = 2.
            Dim selector As uctWaterAssemblyPartSelection = AddWaterRow(frm, "B217", 4)
            Dim dgv As DataGridView = FindControl(Of DataGridView)(selector.ScheduleManager, "dgvScheduleWater")
            dgv.Rows(0).Selected = True
            selector.ScheduleManager.dgv_CellClick(dgv, New DataGridViewCellEventArgs(dgv.Columns("Edit").Index, 0))
            Dim dgvActuators As DataGridView = FindControl(Of DataGridView)(selector, "dgvActuators")
            ' Row 1 is the second actuator the Edit loaded; the grid needs at least two rows for
            ' this index.
            dgvActuators.CurrentCell = dgvActuators.Rows(1).Cells(0)
            FindControl(Of Button)(selector, "btnUpdateSchedule").PerformClick()
            Dim row As New ScheduleRow(selector.ScheduleManager.GetDataRows(ScheduleTableName.Water).Single())
            Assert.Equal(320.0, row.NetPrice)
        End Using
    End Sub

    ' Update after the valve selection is cleared while a row is edited leaves the row as it was.
    <Fact>
    Public Sub UpdateWithTheValveSelectionClearedLeavesTheEditedRow()
        CreateGlobals("")
        Using frm As New frmValveSizer
            Dim selector As uctWaterAssemblyPartSelection = AddWaterRow(frm, "B220")
            Dim dgv As DataGridView = FindControl(Of DataGridView)(selector.ScheduleManager, "dgvScheduleWater")
            dgv.Rows(0).Selected = True
            selector.ScheduleManager.dgv_CellClick(dgv, New DataGridViewCellEventArgs(dgv.Columns("Edit").Index, 0))
            ' With no valve selected at all, Update must keep the edited row at its 380 price.
            FindControl(Of DataGridView)(selector, "dgvValves").ClearSelection()
            FindControl(Of Button)(selector, "btnUpdateSchedule").PerformClick()
            Assert.Equal(380.0, New ScheduleRow(selector.ScheduleManager.GetDataRows(ScheduleTableName.Water).Single()).NetPrice)
        End Using
    End Sub

    ' File > Save writes the project fields, and opening the .bel reads them back.
    <Fact>
    Public Sub SavedProjectFieldsComeBackWhenTheBelIsOpened()
        CreateGlobals("")
        Dim strBel As String = Path.Combine(mstrFolder, "Test.bel")
        Using frm As New frmValveSizer
            frm.Initialize()
            frm.ProjectName = "Test Plant"
            ' Save writes to this path; the file is read back only after the form is disposed.
            DalvirixGlobals.Current.SaveAsFullPath = strBel
            ClickMenu(frm, "mnuFileSave")
        End Using
        Assert.Contains("<ProjectName>Test Plant</ProjectName>", File.ReadAllText(strBel))
        ' A second, new form is used so the project name can only come from the file, not from the
        ' first form's memory.
        Using frm As New frmValveSizer
            frm.Initialize()
            frm.LoadBelFile(strBel)
            Assert.Equal("Test Plant", frm.ProjectName)
        End Using
    End Sub

    ' Deleting a row through its Del button recomputes the totals.
    <Fact>
    Public Sub DeletingARowRecomputesTheTotals()
        CreateGlobals("[Application]" & vbCrLf & "IgnoreConfirmDelete=True" & vbCrLf)
        Using frm As New frmValveSizer
            Dim selector As uctWaterAssemblyPartSelection = AddWaterRow(frm, "B220")
            Dim dgv As DataGridView = FindControl(Of DataGridView)(selector.ScheduleManager, "dgvScheduleWater")
            ' After the single row is removed, both totals must drop to zero.
            selector.ScheduleManager.dgv_CellClick(dgv, New DataGridViewCellEventArgs(dgv.Columns("Del").Index, 0))
            Assert.Equal("$0.00", FindControl(Of TextBox)(selector.ScheduleManager, "txtGrandTotal").Text)
            Assert.Equal("$0.00", FindControl(Of TextBox)(selector.ScheduleManager, "txtApplicationTotal").Text)
        End Using
    End Sub

    <Fact>
    Public Sub PrintShowsTheReportAndHandsItToTheBrowser()
        ' The company name put in the ini must reach the report through its translated label.
        CreateGlobals("[CustomerData]" & vbCrLf & "CustomerCompany=Test Inc" & vbCrLf)
        ' The script is put on PATH before the form prints, so the report is handed to it instead
        ' of to a real browser.
        Dim strLog As String = FakeXdgOpen()
        Using frm As New frmValveSizer
            frm.Initialize()
            frm.Show()
            Dim selector As uctWaterAssemblyPartSelection = frm.WaterAssemblyPartSelector
            ChooseWaterValve(selector, "B220")
            selector.ScheduleManager.AddWaterValveToSchedule(selector)
            ClickMenu(frm, "mnuFilePrint")
            ' The preview is found among open forms by type; First throws if printing opened none.
            Dim preview As Form = Application.OpenForms.Cast(Of Form).First(Function(f) TypeOf f Is frmReportPreview)
            Dim view As ReportView = preview.Controls.OfType(Of ReportView)().First()
            ' The labels come from their translations, not their keys.
            Assert.Contains("Company:", view.Text)
            Assert.Contains("Test Inc", view.Text)
            Assert.DoesNotContain("lblCustomerCompany", view.Text)
            Assert.Contains("B220+LF24-SR", view.Text)
            FindControl(Of Button)(preview, "btnPrint").PerformClick()
            ' The log holds the argument passed, which is a file path; Trim drops the newline echo
            ' adds.
            Dim strFile As String = WaitForFile(strLog).Trim()
            ' The file handed out must hold exactly the HTML the preview shows.
            Assert.Equal(view.DocumentText, File.ReadAllText(strFile))
            preview.Close()
        End Using
    End Sub

    <Fact>
    Public Sub HelpMenuHandsTheDocumentToXdgOpen()
        CreateGlobals("")
        Dim strLog As String = FakeXdgOpen()
        ' Only the header bytes are written; the test checks the path given to the opener, not the
        ' file's content.
        Directory.CreateDirectory(Path.Combine(mstrFolder, "Resources", "Help"))
        Dim strPdf As String = Path.Combine(mstrFolder, "Resources", "Help", "SelectPro_Instructions.pdf")
        File.WriteAllText(strPdf, "%PDF-1.4")
        Using frm As New frmValveSizer
            frm.Initialize()
            ClickMenu(frm, "mnuHelpInstructions")
            ' The single logged argument must be the full path of the instructions file.
            Assert.Equal(strPdf, WaitForFile(strLog).Trim())
        End Using
    End Sub

    <Fact>
    Public Sub DamperSizeAndRatingChooseActuatorsWithEnoughTorque()
        CreateGlobals("[Application]" & vbCrLf & "DeveloperMode=True" & vbCrLf)
        Using frm As New frmValveSizer
            frm.Initialize()
            frm.Show()
            ' Checked is set on the menu item rather than clicking it; DoEvents lets the form
            ' switch selectors before DamperActuatorPartSelector is read.
            FindMenuItem(FindControl(Of MenuStrip)(frm, "mnuStripParent").Items, "mnuPartsDamperActuator").Checked = True
            Application.DoEvents()
            Dim selector As uctDamperActuatorPartSelection = frm.DamperActuatorPartSelector
            ' 24" x 24" is 4 sq ft; at 20 in-lb per sq ft it needs 80 in-lb, which only the 133 in-lb actuators give.
            FindControl(Of TextBox)(selector, "txtWidth").Text = "24"
            FindControl(Of TextBox)(selector, "txtHeight").Text = "24"
            FindControl(Of TextBox)(selector, "txtAirFlowCFM").Text = "2000"
            FindControl(Of TextBox)(selector, "txtMfrTorqueRating").Text = "20"
            Dim dgv As DataGridView = FindControl(Of DataGridView)(selector, "dgvDamperActuators")
            ' Only the two actuators with enough torque are listed, in this order.
            Assert.Equal(New String() {"AF24", "AF24-SR"}, dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("MfgPartNumber").Value.ToString()).ToArray())
            ' Row 1 is AF24-SR, which the schedule row below must carry.
            dgv.CurrentCell = dgv.Rows(1).Cells(0)
            Application.DoEvents()
            FindControl(Of Button)(selector, "btnAddToSchedule").PerformClick()
            Dim row As DataRow = selector.ScheduleManager.GetDataRows(ScheduleTableName.DamperActuator).Single()
            ' StartsWith is used because the row part number adds a suffix to the actuator's
            ' number.
            Assert.StartsWith("AF24-SR", row("RowMfgPartNumber").ToString())
            Assert.Equal("4", row("ActuatorDamperArea").ToString())
            ' 2000 CFM over the 4 sq ft face gives 500 FPM.
            Assert.Equal("500", row("FPM").ToString())
            ' 4 sq ft times the rating of 20 gives the 80 in-lb stored in the row.
            Assert.Equal("80", row("Torque").ToString())
        End Using
    End Sub

    <Fact>
    Public Sub ClearingTheSchedulesAlsoEmptiesTheDamperActuatorSchedule()
        CreateGlobals("[Application]" & vbCrLf & "DeveloperMode=True" & vbCrLf)
        Using frm As New frmValveSizer
            frm.Initialize()
            frm.Show()
            FindMenuItem(FindControl(Of MenuStrip)(frm, "mnuStripParent").Items, "mnuPartsDamperActuator").Checked = True
            Application.DoEvents()
            Dim selector As uctDamperActuatorPartSelection = frm.DamperActuatorPartSelector
            FindControl(Of TextBox)(selector, "txtWidth").Text = "24"
            FindControl(Of TextBox)(selector, "txtHeight").Text = "24"
            FindControl(Of TextBox)(selector, "txtAirFlowCFM").Text = "2000"
            FindControl(Of TextBox)(selector, "txtMfrTorqueRating").Text = "20"
            Dim dgv As DataGridView = FindControl(Of DataGridView)(selector, "dgvDamperActuators")
            dgv.CurrentCell = dgv.Rows(1).Cells(0)
            Application.DoEvents()
            FindControl(Of Button)(selector, "btnAddToSchedule").PerformClick()
            Assert.Single(selector.ScheduleManager.GetDataRows(ScheduleTableName.DamperActuator))

            ' New and Open clear the schedules before a project is loaded, so no damper row may stay.
            selector.ScheduleManager.ClearScheduleTables()
            ' Pumps messages before checking, in case clearing the tables queues UI updates.
            Application.DoEvents()
            Assert.Empty(selector.ScheduleManager.GetDataRows(ScheduleTableName.DamperActuator))
        End Using
    End Sub

    ' A damper actuator row on the schedule is saved in the .bel and comes back when it is opened.
    <Fact>
    Public Sub ASavedDamperActuatorRowComesBackWhenTheBelIsOpened()
        CreateGlobals("[Application]" & vbCrLf & "DeveloperMode=True" & vbCrLf)
        Dim strBel As String = Path.Combine(mstrFolder, "Damper.bel")
        Using frm As New frmValveSizer
            frm.Initialize()
            frm.Show()
            FindMenuItem(FindControl(Of MenuStrip)(frm, "mnuStripParent").Items, "mnuPartsDamperActuator").Checked = True
            Application.DoEvents()
            Dim selector As uctDamperActuatorPartSelection = frm.DamperActuatorPartSelector
            FindControl(Of TextBox)(selector, "txtWidth").Text = "24"
            FindControl(Of TextBox)(selector, "txtHeight").Text = "24"
            FindControl(Of TextBox)(selector, "txtAirFlowCFM").Text = "2000"
            FindControl(Of TextBox)(selector, "txtMfrTorqueRating").Text = "20"
            Dim dgv As DataGridView = FindControl(Of DataGridView)(selector, "dgvDamperActuators")
            dgv.CurrentCell = dgv.Rows(1).Cells(0)
            Application.DoEvents()
            FindControl(Of Button)(selector, "btnAddToSchedule").PerformClick()
            ' The save path is set while the form still holds the damper row, so Save writes it.
            DalvirixGlobals.Current.SaveAsFullPath = strBel
            ClickMenu(frm, "mnuFileSave")
        End Using
        Using frm As New frmValveSizer
            frm.Initialize()
            frm.LoadBelFile(strBel)
            ' Single fails if reopening left no damper row or added a duplicate.
            Dim row As DataRow = frm.DamperActuatorPartSelector.ScheduleManager.GetDataRows(ScheduleTableName.DamperActuator).Single()
            Assert.StartsWith("AF24-SR", row("RowMfgPartNumber").ToString())
            Assert.Equal("80", row("Torque").ToString())
        End Using
    End Sub

    <Fact>
    Public Sub TheShippedSettingsLeaveRegionAndLanguageToTheFirstRun()
        CreateGlobals("")
        Dim strIni As String = Path.Combine(mstrFolder, "Shipped PSST.ini")
        ' Copies the ini kept with the program's sources, reached four folders up from the test
        ' output, so the test checks the file as shipped rather than the one CreateGlobals writes.
        File.Copy(Path.Combine(mstrFolder, "..", "..", "..", "..", "010_AldenorDalvirix", "src", "Dalvirix PSST.ini"), strIni, True)
        ' Reuses the open connection and leaves Current unchanged; only the ini differs.
        Dim globals As New DalvirixGlobals(DalvirixGlobals.ApplicationLocale.Windows, False, strIni, DalvirixGlobals.Current.DalvirixConnection)
        Assert.Equal(DalvirixRegion.Unknown, globals.Region)
        Assert.Equal(DalvirixLanguage.Unknown, globals.Language)
    End Sub

    ' Serves the given files (by URL path, query left out) on the loopback address the test's App.config names.
    Private Class LoopbackFiles
        Implements IDisposable
        ''' <summary>
        ''' A standard HttpListener; it must be closed to free the fixed port for the next test.
        ''' </summary>
        Private ReadOnly mobjListener As New Net.HttpListener

        Public Sub New(ByVal dictFiles As Dictionary(Of String, Byte()))
            mobjListener.Prefixes.Add("http://127.0.0.1:8123/")
            mobjListener.Start()
            ' The loop serves one request at a time until Dispose closes the listener, which makes
            ' GetContext throw; the empty Catch then ends the thread.
            Dim t As New Threading.Thread(Sub()
                                              Try
                                                  Do
                                                      Dim ctx As Net.HttpListenerContext = mobjListener.GetContext()
                                                      Dim abBody As Byte() = Nothing
                                                      ' The path is unescaped so keys can hold plain
                                                      ' spaces, as the zip's name does; AbsolutePath
                                                      ' carries no query string.
                                                      If dictFiles.TryGetValue(Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath), abBody) Then
                                                          ctx.Response.OutputStream.Write(abBody, 0, abBody.Length)
                                                      Else
                                                          ' An unknown path answers 404 with an empty body.
                                                          ctx.Response.StatusCode = 404
                                                      End If
                                                      ' Closing the response sends it and frees the
                                                      ' context before the next GetContext.
                                                      ctx.Response.Close()
                                                  Loop
                                              Catch ex As Exception
                                              End Try
                                          End Sub) With {.IsBackground = True}
            ' A background thread, so it never keeps the test process alive.
            t.Start()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mobjListener.Close()
        End Sub
    End Class

    <Fact>
    Public Sub ThePdfOfferShowsTheFreeSpaceOfThePdfFoldersDisk()
        CreateGlobals("")
        ' A file list with a single entry is enough for the form to initialize.
        Dim dictFiles As New Dictionary(Of String, Byte()) From {{"/PdfFiles.aspx", Text.Encoding.ASCII.GetBytes("B220.pdf,8,2026-11-01 10:00:00|||")}}
        Using server As New LoopbackFiles(dictFiles), frm As New frmPdfDownload
            Dim strError As String = String.Empty
            ' Initialize reports failure through its return value and the strError argument.
            Assert.True(frm.Initialize("CheckAfterDate", "Download PDF Cutsheets", strError, False))
            ' The label must show a number, possibly with group commas, followed by MB.
            Assert.Matches("^Available Space: [0-9,]+ MB$", FindControl(Of Label)(frm, "lblAvailableSpace").Text)
        End Using
    End Sub

    ' With 1.0.151 listed before 1.0.150 the check offers 1.0.151.
    <Fact>
    Public Sub TheUpdateCheckOffersTheLatestListedVersion()
        CreateGlobals("")
        Dim dictFiles As New Dictionary(Of String, Byte()) From {{"/Downloads/FileList.aspx", Text.Encoding.ASCII.GetBytes("Dalvirix SelectPro v.1.0.151.zip,10,2026-12-02<br/>Dalvirix SelectPro v.1.0.150.zip,10,2026-12-01<br/>")}}
        Using server As New LoopbackFiles(dictFiles), frm As New frmDownloadLatestVersion
            Assert.True(frm.CheckForUpdates())
            ' The newest version is offered even though it is not the last entry in the list.
            Assert.Equal("1.0.151", frm.LatestVersionNumber)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadStartsTheUpdaterFromItsFolderAndItInstallsTheNewVersion()
        CreateGlobals("")
        ' A program folder of its own with the updater the build puts beside Dalvirix.
        Dim strApp As String = Path.Combine(mstrFolder, "app23")
        ' An old copy is removed because File.Copy below does not overwrite.
        If Directory.Exists(strApp) Then Directory.Delete(strApp, True)
        ' The program's own build output, reached four folders up, supplies the updater and the
        ' icon.
        Dim strBuilt As String = Path.Combine(mstrFolder, "..", "..", "..", "..", "010_AldenorDalvirix", "src", "bin", "Debug")
        Directory.CreateDirectory(Path.Combine(strApp, "Updater"))
        Directory.CreateDirectory(Path.Combine(strApp, "Resources"))
        For Each strFile As String In Directory.GetFiles(Path.Combine(strBuilt, "Updater"))
            File.Copy(strFile, Path.Combine(strApp, "Updater", Path.GetFileName(strFile)))
        Next
        File.Copy(Path.Combine(strBuilt, "Resources", "dalvirixIcon.png"), Path.Combine(strApp, "Resources", "dalvirixIcon.png"))
        ' The application path now points at the new folder, so the update is installed there and
        ' not into the test folder.
        SwFile.ApplicationPathSet(strApp)
        Dim abZip As Byte()
        Using ms As New MemoryStream
            ' The archive must be disposed before ToArray, since the zip's closing directory is
            ' written on dispose; ToArray still works on the closed stream.
            Using zip As New IO.Compression.ZipArchive(ms, IO.Compression.ZipArchiveMode.Create)
                ' The entry sits under a top folder, yet the check at 412 expects it at the
                ' program folder's root, so the install drops that folder.
                Using w As New StreamWriter(zip.CreateEntry("Dalvirix SelectPro/Version 1.0.150.txt").Open())
                    w.Write("update 23")
                End Using
            End Using
            abZip = ms.ToArray()
        End Using
        ' The listed size is taken from the real zip bytes so it matches what is served.
        Dim dictFiles As New Dictionary(Of String, Byte()) From {
            {"/Downloads/FileList.aspx", Text.Encoding.ASCII.GetBytes("Dalvirix SelectPro v.1.0.150.zip," & abZip.Length & ",2026-12-01<br/>")},
            {"/Downloads/Dalvirix SelectPro v.1.0.150.zip", abZip}}
        Dim strInstalled As String = Path.Combine(strApp, "Version 1.0.150.txt")
        Using server As New LoopbackFiles(dictFiles), frm As New frmDownloadLatestVersion
            Try
                Assert.True(frm.CheckForUpdates())
                frm.Show()
                FindControl(Of Button)(frm, "btnDownload").PerformClick()
                ' Up to 60 seconds, as download, unpacking and the updater run in other processes.
                Dim dtmUntil As Date = Now.AddSeconds(60)
                Do While Not File.Exists(strInstalled) AndAlso Now < dtmUntil
                    Threading.Thread.Sleep(200)
                Loop
                Assert.Equal("update 23", File.ReadAllText(strInstalled))
            Finally
                ' The updater then waits on its "updated" message: end it, by the id of this test's own child.
                For Each strProc As String In Directory.GetDirectories("/proc")
                    Try
                        Dim strStat As String = File.ReadAllText(Path.Combine(strProc, "stat"))
                        ' The command name in stat may hold spaces, so the text after its closing
                        ' bracket is split; field 0 is the state and field 1 the parent id, so
                        ' only updater processes started by this test process are killed, and
                        ' entries that vanish or fail to parse are skipped.
                        If strStat.Substring(strStat.LastIndexOf(")"c) + 2).Split(" "c)(1) = Process.GetCurrentProcess().Id.ToString() AndAlso File.ReadAllText(Path.Combine(strProc, "cmdline")).Contains("Dalvirix SelectPro Updater.exe") Then Process.GetProcessById(CInt(Path.GetFileName(strProc))).Kill()
                    Catch ex As Exception
                    End Try
                Next
            End Try
        End Using
    End Sub

End Class
