' Holds one file record as properties and converts it to and from the database. The Shared
' LoadFromDatabase builds a ProjectDbVsdFile from a DataRow and keeps that row. InsertIntoDatabase
' writes every field except FileID as an INSERT, then copies the database-assigned identity back
' into FileID. PrimaryKeyValue reads and writes FileID, and the table classes use it as the
' collection key.
#If DSVersion >= 70 Then
Public Class ProjectDbVsdFileGeneratedBase
    Private mvarFileID As Integer
    Private mvarFileName As String
    Private mvarDisplayOrder As Integer
    ''' <summary>
    ''' Scan timestamps are Dates, read with GetDateValue and written through the Date overload of
    ''' StrSqlParam.
    ''' </summary>
    Private mvarTSFileNameLastScanned As Date
    Private mvarTSPagesLastScanned As Date
    Private mvarTSShapesLastScanned As Date
    Private mvarIsSelected As Boolean
    Private mvarIsDsreSelected As Boolean
    Private mvarIsFileFound As Boolean
    ''' <summary>
    ''' The row the object was loaded from. It is Nothing for objects created in code, and
    ''' InsertIntoDatabase does not set it.
    ''' </summary>
    Private mvarDataRow As System.Data.DataRow

    ''' <summary>
    ''' An alias for FileID, so setting either one changes both. GetCollection keys items by its
    ''' text.
    ''' </summary>
    Public Overridable Property PrimaryKeyValue() As Integer
        Get
            Return FileID
        End Get
        Set(ByVal Value As Integer)
            FileID = Value
        End Set
    End Property

    Public Overridable Property DataRow() As System.Data.DataRow
        Get
            Return mvarDataRow
        End Get
        Set(ByVal Value As System.Data.DataRow)
            mvarDataRow = Value
        End Set
    End Property

    Public Overridable Property FileID() As Integer
        Get
            Return mvarFileID
        End Get
        Set(ByVal Value As Integer)
            mvarFileID = Value
        End Set
    End Property

    Public Overridable Property FileName() As String
        Get
            Return mvarFileName
        End Get
        Set(ByVal Value As String)
            mvarFileName = Value
        End Set
    End Property

    Public Overridable Property DisplayOrder() As Integer
        Get
            Return mvarDisplayOrder
        End Get
        Set(ByVal Value As Integer)
            mvarDisplayOrder = Value
        End Set
    End Property

    Public Overridable Property TSFileNameLastScanned() As Date
        Get
            Return mvarTSFileNameLastScanned
        End Get
        Set(ByVal Value As Date)
            mvarTSFileNameLastScanned = Value
        End Set
    End Property

    Public Overridable Property TSPagesLastScanned() As Date
        Get
            Return mvarTSPagesLastScanned
        End Get
        Set(ByVal Value As Date)
            mvarTSPagesLastScanned = Value
        End Set
    End Property

    Public Overridable Property TSShapesLastScanned() As Date
        Get
            Return mvarTSShapesLastScanned
        End Get
        Set(ByVal Value As Date)
            mvarTSShapesLastScanned = Value
        End Set
    End Property

    Public Overridable Property IsSelected() As Boolean
        Get
            Return mvarIsSelected
        End Get
        Set(ByVal Value As Boolean)
            mvarIsSelected = Value
        End Set
    End Property

    Public Overridable Property IsDsreSelected() As Boolean
        Get
            Return mvarIsDsreSelected
        End Get
        Set(ByVal Value As Boolean)
            mvarIsDsreSelected = Value
        End Set
    End Property

    Public Overridable Property IsFileFound() As Boolean
        Get
            Return mvarIsFileFound
        End Get
        Set(ByVal Value As Boolean)
            mvarIsFileFound = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the derived ProjectDbVsdFile rather than the base type, so callers get
    ''' FileAbsolutePath. Columns are read by name, so the query that filled the row must return
    ''' these column names.
    ''' </summary>
    Public Shared Function LoadFromDatabase(ByVal dr As System.Data.DataRow) As ProjectDbVsdFile
        Dim objNew As New ProjectDbVsdFile

        ' Integer and string reads pass 0 or an empty string as the helper's extra arguments. Date
        ' and boolean reads pass none.
        objNew.FileID = Aldenor.Data.SwDataRow.GetIntegerValue(dr, "FileID", 0, 0)
        objNew.FileName = Aldenor.Data.SwDataRow.GetStringValue(dr, "FileName", "", "")
        objNew.DisplayOrder = Aldenor.Data.SwDataRow.GetIntegerValue(dr, "DisplayOrder", 0, 0)
        objNew.TSFileNameLastScanned = Aldenor.Data.SwDataRow.GetDateValue(dr, "TSFileNameLastScanned")
        objNew.TSPagesLastScanned = Aldenor.Data.SwDataRow.GetDateValue(dr, "TSPagesLastScanned")
        objNew.TSShapesLastScanned = Aldenor.Data.SwDataRow.GetDateValue(dr, "TSShapesLastScanned")
        objNew.IsSelected = Aldenor.Data.SwDataRow.GetBooleanValue(dr, "IsSelected")
        objNew.IsDsreSelected = Aldenor.Data.SwDataRow.GetBooleanValue(dr, "IsDsreSelected")
        objNew.IsFileFound = Aldenor.Data.SwDataRow.GetBooleanValue(dr, "IsFileFound")

        ' Keeps the source row so it stays reachable through DataRow.
        objNew.DataRow = dr

        ' Return object
        Return objNew
    End Function

    ''' <summary>
    ''' Returns an empty string on success, or the error from the INSERT or from the identity query.
    ''' The table name is placed into the SQL text as given.
    ''' </summary>
    Public Function InsertIntoDatabase(ByVal swCmd As Aldenor.Data.SwDbCommand, _
            ByVal strTableName As String) As String
        Dim intID As Integer
        Dim strSql As String
        Dim strError As String = String.Empty

        ' FileID is left out so the database assigns it. The value calls must stay in the same
        ' order and count as the column list, eight of each.
        strSql = "INSERT INTO " & strTableName & " ([FileName], [DisplayOrder], [TSFileNameLastScanned], [TSPagesLastScanned], [TSShapesLastScanned], [IsSelected], [IsDsreSelected], [IsFileFound]) VALUES (" & _
            Aldenor.Types.SwString.StrSqlParam(FileName, False) & _
            Aldenor.Types.SwString.StrSqlParam(DisplayOrder, False) & _
            Aldenor.Types.SwString.StrSqlParam(TSFileNameLastScanned, True, False) & _
            Aldenor.Types.SwString.StrSqlParam(TSPagesLastScanned, True, False) & _
            Aldenor.Types.SwString.StrSqlParam(TSShapesLastScanned, True, False) & _
            Aldenor.Types.SwString.StrSqlParam(IsSelected, False, True) & _
            Aldenor.Types.SwString.StrSqlParam(IsDsreSelected, False, True) & _
            Aldenor.Types.SwString.StrSqlParam(IsFileFound, True, True) & _
            ")"

        ' If the INSERT fails, the method returns at once and FileID keeps its old value.
        swCmd.ExecuteNonQuery(strSql, strError)
        If strError <> "" Then
            Return strError
        End If

        ' Get the ID that was just assigned
        strSql = "SELECT @@IDENTITY AS MaxID"
        intID = swCmd.ExecuteScalar(strSql, strError)
        ' A result of 0 or less leaves FileID unchanged. Any error from the query is still
        ' returned below.
        If intID > 0 Then
            FileID = intID
        End If

        Return strError
    End Function
End Class
#End If
