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

      Dim conn As New SwDbConnection(SwDbNetProvider.AccessOleDb) With {.FileName = strDestFile}
      Dim cmd As SwDbCommand = conn.Open(strError)
      If strError <> String.Empty Then Return strError
      Try
        Dim listColumns As List(Of String) = dt.Columns.Cast(Of DataColumn).Select(Function(c) "[" & c.ColumnName & "]").ToList
        cmd.DbCmd.CommandText = "INSERT INTO [" & strDestTable & "] (" & String.Join(", ", listColumns) & ") VALUES (" &
                                String.Join(", ", listColumns.Select(Function(c) "?")) & ")"
        For Each dr As DataRow In dt.Rows
          cmd.DbCmd.Parameters.Clear()
          For Each obj As Object In dr.ItemArray
            Dim param As System.Data.Common.DbParameter = cmd.DbCmd.CreateParameter()
            param.Value = obj
            cmd.DbCmd.Parameters.Add(param)
          Next
          cmd.DbCmd.ExecuteNonQuery()
        Next
      Catch ex As Exception
        strError = ex.Message
      End Try
      conn.Close()
      Return strError
    End Function

  End Class

End Namespace
