' Loads page rows from a database connection into a lookup table and builds a keyed page
' collection from those rows on request. LoadFromDatabase opens the connection, runs a query,
' replaces LookupTable and then closes again; GetCollection turns each row into a page object and
' caches the result. Replacing LookupTable, including through a successful load, drops the cached
' collection, and InvalidateCollection drops it on demand. The last successful query and its flags
' are remembered so that the parameterless load can repeat them.
Imports sw = Aldenor

Public Class ProjectDbVsdPageTableGeneratedBase

#Region " General "

    Public Overridable Property DbConnection As sw.Data.SwDbConnection
        Get
            Return mvarDbConnection
        End Get
        Set(value As sw.Data.SwDbConnection)
            mvarDbConnection = value
        End Set
    End Property
    Private mvarDbConnection As sw.Data.SwDbConnection

    Public Overridable Property LookupTable As sw.Data.SwLookupTable
        Set(value As sw.Data.SwLookupTable)
            mltLookupTable = value
            ' Clearing the cache here keeps GetCollection from returning pages built from an older
            ' table.
            mcollItems = Nothing
        End Set
        Get
            Return mltLookupTable
        End Get
    End Property
    Private mltLookupTable As sw.Data.SwLookupTable

    Private mcollItems As ProjectDbVsdPageCollection
    Private mintLoadFromDatabaseFlags As LoadFromDatabaseFlags

#End Region

#Region " Constructors "

    Public Sub New(ByVal swDbConn As sw.Data.SwDbConnection)
        DbConnection = swDbConn
    End Sub

    Public Sub New(ByVal strDbFileName As String)
        Me.New(New sw.Data.SwDbConnection(strDbFileName))
    End Sub


#End Region

#Region " DbOpen "

    ''' <summary>
    ''' Returns Nothing with strError set when there is no connection or Open reports an error;
    ''' boolWasAlreadyOpen must be handed to DbClose once the work is done.
    ''' </summary>
    Public Overridable Function DbOpen(ByRef boolWasAlreadyOpen As Boolean, ByRef strError As String) As sw.Data.SwDbCommand
        If mvarDbConnection Is Nothing Then
            strError = "Connection not specified"
            boolWasAlreadyOpen = False
            Return Nothing
        End If
        boolWasAlreadyOpen = False
        Dim swCmd As sw.Data.SwDbCommand = DbConnection.Open(boolWasAlreadyOpen, strError)
        If strError <> "" Then Return Nothing
        Return swCmd
    End Function

    Public Overridable Sub DbClose(ByVal boolWasAlreadyOpen As Boolean)
        mvarDbConnection.Close(boolWasAlreadyOpen)
    End Sub

#End Region

#Region " Load "

    Public Overridable Function LoadFromDatabase() As String
        ' Repeats the last successful command with the flags stored alongside it; before any
        ' successful load, the command is empty and the flags are None.
        Return LoadFromDatabase("", mintLoadFromDatabaseFlags)
    End Function

    Public Overridable Function LoadFromDatabase(ByVal strCmd As String, Optional ByVal intFlags As LoadFromDatabaseFlags = 0) As String
        ' Because it is Static, this keeps its value between calls on the same instance; it is
        ' only written after a query succeeds.
        Static strCmdLoad As String = String.Empty

        Dim boolWasAlreadyOpen As Boolean
        Dim strError As String = String.Empty

        Dim swCmd As sw.Data.SwDbCommand = DbOpen(boolWasAlreadyOpen, strError)
        ' DbClose is not reached on this path, since nothing was opened.
        If swCmd Is Nothing Then Return "Unable to open database: " & strError

        If strCmd = "" Then strCmd = strCmdLoad
        Dim dt As System.Data.DataTable = swCmd.ExecuteDataTable(strCmd, "Items", strError)
        ' On failure, LookupTable, the stored command and the flags keep their previous values.
        If strError <> "" Then
            strError = "Unable to load items from database: " & strError
        Else
            LookupTable = New sw.Data.SwLookupTable(dt)
            strCmdLoad = strCmd
            mintLoadFromDatabaseFlags = intFlags
            strError = ""
        End If

        ' Runs after the query whether it succeeded or failed.
        DbClose(boolWasAlreadyOpen)
        Return strError
    End Function

#End Region

#Region " GetCollection "

    ''' <summary>
    ''' Returns the cached collection while one exists, unless boolForceReload is set. Items are keyed by the primary key as text.
    ''' A row whose key is already present is left out, because the error text from Add is not
    ''' checked.
    ''' </summary>
    Public Overridable Function GetCollection(ByVal boolForceReload As Boolean) As ProjectDbVsdPageCollection

        If Not boolForceReload AndAlso Not mcollItems Is Nothing Then Return mcollItems

        Dim coll As New ProjectDbVsdPageCollection

        For Each dr As DataRow In LookupTable.DataTable.Rows
            Dim objItem As ProjectDbVsdPage = ProjectDbVsdPage.LoadFromDatabase(dr)
            coll.Add(objItem, objItem.PrimaryKeyValue.ToString)
        Next

        mcollItems = coll
        Return coll
    End Function

    Public Overridable Function InvalidateCollection() As Boolean
        mcollItems = Nothing
    End Function
#End Region

#Region "LoadFromDatabaseFlags"
    Public Enum LoadFromDatabaseFlags
        None = 0
        ''' <summary>
        ''' The values follow implicitly, so PreloadAllObjects is 1 and LoadAndPoolObjectOnDemand is
        ''' 2; here they are only stored and passed back by LoadFromDatabase.
        ''' </summary>
        PreloadAllObjects
        LoadAndPoolObjectOnDemand
    End Enum
#End Region
End Class
