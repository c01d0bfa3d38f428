' Manages separators in tool-strip menus. It avoids appending a separator after another one, finds
' a menu item by text ignoring case, and drops or hides separators that lead, trail or follow
' another separator. RemoveSeparators deletes from a plain list. ShowHideSeparators first makes
' every separator available, then switches off the redundant ones, so it can be re-run after other
' items change visibility. All separator tests go through SwType.IsSameClassOrSubclass against
' ToolStripSeparator.
#Region " Imports "

Imports System.Windows.Forms
Imports Aldenor.Data

#End Region
Public Class SwToolStrip

#Region " Public Events "

#End Region

#Region " Properties "

#End Region

#Region " Methods "

    Public Shared Sub AddSeparatorToDropDownItems(
        mnuItem As ToolStripMenuItem)

        ' An empty drop-down gets no separator, so this method never makes one the first item.
        If mnuItem.DropDownItems.Count = 0 Then Return
        ' A separator is added only when the last item is not already one, so repeated calls
        ' between item groups still leave a single separator.
        If SwType.IsSameClassOrSubclass(
                                    mnuItem.DropDownItems( _
                                        mnuItem.DropDownItems.Count - 1), _
                                    GetType(ToolStripSeparator)) Then
            Return
        Else
            mnuItem.DropDownItems.Add(New ToolStripSeparator())
        End If

    End Sub

    Public Shared Function FindDropDownItemByText(
        mnuParent As ToolStripMenuItem,
        strMenuItemText As String) As ToolStripMenuItem

        If mnuParent Is Nothing Then
            Return Nothing
        End If

        For Each itemCurrent As ToolStripItem In mnuParent.DropDownItems
            ' Both sides are lower-cased for a case-insensitive match, and the first matching menu
            ' item is returned.
            If itemCurrent.Text.ToLower <> strMenuItemText.ToLower Then
                Continue For
            End If

            Dim mnuItem As ToolStripMenuItem
            mnuItem = TryCast(itemCurrent, ToolStripMenuItem)
            ' An item whose text matches but that is not a ToolStripMenuItem is skipped, and the
            ' search goes on.
            If mnuItem Is Nothing Then
                Continue For
            End If

            Return mnuItem
        Next

        Return Nothing

    End Function

    Public Shared Function ItemIsSeparator(
        mnuItem As ToolStripItem) As Boolean

        Return SwType.IsSameClassOrSubclass(mnuItem, GetType(ToolStripSeparator))
    End Function

    Public Shared Sub RemoveSeparators(
        listMenuItems As List(Of ToolStripItem))

        Dim bolLastSeparator As Boolean
        Dim listToRemove As List(Of ToolStripItem)
        Dim intIndex As Integer

        listToRemove = New List(Of ToolStripItem)

        ' Scans backwards, collecting trailing separators until the first non-separator. An empty
        ' list skips every loop.
        For intIndex = listMenuItems.Count - 1 To 0 Step -1
            If Not SwType.IsSameClassOrSubclass(listMenuItems(intIndex), _
                                                GetType(ToolStripSeparator)) Then
                Exit For
            End If

            listToRemove.Add(listMenuItems(intIndex))
        Next
        ' Removal happens between passes so indexes stay valid during each scan. The helper also
        ' clears listToRemove for the next pass.
        RemoveSeparators(listMenuItems, listToRemove)

        ' If the list was all separators, the trailing pass already emptied it and this loop does
        ' nothing.
        For intIndex = 0 To listMenuItems.Count - 1
            If Not SwType.IsSameClassOrSubclass(listMenuItems(intIndex),
                                                GetType(ToolStripSeparator)) Then
                Exit For
            End If

            listToRemove.Add(listMenuItems(intIndex))
        Next
        RemoveSeparators(listMenuItems, listToRemove)

        bolLastSeparator = False
        ' Keeps the first separator of each run and drops the rest. Example: [A, sep, sep, B] sets
        ' bolLastSeparator at index 1 and queues index 2, leaving [A, sep, B].
        For intIndex = 0 To listMenuItems.Count - 1
            If SwType.IsSameClassOrSubclass(listMenuItems(intIndex),
                                            GetType(ToolStripSeparator)) Then
                If bolLastSeparator Then
                    listToRemove.Add(listMenuItems(intIndex))
                Else
                    bolLastSeparator = True
                End If

            Else
                bolLastSeparator = False

            End If
        Next
        RemoveSeparators(listMenuItems, listToRemove)

    End Sub

    Public Shared Sub ShowHideSeparators(
        mnuParent As ToolStripMenuItem)

        Dim items As List(Of ToolStripItem)
        Dim bolLastSeparator As Boolean

        ' Show all separators
        For Each item As ToolStripItem In mnuParent.DropDownItems
            If Not ItemIsSeparator(item) Then
                Continue For
            End If

            ' Every separator is restored first, so one hidden by an earlier call comes back when
            ' its neighbours become visible again.
            item.Available = True
        Next

        items = New List(Of ToolStripItem)

        ' Determine and remove trailing separators
        For intIndex As Integer = mnuParent.DropDownItems.Count - 1 To 0 Step -1
            ' Hidden items are skipped, so the scans judge what the user will see. In [A, sep, B]
            ' with B hidden, the separator counts as trailing and is hidden.
            If Not mnuParent.DropDownItems(intIndex).Available Then
                Continue For
            End If

            If Not ItemIsSeparator(mnuParent.DropDownItems(intIndex)) Then
                Exit For
            End If

            ' Items are hidden rather than removed, so the collection and its indexes stay
            ' unchanged.
            mnuParent.DropDownItems(intIndex).Available = False
        Next

        ' Determine and remove leading separators
        For intIndex As Integer = 0 To mnuParent.DropDownItems.Count - 1
            If Not mnuParent.DropDownItems(intIndex).Available Then
                Continue For
            End If

            If Not ItemIsSeparator(mnuParent.DropDownItems(intIndex)) Then
                Exit For
            End If

            mnuParent.DropDownItems(intIndex).Available = False
        Next

        bolLastSeparator = False

        ' Adjacency is judged over available items only, so two separators with only hidden items
        ' between them count as a run.
        For intIndex As Integer = 0 To mnuParent.DropDownItems.Count - 1
            If Not mnuParent.DropDownItems(intIndex).Available Then
                Continue For
            End If

            If ItemIsSeparator(mnuParent.DropDownItems(intIndex)) Then

                If bolLastSeparator Then
                    mnuParent.DropDownItems(intIndex).Available = False
                Else
                    bolLastSeparator = True
                End If

            Else
                bolLastSeparator = False

            End If
        Next

    End Sub

    ''' <summary>
    ''' Runs the same show-all, trailing, leading and duplicate passes directly on a
    ''' ToolStripItemCollection, such as a ToolStrip's Items.
    ''' </summary>
    Public Shared Sub ShowHideSeparators(
        collItems As ToolStripItemCollection)

        Dim items As List(Of ToolStripItem)
        Dim bolLastSeparator As Boolean

        ' Show all separators
        For Each item As ToolStripItem In collItems
            If Not ItemIsSeparator(item) Then
                Continue For
            End If

            item.Available = True
        Next

        items = New List(Of ToolStripItem)

        ' Determine and remove trailing separators
        For intIndex As Integer = collItems.Count - 1 To 0 Step -1
            ' As in the overload above, unavailable items are ignored when looking for the last
            ' visible item.
            If Not collItems(intIndex).Available Then
                Continue For
            End If

            If Not ItemIsSeparator(collItems(intIndex)) Then
                Exit For
            End If

            collItems(intIndex).Available = False
        Next

        ' Determine and remove leading separators
        For intIndex As Integer = 0 To collItems.Count - 1
            If Not collItems(intIndex).Available Then
                Continue For
            End If

            If Not ItemIsSeparator(collItems(intIndex)) Then
                Exit For
            End If

            ' Leading separators are hidden only up to the first available non-separator.
            collItems(intIndex).Available = False
        Next

        bolLastSeparator = False

        For intIndex As Integer = 0 To collItems.Count - 1
            If Not collItems(intIndex).Available Then
                Continue For
            End If

            If ItemIsSeparator(collItems(intIndex)) Then

                If bolLastSeparator Then
                    ' A second available separator in a row is hidden, and the first one stays.
                    collItems(intIndex).Available = False
                Else
                    bolLastSeparator = True
                End If

            Else
                bolLastSeparator = False

            End If
        Next

    End Sub

    ''' <summary>
    ''' Separators count as items here too. An empty collection returns False.
    ''' </summary>
    Public Shared Function AnyAvailableItems(
        collItems As ToolStripItemCollection) As Boolean

        For Each item As ToolStripItem In collItems
            If item.Available Then
                Return True
            End If
        Next

        Return False

    End Function

#End Region

#Region " Private and Protected Methods "

    Private Shared Sub RemoveSeparators(
        listMenuItems As List(Of ToolStripItem),
        listItemsToRemove As List(Of ToolStripItem))

        For Each item As ToolStripItem In listItemsToRemove
            ' Remove deletes the first entry that matches the item.
            listMenuItems.Remove(item)
        Next

        ' Clearing lets the caller reuse the same list for its next pass.
        listItemsToRemove.Clear()

    End Sub

#End Region

End Class
