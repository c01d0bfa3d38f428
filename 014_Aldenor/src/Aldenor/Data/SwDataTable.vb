Imports System.Text

Namespace Aldenor.Data

  ''' <summary>
  ''' DataTable helpers: columns from "Name:Type" specs, column lists, joins, CSV text.
  ''' </summary>
  Public Class SwDataTable

    Public Shared Function HasColumn(dt As DataTable, strColumnName As String) As Boolean
      Return dt IsNot Nothing AndAlso dt.Columns.Contains(strColumnName)
    End Function

    ''' <summary>
    ''' The names that are not columns of dt, joined by ", "; empty when all are there.
    ''' </summary>
    Public Shared Function HasColumns(dt As DataTable, ParamArray astrColumnNames() As String) As String
      Return String.Join(", ", Array.FindAll(astrColumnNames, Function(s) Not HasColumn(dt, s)))
    End Function

    ''' <summary>
    ''' A table whose columns are given as "Name:Type" (Type as in VB or .NET: String, Integer, Long,
    ''' Double, Decimal, Boolean, Date, Guid …), split at strDelimiter.
    ''' </summary>
    Public Shared Function CreateDataTable(astrColumnSpecs() As String, strDelimiter As String, Optional strTableName As String = "") As DataTable
      Dim dt As New DataTable(strTableName)
      AddDataColumns(dt, astrColumnSpecs, strDelimiter)
      Return dt
    End Function

    Public Shared Sub AddDataColumns(dt As DataTable, astrColumnSpecs() As String, strDelimiter As String)
      For Each strSpec As String In astrColumnSpecs
        Dim astrParts() As String = strSpec.Split(New String() {strDelimiter}, StringSplitOptions.None)
        Dim typ As Type = GetType(String)
        If astrParts.Length > 1 Then
          Select Case astrParts(1).Trim.ToLower
            Case "integer", "int", "int32" : typ = GetType(Integer)
            Case "long", "int64" : typ = GetType(Long)
            Case "short", "int16" : typ = GetType(Short)
            Case "date", "datetime" : typ = GetType(Date)
            Case "bool" : typ = GetType(Boolean)
            Case Else : typ = If(Type.GetType("System." & astrParts(1).Trim, False, True), GetType(String))
          End Select
        End If
        dt.Columns.Add(astrParts(0).Trim, typ)
      Next
    End Sub

    ''' <summary>
    ''' Adds (or fills) a column holding objValue in every row, typed as the value.
    ''' </summary>
    Public Shared Sub AddColumnWithConstantValue(dt As DataTable, strColumnName As String, objValue As Object)
      If Not dt.Columns.Contains(strColumnName) Then dt.Columns.Add(strColumnName, If(objValue Is Nothing, GetType(Object), objValue.GetType))
      For Each dr As DataRow In dt.Rows
        dr(strColumnName) = If(objValue, DBNull.Value)
      Next
    End Sub

    ''' <summary>
    ''' Trims the text of a column and, with intMaxLength &gt;= 0, cuts it to that length.
    ''' </summary>
    Public Shared Sub TrimColumn(dt As DataTable, strColumnName As String, Optional intMaxLength As Integer = -1)
      For Each dr As DataRow In dt.Rows
        If TypeOf dr(strColumnName) Is DBNull Then Continue For
        Dim s As String = dr(strColumnName).ToString.Trim
        If intMaxLength >= 0 AndAlso s.Length > intMaxLength Then s = s.Substring(0, intMaxLength)
        dr(strColumnName) = s
      Next
    End Sub

    Public Shared Function GetColumnNamesAsStringList(dt As DataTable) As List(Of String)
      Dim list As New List(Of String)
      For Each col As DataColumn In dt.Columns
        list.Add(col.ColumnName)
      Next
      Return list
    End Function

    Public Shared Function GetColumnsAsStringList(dt As DataTable) As List(Of String)
      Return GetColumnNamesAsStringList(dt)
    End Function

    ''' <summary>
    ''' The columns of dtA (in its order) that dtB also has.
    ''' </summary>
    Public Shared Function GetIntersectingColumnList(dtA As DataTable, dtB As DataTable) As List(Of String)
      Return GetColumnNamesAsStringList(dtA).FindAll(Function(s) dtB.Columns.Contains(s))
    End Function

    ''' <summary>
    ''' The non-null values of a column as integers.
    ''' </summary>
    Public Shared Function GetIntegerColumn(dt As DataTable, strColumnName As String, ByRef strError As String) As List(Of Integer)
      strError = String.Empty
      If Not HasColumn(dt, strColumnName) Then
        strError = "Column '" & strColumnName & "' does not exist"
        Return Nothing
      End If
      Dim list As New List(Of Integer)
      Try
        For Each dr As DataRow In dt.Rows
          If Not TypeOf dr(strColumnName) Is DBNull Then list.Add(CInt(dr(strColumnName)))
        Next
      Catch ex As Exception
        strError = ex.Message
        Return Nothing
      End Try
      Return list
    End Function

    ''' <summary>
    ''' The values of a column as text (null as ""); optionally without repeats, sorted, without
    ''' empty values.
    ''' </summary>
    Public Shared Function GetStringColumn(dt As DataTable, strColumnName As String, Optional boolUnique As Boolean = False, Optional boolSort As Boolean = False, Optional boolSkipEmpty As Boolean = False, Optional ByRef strError As String = "") As List(Of String)
      strError = String.Empty
      If Not HasColumn(dt, strColumnName) Then
        strError = "Column '" & strColumnName & "' does not exist"
        Return New List(Of String)
      End If
      Dim list As New List(Of String)
      For Each dr As DataRow In dt.Rows
        Dim s As String = dr(strColumnName).ToString
        If boolSkipEmpty AndAlso s = "" Then Continue For
        If boolUnique AndAlso list.Contains(s) Then Continue For
        list.Add(s)
      Next
      If boolSort Then list.Sort()
      Return list
    End Function

    ''' <summary>
    ''' For each row of dt, finds the row of lookupTable whose strLookupKeyColumn equals the row's
    ''' strKeyColumn and writes its strLookupValueColumn into strTargetColumn (added when missing).
    ''' Returns the error, or "" when every row was found.
    ''' </summary>
    Public Shared Function Join(dt As DataTable, strKeyColumn As String, strTargetColumn As String, lookupTable As SwLookupTable, strLookupKeyColumn As String, strLookupValueColumn As String) As String
      If Not dt.Columns.Contains(strTargetColumn) Then dt.Columns.Add(strTargetColumn, lookupTable.DataTable.Columns(strLookupValueColumn).DataType)
      For Each dr As DataRow In dt.Rows
        Dim strError As String = String.Empty
        Dim drFound As DataRow = lookupTable.FindRow(strLookupKeyColumn, dr(strKeyColumn), strError)
        If strError <> String.Empty Then Return strError
        If drFound Is Nothing Then Return "No row with " & strLookupKeyColumn & " = '" & dr(strKeyColumn).ToString & "'"
        dr(strTargetColumn) = drFound(strLookupValueColumn)
      Next
      Return String.Empty
    End Function

    Public Shared Function SortIntoNewTable(dt As DataTable, strSort As String) As DataTable
      Dim dv As New DataView(dt)
      dv.Sort = strSort
      Return dv.ToTable
    End Function

    ''' <summary>
    ''' The table as CSV text: a heading line (with boolIncludeHeadings), then one line per row.
    ''' Values are quoted where they hold a comma, quote or line break, or always with boolQuoteAll.
    ''' listColumnNames picks and orders the columns (Nothing: all).
    ''' </summary>
    Public Shared Function ToCsvString(dt As DataTable, Optional boolQuoteAll As Boolean = False, Optional listColumnNames As List(Of String) = Nothing, Optional boolIncludeHeadings As Boolean = True) As String
      If listColumnNames Is Nothing Then listColumnNames = GetColumnNamesAsStringList(dt)
      Dim fnCsv As Func(Of String, String) = Function(s) If(boolQuoteAll OrElse s.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0, """" & s.Replace("""", """""") & """", s)
      Dim sb As New StringBuilder
      If boolIncludeHeadings Then sb.Append(String.Join(",", listColumnNames.ConvertAll(Function(s) fnCsv(s)))).Append(vbCrLf)
      For Each dr As DataRow In dt.Rows
        sb.Append(String.Join(",", listColumnNames.ConvertAll(Function(c) fnCsv(dr(c).ToString)))).Append(vbCrLf)
      Next
      Return sb.ToString
    End Function

  End Class

End Namespace
