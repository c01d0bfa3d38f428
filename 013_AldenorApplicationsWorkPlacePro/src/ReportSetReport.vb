''' <summary>
''' Describes a named report made of tables, and produces copies whose tables are separate objects
''' made by each table's own Clone.
''' </summary>
Public Class ReportSetReport

  Public Property ReportTitle() As String
  Public Property Tables() As Collection

  Public Overrides Function ToString() As String
    Return ReportTitle
  End Function

  Public Function Clone() As ReportSetReport
    Dim objNew As New ReportSetReport
    Dim objTable As ReportSetTable
    objNew.ReportTitle = ReportTitle
    ' A Nothing table list stays Nothing in the copy.
    If Not (Tables Is Nothing) Then
      objNew.Tables = New Collection
      For Each objTable In Tables
        objNew.Tables.Add(objTable.Clone)
      Next
    End If

    Return objNew
  End Function

End Class
