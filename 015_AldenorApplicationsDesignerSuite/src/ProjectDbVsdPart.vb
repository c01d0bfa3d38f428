' Wraps a VB Collection of ProjectDbVsdPart items with add, remove and lookup methods that report
' failure through return values instead of exceptions. A table class loads rows from the database
' into a lookup table and builds a keyed collection from them. LoadFromDatabase opens the
' connection with DbOpen and runs the query into a DataTable. It stores that table as LookupTable,
' which drops any cached collection, remembers the query and flags, and then calls DbClose with
' the flag that Open returned. GetCollection turns each row into an item keyed by its primary key
' and caches the result. LookupTable must be set, normally by a successful LoadFromDatabase,
' before GetCollection is called.
Option Strict Off
Option Explicit On

Public Class ProjectDbVsdPartCollectionGeneratedBase
    Implements System.Collections.IEnumerable

    ''' <summary>
    ''' The underlying Collection is 1-based, so every positional index in this class runs from 1 to
    ''' Count.
    ''' </summary>
    Private mcoll As Collection

#Region "  Class Construction/Destruction "
    '--------------------------------------------------------------------------------
    Public Sub New()
        mcoll = New Collection
    End Sub
    '--------------------------------------------------------------------------------
#End Region

#Region "  Collection Maintenance Methods  "
    '--------------------------------------------------------------------------------
    Public Overridable Function Add(ByVal objItem As ProjectDbVsdPart) As String

        ' Returns: error message if failed, or ""

        Add = String.Empty
        ' fail if objItem is Nothing
        If objItem Is Nothing Then
            ' A Nothing item is rejected with a message rather than an exception; callers test for
            ' an empty return string to detect success.
            Add = "Item cannot be null"
        Else
            Try ' in case of duplicates, etc.
                mcoll.Add(objItem)
            Catch ex As Exception
                ' Any exception from the underlying Collection is turned into its message, and the
                ' item is not added.
                Add = ex.Message
            End Try
        End If '    If objItem Is Nothing
    End Function
    '--------------------------------------------------------------------------------
    Public Overridable Function Add(ByVal objItem As ProjectDbVsdPart, _
                    ByVal strKey As String) As String
        ' to avoid confusion with the standard add routine which warns when
        ' adding an object reference already used, this adds a unique key to the object
        ' as it is added. Call like this:
        '       rcpt.Add(objItem, "the key")
        '   note: uses 2 ByVals, so enclose rcpt in ()

        ' Returns: error message if failed, or ""

        Add = String.Empty
        ' fail if objItem is Nothing
        If objItem Is Nothing Then
            Add = "Item cannot be null"
        Else
            Try ' in case of duplicates, etc.
                ' A key that is already present makes Collection.Add throw, so the duplicate is
                ' reported as a message and the first item keeps the key.
                mcoll.Add(objItem, strKey)
            Catch ex As Exception
                Add = ex.Message
            End Try
        End If '    If objItem Is Nothing
    End Function
    '--------------------------------------------------------------------------------
    Public Overridable Function Remove(ByVal objItem As ProjectDbVsdPart) As Boolean
        Dim lngIndex As Integer

        ' Remove objItem from the collection 
        For lngIndex = 1 To mcoll.Count
            ' The comparison uses Is, so only the same object reference matches, and only its
            ' first occurrence is removed.
            If CType(mcoll.Item(lngIndex), ProjectDbVsdPart) Is objItem Then
                ' found it - remove it and quit
                mcoll.Remove(lngIndex)
                ' Returning at once also stops the loop from reading past a Count that has just
                ' shrunk.
                Return True
            End If
        Next lngIndex

        ' not in collection
        Remove = False
    End Function
    '--------------------------------------------------------------------------------
    Public Overridable Function Remove(ByVal strKey As String) As Boolean
        ' An unknown key makes Collection.Remove throw, which is reported as False.
        Try
            ' remove the item
            mcoll.Remove(strKey)
            Return True
        Catch ex As Exception
            Remove = False
        End Try
    End Function
    '--------------------------------------------------------------------------------
#End Region

#Region "  Collection Property Methods  "
    '--------------------------------------------------------------------------------
    Public Overridable ReadOnly Property Count() As Integer
        Get
            ' Returns: the number of items in the collection
            Count = mcoll.Count
        End Get
    End Property
    '--------------------------------------------------------------------------------
    Default Public Overridable ReadOnly Property Item(ByVal intIndex As Integer) As ProjectDbVsdPart
        Get
            ' Returns: the object at the given index, or Nothing on bad index
            If (intIndex <= 0) Or (intIndex > mcoll.Count) Then
                ' With 3 items, indexes 1 to 3 return items, while 0 or 4 returns Nothing instead
                ' of throwing.
                Item = Nothing
            Else
                Item = CType(mcoll.Item(intIndex), ProjectDbVsdPart)
            End If
        End Get
    End Property
    '--------------------------------------------------------------------------------
    Default Public Overridable ReadOnly Property Item(ByVal strKey As String) _
        As ProjectDbVsdPart
        Get
            ' An Integer argument selects the positional overload and a String the keyed one, so
            ' Item(5) is the fifth item while Item("5") is the item stored under key "5".
            Try
                Return CType(mcoll.Item(strKey), ProjectDbVsdPart)
            Catch ex As Exception
                ' A missing key yields Nothing rather than an exception.
                Return Nothing
            End Try
        End Get
    End Property
    '--------------------------------------------------------------------------------
#End Region

#Region " IEnumerable implementation "

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Enumeration goes straight to the Collection, so items come back in the order they were
        ' added.
        Return mcoll.GetEnumerator()
    End Function

#End Region


End Class

Public Class ProjectDbVsdPartTableGeneratedBase

    Private mvarDbConnection As Aldenor.Data.SwDbConnection
    Private mltLookupTable As Aldenor.Data.SwLookupTable
    ''' <summary>
    ''' Cached result of GetCollection; it is cleared whenever LookupTable is assigned or
    ''' InvalidateCollection is called.
    ''' </summary>
    Private mcollItems As ProjectDbVsdPartCollection
    Private mintLoadFromDatabaseFlags As LoadFromDatabaseFlags
    ''' <summary>
    ''' The query from the last successful load, reused when LoadFromDatabase gets an empty command.
    ''' </summary>
    Private mstrLastCmd As String


#Region "  Enums  "
    '--------------------------------------------------------------------------------
#End Region


#Region "  Class Construction/Destruction and Properties "
    '--------------------------------------------------------------------------------
    Public Overridable Property DbConnection() As Aldenor.Data.SwDbConnection
        Get
            Return mvarDbConnection
        End Get
        Set(ByVal value As Aldenor.Data.SwDbConnection)
            mvarDbConnection = value
        End Set
    End Property
    '--------------------------------------------------------------------------------
    Public Overridable Property LookupTable() As Aldenor.Data.SwLookupTable
        Get
            Return mltLookupTable
        End Get
        Set(ByVal value As Aldenor.Data.SwLookupTable)
            mltLookupTable = value
            ' Replacing the table discards the cached collection, so the next GetCollection
            ' rebuilds it from the new rows.
            mcollItems = Nothing
        End Set
    End Property
    '--------------------------------------------------------------------------------
    Public Sub New(ByVal swDbConn As Aldenor.Data.SwDbConnection)
        MyBase.New()
        DbConnection = swDbConn
    End Sub
    '--------------------------------------------------------------------------------
    Public Sub New(ByVal strDbFileName As String)
        ' Builds a connection from the file name and passes it to the other constructor.
        Me.New(New Aldenor.Data.SwDbConnection(strDbFileName))
    End Sub
    '--------------------------------------------------------------------------------
#End Region

#Region "  Methods  "
    '--------------------------------------------------------------------------------
    Public Overridable Function DbOpen(ByRef boolWasAlreadyOpen As Boolean, _
            ByRef strError As String) As Aldenor.Data.SwDbCommand

        ' Returns: the command object, or Nothing if cannot open database
        Dim objCmd As Aldenor.Data.SwDbCommand
        
        ' open the connection
        If mvarDbConnection Is Nothing Then
            strError = "Connection not specified"
            boolWasAlreadyOpen = False
            Return Nothing
        End If
            
        boolWasAlreadyOpen = False
        ' Open reports through ByRef whether the connection was already open; that flag is later
        ' handed to DbClose.
        objCmd = DbConnection.Open(boolWasAlreadyOpen, strError)
        ' Failure is detected by a non-empty error string, not by the command being Nothing.
        If strError <> "" Then Return Nothing

        ' return the dbcmd object
        Return objCmd

    End Function
    '--------------------------------------------------------------------------------
    Public Overridable Sub DbClose(ByVal boolWasAlreadyOpen As Boolean)
        ' There is no Nothing check here, so this is only called after DbOpen has succeeded.
        mvarDbConnection.Close(boolWasAlreadyOpen)
    End Sub
    '--------------------------------------------------------------------------------
    Public Enum LoadFromDatabaseFlags
        None = 0
        PreloadAllObjects = 1
        LoadAndPoolObjectOnDemand = 2
    End Enum

    Public Overridable Function LoadFromDatabase() As String
        ' Repeats the last successful query with the flags stored from that load.
        Return LoadFromDatabase("", mintLoadFromDatabaseFlags)
    End Function
    '--------------------------------------------------------------------------------
    Public Overridable Function LoadFromDatabase(ByVal strCmd As String, _
            Optional ByVal intFlags As LoadFromDatabaseFlags = LoadFromDatabaseFlags.None) As String
        Dim blnAlreadyOpened As Boolean, objCmd As Aldenor.Data.SwDbCommand
        Dim strErr As String, dtItems As DataTable
        
        strErr = String.Empty
        objCmd = DbOpen(blnAlreadyOpened, strErr)
        ' The database was not opened, so no DbClose is needed on this early return.
        If objCmd Is Nothing Then
            ' error opening database
            Return "Unable to open database: " & strErr
        End If
        
        ' if no command specified, use default
        If strCmd = "" Then
            ' An empty command falls back to the query from the last successful load.
            strCmd = mstrLastCmd
        End If
        
        ' get the items in a data table
        dtItems = objCmd.ExecuteDataTable(strCmd, "Items", strErr)
            
        ' On failure, LookupTable, the stored query and the stored flags keep their earlier
        ' values.
        If strErr <> "" Then
            ' error loading items
            LoadFromDatabase = "Unable to load items from database: " & strErr
        Else
            
            ' save the datatable, etc.
            LookupTable = New Aldenor.Data.SwLookupTable(dtItems)
            ' The query and flags are stored only after a successful load, so a failed command is
            ' never replayed.
            mstrLastCmd = strCmd
            mintLoadFromDatabaseFlags = intFlags

            ' An empty string signals success; the DbClose after this If runs on both branches, so
            ' the connection is closed even when the query fails.
            LoadFromDatabase = ""
            
        End If
        
        ' close database
        DbClose(blnAlreadyOpened)
        
    End Function
    '--------------------------------------------------------------------------------
    Public Overridable Function GetCollection(ByVal boolForceReload As Boolean) _
            As ProjectDbVsdPartCollection
                
        Dim objItems As ProjectDbVsdPartCollection
                
        ' if we already loaded, and not forced to reload, then just return
        If Not mcollItems Is Nothing AndAlso Not boolForceReload Then
            ' Returns the cached collection unchanged unless a reload is forced.
            Return mcollItems
        End If

        objItems = New ProjectDbVsdPartCollection()
        Dim objRow As DataRow, objItem As ProjectDbVsdPart, intKey As Integer

        ' Each row of the current lookup table becomes one item.
        For Each objRow In LookupTable.DataTable.Rows
            objItem = ProjectDbVsdPartGeneratedBase.LoadFromDatabase(objRow)
            intKey = objItem.PrimaryKeyValue()
            ' Items are keyed by their primary key as a string, for example 42 becomes "42". A
            ' repeated key makes Add return a message that is ignored here, so the first row with
            ' that key is kept.
            objItems.Add(objItem, intKey.ToString())
        Next

        '---save the collection
        mcollItems = objItems

        ' return the collection
        Return objItems

    End Function
    '--------------------------------------------------------------------------------
    Public Overridable Function InvalidateCollection() As Boolean
        ' Clearing the cache makes the next GetCollection rebuild the collection from LookupTable.
        mcollItems = Nothing
    End Function
    '--------------------------------------------------------------------------------
#End Region

End Class
