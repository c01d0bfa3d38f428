' Holds the per-column indexes of a SwLookupTable in a VB Collection keyed by column name.
' SwLookupTable creates a fresh instance whenever its data source changes, adds each built index
' under its column name and fetches it again by that name. A Nothing result from the string Item
' tells CreateIndex that an index still has to be built. Failures surface as returned messages or
' Booleans rather than exceptions.
Namespace Aldenor.Data
  Public Class SwLookupTableIndexCollection
    Implements System.Collections.IEnumerable

    ''' <summary>
    ''' Positions are 1-based; string keys match without regard to case, so column names differing
    ''' only in case share one entry.
    ''' </summary>
    Private mcoll As New Collection

    Public ReadOnly Property Count() As Integer
      Get
        Count = mcoll.Count
      End Get
    End Property

    'Add item to collection 
    Public Overloads Function Add(ByVal objItem As SwLookupTableIndex) As String
      Dim strError As String = String.Empty

      If (objItem Is Nothing) Then Return "Item cannot be null"

      Try
        mcoll.Add(objItem)
      Catch ex As Exception
        strError = ex.Message
      End Try

      Return strError

    End Function

    'Add item to collection passing its key 
    Public Overloads Function Add(ByVal objItem As SwLookupTableIndex, ByVal strKey As String) As String
      ' A key already present makes Collection.Add throw; its message is returned and the existing
      ' index stays in place.
      Dim strError As String = String.Empty

      If (objItem Is Nothing) Then Return "Item cannot be null"

      Try
        mcoll.Add(objItem, strKey)
      Catch ex As Exception
        strError = ex.Message
      End Try

      Return strError

    End Function

    ''' <summary>
    ''' Compares references and removes only the first match.
    ''' </summary>
    Public Overloads Function Remove(ByVal objItem As SwLookupTableIndex) As Boolean
      ' Just loop through the collection until found.
      ' Slower but collection O(1) access time does not matter since this is not a lookup table.
      'Remove this object/properties from collection 
      Dim intMax As Integer = mcoll.Count

      For i As Integer = 1 To intMax
        If DirectCast(mcoll.Item(i), SwLookupTableIndex) Is objItem Then
          mcoll.Remove(i)
          Return True
        End If
      Next

      Return False
    End Function

    ''' <summary>
    ''' An unknown key makes Collection.Remove throw, which is returned as False.
    ''' </summary>
    Public Overloads Function Remove(ByVal strKey As String) As Boolean
      Try
        mcoll.Remove(strKey)
        Return True
      Catch ex As Exception
        Return False
      End Try
    End Function

    ''' <summary>
    ''' Positions of 0 or below, or past Count, return Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As SwLookupTableIndex
      Get
        If intIndex <= 0 Or intIndex > mcoll.Count Then
          Item = Nothing
        Else
          Item = DirectCast(mcoll.Item(intIndex), SwLookupTableIndex)
        End If
      End Get
    End Property

    Default Public ReadOnly Property Item(ByVal strKey As String) As SwLookupTableIndex
      Get
        Try
          ' Checking Contains first avoids the exception Collection.Item raises for an unknown
          ' key; the Catch still maps any other failure to Nothing.
          If Not mcoll.Contains(strKey) Then Return Nothing

          Return DirectCast(mcoll.Item(strKey), SwLookupTableIndex)
        Catch ex As Exception
          Return Nothing
        End Try

      End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
      GetEnumerator = mcoll.GetEnumerator
    End Function

  End Class
End Namespace
