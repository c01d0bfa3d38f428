' Reads device point rows into a lookup table and, on request, turns them into a cached collection
' of ProjectDbVsdDevicePoint objects. LoadFromDatabase opens through DbOpen, runs the query and
' replaces LookupTable, which drops the cached collection. It then closes through DbClose with the
' flag DbOpen reported. GetCollection builds from LookupTable, so it must follow a successful
' load. The last successful command and its flags are kept, so the parameterless LoadFromDatabase
' reruns the same query.
#If DSVersion >= 70 Then
Imports DataTable = System.Data.DataTable

Public Class ProjectDbVsdDevicePointTableGeneratedBase
    ''' <summary>
    ''' Set by both constructors. While it is Nothing, DbOpen returns Nothing with an error message.
    ''' </summary>
    Private mvarDbConnection As Aldenor.Data.SwDbConnection
    Private mltLookupTable As Aldenor.Data.SwLookupTable
    ''' <summary>
    ''' Cached result of GetCollection. Nothing means the next call rebuilds it.
    ''' </summary>
    Private mcollItems As ProjectDbVsdDevicePointCollection
    ''' <summary>
    ''' Flags from the last successful load, passed again by the parameterless LoadFromDatabase.
    ''' </summary>
    Private mintLoadFromDatabaseFlags As LoadFromDatabaseFlags

    Public Enum LoadFromDatabaseFlags
        None = 0
        PreloadAllObjects = 1
        LoadAndPoolObjectOnDemand = 2
    End Enum

    Public Overridable Property DbConnection() As Aldenor.Data.SwDbConnection
        Get
            Return mvarDbConnection
        End Get
        Set(ByVal Value As Aldenor.Data.SwDbConnection)
            mvarDbConnection = Value
        End Set
    End Property

    Public Overridable Property LookupTable() As Aldenor.Data.SwLookupTable
        Get
            Return mltLookupTable
        End Get
        Set(ByVal Value As Aldenor.Data.SwLookupTable)
            mltLookupTable = Value
            ' Invalidate the collection
            mcollItems = Nothing
        End Set
    End Property


    Public Sub New(ByVal swDbConn As Aldenor.Data.SwDbConnection)
        MyBase.New()
        DbConnection = swDbConn
    End Sub

    Public Sub New(ByVal strDbFileName As String)
        MyClass.New(New Aldenor.Data.SwDbConnection(strDbFileName))
    End Sub

    ''' <summary>
    ''' Returns the command object from Open, or Nothing with strError set when no connection is
    ''' assigned or Open reports an error. boolWasAlreadyOpen is reset to False first, so only Open
    ''' can set it True.
    ''' </summary>
    Public Overridable Function DbOpen(ByRef boolWasAlreadyOpen As Boolean, _
            ByRef strError As String) As Aldenor.Data.SwDbCommand
        If mvarDbConnection Is Nothing Then
            strError = "Connection not specified"
            boolWasAlreadyOpen = False
            Return Nothing
        Else
            boolWasAlreadyOpen = False
            DbOpen = DbConnection.Open(boolWasAlreadyOpen, strError)
            If strError <> "" Then
                Return Nothing
            End If
        End If
    End Function

    Public Overridable Sub DbClose(ByVal boolWasAlreadyOpen As Boolean)
        mvarDbConnection.Close(boolWasAlreadyOpen)
    End Sub

    Public Overridable Function LoadFromDatabase() As String
        Return LoadFromDatabase("", mintLoadFromDatabaseFlags)
    End Function

    ''' <summary>
    ''' Returns an empty string on success, or a message naming the failing stage. If the query
    ''' fails, LookupTable, the saved command and the flags keep their old values, so an earlier
    ''' collection stays valid.
    ''' </summary>
    Public Overridable Function LoadFromDatabase(ByVal strCmd As String, _
            Optional ByVal intFlags As LoadFromDatabaseFlags = LoadFromDatabaseFlags.None) As String
        ' A Static local, so each instance keeps its last successful command between calls. It
        ' starts empty.
        Static strSavedCmd As String = String.Empty

        Dim boolWasAlreadyOpen As Boolean
        Dim dtItems As DataTable
        Dim strError As String = String.Empty
        Dim dbComm As Aldenor.Data.SwDbCommand
        dbComm = DbOpen(boolWasAlreadyOpen, strError)
        If dbComm Is Nothing Then
            Return "Unable to open database: " & strError
        End If

        ' An empty argument reruns the last successful command. With no earlier success, the empty
        ' command itself is executed.
        If strCmd = "" Then strCmd = strSavedCmd
        dtItems = dbComm.ExecuteDataTable(strCmd, "Items", strError)
        If strError <> "" Then
            strError = "Unable to load items from database: " & strError
        Else
            ' Assigning through the property also clears mcollItems, so the next GetCollection
            ' rebuilds from these rows.
            LookupTable = New Aldenor.Data.SwLookupTable(dtItems)
            strSavedCmd = strCmd
            mintLoadFromDatabaseFlags = intFlags
            strError = ""
        End If

        ' Reached on both the success path and the query-failure path, but not when DbOpen failed.
        DbClose(boolWasAlreadyOpen)
        Return strError
    End Function

    ''' <summary>
    ''' Returns the same collection instance until LookupTable is replaced,
    ''' InvalidateCollection runs or boolForceReload is True. LookupTable must be loaded first. Items are keyed by primary
    ''' key text, e.g. 42 becomes "42".
    ''' </summary>
    Public Overridable Function GetCollection(ByVal boolForceReload As Boolean) As ProjectDbVsdDevicePointCollection
        If Not boolForceReload AndAlso Not mcollItems Is Nothing Then
            ' Return the cached item
            Return mcollItems
        End If

        ' Create a new collection object
        Dim colNew As New ProjectDbVsdDevicePointCollection
        Dim drCur As System.Data.DataRow
        Dim objNext As ProjectDbVsdDevicePoint
        ' Builds one object per row in row order. mcollItems is replaced only after the whole loop
        ' finishes.
        For Each drCur In LookupTable.DataTable.Rows
            objNext = ProjectDbVsdDevicePointGeneratedBase.LoadFromDatabase(drCur)
            colNew.Add(objNext, objNext.PrimaryKeyValue.ToString())
        Next

        ' Save the collection
        mcollItems = colNew

        ' Return
        Return colNew
    End Function

    ''' <summary>
    ''' Drops the cache, so the next GetCollection rebuilds from the current LookupTable without a
    ''' query.
    ''' </summary>
    Public Overridable Function InvalidateCollection() As Boolean
        ' Invalidate the collection
        mcollItems = Nothing
    End Function


End Class
#End If
