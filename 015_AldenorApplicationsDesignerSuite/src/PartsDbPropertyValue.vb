' Maps rows of a property-value table to objects and back. The row class copies a DataRow's
' columns into typed fields and can write itself out with a built INSERT statement, then read back
' the new autonumber key. The table class opens its connection, runs a query into a DataTable
' wrapped in a lookup table, and on demand builds a collection keyed by each row's primary key
' text, caching that collection until it is invalidated. LoadFromDatabase must succeed before
' GetCollection, which reads LookupTable's DataTable. Option Strict Off lets the Object results of
' Collection.Item be returned as PartsDbPropertyValue without a cast.
Option Strict Off
Option Explicit On

#Region "Auto-generated base class"

#End Region

''' <summary>
''' Holds one row's values in plain fields. Only LoadFromDatabase and InsertIntoDatabase touch the
''' database.
''' </summary>
Public Class PartsDbPropertyValueGeneratedBase
    Private mvarPVID As Integer
    Private mvarPropertyID As Integer
    Private mvarPropertyValueInteger As Integer
    Private mvarPropertyDisplayText As String
    Private mvarPropertyDisplayOrder As Integer
    Private mvarMasterValueInteger As Integer
    Private mvarMasterValueString As String

    ''' <summary>
    ''' Set by LoadFromDatabase to the row the values were read from. It stays Nothing for items
    ''' built in code.
    ''' </summary>
    Private mvarDataRow As System.Data.DataRow

    ''' <summary>
    ''' Reads and writes through the Overridable PVID property, so a subclass override of PVID also
    ''' changes the primary key.
    ''' </summary>
    Public Overridable Property PrimaryKeyValue() As Integer
        Get
            PrimaryKeyValue = PVID
        End Get
        Set(ByVal Value As Integer)
            PVID = Value
        End Set
    End Property

    Public Overridable Property DataRow() As System.Data.DataRow
        Get
            DataRow = mvarDataRow
        End Get
        Set(ByVal Value As System.Data.DataRow)
            mvarDataRow = Value
        End Set
    End Property

    Public Overridable Property PVID() As Integer
        Get
            PVID = mvarPVID
        End Get
        Set(ByVal Value As Integer)
            mvarPVID = Value
        End Set
    End Property

    Public Overridable Property PropertyID() As Integer
        Get
            PropertyID = mvarPropertyID
        End Get
        Set(ByVal Value As Integer)
            mvarPropertyID = Value
        End Set
    End Property

    Public Overridable Property PropertyValueInteger() As Integer
        Get
            PropertyValueInteger = mvarPropertyValueInteger
        End Get
        Set(ByVal Value As Integer)
            mvarPropertyValueInteger = Value
        End Set
    End Property

    Public Overridable Property PropertyDisplayText() As String
        Get
            PropertyDisplayText = mvarPropertyDisplayText
        End Get
        Set(ByVal Value As String)
            mvarPropertyDisplayText = Value
        End Set
    End Property

    Public Overridable Property PropertyDisplayOrder() As Integer
        Get
            PropertyDisplayOrder = mvarPropertyDisplayOrder
        End Get
        Set(ByVal Value As Integer)
            mvarPropertyDisplayOrder = Value
        End Set
    End Property

    Public Overridable Property MasterValueInteger() As Integer
        Get
            MasterValueInteger = mvarMasterValueInteger
        End Get
        Set(ByVal Value As Integer)
            mvarMasterValueInteger = Value
        End Set
    End Property

    Public Overridable Property MasterValueString() As String
        Get
            MasterValueString = mvarMasterValueString
        End Get
        Set(ByVal Value As String)
            mvarMasterValueString = Value
        End Set
    End Property


    ''' <summary>
    ''' Creates the derived PartsDbPropertyValue type and reads each column through the SwDataRow
    ''' helpers, passing 0 or an empty string as both extra arguments.
    ''' </summary>
    Public Shared Function LoadFromDatabase(ByVal dr As System.Data.DataRow) As PartsDbPropertyValue
        Dim item As New PartsDbPropertyValue
        item.PVID = Aldenor.Data.SwDataRow.GetIntegerValue(dr, "PVID", 0, 0)
        item.PropertyID = Aldenor.Data.SwDataRow.GetIntegerValue(dr, "PropertyID", 0, 0)
        item.PropertyValueInteger = Aldenor.Data.SwDataRow.GetIntegerValue(dr, "PropertyValueInteger", 0, 0)
        item.PropertyDisplayText = Aldenor.Data.SwDataRow.GetStringValue(dr, "PropertyDisplayText", "", "")
        item.PropertyDisplayOrder = Aldenor.Data.SwDataRow.GetIntegerValue(dr, "PropertyDisplayOrder", 0, 0)
        item.MasterValueInteger = Aldenor.Data.SwDataRow.GetIntegerValue(dr, "MasterValueInteger", 0, 0)
        item.MasterValueString = Aldenor.Data.SwDataRow.GetStringValue(dr, "MasterValueString", "", "")
        ' Keeps the source row so callers can still reach columns that are not mapped to fields.
        item.DataRow = dr
        Return item
    End Function

    ''' <summary>
    ''' PVID is left out of the column list, so the database assigns the key. Returns an empty
    ''' string on success, otherwise the error text from whichever command failed.
    ''' </summary>
    Public Function InsertIntoDatabase(ByVal swCmd As Aldenor.Data.SwDbCommand, ByVal strTableName As String) As String
        Dim strError As String = String.Empty, strCmd As String, i As Integer

        ' The values are joined with no commas of their own, so any separators come from
        ' StrSqlParam. Only the final value's call gets True.
        strCmd = "INSERT INTO " & strTableName & " (" & _
            "[PropertyID], " & _
            "[PropertyValueInteger], " & _
            "[PropertyDisplayText], " & _
            "[PropertyDisplayOrder], " & _
            "[MasterValueInteger], " & _
            "[MasterValueString]" & _
            ") VALUES (" & _
            Aldenor.Types.SwString.StrSqlParam(Me.PropertyID, False) & _
            Aldenor.Types.SwString.StrSqlParam(Me.PropertyValueInteger, False) & _
            Aldenor.Types.SwString.StrSqlParam(Me.PropertyDisplayText, False) & _
            Aldenor.Types.SwString.StrSqlParam(Me.PropertyDisplayOrder, False) & _
            Aldenor.Types.SwString.StrSqlParam(Me.MasterValueInteger, False) & _
            Aldenor.Types.SwString.StrSqlParam(Me.MasterValueString, True) & _
            ")"

        ' If the insert reports an error, the identity query is skipped and PVID keeps its old
        ' value.
        Call swCmd.ExecuteNonQuery(strCmd, strError)
        If strError <> "" Then
            Return strError
        End If

        ' The autonumber of this connection's last insert is taken as the new row's key; PVID
        ' changes only when that value is positive.
        strCmd = "SELECT @@IDENTITY AS MaxID"
        i = swCmd.ExecuteScalar(strCmd, strError)
        If i > 0 Then
            Me.PVID = i
        End If
        ' An error from the identity query is returned even though the insert already ran.
        Return strError
    End Function

End Class

''' <summary>
''' Wraps a one-based Visual Basic Collection. Add and Item report problems through return values,
''' not exceptions.
''' </summary>
Public Class PartsDbPropertyValueCollectionGeneratedBase
    Implements System.Collections.IEnumerable

    Private mcoll As Microsoft.VisualBasic.Collection


    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = CType(mcoll, System.Collections.IEnumerable).GetEnumerator
    End Function

    Public Sub New()
        mcoll = New Collection
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Count = mcoll.Count()
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string when the item is stored, otherwise a message.
    ''' </summary>
    Public Function Add(ByVal objItem As PartsDbPropertyValue) As String
        Add = String.Empty
        If objItem Is Nothing Then
            Add = "Item cannot be null"
            Exit Function
        End If
        Try
            Call mcoll.Add(objItem)
        Catch ex As Exception
            Add = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' A key already in the collection makes Collection.Add throw, and that exception's message is
    ''' returned.
    ''' </summary>
    Public Function Add(ByVal objItem As PartsDbPropertyValue, ByVal strKey As String) As String
        Add = String.Empty
        If objItem Is Nothing Then
            Add = "Item cannot be null"
            Exit Function
        End If
        Try
            Call mcoll.Add(objItem, strKey)
        Catch ex As Exception
            Add = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Matches by reference, not by value, and removes only the first match. The function has no
    ''' return when nothing matches, so it gives False.
    ''' </summary>
    Public Function Remove(ByVal objItem As PartsDbPropertyValue) As Boolean
        Dim i As Integer
        For i = 1 To mcoll.Count()
            If mcoll.Item(i) Is objItem Then
                Call mcoll.Remove(i)
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' A key that is not present makes Collection.Remove throw, which is reported as False.
    ''' </summary>
    Public Function Remove(ByVal strKey As String) As Boolean
        Try
            Call mcoll.Remove(strKey)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The index is one-based. With Count 3, index 0 or 4 returns Nothing instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As PartsDbPropertyValue
        Get
            If intIndex <= 0 Or intIndex > mcoll.Count() Then
                Return Nothing
            End If
            Return mcoll.Item(intIndex)
        End Get
    End Property

    ''' <summary>
    ''' A missing key, or a stored value of another type, gives Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal strKey As String) As PartsDbPropertyValue
        Get
            Try
                Return CType(mcoll.Item(strKey), PartsDbPropertyValue)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

End Class

''' <summary>
''' Owns the connection, the lookup table of the last query result, and the cached item collection
''' built from it.
''' </summary>
Public Class PartsDbPropertyValueTableGeneratedBase
    Private mvarDbConnection As Aldenor.Data.SwDbConnection
    Private mltLookupTable As Aldenor.Data.SwLookupTable
    Private mcollItems As PartsDbPropertyValueCollection

    ''' <summary>
    ''' Stored only after a successful load and reused by the parameterless LoadFromDatabase.
    ''' Nothing here reads its value otherwise.
    ''' </summary>
    Private mintLoadFromDatabaseFlags As LoadFromDatabaseFlags

    Public Enum LoadFromDatabaseFlags
        None = 0
        PreloadAllObjects = 1
        LoadAndPoolObjectOnDemand = 2
    End Enum

    Public Overridable Property DbConnection() As Aldenor.Data.SwDbConnection
        Get
            DbConnection = mvarDbConnection
        End Get
        Set(ByVal Value As Aldenor.Data.SwDbConnection)
            mvarDbConnection = Value
        End Set
    End Property

    Public Overridable Property LookupTable() As Aldenor.Data.SwLookupTable
        Get
            LookupTable = mltLookupTable
        End Get
        Set(ByVal Value As Aldenor.Data.SwLookupTable)
            mltLookupTable = Value
            ' Drops the cached collection so the next GetCollection rebuilds it from the new
            ' table.
            mcollItems = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing, with strError set, when no connection is assigned or Open fails. The flag
    ''' filled by Open is meant to be handed unchanged to DbClose.
    ''' </summary>
    Public Overridable Overloads Function DbOpen(ByRef boolWasAlreadyOpen As Boolean, ByRef strError As String) As Aldenor.Data.SwDbCommand
        Dim DbCmd As Aldenor.Data.SwDbCommand
        If mvarDbConnection Is Nothing Then
            strError = "Connection not specified"
            boolWasAlreadyOpen = False
            Return Nothing
        End If

        boolWasAlreadyOpen = False
        DbCmd = DbConnection.Open(boolWasAlreadyOpen, strError)
        If strError <> "" Then
            Return Nothing
        End If
        Return DbCmd
    End Function

    Public Sub New(ByVal swDbConn As Aldenor.Data.SwDbConnection)
        DbConnection = swDbConn
    End Sub

    Public Sub New(ByVal strDbFileName As String)
        Me.New(New Aldenor.Data.SwDbConnection(strDbFileName))
    End Sub

    ''' <summary>
    ''' Passes the flag from DbOpen back to the connection. It throws if no connection is assigned.
    ''' </summary>
    Public Overridable Sub DbClose(ByVal boolWasAlreadyOpen As Boolean)
        mvarDbConnection.Close(boolWasAlreadyOpen)
    End Sub

    ''' <summary>
    ''' Repeats the last command that succeeded, using the flags stored with it.
    ''' </summary>
    Public Overridable Overloads Function LoadFromDatabase() As String
        LoadFromDatabase = LoadFromDatabase("", mintLoadFromDatabaseFlags)
    End Function

    Public Overridable Overloads Function LoadFromDatabase(ByVal strCmd As String, Optional ByVal intFlags As LoadFromDatabaseFlags = LoadFromDatabaseFlags.None) As String
        Dim DbCmd As Aldenor.Data.SwDbCommand
        Dim strError As String, boolWasAlreadyOpen As Boolean, dt As System.Data.DataTable

        ' A Static local lives per instance between calls. It changes only on success, so a failed
        ' query does not replace it.
        Static mstrLastCmd As String = String.Empty

        strError = String.Empty
        DbCmd = DbOpen(boolWasAlreadyOpen, strError)
        If DbCmd Is Nothing Then
            LoadFromDatabase = "Unable to open database: " & strError
            Exit Function
        End If

        ' An empty strCmd reruns the remembered query. On the first call nothing is remembered, so
        ' the empty text itself is executed.
        If strCmd = "" Then strCmd = mstrLastCmd
        dt = DbCmd.ExecuteDataTable(strCmd, "Items", strError)
        If strError <> "" Then
            LoadFromDatabase = "Unable to load items from database: " & strError
        Else
            ' Assigning through the property also clears the cached collection.
            LookupTable = New Aldenor.Data.SwLookupTable(dt)
            mstrLastCmd = strCmd
            mintLoadFromDatabaseFlags = intFlags
            LoadFromDatabase = ""
        End If

        ' Runs on both the success and failure paths once the connection has opened.
        DbClose(boolWasAlreadyOpen)
    End Function

    Public Overridable Overloads Function GetCollection(ByVal boolForceReload As Boolean) As PartsDbPropertyValueCollection
        ' The built collection is returned as is until InvalidateCollection runs, LookupTable is
        ' set, or boolForceReload is True.
        If Not boolForceReload AndAlso Not mcollItems Is Nothing Then
            Return mcollItems
        End If

        Dim coll As New PartsDbPropertyValueCollection, dr As System.Data.DataRow, obj As PartsDbPropertyValue
        ' Throws if LookupTable has not been set by a load or by the caller.
        For Each dr In LookupTable.DataTable.Rows
            obj = PartsDbPropertyValue.LoadFromDatabase(dr)

            ' Rows are keyed by PVID text, and Add's error result is ignored. So if two rows both
            ' have PVID 0, the second hits a duplicate key and is left out.
            coll.Add(obj, obj.PrimaryKeyValue.ToString)
        Next
        mcollItems = coll
        Return coll
    End Function

    ''' <summary>
    ''' Has no return statement, so the result is always False. The next GetCollection rebuilds the
    ''' collection.
    ''' </summary>
    Public Overridable Overloads Function InvalidateCollection() As Boolean
        mcollItems = Nothing
    End Function
End Class


''' <summary>
''' Adds nothing to the base. LoadFromDatabase creates instances of this type.
''' </summary>
Public Class PartsDbPropertyValue
    Inherits PartsDbPropertyValueGeneratedBase
End Class

Public Class PartsDbPropertyValueCollection
    Inherits PartsDbPropertyValueCollectionGeneratedBase
End Class


''' <summary>
''' Only forwards both constructors to the base class.
''' </summary>
Public Class PartsDbPropertyValueTable
    Inherits PartsDbPropertyValueTableGeneratedBase

    Public Sub New(ByVal strDbFileName As String)
        MyBase.New(strDbFileName)
    End Sub

    Public Sub New(ByVal strDbConn As Aldenor.Data.SwDbConnection)
        MyBase.New(strDbConn)
    End Sub

End Class
