' Runs parameterized SQL on an SwDbConnection and reports failures as text rather than exceptions.
' Both methods take the command from conn.Open and then close only if Open reports that the
' connection was not already open. Parameters are cleared in Finally whatever the outcome.
Imports Aldenor.Data

''' <summary>Runs SQL whose values are passed as parameters ("?" placeholders, in order).</summary>
Public Class VeltaLiaStudioSql
    Public Shared Function ExecuteNonQuery(conn As SwDbConnection, strSql As String, ParamArray values() As Object) As String
        Dim strError As String = String.Empty
        Dim boolWasAlreadyOpen As Boolean
        ' boolWasAlreadyOpen is passed to Close, so a connection the caller had already opened
        ' stays open.
        Dim swCmd As SwDbCommand = conn.Open(boolWasAlreadyOpen, strError)
        If strError <> String.Empty Then Return strError
        Dim cmd As System.Data.Common.DbCommand = swCmd.DbCmd
        Try
            cmd.CommandText = strSql
            swCmd.SetParameters(values)
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            strError = ex.Message
        Finally
            ' Clears the parameters this call set, even when the statement failed.
            cmd.Parameters.Clear()
            conn.Close(boolWasAlreadyOpen)
        End Try
        Return strError
    End Function

    ''' <summary>
    ''' Returns Nothing, with strError set, when opening or running the query fails.
    ''' </summary>
    Public Shared Function ExecuteDataTable(conn As SwDbConnection, strSql As String, ByRef strError As String, ParamArray values() As Object) As DataTable
        Dim boolWasAlreadyOpen As Boolean
        Dim swCmd As SwDbCommand = conn.Open(boolWasAlreadyOpen, strError)
        If strError <> String.Empty Then Return Nothing
        Dim cmd As System.Data.Common.DbCommand = swCmd.DbCmd
        Try
            cmd.CommandText = strSql
            swCmd.SetParameters(values)
            Dim dt As New DataTable("Data")
            Using reader As System.Data.Common.DbDataReader = cmd.ExecuteReader()
                ' Load reads every row before the reader is disposed, so the table works without
                ' the connection.
                dt.Load(reader)
            End Using
            Return dt
        Catch ex As Exception
            strError = ex.Message
            Return Nothing
        Finally
            cmd.Parameters.Clear()
            conn.Close(boolWasAlreadyOpen)
        End Try
    End Function
End Class

Public Enum VeltaLiaGraphNodePermissionAction
    AllowView = 1
    AllowEdit = 2
End Enum
