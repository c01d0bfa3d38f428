Imports System.Data
Imports Aldenor.Data.Expressions
Imports Aldenor.Qt.Prometheus
Imports Xunit

Public Class PrometheusTests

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
