' Maps one parts table row to a PartsDbPart object, keeps such objects in a keyed collection, and
' loads and caches them through a table object. PartsDbPartTableGeneratedBase.LoadFromDatabase
' runs a query over its connection and stores the resulting rows in a SwLookupTable. GetCollection
' then turns each row into a PartsDbPart through the shared LoadFromDatabase and files it under
' its PartUID text. Setting LookupTable drops the cached collection, so the next GetCollection
' after a new load rebuilds from the new rows. InsertIntoDatabase goes the other way: it writes
' one object as a new row and copies the generated key back into PartUID.
Option Explicit On 

Imports Aldenor.Data
Imports Aldenor.Types

'##############################################################################
'# PartsDbPart
'##############################################################################
Public Class PartsDbPartGeneratedBase


    '##############################################################################
    '# Private Variables
    '##############################################################################
    Private mvarPartUID As Integer
    Private mvarDatabaseName As String
    Private mvarMfgID As String
    Private mvarMfgName As String
    Private mvarMfgPartNumber As String
    Private mvarMfgListPrice As Double
    Private mvarDescription As String
    Private mvarDescriptionShort As String
    Private mvarPDF As String
    Private mvarPdfSubmittal As String
    Private mvarPdfInstall As String
    Private mvarPdfOther As String
    Private mvarVendorID As String
    Private mvarVendorName As String
    Private mvarVendorPartNumber As String
    Private mvarVendorMultiplier As Double
    Private mvarIsTopPart As Boolean
    Private mvarIsTestedPart As Boolean
    Private mvarAccessoryClass As String
    ''' <summary>
    ''' Holds the row the shared LoadFromDatabase read the object from. It stays Nothing for objects
    ''' built in code, and InsertIntoDatabase does not set it.
    ''' </summary>
    Private mvarDataRow As DataRow


    '##############################################################################
    '# Get and set the primary key value
    '##############################################################################
    Public overridable Property PrimaryKeyValue() As Integer
           Get
                ' Goes through the overridable PartUID property rather than the field, so an
                ' override of PartUID also changes the key GetCollection files each object under.
                Return Me.PartUID
           End Get
           Set(ByVal intValue As Integer)
                Me.PartUID = intValue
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

    Overridable Public Property PartUID() As Integer
        Get
            PartUID = mvarPartUID
        End Get
        Set(ByVal Value As Integer)
            mvarPartUID = Value
        End Set
    End Property

    Overridable Public Property DatabaseName() As String
        Get
            DatabaseName = mvarDatabaseName
        End Get
        Set(ByVal Value As String)
            mvarDatabaseName = Value
        End Set
    End Property

    Overridable Public Property MfgID() As String
        Get
            MfgID = mvarMfgID
        End Get
        Set(ByVal Value As String)
            mvarMfgID = Value
        End Set
    End Property

    Overridable Public Property MfgName() As String
        Get
            MfgName = mvarMfgName
        End Get
        Set(ByVal Value As String)
            mvarMfgName = Value
        End Set
    End Property

    Overridable Public Property MfgPartNumber() As String
        Get
            MfgPartNumber = mvarMfgPartNumber
        End Get
        Set(ByVal Value As String)
            mvarMfgPartNumber = Value
        End Set
    End Property

    Overridable Public Property MfgListPrice() As Double
        Get
            MfgListPrice = mvarMfgListPrice
        End Get
        Set(ByVal Value As Double)
            mvarMfgListPrice = Value
        End Set
    End Property

    Overridable Public Property Description() As String
        Get
            Description = mvarDescription
        End Get
        Set(ByVal Value As String)
            mvarDescription = Value
        End Set
    End Property

    Overridable Public Property DescriptionShort() As String
        Get
            DescriptionShort = mvarDescriptionShort
        End Get
        Set(ByVal Value As String)
            mvarDescriptionShort = Value
        End Set
    End Property

    Overridable Public Property PDF() As String
        Get
            PDF = mvarPDF
        End Get
        Set(ByVal Value As String)
            mvarPDF = Value
        End Set
    End Property

    Overridable Public Property PdfSubmittal() As String
        Get
            PdfSubmittal = mvarPdfSubmittal
        End Get
        Set(ByVal Value As String)
            mvarPdfSubmittal = Value
        End Set
    End Property

    Overridable Public Property PdfInstall() As String
        Get
            PdfInstall = mvarPdfInstall
        End Get
        Set(ByVal Value As String)
            mvarPdfInstall = Value
        End Set
    End Property

    Overridable Public Property PdfOther() As String
        Get
            PdfOther = mvarPdfOther
        End Get
        Set(ByVal Value As String)
            mvarPdfOther = Value
        End Set
    End Property

    Overridable Public Property VendorID() As String
        Get
            VendorID = mvarVendorID
        End Get
        Set(ByVal Value As String)
            mvarVendorID = Value
        End Set
    End Property

    Overridable Public Property VendorName() As String
        Get
            VendorName = mvarVendorName
        End Get
        Set(ByVal Value As String)
            mvarVendorName = Value
        End Set
    End Property

    Overridable Public Property VendorPartNumber() As String
        Get
            VendorPartNumber = mvarVendorPartNumber
        End Get
        Set(ByVal Value As String)
            mvarVendorPartNumber = Value
        End Set
    End Property

    Overridable Public Property VendorMultiplier() As Double
        Get
            VendorMultiplier = mvarVendorMultiplier
        End Get
        Set(ByVal Value As Double)
            mvarVendorMultiplier = Value
        End Set
    End Property

    Overridable Public Property IsTopPart() As Boolean
        Get
            IsTopPart = mvarIsTopPart
        End Get
        Set(ByVal Value As Boolean)
            mvarIsTopPart = Value
        End Set
    End Property

    Overridable Public Property IsTestedPart() As Boolean
        Get
            IsTestedPart = mvarIsTestedPart
        End Get
        Set(ByVal Value As Boolean)
            mvarIsTestedPart = Value
        End Set
    End Property

    Overridable Public Property AccessoryClass() As String
        Get
            AccessoryClass = mvarAccessoryClass
        End Get
        Set(ByVal Value As String)
            mvarAccessoryClass = Value
        End Set
    End Property


    '##############################################################################
    '# Load this object from the database
    '##############################################################################
    Shared Function LoadFromDatabase(ByVal dr As DataRow) As PartsDbPart
        Dim obj As PartsDbPart

        ' Creates the derived PartsDbPart rather than the base type, so loaded objects carry
        ' whatever the subclass adds.
        obj = New PartsDbPart

        ' Each column is looked up by the name given here, and the names match the property names
        ' one for one.
        obj.PartUID = SwDataRow.GetIntegerValue(dr, "PartUID", 0, 0)
        obj.DatabaseName = SwDataRow.GetStringValue(dr, "DatabaseName", "", "")
        obj.MfgID = SwDataRow.GetStringValue(dr, "MfgID", "", "")
        obj.MfgName = SwDataRow.GetStringValue(dr, "MfgName", "", "")
        obj.MfgPartNumber = SwDataRow.GetStringValue(dr, "MfgPartNumber", "", "")
        obj.MfgListPrice = SwDataRow.GetDoubleValue(dr, "MfgListPrice", 0, 0)
        obj.Description = SwDataRow.GetStringValue(dr, "Description", "", "")
        obj.DescriptionShort = SwDataRow.GetStringValue(dr, "DescriptionShort", "", "")
        obj.PDF = SwDataRow.GetStringValue(dr, "PDF", "", "")
        obj.PdfSubmittal = SwDataRow.GetStringValue(dr, "PdfSubmittal", "", "")
        obj.PdfInstall = SwDataRow.GetStringValue(dr, "PdfInstall", "", "")
        obj.PdfOther = SwDataRow.GetStringValue(dr, "PdfOther", "", "")
        obj.VendorID = SwDataRow.GetStringValue(dr, "VendorID", "", "")
        obj.VendorName = SwDataRow.GetStringValue(dr, "VendorName", "", "")
        obj.VendorPartNumber = SwDataRow.GetStringValue(dr, "VendorPartNumber", "", "")
        obj.VendorMultiplier = SwDataRow.GetDoubleValue(dr, "VendorMultiplier", 0, 0)
        obj.IsTopPart = SwDataRow.GetBooleanValue(dr, "IsTopPart")
        obj.IsTestedPart = SwDataRow.GetBooleanValue(dr, "IsTestedPart")
        obj.AccessoryClass = SwDataRow.GetStringValue(dr, "AccessoryClass", "", "")
        ' Stores a reference to the same DataRow object, not a copy, so changes made through this
        ' property act on the caller's row; from GetCollection that is a row of the lookup table.
        obj.DataRow = dr

        Return obj

    End Function

    '##############################################################################
    '# Insert this object into the database, and set PartUID
    '##############################################################################
    Function InsertIntoDatabase(ByVal swCmd As SwDbCommand, ByVal strTableName As String) As String
        ' Builds one INSERT from the table name and eighteen listed columns. PartUID is not among
        ' them, so the database assigns the key. Each column must keep the same position as its
        ' StrSqlParam value. Only the last value, AccessoryClass, is passed True as the second
        ' argument, and the two Boolean flags take an extra third True.
        Dim strCmd As String
        ' Stays empty on success; otherwise it holds the text reported by ExecuteNonQuery or
        ' ExecuteScalar and becomes the return value. This method does no opening or closing of
        ' swCmd's connection itself.
        Dim strError As String

        'Init
        strError = String.Empty

        'Create sql
        strCmd = "INSERT INTO " & strTableName & _
                 " ([DatabaseName], [MfgID], [MfgName], [MfgPartNumber], [MfgListPrice], [Description], [DescriptionShort], [PDF], [PdfSubmittal], [PdfInstall], [PdfOther], [VendorID], [VendorName], [VendorPartNumber], [VendorMultiplier], [IsTopPart], [IsTestedPart], [AccessoryClass]) VALUES (" & _
                 SwString.StrSqlParam(DatabaseName, False) & _
                 SwString.StrSqlParam(MfgID, False) & _
                 SwString.StrSqlParam(MfgName, False) & _
                 SwString.StrSqlParam(MfgPartNumber, False) & _
                 SwString.StrSqlParam(MfgListPrice, False) & _
                 SwString.StrSqlParam(Description, False) & _
                 SwString.StrSqlParam(DescriptionShort, False) & _
                 SwString.StrSqlParam(PDF, False) & _
                 SwString.StrSqlParam(PdfSubmittal, False) & _
                 SwString.StrSqlParam(PdfInstall, False) & _
                 SwString.StrSqlParam(PdfOther, False) & _
                 SwString.StrSqlParam(VendorID, False) & _
                 SwString.StrSqlParam(VendorName, False) & _
                 SwString.StrSqlParam(VendorPartNumber, False) & _
                 SwString.StrSqlParam(VendorMultiplier, False) & _
                 SwString.StrSqlParam(IsTopPart, False, True) & _
                 SwString.StrSqlParam(IsTestedPart, False, True) & _
                 SwString.StrSqlParam(AccessoryClass, True) & _
                 ")"

        'Execute insert
        swCmd.ExecuteNonQuery(strCmd, strError)
        ' A failed insert returns at once, so the identity query never runs and PartUID keeps its
        ' previous value.
        If strError <> "" Then Return strError

        'Get new pk
        strCmd = "SELECT @@IDENTITY"
        ' The new key is read back as the identity value last assigned on this connection,
        ' so rows inserted by other connections do not affect it.
        Dim intPk As Integer = CType(swCmd.ExecuteScalar(strCmd, strError), Integer)
        ' If the scalar comes back Nothing, CType gives 0 and PartUID is left unchanged; only a
        ' positive result replaces it. For example, a returned 42 sets PartUID to 42, and the
        ' error text from ExecuteScalar is still returned below.
        If intPk > 0 Then Me.PartUID = intPk

        'Return
        Return strError

    End Function

End Class


'##############################################################################
'# PartsDbPartCollection
'##############################################################################
Public Class PartsDbPartCollectionGeneratedBase
    Implements System.Collections.IEnumerable

    '##############################################################################
    '# Private Variables
    '##############################################################################
    Private mcoll As Collection


    '##############################################################################
    '# Constructor
    '##############################################################################
    Public Sub New()
        ' mcoll is a Visual Basic Collection: positions start at 1, string keys are compared
        ' without regard to case, and adding a key that is already present throws, which the Add
        ' overloads turn into an error string.
        mcoll = New Collection()
    End Sub


    '##############################################################################
    '# Count
    '##############################################################################
    Overridable Public ReadOnly Property Count() As Integer
        Get
            Return Me.mcoll.Count()
        End Get
    End Property


    '##############################################################################
    '# Add an item, letting mcoll assign a key
    '##############################################################################
    Overridable Public Function Add(ByVal objItem As PartsDbPart) As String
        ' The result is an empty string on success and a message otherwise. A null item is
        ' not added.
        Dim strError As String = String.Empty
        If objItem Is Nothing Then Return "Item cannot be null"
        Try
            ' An item added without a key can be reached only by position or by enumeration;
            ' Item(String) and Remove(String) cannot find it.
            Call Me.mcoll.Add(objItem)
        Catch e As Exception
            ' Any exception from Collection.Add is reduced to its message instead of propagating
            ' to the caller.
            strError = e.Message
        End Try
        Return strError
    End Function

    '##############################################################################
    '# Add an item, using the specified key
    '##############################################################################
    Overridable Public Function Add(ByVal objItem As PartsDbPart, ByVal strKey As String) As String
        Dim strError As String = String.Empty
        If objItem Is Nothing Then Return "Item cannot be null"
        Try
            ' A duplicate key, compared case-insensitively, makes Collection.Add throw; its
            ' message is returned and the collection is left as it was. GetCollection passes
            ' PartUID text, so of two rows with the same PartUID only the first is kept.
            Call Me.mcoll.Add(objItem, strKey)
        Catch e As Exception
            strError = e.Message
        End Try
        Return strError
    End Function

    '##############################################################################
    '# Remove the specified item from the collection
    '##############################################################################
    Overridable Function Remove(ByVal objItem As PartsDbPart) As Boolean
        Dim intPos As Integer

        For intPos = 1 To mcoll.Count()
            ' Matches by reference with Is, so a different object with the same PartUID is not
            ' removed even if all its values are equal.
            If CType(mcoll.Item(intPos), PartsDbPart) Is objItem Then
                ' Returns right after the first removal, so the shift of later positions never
                ' disturbs the loop and at most one item is removed.
                mcoll.Remove(intPos)
                Return True
            End If
        Next intPos

        ' Also the result when objItem is Nothing or the collection is empty, since Add never
        ' stores Nothing.
        Return False

    End Function

    '##############################################################################
    '# Remove the item with the specified key from the collection
    '##############################################################################
    Overridable Function Remove(ByVal strKey As String) As Boolean
        Try
            ' Collection.Remove throws for a key that is not present; that case is reported as
            ' False instead.
            Call Me.mcoll.Remove(strKey)
            Return True
        Catch e As Exception
            Return False
        End Try
    End Function

    '##############################################################################
    '# Get item by position
    '##############################################################################
    Overridable Default ReadOnly Property Item(ByVal intIndex As Integer) As PartsDbPart
        Get
            ' Positions are 1-based like the Collection beneath them. Zero, negatives and values
            ' past Count return Nothing rather than throwing; with three items, Item(3) is the
            ' last and Item(4) is Nothing.
            If intIndex <= 0 Or intIndex > mcoll.Count Then Return Nothing
            Return CType(mcoll.Item(intIndex), PartsDbPart)
        End Get
    End Property

    '##############################################################################
    '# Get the item with the specified key
    '##############################################################################
    Overridable Default ReadOnly Property Item(ByVal strKey As String) As PartsDbPart
        Get
            Try
                ' Because the argument is a String, the Collection treats it as a key, never a
                ' position, so Item("2") returns the part whose PartUID is 2 rather than the
                ' second item.
                Return CType(mcoll.Item(strKey), PartsDbPart)
            Catch e As Exception
                ' A missing key and a failed cast both end up as Nothing, so the caller cannot
                ' tell them apart.
                Return Nothing
            End Try
        End Get
    End Property

    '##############################################################################
    '# GetEnumerator enables use of "For Each" syntax
    '##############################################################################
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Enumerates the stored items in position order.
        Return mcoll.GetEnumerator()
    End Function

End Class


'##############################################################################
'# PartsDbPartTable
'##############################################################################
Public Class PartsDbPartTableGeneratedBase


    '##############################################################################
    '# Private Variables
    '##############################################################################
    Private mvarDbConnection As SwDbConnection
    ''' <summary>
    ''' Holds the rows from the last successful LoadFromDatabase; it is Nothing until then.
    ''' </summary>
    Private mltLookupTable As SwLookupTable
    ''' <summary>
    ''' Holds the cached result of GetCollection. It is cleared whenever LookupTable is set or
    ''' InvalidateCollection runs.
    ''' </summary>
    Private mcollItems As PartsDbPartCollection


    '##############################################################################
    '# Get and set the db connection
    '##############################################################################
    Overridable Public Property DbConnection() As SwDbConnection
        Get
            Return mvarDbConnection
        End Get

        Set(ByVal theValue As SwDbConnection)
            ' Replacing the connection does not clear LookupTable or the cached collection; only
            ' later loads use the new connection.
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
            ' Any assignment, even of the same table or Nothing, drops the cached collection, so
            ' the next GetCollection rebuilds from the current rows.
            mcollItems = Nothing
        End Set
    End Property


    '##############################################################################
    '# Constructor accepting a db connection
    '##############################################################################
    Public Sub New(ByVal swDbConn As SwDbConnection)
        ' Only stores the connection; nothing is opened until DbOpen.
        Me.DbConnection = swDbConn
    End Sub
    Public Sub New(ByVal strDbFileName As String)
        ' Builds a new SwDbConnection from the file name and hands it to the other constructor.
        Me.New(New SwDbConnection(strDbFileName))
    End Sub


    '##############################################################################
    '# Open a db connection
    '##############################################################################
    Overridable Function DbOpen(ByRef boolWasAlreadyOpen As Boolean, ByRef strError As String) As SwDbCommand

        ' With no connection, both out values are set and Nothing is returned, so callers detect
        ' every failure by checking for Nothing.
        If mvarDbConnection Is Nothing Then
            strError = "Connection not specified"
            boolWasAlreadyOpen = False
            Return Nothing
        Else
            ' Reset to False before Open, which receives it by reference together with strError.
            boolWasAlreadyOpen = False
            DbOpen = Me.DbConnection.Open(boolWasAlreadyOpen, strError)
            ' Any error text makes the result Nothing even if Open produced a command; otherwise
            ' Open's result is returned through the function name.
            If strError <> "" Then Return Nothing
        End If

    End Function

    '##############################################################################
    '# Close the db if necessary
    '##############################################################################
    Overridable Sub DbClose(ByVal boolWasAlreadyOpen As Boolean)
        ' Expects the flag from the matching DbOpen call; LoadFromDatabase passes it through
        ' unchanged.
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
        ''' <summary>
        ''' The values are separate bits, so both can be set at once; PreloadAllObjects Or
        ''' LoadAndPoolObjectOnDemand is 3.
        ''' </summary>
        PreloadAllObjects = &H1
        LoadAndPoolObjectOnDemand = &H2
    End Enum


    '##############################################################################
    '# Repeat previous load
    '############################################################################## 
    Overridable Function LoadFromDatabase() As String
        ' Passes an empty command, which the other overload replaces with the last query that
        ' loaded successfully, and reuses the flags saved with it. For example, after
        ' LoadFromDatabase("SELECT * FROM Parts"), calling LoadFromDatabase() runs that SELECT
        ' again and refreshes the rows.
        Return LoadFromDatabase("", mintLoadFromDatabaseFlags)
    End Function


    '##############################################################################
    '# Load from database
    '############################################################################## 
    Overridable Function LoadFromDatabase(ByVal strCmd As String, Optional ByVal intFlags As LoadFromDatabaseFlags = LoadFromDatabaseFlags.None) As String

        Dim boolWasAlreadyOpen As Boolean
        ' Static, so the value lasts across calls on this instance. It changes only after a
        ' successful load, so a failing query never becomes the default.
        Static strDefaultLoadFromDatabaseCmd As String
        Dim dtLookupTable As DataTable
        Dim strError As String
        Dim cmd As SwDbCommand

        'Open db
        strError = String.Empty
        ' DbOpen reports whether the connection was already open, and that flag is handed to
        ' DbClose at the end.
        cmd = Me.DbOpen(boolWasAlreadyOpen, strError)
        ' Returns without calling DbClose, since no command was obtained.
        If cmd Is Nothing Then Return "Unable to open database: " & strError

        'If strCmd was not specified then use default
        If strCmd = "" Then strCmd = strDefaultLoadFromDatabaseCmd

        'Load data
        dtLookupTable = cmd.ExecuteDataTable(strCmd, "Items", strError)
        ' On failure, LookupTable, the saved query and the flags keep their earlier values, so an
        ' existing cached collection stays in place.
        If strError <> "" Then
            strError = "Unable to load items from database: " & strError
        Else
            ' Assigning through the property rather than the field is what clears the cached
            ' collection.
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
    '## GetPartsDbPartCollection
    '##############################################################################
    '##############################################################################


    Overridable Function GetCollection(ByVal boolForceReload As Boolean) As PartsDbPartCollection

        'If already loaded and no reload is forced then use mcollItems loaded by LoadFromDatabase(...)
        If Not boolForceReload AndAlso Not mcollItems Is Nothing Then Return mcollItems

        'Load from the datatable specified by LoadFromDatabase
        GetCollection = New PartsDbPartCollection()
        ' Needs a successful LoadFromDatabase first, because with LookupTable still Nothing
        ' this line throws. To rebuild the objects, pass boolForceReload True or call
        ' InvalidateCollection or LoadFromDatabase before this.
        For Each dr As DataRow In Me.LookupTable.DataTable.Rows
            ' A new object is built for every row, so a forced reload yields instances different
            ' from those in the earlier collection, even for unchanged rows.
            Dim obj As PartsDbPart = PartsDbPart.LoadFromDatabase(dr)
            ' Keyed by the PartUID text; a row with PartUID 12 is stored under "12". The string
            ' returned by Add is not checked, so a row whose key is already present is left out.
            GetCollection.Add(obj, obj.PrimaryKeyValue.ToString)
        Next dr

        ' The collection stays cached until LookupTable changes, InvalidateCollection is
        ' called or a reload is forced. Until then every call returns this same instance.
        mcollItems = GetCollection

    End Function


    ''' <summary>
    ''' Drops only the cached collection. LookupTable is kept, so the next GetCollection rebuilds
    ''' from the same rows without querying the database.
    ''' </summary>
    Overridable Function InvalidateCollection() As Boolean

        mcollItems = Nothing

    End Function


End Class
