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
      params.SymbolTableVariantCollection.Add(New Aldenor.Types.SwVariant(5), "Qty")
      Dim strError As String = String.Empty
      Dim strResult As String = frm.EvaluateExpression("Missing + 1", params, strError)
      Assert.Contains("Can't find value for 'Missing'", strError)
      Assert.Equal("", strResult)

      Assert.Equal("6", frm.EvaluateExpression("Qty + 1", params, strError))
      Assert.Equal("", strError)
    End Using
  End Sub
End Class
