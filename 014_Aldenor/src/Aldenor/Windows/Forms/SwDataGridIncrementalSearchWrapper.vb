' Attaches type-ahead search to a DataGrid whose DataSource is a DataView. The constructor hooks
' the grid's KeyPress handler, which builds IncrementalSearchString, then Find walks the view
' sorted on the search column and moves the grid through SelectedRow. The timeout property is
' shared state between key presses: an expired timeout clears the string before the next
' character. IncrementalSearchFind drives the same search from code. Both search paths report
' through the two events.
Imports System.Windows.Forms

Namespace Aldenor.Windows.Forms

    ''' <summary>
    ''' Type-ahead search on a DataGrid bound to a DataView: typed characters select the first row whose
    ''' IncrementalSearchColumnName starts with them (the view is sorted on that column). A pause longer
    ''' than IncrementalSearchWaitSeconds starts a new search.
    ''' </summary>
    Public Class SwDataGridIncrementalSearchWrapper
        Public Event IncrementalSearchStringChanged(sender As Object, e As EventArgs)
        Public Event SelectedRowChanged(sender As Object, e As EventArgs)

        Public Property DataGrid As DataGrid
        Public Property IncrementalSearchColumnName As String
        Public Property IncrementalSearchString As String = String.Empty
        Public Property IncrementalSearchTimeout As DateTime
        Public Property IncrementalSearchWaitSeconds As Integer = 5

        Public Sub New(dg As DataGrid, strIncrementalSearchColumnName As String)
            DataGrid = dg
            IncrementalSearchColumnName = strIncrementalSearchColumnName
            AddHandler dg.KeyPress, AddressOf DataGrid_KeyPress
            AddHandler dg.CurrentCellChanged, AddressOf DataGrid_CurrentCellChanged
        End Sub

        Private ReadOnly Property DataView As DataView
            Get
                ' Only a DataView bound directly as DataSource counts. Any other source gives
                ' Nothing, and every search and selection below then does nothing.
                Return TryCast(DataGrid.DataSource, DataView)
            End Get
        End Property

        ''' <summary>
        ''' The current row, -1 when there is none; setting -1 clears the selection.
        ''' </summary>
        Public Property SelectedRow As Integer
            Get
                If DataView Is Nothing OrElse DataView.Count = 0 Then Return -1
                Return DataGrid.CurrentRowIndex
            End Get
            Set(value As Integer)
                If DataView Is Nothing OrElse DataView.Count = 0 Then Exit Property
                If value < 0 Then
                    ' The grid re-reads the view first: Mono's grid misses a view refiltered from no rows to
                    ' all of them and would hold none (a stale row index here).
                    CType(DataGrid.BindingContext(DataGrid.DataSource, DataGrid.DataMember), CurrencyManager).Refresh()
                    DataGrid.UnSelect(DataGrid.CurrentRowIndex)
                Else
                    ' Sets both the current row (cell focus) and the row highlight.
                    DataGrid.CurrentRowIndex = value
                    DataGrid.Select(value)
                End If
            End Set
        End Property

        Public ReadOnly Property SelectedDataRow As DataRow
            Get
                Dim intRow As Integer = SelectedRow
                If intRow < 0 Then Return Nothing
                ' The index points into the view in its sorted order, not into the underlying
                ' table.
                Return DataView(intRow).Row
            End Get
        End Property

        ''' <summary>
        ''' Searches for strNewSearchString; one more character continues from the current row.
        ''' </summary>
        Public Sub IncrementalSearchFind(strNewSearchString As String)
            Dim strPrevious As String = IncrementalSearchString
            IncrementalSearchString = strNewSearchString
            ' Adding one character can only narrow the match to the current row or later ones in
            ' the sorted view, so the search continues from there. Any other change, such as "abc"
            ' to "abd", restarts at row 0.
            If strNewSearchString.StartsWith(strPrevious) AndAlso strNewSearchString.Length = strPrevious.Length + 1 Then
                Find(Math.Max(0, SelectedRow))
            Else
                Find(0)
            End If
        End Sub

        Private Sub Find(intRowStart As Integer)
            Dim dv As DataView = DataView
            If dv Is Nothing OrElse dv.Count = 0 Then Exit Sub
            ' Re-sorting reorders the rows, so any start position is void. The test is a plain
            ' text comparison, so a Sort such as "Name DESC" is replaced too.
            If dv.Sort <> IncrementalSearchColumnName Then
                dv.Sort = IncrementalSearchColumnName
                intRowStart = 0
            End If
            ' Both sides are uppercased and stripped of hyphens, so "ab-c" matches "ABC".
            Dim strTarget As String = IncrementalSearchString.ToUpper.Replace("-", "")
            Dim intRow As Integer = intRowStart
            ' Relies on the sort order. With rows ADAMS, BAKER, CLARK and target BZ, it passes
            ' ADAMS and BAKER (both less than BZ) and stops at CLARK, leaving BAKER, the last row
            ' before where BZ would sort.
            For i As Integer = intRowStart To dv.Count - 1
                Dim strComp As String = Aldenor.Data.SwDataRow.GetStringValue(dv(i).Row, IncrementalSearchColumnName, "", "").ToUpper.Replace("-", "")
                If strTarget = strComp OrElse strComp.StartsWith(strTarget) Then
                    intRow = i
                    Exit For
                ElseIf strTarget > strComp Then
                    intRow = i
                Else
                    Exit For
                End If
            Next
            SelectedRow = intRow
        End Sub

        Private Sub DataGrid_KeyPress(sender As Object, e As KeyPressEventArgs)
            ' Control keys other than Backspace are left to the grid.
            If Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> vbBack Then Exit Sub
            ' The timeout starts at DateTime's default, so the first key always starts a fresh
            ' search.
            If IncrementalSearchTimeout < DateTime.Now Then IncrementalSearchString = ""
            If e.KeyChar = vbBack Then
                If IncrementalSearchString.Length = 0 Then Exit Sub
                IncrementalSearchString = IncrementalSearchString.Substring(0, IncrementalSearchString.Length - 1)
                ' A shorter string may match an earlier row, so the search restarts from the top.
                Find(0)
            Else
                IncrementalSearchString &= e.KeyChar
                Find(Math.Max(0, SelectedRow))
            End If
            ' Each accepted key extends the window, so the string is kept while typing continues.
            IncrementalSearchTimeout = DateTime.Now.AddSeconds(IncrementalSearchWaitSeconds)
            ' Marking the key handled stops the grid from also acting on the character.
            e.Handled = True
            RaiseEvent IncrementalSearchStringChanged(Me, New EventArgs)
        End Sub

        Private Sub DataGrid_CurrentCellChanged(sender As Object, e As EventArgs)
            RaiseEvent SelectedRowChanged(Me, New EventArgs)
        End Sub

    End Class

End Namespace
