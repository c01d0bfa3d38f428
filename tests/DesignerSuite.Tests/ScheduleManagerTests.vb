Imports System.IO
Imports Aldenor.Applications.DesignerSuite
Imports Aldenor.Office
Imports Microsoft.Office.Interop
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

  ''' <summary>What Excel does when the workbook's menu macro writes an event name into the properties sheet.</summary>
  Private Shared Sub ExcelMenuEvent(frm As frmDsScheduleManager, strEventName As String)
    Dim rng As Excel.Range = CType(frm.PropertiesWorksheet.Cells(1, 5), Excel.Range)
    rng.Value = strEventName
    frm.PropertiesWorksheet_Change(rng)
  End Sub

  <Fact>
  Public Sub ValveScheduleOpensItsManagerAndTheValveSelector()
    Dim ds As DsStart = DsStart.Open("i21valves")
    Dim strFile As String = NewSchedule(ds, "Valve Schedule.xls")
    Assert.Equal("", DsSchedule.OpenSchedule(ds.Globals, strFile, SwOleFileProperties.GetCustomPropertyValueString(strFile, "DsScheduleClassName")))
    Dim frm As frmDsScheduleManagerValves = System.Windows.Forms.Application.OpenForms.OfType(Of frmDsScheduleManagerValves)().Single()
    Assert.True(frm.Visible)
    ' A right click on a data row, as Excel reports it.
    frm.DataWorksheet_BeforeRightClick(CType(frm.DataWorksheet.Cells(6, 2), Excel.Range), False)
    ExcelMenuEvent(frm, "ShowValveWizard")
    Assert.True(frm.PartFindForm.Visible)
    ' The selector lists the parts database's valve assembly (start/Databases/Parts.sql).
    Assert.Equal("Matches: 1", frm.PartFindForm.Controls.Find("lblMatchCount", True)(0).Text)
    ' The manager asks for the workbook to be closed in Excel first; the test only lets the windows go.
    frm.PartFindForm.Dispose()
    frm.Dispose()
  End Sub
End Class
