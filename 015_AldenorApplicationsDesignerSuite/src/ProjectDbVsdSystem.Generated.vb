Imports Aldenor.Data
Imports Aldenor.Types

''' <summary>
''' Holds one VsdSystem row. Nothing here writes changes back; InsertIntoDatabase always adds a new
''' row.
''' </summary>
Public Class ProjectDbVsdSystemGeneratedBase
    Private mvarVsdSystemID As Integer
    Private mvarVsdFileID As Integer
    Private mvarVsdFileName As String
    Private mvarSystem As String
    Private mvarSubSystem As String
    Private mvarTypicalOf As Integer
    Private mvarVsdAreaID As Integer
    Private mvarAreaDisplayOrder As Integer
    Private mvarIsDsreSelected As Boolean
    Private mvarIsImpliedSystem As Boolean
    Private mvarFileName As String

    Private mvarDataRow As DataRow


    ' The primary key value for the object
    Public Overridable Property PrimaryKeyValue() As Integer
        Get
            ' Same field as VsdSystemID. GetCollection keys each item by this value as text.
            Return Me.VsdSystemID
        End Get
        Set(ByVal Value As Integer)
            Me.VsdSystemID = Value
        End Set
    End Property

    ' The originating data row (populated by a call to LoadFromDatabase())
    Public Overridable Property DataRow() As DataRow
        Get
            Return mvarDataRow
        End Get
        Set(ByVal Value As DataRow)
            mvarDataRow = Value
        End Set
    End Property


    ' VsdSystemID database field (Autonumber, Scope: Auto, Key: PrimaryKey, Index: PrimaryKey)
    Public Overridable Property VsdSystemID() As Integer
        Get
            Return mvarVsdSystemID
        End Get
        Set(ByVal Value As Integer)
            mvarVsdSystemID = Value
        End Set
    End Property

    ' VsdFileID database field (Number, Scope: 8-ProjectVisio, ForeignKey: yes, Index: VsdFileID)
    Public Overridable Property VsdFileID() As Integer
        Get
            Return mvarVsdFileID
        End Get
        Set(ByVal Value As Integer)
            mvarVsdFileID = Value
        End Set
    End Property

    ' VsdFileName database field (Text)
    Public Overridable Property VsdFileName() As String
        Get
            Return mvarVsdFileName
        End Get
        Set(ByVal Value As String)
            mvarVsdFileName = Value
        End Set
    End Property

    ' System database field (Text, Scope: 2-Automation)
    Public Overridable Property System() As String
        Get
            Return mvarSystem
        End Get
        Set(ByVal Value As String)
            mvarSystem = Value
        End Set
    End Property

    ' SubSystem database field (Text, Scope: 2-Automation)
    Public Overridable Property SubSystem() As String
        Get
            Return mvarSubSystem
        End Get
        Set(ByVal Value As String)
            mvarSubSystem = Value
        End Set
    End Property

    ' TypicalOf database field (Number)
    Public Overridable Property TypicalOf() As Integer
        Get
            Return mvarTypicalOf
        End Get
        Set(ByVal Value As Integer)
            mvarTypicalOf = Value
        End Set
    End Property

    ' VsdAreaID database field (Number, Scope: 2-Automation, ForeignKey: yes, Index: VsdAreaID)
    Public Overridable Property VsdAreaID() As Integer
        Get
            Return mvarVsdAreaID
        End Get
        Set(ByVal Value As Integer)
            mvarVsdAreaID = Value
        End Set
    End Property

    ' AreaDisplayOrder database field (Number, Scope: 2-Automation, Index: AreaDisplayOrder)
    Public Overridable Property AreaDisplayOrder() As Integer
        Get
            Return mvarAreaDisplayOrder
        End Get
        Set(ByVal Value As Integer)
            mvarAreaDisplayOrder = Value
        End Set
    End Property

    ' IsDsreSelected database field (Yes/No)
    Public Overridable Property IsDsreSelected() As Boolean
        Get
            Return mvarIsDsreSelected
        End Get
        Set(ByVal Value As Boolean)
            mvarIsDsreSelected = Value
        End Set
    End Property

    ' IsImpliedSystem database field (Yes/No)
    Public Overridable Property IsImpliedSystem() As Boolean
        Get
            Return mvarIsImpliedSystem
        End Get
        Set(ByVal Value As Boolean)
            mvarIsImpliedSystem = Value
        End Set
    End Property

    ' FileName database field (Text)
    Public Overridable Property FileName() As String
        Get
            Return mvarFileName
        End Get
        Set(ByVal Value As String)
            mvarFileName = Value
        End Set
    End Property

    ' Static method to load a new object from the database given a reference row
    Public Shared Function LoadFromDatabase(ByVal dr As DataRow) As ProjectDbVsdSystem
        ' Builds the derived ProjectDbVsdSystem, so WasFound and WasFoundAsImplied exist on every
        ' loaded object and start as False.
        Dim objNewObject As New ProjectDbVsdSystem

        ' Integer and text columns pass 0 and an empty string to SwDataRow as fallback values; the
        ' Boolean reads pass none.
        objNewObject.VsdSystemID = SwDataRow.GetIntegerValue(dr, "VsdSystemID", 0, 0)
        objNewObject.VsdFileID = SwDataRow.GetIntegerValue(dr, "VsdFileID", 0, 0)
        objNewObject.VsdFileName = SwDataRow.GetStringValue(dr, "VsdFileName", "", "")
        objNewObject.System = SwDataRow.GetStringValue(dr, "System", "", "")
        objNewObject.SubSystem = SwDataRow.GetStringValue(dr, "SubSystem", "", "")
        objNewObject.TypicalOf = SwDataRow.GetIntegerValue(dr, "TypicalOf", 0, 0)
        objNewObject.VsdAreaID = SwDataRow.GetIntegerValue(dr, "VsdAreaID", 0, 0)
        objNewObject.AreaDisplayOrder = SwDataRow.GetIntegerValue(dr, "AreaDisplayOrder", 0, 0)
        objNewObject.IsDsreSelected = SwDataRow.GetBooleanValue(dr, "IsDsreSelected")
        objNewObject.IsImpliedSystem = SwDataRow.GetBooleanValue(dr, "IsImpliedSystem")
        objNewObject.FileName = SwDataRow.GetStringValue(dr, "FileName", "", "")

        ' Kept so callers can reach the source row. InsertIntoDatabase does not set it.
        objNewObject.DataRow = dr

        Return objNewObject

    End Function

    ' Inserts an VsdSystem record into the database
    Public Function InsertIntoDatabase(ByVal swCmd As SwDbCommand, ByVal strTableName As String) As String

        ' Returns an empty string on success, otherwise the error text from the command.
        ' strTableName goes into the SQL text as given, so it must be a plain table name.
        Dim strError As String = String.Empty
        Dim intKey As Integer
        Dim strSql As String

        ' VsdSystemID is explicitly converted to an Integer value

        strSql = "INSERT INTO " & strTableName & " (" & _
                 "[VsdFileID], " & _
                 "[VsdFileName], " & _
                 "[System], " & _
                 "[SubSystem], " & _
                 "[TypicalOf], " & _
                 "[VsdAreaID], " & _
                 "[AreaDisplayOrder], " & _
                 "[IsDsreSelected], " & _
                 "[IsImpliedSystem]" & _
                 ") VALUES (" & _
                 SwString.StrSqlParam(Me.VsdFileID, False) & _
                 SwString.StrSqlParam(Me.VsdFileName, False) & _
                 SwString.StrSqlParam(Me.System, 30, False) & _
                 SwString.StrSqlParam(Me.SubSystem, 30, False) & _
                 SwString.StrSqlParam(Me.TypicalOf, False) & _
                 SwString.StrSqlParam(Me.VsdAreaID, False) & _
                 SwString.StrSqlParam(Me.AreaDisplayOrder, False) & _
                 SwString.StrSqlParam(Me.IsDsreSelected, False, True) & _
                 SwString.StrSqlParam(Me.IsImpliedSystem, False, True) & _
                 ")"

        ' The column list leaves out VsdSystemID so the database assigns the autonumber, which is
        ' read back below.
        swCmd.ExecuteNonQuery(strSql, strError)

        ' Return if error occured
        If strError <> "" Then Return strError

        ' Use the identity query to determine VsdSystemID
        strSql = "SELECT @@IDENTITY AS MaxID"
        ' Takes the autonumber generated by this connection's last insert as this object's key.
        intKey = swCmd.ExecuteScalar(strSql, strError)

        ' Only a positive result is assigned, so a 0 from the query leaves VsdSystemID unchanged.
        ' Any error text from the query is still returned.
        If intKey > 0 Then VsdSystemID = intKey

        ' Return the result
        Return strError

    End Function


End Class
