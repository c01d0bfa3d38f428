Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.IO

Namespace Aldenor.Windows.Forms

''' <summary>
''' Shared helpers that work on any ListView. The only state kept per list view is a
''' SwListViewTagInfo held in its Tag.
''' </summary>
Public Class SwListView

    ' ************************************************************************************************************************
    '   SwListViewTagInfo -- Holds information to be saved in the Tag property of the list view.
    ' ************************************************************************************************************************
    Public Class SwListViewTagInfo
        ''' <summary>
        ''' Placed in the list view's Tag by MoveItemUpDownSetup. The Tag must be Nothing or this
        ''' type, because every reader casts it with CType.
        ''' </summary>
        Public MoveUpButton As Button
        Public MoveDownButton As Button

        ''' <summary>
        ''' Runs after each move, while the list is still inside BeginUpdate. Nothing means no
        ''' notification.
        ''' </summary>
        Public ItemSwapCallback As SwListViewItemSwapCallback

    End Class

    ' ************************************************************************************************************************
    '   SortInfo -- Saves important sort information before the ListView's items are removed.  Call SetSort() afterwards to
    '       re-sort the ListView to its original order, re-select items, and re-set the scroll to its original value.
    '       Removing items from the ListView (as when programatically adding or removing columns) removes any sort order
    '       and causes the scroll to auto-reset to the top.
    ' ************************************************************************************************************************
    Public Class SortInfo
        ''' <summary>
        ''' The list captured by New. RestoreSortSelectionAndScroll always restores onto this one.
        ''' </summary>
        Public ListView As ListView

        ''' <summary>
        ''' Set only when the list had both a sorter and a Sorting other than None. Otherwise it
        ''' stays Nothing and SetSort skips re-sorting.
        ''' </summary>
        Public ItemSorter As IComparer
        Public SortDirection As SortOrder = SortOrder.None
        ''' <summary>
        ''' -1 means no item was found at the probe point, and SetSort then leaves the scroll
        ''' position alone.
        ''' </summary>
        Public LastTopRow As Integer = -1
        ''' <summary>
        ''' Holds row positions, not items, so they only mean the same rows if SetSort reproduces
        ''' the same item order first.
        ''' </summary>
        Public SelectedRows As New List(Of Integer)

        ''' <summary>
        ''' Set to False before restoring to leave keyboard focus where it is.
        ''' </summary>
        Public SetFocus As Boolean = True

        ' --------------------------------------------------------------------------------------------------------------------
        '   New -- Save off all the important listview settings
        ' --------------------------------------------------------------------------------------------------------------------
        Public Sub New(lv As ListView)
            ' Assigned before the Try, so a failed capture still restores onto the same list.
            Me.ListView = lv

            ' Any exception while capturing is swallowed. Fields keep their defaults, which
            ' SetSort treats as nothing to restore.
            Try
                ' Find the last sort order, if any
                If lv.ListViewItemSorter IsNot Nothing AndAlso lv.Sorting <> SortOrder.None Then
                    Me.ItemSorter = lv.ListViewItemSorter
                    Me.SortDirection = lv.Sorting
                End If

                ' The top visible row is very helpful info, keep track of that
                Dim lvi As ListViewItem = lv.GetItemAt(0, 30)
                ' The probe is client point x 0, y 30. An empty list, or blank space at that
                ' point, leaves LastTopRow at -1.
                If lvi IsNot Nothing Then
                    Me.LastTopRow = lvi.Index
                End If

                ' Get all the selected rows (only applies in full row select mode)
                If lv.FullRowSelect Then
                    ' Selection is recorded only when FullRowSelect is on, so otherwise nothing is
                    ' reselected.
                    For Each subitem As ListViewItem In lv.SelectedItems
                        Me.SelectedRows.Add(subitem.Index)
                    Next
                End If
            Catch ex As Exception
            End Try
        End Sub

        ' --------------------------------------------------------------------------------------------------------------------
        '   RestoreSortSelectionAndScroll -- Re-apply all of the saved off sort information to the ListView.
        ' --------------------------------------------------------------------------------------------------------------------
        Public Sub RestoreSortSelectionAndScroll()
            SetSort(Me.ListView)
        End Sub

        ' --------------------------------------------------------------------------------------------------------------------
        '   SetSort -- Given a new ListView, re-apply all of the initially-saved sort settings
        ' --------------------------------------------------------------------------------------------------------------------
        Public Sub SetSort(lv As ListView)
            ' Can restore onto a different list, but the saved indices still refer to the original
            ' rows. Any exception ends the restore silently, possibly part way.
            Try

                ' Restore the previous sort order and scroll
                If ItemSorter IsNot Nothing Then
                    ' Re-sorting has to come first, because the scroll and selection indices below
                    ' assume the saved order.
                    lv.Sorting = Me.SortDirection
                    lv.ListViewItemSorter = Me.ItemSorter
                    lv.Sort()
                End If
                ' Scrolling to the last row first makes the second EnsureVisible scroll upward,
                ' which puts the saved row at the top. Example: 100 rows with 20 visible and
                ' LastTopRow 40 shows rows 80-99, then rows 40-59.
                If Me.LastTopRow > -1 Then

                    ' First scroll to the bottom so the top row is guaranteed to be visible
                    lv.EnsureVisible(lv.Items.Count - 1)

                    ' Then make the previous top row visible, which (except when scrolling to the bottom) should place the
                    ' original row at the top again.
                    lv.EnsureVisible(Me.LastTopRow)
                End If
                If Me.SelectedRows.Count > 0 Then

                    ' Deselect all (may have auto-selected the first row)
                    lv.SelectedItems.Clear()

                    ' Now select all selected rows
                    For Each RowIndx As Integer In Me.SelectedRows
                        ' Indices past the end of the current list are skipped, so a shorter list
                        ' gets only the rows that still exist.
                        If lv.Items.Count - 1 < RowIndx Then Continue For
                        lv.Items.Item(RowIndx).Selected = True
                        ' Each row is focused in turn, so the last saved index ends up with the
                        ' focus.
                        lv.Items.Item(RowIndx).Focused = True
                    Next
                End If

                ' Special case if scrolled to the top and only one row was visible and selected, make sure that
                ' the selected row is visible; otherwise it actually is off the screen because the no-scroll draw
                ' window can see more rows than can be scrolled into view.
                If LastTopRow = 0 AndAlso SelectedRows.Count = 1 Then

                    ' What is the first visible row now?
                    Dim lvi As ListViewItem = lv.GetItemAt(0, lv.ClientRectangle.Bottom - 10)
                    ' The probe is 10 pixels above the client bottom, so the row found there is
                    ' the lowest one on screen. IndexOf gives -1 when nothing is at that point.
                    Dim intFirstVisibleRow As Integer = lv.Items.IndexOf(lvi)
                    ' Using Count means no index can be greater, so no scroll happens below.
                    If intFirstVisibleRow = -1 Then
                        ' Because bottom subitem may be leading, etc. but bottom color bar edge of
                        ' last subitem is definitely shown
                        intFirstVisibleRow = lv.Items.Count
                    End If

                    ' This branch only runs with exactly one saved row.
                    Dim intSelectedRowIndex As Integer = SelectedRows.Item(0)

                    ' Is the selected row below then visible window?
                    If intSelectedRowIndex > intFirstVisibleRow Then
                        ' Then scroll down
                        lv.EnsureVisible(lv.Items.Count - 1)
                        ' Same bottom-then-target trick as above, bringing the selected row to the
                        ' top.
                        lv.EnsureVisible(intSelectedRowIndex)
                    End If
                End If

                If Me.SetFocus Then
                    lv.Focus()
                End If

            Catch ex As Exception
            End Try

        End Sub


    End Class

    ''' <summary>
    ''' lviItemWasAbove and lviItemWasBelow describe positions before the swap. By the time of the
    ''' call, both items are already in their new places.
    ''' </summary>
    Public Delegate Sub SwListViewItemSwapCallback(ByVal lv As ListView, ByVal lviItemWasAbove As ListViewItem, ByVal lviItemWasBelow As ListViewItem)

    ' ********************************************************************************************************************
    '   CheckedItemCount -- Returns the total number of all checked subitems
    ' ********************************************************************************************************************
    Public Shared Function CheckedItemCount(ByVal lv As ListView) As Integer
        ' Every item is scanned; an empty list gives 0.
        Dim intCount As Integer
        For Each lvi As ListViewItem In lv.Items
            If lvi.Checked Then intCount += 1
        Next
        Return intCount
    End Function

    ' ********************************************************************************************************************
    '   AnyCheckedItems -- Returns true if there are any items checked; None is more efficient than looping thru Them
    '       all if all you need to know is "true", too.
    ' ********************************************************************************************************************
    Public Shared Function AnyCheckedItems(ByVal lv As ListView) As Boolean
        ' Stops at the first checked item.
        For Each lvi As ListViewItem In lv.Items
            If lvi.Checked Then Return True
        Next
        Return False
    End Function

    ' ********************************************************************************************************************
    '   AnyCheckedItems(e) -- Returns true TRUE if there are any subitems that are currently sheck or are about to be
    '       check by the parameter event object. Basically, it is intended to be used by the idiom where the calling code
    '       wants to return different data if "none" are checked - even if the return happens to be empty.  For instance,
    '       initially the form could display no categories checked, in which case the intended data filter is for all of
    '       the categories.  However, after an item is checked, then the data is filtered to only the checked items.
    ' ********************************************************************************************************************
    Public Shared Function AnyCheckedItems(ByVal lv As ListView, ByVal e As ItemCheckEventArgs) As Boolean
        ' Without event args, only the current checked states count.
        If e Is Nothing Then Return AnyCheckedItems(lv)

        ' During ItemCheck the item still reports its old Checked value, so e.NewValue is used for
        ' that row. Unchecking the only checked item therefore gives False.
        For Each lvi As ListViewItem In lv.Items
            If lvi.Index = e.Index Then
                ' If checking this item now, then return True
                If e.NewValue = CheckState.Checked Then Return True
            Else
                If lvi.Checked Then Return True
            End If
        Next

        Return False
    End Function

    ' ********************************************************************************************************************
    '   SetAllCheckedState -- Makes all items either checked or unchecked
    ' ********************************************************************************************************************
    Public Shared Sub SetAllCheckedState(ByVal lv As ListView, ByVal boolChecked As Boolean)
        ' Each changed item raises the list's ItemCheck and ItemChecked events.
        For Each lvi As ListViewItem In lv.Items
            lvi.Checked = boolChecked
        Next
    End Sub

    ' ********************************************************************************************************************
    '   SetAllSelectedState -- Makes all items either selected or unselected
    ' ********************************************************************************************************************
    Public Shared Sub SetAllSelectedState(ByVal lv As ListView, ByVal boolSelected As Boolean)
        For Each lvi As ListViewItem In lv.Items
            If lvi Is Nothing Then Continue For
            lvi.Selected = boolSelected
        Next
    End Sub

    ' ********************************************************************************************************************
    '   GetSelectedItem -- Returns the first selected list view item, if any selected
    ' ********************************************************************************************************************
    Public Shared Function GetSelectedItem(ByVal lv As ListView) As ListViewItem
        ' Returns Nothing for a Nothing list or an empty selection. With MultiSelect, returns the
        ' first of the selection.
        If lv Is Nothing Then Return Nothing
        If lv.SelectedItems.Count = 0 Then Return Nothing
        Return lv.SelectedItems(0)
    End Function

    ' ********************************************************************************************************************
    '   MoveItemUpDownSetup -- Hooks up listview when selection changed event and button click event,
    '       and enables/disables the up and down arrow buttons according to row selection
    ' ********************************************************************************************************************
    Public Shared Sub MoveItemUpDownSetup(ByVal lv As ListView, ByVal btnMoveUp As Button, ByVal btnMoveDown As Button, Optional ByVal boolFormatButtons As Boolean = False, Optional ByVal callbackItemSwap As SwListViewItemSwapCallback = Nothing)

        ' Remember the buttons' references in the form itself, as under-the-hood extra data
        Dim objInfo As SwListViewTagInfo
        ' A Tag of any other type makes the CType below throw InvalidCastException.
        If lv.Tag Is Nothing Then
            objInfo = New SwListViewTagInfo()
            lv.Tag = objInfo
        Else
            objInfo = CType(lv.Tag, SwListViewTagInfo)
        End If
        objInfo.MoveUpButton = btnMoveUp
        objInfo.MoveDownButton = btnMoveDown
        ' Overwritten even when Nothing, which clears any earlier callback.
        objInfo.ItemSwapCallback = callbackItemSwap

        ' Scope variables used by the new lambda expressions
        Dim LocalListView As ListView = lv
        ' Locals captured by the lambdas below.
        Dim LocalMoveUpButton As Button = btnMoveUp
        Dim LocalMoveDownButton As Button = btnMoveDown

        ' Setup the event handlers
        AddHandler LocalListView.SelectedIndexChanged, Sub() EnableDisableListViewUpDownButtons(LocalListView, LocalMoveUpButton, LocalMoveDownButton)
        ' The one-argument overloads move the first selected item and reselect it.
        AddHandler LocalMoveUpButton.Click, Sub() MoveItemUp(LocalListView)
        AddHandler LocalMoveDownButton.Click, Sub() MoveItemDown(LocalListView)

        If boolFormatButtons Then
            LocalMoveUpButton.Text = Chr(233)
            LocalMoveDownButton.Text = Chr(234)
        End If

    End Sub

    ' ********************************************************************************************************************
    '   EnableDisableListViewUpDownButtons -- Look at the list view and enable and disable the arrow buttons accordingly
    ' ********************************************************************************************************************
    Public Shared Sub EnableDisableListViewUpDownButtons(ByVal lv As ListView, ByVal btnMoveUp As Button, ByVal btnMoveDown As Button)

        ' Any type of multi-selection disables the buttons for moving any items
        If lv.MultiSelect AndAlso lv.SelectedIndices.Count > 1 Then
            ' With MultiSelect and more than one row selected, both buttons are disabled.
            btnMoveUp.Enabled = False
            btnMoveDown.Enabled = False
        Else
            btnMoveUp.Enabled = MoveItemUpEnabled(lv)
            btnMoveDown.Enabled = MoveItemDownEnabled(lv)
        End If

    End Sub

    Public Shared Function MoveItemUpEnabled(ByVal lv As ListView) As Boolean
        ' True only when a row is selected and it is not the first.
        Return lv.SelectedIndices.Count > 0 AndAlso lv.SelectedIndices(0) > 0
    End Function

    Public Shared Function MoveItemDownEnabled(ByVal lv As ListView) As Boolean
        ' True only when a row is selected and it is not the last.
        Return lv.SelectedIndices.Count > 0 AndAlso lv.SelectedIndices(0) < lv.Items.Count - 1
    End Function


    ' ********************************************************************************************************************
    '   MoveItemUp -- Moves selected list view item up one spot and re-hilites it
    ' ********************************************************************************************************************
    Public Shared Function MoveItemUp(ByVal lv As ListView) As Boolean
        ' With no selection, nothing moves and the result is False.
        If lv.SelectedItems.Count = 0 Then Return False
        Return MoveItemUp(lv, lv.SelectedItems(0), True)
    End Function

    ''' <summary>
    ''' The item must belong to lv and not be at index 0. MoveItemUpEnabled gives False for that
    ''' case, so the buttons are disabled.
    ''' </summary>
    Public Shared Function MoveItemUp(ByVal lv As ListView, ByVal item As ListViewItem, ByVal boolReselectItem As Boolean) As Boolean
        Try
            ' Paired with EndUpdate in Finally, so drawing resumes on every path.
            lv.BeginUpdate()

            ' Save off the reference to the selected item, and the index, for the swap event to report on
            Dim intIndex As Integer = item.Index

            ' Remove the item being moved; don't leave hanging around
            lv.Items.RemoveAt(intIndex)
            ' Remove, then insert one place higher. Example: the item at 5 ends at 4, and the old
            ' row 4 becomes row 5.
            lv.Items.Insert(intIndex - 1, item)

            If boolReselectItem Then
                ' Re-select the moved item and be done with it
                item.Selected = True

                ' FocusedItem plus Focus makes arrow keys continue from the moved row.
                lv.FocusedItem = item
                lv.Focus()
                item.EnsureVisible()
            End If

            ' Abd maybe notify the calling code that we swapped items
            Dim objInfo As SwListViewTagInfo = CType(lv.Tag, SwListViewTagInfo)
            ' If the Tag is Nothing or there is no callback, no notification is sent. If the Tag
            ' has another type, the cast throws and Catch returns False even though the row has
            ' already moved.
            If objInfo IsNot Nothing Then
                If objInfo.ItemSwapCallback IsNot Nothing Then
                    ' The row now at intIndex was above before the move; the moved row now at
                    ' intIndex - 1 was below.
                    objInfo.ItemSwapCallback.Invoke(lv, lv.Items(intIndex), lv.Items(intIndex - 1))
                End If
            End If

            Return True
        Catch ex As Exception
            Return False
        Finally
            lv.EndUpdate()
        End Try
    End Function

    ' ********************************************************************************************************************
    '   MoveItemDown -- Moves selected list view item down one spot and re-hilites it
    ' ********************************************************************************************************************
    Public Shared Function MoveItemDown(ByVal lv As ListView) As Boolean
        If lv.SelectedItems.Count = 0 Then Return False
        Return MoveItemDown(lv, lv.SelectedItems(0), True)
    End Function

    Public Shared Function MoveItemDown(ByVal lv As ListView, ByVal item As ListViewItem, ByVal boolReselectItem As Boolean) As Boolean
        Try
            lv.BeginUpdate()

            ' Save off the reference to the selected item, and the index, for the swap event to report on
            Dim intIndex As Integer = item.Index


            ' Remove the item being moved; don't leave hanging around
            lv.Items.RemoveAt(intIndex)
            ' Example: the item at 5 ends at 6, and the old row 6 becomes row 5.
            lv.Items.Insert(intIndex + 1, item)

            If boolReselectItem Then
                ' Re-select the moved item and be done with it
                item.Selected = True

                lv.FocusedItem = item
                lv.Focus()
                item.EnsureVisible()
            End If

            ' Abd maybe notify the calling code that we swapped items
            Dim objInfo As SwListViewTagInfo = CType(lv.Tag, SwListViewTagInfo)
            If objInfo IsNot Nothing Then
                If objInfo.ItemSwapCallback IsNot Nothing Then
                    ' The moved row now at intIndex + 1 was above before the move; the row now at
                    ' intIndex was below.
                    objInfo.ItemSwapCallback.Invoke(lv, lv.Items(intIndex + 1), lv.Items(intIndex))
                End If
            End If

            Return True
        Catch ex As Exception
            Return False
        Finally
            lv.EndUpdate()
        End Try
    End Function

    ' ********************************************************************************************************************
    '   SaveColumnWidthsToIniFile -- Store the column widths in the app's INI file
    ' ********************************************************************************************************************
    Public Shared Sub SaveColumnWidthsToIniFile(ByVal frm As Form, ByVal lv As ListView, ByVal iniFile As SwIniFile)
        ' A Nothing form or list writes nothing.
        If frm Is Nothing OrElse lv Is Nothing Then Exit Sub

        ' Sections are module.form/user control name, entrys are the column text; group the list view
        ' name all together and hope that the number of columns is small
        Dim strBase As String = frm.GetType.Name & "." & lv.Name

        ' The entry is "<form type name>.<list name>.<column text>.Width" in section ListViews.
        ' Columns with the same header text share one entry.
        For Each cch As ColumnHeader In lv.Columns
            ' Remember width but ignore zero-width columns, likely sub-headings
            If cch.Width = 0 Then Continue For

            ' Store in some-entry.width from the base
            Dim entry As String = strBase & "." & cch.Text & ".Width"

            ' Zero-width columns are not written, so any width already stored for them stays.
            iniFile.WriteEntry("ListViews", entry, cch.Width.ToString)
        Next

    End Sub


    ' ********************************************************************************************************************
    '   LoadColumnWidthsFromIniFile -- Read the column widtrs from the app's INI file
    ' ********************************************************************************************************************
    Public Shared Sub LoadColumnWidthsFromIniFile(ByVal frm As Form, ByVal lv As ListView, ByVal iniFile As SwIniFile, Optional ByVal intDefaultWidth As Integer = 100)

        ' Sections are module.form/user control name, entrys are the column text; group the list view
        ' name all together and hope that the number of columns is small
        Dim strBase As String = frm.GetType.Name & "." & lv.Name

        ' Keys must match SaveColumnWidthsToIniFile exactly. Renaming the form type, the list or a
        ' header orphans the stored width.
        For Each cch As ColumnHeader In lv.Columns

            ' Store in some-entry.width from the base
            Dim entry As String = strBase & "." & cch.Text & ".Width"

            ' Default to 100 pixels wide unless the column is just for formatting
            Dim intWidth As Integer = iniFile.ReadInteger("ListViews", entry, -1)
            ' -1 marks a missing entry. A default of 0 leaves such columns at their current width;
            ' otherwise a missing entry with the default of 100 gives 100.
            If intWidth = -1 Then
                If intDefaultWidth = 0 Then Continue For
                intWidth = intDefaultWidth
            End If

            ' Skip over 0-width columns
            If intWidth = 0 Then Continue For
            ' A stored 0 is skipped, so the column keeps its current width.
            cch.Width = intWidth
        Next

    End Sub

    ' ********************************************************************************************************************
    '   ToDataTableOfStrings -- Converts a ListView control to a DataTable, where all columns are of type string.
    '       Very useful for loading a ListView from a data source, letting the user manipulate the data directly in the ListView
    '       and then saving it back off again.
    ' ********************************************************************************************************************
    Public Shared Function ToDataTableOfStrings(ByVal lv As ListView) As DataTable
        ' DataColumnCollection.Add(name) creates String columns. Duplicate header texts make it
        ' throw DuplicateNameException.
        Dim dt As New DataTable

        ' Add the columns, will do all strings, no need to specify type
        For Each col As ColumnHeader In lv.Columns
            dt.Columns.Add(col.Text)
        Next

        ' Then add the rows
        For Each itmParent As ListViewItem In lv.Items
            Dim dtr As DataRow = dt.NewRow
            ' Item text goes to column 0 and subitem i to column i. Trailing subitems that are
            ' missing leave DBNull.
            dtr(0) = itmParent.Text
            For intSubItm As Integer = 1 To itmParent.SubItems.Count - 1
                Dim itmSubItem As ListViewItem.ListViewSubItem = itmParent.SubItems(intSubItm)
                dtr(intSubItm) = itmSubItem.Text
            Next
            dt.Rows.Add(dtr)
        Next

        Return dt
    End Function


    ' ********************************************************************************************************************
    '   LoadFromDataTable -- Fills up an existing listview from a datatable
    ' ********************************************************************************************************************
    Public Shared Sub LoadFromDataTable(ByVal lv As ListView, ByVal dt As DataTable)
        ' Clear the listview for refill actions
        lv.Clear()

        ' Add the columns
        For Each dc As DataColumn In dt.Columns
            ' lv.Clear removed all columns and items, so the list takes the table's shape
            ' entirely.
            lv.Columns.Add(dc.ColumnName)
        Next

        ' Then add the rows
        For Each drTop As DataRow In dt.Rows
            ' Values are looked up by column name in table order; column 0 becomes the item text.
            Dim itmParent As ListViewItem = lv.Items.Add(SwDataRow.GetStringValue(drTop, dt.Columns(0).ColumnName, "", ""))
            For intSubItm As Integer = 1 To dt.Columns.Count - 1
                itmParent.SubItems.Add(SwDataRow.GetStringValue(drTop, dt.Columns(intSubItm).ColumnName, "", ""))
            Next
        Next

    End Sub

    ' ********************************************************************************************************************
    '   FormatListView -- Sets listview up with standard control settings
    ' ********************************************************************************************************************
    Public Shared Sub FormatListView(ByVal lv As ListView, Optional ByVal view As View = View.Details, Optional ByVal boolFullRowSelect As Boolean = True, Optional ByVal boolMultiSelect As Boolean = False)
        ' Only these three properties are set; everything else is left as it was.
        lv.View = view
        lv.FullRowSelect = boolFullRowSelect
        lv.MultiSelect = boolMultiSelect
    End Sub

    ' ********************************************************************************************************************
    '   SetMinimumColumnSize -- Make all columns no smaller than minimum width
    ' ********************************************************************************************************************
    Public Shared Sub SetMinimumColumnSize(ByVal lv As ListView, ByVal intMinColumnSize As Integer)
        ' Only widths below the minimum are raised. A column whose width cannot be set is skipped.
        For Each cht As ColumnHeader In lv.Columns
            If cht.Width < intMinColumnSize Then
                Try
                    cht.Width = intMinColumnSize
                Catch ex As Exception
                End Try
            End If
        Next
    End Sub

    ' ********************************************************************************************************************
    '   AutoSizeColumnsToFitHeaderAndContent -- For efficiency, resize columns first to the longest item,
    '       then to the header width if longer.  This could be done in reverse, but here we are assuming
    '       that the header often does not need to be expanded which is much easier to determine.
    ' ********************************************************************************************************************
    Public Shared Sub AutoSizeColumnsToFitHeaderAndContent(ByVal lv As ListView)
        ' The HeaderSize pass runs last, so its width is the one that remains.
        lv.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lv.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
    End Sub

    ' ********************************************************************************************************************
    '   ShowColumn --
    '       Makes a column visible or invisible by calling the add and remove columns functions
    ' ********************************************************************************************************************
    Public Shared Sub ShowColumn(ByVal lv As ListView, ByVal col As ColumnHeader, ByVal boolShowColumn As Boolean)
        If boolShowColumn Then
            AddColumn(lv, col)
        Else
            RemoveColumn(lv, col)
        End If
    End Sub

    ' ********************************************************************************************************************
    '   AddColumn --
    '       Makes a hidden column visible
    ' ********************************************************************************************************************
    Public Shared Sub AddColumn(ByVal lv As ListView, ByVal col As ColumnHeader)
        ' Contains matches by reference, so the same ColumnHeader object must be passed back.
        ' Columns.Add appends it, so a re-shown column moves to the last position.
        If Not lv.Columns.Contains(col) Then
            lv.Columns.Add(col)
            ' When they appear, tests have shown that they usually 
            ' are of decent width automatically. And if the caller
            ' just did a "LoadColumnWidthsFromIniFile", then the width
            ' is auto-loaded. Also, resizing each time has the effect
            ' of giving equal width to all of them which is usually
            ' not good. So the columns are not auto-sized here.
        End If
    End Sub

    ' ********************************************************************************************************************
    '   RemoveColumn --
    '       Makes a visible column hidden
    ' ********************************************************************************************************************
    Public Shared Sub RemoveColumn(ByVal lv As ListView, ByVal col As ColumnHeader)
        ' The caller keeps the ColumnHeader reference in order to show the column again later.
        If lv.Columns.Contains(col) Then
            lv.Columns.Remove(col)
        End If
    End Sub

    ' ********************************************************************************************************************
    '   AddItem -- Add a listviewitem, but first remove it from any other listview control.
    '       This is acutally quite common and messy, as you want to promote from on listview
    '       to another, branching the data and its GUI representations both ways, or simply
    '       re-sort it at a higher level of detail/organization.
    ' ********************************************************************************************************************
    Public Shared Sub AddItem(ByVal lv As ListView, ByVal lvi As ListViewItem)
        ' A ListViewItem can belong to only one ListView, and adding an owned item throws
        ' ArgumentException. An item already in lv moves to the end.
        If Not lvi.ListView Is Nothing Then lvi.ListView.Items.Remove(lvi)
        lv.Items.Add(lvi)
    End Sub

End Class

End Namespace
