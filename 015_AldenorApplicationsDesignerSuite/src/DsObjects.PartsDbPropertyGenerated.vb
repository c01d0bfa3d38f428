' Maps rows of a property table to PartsDbProperty objects, holds them in a collection keyed by
' PropertyID text, and loads, caches and searches them through a table object. LoadFromDatabase
' fills a SwLookupTable from a query, and GetCollection builds and caches one object per row.
' FindByPropertyID and FindByPropertyFullName search the lookup table first. When the collection
' has been built they return its cached object; otherwise they return a new object made from the
' row. InsertIntoDatabase writes one object as a new row and copies the generated key into
' PropertyID.
Option Explicit On 

Imports Aldenor.Data
Imports Aldenor.Types

'##############################################################################
'# PartsDbProperty
'##############################################################################
Public Class PartsDbPropertyGeneratedBase


    '##############################################################################
    '# Private Variables
    '##############################################################################
    Private mvarPropertyID As Integer
    Private mvarClassID As Integer
    Private mvarPropertyFullName As String
    Private mvarPosition As Integer
    ''' <summary>
    ''' Holds the row the object was read from. It is Nothing for objects created in code, and
    ''' InsertIntoDatabase leaves it unset.
    ''' </summary>
    Private mvarDataRow As DataRow


    '##############################################################################
    '# Get and set the primary key value
    '##############################################################################
    Public overridable Property PrimaryKeyValue() As Integer
           Get
                ' Reads through PropertyID, so the collection key and the lookups below follow any
                ' override of that property.
                Return Me.PropertyID
           End Get
           Set(ByVal intValue As Integer)
                Me.PropertyID = intValue
           End Set
    End Property

    '##############################################################################
    '# Get and set the datarow
    '##############################################################################
    Public overridable Property DataRow() As DataRow
           Get
                Return mvarDataRow
           End Get
           Set(ByVal drValue As DataRow)
                mvarDataRow = drValue
           End Set
    End Property

    Overridable Public Property PropertyID() As Integer
        Get
            PropertyID = mvarPropertyID
        End Get
        Set(ByVal Value As Integer)
            mvarPropertyID = Value
        End Set
    End Property

    Overridable Public Property ClassID() As Integer
        Get
            ClassID = mvarClassID
        End Get
        Set(ByVal Value As Integer)
            mvarClassID = Value
        End Set
    End Property

    Overridable Public Property PropertyFullName() As String
        Get
            PropertyFullName = mvarPropertyFullName
        End Get
        Set(ByVal Value As String)
            mvarPropertyFullName = Value
        End Set
    End Property

    Overridable Public Property Position() As Integer
        Get
            Position = mvarPosition
        End Get
        Set(ByVal Value As Integer)
            mvarPosition = Value
        End Set
    End Property


    '##############################################################################
    '# Load this object from the database
    '##############################################################################
    Shared Function LoadFromDatabase(ByVal dr As DataRow) As PartsDbProperty
        Dim obj As PartsDbProperty

        ' Creating the derived PartsDbProperty runs its constructor, so every loaded object starts
        ' with an empty PropertyValues collection.
        obj = New PartsDbProperty

        ' Only four columns are read, each by the name given here.
        obj.PropertyID = SwDataRow.GetIntegerValue(dr, "PropertyID", 0, 0)
        obj.ClassID = SwDataRow.GetIntegerValue(dr, "ClassID", 0, 0)
        obj.PropertyFullName = SwDataRow.GetStringValue(dr, "PropertyFullName", "", "")
        obj.Position = SwDataRow.GetIntegerValue(dr, "Position", 0, 0)
        ' Keeps the same DataRow object, not a copy, so edits made through it reach the DataTable
        ' the row belongs to.
        obj.DataRow = dr

        Return obj

    End Function

    '##############################################################################
    '# Insert this object into the database, and set PropertyID
    '##############################################################################
    Function InsertIntoDatabase(ByVal swCmd As SwDbCommand, ByVal strTableName As String) As String
        ' The INSERT lists ClassID, PropertyFullName and Position in that order, matching the
        ' three values. PropertyID is omitted and comes back from the identity query. Only
        ' Position, the last value, is passed True as StrSqlParam's second argument.
        Dim strCmd As String
        ' Empty on success; otherwise it holds the message from the insert or the identity query,
        ' returned as is. The connection behind swCmd is neither opened nor closed here.
        Dim strError As String

        'Init
        strError = String.Empty

        'Create sql
        strCmd = "INSERT INTO " & strTableName & _
                 " ([ClassID], [PropertyFullName], [Position]) VALUES (" & _
                 SwString.StrSqlParam(ClassID, False) & _
                 SwString.StrSqlParam(PropertyFullName, False) & _
                 SwString.StrSqlParam(Position, True) & _
                 ")"

        'Execute insert
        swCmd.ExecuteNonQuery(strCmd, strError)
        ' A failed insert skips the identity query, leaving PropertyID unchanged.
        If strError <> "" Then Return strError

        'Get new pk
        strCmd = "SELECT @@IDENTITY"
        ' Reads back the identity value last assigned on this connection, so rows inserted
        ' by other connections do not affect it.
        Dim intPk As Integer = CType(swCmd.ExecuteScalar(strCmd, strError), Integer)
        ' A Nothing result converts to 0, so PropertyID is kept; a returned 57 sets PropertyID to
        ' 57.
        If intPk > 0 Then Me.PropertyID = intPk

        'Return
        Return strError

    End Function

End Class


'##############################################################################
'# PartsDbPropertyCollection
'##############################################################################
Public Class PartsDbPropertyCollectionGeneratedBase
    Implements System.Collections.IEnumerable

    '##############################################################################
    '# Private Variables
    '##############################################################################
    Private mcoll As Collection


    '##############################################################################
    '# Constructor
    '##############################################################################
    Public Sub New()
        ' Backed by a Visual Basic Collection, which has 1-based positions, case-insensitive
        ' string keys and an exception on a duplicate key.
        mcoll = New Collection()
    End Sub


    '##############################################################################
    '# Count
    '##############################################################################
    Public ReadOnly Property Count() As Integer
        Get
            Return Me.mcoll.Count()
        End Get
    End Property


    '##############################################################################
    '# Add an item, letting mcoll assign a key
    '##############################################################################
    Public Function Add(ByVal objItem As PartsDbProperty) As String
        ' Returns an empty string on success and a message otherwise. A null item is not
        ' added.
        Dim strError As String = String.Empty
        If objItem Is Nothing Then Return "Item cannot be null"
        Try
            ' Items added without a key are reachable only by position and enumeration, so
            ' FindByPropertyId cannot see them.
            Call Me.mcoll.Add(objItem)
        Catch e As Exception
            strError = e.Message
        End Try
        Return strError
    End Function

    '##############################################################################
    '# Add an item, using the specified key
    '##############################################################################
    Public Function Add(ByVal objItem As PartsDbProperty, ByVal strKey As String) As String
        Dim strError As String = String.Empty
        If objItem Is Nothing Then Return "Item cannot be null"
        Try
            ' Two items with the same key text cannot coexist; the second Add returns the
            ' exception message and leaves the first in place.
            Call Me.mcoll.Add(objItem, strKey)
        Catch e As Exception
            strError = e.Message
        End Try
        Return strError
    End Function

    '##############################################################################
    '# Remove the specified item from the collection
    '##############################################################################
    Function Remove(ByVal objItem As PartsDbProperty) As Boolean
        Dim intPos As Integer

        For intPos = 1 To mcoll.Count()
            ' Compares by reference, so only this exact instance is removed, and only once, since
            ' the method returns after the first match.
            If CType(mcoll.Item(intPos), PartsDbProperty) Is objItem Then
                mcoll.Remove(intPos)
                Return True
            End If
        Next intPos

        ' Also the result when objItem is Nothing, since Add never stores Nothing.
        Return False

    End Function

    '##############################################################################
    '# Remove the item with the specified key from the collection
    '##############################################################################
    Function Remove(ByVal strKey As String) As Boolean
        Try
            ' A key that is not present makes Collection.Remove throw, and that is reported here
            ' as False.
            Call Me.mcoll.Remove(strKey)
            Return True
        Catch e As Exception
            Return False
        End Try
    End Function

    '##############################################################################
    '# Get item by position
    '##############################################################################
    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As PartsDbProperty
        Get
            ' Valid positions run from 1 to Count; zero, negatives and larger values return
            ' Nothing.
            If intIndex <= 0 Or intIndex > mcoll.Count Then Return Nothing
            Return CType(mcoll.Item(intIndex), PartsDbProperty)
        End Get
    End Property

    '##############################################################################
    '# Get the item with the specified key
    '##############################################################################
    Default Public ReadOnly Property Item(ByVal strKey As String) As PartsDbProperty
        Get
            Try
                ' Because the argument is a String, the Collection treats it as a key, so
                ' Item("3") returns the property with PropertyID 3, not the third item.
                Return CType(mcoll.Item(strKey), PartsDbProperty)
            Catch e As Exception
                ' Missing keys and failed casts both give Nothing.
                Return Nothing
            End Try
        End Get
    End Property

    '##############################################################################
    '# GetEnumerator enables use of "For Each" syntax
    '##############################################################################
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mcoll.GetEnumerator()
    End Function

End Class


'##############################################################################
'# PartsDbPropertyTable
'##############################################################################
Public Class PartsDbPropertyTableGeneratedBase


    '##############################################################################
    '# Private Variables
    '##############################################################################
    Private mvarDbConnection As SwDbConnection
    ''' <summary>
    ''' Holds the rows from the last successful load; both Find methods search them.
    ''' </summary>
    Private mltLookupTable As SwLookupTable
    ''' <summary>
    ''' Holds the cached GetCollection result. The Find methods reuse its instances when it is set.
    ''' </summary>
    Private mcollItems As PartsDbPropertyCollection


    '##############################################################################
    '# Get and set the db connection
    '##############################################################################
    Overridable Public Property DbConnection() As SwDbConnection
        Get
            Return mvarDbConnection
        End Get

        Set(ByVal theValue As SwDbConnection)
            ' Changing the connection leaves the loaded rows and the cache in place.
            mvarDbConnection = theValue
        End Set
    End Property

    '##############################################################################
    '# Get and set the lookup table
    '##############################################################################
    Overridable Public Property LookupTable() As SwLookupTable
        Get
            Return mltLookupTable
        End Get

        Set(ByVal value As SwLookupTable)
            mltLookupTable = value
            ' Setting any value, including Nothing, discards the cached collection.
            mcollItems = Nothing
        End Set
    End Property


    '##############################################################################
    '# Constructor accepting a db connection
    '##############################################################################
    Public Sub New(ByVal swDbConn As SwDbConnection)
        Me.DbConnection = swDbConn
    End Sub
    Public Sub New(ByVal strDbFileName As String)
        Me.New(New SwDbConnection(strDbFileName))
    End Sub


    '##############################################################################
    '# Open a db connection
    '##############################################################################
    Overridable Function DbOpen(ByRef boolWasAlreadyOpen As Boolean, ByRef strError As String) As SwDbCommand

        ' Without a connection, the method returns Nothing with an error text, and the caller has
        ' nothing to close.
        If mvarDbConnection Is Nothing Then
            strError = "Connection not specified"
            boolWasAlreadyOpen = False
            Return Nothing
        Else
            boolWasAlreadyOpen = False
            ' The function name carries Open's result when no error is reported.
            DbOpen = Me.DbConnection.Open(boolWasAlreadyOpen, strError)
            If strError <> "" Then Return Nothing
        End If

    End Function

    '##############################################################################
    '# Close the db if necessary
    '##############################################################################
    Overridable Sub DbClose(ByVal boolWasAlreadyOpen As Boolean)
        ' Expects the flag produced by the matching DbOpen.
        mvarDbConnection.Close(boolWasAlreadyOpen)
    End Sub


    '##############################################################################
    '##############################################################################
    '## LoadFromDatabase
    '##############################################################################
    '##############################################################################


    '##############################################################################
    '# Private variables
    '##############################################################################
    Private mintLoadFromDatabaseFlags As LoadFromDatabaseFlags


    '##############################################################################
    '# Flags
    '##############################################################################
    Public Enum LoadFromDatabaseFlags
        None = 0
        PreloadAllObjects = &H1
        LoadAndPoolObjectOnDemand = &H2
    End Enum


    '##############################################################################
    '# Repeat previous load
    '############################################################################## 
    Overridable Function LoadFromDatabase() As String
        ' Reloads with the last successful query and its flags, which refreshes LookupTable and
        ' clears the cache.
        Return LoadFromDatabase("", mintLoadFromDatabaseFlags)
    End Function


    '##############################################################################
    '# Load from database
    '############################################################################## 
    Overridable Function LoadFromDatabase(ByVal strCmd As String, Optional ByVal intFlags As LoadFromDatabaseFlags = LoadFromDatabaseFlags.None) As String

        Dim boolWasAlreadyOpen As Boolean
        ' A per-instance static that starts empty and is updated only after a query succeeds. If
        ' strCmd is empty before any success, the empty text itself is passed to ExecuteDataTable.
        Static strDefaultLoadFromDatabaseCmd As String = String.Empty
        Dim dtLookupTable As DataTable
        Dim strError As String
        Dim cmd As SwDbCommand

        'Open db
        strError = String.Empty
        cmd = Me.DbOpen(boolWasAlreadyOpen, strError)
        ' This path has no DbClose, since no command was obtained.
        If cmd Is Nothing Then Return "Unable to open database: " & strError

        'If strCmd was not specified then use default
        If strCmd = "" Then strCmd = strDefaultLoadFromDatabaseCmd

        'Load data
        dtLookupTable = cmd.ExecuteDataTable(strCmd, "Items", strError)
        ' A failed query keeps the earlier rows, saved query and flags, so existing lookups keep
        ' using the old data.
        If strError <> "" Then
            strError = "Unable to load items from database: " & strError
        Else
            ' Going through the LookupTable setter clears the cached collection.
            Me.LookupTable = New SwLookupTable(dtLookupTable)
            strDefaultLoadFromDatabaseCmd = strCmd
            Me.mintLoadFromDatabaseFlags = intFlags
            strError = ""
        End If

        'Close db
        Call Me.DbClose(boolWasAlreadyOpen)

        'Return
        Return strError

    End Function


    '##############################################################################
    '##############################################################################
    '## GetPartsDbPropertyCollection
    '##############################################################################
    '##############################################################################


    Overridable Function GetCollection(ByVal boolForceReload As Boolean) As PartsDbPropertyCollection

        'If already loaded and no reload is forced then use mcollItems loaded by LoadFromDatabase(...)
        If Not boolForceReload AndAlso Not mcollItems Is Nothing Then Return mcollItems

        'Load from the datatable specified by LoadFromDatabase
        GetCollection = New PartsDbPropertyCollection()
        ' Requires a prior successful load, because with LookupTable still Nothing this loop
        ' throws. Each row becomes a new object keyed by its PropertyID text.
        For Each dr As DataRow In Me.LookupTable.DataTable.Rows
            Dim obj As PartsDbProperty = PartsDbProperty.LoadFromDatabase(dr)
            ' The string returned by Add is ignored, so a second row with an existing PropertyID
            ' is left out of the collection.
            GetCollection.Add(obj, obj.PrimaryKeyValue.ToString)
        Next dr

        ' Later calls return this same instance until LookupTable changes,
        ' InvalidateCollection runs or a reload is forced.
        mcollItems = GetCollection

    End Function


    ''' <summary>
    ''' Clears only the cache. The next GetCollection rebuilds from the current LookupTable without
    ''' a database query.
    ''' </summary>
    Overridable Function InvalidateCollection() As Boolean

        mcollItems = Nothing

    End Function


    ''' <summary>
    ''' Returns Nothing when no rows are loaded or no row has this PropertyID; strError is handed to
    ''' FindRow.
    ''' </summary>
    Overridable Function FindByPropertyID(ByVal intPropertyID As Integer, Optional ByRef strError As String = "") As PartsDbProperty

        'Find in lookup table
        If Me.LookupTable Is Nothing Then Return Nothing
        Dim dr As DataRow = Me.LookupTable.FindRow("PropertyID", intPropertyID, strError)
        If dr Is Nothing Then Return Nothing

        'Try to get from mcollItems
        If Not mcollItems Is Nothing Then
            ' Prefers the cached instance, so callers share the object GetCollection handed out;
            ' PropertyID 7 is looked up under key "7".
            FindByPropertyID = mcollItems(CStr(SwDataRow.GetIntegerValue(dr, "PropertyID", 0, 0)))
            If Not FindByPropertyID Is Nothing Then Return FindByPropertyID
        End If

        'Load from record
        FindByPropertyID = PartsDbProperty.LoadFromDatabase(dr)
        ' Without a cache, or without a cached match, this is a new object on every call, and it
        ' is not added to any collection.
        Return FindByPropertyID

    End Function


    ''' <summary>
    ''' Returns Nothing when no rows are loaded or no row matches. The row is searched with the
    ''' lookup table's FindRowCaseInsensitive on the PropertyFullName column.
    ''' </summary>
    Overridable Function FindByPropertyFullName(ByVal strPropertyFullName As String, Optional ByRef strError As String = "") As PartsDbProperty

        'Find in lookup table
        If Me.LookupTable Is Nothing Then Return Nothing
        Dim dr As DataRow = Me.LookupTable.FindRowCaseInsensitive("PropertyFullName", strPropertyFullName, strError)
        If dr Is Nothing Then Return Nothing

        'Try to get from mcollItems
        If Not mcollItems Is Nothing Then
            ' Reads the row's PropertyID as a string to form the cache key. If no cached item has
            ' that key, the code falls through to building a new object.
            FindByPropertyFullName = mcollItems(SwDataRow.GetStringValue(dr, "PropertyID", "", ""))
            If Not FindByPropertyFullName Is Nothing Then Return FindByPropertyFullName
        End If

        'Load from record
        FindByPropertyFullName = PartsDbProperty.LoadFromDatabase(dr)
        ' The fallback matches FindByPropertyID: each call returns a new, uncached object built
        ' from the row.
        Return FindByPropertyFullName

    End Function


End Class
