' Holds the report parameters and data sources that Word field codes are evaluated against.
Imports Aldenor.Types

Public Class SwFlexWordParameters

  Public FieldCodesDelimitedWithBraces As Boolean = False

  Public Property ReportParams As SwReportParameters = Nothing
  Public Property FxwDataSources As New SwReportDataSourceList

  Public Function EvaluateFieldCode(strFieldCode As String, ByRef boolHadError As Boolean) As String
    Dim objReturn = FxwDataSources.NR_EvaluateComplexFieldCode(strFieldCode, False, Nothing, String.Empty, Nothing)
    ' An error result gives an empty string and sets the flag. The flag is never reset to False
    ' here, so the caller has to initialise it.
    If objReturn.VariantType = SwVariantType.Error Then
      boolHadError = True
      Return String.Empty
    Else
      Return objReturn.ToString
    End If
  End Function

End Class
