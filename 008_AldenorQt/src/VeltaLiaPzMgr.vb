' Shared helpers for the parts database. They build its connection from the ini file and report
' whether a key column is an Int32 or a String. They also turn integer enum columns of a DataTable
' into string columns of display text that keep each column's name and position.
' ReplaceEnumValueColumns chooses the columns, checks each against the property index, and hands
' each column that qualifies to ReplaceEnumValueColumn, which swaps that column in place.
Imports System.Data
Imports System.Math
Imports Aldenor
Imports Aldenor.Data
Imports Aldenor.Qt.Pz.VeltaLiaPzDataTables
Imports Aldenor.Types

Public Class VeltaLiaPzMgr

    ''' <summary>
    ''' Section name used for every ini lookup in PzConnection.
    ''' </summary>
    Public Const PzMfgIniFileSectionName As String = "Parts Database Manager"

    ''' <summary>
    ''' Only the Integer and String members and the negative members are returned by
    ''' GetPrimaryKeyDataType. The negative members mark failures, and Unknown is never produced by
    ''' the code shown.
    ''' </summary>
    Public Enum PrimaryKeyDataType
        Unknown = 0
        [Integer] = 1
        [String] = 2
        InvalidDataType = -1
        ColumnNotFound = -2
    End Enum

    ''' <summary>The parts database server and catalog: [Parts Database Manager] SqlServer and SqlDatabase in the ini file.</summary>
    Public Shared Function PzConnection() As SwDbConnection
        Dim ini As Aldenor.IO.SwIniFile = VeltaLiaGlobals.Current.IniFile
        ' The server and database names come from two entries in the one section, and each call
        ' also passes a fallback argument.
        Return New SwDbConnection(ini.ReadEntry(PzMfgIniFileSectionName, "SqlServer", "IC", False), ini.ReadEntry(PzMfgIniFileSectionName, "SqlDatabase", "Pz", False), True)
    End Function

    Public Shared Function SavedTasksFolder() As String
        ' The application path already ends in a slash, so the subfolder is appended directly with
        ' no separator.
        Return Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash() & "Database Manager\Saved Tasks"
    End Function

    ''' <summary>
    ''' Only Int32 and String columns are accepted. typePrimaryKey is set only when the column
    ''' exists. strError is written only on failure and is left untouched on success, so callers
    ''' should clear it first.
    ''' </summary>
    Public Shared Function GetPrimaryKeyDataType(ByVal dt As DataTable, ByVal strPrimaryKeyColumnName As String, ByRef typePrimaryKey As System.Type, ByRef strError As String) As PrimaryKeyDataType
        If Not dt.Columns.Contains(strPrimaryKeyColumnName) Then
            strError = "Column '" & strPrimaryKeyColumnName & "' was not found in the table"
            Return PrimaryKeyDataType.ColumnNotFound
        End If
        ' The Is test matches the exact type, so an Int16 or Int64 key column gives
        ' InvalidDataType rather than Integer.
        typePrimaryKey = dt.Columns(strPrimaryKeyColumnName).DataType
        If typePrimaryKey Is GetType(Integer) Then
            Return PrimaryKeyDataType.Integer
        ElseIf typePrimaryKey Is GetType(String) Then
            Return PrimaryKeyDataType.String
        Else
            strError = "Column '" & strPrimaryKeyColumnName & "' has type '" & typePrimaryKey.Name & ", which is not valid for a Primary Key"
            Return PrimaryKeyDataType.InvalidDataType
        End If
    End Function

    ''' <summary>
    ''' Stops at the first column whose replacement reports an error and returns that message.
    ''' Otherwise it returns an empty string.
    ''' </summary>
    Public Shared Function ReplaceEnumValueColumns(ByVal dt As System.Data.DataTable, _
        Optional ByVal listColumnNames As Generic.List(Of String) = Nothing, _
        Optional ByVal listPropertyNames As Generic.List(Of String) = Nothing) As String

        Dim strError As String = String.Empty
        Dim timeBegin As Date = Now

        ' With no column list, every column is a candidate and any property names passed in are
        ' dropped, so each lookup uses the column's own name.
        If listColumnNames Is Nothing Then
            listColumnNames = New Generic.List(Of String)
            listPropertyNames = Nothing
            ' Names are copied into a list first, because replacing a column adds and removes
            ' columns in dt.Columns while the loop below runs.
            For Each dc As DataColumn In dt.Columns
                listColumnNames.Add(dc.ColumnName)
            Next
        End If

        ' Property names are used only if there are at least as many as column names. For example,
        ' 3 columns with 2 property names makes every lookup fall back to the column names.
        If listPropertyNames Is Nothing OrElse listPropertyNames.Count < listColumnNames.Count Then
            listPropertyNames = Nothing
        End If

        For h As Integer = 0 To listColumnNames.Count - 1
            Dim strColumnName As String = listColumnNames(h)
            ' The name indexer returns Nothing for an unknown name, so listed names missing from
            ' the table are skipped.
            Dim dcEnumProperty As DataColumn = dt.Columns(strColumnName)
            If dcEnumProperty Is Nothing Then Continue For

            ' Falls back to the name as stored in the table, not as it was written in the list.
            Dim strPropertyName As String = dcEnumProperty.ColumnName
            If listPropertyNames IsNot Nothing Then
                strPropertyName = listPropertyNames(h)
            End If

            ' The property is looked up by property name. A column is left as it is when it has no
            ' positive ID, is not an integer enum, or is not Int32.
            Dim intPropertyID As Integer = Pz_Schema_PropertyIndex.FindPropertyID(strPropertyName)
            If intPropertyID <= 0 Then Continue For
            If Not Pz_Schema_PropertyIndex.PropertyIsIntegerEnum(intPropertyID) Then Continue For
            If dcEnumProperty.DataType IsNot GetType(Integer) Then Continue For

            ' After replacement the column of this name is a String, so a name listed twice fails
            ' the Int32 check on its second pass and is not converted again.
            strError = ReplaceEnumValueColumn(dcEnumProperty, intPropertyID)
            If strError <> String.Empty Then
                Return strError
            End If
        Next

        ' The elapsed time goes only to debug output and has no effect on the result.
        Dim sepTime As TimeSpan = Now - timeBegin
        Debug.WriteLine("ReplaceEnumValueColumns: " & sepTime.TotalSeconds.ToString & " seconds")

        Return strError
    End Function

    ''' <summary>
    ''' A new String column is added, filled from the old one, and then takes the old column's name
    ''' and ordinal. For example, an Int32 column "Finish" at ordinal 2 ends as a String column
    ''' "Finish" at ordinal 2.
    ''' </summary>
    Public Shared Function ReplaceEnumValueColumn(ByVal dc As System.Data.DataColumn, ByVal intPropertyID As Integer) As String

        Dim strError As String = String.Empty
        ' The suffix keeps the temporary name apart from the original. Columns.Add throws if a
        ' column with this name already exists.
        Dim strNewColumnName As String = dc.ColumnName & "_DisplayText_"
        Dim dcNewString As DataColumn = dc.Table.Columns.Add(strNewColumnName, GetType(String))

        ' Replace each value in the old column by the corresponding display text in the new column

        Dim dr As DataRow
        For Each dr In dc.Table.Rows
            ' A value that comes out negative is skipped (the call is given -1 as its second
            ' argument), which leaves that row's new cell DBNull.
            Dim intPropertyValue As Integer = SwInteger.IntNotNull(dr(dc.Ordinal), -1)
            If intPropertyValue < 0 Then Continue For

            Dim strPropertyDisplayText As String = Pz_Schema_PropertyValues.FindPropertyDisplayText(intPropertyID, intPropertyValue, intPropertyValue.ToString)
            dr(dcNewString.Ordinal) = strPropertyDisplayText
        Next

        ' Delete the old column

        Dim intOrdinalPosition As Integer = dc.Ordinal
        Dim strOldName As String = dc.ColumnName
        dc.Table.Columns.Remove(dc)
        ' Renaming has to wait until the old column is removed, because its name is still taken
        ' until then.
        dcNewString.ColumnName = strOldName
        dcNewString.SetOrdinal(intOrdinalPosition)

        ' Always empty; any exceptions thrown by ADO.NET propagate instead of coming back as a
        ' message.
        Return strError
    End Function

End Class
