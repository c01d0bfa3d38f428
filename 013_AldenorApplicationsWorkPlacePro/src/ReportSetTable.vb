' Describes one report table by name, optional column heading and log type, with a display string
' and the field-by-field copy that ReportSetReport.Clone relies on.
Imports Aldenor.Types

Public Class ReportSetTable
  Public Property TableName() As String
  Public Property LogType() As LogType
  Public Property ColumnHeading() As String

  Public Overrides Function ToString() As String
    ' With name Sales and heading Total this gives "Sales (Total) [" plus the log type text and
    ' "]"; an empty or Nothing heading drops the parentheses.
    Return TableName & SwString.IIf(ColumnHeading <> "", " (" & ColumnHeading & ")", "") & " [" & LogType.ToString & "]"
  End Function

  Public Function Clone() As ReportSetTable
    Dim objNew As New ReportSetTable
    objNew.TableName = TableName
    objNew.ColumnHeading = ColumnHeading
    objNew.LogType = LogType
    Return objNew
  End Function

End Class
