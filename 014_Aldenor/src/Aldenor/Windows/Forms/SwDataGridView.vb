Imports System.Windows.Forms

Namespace Aldenor.Windows.Forms

    ''' <summary>
    ''' Shared helpers for DataGridView: read-only list formatting, selection and column set-up.
    ''' </summary>
    Public Class SwDataGridView

        ''' <summary>
        ''' Whole-row selection, no add/delete/resize rows, no row headers. boolReadOnly False keeps cells editable.
        ''' </summary>
        Public Shared Sub FormatForReadOnlyTable(dgv As DataGridView, boolAutoSizeColumns As Boolean, boolReadOnly As Boolean, Optional boolMultiSelect As Boolean = False)
            With dgv
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToResizeRows = False
                .RowHeadersVisible = False
                .ReadOnly = boolReadOnly
                .MultiSelect = boolMultiSelect
                If boolReadOnly Then .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .AutoSizeColumnsMode = If(boolAutoSizeColumns, DataGridViewAutoSizeColumnsMode.AllCells, DataGridViewAutoSizeColumnsMode.None)
            End With
        End Sub

        ''' <summary>
        ''' The DataRow behind the current row, or Nothing when there is none or the grid is not bound to a table.
        ''' </summary>
        Public Shared Function SelectedDataRow(dgv As DataGridView) As DataRow
            If dgv.CurrentRow Is Nothing Then Return Nothing
            Dim drv As DataRowView = TryCast(dgv.CurrentRow.DataBoundItem, DataRowView)
            If drv Is Nothing Then Return Nothing
            Return drv.Row
        End Function

        ''' <summary>
        ''' Index of the current row, -1 when there is none.
        ''' </summary>
        Public Shared Function SelectedRowIndex(dgv As DataGridView) As Integer
            If dgv.CurrentRow Is Nothing Then Return -1
            Return dgv.CurrentRow.Index
        End Function

        ''' <summary>
        ''' Makes the current row the first whose column strColumnName holds objValue; returns False if none does.
        ''' </summary>
        Public Shared Function SelectRow(dgv As DataGridView, strColumnName As String, objValue As Object) As Boolean
            For Each row As DataGridViewRow In dgv.Rows
                Dim drv As DataRowView = TryCast(row.DataBoundItem, DataRowView)
                Dim objCell As Object = If(drv IsNot Nothing, drv.Row(strColumnName), row.Cells(strColumnName).Value)
                If objCell IsNot Nothing AndAlso Not IsDBNull(objCell) AndAlso objCell.ToString = objValue.ToString Then
                    Dim cell As DataGridViewCell = row.Cells.Cast(Of DataGridViewCell).FirstOrDefault(Function(c) c.Visible)
                    If cell IsNot Nothing Then dgv.CurrentCell = cell
                    row.Selected = True
                    Return True
                End If
            Next
            Return False
        End Function

        Public Shared Sub UnselectAllRows(dgv As DataGridView)
            dgv.ClearSelection()
        End Sub

        ''' <summary>
        ''' Scrolls so that row intRowIndex is shown, when it is not already.
        ''' </summary>
        Public Shared Sub EnsureRowVisible(dgv As DataGridView, intRowIndex As Integer)
            If intRowIndex < 0 OrElse intRowIndex >= dgv.RowCount Then Exit Sub
            If Not dgv.Rows(intRowIndex).Displayed Then dgv.FirstDisplayedScrollingRowIndex = intRowIndex
        End Sub

        Public Shared Sub MakeLastColumnFill(dgv As DataGridView)
            Dim col As DataGridViewColumn = dgv.Columns.GetLastColumn(DataGridViewElementStates.Visible, DataGridViewElementStates.None)
            If col IsNot Nothing Then col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End Sub

        Public Shared Sub DisableColumnSorting(dgv As DataGridView)
            For Each col As DataGridViewColumn In dgv.Columns
                col.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
        End Sub

        ' One bold font per grid font, reused by every call, as the rows it is set on come and go.
        Private Shared ReadOnly mdictBoldFonts As New System.Collections.Generic.Dictionary(Of Font, Font)

        Public Shared Sub BoldLastRow(dgv As DataGridView)
            If dgv.Rows.Count = 0 Then Exit Sub
            If Not mdictBoldFonts.ContainsKey(dgv.Font) Then mdictBoldFonts(dgv.Font) = New Font(dgv.Font, FontStyle.Bold)
            dgv.Rows(dgv.Rows.Count - 1).DefaultCellStyle.Font = mdictBoldFonts(dgv.Font)
        End Sub

        ''' <summary>
        ''' Width of the row header and visible columns by height of the column header and visible rows.
        ''' </summary>
        Public Shared Function GetUsedSize(dgv As DataGridView) As Size
            Dim intWidth As Integer = If(dgv.RowHeadersVisible, dgv.RowHeadersWidth, 0) + dgv.Columns.GetColumnsWidth(DataGridViewElementStates.Visible)
            Dim intHeight As Integer = If(dgv.ColumnHeadersVisible, dgv.ColumnHeadersHeight, 0) + dgv.Rows.GetRowsHeight(DataGridViewElementStates.Visible)
            Return New Size(intWidth, intHeight)
        End Function

        ''' <summary>
        ''' Ends the current edit; False when the grid refused or the commit threw.
        ''' </summary>
        Public Shared Function EndEdit(dgv As DataGridView) As Boolean
            Try
                Return dgv.EndEdit()
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The visible columns in the order shown.
        ''' </summary>
        Public Shared Function GetColumnsByDisplayIndex(dgv As DataGridView) As List(Of DataGridViewColumn)
            Return dgv.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList
        End Function

        ''' <summary>
        ''' The selected cells grouped by column (columns in display order), each group in row order.
        ''' </summary>
        Public Shared Function GetSelectedCellsAsColumnRanges(dgv As DataGridView) As List(Of List(Of DataGridViewCell))
            Return dgv.SelectedCells.Cast(Of DataGridViewCell).GroupBy(Function(c) c.OwningColumn).OrderBy(Function(g) g.Key.DisplayIndex).
                Select(Function(g) g.OrderBy(Function(c) c.RowIndex).ToList).ToList
        End Function

        ''' <summary>
        ''' Adds bound text-box columns to a grid; a width of -1 sizes the column to its cells.
        ''' </summary>
        Public Class SwDataGridViewColumnInitializer
            Private mdgv As DataGridView

            Public Sub New(dgv As DataGridView)
                mdgv = dgv
            End Sub

            Private Function AddColumn(col As DataGridViewColumn, strDataPropertyName As String, strHeaderText As String, intWidth As Integer,
                                       strFormat As String, alignment As DataGridViewContentAlignment) As DataGridViewColumn
                col.DataPropertyName = strDataPropertyName
                col.Name = strDataPropertyName
                col.HeaderText = strHeaderText
                col.DefaultCellStyle.Format = strFormat
                col.DefaultCellStyle.Alignment = alignment
                If intWidth = -1 Then
                    col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Else
                    col.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                    col.Width = intWidth
                End If
                mdgv.Columns.Add(col)
                Return col
            End Function

            Public Function AddColumnString(strDataPropertyName As String, strHeaderText As String, alignment As DataGridViewContentAlignment, Optional intWidth As Integer = -1) As DataGridViewColumn
                Return AddColumn(New DataGridViewTextBoxColumn, strDataPropertyName, strHeaderText, intWidth, String.Empty, alignment)
            End Function

            Public Function AddColumnDouble(strDataPropertyName As String, strHeaderText As String, Optional strFormat As String = "", Optional intWidth As Integer = -1) As DataGridViewColumn
                Return AddColumn(New DataGridViewTextBoxColumn, strDataPropertyName, strHeaderText, intWidth, strFormat, DataGridViewContentAlignment.MiddleRight)
            End Function

            Public Function AddColumnDouble(strDataPropertyName As String, strHeaderText As String, intWidth As Integer, strFormat As String) As DataGridViewColumn
                Return AddColumnDouble(strDataPropertyName, strHeaderText, strFormat, intWidth)
            End Function

            Public Function AddColumnInteger(strDataPropertyName As String, Optional intWidth As Integer = -1) As DataGridViewColumn
                Return AddColumnInteger(strDataPropertyName, strDataPropertyName, String.Empty, DataGridViewContentAlignment.MiddleRight, intWidth)
            End Function

            Public Function AddColumnInteger(strDataPropertyName As String, strHeaderText As String, strFormat As String, alignment As DataGridViewContentAlignment, Optional intWidth As Integer = -1) As DataGridViewColumn
                Return AddColumn(New DataGridViewTextBoxColumn, strDataPropertyName, strHeaderText, intWidth, strFormat, alignment)
            End Function

            Public Function AddColumnDate(strDataPropertyName As String, strHeaderText As String, Optional strFormat As String = "", Optional intWidth As Integer = -1) As DataGridViewColumn
                Return AddColumn(New DataGridViewTextBoxColumn, strDataPropertyName, strHeaderText, intWidth, strFormat, DataGridViewContentAlignment.MiddleCenter)
            End Function

            Public Function AddColumnBoolean(strDataPropertyName As String, strHeaderText As String, Optional intWidth As Integer = -1) As DataGridViewColumn
                Return AddColumn(New DataGridViewCheckBoxColumn, strDataPropertyName, strHeaderText, intWidth, String.Empty, DataGridViewContentAlignment.MiddleCenter)
            End Function
        End Class

    End Class

End Namespace
