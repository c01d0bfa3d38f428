' Shared helpers for string, integer and long lists: copying, membership tests, delimited joining
' and parsing, de-duplication, reflection-based conversion to a DataTable, sorting by length and
' conversion to a queue. Each method is static and self-contained, so there is no shared state and
' no required call order. The array overloads turn the array into a list and reuse the list logic.
' The parsing helpers split on one character, skip blank entries, and drop any value equal to the
' MinValue fallback handed to the parser.
Imports System.Reflection
Imports Aldenor.Data

Namespace Aldenor.Types
Public Class SwList

    Public Shared Function Clone(ByVal list As List(Of String)) As List(Of String)
        ' Builds a new list holding the same string references, so adding to or removing from the
        ' clone leaves the caller's list unchanged.
        Dim listClone As New List(Of String)
        For Each strItem As String In list
            listClone.Add(strItem)
        Next
        Return listClone
    End Function

    Public Shared Function ContainsCaseInsensitive(ByVal list As List(Of String), ByVal strFind As String) As Boolean
        ' Lowers the search text and matches it against the list as returned by the ToLower
        ' extension on the list.
        Return list.ToLower().Contains(strFind.ToLower())
    End Function

    Public Shared Function ContainsCaseInsensitive(ByVal strList() As String, ByVal strFind As String) As Boolean
        ' Converts the array to a list so the case-insensitive matching in the list overload
        ' applies.
        Return ContainsCaseInsensitive(strList.ToList(), strFind)
    End Function

    Public Shared Function Contains(ByVal strList() As String, ByVal strFind As String) As Boolean
        Return strList.ToList().Contains(strFind)
    End Function

    'Joins items in a list, wrapping each item in the specified prefix and suffix strings. 
    Public Shared Function Join(ByVal list As IEnumerable(Of String), ByVal strSeparator As String, Optional ByVal strItemPrefix As String = "", Optional ByVal strItemSuffix As String = "") As String
        Dim sb As New Text.StringBuilder
        For Each strItem As String In list
            ' The separator is added only once the builder holds text. With an empty prefix and
            ' suffix, an empty first item leaves the builder empty, so {"", "a"} joined by ","
            ' gives "a".
            If sb.Length > 0 Then sb.Append(strSeparator)
            ' Example: {"a","b"} with separator ", ", prefix "[" and suffix "]" yields "[a], [b]".
            sb.Append(strItemPrefix & strItem & strItemSuffix)
        Next
        Return sb.ToString
    End Function

    Public Shared Function Join(ByVal list As IEnumerable(Of Integer), ByVal strSeparator As String, Optional ByVal strItemPrefix As String = "", Optional ByVal strItemSuffix As String = "") As String
        Dim sb As New Text.StringBuilder
        For Each intItem As Integer In list
            If sb.Length > 0 Then sb.Append(strSeparator)
            ' A number never turns into empty text, so every item after the first is preceded by
            ' the separator.
            sb.Append(strItemPrefix & intItem.ToString() & strItemSuffix)
        Next
        Return sb.ToString
    End Function

    Public Shared Function Join(ByVal list As IEnumerable(Of Long), ByVal strSeparator As String, Optional ByVal strItemPrefix As String = "", Optional ByVal strItemSuffix As String = "") As String
        Dim sb As New Text.StringBuilder
        For Each lngItem As Long In list
            If sb.Length > 0 Then sb.Append(strSeparator)
            sb.Append(strItemPrefix & lngItem.ToString() & strItemSuffix)
        Next
        Return sb.ToString
    End Function

    Public Shared Function UniqueValues(listStrings As IEnumerable(Of String)) As List(Of String)
        Dim listStringsUnique As New List(Of String)
        For Each strItem As String In listStrings
            ' Keeps the first occurrence and the original order. Matching is exact, so "A" and "a"
            ' are both kept. Each item is checked against every item already kept.
            If listStringsUnique.Contains(strItem) Then Continue For
            listStringsUnique.Add(strItem)
        Next
        Return listStringsUnique
    End Function

    Public Shared Function UniqueValues(Of T)(list As List(Of T)) As List(Of T)
        Dim listObjectsUnique As New List(Of T)
        For Each itemObject As T In list
            ' Equality uses the type's default comparer, so reference types without an Equals
            ' override are de-duplicated by reference.
            If listObjectsUnique.Contains(itemObject) Then Continue For
            listObjectsUnique.Add(itemObject)
        Next
        Return listObjectsUnique
    End Function

    Public Shared Function Repeat(ByVal str As String, ByVal intItemCount As Integer) As List(Of String)
        Dim listRepeatedStrings As New List(Of String)
        ' A count of zero or less skips the loop and returns an empty list.
        For intItem As Integer = 1 To intItemCount
            listRepeatedStrings.Add(str)
        Next
        Return listRepeatedStrings
    End Function

    Public Shared Function ListToDataTable(Of T)(ByVal listItems As List(Of T)) As DataTable
        Dim type As Type = GetType(T)
        Dim dt As New DataTable
        ' Get all the properties.
        Dim properties() As PropertyInfo = type.GetProperties()
        For Each info As PropertyInfo In properties
            dt.Columns.Add(info.Name, info.PropertyType)
        Next
        Dim fields() As FieldInfo = type.GetFields()
        For Each info As FieldInfo In fields
            If Not info.IsPublic Then Continue For
            ' A public field whose name is already used by a property column gets no column of its
            ' own.
            If dt.Columns.Contains(info.Name) Then Continue For
            dt.Columns.Add(info.Name, info.FieldType)
        Next
        ' The extra "Object" column keeps the source item, so rows can be mapped back to their
        ' objects.
        dt.Columns.Add("Object", type)
        For Each itemData As T In listItems
            Dim row As DataRow = dt.NewRow()
            properties = type.GetProperties()
            For Each info As PropertyInfo In properties
                ' Cells are filled by column name. Property values are read without an index
                ' argument.
                row(info.Name) = info.GetValue(itemData, Nothing)
            Next
            fields = type.GetFields()
            For Each info As FieldInfo In fields
                row(info.Name) = info.GetValue(itemData)
            Next
            ' Stores the item itself alongside its copied member values.
            row("Object") = itemData
            dt.Rows.Add(row)
        Next
        Return dt
    End Function

    Public Shared Function FindCommonValues(ByVal listA As List(Of Integer), ByVal listB As List(Of Integer)) As List(Of Integer)
        Dim listC As New List(Of Integer)
        For Each intValue As Integer In listA
            ' Keeps listA's order and duplicates: A={1,1,2} and B={1} give {1,1}.
            If listB.Contains(intValue) Then listC.Add(intValue)
        Next
        Return listC
    End Function

    Public Shared Sub SortByStringLength(ByVal list As List(Of String))
        ' Sorts the caller's list in place, ordered by string length through StringLengthComparer.
        list.Sort(New StringLengthComparer)
    End Sub

#Disable Warning IDE0060 ' Remove unused parameter
    Public Shared Function IntegerListStringToList(strIntegerList As String, Optional strDelimeter As String = ";", Optional boolIgnoreZeroValues As Boolean = False) As List(Of Integer)
        Dim listResult As New List(Of Integer)
        ' Only the first character of the delimiter is used, so ";," splits on ';' alone. An empty
        ' delimiter has no first character and fails here.
        Dim arrStringIds() As String = strIntegerList.Split(strDelimeter(0))
        For Each str As String In arrStringIds
#Enable Warning IDE0060 ' Remove unused parameter
            If str.Trim() = String.Empty Then Continue For
            Dim intItemId As Integer = SwInteger.Parse(str, Integer.MinValue, "")
            ' A value equal to the fallback passed to Parse is skipped rather than added.
            If intItemId = Integer.MinValue Then Continue For
            ' Example: "3;;0;7" gives {3,0,7}, or {3,7} when boolIgnoreZeroValues is True.
            If intItemId = 0 AndAlso boolIgnoreZeroValues Then Continue For
            listResult.Add(intItemId)
        Next
        Return listResult
    End Function

#Disable Warning IDE0060 ' Remove unused parameter
    Public Shared Function LongListStringToList(strLongList As String, Optional strDelimeter As String = ";", Optional boolIgnoreZeroValues As Boolean = False) As List(Of Long)
        Dim listResult As New List(Of Long)
        Dim arrStringIds() As String = strLongList.Split(strDelimeter(0))
        For Each str As String In arrStringIds
#Enable Warning IDE0060 ' Remove unused parameter
            If str.Trim() = String.Empty Then Continue For
            Dim intItemId As Long = SwLong.Parse(str, Long.MinValue, "", False)
            ' Uses the same rules as the integer version, with Long.MinValue as the skipped
            ' fallback.
            If intItemId = Long.MinValue Then Continue For
            If intItemId = 0 AndAlso boolIgnoreZeroValues Then Continue For
            listResult.Add(intItemId)
        Next
        Return listResult
    End Function

    Public Shared Function StringListStringToList(ByVal strStringList As String, Optional strDelimeter As String = ";") As List(Of String)
        Dim listResult As New List(Of String)
        Dim arrStringIds() As String = strStringList.Split(strDelimeter(0))
        For Each str As String In arrStringIds
            If str.Trim() = String.Empty Then Continue For
            ' Entries are kept untrimmed, so "a; b" gives "a" and " b". Entries made only of
            ' whitespace are dropped.
            listResult.Add(str)
        Next
        Return listResult
    End Function

    Public Shared Sub SwapItems(Of T)(ByVal list As List(Of T), ByVal intIndex1 As Integer, ByVal intIndex2 As Integer)
        ' Holds the first item so it survives being overwritten. A bad index throws on a read
        ' before anything is written, so the list stays unchanged.
        Dim itemObject As T = list(intIndex1)
        list(intIndex1) = list(intIndex2)
        list(intIndex2) = itemObject
    End Sub

    Public Class StringLengthComparer
        Implements IComparer(Of String)

        Public Function Compare(x As String, y As String) As Integer Implements IComparer(Of String).Compare
            ' Compares only lengths, so strings of equal length count as equal.
            Return SwInteger.CompareGood(x.Length, y.Length)
        End Function

    End Class

    Public Shared Function FindStringWithSubstring(ByVal listStrings As List(Of String), ByVal strSubstring As String, ByVal boolCaseSensitive As Boolean) As String
        For Each strItem As String In listStrings
            If boolCaseSensitive Then
                ' Returns the first item that matches, in list order.
                If strItem.Contains(strSubstring) Then Return strItem
            Else
                If strItem.ToLower().Contains(strSubstring.ToLower()) Then Return strItem
            End If
        Next
        ' String.Empty means that no item contained the substring.
        Return String.Empty
    End Function

    Public Shared Function FromStringArray(ByVal arr As IEnumerable(Of String)) As List(Of String)
        Dim list As New List(Of String)
        ' Copies the elements into a new list.
        list.AddRange(arr)
        Return list
    End Function

    Public Shared Function ToQueue(Of T)(ByVal list As List(Of T)) As Queue(Of T)
        Dim q As New Queue(Of T)
        For Each i As T In list
            ' Items are enqueued in list order, so the first Dequeue returns the list's first
            ' item.
            q.Enqueue(i)
        Next
        Return q
    End Function

End Class
End Namespace
