' Opens SQL connections through the SwDbConnection wrapper and answers questions about the
' database server: whether it can be reached, which schema version it holds, and what its clock
' reads. The parameterless overloads read the connection string from VeltaLiaGlobals.Current, and
' the others take it explicitly. Each call builds a new connection object. The date methods build
' on GetServerDate, and ServerDateToLocalDate relies on an offset computed once and then reused.
Imports Aldenor.Types
Imports Aldenor.Data

Namespace Server
Public Class VeltaLiaDatabase

    Public Shared Function GetConnection() As SwDbConnection
        Return GetConnection(VeltaLiaGlobals.Current.SqlServerConnectionString)
    End Function

    Public Shared Function GetConnection(ByVal strConnectionString As String) As SwDbConnection
        Return New SwDbConnection(SwDbNetProvider.Sql, strConnectionString)
    End Function

    ''' <summary>
    ''' Checks in order that a network is present, that the connection string is non-empty, and then
    ''' runs a trivial GetDate query as a live probe. strReason is written only on failure and left
    ''' untouched when True is returned.
    ''' </summary>
    Public Shared Function DatabaseAccessable(ByVal strConnectionString As String, Optional ByRef strReason As String = "") As Boolean
        If Not My.Computer.Network.IsAvailable Then
            strReason = "Database Unavailable: There is no network connection available"
            Return False
        ElseIf strConnectionString <> String.Empty Then
            Dim cn As SwDbConnection = GetConnection(strConnectionString)
            Dim strError As String = String.Empty
            cn.ExecuteScalarDate("Select GetDate()", strError, Nothing)
            If strError <> String.Empty Then
                strReason = "Database Unavailable: " & strError
                Return False
            End If
            Return True
        Else
            strReason = "Database Unavailable: The Connection String has not been set."
        End If
        Return False
    End Function

    Public Shared Function GetDatabaseVersionInfo(ByRef verDatabase As Version, ByRef verMinApplication As Version) As String
        Return GetDatabaseVersionInfo(VeltaLiaGlobals.Current.SqlServerConnectionString, verDatabase, verMinApplication)
    End Function

    ''' <summary>
    ''' Returns an error message, or an empty string on success. Both ByRef versions start at 0.0.0
    ''' and take the row with the highest VersionNumber, with MinimumApplicationVersion read from
    ''' that same row. Example: rows 1.2.0/1.0.0 and 1.10.0/1.5.0 yield 1.10.0 and 1.5.0, because
    ''' Version compares each part as a number. An empty table or a query error leaves both at
    ''' 0.0.0.
    ''' </summary>
    Public Shared Function GetDatabaseVersionInfo(ByVal strConnectionString As String, ByRef verDatabase As Version, ByRef verMinApplication As Version) As String
        Dim cn = GetConnection(strConnectionString)
        verDatabase = New Version("0.0.0")
        verMinApplication = New Version("0.0.0")
        Dim strError As String = String.Empty
        Dim strSQL As String = "SELECT * FROM AldenorStudioVersionHistory"
        Dim dt As DataTable = cn.ExecuteDataTable(strSQL, "AldenorHistory", strError)
        If strError <> String.Empty Then Return strError
        For Each drow As DataRow In dt.Rows
            Dim strver As String = Data.SwDataRow.GetStringValue(drow, "VersionNumber", "0.0.0", "0.0.0")
            Dim strMinverApp = Data.SwDataRow.GetStringValue(drow, "MinimumApplicationVersion", "0.0.0", "0.0.0")
            Dim ver As New Version(strver)
            If ver.CompareTo(verDatabase) > 0 Then
                verDatabase = ver
                verMinApplication = New Version(strMinverApp)
            End If
        Next
        Return String.Empty
    End Function

    Public Shared Function GetServerDate() As Date
        Dim cn As SwDbConnection = GetConnection()
        Dim strSQL As String = "SELECT GetDate()"
        Dim strError As String = String.Empty
        Return cn.ExecuteScalarDate(strSQL, strError, Nothing)
    End Function

    ''' <summary>
    ''' Gives the offset in ticks to add to a server time to get local time, positive when the local
    ''' clock is ahead. Example: local 10:05:00 and server 10:00:00 give 3,000,000,000 ticks (five
    ''' minutes). Long.MinValue marks "not yet computed". A failed read returns 0 without caching
    ''' anything, so the next call tries again.
    ''' </summary>
    Public Shared Function ServerDateToLocalDateOffset() As Long
        Static s_lngTimeOffset As Long = Long.MinValue
        If Not VeltaLiaGlobals.Current.NetworkAvailable() Then Return 0
        If s_lngTimeOffset = Long.MinValue Then
            Dim dtServer As Date = GetServerDate()
            If dtServer = Date.MinValue Then Return 0
            Dim dtLocal As Date = Now
            s_lngTimeOffset = dtLocal.Ticks - dtServer.Ticks
        End If
        Return s_lngTimeOffset
    End Function

    Public Shared Function ServerDateToLocalDate(ByVal dtServer As Date) As Date
        Return dtServer.AddTicks(ServerDateToLocalDateOffset())
    End Function

End Class
End Namespace
