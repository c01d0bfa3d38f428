' Subclasses CheckedListBox so that it keeps its own list of checked items, and adds shared
' helpers that check, count, read and join the items of any CheckedListBox. OnItemCheck runs
' before the control's checked state changes. It rebuilds the list from CheckedItems, applies the
' pending change, and stores the result through the private setter. That setter raises
' OnAfterItemChecked, so handlers can read the new selection at once. The shared readers use that
' stored list when given this exact type; for other list boxes they combine the current checked
' state with an optional pending ItemCheckEventArgs.
Option Explicit On
Option Strict On

Imports System.Windows.Forms

Namespace Aldenor.Windows.Forms
''' <summary>
''' This object holds a list of all selected items, so they can be sent to the next window even if they are not visible (loaded in the CheckedItems collection).
''' </summary>
Public Class SwCheckedListBox
    Inherits CheckedListBox

    ''' <summary>
    ''' Holds the checked items as they will be after the pending check change; it is replaced, not
    ''' edited, on each OnItemCheck.
    ''' </summary>
    Private _SelectedItemsList As New List(Of Object)
    Public Property GetSelectedItems As List(Of Object)
        Get
            Return _SelectedItemsList
        End Get
        Private Set(value As List(Of Object))
            _SelectedItemsList = value
            ' The event is raised every time the list is replaced. Its arguments carry index 0 and
            ' Indeterminate for both states, so handlers cannot tell from them which item changed
            ' and should read GetSelectedItems instead.
            RaiseEvent OnAfterItemChecked(Me, New ItemCheckEventArgs(0, CheckState.Indeterminate, CheckState.Indeterminate))
        End Set
    End Property

    Public Event OnAfterItemChecked(ByVal sender As Object, ByVal e As ItemCheckEventArgs)

    Public Sub New()
        MyBase.New()

    End Sub

    Protected Overrides Sub OnItemCheck(ByVal e As ItemCheckEventArgs)
        Dim listItems As New List(Of Object)
        ' During OnItemCheck, CheckedItems still shows the old state, so the copy taken here is
        ' the state before the change.
        For Each item As Object In CheckedItems
            listItems.Add(item)
        Next

        ' An item moving from Indeterminate to Checked is already in CheckedItems, so it is added
        ' only when it was Unchecked. This keeps it from appearing twice. A change to
        ' Indeterminate matches neither branch and leaves the list as it is. For example, with A
        ' checked, checking C gives [A, C].
        If e.NewValue = CheckState.Checked AndAlso e.CurrentValue = CheckState.Unchecked Then
            listItems.Add(Items(e.Index))
        ElseIf e.NewValue = CheckState.Unchecked Then
            If listItems.IndexOf(Items(e.Index)) >= 0 Then
                ' Remove takes out only the first entry equal to the item.
                listItems.Remove(Items(e.Index))
            End If
        End If

        ' The list is stored, and the event raised, before the base call raises ItemCheck, so
        ' ItemCheck handlers already see the updated GetSelectedItems.
        GetSelectedItems = listItems
        MyBase.OnItemCheck(e)

    End Sub
    Private Sub HandleItemChecked(sender As Object, e As ItemCheckEventArgs)

    End Sub

    ''' <summary>
    ''' Returns the count as it will be after the pending change in e. Any NewValue other than
    ''' Checked, including Indeterminate, subtracts one. For example, 3 checked items plus a change
    ''' to Checked gives 4. Without e, it is the current CheckedIndices count.
    ''' </summary>
    Public Shared Function GetCheckedItemCount(lbx As CheckedListBox, Optional e As ItemCheckEventArgs = Nothing) As Integer
        Dim intReturn As Integer = lbx.CheckedIndices.Count
        If e IsNot Nothing Then
            If e.NewValue = CheckState.Checked Then
                intReturn = intReturn + 1
            Else
                intReturn = intReturn - 1
            End If
        End If
        Return intReturn

    End Function
    Public Shared Sub SetAllCheckState(lbx As CheckedListBox, state As CheckState)
        For i As Integer = 0 To lbx.Items.Count - 1
            lbx.SetItemCheckState(i, state)
        Next
    End Sub
    Public Shared Sub SetAllChecked(lbx As CheckedListBox, boolCheckedValue As Boolean)
        For i As Integer = 0 To lbx.Items.Count - 1
            lbx.SetItemChecked(i, boolCheckedValue)
        Next
    End Sub
    Public Shared Sub SetValueChecked(lbx As CheckedListBox, strValue As String)
        For i As Integer = 0 To lbx.Items.Count - 1
            ' This is an exact type test, so subclasses of SwListBoxItem take the reflection path
            ' below. Only the first match is checked, and other items keep their state.
            If lbx.Items(i).GetType = GetType(SwListBoxItem) Then
                If CType(lbx.Items(i), SwListBoxItem).ValueText = strValue Then
                    lbx.SetItemChecked(i, True)
                    Exit For
                End If
            Else
                ' If reading ValueText fails, for example because ToString is called on a Nothing
                ' value, the exception is swallowed and the item is skipped.
                Try
                    ' Dynamic type, no casting. Use reflection:
                    Dim itemType As Type = lbx.Items(i).GetType()
                    If itemType.GetProperty("ValueText") IsNot Nothing Then
                        Dim strItemValue As String = itemType.GetProperty("ValueText").GetValue(lbx.Items(i), Nothing).ToString()
                        If strItemValue = strValue Then
                            lbx.SetItemChecked(i, True)
                            Exit For
                        End If
                    End If
                Catch
                End Try
            End If
        Next
    End Sub
    ''' <summary>
    ''' Checks every SwListBoxItem whose ValueText is among the split values. Other item types are
    ''' ignored, and nothing is ever unchecked.
    ''' </summary>
    Public Shared Sub SetCheckedValues(lbx As CheckedListBox, strDelimitedValues As String, strDelimiter As String)
        Dim listValues As List(Of String) = Types.SwString.StrSplitToList(strDelimitedValues, strDelimiter)
        For i As Integer = 0 To lbx.Items.Count - 1
            If lbx.Items(i).GetType = GetType(SwListBoxItem) Then
                If listValues.IndexOf(CType(lbx.Items(i), SwListBoxItem).ValueText) >= 0 Then
                    lbx.SetItemChecked(i, True)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Compares each item's ToString with the split values, so it works on plain string items. Like
    ''' SetCheckedValues, it only adds checks.
    ''' </summary>
    Public Shared Sub SetCheckedItems(lbx As CheckedListBox, strDelimitedValues As String, strDelimiter As String)
        Dim listValues As List(Of String) = Types.SwString.StrSplitToList(strDelimitedValues, strDelimiter)
        For i As Integer = 0 To lbx.Items.Count - 1
            If listValues.IndexOf(lbx.Items(i).ToString) >= 0 Then
                lbx.SetItemChecked(i, True)
            End If
        Next
    End Sub
    Public Shared Function CheckStringItem(lbx As CheckedListBox, strValueToCheck As String, boolChecked As Boolean) As Boolean
        ' FindStringExact ignores case and returns the first match, or -1 when there is none, in
        ' which case the method returns False without changing anything.
        Dim i As Integer = lbx.FindStringExact(strValueToCheck)
        If i = -1 Then
            Return False
        End If

        lbx.SetItemChecked(i, boolChecked)
        Return True

    End Function
    Public Shared Function GetCheckedItemsAsList(lbx As CheckedListBox, Optional e As ItemCheckEventArgs = Nothing) As List(Of Object)
        Dim listReturn As New List(Of Object)

        If e Is Nothing Then
            ' For exactly SwCheckedListBox, this returns the control's own stored list instance,
            ' not a copy. The stored list already includes any pending change.
            If lbx.GetType = GetType(SwCheckedListBox) Then
                listReturn = CType(lbx, SwCheckedListBox).GetSelectedItems
            Else
                For Each item As Object In lbx.CheckedItems
                    listReturn.Add(item)
                Next
            End If
        Else
            ' With e, since we use "OnItemCheck", the value is not yet changed.
            If lbx.GetType = GetType(SwCheckedListBox) Then
                listReturn = CType(lbx, SwCheckedListBox).GetSelectedItems
            Else
                ' For other list boxes, the pending item takes its state from e. Every other index
                ' uses CheckedIndices, which also counts Indeterminate items, while a pending
                ' Indeterminate counts as not checked.
                Dim indices As CheckedListBox.CheckedIndexCollection = lbx.CheckedIndices
                Dim intLoopI As Integer
                For intLoopI = 0 To lbx.Items.Count - 1
                    Dim isChecked As Boolean = False
                    If e.Index = intLoopI Then
                        ' The item to be changed now:
                        isChecked = (e.NewValue = CheckState.Checked)
                    Else
                        isChecked = indices.Contains(intLoopI)
                    End If

                    If isChecked Then
                        listReturn.Add(lbx.Items(intLoopI))
                    End If
                Next
            End If
        End If

        Return listReturn
    End Function
    Public Shared Function GetCheckedItemsAsStringList(lbx As CheckedListBox, Optional e As ItemCheckEventArgs = Nothing) As List(Of String)
        Dim listReturn As New List(Of String)

        For Each item As Object In GetCheckedItemsAsList(lbx, e)
            listReturn.Add(item.ToString)
        Next

        Return listReturn

    End Function
    ''' <summary>
    ''' Items that are not exactly SwListBoxItem are left out, so the result can be shorter than the
    ''' checked count.
    ''' </summary>
    Public Shared Function GetCheckedItemValuesAsStringList(lbx As CheckedListBox, Optional e As ItemCheckEventArgs = Nothing) As List(Of String)
        Dim listReturn As New List(Of String)

        For Each item As Object In GetCheckedItemsAsList(lbx, e)
            If item.GetType = GetType(SwListBoxItem) Then
                listReturn.Add(CType(item, SwListBoxItem).ValueText)
            End If
        Next

        Return listReturn

    End Function
    Public Shared Function GetCheckedItemsAsDelimiterSeparatedString(lbx As CheckedListBox, strSeparator As String, Optional e As ItemCheckEventArgs = Nothing) As String
        Dim listValues As List(Of String) = GetCheckedItemsAsStringList(lbx, e)
        ' The separator goes between the ToString texts of the checked items, in list order.
        Return Types.SwList.Join(listValues, strSeparator, "", "")
    End Function

    Public Shared Function GetCheckedItemValuesAsDelimiterSeparatedString(lbx As CheckedListBox, strSeparator As String, Optional e As ItemCheckEventArgs = Nothing) As String
        Dim listValues As New List(Of String)

        For Each item As Object In GetCheckedItemsAsList(lbx, e)
            If item.GetType = GetType(SwListBoxItem) Then
                listValues.Add(CType(item, SwListBoxItem).ValueText)
            End If
        Next

        Return Types.SwList.Join(listValues, strSeparator, "", "")

    End Function
    Public Shared Sub AddRange(lbx As CheckedListBox, listValues As List(Of String))
        For Each strValue As String In listValues
            lbx.Items.Add(strValue)
        Next
    End Sub

End Class
End Namespace
