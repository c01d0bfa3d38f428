' The cell stores a data value but shows the display text at the same position in a parallel list.
' GetItemList builds those lists on every call by raising the column's event, and uses the
' column's own DisplayValues and DataValues when the handler leaves ItemSource as Column.
' GetFormattedValue maps data to display and ParseFormattedValue maps display back, so each format
' or parse runs the handler again. InitializeEditingControl fills the drop-down from the same
' lists.
Imports System.Windows.Forms

Namespace Aldenor.Windows.Forms

    ''' <summary>
    ''' Text cell of SwDataGridViewComboBoxColumn: it stores the data value, shows the matching display
    ''' value and edits with a drop-down of the column's lists (or the lists a GetItemList handler gives).
    ''' </summary>
    Public Class SwDataGridViewComboBoxCell
        Inherits DataGridViewTextBoxCell

        ''' <summary>
        ''' The grid creates a control of this type for editing and then calls
        ''' InitializeEditingControl, whose cast depends on this type.
        ''' </summary>
        Public Overrides ReadOnly Property EditType As Type
            Get
                Return GetType(SwDataGridViewComboBoxEditingControl)
            End Get
        End Property

        ''' <summary>
        ''' A row index outside the grid's rows, such as -1, leaves DataRow unset; an unbound row
        ''' does too.
        ''' </summary>
        Private Function GetItemList(intRowIndex As Integer) As SwDataGridViewComboBoxColumn.GetItemListEventArgs
            Dim col As SwDataGridViewComboBoxColumn = CType(OwningColumn, SwDataGridViewComboBoxColumn)
            Dim e As New SwDataGridViewComboBoxColumn.GetItemListEventArgs With {
                .ColumnIndex = ColumnIndex, .RowIndex = intRowIndex, .DataGridView = DataGridView, .Column = col, .Cell = Me,
                .EmptyDataValue = col.EmptyDataValue, .ShowEmptyValue = col.ShowEmptyValue}
            If intRowIndex >= 0 AndAlso intRowIndex < DataGridView.Rows.Count Then
                Dim drv As DataRowView = TryCast(DataGridView.Rows(intRowIndex).DataBoundItem, DataRowView)
                If drv IsNot Nothing Then e.DataRow = drv.Row
            End If
            col.RaiseGetItemListEvent(e)
            ' Here the column's lists replace whatever lists the handler put in.
            If e.ItemSource = SwDataGridViewComboBoxColumn.ItemSource.Column Then
                e.DisplayValues = col.DisplayValues
                e.DataValues = col.DataValues
            End If
            Return e
        End Function

        Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
            MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
            Dim ctl As SwDataGridViewComboBoxEditingControl = CType(DataGridView.EditingControl, SwDataGridViewComboBoxEditingControl)
            Dim e As SwDataGridViewComboBoxColumn.GetItemListEventArgs = GetItemList(rowIndex)
            ' DropDown lets the user type text that is not in the list, and ParseFormattedValue
            ' then keeps it as the data value.
            ctl.DropDownStyle = If(CType(OwningColumn, SwDataGridViewComboBoxColumn).AllowCustomValues, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
            ctl.Items.Clear()
            ' The blank entry shifts the positions by one, but matching goes by text, so the data
            ' lists stay aligned.
            If e.ShowEmptyValue Then ctl.Items.Add(String.Empty)
            ctl.Items.AddRange(e.DisplayValues.ToArray)
            ctl.Text = If(initialFormattedValue, String.Empty).ToString
            ' This gives -1 and no selection when the text is not in the list.
            ctl.SelectedIndex = ctl.Items.IndexOf(ctl.Text)
        End Sub

        ''' <summary>
        ''' The display value for the stored data value; a value not in the list shows as it is.
        ''' </summary>
        Protected Overrides Function GetFormattedValue(value As Object, rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, valueTypeConverter As System.ComponentModel.TypeConverter, formattedValueTypeConverter As System.ComponentModel.TypeConverter, context As DataGridViewDataErrorContexts) As Object
            ' GetItemList needs the grid, so a cell that is not in a grid shows as blank.
            If value Is Nothing OrElse IsDBNull(value) OrElse DataGridView Is Nothing Then Return String.Empty
            Dim e As SwDataGridViewComboBoxColumn.GetItemListEventArgs = GetItemList(rowIndex)
            ' For example, DataValues {"1","2"} and DisplayValues {"One","Two"} show 2 as "Two",
            ' and show 5 as "5".
            Dim intIndex As Integer = e.DataValues.IndexOf(value.ToString)
            If value.ToString = e.EmptyDataValue Then Return String.Empty
            ' The bound check covers lists of unequal length.
            If intIndex >= 0 AndAlso intIndex < e.DisplayValues.Count Then Return e.DisplayValues(intIndex)
            Return value.ToString
        End Function

        ''' <summary>
        ''' The data value for the chosen display value; the empty entry gives EmptyDataValue, a typed value is kept.
        ''' </summary>
        Public Overrides Function ParseFormattedValue(formattedValue As Object, cellStyle As DataGridViewCellStyle, formattedValueTypeConverter As System.ComponentModel.TypeConverter, valueTypeConverter As System.ComponentModel.TypeConverter) As Object
            Dim strDisplay As String = If(formattedValue, String.Empty).ToString
            Dim e As SwDataGridViewComboBoxColumn.GetItemListEventArgs = GetItemList(RowIndex)
            If strDisplay = String.Empty Then Return e.EmptyDataValue
            Dim intIndex As Integer = e.DisplayValues.IndexOf(strDisplay)
            ' With duplicate display texts, the first one wins: "Two" gives "2".
            If intIndex >= 0 AndAlso intIndex < e.DataValues.Count Then Return e.DataValues(intIndex)
            Return strDisplay
        End Function

    End Class

End Namespace
