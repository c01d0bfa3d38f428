Imports Aldenor.Data

Namespace Pz
''' <summary>
''' Tables of the parts database kept in memory: Companies, Parts and PartsEng. Each loads on
''' request, at once or in a background thread, from a given connection or the default one.
''' </summary>
Public Class VeltaLiaPzCacheData

    Public Class CacheTable
        Private ReadOnly mvarTableName As String
        Private mvarTable As DataTable
        Private ReadOnly mvarLock As New Object

        Public Sub New(ByVal strTableName As String)
            mvarTableName = strTableName
        End Sub

        Public ReadOnly Property TableName As String
            Get
                Return mvarTableName
            End Get
        End Property

        ''' <summary>
        ''' Loads the table on first use from the default connection; Nothing when it cannot.
        ''' </summary>
        Public ReadOnly Property Table As DataTable
            Get
                If mvarTable Is Nothing AndAlso DefaultConnection IsNot Nothing Then Initialize(DefaultConnection, False)
                Return mvarTable
            End Get
        End Property

        ''' <summary>
        ''' Reads the whole table; with boolReload False a loaded table is kept. Returns the error
        ''' text.
        ''' </summary>
        Public Function Initialize(ByVal conn As SwDbConnection, ByVal boolReload As Boolean) As String
            Dim strError As String = String.Empty
            SyncLock mvarLock
                If mvarTable IsNot Nothing AndAlso Not boolReload Then Return strError
                Dim dt As DataTable = conn.ExecuteDataTable("SELECT * FROM " & conn.TableNameQualified(mvarTableName), mvarTableName, strError)
                If dt IsNot Nothing Then mvarTable = dt
            End SyncLock
            Return strError
        End Function

        ''' <summary>
        ''' Initialize in a background thread, started after intDelayMs milliseconds.
        ''' </summary>
        Public Sub InitializeInThread(ByVal conn As SwDbConnection, ByVal boolReload As Boolean, ByVal intDelayMs As Integer)
            Dim th As New System.Threading.Thread(Sub()
                                                      If intDelayMs > 0 Then System.Threading.Thread.Sleep(intDelayMs)
                                                      Initialize(conn, boolReload)
                                                  End Sub)
            th.IsBackground = True
            th.Start()
        End Sub

        Public Sub Clear()
            SyncLock mvarLock
                mvarTable = Nothing
            End SyncLock
        End Sub
    End Class

    Public Shared ReadOnly Companies As New CacheTable("Companies")
    Public Shared ReadOnly Parts As New CacheTable("Parts")
    Public Shared ReadOnly PartsEng As New CacheTable("PartsEng")

    Public Shared Property DefaultConnection As SwDbConnection

    Public Shared Sub SetDefaultConnection(ByVal conn As SwDbConnection)
        DefaultConnection = conn
    End Sub

    Public Shared Sub ClearCache()
        Companies.Clear()
        Parts.Clear()
        PartsEng.Clear()
    End Sub

End Class
End Namespace
