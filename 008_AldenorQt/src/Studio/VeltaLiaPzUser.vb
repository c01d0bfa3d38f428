''' <summary>The user's parts database: the local parts cache, which carries its version in its Constants table.</summary>
Public Class VeltaLiaPzUser
    ''' <summary>
    ''' Empty when the local parts cache is there and not older (Constants.DatabaseVersion) than the file
    ''' server's copy; else what the user is told.
    ''' </summary>
    Public Shared Function EnsureLatestDatabaseVersion() As String
        Dim strError As String = String.Empty
        Dim strLocal As String = Pz.VeltaLiaPz.PzCache.PzCacheLocalFullPath()
        If Not Aldenor.IO.SwFile.FileExists(strLocal) Then Return "The parts database " & strLocal & " was not found. Please contact your local Administrator."
        Dim intLocal As Integer = New Aldenor.Data.SwDbConnection(strLocal).ExecuteScalarInteger("SELECT MAX(DatabaseVersion) FROM Constants", strError, 0)
        If strError <> String.Empty Then Return strError
        Dim strServer As String = Pz.VeltaLiaPz.PzCache.PzCacheServerFullPath()
        If strServer = String.Empty OrElse Not Aldenor.IO.SwFile.FileExists(strServer) Then Return String.Empty
        Dim intServer As Integer = New Aldenor.Data.SwDbConnection(strServer).ExecuteScalarInteger("SELECT MAX(DatabaseVersion) FROM Constants", strError, 0)
        If strError <> String.Empty Then Return strError
        If intLocal < intServer Then Return "The parts database on this computer (version " & intLocal & ") is older than the company's (version " & intServer & "). Restart the program to download it."
        Return String.Empty
    End Function
End Class
