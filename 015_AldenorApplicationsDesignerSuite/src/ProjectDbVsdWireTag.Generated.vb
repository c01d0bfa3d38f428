Imports Aldenor.Data
Imports Aldenor.Types

''' <summary>
''' Holds one VsdWireTag row. Nothing here writes changes back; InsertIntoDatabase always adds a new
''' row.
''' </summary>
Public Class ProjectDbVsdWireTagGeneratedBase
    Private mvarVsdWireTagID As Integer
    Private mvarVsdFileID As Integer
    Private mvarVisioPageID As Integer
    Private mvarVisioShapeID As Integer
    Private mvarVsdPartID As Integer
    Private mvarWireTag As String
    Private mvarPartNumber As String
    Private mvarQuantity As Double
    Private mvarWireColor As String
    Private mvarWireType As String
    Private mvarController As String
    Private mvarPoint As String
    Private mvarSystem As String
    Private mvarVsdSystemID As Integer

    Private mvarDataRow As DataRow


    ' The primary key value for the object
    Public Overridable Property PrimaryKeyValue() As Integer
        Get
            ' Same field as VsdWireTagID. GetCollection keys each item by this value as text.
            Return Me.VsdWireTagID
        End Get
        Set(ByVal Value As Integer)
            Me.VsdWireTagID = Value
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


    ' VsdWireTagID database field (Autonumber, Scope: Auto, Key: PrimaryKey, Index: PrimaryKey)
    Public Overridable Property VsdWireTagID() As Integer
        Get
            Return mvarVsdWireTagID
        End Get
        Set(ByVal Value As Integer)
            mvarVsdWireTagID = Value
        End Set
    End Property

    ' VsdFileID database field (Number, Scope: 5-VsdImport, ForeignKey: yes, Index: VsdFileID_VisioPageID, VsdFileID)
    Public Overridable Property VsdFileID() As Integer
        Get
            Return mvarVsdFileID
        End Get
        Set(ByVal Value As Integer)
            mvarVsdFileID = Value
        End Set
    End Property

    ' VisioPageID database field (Number, Scope: 5-VsdImport, ForeignKey: yes, Index: VsdFileID_VisioPageID)
    Public Overridable Property VisioPageID() As Integer
        Get
            Return mvarVisioPageID
        End Get
        Set(ByVal Value As Integer)
            mvarVisioPageID = Value
        End Set
    End Property

    ' VisioShapeID database field (Number, Scope: 5-VsdImport)
    Public Overridable Property VisioShapeID() As Integer
        Get
            Return mvarVisioShapeID
        End Get
        Set(ByVal Value As Integer)
            mvarVisioShapeID = Value
        End Set
    End Property

    ' VsdPartID database field (Number, Scope: 3-VsdImportSummary, ForeignKey: yes)
    Public Overridable Property VsdPartID() As Integer
        Get
            Return mvarVsdPartID
        End Get
        Set(ByVal Value As Integer)
            mvarVsdPartID = Value
        End Set
    End Property

    ' WireTag database field (Text, Scope: 3-VsdImportSummary)
    Public Overridable Property WireTag() As String
        Get
            Return mvarWireTag
        End Get
        Set(ByVal Value As String)
            mvarWireTag = Value
        End Set
    End Property

    ' PartNumber database field (Text, Scope: 3-VsdImportSummary)
    Public Overridable Property PartNumber() As String
        Get
            Return mvarPartNumber
        End Get
        Set(ByVal Value As String)
            mvarPartNumber = Value
        End Set
    End Property

    ' Quantity database field (Text, Scope: 3-VsdImportSummary)
    Public Overridable Property Quantity() As Double
        Get
            Return mvarQuantity
        End Get
        Set(ByVal Value As Double)
            mvarQuantity = Value
        End Set
    End Property

    ' WireColor database field (Text, Scope: 3-VsdImportSummary)
    Public Overridable Property WireColor() As String
        Get
            Return mvarWireColor
        End Get
        Set(ByVal Value As String)
            mvarWireColor = Value
        End Set
    End Property

    ' WireType database field (Text, Scope: 3-VsdImportSummary)
    Public Overridable Property WireType() As String
        Get
            Return mvarWireType
        End Get
        Set(ByVal Value As String)
            mvarWireType = Value
        End Set
    End Property

    ' Controller database field (Text, Scope: 3-VsdImportSummary)
    Public Overridable Property Controller() As String
        Get
            Return mvarController
        End Get
        Set(ByVal Value As String)
            mvarController = Value
        End Set
    End Property

    ' Point database field (Text)
    Public Overridable Property Point() As String
        Get
            Return mvarPoint
        End Get
        Set(ByVal Value As String)
            mvarPoint = Value
        End Set
    End Property

    ' System database field (Text, Scope: 3-VsdImportSummary)
    Public Overridable Property System() As String
        Get
            Return mvarSystem
        End Get
        Set(ByVal Value As String)
            mvarSystem = Value
        End Set
    End Property

    ' VsdSystemID database field (Number, Scope: 4-Automation, ForeignKey: yes, Index: VsdSys_Imp)
    Public Overridable Property VsdSystemID() As Integer
        Get
            Return mvarVsdSystemID
        End Get
        Set(ByVal Value As Integer)
            mvarVsdSystemID = Value
        End Set
    End Property

    ' Static method to load a new object from the database given a reference row
    Public Shared Function LoadFromDatabase(ByVal dr As DataRow) As ProjectDbVsdWireTag
        ' Builds the derived ProjectDbVsdWireTag, so members added to that class exist on every
        ' loaded object.
        Dim objNewObject As New ProjectDbVsdWireTag

        ' Integer and text columns pass 0 and an empty string to SwDataRow as fallback values.
        objNewObject.VsdWireTagID = SwDataRow.GetIntegerValue(dr, "VsdWireTagID", 0, 0)
        objNewObject.VsdFileID = SwDataRow.GetIntegerValue(dr, "VsdFileID", 0, 0)
        objNewObject.VisioPageID = SwDataRow.GetIntegerValue(dr, "VisioPageID", 0, 0)
        objNewObject.VisioShapeID = SwDataRow.GetIntegerValue(dr, "VisioShapeID", 0, 0)
        objNewObject.VsdPartID = SwDataRow.GetIntegerValue(dr, "VsdPartID", 0, 0)
        objNewObject.WireTag = SwDataRow.GetStringValue(dr, "WireTag", "", "")
        objNewObject.PartNumber = SwDataRow.GetStringValue(dr, "PartNumber", "", "")
        ' Quantity is read as a Double through GetDoubleValue, with 0 as the fallback.
        objNewObject.Quantity = SwDataRow.GetDoubleValue(dr, "Quantity", 0, 0)
        objNewObject.WireColor = SwDataRow.GetStringValue(dr, "WireColor", "", "")
        objNewObject.WireType = SwDataRow.GetStringValue(dr, "WireType", "", "")
        objNewObject.Controller = SwDataRow.GetStringValue(dr, "Controller", "", "")
        objNewObject.Point = SwDataRow.GetStringValue(dr, "Point", "", "")
        objNewObject.System = SwDataRow.GetStringValue(dr, "System", "", "")
        objNewObject.VsdSystemID = SwDataRow.GetIntegerValue(dr, "VsdSystemID", 0, 0)

        ' Kept so callers can reach the source row. InsertIntoDatabase does not set it.
        objNewObject.DataRow = dr

        Return objNewObject

    End Function

    ' Inserts an VsdWireTag record into the database
    Public Function InsertIntoDatabase(ByVal swCmd As SwDbCommand, ByVal strTableName As String) As String

        ' Returns an empty string on success, otherwise the error text from the command.
        ' strTableName goes into the SQL text as given, so it must be a plain table name.
        Dim strError As String = String.Empty
        Dim intKey As Integer
        Dim strSql As String

        ' VsdWireTagID is explicitly converted to an Integer value

        strSql = "INSERT INTO " & strTableName & " (" & _
                 "[VsdFileID], " & _
                 "[VisioPageID], " & _
                 "[VisioShapeID], " & _
                 "[VsdPartID], " & _
                 "[WireTag], " & _
                 "[PartNumber], " & _
                 "[Quantity], " & _
                 "[WireColor], " & _
                 "[WireType], " & _
                 "[Controller], " & _
                 "[Point], " & _
                 "[System], " & _
                 "[VsdSystemID]" & _
                 ") VALUES (" & _
                 SwString.StrSqlParam(Me.VsdFileID, False) & _
                 SwString.StrSqlParam(Me.VisioPageID, False) & _
                 SwString.StrSqlParam(Me.VisioShapeID, False) & _
                 SwString.StrSqlParam(Me.VsdPartID, False) & _
                 SwString.StrSqlParam(Me.WireTag, 30, False) & _
                 SwString.StrSqlParam(Me.PartNumber, 40, False) & _
                 SwString.StrSqlParam(Me.Quantity, False) & _
                 SwString.StrSqlParam(Me.WireColor, 30, False) & _
                 SwString.StrSqlParam(Me.WireType, 30, False) & _
                 SwString.StrSqlParam(Me.Controller, 30, False) & _
                 SwString.StrSqlParam(Me.Point, 10, False) & _
                 SwString.StrSqlParam(Me.System, 30, False) & _
                 SwString.StrSqlParam(Me.VsdSystemID, True) & _
                 ")"

        ' The column list leaves out VsdWireTagID so the database assigns the autonumber, which is
        ' read back below.
        swCmd.ExecuteNonQuery(strSql, strError)

        ' Return if error occured
        If strError <> "" Then Return strError

        ' Use the identity query to determine VsdWireTagID
        strSql = "SELECT @@IDENTITY AS MaxID"
        ' Takes the autonumber generated by this connection's last insert as this object's key.
        intKey = swCmd.ExecuteScalar(strSql, strError)

        ' Only a positive result is assigned, so a 0 from the query leaves VsdWireTagID unchanged.
        ' Any error text from the query is still returned.
        If intKey > 0 Then VsdWireTagID = intKey

        ' Return the result
        Return strError

    End Function


End Class
