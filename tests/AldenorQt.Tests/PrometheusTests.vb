' Covers three paths of the Prometheus code. The first reads controller info from a data row. The
' second evaluates expressions against a symbol table through the form. The third builds a part
' list worksheet from an XML workbook file and a parts database. The last test creates both files
' under the temp folder with a unique name and deletes them at the end.
Imports System.Data
Imports Aldenor.Data.Expressions
Imports Aldenor.Qt.Prometheus
Imports Xunit

Public Class PrometheusTests
  <Fact>
  Public Sub ControllerInfoReadsTheAoNameColumns()
    Dim tbl As New DataTable
    For Each strColumn As String In New String() {"ControllerID", "ControllerName", "AOCount", "AOTrueName", "AOCellPointName", "AOCellSoftwareName", "AOCellDisable"}
      tbl.Columns.Add(strColumn, GetType(String))
    Next
    ' Every value is a string. The loader must turn AOCount into the integer 2 and place each AO
    ' name column in its matching name set.
    Dim dr As DataRow = tbl.Rows.Add("1", "Ctl", "2", "Analog Out", "AO Point", "AO Soft", "AO Off")

    Dim info As VeltaLiaPrometheusControllerInfo = VeltaLiaPrometheusControllerInfo.LoadFromDataRow(dr)
    Assert.Equal(2, info.PointCounts.AO)
    Assert.Equal("Analog Out", info.PointTypeTrueNames.AOName)
    Assert.Equal("AO Point", info.CellPointNames.AOName)
    Assert.Equal("AO Soft", info.CellSoftwareNames.AOName)
    Assert.Equal("AO Off", info.CellDisable.AOName)
  End Sub

  <Fact>
  Public Sub ExpressionErrorComesBackThroughTheErrorText()
    Using frm As New VeltaLiaFormPrometheus
      Dim params As New SwExpressionEvaluateParameters
      ' Qty is bound to 5, so Qty + 1 evaluates to 6, while Missing has no binding.
      params.SymbolTableVariantCollection.Add(New Aldenor.Types.SwVariant(5), "Qty")
      Dim strError As String = String.Empty
      Dim strResult As String = frm.EvaluateExpression("Missing + 1", params, strError)
      Assert.Contains("Can't find value for 'Missing'", strError)
      ' On failure the result is empty and the message comes back through the ByRef error string.
      Assert.Equal("", strResult)

      Assert.Equal("6", frm.EvaluateExpression("Qty + 1", params, strError))
      ' A successful call must clear strError, even though the previous call left a message in it.
      Assert.Equal("", strError)
    End Using
  End Sub

  <Fact>
  Public Sub PartListFillsBlankPartColumnsFromThePartNumber()
    Aldenor.Data.SwDbConnection.UseOdbcStandIns = True
    Dim strBase As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "aldenor-partlist-" & Guid.NewGuid.ToString("N"))
    Dim conn As New Aldenor.Data.SwDbConnection(strBase & ".mdb")
    Dim strError As String = conn.CreateNew()
    conn.ExecuteNonQuery("CREATE TABLE qryParts (MfgID VARCHAR(10), MfgPartNumber VARCHAR(50), DescriptionShort VARCHAR(100), VendorPrice DOUBLE)", strError)
    conn.ExecuteNonQuery("INSERT INTO qryParts VALUES ('BEL', 'P-100', 'Two-way valve', 12.5)", strError)
    Assert.Equal("", strError)
    ' Row 1 of the sheet holds a Condition header and two Parts field placeholders. Row 2 gives
    ' only the part number and leaves the description blank.
    System.IO.File.WriteAllText(strBase & ".xls", "<Workbook><Worksheet Name=""Part List"" Visible=""-1"">" &
      "<Cell R=""1"" C=""1"" T=""String"" V=""&lt;Condition&gt;"" /><Cell R=""1"" C=""2"" T=""String"" V=""&lt;Parts.MfgPartNumber&gt;"" />" &
      "<Cell R=""1"" C=""3"" T=""String"" V=""&lt;Parts.DescriptionShort&gt;"" /><Cell R=""2"" C=""2"" T=""String"" V=""P-100"" /></Worksheet></Workbook>")
    Using frm As New VeltaLiaFormPrometheus
      frm.QuestionGroupSet = New QuestionGroupSet
      frm.SystemDataXlsFile = strBase & ".xls"
      frm.PartsDatabaseFile = strBase & ".mdb"
      ' Row 1 of the generated sheet must hold the part number and the description found for it in
      ' qryParts.
      Dim ws As Microsoft.Office.Interop.Excel.Worksheet = VeltaLiaPrometheusSpreadsheet.GeneratePartListSpreadsheet(frm, strError)
      Assert.Equal("", strError)
      Assert.Equal("P-100", Aldenor.Office.SwExcel.Cell.GetCellStringValue(ws, 1, 1))
      Assert.Equal("Two-way valve", Aldenor.Office.SwExcel.Cell.GetCellStringValue(ws, 1, 2))
      ws.Application.Quit()
    End Using
    System.IO.File.Delete(strBase & ".mdb") : System.IO.File.Delete(strBase & ".xls")
  End Sub
End Class
