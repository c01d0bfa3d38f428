' Stand-in for JRO's JetEngine: compacts a database file (here a SQLite file standing in for Jet) into a new file.
Imports System.Data.Odbc
Imports System.IO

Public Class JetEngine
    ''' <summary>Writes a compacted copy of the source's file to the destination's file; both are connection strings naming the file (Data Source, Database or DBQ).</summary>
    Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal Destconnection As String)
        Dim strSource As String = DataSource(SourceConnection)
        Dim strDest As String = DataSource(Destconnection)
        If File.Exists(strDest) Then Throw New IOException("Database '" & strDest & "' already exists.")
        File.Copy(strSource, strDest)
        Using conn As New OdbcConnection("Driver=SQLite3;Database=" & strDest)
            conn.Open()
            Using cmd As New OdbcCommand("VACUUM", conn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Shared Function DataSource(ByVal strConnection As String) As String
        Dim builder As New System.Data.Common.DbConnectionStringBuilder()
        builder.ConnectionString = strConnection
        For Each strKey As String In {"Data Source", "Database", "DBQ"}
            If builder.ContainsKey(strKey) Then Return CStr(builder(strKey))
        Next
        Throw New ArgumentException("No database file in '" & strConnection & "'.")
    End Function
End Class
