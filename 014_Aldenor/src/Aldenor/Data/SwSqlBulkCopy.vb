Imports System.Data.SqlClient

Namespace Aldenor.Data

  ''' <summary>
  ''' Copies the rows of a DataTable into a database table: by SqlBulkCopy on SQL Server, by one
  ''' parameterised INSERT per row (in one transaction) on other connections, e.g. the ODBC stand-ins.
  ''' </summary>
  Public Class SwSqlBulkCopy

    ''' <summary>
    ''' Columns go by mappings (source → destination), or by their own names when it is Nothing.
    ''' intTimeoutSeconds -1 keeps the default. Returns the error, or "".
    ''' </summary>
    Public Shared Function PerformBulkCopy(dt As DataTable, conn As SwDbConnection, strDestinationTable As String,
                                           Optional mappings As SwDataTableColumnMappingList = Nothing,
                                           Optional options As SqlBulkCopyOptions = SqlBulkCopyOptions.Default,
                                           Optional intTimeoutSeconds As Integer = -1) As String
      If mappings Is Nothing Then
        mappings = New SwDataTableColumnMappingList
        For Each col As DataColumn In dt.Columns
          mappings.Add(New SqlBulkCopyColumnMapping(col.ColumnName, col.ColumnName))
        Next
      End If

      Try
        If conn.BaseNetProvider = SwDbBaseNetProvider.Sql Then
          Using bulk As New SqlBulkCopy(conn.ConnectionString, options)
            bulk.DestinationTableName = strDestinationTable
            If intTimeoutSeconds <> -1 Then bulk.BulkCopyTimeout = intTimeoutSeconds
            For Each m As SqlBulkCopyColumnMapping In mappings
              bulk.ColumnMappings.Add(m)
            Next
            bulk.WriteToServer(dt)
          End Using
          Return String.Empty
        End If

        Dim strError As String = String.Empty
        Dim boolWasAlreadyOpen As Boolean
        Dim swCmd As SwDbCommand = conn.Open(boolWasAlreadyOpen, strError)
        If strError <> String.Empty Then Return strError
        Dim cmd As System.Data.Common.DbCommand = swCmd.DbCmd
        Dim tx As System.Data.Common.DbTransaction = cmd.Connection.BeginTransaction()
        Try
          cmd.Transaction = tx
          cmd.CommandText = "INSERT INTO [" & strDestinationTable & "] ([" &
            String.Join("], [", mappings.ConvertAll(Function(m) m.DestinationColumn)) & "]) VALUES (" &
            String.Join(", ", mappings.ConvertAll(Function(m) "?")) & ")"
          If intTimeoutSeconds <> -1 Then cmd.CommandTimeout = intTimeoutSeconds
          For Each dr As DataRow In dt.Rows
            swCmd.SetParameters(mappings.ConvertAll(Function(m) If(m.SourceColumn <> "", dr(m.SourceColumn), dr(m.SourceOrdinal))))
            cmd.ExecuteNonQuery()
          Next
          tx.Commit()
        Catch ex As Exception
          tx.Rollback()
          strError = ex.Message
        Finally
          cmd.Transaction = Nothing
          cmd.Parameters.Clear()
          conn.Close(boolWasAlreadyOpen)
        End Try
        Return strError
      Catch ex As Exception
        Return ex.Message
      End Try
    End Function

  End Class

End Namespace
