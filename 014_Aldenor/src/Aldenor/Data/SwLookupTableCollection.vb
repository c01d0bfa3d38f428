' Holds named lookup tables in a VB Collection and can load missing ones on demand. A lookup by
' name checks the collection first. On a miss, the LoadTableCallback delegate, if set, is asked
' for the table, which is then stored under the requested name so later lookups find it cached.
' Add and Remove report failure through a returned message or Boolean instead of throwing.
Namespace Aldenor.Data
  Public Class SwLookupTableCollection
    Implements System.Collections.IEnumerable

    ''' <summary>
    ''' Positions are 1-based, and string keys are compared without regard to case.
    ''' </summary>
    Private mcoll As New Collection

    Public ReadOnly Property Count() As Integer
      Get
        Count = mcoll.Count
      End Get
    End Property

    ''' <summary>
    ''' Receives the requested table name and returns the loaded table, or Nothing when it cannot
    ''' supply one.
    ''' </summary>
    Public Delegate Function LoadTableCallbackDelegate(strTableName As String) As SwLookupTable

    Private mdelegateLoadTableCallBack As LoadTableCallbackDelegate

    Public Property LoadTableCallback() As LoadTableCallbackDelegate
      Get
        Return mdelegateLoadTableCallBack
      End Get
      Set(ByVal value As LoadTableCallbackDelegate)
        mdelegateLoadTableCallBack = value
      End Set
    End Property

    Public Function Add(ByVal objItem As SwLookupTable) As String
      Dim strError As String = String.Empty

      If (objItem Is Nothing) Then Return "Item cannot be null"

      Try
        mcoll.Add(objItem)
      Catch ex As Exception
        strError = ex.Message
      End Try

      Return strError

    End Function

    ''' <summary>
    ''' A duplicate or rejected key is reported as the exception's message; an empty string means
    ''' the table was added.
    ''' </summary>
    Public Function Add(ByVal objItem As SwLookupTable, ByVal strKey As String) As String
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
    ''' Matches by reference, so a different instance is never removed; only the first occurrence is
    ''' taken out.
    ''' </summary>
    Public Function Remove(ByVal objItem As SwLookupTable) As Boolean
      ' Just loop through the collection until found.
      ' Slower but collection O(1) access time does not matter since this is not a lookup table.
      Dim intMax As Integer = mcoll.Count

      For i As Integer = 1 To intMax
        If DirectCast(mcoll.Item(i), SwLookupTable) Is objItem Then
          mcoll.Remove(i)
          Return True
        End If
      Next

      Return False
    End Function

    ''' <summary>
    ''' Collection.Remove throws for an unknown key, which is turned into False here.
    ''' </summary>
    Public Function Remove(ByVal strKey As String) As Boolean
      Try
        mcoll.Remove(strKey)
        Return True
      Catch ex As Exception
        Return False
      End Try
    End Function

    ''' <summary>
    ''' Positions start at 1; 0, negatives or values past Count give Nothing rather than an
    ''' exception.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal intIndex As Integer) As SwLookupTable
      Get
        If intIndex <= 0 Or intIndex > mcoll.Count Then
          Item = Nothing
        Else
          Item = DirectCast(mcoll.Item(intIndex), SwLookupTable)
        End If
      End Get
    End Property

    Default Public ReadOnly Property Item(ByVal strTableName As String) As SwLookupTable
      Get
        If mcoll.Contains(strTableName) Then
          Return DirectCast(mcoll.Item(strTableName), SwLookupTable)
        Else
          ' Table appears to not be loaded.  Try to load it with delegate callback (if supplied)
          If LoadTableCallback IsNot Nothing Then
            Dim tblNew As SwLookupTable = LoadTableCallback.Invoke(strTableName)
            ' A Nothing result from the loader is not cached, so the loader runs again on the next
            ' request for that name.
            If tblNew Is Nothing Then Return Nothing

            ' The message from Add is not checked; the loaded table is returned even if storing it
            ' failed.
            Me.Add(tblNew, strTableName)

            Return tblNew
          Else
            Return Nothing
          End If
        End If
      End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
      GetEnumerator = mcoll.GetEnumerator
    End Function

  End Class
End Namespace
