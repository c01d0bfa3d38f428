' Stand-in for ADO's Connection: runs SQL through ODBC (System.Data.Odbc) with the same connection string.
Imports System.Data.Odbc

Public Class Connection
    Private mvarConnection As OdbcConnection

    Public Property ConnectionString As String

    ''' <summary>Runs the statement; a query's rows come back as a Recordset placed on its first row.</summary>
    Public Function Execute(ByVal CommandText As String) As Recordset
        If mvarConnection Is Nothing Then mvarConnection = New OdbcConnection(ConnectionString)
        If mvarConnection.State <> ConnectionState.Open Then mvarConnection.Open()
        Dim table As New DataTable()
        Using adapter As New OdbcDataAdapter(CommandText, mvarConnection)
            adapter.Fill(table)
        End Using
        Return New Recordset(table)
    End Function
End Class
