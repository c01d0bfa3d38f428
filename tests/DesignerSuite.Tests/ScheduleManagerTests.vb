Imports System.IO
Imports Aldenor.Applications.DesignerSuite
Imports Aldenor.Office
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports Xunit

Public Class ScheduleManagerTests
  ''' <summary>Copies a schedule template of the start (Templates/Spreadsheets) into the project's schedule folder.</summary>
  Private Shared Function NewSchedule(ds As DsStart, strTemplate As String) As String
    Dim strFile As String = Path.Combine(ds.ProjectDir, "02Schedules", strTemplate)
    Dim strDir As String = Path.Combine(DsStart.StartDir, "Templates", "Spreadsheets")
    File.Copy(Path.Combine(strDir, strTemplate), strFile)
    File.Copy(Path.Combine(strDir, strTemplate & ".dsoprops.xml"), strFile & ".dsoprops.xml")
    Return strFile
  End Function

  ''' <summary>A project with a new schedule from the start's template, opened as the explorer opens it; its manager window.</summary>
  Private Shared Function OpenManager(Of T As frmDsScheduleManager)(strTag As String, strTemplate As String, Optional ByRef ds As DsStart = Nothing) As T
    ds = DsStart.Open(strTag)
    Dim strFile As String = NewSchedule(ds, strTemplate)
    Assert.Equal("", DsSchedule.OpenSchedule(ds.Globals, strFile, SwOleFileProperties.GetCustomPropertyValueString(strFile, "DsScheduleClassName")))
    Return System.Windows.Forms.Application.OpenForms.OfType(Of T)().Single()
  End Function

  ''' <summary>What Excel does when the workbook's menu macro writes an event name into the properties sheet and clears it.</summary>
  Private Shared Sub ExcelMenuEvent(frm As frmDsScheduleManager, strEventName As String)
    Dim rng As Excel.Range = CType(frm.PropertiesWorksheet.Cells(1, 5), Excel.Range)
    rng.Value = strEventName
    frm.PropertiesWorksheet_Change(rng)
    ' The macro then clears the cell, a second change that the manager passes over.
    rng.Value = ""
    frm.PropertiesWorksheet_Change(rng)
  End Sub

  ''' <summary>Clicks a button that shows a modal dialog; the dialog is cancelled once seen. True if it was shown.</summary>
  Private Shared Function ClickShows(btn As Button, tDialog As Type) As Boolean
    Dim boolSeen As Boolean = False
    Using tmr As New Timer With {.Interval = 200}
      AddHandler tmr.Tick, Sub()
                             For Each frm As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form).ToArray()
                               If frm.GetType Is tDialog AndAlso frm.Visible Then boolSeen = True : frm.DialogResult = DialogResult.Cancel
                             Next
                           End Sub
      tmr.Start()
      btn.PerformClick()
    End Using
    Return boolSeen
  End Function

  <Fact>
  Public Sub ValveScheduleOpensItsManagerAndTheValveSelector()
    Dim frm As frmDsScheduleManagerValves = OpenManager(Of frmDsScheduleManagerValves)("valveschedule", "Valve Schedule.xls")
    Assert.True(frm.Visible)
    ' A right click on a data row, as Excel reports it.
    frm.DataWorksheet_BeforeRightClick(CType(frm.DataWorksheet.Cells(6, 2), Excel.Range), False)
    ExcelMenuEvent(frm, "ShowValveWizard")
    Assert.True(frm.PartFindForm.Visible)
    ' The selector lists the parts database's valve assembly (start/Databases/Parts.sql).
    Assert.Equal("Matches: 1", frm.PartFindForm.Controls.Find("lblMatchCount", True)(0).Text)
    ' The selector's Cv calculator and options, and the schedule's help.
    CType(frm.PartFindForm.Controls.Find("chkCvRange", True)(0), CheckBox).Checked = True
    Assert.True(ClickShows(CType(frm.PartFindForm.Controls.Find("btnCvCalc", True)(0), Button), GetType(frmValveCvCalculator)))
    Assert.True(ClickShows(CType(frm.PartFindForm.Controls.Find("btnOptions", True)(0), Button), GetType(frmValveOptions)))
    ' A Cv range that matches no valve, then the range unticked: the valve is listed again and can be picked.
    frm.PartFindForm.Controls.Find("txtCv", True)(0).Text = "999"
    Assert.Equal("Matches: 0", frm.PartFindForm.Controls.Find("lblMatchCount", True)(0).Text)
    CType(frm.PartFindForm.Controls.Find("chkCvRange", True)(0), CheckBox).Checked = False
    Assert.Equal("Matches: 1", frm.PartFindForm.Controls.Find("lblMatchCount", True)(0).Text)
    frm.PartFindForm.DataGridIncrementalSearchWrapper.SelectedRow = 0
    ExcelMenuEvent(frm, "ShowHelp")
    Dim frmHelp As frmRtfFileWindow = System.Windows.Forms.Application.OpenForms.OfType(Of frmRtfFileWindow)().Single()
    frmHelp.Dispose()
    ' The manager asks for the workbook to be closed in Excel first; the test only lets the windows go.
    frm.PartFindForm.Dispose()
    frm.Dispose()
  End Sub

  <Fact>
  Public Sub CvCalculatorTakesAnOutletAtOrAboveTheInletAndConvertsMbhToKilowatts()
    ' The valve selector's Cv calculator, as its Cv button sets it up.
    Using frm As New frmValveCvCalculator
      frm.Initialize()
      Dim ctl As Func(Of String, Control) = Function(strName) frm.Controls.Find(strName, True)(0)
      ctl("cboSource").Text = "Steam"
      ctl("txtFlowHR").Text = "100"
      ctl("txtInletPressure").Text = "5"
      Assert.Equal("4.21", ctl("txtCalcCv").Text)
      ' An outlet typed at or above the inlet leaves no pressure drop, so no Cv.
      ctl("txtOutletPressure").Text = "5"
      Assert.Equal("0", ctl("txtCalcCv").Text)
      ctl("txtOutletPressure").Text = "6"
      Assert.Equal("0", ctl("txtCalcCv").Text)
      ' 100 MBH (thousand BTU an hour) is 29.307 kW, as the box's Validated handler converts it.
      ctl("cboTarget").Text = "MBH"
      ctl("txtAdv1").Text = "100"
      GetType(frmValveCvCalculator).GetMethod("txtAdv1_Validated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {ctl("txtAdv1"), EventArgs.Empty})
      Assert.Equal("29.307", ctl("txtAdv1M").Text)
    End Using
  End Sub

  <Fact>
  Public Sub ValveSelectorWritesTheValvePickedAfterACvRangeThatMatchedNone()
    Dim ds As DsStart = DsStart.Open("valvepick")
    ' A copy of the start's parts database with a second valve assembly, read by the selector that the schedule opens with.
    Dim strDb As String = Path.Combine(ds.ProjectDir, "Parts.mdb"), strSql As String = Path.Combine(ds.ProjectDir, "Valve2.sql")
    File.Copy(Path.Combine(DsStart.StartBin, "Db", "Parts.mdb"), strDb)
    File.WriteAllText(strSql, "INSERT INTO Parts (DatabaseName, MfgID, MfgPartNumber, MfgListPrice, Description, VendorID, VendorMultiplier, IsTopPart, IsTestedPart) " &
      "VALUES ('Standard', 'ACME', 'VX-075-24', 310, 'Valve assembly, 3/4 in', 'INVS', 0.45, 1, 1); INSERT INTO Parts_ValveAssemblies VALUES ('ACME', 'VX-075-24', 'VB-050', 'VA-24', 1, '2-10 VDC', '', 50, 50, 0);")
    DsStart.MakeDb(strSql, strDb)
    ds.Globals.Application.PartsDatabasePath = strDb
    Assert.Equal("", DsSchedule.OpenSchedule(ds.Globals, NewSchedule(ds, "Valve Schedule.xls"), "Ds.Schedule.ValveSchedule"))
    Dim frm As frmDsScheduleManagerValves = System.Windows.Forms.Application.OpenForms.OfType(Of frmDsScheduleManagerValves)().Single()
    CType(frm.Controls.Find("btnShowFindPart", True)(0), Button).PerformClick()
    Dim chkCvRange As CheckBox = CType(frm.PartFindForm.Controls.Find("chkCvRange", True)(0), CheckBox)
    chkCvRange.Checked = True
    frm.PartFindForm.Controls.Find("txtCv", True)(0).Text = "999"
    Assert.Equal("Matches: 0", frm.PartFindForm.Controls.Find("lblMatchCount", True)(0).Text)
    chkCvRange.Checked = False
    Assert.Equal("Matches: 2", frm.PartFindForm.Controls.Find("lblMatchCount", True)(0).Text)
    ' The second valve made the grid's current row, as a click or the Down key does; OK writes it into the schedule.
    CType(frm.PartFindForm.Controls.Find("dgParts", True)(0), DataGrid).CurrentRowIndex = 1
    CType(frm.PartFindForm.Controls.Find("btnOk", True)(0), Button).PerformClick()
    Dim intColumn As Integer = frm.ScheduleProperties.Fields.Item("MfgPartNumber").ColumnNumber
    Assert.Equal("VX-075-24", CType(frm.DataWorksheet.Cells(frm.TargetRowNumber - 1, intColumn), Excel.Range).Value)
    frm.PartFindForm.Dispose()
    frm.Dispose()
  End Sub

  <Fact>
  Public Sub OpenValveScheduleSwitchesToTheSelectorFromItsManager()
    Dim frm As frmDsScheduleManagerValves = OpenManager(Of frmDsScheduleManagerValves)("valveswitch", "Valve Schedule.xls")
    ' Switch To > Show Valve Selector on the manager's own window; its options can be set.
    CType(frm.Controls.Find("btnShowFindPart", True)(0), Button).PerformClick()
    Assert.True(frm.PartFindForm.Visible)
    CType(frm.Controls.Find("chkAutoLookupPartInfo", True)(0), CheckBox).Checked = True
    ' The option is written where the schedule's properties are read from.
    Dim props As New DsScheduleProperties
    Assert.Equal("", props.LoadPropertyTable(CType(frm.PropertiesWorksheet.Parent, Excel.Workbook)))
    Assert.True(props.DataAutoLookupPartDetail)
    frm.PartFindForm.Dispose()
    frm.Dispose()
  End Sub

  <Fact>
  Public Sub GenericScheduleTakesTheProjectPropertiesFromItsExcelMenu()
    Dim ds As DsStart = Nothing
    Dim frm As frmDsScheduleManagerGeneric = OpenManager(Of frmDsScheduleManagerGeneric)("genericschedule", "Damper Schedule.xls", ds)
    Assert.True(frm.Visible)
    ds.Globals.Project.ProjectName = "School 21"
    ExcelMenuEvent(frm, "InsertProjectProperties")
    Assert.Equal("School 21", CType(frm.DataWorksheet.Cells(2, 2), Excel.Range).Value)
    frm.Dispose()
  End Sub
End Class
