' Wraps a one-based Visual Basic Collection of schedule events behind typed members. Add reports
' problems as a returned message, empty on success, and lookups return Nothing instead of
' throwing, so callers check results rather than catch exceptions. For Each works through
' GetEnumerator, which hands out the inner collection's enumerator.
Namespace Aldenor.Applications.Console
Public Class SwConsoleScheduleEventCollection
   Implements IEnumerable

   Private mcoll As Collection

   Public Sub New()
      mcoll = New Collection
   End Sub

   Public ReadOnly Property Count As Integer
      Get
         Return (mcoll.Count)
      End Get
   End Property

   Public Overloads Function Add(ByVal objItem As SwConsoleScheduleEvent) As String
      Dim strError As String = String.Empty
      If objItem Is Nothing Then
         strError = "Item cannot be null"
         Return strError
      End If
      Try
         mcoll.Add(objItem)
      Catch ex As Exception
         strError = ex.Message
      End Try
      Return strError
   End Function

   Public Overloads Function Add(ByVal objItem As SwConsoleScheduleEvent, ByVal strKey As String) As String
      Dim strError As String = String.Empty
      If objItem Is Nothing Then
         strError = "Item cannot be null"
         Return strError
      End If
      Try
         ' A duplicate key makes Collection.Add throw; its message is returned and the item is not
         ' added.
         mcoll.Add(objItem, strKey)
      Catch ex As Exception
         strError = ex.Message
      End Try
      Return strError
   End Function

   ''' <summary>
   ''' Compares by reference, not by value, and removes only the first matching entry. The scan runs
   ''' from 1 to Count because Collection is one-based, and it returns straight after removing, so
   ''' the shift of later items cannot disturb the loop.
   ''' </summary>
   Public Overloads Function Remove(ByVal objItem As SwConsoleScheduleEvent) As Boolean
      Dim intCount As Integer = mcoll.Count
      For intCtr As Integer = 1 To intCount
         Dim objRemove As SwConsoleScheduleEvent = CType(mcoll.Item(intCtr), SwConsoleScheduleEvent)
         If objRemove Is objItem Then
            mcoll.Remove(intCtr)
            Return True
         End If
      Next
      Return False
   End Function

   Public Overloads Function Remove(ByVal strKey As String) As Boolean
      Try
         mcoll.Remove(strKey)
         Return True
      Catch ex As Exception
         Return False
      End Try
   End Function

   Default Public ReadOnly Property Item(ByVal intIndex As Integer) As SwConsoleScheduleEvent
      Get
         ' Valid positions run from 1 to Count; 0, negatives and anything past the end give
         ' Nothing.
         If intIndex <= 0 Or intIndex > mcoll.Count Then
            Return Nothing
         Else
            Return CType(mcoll.Item(intIndex), SwConsoleScheduleEvent)
         End If
      End Get
   End Property

   Default Public ReadOnly Property Item(ByVal strKey As String) As SwConsoleScheduleEvent
      Get
         ' A missing key makes the Collection throw, which is turned into Nothing here.
         Try
            Return CType(mcoll.Item(strKey), SwConsoleScheduleEvent)
         Catch ex As Exception
            Return Nothing
         End Try
      End Get
   End Property

   ''' <summary>
   ''' Returns an enumerator suitable for use in a For....Each statement. 
   ''' </summary>
   Public Function GetEnumerator() As System.Collections.IEnumerator Implements IEnumerable.GetEnumerator
      Return mcoll.GetEnumerator()
   End Function
End Class
End Namespace
