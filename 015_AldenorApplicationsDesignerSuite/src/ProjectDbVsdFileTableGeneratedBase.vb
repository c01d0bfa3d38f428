' Reads file rows into a lookup table and, on request, turns them into a cached collection of
' ProjectDbVsdFile objects keyed by FileID text. LoadFromDatabase opens through DbOpen, runs the
' query, replaces LookupTable (which clears the cache) and closes through DbClose with the flag
' DbOpen reported. GetCollection and FindByFileName both read LookupTable, so a successful load
' must come first. FindByFileName hands out cached objects while the collection exists.
#If DSVersion >= 70 Then
Imports DataTable = System.Data.DataTable

Public Class ProjectDbVsdFileTableGeneratedBase
    Private mvarDbConnection As Aldenor.Data.SwDbConnection
    Private mltLookupTable As Aldenor.Data.SwLookupTable
    ''' <summary>
    ''' Cached result of GetCollection. Nothing means the next call rebuilds it, and FindByFileName
    ''' reuses objects from it only while it is set.
    ''' </summary>
    Private mcollItems As ProjectDbVsdFileCollection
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
    ''' Returns the command from Open, or Nothing with strError set. boolWasAlreadyOpen is reset
    ''' first, so only Open can set it True.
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
    ''' Returns an empty string on success, or a message naming the failing stage. A failed query
    ''' leaves LookupTable, the cache and the saved command as they were.
    ''' </summary>
    Public Overridable Function LoadFromDatabase(ByVal strCmd As String, _
            Optional ByVal intFlags As LoadFromDatabaseFlags = LoadFromDatabaseFlags.None) As String
        ' A Static local, so the last successful command is kept per instance. It starts as
        ' Nothing, which VB string comparison treats as equal to an empty string.
        Static strSavedCmd As String

        Dim boolWasAlreadyOpen As Boolean
        Dim dtItems As DataTable
        Dim strError As String = String.Empty
        Dim dbComm As Aldenor.Data.SwDbCommand
        dbComm = DbOpen(boolWasAlreadyOpen, strError)
        If dbComm Is Nothing Then
            Return "Unable to open database: " & strError
        End If

        ' With no earlier success, the unset command is passed to ExecuteDataTable.
        If strCmd = "" Then strCmd = strSavedCmd
        dtItems = dbComm.ExecuteDataTable(strCmd, "Items", strError)
        If strError <> "" Then
            strError = "Unable to load items from database: " & strError
        Else
            ' Going through the property clears mcollItems, so cached objects built from older
            ' rows are dropped.
            LookupTable = New Aldenor.Data.SwLookupTable(dtItems)
            strSavedCmd = strCmd
            mintLoadFromDatabaseFlags = intFlags
            strError = ""
        End If

        ' Closes on success and on query failure alike, using the flag from DbOpen.
        DbClose(boolWasAlreadyOpen)
        Return strError
    End Function

    ''' <summary>
    ''' Builds once from LookupTable, which must be loaded. It then returns the same instance
    ''' until the rows are replaced, InvalidateCollection runs or boolForceReload is True.
    ''' </summary>
    Public Overridable Function GetCollection(ByVal boolForceReload As Boolean) As ProjectDbVsdFileCollection
        If Not boolForceReload AndAlso Not mcollItems Is Nothing Then
            ' Return the cached item
            Return mcollItems
        End If

        ' Create a new collection object
        Dim colNew As New ProjectDbVsdFileCollection
        Dim drCur As System.Data.DataRow
        Dim objNext As ProjectDbVsdFile
        For Each drCur In LookupTable.DataTable.Rows
            objNext = ProjectDbVsdFileGeneratedBase.LoadFromDatabase(drCur)
            ' The key is FileID text. Add keeps the first item and reports a duplicate through its
            ' return value, so two rows with FileID 7 give one entry under "7".
            colNew.Add(objNext, objNext.PrimaryKeyValue.ToString())
        Next

        ' Save the collection
        mcollItems = colNew

        ' Return
        Return colNew
    End Function

    ''' <summary>
    ''' Drops only the cache. LookupTable stays, so the next GetCollection rebuilds without a query.
    ''' </summary>
    Public Overridable Function InvalidateCollection() As Boolean
        ' Invalidate the collection
        mcollItems = Nothing
    End Function


    ''' <summary>
    ''' Returns Nothing when no rows are loaded or no FileName matches, ignoring case. A match comes
    ''' from the cached collection when possible, so callers share that instance. Otherwise a new
    ''' object is built from the row and is not added to the cache.
    ''' </summary>
    Public Overridable Function FindByFileName(ByVal strFileName As String, _
            Optional ByRef strError As String = "") As ProjectDbVsdFile
        Dim drResult As System.Data.DataRow
        Dim objResult As ProjectDbVsdFile
        If LookupTable Is Nothing Then Return Nothing
        drResult = LookupTable.FindRowCaseInsensitive("FileName", strFileName, strError)
        If drResult Is Nothing Then Return Nothing

        ' If the collection is loaded then see if we already have this object
        If Not mcollItems Is Nothing Then
            ' The key text must match what GetCollection used, which is
            ' PrimaryKeyValue.ToString(). The string overload of Item returns Nothing for a
            ' missing key, and the code then falls back to building from the row.
            objResult = mcollItems.Item(Aldenor.Data.SwDataRow.GetStringValue(drResult, "FileID", "", ""))
            If Not objResult Is Nothing Then Return objResult
        End If

        ' Load the object from the database
        Return ProjectDbVsdFileGeneratedBase.LoadFromDatabase(drResult)

    End Function

End Class
#End If
