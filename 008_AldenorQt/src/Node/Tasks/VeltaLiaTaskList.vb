' Keeps a node's task and note entries as a list and adds lookups, filters and display-order
' helpers. Each lookup scans in list order and returns the first match or Nothing. The checklist
' lookup always skips tasks marked Deleted, the name lookup skips them unless asked, and the id
' lookup never skips them. Display order is kept by numbering zero entries past the current
' maximum and by sorting with the nested comparer.
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Types

Namespace Node.Tasks
    Public Class VeltaLiaTaskList
        Inherits List(Of VeltaLiaTaskNode)
        ''' <summary>
        ''' Matches on TaskId alone, so a task marked Deleted is still found; the manager's sync
        ''' uses this to pair client and server copies by id.
        ''' </summary>
        Public Function FindById(ByVal intTaskId As Integer) As VeltaLiaTaskNode
            For Each t In Me
                If t.TaskId.Value = intTaskId Then
                    Return t
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Deleted tasks are skipped unless boolSearchDeleted is True; Description must equal
        ''' strName exactly.
        ''' </summary>
        Public Function FindByName(ByVal strName As String, Optional ByVal boolSearchDeleted As Boolean = False) As VeltaLiaTaskNode
            For Each t In Me
                If (t.TaskStatus.Value <> VeltaLiaTaskSynchStatus.Deleted OrElse boolSearchDeleted = True) Then
                    If t.Description.Value = strName Then
                        Return t
                    End If
                End If
            Next
            Return Nothing
        End Function

        Public Function FindByChecklistItemId(ByVal intChecklistItemId As Integer) As VeltaLiaTaskNode
            For Each t In Me
                If t.TaskStatus.Value <> VeltaLiaTaskSynchStatus.Deleted Then
                    If t.ChecklistItemId.Value = intChecklistItemId Then
                        Return t
                    End If
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The result holds the same node objects, so edits made through it show up in this list.
        ''' </summary>
        Public Function GetVirtualTasks() As VeltaLiaTaskList
            Dim result As New VeltaLiaTaskList
            For Each t In Me
                If t.IsVirtualTask.Value = True Then
                    result.Add(t)
                End If
            Next
            Return result
        End Function

        ''' <summary>
        ''' Uses Contains to skip parents already collected, so parents appear in the order of their
        ''' first task.
        ''' </summary>
        Public Function UniqueParentNodeList() As VeltaLiaGraphNodeList
            Dim result As New VeltaLiaGraphNodeList
            For Each t In Me
                If result.Contains(t.ParentNode) = False Then
                    result.Add(t.ParentNode)
                End If
            Next
            Return result
        End Function

        Public Function GetMergedTask() As VeltaLiaTaskNode
            'This will create a summary task that represents the bulk of the tasks in the list
            If Me.Count = 0 Then Return Nothing
            ' Only these six fields are merged; the rest keep whatever a new VeltaLiaTaskNode
            ' starts with.
            Dim result As New VeltaLiaTaskNode
            result.IsTask.Value = Me(0).IsTask.Value
            result.Description.Value = Me(0).Description.Value
            result.Status.Value = Me(0).Status.Value
            result.Priority.Value = Me(0).Priority.Value
            result.AssignedTo.Value = Me(0).AssignedTo.Value
            result.DueDate.Value = Me(0).DueDate.Value
            ' A field keeps the first entry's value only while later entries agree, and the first
            ' mismatch blanks it. Example: priorities 2, 2, 3 give 2, then 2, then 0. IsTask ends
            ' False if any entry is a note.
            For i = 1 To Me.Count - 1
                Dim taskNode As VeltaLiaTaskNode
                taskNode = Me(i)
                If taskNode.IsTask.Value = False Then result.IsTask.Value = False
                If taskNode.Description.Value <> result.Description.Value Then result.Description.Value = String.Empty
                If taskNode.Status.Value <> result.Status.Value Then result.Status.Value = String.Empty
                If taskNode.Priority.Value <> result.Priority.Value Then result.Priority.Value = 0
                If taskNode.AssignedTo.Value <> result.AssignedTo.Value Then result.AssignedTo.Value = String.Empty
                If taskNode.DueDate.Value <> result.DueDate.Value Then result.DueDate.Value = SwDate.EmptyDate
            Next
            Return result
        End Function

        ''' <summary>
        ''' An entry with IsTask False counts as a note; an empty list gives False.
        ''' </summary>
        Public Function ContainsAnyNotes() As Boolean
            For Each t In Me
                If t.IsTask.Value = False Then
                    Return True
                End If
            Next
            Return False
        End Function

        'With this list of tasks - find the largest displayorder value
        Public Function MaxDisplayOrder() As Integer
            ' Starting from 0 means an empty list, or one with only zero or negative orders,
            ' yields 0.
            Dim result As Integer = 0
            Dim t As VeltaLiaTaskNode
            For Each t In Me
                result = Math.Max(result, t.DisplayOrder.Value)
            Next
            Return result
        End Function

        'Any tasks in this list with a display order of 0 will be given a number
        Public Function FillInDisplayOrder() As Boolean
            Dim result As Boolean = False
            ' Example: orders 3, 0, 5, 0 give a maximum of 5, so the zeros become 6 and 7 in list
            ' order. The newer LastModifiedDate makes each renumbered task count as modified for
            ' upload, and True tells the caller to save.
            Dim intCount As Integer = MaxDisplayOrder()
            For Each t In Me
                If t.DisplayOrder.Value = 0 Then
                    t.LastUpdated.Value = Date.Now
                    t.LastModifiedDate.Value = Date.Now
                    intCount += 1
                    t.DisplayOrder.Value = intCount
                    result = True
                End If
            Next
            Return result
        End Function

        Public Function Clone() As VeltaLiaTaskList
            Dim result As New VeltaLiaTaskList
            For Each t In Me
                result.Add(t)
            Next
            Return result
        End Function

        Public Sub SortByDisplayOrder()
            ' List.Sort is not stable, so tasks with equal DisplayOrder may end up in any relative
            ' order.
            Me.Sort(New DisplayOrderComparer)
        End Sub

        Public Class DisplayOrderComparer
            Implements IComparer(Of VeltaLiaTaskNode)
            Public Function Compare(ByVal x As VeltaLiaTaskNode, ByVal y As VeltaLiaTaskNode) As Integer Implements System.Collections.Generic.IComparer(Of VeltaLiaTaskNode).Compare
                Return SwInteger.CompareGood(x.DisplayOrder.Value, y.DisplayOrder.Value)
            End Function
        End Class
    End Class
End Namespace
