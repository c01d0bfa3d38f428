' Holds one page record, with its title-block text, as properties and converts it to and from the
' database. The Shared LoadFromDatabase builds a ProjectDbVsdPage from a DataRow by reading each
' column by name and keeps that row. InsertIntoDatabase writes every field except PageID and
' FileName as an INSERT, then copies the database-assigned identity into PageID. PrimaryKeyValue
' reads and writes PageID. A caller must pass a command on an open connection, because this class
' never opens one.
#If DSVersion >= 70 Then
Public Class ProjectDbVsdPageGeneratedBase
    ''' <summary>
    ''' The key. It is filled from the row, or by InsertIntoDatabase from the identity value, and it
    ''' is never written by the INSERT.
    ''' </summary>
    Private mvarPageID As Integer
    ''' <summary>
    ''' Read from the row but absent from the INSERT column list, so a value set here is not stored
    ''' by InsertIntoDatabase.
    ''' </summary>
    Private mvarFileName As String
    ''' <summary>
    ''' Read with a default of 0 and written as the first INSERT value.
    ''' </summary>
    Private mvarFileID As Integer
    Private mvarVisioPageID As Integer
    Private mvarPageName As String
    Private mvarTBShapeID As Integer
    ''' <summary>
    ''' PageNumber and PageCount are text, read with GetStringValue, so no numeric conversion
    ''' happens here.
    ''' </summary>
    Private mvarPageNumber As String
    Private mvarPageCount As String
    Private mvarPageSystem As String
    Private mvarProjectName As String
    Private mvarProjectNumber As String
    Private mvarArchitect As String
    Private mvarEngineer As String
    Private mvarContractor As String
    ''' <summary>
    ''' Like the other title-block fields, these two are plain strings with an empty-string default
    ''' from LoadFromDatabase.
    ''' </summary>
    Private mvarAddress1 As String
    Private mvarAddress2 As String
    Private mvarDesignedBy As String
    Private mvarSoftwareBy As String
    Private mvarCheckedBy As String
    ''' <summary>
    ''' The three date fields are text, unlike the Date timestamps on file records, and they are
    ''' stored exactly as given without parsing.
    ''' </summary>
    Private mvarDesignedDate As String
    Private mvarSoftwareDate As String
    Private mvarCheckedDate As String
    Private mvarIsSelected As Boolean
    ''' <summary>
    ''' The row the object was loaded from. It is Nothing for objects created in code, and
    ''' InsertIntoDatabase does not set it.
    ''' </summary>
    Private mvarDataRow As System.Data.DataRow

    ''' <summary>
    ''' An alias for PageID, so setting either one changes both. It gives table code the same key
    ''' property as the file record.
    ''' </summary>
    Public Overridable Property PrimaryKeyValue() As Integer
        Get
            Return PageID
        End Get
        Set(ByVal Value As Integer)
            PageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the source row kept by LoadFromDatabase.
    ''' </summary>
    Public Overridable Property DataRow() As System.Data.DataRow
        Get
            Return mvarDataRow
        End Get
        Set(ByVal Value As System.Data.DataRow)
            mvarDataRow = Value
        End Set
    End Property

    Public Overridable Property PageID() As Integer
        Get
            Return mvarPageID
        End Get
        Set(ByVal Value As Integer)
            mvarPageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Changing this does not reach the database through InsertIntoDatabase, because that method
    ''' leaves the column out.
    ''' </summary>
    Public Overridable Property FileName() As String
        Get
            Return mvarFileName
        End Get
        Set(ByVal Value As String)
            mvarFileName = Value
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

    ''' <summary>
    ''' An integer read with a default of 0, inserted as the second value.
    ''' </summary>
    Public Overridable Property VisioPageID() As Integer
        Get
            Return mvarVisioPageID
        End Get
        Set(ByVal Value As Integer)
            mvarVisioPageID = Value
        End Set
    End Property

    Public Overridable Property PageName() As String
        Get
            Return mvarPageName
        End Get
        Set(ByVal Value As String)
            mvarPageName = Value
        End Set
    End Property

    Public Overridable Property TBShapeID() As Integer
        Get
            Return mvarTBShapeID
        End Get
        Set(ByVal Value As Integer)
            mvarTBShapeID = Value
        End Set
    End Property

    Public Overridable Property PageNumber() As String
        Get
            Return mvarPageNumber
        End Get
        Set(ByVal Value As String)
            mvarPageNumber = Value
        End Set
    End Property

    Public Overridable Property PageCount() As String
        Get
            Return mvarPageCount
        End Get
        Set(ByVal Value As String)
            mvarPageCount = Value
        End Set
    End Property

    Public Overridable Property PageSystem() As String
        Get
            Return mvarPageSystem
        End Get
        Set(ByVal Value As String)
            mvarPageSystem = Value
        End Set
    End Property

    Public Overridable Property ProjectName() As String
        Get
            Return mvarProjectName
        End Get
        Set(ByVal Value As String)
            mvarProjectName = Value
        End Set
    End Property

    Public Overridable Property ProjectNumber() As String
        Get
            Return mvarProjectNumber
        End Get
        Set(ByVal Value As String)
            mvarProjectNumber = Value
        End Set
    End Property

    Public Overridable Property Architect() As String
        Get
            Return mvarArchitect
        End Get
        Set(ByVal Value As String)
            mvarArchitect = Value
        End Set
    End Property

    Public Overridable Property Engineer() As String
        Get
            Return mvarEngineer
        End Get
        Set(ByVal Value As String)
            mvarEngineer = Value
        End Set
    End Property

    Public Overridable Property Contractor() As String
        Get
            Return mvarContractor
        End Get
        Set(ByVal Value As String)
            mvarContractor = Value
        End Set
    End Property

    Public Overridable Property Address1() As String
        Get
            Return mvarAddress1
        End Get
        Set(ByVal Value As String)
            mvarAddress1 = Value
        End Set
    End Property

    Public Overridable Property Address2() As String
        Get
            Return mvarAddress2
        End Get
        Set(ByVal Value As String)
            mvarAddress2 = Value
        End Set
    End Property

    Public Overridable Property DesignedBy() As String
        Get
            Return mvarDesignedBy
        End Get
        Set(ByVal Value As String)
            mvarDesignedBy = Value
        End Set
    End Property

    Public Overridable Property SoftwareBy() As String
        Get
            Return mvarSoftwareBy
        End Get
        Set(ByVal Value As String)
            mvarSoftwareBy = Value
        End Set
    End Property

    Public Overridable Property CheckedBy() As String
        Get
            Return mvarCheckedBy
        End Get
        Set(ByVal Value As String)
            mvarCheckedBy = Value
        End Set
    End Property

    Public Overridable Property DesignedDate() As String
        Get
            Return mvarDesignedDate
        End Get
        Set(ByVal Value As String)
            mvarDesignedDate = Value
        End Set
    End Property

    Public Overridable Property SoftwareDate() As String
        Get
            Return mvarSoftwareDate
        End Get
        Set(ByVal Value As String)
            mvarSoftwareDate = Value
        End Set
    End Property

    Public Overridable Property CheckedDate() As String
        Get
            Return mvarCheckedDate
        End Get
        Set(ByVal Value As String)
            mvarCheckedDate = Value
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

    ''' <summary>
    ''' Returns the derived ProjectDbVsdPage, not the base type. It is Shared and needs no
    ''' connection, because it reads only the row it is given. For example, a row whose PageID is 5
    ''' yields an object whose PrimaryKeyValue is 5.
    ''' </summary>
    Public Shared Function LoadFromDatabase(ByVal dr As System.Data.DataRow) As ProjectDbVsdPage
        Dim objNew As New ProjectDbVsdPage

        ' Column names are read exactly as written, so the query that filled the row must return
        ' every one of them.
        objNew.PageID = Aldenor.Data.SwDataRow.GetIntegerValue(dr, "PageID", 0, 0)
        ' String reads pass two empty strings as the helper's extra arguments, and integer reads
        ' pass 0 twice.
        objNew.FileName = Aldenor.Data.SwDataRow.GetStringValue(dr, "FileName", "", "")
        objNew.FileID = Aldenor.Data.SwDataRow.GetIntegerValue(dr, "FileID", 0, 0)
        objNew.VisioPageID = Aldenor.Data.SwDataRow.GetIntegerValue(dr, "VisioPageID", 0, 0)
        objNew.PageName = Aldenor.Data.SwDataRow.GetStringValue(dr, "PageName", "", "")
        objNew.TBShapeID = Aldenor.Data.SwDataRow.GetIntegerValue(dr, "TBShapeID", 0, 0)
        objNew.PageNumber = Aldenor.Data.SwDataRow.GetStringValue(dr, "PageNumber", "", "")
        objNew.PageCount = Aldenor.Data.SwDataRow.GetStringValue(dr, "PageCount", "", "")
        objNew.PageSystem = Aldenor.Data.SwDataRow.GetStringValue(dr, "PageSystem", "", "")
        objNew.ProjectName = Aldenor.Data.SwDataRow.GetStringValue(dr, "ProjectName", "", "")
        objNew.ProjectNumber = Aldenor.Data.SwDataRow.GetStringValue(dr, "ProjectNumber", "", "")
        objNew.Architect = Aldenor.Data.SwDataRow.GetStringValue(dr, "Architect", "", "")
        objNew.Engineer = Aldenor.Data.SwDataRow.GetStringValue(dr, "Engineer", "", "")
        objNew.Contractor = Aldenor.Data.SwDataRow.GetStringValue(dr, "Contractor", "", "")
        objNew.Address1 = Aldenor.Data.SwDataRow.GetStringValue(dr, "Address1", "", "")
        objNew.Address2 = Aldenor.Data.SwDataRow.GetStringValue(dr, "Address2", "", "")
        objNew.DesignedBy = Aldenor.Data.SwDataRow.GetStringValue(dr, "DesignedBy", "", "")
        objNew.SoftwareBy = Aldenor.Data.SwDataRow.GetStringValue(dr, "SoftwareBy", "", "")
        objNew.CheckedBy = Aldenor.Data.SwDataRow.GetStringValue(dr, "CheckedBy", "", "")
        objNew.DesignedDate = Aldenor.Data.SwDataRow.GetStringValue(dr, "DesignedDate", "", "")
        objNew.SoftwareDate = Aldenor.Data.SwDataRow.GetStringValue(dr, "SoftwareDate", "", "")
        objNew.CheckedDate = Aldenor.Data.SwDataRow.GetStringValue(dr, "CheckedDate", "", "")
        ' The boolean read passes no extra arguments, unlike the integer and string reads.
        objNew.IsSelected = Aldenor.Data.SwDataRow.GetBooleanValue(dr, "IsSelected")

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

        ' There are 21 columns and 21 value calls, paired by position, so adding or moving a field
        ' means changing both lists at the same place. Each string call passes its own number to
        ' StrSqlParam, and that number should change together with its column.
        strSql = "INSERT INTO " & strTableName & " ([FileID], [VisioPageID], [PageName], [TBShapeID], [PageNumber], [PageCount], [PageSystem], [ProjectName], [ProjectNumber], [Architect], [Engineer], [Contractor], [Address1], [Address2], [DesignedBy], [SoftwareBy], [CheckedBy], [DesignedDate], [SoftwareDate], [CheckedDate], [IsSelected]) VALUES (" & _
            Aldenor.Types.SwString.StrSqlParam(FileID, False) & _
            Aldenor.Types.SwString.StrSqlParam(VisioPageID, False) & _
            Aldenor.Types.SwString.StrSqlParam(PageName, 100, False) & _
            Aldenor.Types.SwString.StrSqlParam(TBShapeID, False) & _
            Aldenor.Types.SwString.StrSqlParam(PageNumber, 10, False) & _
            Aldenor.Types.SwString.StrSqlParam(PageCount, 10, False) & _
            Aldenor.Types.SwString.StrSqlParam(PageSystem, 50, False) & _
            Aldenor.Types.SwString.StrSqlParam(ProjectName, 60, False) & _
            Aldenor.Types.SwString.StrSqlParam(ProjectNumber, 30, False) & _
            Aldenor.Types.SwString.StrSqlParam(Architect, 60, False) & _
            Aldenor.Types.SwString.StrSqlParam(Engineer, 60, False) & _
            Aldenor.Types.SwString.StrSqlParam(Contractor, 60, False) & _
            Aldenor.Types.SwString.StrSqlParam(Address1, 50, False) & _
            Aldenor.Types.SwString.StrSqlParam(Address2, 50, False) & _
            Aldenor.Types.SwString.StrSqlParam(DesignedBy, 30, False) & _
            Aldenor.Types.SwString.StrSqlParam(SoftwareBy, 30, False) & _
            Aldenor.Types.SwString.StrSqlParam(CheckedBy, 30, False) & _
            Aldenor.Types.SwString.StrSqlParam(DesignedDate, 20, False) & _
            Aldenor.Types.SwString.StrSqlParam(SoftwareDate, 20, False) & _
            Aldenor.Types.SwString.StrSqlParam(CheckedDate, 20, False) & _
            Aldenor.Types.SwString.StrSqlParam(IsSelected, True, True) & _
            ")"
        ' If the INSERT fails, the method returns at once and PageID keeps its old value.
        swCmd.ExecuteNonQuery(strSql, strError)
        If strError <> "" Then
            Return strError
        End If

        ' Get the ID that was just assigned
        strSql = "SELECT @@IDENTITY AS MaxID"
        intID = swCmd.ExecuteScalar(strSql, strError)
        ' A result of 0 or less leaves PageID unchanged.
        If intID > 0 Then
            PageID = intID
        End If

        ' Returns the identity query's error, or an empty string when both statements succeeded.
        Return strError
    End Function
End Class
#End If
