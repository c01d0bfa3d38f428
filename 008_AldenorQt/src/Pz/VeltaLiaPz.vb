Namespace Pz
''' <summary>
''' Where a parts (Pz) database is: the language editions (US, EN), the SQL Server master
''' (Database, Custom: [Developer] PzConnection in the ini file), and the local cache file that
''' the file server distributes (Local, Cache, PzLocalPartsCache, Lagniappe).
''' </summary>
Public Enum PzLocale
    Unknown = 0
    US
    EN
    Custom
    Database
    Local
    Cache
    PzLocalPartsCache
    Lagniappe
    FileServerFtp
End Enum

Public Class VeltaLiaPz

    ''' <summary>
    ''' Where US and EN are read from: Cache (the local copy, the default) or FileServerFtp (the
    ''' copy on the file server). Kept in the ini file.
    ''' </summary>
    Public Shared Property PzConnectionLocation As PzLocale
        Get
            Dim loc As PzLocale
            If [Enum].TryParse(VeltaLiaGlobals.Current.IniFile.ReadEntry("Parts Database", "ConnectionLocation", "", False), loc) Then Return loc
            Return PzLocale.Cache
        End Get
        Set(value As PzLocale)
            VeltaLiaGlobals.Current.IniFile.WriteEntry("Parts Database", "ConnectionLocation", value.ToString)
        End Set
    End Property

    Public Shared Function PzConnection(ByVal locale As PzLocale) As Global.Aldenor.Data.SwDbConnection
        Select Case locale
            Case PzLocale.Database, PzLocale.Custom
                Return New Global.Aldenor.Data.SwDbConnection(Global.SwDbNetProvider.Sql, VeltaLiaGlobals.Current.IniFile.ReadEntry("Developer", "PzConnection", "", False))
            Case PzLocale.US, PzLocale.EN
                If PzConnectionLocation = PzLocale.FileServerFtp Then Return New Global.Aldenor.Data.SwDbConnection(PzCache.PzCacheServerFullPath())
                Return New Global.Aldenor.Data.SwDbConnection(PzCache.PzCacheLocalFullPath())
            Case Else
                Return New Global.Aldenor.Data.SwDbConnection(PzCache.PzCacheLocalFullPath())
        End Select
    End Function

    ''' <summary>
    ''' The local copy of the parts database and its master on the file server
    ''' (&lt;root&gt;\Distribution\Parts Database).
    ''' </summary>
    Public Class PzCache
        Public Const PZ_CACHE_FILE_NAME As String = "Pz Cache.mdb"

        Public Shared Function PzCacheLocalFullPath() As String
            Return VeltaLiaGlobals.Current.AppDataPath(True) & "Parts Database\" & PZ_CACHE_FILE_NAME
        End Function

        Public Shared Function PzCacheServerFullPath() As String
            If VeltaLiaGlobals.Current.NetworkRootPath(False) = String.Empty Then Return String.Empty
            Return VeltaLiaGlobals.Current.NetworkRootPath(True) & "Distribution\Parts Database\" & PZ_CACHE_FILE_NAME
        End Function

        ''' <summary>
        ''' True when the file server holds a newer copy than this machine.
        ''' </summary>
        Public Shared Function IsOutOfDate() As Boolean
            Dim strServer As String = PzCacheServerFullPath()
            If strServer = String.Empty OrElse Not Global.Aldenor.IO.SwFile.FileExists(strServer) Then Return False
            If Not Global.Aldenor.IO.SwFile.FileExists(PzCacheLocalFullPath()) Then Return True
            Return Global.Aldenor.IO.SwFile.FileCompareLastWriteTime(PzCacheLocalFullPath(), strServer) < 0
        End Function

        ''' <summary>
        ''' Copies a newer copy from the file server; boolShowUpdateIsReadyMessage says whether one
        ''' was copied. Returns the error text.
        ''' </summary>
        Public Shared Function CheckForUpdatesFromCompanyServer(ByRef boolShowUpdateIsReadyMessage As Boolean) As String
            boolShowUpdateIsReadyMessage = False
            If Not IsOutOfDate() Then Return String.Empty
            Global.Aldenor.IO.SwDirectory.DirectoryEnsureExists(Global.Aldenor.IO.SwFile.FileSpecPath(PzCacheLocalFullPath(), False))
            Dim strError As String = Global.Aldenor.IO.SwFile.FileCopy(PzCacheServerFullPath(), PzCacheLocalFullPath(), True)
            boolShowUpdateIsReadyMessage = (strError = String.Empty)
            Return strError
        End Function

        Public Shared Sub WarnIfPzCacheVersionIsOutOfDate()
            If IsOutOfDate() Then
                Global.Aldenor.Qt.UI.Application.VeltaLiaMessageBox.ShowWarning("A newer parts database is on the file server. Restart the program to download it.")
            End If
        End Sub
    End Class

End Class
End Namespace
