' Generates SQL text for a database layer and recreates a set of views from stored definitions.
' The text covers join clauses, catalog queries against SQL Server system views, ALTER and CREATE
' TABLE commands, and MS Access DDL type names. SyncViews wraps each name/definition pair in a
' ViewToExport and repeatedly passes the views not yet created to SynchView, which drops each view
' and re-runs its definition, so a view that depends on another can succeed in a later pass.
' SqlTableStructureInfo loads one table's or view's metadata through SwDbConnection using the
' SystemQueries column query. It exposes each catalog row as a SqlTableStructureColumn, from which
' GetCreateTableCommand rebuilds the table's DDL. Progress and errors are reported through the
' SwMessageCollection passed in or returned as strings.
Imports System.Collections.Generic
Imports System.Data
Imports System.Text

Imports Aldenor.Types

Namespace Aldenor.Data

    Public Class SwDataSql

        ''' <summary>
        ''' Builds a join of all given tables in which every table from the second on is joined to
        ''' the first table, on its own field from strJoinFields at the same index, so strJoinFields
        ''' needs at least as many entries as strTableNames. Zero tables give an empty string and
        ''' one table gives just its name. Example: tables {A, B, C}, fields {x, y, z} and type LEFT
        ''' give "(A LEFT JOIN B ON B.y = A.x) LEFT JOIN C ON C.z = A.x".
        ''' </summary>
        Shared Function CreateJoinClause(ByVal strTableNames() As String, ByVal strJoinFields() As String, ByVal strJoinType As String) As String
            Dim sb As New StringBuilder

            If strTableNames.Length = 0 Then
                Return String.Empty
            ElseIf strTableNames.Length = 1 Then
                Return strTableNames(0)
            End If

            ' Opens one parenthesis for each table beyond the second; each later join begins with
            ' ')' to close one, so the nesting stays balanced and every JOIN has exactly two
            ' operands.
            sb.Append(SwString.StrRepeat("(", strTableNames.Length - 2))

            sb.Append(strTableNames(0) & " " & strJoinType & " JOIN " & strTableNames(1) & " ON " & strTableNames(1) & "." & strJoinFields(1) & " = " & strTableNames(0) & "." & strJoinFields(0))

            For i As Integer = 2 To strTableNames.GetUpperBound(0)
                sb.Append(") " & strJoinType & " JOIN " & strTableNames(i) & " ON " & strTableNames(i) & "." & strJoinFields(i) & " = " & strTableNames(0) & "." & strJoinFields(0))
            Next

            Return sb.ToString

        End Function

        ''' <summary>
        ''' Uses the same nested join shape as CreateJoinClause, but rows match when the two date
        ''' fields differ by less than a window rather than being equal. The window is converted
        ''' from seconds to days because the condition subtracts the fields and compares the result
        ''' with that number. VB's / is floating-point division, so 3600 seconds gives 3600 / 86400
        ''' = 0.041666..., not 0.
        ''' </summary>
        Shared Function CreateDateJoinClause(ByVal strTableNames() As String, ByVal strJoinFields() As String, ByVal strJoinType As String, ByVal intJoinDateByNSeconds As Integer) As String
            Dim sb As New StringBuilder
            Dim dblMaxDateDifferentInDays As Double = intJoinDateByNSeconds / (60 * 60 * 24)

            If strTableNames.Length = 1 Then
                Return strTableNames(0)
            End If

            sb.Append(SwString.StrRepeat("(", strTableNames.Length - 2))

            ' The threshold is formatted with the invariant culture so the SQL gets '.' as its
            ' decimal separator whatever the machine's locale.
            sb.Append(strTableNames(0) & " " & strJoinType & " JOIN " & strTableNames(1) & " ON ABS(" & strTableNames(1) & "." & strJoinFields(1) & " - " & strTableNames(0) & "." & strJoinFields(0) & ") < " & dblMaxDateDifferentInDays.ToString(System.Globalization.CultureInfo.InvariantCulture))

            For i As Integer = 2 To strTableNames.GetUpperBound(0)
                sb.Append(") " & strJoinType & " JOIN " & strTableNames(i) & " ON ABS(" & strTableNames(i) & "." & strJoinFields(i) & " - " & strTableNames(0) & "." & strJoinFields(0) & ") < " & dblMaxDateDifferentInDays.ToString(System.Globalization.CultureInfo.InvariantCulture))
            Next

            Return sb.ToString

        End Function

        ''' <summary>
        ''' List of the Views in SQL and their definitions (SQL CREATE command).
        ''' Views that don't exist in SQL are Created.
        ''' Views that already exist in SQL are Altered: Dropped and re-created.
        ''' Views that cannot be created the first time or altered for reasons of dependencies on non-existing tables are left unresolved: not Created/Altered.
        ''' 
        ''' As many Views in the List are tried to be Created/Dropped/Recreated in multiple passes.
        ''' If one pass succeeds with some Views but some Views remain unCreated/Dropped, another pass is tried.
        ''' </summary>
        Public Shared Sub SyncViews(ByVal conn As SwDbConnection, ByVal listViewNames As List(Of String), ByVal listViewDefinitions As List(Of String), ByVal intTimeoutSeconds As Integer, ByVal ml As SwMessageCollection)
            Dim strError As String = String.Empty
            Dim viewList As ViewToExportList
            Dim intNbViewsYetUnexported As Integer
            Dim intNbViewsYetUnexportedLastLoop As Integer
            Dim intPassNumber As Integer
            Dim i As Integer

            ' Lists of different sizes are only reported as an error; no SQL is executed.
            If listViewNames.Count <> listViewDefinitions.Count Then
                strError = "The lists of Views and Definitions are different sizes."
            Else
                viewList = New ViewToExportList
                For i = 0 To listViewNames.Count - 1
                    viewList.Add(New ViewToExport With {.ViewName = listViewNames(i),
                                                        .ViewSql = listViewDefinitions(i)})
                Next

                intNbViewsYetUnexported = viewList.NotYetSucceeded.Count
                ' Starting at -1 guarantees the first pass runs whenever there is at least one
                ' view.
                intNbViewsYetUnexportedLastLoop = -1
                intPassNumber = 0

                ' The loop ends when no view is pending or when a pass finishes with as many views
                ' pending as it started with, since nothing further can progress. Example: with 5
                ' views, pass 1 creates 3 (5 to 2), pass 2 creates none (2 to 2), and the loop
                ' stops.
                While (intNbViewsYetUnexported > 0) AndAlso intNbViewsYetUnexported <> intNbViewsYetUnexportedLastLoop
                    intPassNumber += 1
                    ml.AddMessage("... Exporting views (Pass # " & intPassNumber.ToString & ")")

                    ' This is the count at the start of the pass; the While test compares it with
                    ' the count taken at the end of the pass.
                    intNbViewsYetUnexported = viewList.NotYetSucceeded.Count

                    ' NotYetSucceeded returns a new list holding the same ViewToExport objects.
                    ' Setting Succeeded inside the loop therefore updates the shared items without
                    ' altering the collection being enumerated. A view whose definition refers to
                    ' a view not yet created can succeed in a later pass once that view exists.
                    For Each view As ViewToExport In viewList.NotYetSucceeded
                        ml.AddMessage("... ... Trying to export view '" & view.ViewName & "'")
                        view.LastError = SynchView(conn, view, ml)

                        If view.LastError = String.Empty Then
                            view.Succeeded = True
                            ml.AddMessage("... ... ... Succeeded")
                        Else
                            ml.AddMessage("... ... ... Failed: " & view.LastError)
                        End If
                    Next

                    intNbViewsYetUnexportedLastLoop = viewList.NotYetSucceeded.Count
                End While

                ' Views that still fail are reported through ml, not through strError. strError is
                ' cleared here, so the final AddError fires only for the size mismatch.
                strError = String.Empty
                If viewList.NotYetSucceeded.Count > 0 Then
                    ml.AddError("... Some Views could not be exported:")
                    For Each view As ViewToExport In viewList.NotYetSucceeded
                        Dim bListOpened As Boolean = False
                        ml.AddMessage("... ... Could not export view '" & view.ViewName & "': " & view.LastError)
                    Next
                End If
            End If

            If strError <> String.Empty Then
                ml.AddError(strError)
            End If
        End Sub

        ''' <summary>
        ''' A view can be synchronized from its SQL definition (SQL CREATE command) if it doesn't exist yet or if it is no longer valid because of changes in the table structures or relations.
        ''' As we don't know if any changes has been done to the View since it's been exported for the first time, we must first DROP the existing view from SQL then recreate it.
        ''' That's why the Definition needs to be stored locally.
        ''' Views can only be dropped and recreated if they are not bound to another View or Table dropped/recreated independently.
        ''' Then the SQL code to create a view is run. Valid views at that time are created. Invalid ones still give an error.
        ''' </summary>
        ''' <param name="conn">SQL Connection to the Database.</param>
        ''' <param name="view">View to drop/recreate in SQL.</param>
        ''' <returns>Any SQL error message that can occur when trying to create (or re-create) the View.</returns>
        Private Shared Function SynchView(ByVal conn As SwDbConnection, ByVal view As ViewToExport, ByVal ml As SwMessageCollection) As String
            Dim strError As String = String.Empty
            Dim strSql As String = String.Empty

            ml.AddMessage("... ... ... Creating/Updating view '" & view.ViewName & "'")
            ' The name is bracket-quoted with any ']' doubled, so a name containing spaces or
            ' brackets still forms one identifier. The drop's error output is not kept, so a view
            ' that does not exist yet does not stop the create that follows.
            strSql = "DROP VIEW [" & Replace(view.ViewName, "]", "]]") & "]"
            conn.ExecuteNonQuery(strSql, "")
            ' ViewSql must be the complete CREATE statement. Its error text, if any, becomes the
            ' view's LastError through the return value, and an empty string means success.
            conn.ExecuteNonQuery(view.ViewSql, strError)

            If strError <> String.Empty Then
                strError = "Unable to create view '" & view.ViewName & "': " & strError
            End If

            Return strError
        End Function

        Class CommandBuilders

            ''' <summary>
            ''' Builds one ALTER TABLE ... ADD statement that pairs field names and data types by
            ''' index, up to the shorter array; extra entries in the longer array are ignored. The
            ''' table name is bracketed, but field names and types are inserted as given. Example:
            ''' table T, {A, B} and {int, nvarchar(10)} give "ALTER TABLE [T] ADD A int, B
            ''' nvarchar(10)".
            ''' </summary>
            Public Shared Function AlterTableAddColumns(ByVal strTableName As String, ByVal strFieldNames() As String, ByVal strDataTypes() As String) As String
                Dim strSql As String = "ALTER TABLE [" & strTableName & "] ADD "
                Dim intMaxIndex As Integer = Math.Min(strFieldNames.Length, strDataTypes.Length) - 1

                For i As Integer = 0 To intMaxIndex
                    If i > 0 Then
                        strSql &= ", "
                    End If

                    strSql &= strFieldNames(i) & " " & strDataTypes(i)
                Next

                Return strSql
            End Function

        End Class

        ''' <summary>
        ''' Returns SQL Server catalog queries as text. Result columns are aliased (TableName,
        ''' ViewName, ColumnName and so on) so callers and SqlTableStructureColumn can read them by
        ''' fixed names.
        ''' </summary>
        Class SystemQueries

            Public Shared Function SqlQuery_GetTableList() As String
                Return "SELECT name as TableName, * FROM sys.tables ORDER BY TableName"
            End Function

            Public Shared Function SqlQuery_GetViewList() As String
                Return "SELECT name as ViewName, * FROM sys.views ORDER BY ViewName"
            End Function

            Public Shared Function SqlQuery_GetViewListWithDefinitions() As String
                Return "SELECT v.name as ViewName, m.definition as ViewDefinition, v.* FROM sys.sql_modules AS m INNER JOIN sys.views AS v ON m.object_id = v.object_id"
            End Function

            Public Shared Function SqlQuery_GetViewDefinition(ByVal strViewName As String) As String
                ' SwString.StrSql turns the view name into the SQL literal instead of raw
                ' concatenation.
                Return String.Format("SELECT m.definition as ViewDefinition FROM sys.sql_modules AS m INNER JOIN sys.views AS v ON m.object_id = v.object_id WHERE v.name = {0}", SwString.StrSql(strViewName))
            End Function

            ''' <summary>
            ''' With no table name, the columns of every table are returned. sys.types is joined on
            ''' user_type_id, which is unique per type, so each column gets one row carrying its
            ''' base system type name. SqlTableStructureInfo.Initialize reuses this text for views
            ''' by replacing every "sys.tables" with "sys.views", so those references must keep
            ''' exactly that spelling.
            ''' </summary>
            Public Shared Function SqlQuery_GetColumnList(Optional ByVal strTableName As String = "") As String
                ' The left join keeps columns that have no description. Only MS_Description
                ' properties are joined, so columns with other properties are kept as well.
                Dim strSql As String = "SELECT sys.tables.name AS TableName, sys.columns.name AS ColumnName, sys.columns.column_id AS ColumnId, sys.extended_properties.value AS ColumnDescription, sys.columns.system_type_id AS SystemTypeId, sys.types.name AS SystemTypeName, sys.columns.max_length AS MaxLength, sys.columns.is_nullable AS IsNullable FROM sys.tables INNER JOIN sys.columns ON sys.tables.object_id = sys.columns.object_id LEFT OUTER JOIN sys.extended_properties ON sys.extended_properties.major_id = sys.tables.object_id AND sys.extended_properties.minor_id = sys.columns.column_id AND sys.extended_properties.name = 'MS_Description' LEFT OUTER JOIN sys.types ON sys.columns.system_type_id = sys.types.user_type_id WHERE ((sys.extended_properties.name = 'MS_Description') OR (sys.extended_properties.name IS NULL))"

                If strTableName <> String.Empty Then
                    ' Single quotes are doubled so the name stays a valid string literal.
                    strSql &= " AND sys.tables.name = '" & Replace(strTableName, "'", "''") & "'"
                End If

                ' Ordering by column_id returns columns in their definition order, which is the
                ' order GetCreateTableCommand emits them.
                strSql &= " ORDER BY sys.columns.column_id"

                Return strSql
            End Function

            Public Shared Function SqlQuery_GetIndexList(Optional ByVal strTableName As String = "") As String
                ' The left join combined with the IS NOT NULL test keeps only indexes that belong
                ' to user tables. The index_id > 0 test excludes the heap entry of a table that
                ' has no clustered index.
                Dim strSql As String = "SELECT sys.tables.name AS TableName, sys.indexes.name AS IndexName, sys.indexes.index_id AS IndexId FROM sys.indexes LEFT OUTER JOIN sys.tables ON sys.indexes.object_id = sys.tables.object_id WHERE ((sys.tables.name IS NOT NULL) AND (sys.indexes.index_id > 0))"

                If strTableName <> String.Empty Then
                    strSql &= " AND sys.tables.name = '" & Replace(strTableName, "'", "''") & "'"
                End If

                strSql &= " ORDER BY sys.indexes.index_id"

                Return strSql
            End Function

        End Class

        ''' <summary>
        ''' Wraps one catalog row shaped like SqlQuery_GetColumnList output and reads its fields by
        ''' their aliases.
        ''' </summary>
        Class SqlTableStructureColumn

            Public DataRow As DataRow

            Public Sub New(ByVal drColumnInfo As DataRow)
                DataRow = drColumnInfo
            End Sub

            Public Function ColumnName() As String
                Return SwDataRow.GetStringValue(DataRow, "ColumnName")
            End Function

            Public Function SystemTypeId() As Integer
                Return SwDataRow.GetIntegerValue(DataRow, "SystemTypeId")
            End Function

            Public Function SystemTypeName() As String
                Return SwDataRow.GetStringValue(DataRow, "SystemTypeName")
            End Function

            Public Function MaxLength() As Integer
                Return SwDataRow.GetIntegerValue(DataRow, "MaxLength")
            End Function

            Public Function IsNullable() As Boolean
                Return SwDataRow.GetBooleanValue(DataRow, "IsNullable")
            End Function

            ''' <summary>
            ''' Builds one column definition for CREATE TABLE. max_length is in bytes and nvarchar
            ''' stores two bytes per character, so 20 becomes (10); -1 marks nvarchar(max) and takes
            ''' the else branch. Example: column Name, nvarchar, 20, nullable gives "[Name]
            ''' [nvarchar] (10) COLLATE SQL_Latin1_General_CP1_CI_AS NULL". Types other than
            ''' nvarchar get no length or precision.
            ''' </summary>
            Public Function SqlNameAndDataType() As String
                Dim strSql As String

                strSql = "[" & ColumnName() & "] [" & SystemTypeName() & "] "

                If SystemTypeName() = "nvarchar" Then
                    If MaxLength() > 0 Then
                        strSql &= "(" & (MaxLength() \ 2) & ") COLLATE SQL_Latin1_General_CP1_CI_AS "
                    Else
                        strSql &= "(max) COLLATE SQL_Latin1_General_CP1_CI_AS "
                    End If
                End If

                If IsNullable() Then
                    strSql &= "NULL"
                Else
                    strSql &= "NOT NULL"
                End If

                Return strSql
            End Function

            ''' <summary>
            ''' Maps the SQL Server type name to an MS Access DDL type, and any unmapped type
            ''' returns an empty string that callers must check. The nvarchar length is halved the
            ''' same way as in SqlNameAndDataType, so 100 bytes gives TEXT(50), while varbinary uses
            ''' max_length in bytes unchanged.
            ''' </summary>
            Public Function MsAccessDataType() As String
                Dim strSqlServerType As String = SystemTypeName()

                Select Case strSqlServerType
                    Case "xml"
                        Return "MEMO"

                    Case "money"
                        Return "MONEY"

                    Case "int"
                        Return "INTEGER"

                    Case "decimal"
                        Return "DECIMAL"

                    Case "varbinary"
                        Return String.Format("BINARY({0})", MaxLength())

                    Case "datetime"
                        Return "DATETIME"

                    Case "float" 'Imprecise - should be just a Float for high precision numbers
                        Return "DOUBLE"

                    Case "real" 'Imprecise - should be just a Float for high precision numbers
                        Return "REAL"

                    Case "bigint"
                        Return "INTEGER"

                    Case "nvarchar"
                        If MaxLength() = -1 Then
                            Return "MEMO"
                        Else
                            Return String.Format("TEXT({0})", MaxLength() \ 2)
                        End If

                    Case "bit"
                        Return "BIT"

                    Case Else
                        Return String.Empty
                End Select

            End Function

            ''' <summary>
            ''' Maps a full CLR type name such as System.Int32 to an MS Access type, ignoring case;
            ''' any name not listed returns an empty string.
            ''' </summary>
            Public Shared Function CtsNameToMsAccess(ByVal strTypeName As String) As String
                Dim strTypeNameLower As String = strTypeName.ToLower

                Select Case strTypeNameLower
                    Case "system.int16", "system.int32", "system.byte", "system.char"
                        Return "INTEGER"

                    Case "system.string"
                        Return "VARCHAR(255)"

                    Case "system.single", "system.double", "system.int64", "system.decimal"
                        Return "DOUBLE"

                    Case "system.datetime"
                        Return "DATETIME"

                    Case "system.boolean"
                        Return "BIT"

                    Case Else
                        Return String.Empty
                End Select
            End Function

        End Class

        Class SqlTableStructureColumnList
            Inherits List(Of SqlTableStructureColumn)

            ''' <summary>
            ''' Searches case-insensitively and returns the first column whose name matches, or
            ''' Nothing if none does.
            ''' </summary>
            Public Function FindColumnByName(ByVal strColumnName As String) As SqlTableStructureColumn
                Dim col As SqlTableStructureColumn

                For Each col In Me
                    If col.ColumnName.ToLower = strColumnName.ToLower Then
                        Return col
                    End If
                Next

                Return Nothing
            End Function

        End Class

        ''' <summary>
        ''' Holds one table's or view's metadata. QueriedDataTable supplies the .NET column types,
        ''' SysColumnsDataTable holds the catalog rows, and SysColumnsDataView filters those rows
        ''' for lookups by name.
        ''' </summary>
        Class SqlTableStructureInfo
            Public TableName As String
            Public QueriedDataTable As DataTable
            Public SysColumnsDataTable As DataTable
            Private SysColumnsDataView As DataView

            Public Sub New()
                TableName = String.Empty
            End Sub

            ''' <summary>
            ''' Returns an error string that is empty on success. The object must be in the dbo
            ''' schema. If INFORMATION_SCHEMA.TABLES has no row for it, an empty string is returned
            ''' just as on success, but both DataTables remain Nothing, so the members that read
            ''' them need a load that actually found the object.
            ''' </summary>
            Public Function Initialize(ByVal conn As SwDbConnection, ByVal strTableName As String) As String
                Dim strSql As String
                Dim strError As String = String.Empty
                Dim strTableType As String

                TableName = strTableName

                ' Retrieve columns information from the System: Versions and Comments in particular.
                strSql = "SELECT TABLE_TYPE FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = 'dbo' AND " & _
                         " TABLE_NAME = '" & Replace(strTableName, "'", "''") & "'"

                ' TABLE_TYPE is BASE TABLE or VIEW, and it decides below which catalog view the
                ' column query reads from.
                strTableType = conn.ExecuteScalarString(strSql, strError)

                If strError <> String.Empty Then
                    Return strError
                ElseIf strTableType = String.Empty Then
                    Return String.Empty
                End If

                ' First, retrieve any table of view to identify its true DataTypes (Float, etc.).
                strSql = "SELECT TOP(1) * FROM [" & Replace(strTableName, "]", "]]") & "]"

                ' TOP(1) fetches at most one row; only the resulting DataTable's column names and
                ' types are used afterwards.
                QueriedDataTable = conn.ExecuteDataTable(strSql, "Data", strError)

                ' The column query runs only when the sample query produced a table; otherwise
                ' strError holds whatever the sample query reported.
                If QueriedDataTable IsNot Nothing Then
                    ' Get the information of all tables Column Names, description and type from the System.
                    strSql = SystemQueries.SqlQuery_GetColumnList(strTableName)

                    If strTableType = "VIEW" Then
                        ' sys.views exposes object_id and name just like sys.tables, so the text
                        ' replacement still yields a valid query for a view.
                        strSql = strSql.Replace("sys.tables", "sys.views")
                    End If

                    SysColumnsDataTable = conn.ExecuteDataTable(strSql, "Columns", strError)

                    If SysColumnsDataTable IsNot Nothing Then
                        SysColumnsDataView = New DataView(SysColumnsDataTable)
                    End If
                End If

                Return strError
            End Function

            ''' <summary>
            ''' Loads from an already fetched column list shaped like SqlQuery_GetColumnList output.
            ''' QueriedDataTable is not set by this overload, so GetColumnDotNetDataTypeName,
            ''' GetColumnDotNetType and GetColumnHungarianName need the connection overload.
            ''' </summary>
            Public Sub Initialize(ByVal strTableName As String, ByVal dtColumnList As DataTable)
                TableName = strTableName
                SysColumnsDataTable = dtColumnList
                SysColumnsDataView = New DataView(SysColumnsDataTable)
            End Sub

            ' Retrieve specific versioning information for one column based on its name
            Public Function GetColumnSysInfo(ByVal strColumnName As String) As DataRow
                ' Each call replaces the filter on the shared DataView, so the filter from the
                ' last lookup stays in place. RowFilter comparisons follow the DataTable's
                ' CaseSensitive setting, which is false unless changed, and that is why
                ' ContainsColumnCaseSensitive compares the name again.
                SysColumnsDataView.RowFilter = "ColumnName = '" & Replace(strColumnName, "'", "''") & "'"

                If SysColumnsDataView.Count > 0 Then
                    Return SysColumnsDataView(0).Row
                Else
                    Return Nothing
                End If
            End Function

            Public Function GetColumn(ByVal strColumnName As String) As SqlTableStructureColumn
                Dim drColumnInfo As DataRow = GetColumnSysInfo(strColumnName)

                If drColumnInfo Is Nothing Then
                    Return Nothing
                End If

                Return New SqlTableStructureColumn(drColumnInfo)
            End Function

            ' Go through the list of columns of the table and add to that List the properties of each column
            Public Function GetColumnList() As SqlTableStructureColumnList
                Dim l As New SqlTableStructureColumnList()

                ' Reads the table's rows directly, so the DataView filter left by GetColumnSysInfo
                ' has no effect on this list.
                For Each dr As DataRow In SysColumnsDataTable.Rows
                    l.Add(New SqlTableStructureColumn(dr))
                Next

                Return l
            End Function

            ' Find the Name of the .Net Framework Data Type
            Public Function GetColumnDotNetDataTypeName(ByVal strColumnName As String) As String
                ' Maps the CLR short name Int32 to the VB keyword Integer; any other type name,
                ' such as String or DateTime, is returned unchanged.
                Dim dc As DataColumn = QueriedDataTable.Columns(strColumnName)
                Dim strDataTypeName As String = dc.DataType.Name
                Dim arrSource() As String = New String() {"Int32"}
                Dim arrTarget() As String = New String() {"Integer"}
                Dim intPos As Integer = Array.IndexOf(arrSource, strDataTypeName)

                If intPos >= 0 Then
                    Return arrTarget(intPos)
                Else
                    Return strDataTypeName
                End If
            End Function

            Public Function GetColumnDotNetType(ByVal strColumnName As String) As Type
                Dim strDataTypeName As String = QueriedDataTable.Columns(strColumnName).DataType.Name
                Try
                    ' Loads the type by name from mscorlib in the reflection-only context. A name
                    ' that is not a System type in mscorlib makes the call throw, and the
                    ' exception is turned into Nothing.
                    Return Type.ReflectionOnlyGetType("System." & strDataTypeName & ", mscorlib", True, True)
                Catch ex As Exception
                    Return Nothing
                End Try
            End Function

            Public Function ContainsColumn(ByVal strColumnName As String) As Boolean
                Return GetColumnSysInfo(strColumnName) IsNot Nothing
            End Function

            Public Function ContainsColumnCaseSensitive(ByVal strColumnName As String) As Boolean
                Dim drColumnInfo As DataRow = GetColumnSysInfo(strColumnName)
                Dim strColumnNameFromSql As String

                If drColumnInfo Is Nothing Then
                    Return False
                End If

                strColumnNameFromSql = SwDataRow.GetStringValue(drColumnInfo, "ColumnName")

                If strColumnNameFromSql <> strColumnName Then ' Case sensitive
                    Return False
                End If

                Return True
            End Function

            ''' <summary>
            ''' Builds a variable name with a type prefix; for example, a String column Name gives
            ''' strName. Types other than the six listed, including Long, return an empty string.
            ''' </summary>
            Public Function GetColumnHungarianName(ByVal strColumnName As String) As String
                Dim dc As DataColumn = QueriedDataTable.Columns(strColumnName)

                If dc.DataType Is GetType(String) Then
                    Return "str" & strColumnName
                ElseIf dc.DataType Is GetType(Integer) Then
                    Return "int" & strColumnName
                ElseIf dc.DataType Is GetType(Double) Then
                    Return "dbl" & strColumnName
                ElseIf dc.DataType Is GetType(Boolean) Then
                    Return "bool" & strColumnName
                ElseIf dc.DataType Is GetType(Date) Then
                    Return "dt" & strColumnName
                ElseIf dc.DataType Is GetType(Decimal) Then
                    Return "dec" & strColumnName
                Else
                    Return String.Empty
                End If

            End Function

            ''' <summary>
            ''' Rebuilds the table from the catalog rows, not from QueriedDataTable. Every column
            ''' definition is followed by a comma: with a primary key the CONSTRAINT clause comes
            ''' after it, and without one the last comma is removed. Example with columns Id and
            ''' Name and no key: "CREATE TABLE [dbo].[T] ([Id] [int] NOT NULL,[Name] [nvarchar] (10)
            ''' COLLATE ... NULL) ON [PRIMARY]".
            ''' </summary>
            Public Function GetCreateTableCommand(ByVal strTableName As String, ByVal strPrimaryKeyName As String) As String
                Dim sb As New StringBuilder

                'CREATE TABLE [dbo].[Names]( [Id] [int] IDENTITY(1,1) NOT NULL, [Name] [nvarchar](10) COLLATE SQL_Latin1_General_CP1_CI_AS NULL, CONSTRAINT [PK_Names] PRIMARY KEY CLUSTERED ([Id] ASC) WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]) ON [PRIMARY]

                sb.Append("CREATE TABLE [dbo].[" & strTableName & "] (")

                For Each c As SqlTableStructureColumn In GetColumnList()
                    sb.Append(c.SqlNameAndDataType & ",")
                Next

                If strPrimaryKeyName <> String.Empty Then
                    sb.Append(" CONSTRAINT [PK_" & strTableName & "] PRIMARY KEY CLUSTERED ")
                    sb.Append("([" & strPrimaryKeyName & "] ASC")

                    sb.Append(") WITH (PAD_INDEX  = OFF, STATISTICS_NORECOMPUTE  = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS  = ON, ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]")
                Else

                    sb.Remove(sb.Length - 1, 1)
                End If

                sb.Append(") ON [PRIMARY]")

                Return sb.ToString
            End Function

        End Class

        ''' <summary>
        ''' Holds one view's state across SyncViews passes. LastError keeps the message from the
        ''' latest attempt, which is what gets reported if the view never succeeds.
        ''' </summary>
        Private Class ViewToExport
            Public ViewName As String = String.Empty
            Public ViewSql As String = String.Empty
            Public LastError As String = String.Empty
            Public Succeeded As Boolean = False
        End Class

        Private Class ViewToExportList
            Inherits List(Of ViewToExport)

            ''' <summary>
            ''' Returns a new list on each call. It holds the same ViewToExport objects, so changes
            ''' made through it are visible in the owning list.
            ''' </summary>
            Public Function NotYetSucceeded() As ViewToExportList
                Dim l As New ViewToExportList

                For Each v As ViewToExport In Me
                    If Not v.Succeeded Then
                        l.Add(v)
                    End If
                Next

                Return l
            End Function

        End Class

    End Class

End Namespace
