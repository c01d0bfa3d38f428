Namespace Aldenor.Data

  Partial Public Class SwOleDb

    ''' <summary>
    ''' Appends the rows strSql selects from the Access file strSourceFile to the table
    ''' strDestTable of the Access file strDestFile. Returns the error text, or empty on success.
    ''' </summary>
    Public Shared Function CopyIntoTable(strSourceFile As String, strDestFile As String, strSql As String, strDestTable As String) As String
      Dim strError As String = String.Empty
      Dim dt As DataTable = New SwDbConnection(SwDbNetProvider.AccessOleDb) With {.FileName = strSourceFile}.ExecuteDataTable(strSql, strError)
      If strError <> String.Empty Then Return strError

      Return SwSqlBulkCopy.PerformBulkCopy(dt, New SwDbConnection(SwDbNetProvider.AccessOleDb) With {.FileName = strDestFile}, strDestTable)
    End Function

  End Class

End Namespace
