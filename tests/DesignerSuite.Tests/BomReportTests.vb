Imports System.Data.Odbc
Imports System.Windows.Forms
Imports Aldenor.Applications.DesignerSuite
Imports Xunit

Public Class BomReportTests
  Private Shared Sub Exec(strDb As String, strSql As String)
    Using conn As New OdbcConnection("Driver=SQLite3;Database=" & strDb.Replace("\", "/"))
      conn.Open()
      Using cmd As New OdbcCommand(strSql, conn)
        cmd.ExecuteNonQuery()
      End Using
    End Using
  End Sub

  <Fact>
  Public Sub BillOfMaterialsReportListsTheProjectsParts()
    ' Project ▸ Bill of Materials, Run Report: the report is written from the start's BOM template.
    Dim ds As DsStart = DsStart.Open("bom")
    Dim strDb As String = ds.Globals.Project.ProjectDbFullPath()
    ' The rows a scan of a drawing with an actuator on one system and a sensor on another leaves in the
    ' project database (nothing marked for a report).
    Exec(strDb, "INSERT INTO VsdFiles (FileID, FileName, DisplayOrder, IsFileFound) VALUES (1, '01Drawings\Sample Drawing.vsd', 1, 1)")
    Exec(strDb, "INSERT INTO VsdSystems (VsdSystemID, VsdFileID, System, SubSystem, TypicalOf) VALUES (1, 1, 'AHU-1', '', 1), (2, 1, 'AHU-2', '', 1)")
    Exec(strDb, "INSERT INTO VsdParts (VsdFileID, VsdSystemID, System, SubSystem, BomTag, BomTagPrefix, BomTagIndex, Quantity, IsNotTypical, PartNumber, Description, DescriptionShort, Trade, ShowOnBom, DsShapeSubType) " &
                "VALUES (1, 1, 'AHU-1', '', 'DA-1', 'DA-', '1', 2, 0, 'AC-24', 'Actuator', 'Actuator', 'Controls', 1, 1), (1, 2, 'AHU-2', '', 'TS-1', 'TS-', '1', 1, 0, 'TS-100', 'Duct temperature sensor', 'Duct temp sensor', 'Controls', 1, 1)")
    ds.Explorer.Show()
    Using tmr As New Timer With {.Interval = 300}
      AddHandler tmr.Tick, Sub()
                             For Each frm As frmBillOfMaterials In Application.OpenForms.OfType(Of frmBillOfMaterials)().ToArray()
                               If frm.Visible Then frm.BeginInvoke(New MethodInvoker(AddressOf CType(frm.Controls.Find("btnRun", True)(0), Button).PerformClick))
                             Next
                           End Sub
      tmr.Start()
      CType(CType(ds.Explorer.MainMenuStrip.Items("mnuProject"), ToolStripMenuItem).DropDownItems("mnuProjectBillOfMaterials"), ToolStripMenuItem).PerformClick()
    End Using
    ' The report's detail rows: item, quantity, part number, short description (the control column is gone).
    Dim ws As Microsoft.Office.Interop.Excel.Worksheet = CType(ds.Explorer.BillOfMaterialsReport.Worksheets(1), Microsoft.Office.Interop.Excel.Worksheet)
    Assert.Equal("Bill of Materials", CStr(CType(ws.Cells(1, 1), Microsoft.Office.Interop.Excel.Range).Value))
    Assert.Equal({"1|2|AC-24|Actuator", "2|1|TS-100|Duct temp sensor"},
                 {2, 3}.Select(Function(r) String.Join("|", Enumerable.Range(1, 4).Select(Function(c) CStr(CType(ws.Cells(r, c), Microsoft.Office.Interop.Excel.Range).Value)))).ToArray())
    ds.Explorer.Dispose()
  End Sub
End Class
