' Sets up WinForms DataGridViews in three ways: read-only display grids, spreadsheet-style grids
' bound to a DataTable, and keyboard incremental search over a grid bound to a DataView. Both
' abstract wrappers call the subclass's DefineColumns from their constructors. Its AddColumn calls
' create a text box column whose DataPropertyName ties it to a DataTable field, and they also
' create that field when the wrapper owns the table. The search wrapper hooks KeyPress and
' SelectionChanged and builds a typed search string that expires after a wait. It moves the
' selection to the matching row in sorted order.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Aldenor.Windows.Forms
    ''' <summary>
    ''' Pairs a field name with its header text; the read-only wrapper adds one of these per
    ''' AddColumn call.
    ''' </summary>
    Public Class SwDataGridViewWrapperColumn
        Public ColumnName As String
        Public ColumnHeaderText As String

        Public Sub New(strColumnName As String, strColumnHeaderText As String)
            ColumnName = strColumnName
            ColumnHeaderText = strColumnHeaderText
        End Sub
    End Class

    Public Class SwDataGridViewWrapperColumnList
        Inherits List(Of SwDataGridViewWrapperColumn)
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Compares names case-insensitively and returns the position in this list. An unknown name
        ''' also returns 0, the same as the first column, so with "Id","Name" both "NAME"→1 and
        ''' "Zip"→0.
        ''' </summary>
        Public Function GetColumnIndex(strColumnName As String) As Integer
            strColumnName = strColumnName.ToLower
            For i = 0 To Count - 1
                If Item(i).ColumnName.ToLower = strColumnName Then
                    Return i
                End If
            Next
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' Columns are added to both DisplayDataTable and the grid, but this class never assigns the
    ''' grid's DataSource, so the caller binds the table.
    ''' </summary>
    Public MustInherit Class SwDataGridViewReadOnlyWrapper
        Public Property PrimaryKeyColumnName As String = String.Empty
        Public Property DisplayDataTable As DataTable 'table to be displayed
        Public Property DataGridView As DataGridView
        Public Property Columns As SwDataGridViewWrapperColumnList

        ''' <summary>
        ''' DisplayDataTable and Columns are created before DefineColumns runs because AddColumn
        ''' writes into both. In VB the subclass's field initializers run after this base
        ''' constructor, so DefineColumns cannot rely on them.
        ''' </summary>
        Public Sub New(dgv As DataGridView, boolAutoSizeColumns As Boolean, Optional intRowHeight As Integer = 16, Optional intFontSize As Integer = 8)
            DataGridView = dgv
            DisplayDataTable = New DataTable
            Columns = New SwDataGridViewWrapperColumnList

            'Default values.  Override with parameters from calling object
            dgv.RowTemplate.Height = intRowHeight
            ' Fonts are set through RowTemplate, so they apply to rows created after this point.
            dgv.RowTemplate.DefaultCellStyle.Font = New Font("Arial", intFontSize)

            ' With auto-generation off, only columns added through AddColumn appear when a table
            ' is bound.
            dgv.AutoGenerateColumns = False

            ' The formatting is applied before any column exists; DefineColumns runs last.
            SwDataGridView.FormatForReadOnlyTable(dgv, boolAutoSizeColumns, True, False)
            DefineColumns()
        End Sub

        Public MustOverride Sub DefineColumns()

        ''' <summary>
        ''' Adding a field name already in DisplayDataTable makes DataColumnCollection.Add throw, so
        ''' each name may be used once. A width of -1 keeps the grid's default width, and an empty
        ''' format leaves the cell style's format unset.
        ''' </summary>
        Public Function AddColumn(strFieldName As String, strHeaderText As String, type As Type, Optional intAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleLeft, Optional intWidth As Integer = -1, Optional strFormat As String = "") As DataGridViewColumn
            'Create the underlying column in the DataTable.
            Dim column As DataColumn = DisplayDataTable.Columns.Add(strFieldName, type)
            column.Caption = strHeaderText 'Need to set this so Excel report will have headings

            'Create the corresponding DataGridViewColumn
            Dim dgvTextBoxColumn As New DataGridViewTextBoxColumn
            dgvTextBoxColumn.DefaultCellStyle.Alignment = intAlignment

            'Set the Format property of the Cell Style if necessary
            If strFormat <> String.Empty Then
                dgvTextBoxColumn.DefaultCellStyle.Format = strFormat
            End If

            dgvTextBoxColumn.HeaderText = strHeaderText
            dgvTextBoxColumn.Name = strFieldName
            ' Binding works by name: the grid column shows the DataTable field with the same name.
            dgvTextBoxColumn.DataPropertyName = strFieldName
            dgvTextBoxColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            If intWidth <> -1 Then
                'Dont set width unless a non-default value is passed in.
                dgvTextBoxColumn.Width = intWidth
            End If

            'Create the matching internal column object and add to collection. 
            Dim clmn As New SwDataGridViewWrapperColumn(strFieldName, strHeaderText)
            ' Columns keeps the order of grid columns added here, so GetColumnIndex matches grid
            ' positions only when every grid column comes through AddColumn.
            Columns.Add(clmn)

            DataGridView.Columns.Add(dgvTextBoxColumn)
            Return dgvTextBoxColumn
        End Function

        ''' <summary>
        ''' The typed helpers fix the DataTable type and alignment: text left by default, integers
        ''' centered, doubles right-aligned, dates and times centered.
        ''' </summary>
        Public Function AddColumnString(strFieldName As String, strHeaderText As String, Optional intAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleLeft, Optional intWidth As Integer = -1) As DataGridViewColumn
            Return AddColumn(strFieldName, strHeaderText, GetType(String), intAlignment, intWidth)
        End Function

        Public Function AddColumnInteger(strFieldName As String, strHeaderText As String, Optional intWidth As Integer = -1) As DataGridViewColumn
            Return AddColumn(strFieldName, strHeaderText, GetType(Integer), DataGridViewContentAlignment.MiddleCenter, intWidth)
        End Function

        Public Function AddColumnDouble(strFieldName As String, strHeaderText As String, Optional intWidth As Integer = -1) As DataGridViewColumn
            Return AddColumn(strFieldName, strHeaderText, GetType(Double), DataGridViewContentAlignment.MiddleRight, intWidth)
        End Function

        Public Function AddColumnDouble(strFieldName As String, strHeaderText As String, strFormat As String, Optional intWidth As Integer = -1) As DataGridViewColumn
            Return AddColumn(strFieldName, strHeaderText, GetType(Double), DataGridViewContentAlignment.MiddleRight, intWidth, strFormat)
        End Function

        Public Function AddColumnCurrency(strFieldName As String, strHeaderText As String, Optional intWidth As Integer = -1) As DataGridViewColumn
            ' Currency is stored as Double and displayed with the "C" format of the current
            ' culture.
            Return AddColumnDouble(strFieldName, strHeaderText, "C", intWidth)
        End Function

        Public Function AddColumnDate(strFieldName As String, strHeaderText As String, Optional strFormat As String = "MM/dd/yyyy", Optional intWidth As Integer = -1) As DataGridViewColumn
            Return AddColumn(strFieldName, strHeaderText, GetType(DateTime), DataGridViewContentAlignment.MiddleCenter, intWidth, strFormat)
        End Function

        Public Function AddColumnTime(strFieldName As String, strHeaderText As String, Optional strFormat As String = "h:mm:ss tt", Optional intWidth As Integer = -1) As DataGridViewColumn
            Return AddColumn(strFieldName, strHeaderText, GetType(DateTime), DataGridViewContentAlignment.MiddleCenter, intWidth, strFormat)
        End Function

        ''' <summary>
        ''' The default format puts two spaces between the date and the time.
        ''' </summary>
        Public Function AddColumnDateTime(strFieldName As String, strHeaderText As String, Optional strFormat As String = "MM/dd/yyyy  h:mm:ss tt", Optional intWidth As Integer = -1) As DataGridViewColumn
            Return AddColumn(strFieldName, strHeaderText, GetType(DateTime), DataGridViewContentAlignment.MiddleCenter, intWidth, strFormat)
        End Function

        Public Function SelectedDataRow() As DataRow
            Return SwDataGridView.SelectedDataRow(DataGridView)
        End Function

        ''' <summary>
        ''' Returns the fallback without reading the grid when no key column is configured, and also
        ''' when no row is selected. The fallback is passed to GetIntegerValue for both of its
        ''' default arguments.
        ''' </summary>
        Public Function SelectedRowPrimaryKey(Optional intIfNoSelection As Integer = 0) As Integer
            If PrimaryKeyColumnName = String.Empty Then
                Return intIfNoSelection
            End If

            Dim row As DataRow = SelectedDataRow()
            If IsNothing(row) Then
                Return intIfNoSelection
            End If

            Return Aldenor.Data.SwDataRow.GetIntegerValue(row, PrimaryKeyColumnName, intIfNoSelection, intIfNoSelection)
        End Function
    End Class

    ''' <summary>
    ''' Unlike the read-only wrapper, this one binds the table to the grid itself, and it only
    ''' creates DataTable fields when it made the table.
    ''' </summary>
    Public MustInherit Class SwDataGridViewSpreadsheetWrapper
        Public Property DataGridView As DataGridView
        Public Property DataTable As DataTable
        Public Property AutoCreatedDataTable As Boolean
        Public MustOverride Sub DefineColumns()

        ''' <summary>
        ''' A supplied table must already contain fields named like the columns DefineColumns adds,
        ''' because AddColumn will not create them.
        ''' </summary>
        Public Sub New(dgv As DataGridView, Optional dt As DataTable = Nothing)
            DataGridView = dgv
            If dt Is Nothing Then
                AutoCreatedDataTable = True
                DataTable = New DataTable
            Else
                ' AutoCreatedDataTable is set before DefineColumns because AddColumn reads it to
                ' decide whether to add fields.
                AutoCreatedDataTable = False
                DataTable = dt
            End If

            dgv.AutoGenerateColumns = False
            ' Columns are defined before the DataSource is set, so an auto-created table already
            ' has its fields when the grid binds.
            DefineColumns()

            ' This uses the DataTable property, so an auto-created table is bound as well.
            dgv.DataSource = DataTable 'Set underlying data source of DataGridView (DataTable)
        End Sub

        ''' <summary>
        ''' There is no width parameter here; AddColumnCurrency sets width on the returned column
        ''' instead.
        ''' </summary>
        Public Function AddColumn(strFieldName As String, strHeaderText As String, type As Type, Optional intAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleLeft, Optional strFormat As String = "") As DataGridViewColumn
            'Create the underlying column in the DataTable if necessary.
            If AutoCreatedDataTable Then
                Dim column As DataColumn = DataTable.Columns.Add(strFieldName, type)
                column.Caption = strHeaderText 'Need to set this so Excel report will have headings
            End If

            'Create the corresponding DataGridViewColumn
            Dim dgvTextBoxColumn As New DataGridViewTextBoxColumn
            dgvTextBoxColumn.DefaultCellStyle.Alignment = intAlignment

            'Set the Format property of the Cell Style if necessary
            If strFormat <> String.Empty Then
                dgvTextBoxColumn.DefaultCellStyle.Format = strFormat
            End If

            ' A backslash in the header becomes a line break, so "Unit\Price" shows on two lines.
            dgvTextBoxColumn.HeaderText = strHeaderText.Replace("\", vbCrLf)
            dgvTextBoxColumn.Name = strFieldName
            dgvTextBoxColumn.DataPropertyName = strFieldName
            dgvTextBoxColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            DataGridView.Columns.Add(dgvTextBoxColumn)
            Return dgvTextBoxColumn
        End Function

        Public Function AddColumnString(strFieldName As String, strHeaderText As String, Optional intAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleLeft) As DataGridViewColumn
            Return AddColumn(strFieldName, strHeaderText, GetType(String), intAlignment)
        End Function

        Public Function AddColumnInteger(strFieldName As String, strHeaderText As String) As DataGridViewColumn
            Return AddColumn(strFieldName, strHeaderText, GetType(Integer), DataGridViewContentAlignment.MiddleCenter)
        End Function

        Public Function AddColumnDouble(strFieldName As String, strHeaderText As String) As DataGridViewColumn
            Return AddColumn(strFieldName, strHeaderText, GetType(Double), DataGridViewContentAlignment.MiddleRight)
        End Function

        Public Function AddColumnDouble(strFieldName As String, strHeaderText As String, strFormat As String) As DataGridViewColumn
            Return AddColumn(strFieldName, strHeaderText, GetType(Double), DataGridViewContentAlignment.MiddleRight, strFormat)
        End Function

        ''' <summary>
        ''' The width is applied after the column is created; -1 keeps the default.
        ''' </summary>
        Public Function AddColumnCurrency(strFieldName As String, strHeaderText As String, Optional intWidth As Integer = -1) As DataGridViewColumn
            Dim dgvColumn As DataGridViewColumn = AddColumnDouble(strFieldName, strHeaderText, "C")
            If intWidth <> -1 Then
                'Dont set width unless a non-default value is passed in.
                dgvColumn.Width = intWidth
            End If
            Return dgvColumn
        End Function

        ''' <summary>
        ''' The button column has no DataPropertyName, so it is not bound. Every cell shows
        ''' strButtonText because UseColumnTextForButtonValue is on. The column's Name is the button
        ''' text, so two buttons with the same text share a name.
        ''' </summary>
        Public Function AddColumnButton(strButtonText As String, strHeaderText As String) As DataGridViewColumn
            Dim dgvButtonColumn As New DataGridViewButtonColumn
            dgvButtonColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgvButtonColumn.HeaderText = strHeaderText.Replace("\", vbCrLf)
            dgvButtonColumn.Text = strButtonText
            dgvButtonColumn.UseColumnTextForButtonValue = True
            dgvButtonColumn.Name = strButtonText
            dgvButtonColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgvButtonColumn.DefaultCellStyle.BackColor = Global.System.Drawing.Color.LightGray
            DataGridView.Columns.Add(dgvButtonColumn)
            Return dgvButtonColumn
        End Function
    End Class

    ''' <summary>
    ''' Expects the grid's DataSource to be a DataView: Nothing makes the search do nothing, and a
    ''' DataTable makes DirectCast throw. Row positions in the view are used directly as grid row
    ''' indexes.
    ''' </summary>
    Public Class SwDataGridViewIncrementalSearchWrapper
        ''' <summary>
        ''' Raised after each key that changes the search string, and on every grid selection
        ''' change; the public IncrementalSearchFind does not raise it.
        ''' </summary>
        Public Event IncrementalSearchStringChanged(sender As Object, e As EventArgs)

        Public Property DataGridView As DataGridView
        Public Property IncrementalSearchColumnName As String
        Public Property IncrementalSearchString As String = String.Empty
        ''' <summary>
        ''' Holds the moment the current search string expires. Its default is DateTime.MinValue, so
        ''' the first key always starts a fresh string.
        ''' </summary>
        Public Property IncrementalSearchTimeout As DateTime
        Public Property IncrementalSearchWaitSeconds As Integer = 5

        Public Sub New(dgv As DataGridView, strIncrementalSearchColumnName As String)
            DataGridView = dgv
            IncrementalSearchColumnName = strIncrementalSearchColumnName
            AddHandler dgv.KeyPress, AddressOf DataGridView_KeyPress
            AddHandler dgv.SelectionChanged, AddressOf OnSelectedRowChanged
        End Sub

        ''' <summary>
        ''' Returns the index of the first entry in SelectedRows, or 0 when nothing is selected.
        ''' </summary>
        Private Function SelectedRow() As Integer
            If DataGridView.SelectedRows.Count = 0 Then
                Return 0
            Else
                Return DataGridView.SelectedRows(0).Index
            End If
        End Function

        ''' <summary>
        ''' Extending the previous string by one character continues from the current selection,
        ''' because earlier sorted rows cannot match a longer prefix. Any other change restarts at
        ''' row 0: "AB"→"ABC" searches from the selection, "AB"→"X" from row 0. StartsWith("") is
        ''' True, so a first character after an empty string also continues from the selection.
        ''' </summary>
        Public Sub IncrementalSearchFind(strNewSearchString As String)
            Dim strPreviousSearchString = IncrementalSearchString
            IncrementalSearchString = strNewSearchString

            If strNewSearchString.StartsWith(strPreviousSearchString) AndAlso strNewSearchString.Length = strPreviousSearchString.Length + 1 Then
                'This is the usual case, we are adding a character to IncrmentalSearchString
                IncrementalSearchFind(Nothing, SelectedRow)
            Else
                'Here if we crossed a column boundary without a timeout.  Start a new search
                IncrementalSearchFind(Nothing, 0)
            End If
        End Sub

        Private Sub IncrementalSearchFind(Optional dv As DataView = Nothing, Optional intRowStart As Integer = 0)
            ' Matching ignores case and hyphens, so "ab-1" and "AB1" compare equal.
            Dim strTarget As String = IncrementalSearchString.ToUpper.Replace("-", "")
            ' If no row is passed, the selection stays at the start row.
            Dim intRow As Integer = intRowStart 'Assume no matching record

            If dv Is Nothing Then dv = DirectCast(DataGridView.DataSource, DataView)
            If dv Is Nothing Then Exit Sub
            If dv.Count = 0 Then Exit Sub

            ' The target was captured before the string is cleared here, so this call still
            ' searches the previous text, from row 0.
            If dv.Sort <> IncrementalSearchColumnName Then
                dv.Sort = IncrementalSearchColumnName
                IncrementalSearchString = ""
                intRowStart = 0
            End If

            If intRowStart = -1 Then intRowStart = 0
            ' Rows are in ascending sort order. The loop advances over values below the target and
            ' stops on an exact or prefix match. Otherwise it keeps the last row below the target.
            ' For ADAMS, BAKER, BROWN, CLARK: "BR" stops at BROWN as a prefix (row 2). "BZ" passes
            ' BROWN, stops at CLARK and keeps row 2.
            For i = intRowStart To dv.Count - 1
                Dim row As DataRow = dv(i).Row
                Dim strComp As String = Aldenor.Data.SwDataRow.GetStringValue(row, IncrementalSearchColumnName, "", "").ToUpper.Replace("-", "")
                If strTarget = strComp Then
                    intRow = i
                    Exit For
                ElseIf strTarget > strComp Then
                    intRow = i
                Else
                    If strComp.StartsWith(strTarget) Then
                        'We found a row with an exact match of the first characters
                        intRow = i
                        Exit For
                    Else
                        'No possible match, exit
                        Exit For
                    End If
                End If
            Next

            DataGridView.Rows(intRow).Selected = True
            ' Setting CurrentCell to the first column of the row also scrolls the grid to that
            ' row.
            DataGridView.CurrentCell = DataGridView(0, intRow)
        End Sub

        Private Sub DataGridView_KeyPress(sender As Object, e As KeyPressEventArgs)
            ' Control characters are ignored except backspace, which shortens the search.
            If Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> vbBack Then Exit Sub

            Dim dv As DataView = DirectCast(DataGridView.DataSource, DataView)
            If dv Is Nothing Then Exit Sub
            If dv.Count = 0 Then Exit Sub

            ' Sorting the view by the search column is what makes the ordered scan in
            ' IncrementalSearchFind valid; a changed sort invalidates the typed text.
            If dv.Sort <> IncrementalSearchColumnName Then
                dv.Sort = IncrementalSearchColumnName
                IncrementalSearchString = ""
            End If

            ' Once the wait has passed, the next key starts a new string instead of extending the
            ' old one.
            If IncrementalSearchTimeout < DateTime.Now Then
                IncrementalSearchString = ""
            End If

            ' Backspace re-searches from row 0, since a shorter prefix can match earlier rows. The
            ' timeout and event change only when a character was actually removed.
            If e.KeyChar = vbBack Then
                If IncrementalSearchString.Length > 0 Then
                    IncrementalSearchString = Types.SwString.StrLeft(IncrementalSearchString, IncrementalSearchString.Length - 1)
                    IncrementalSearchFind(dv)
                    IncrementalSearchTimeout = DateTime.Now.AddSeconds(IncrementalSearchWaitSeconds)
                    RaiseEvent IncrementalSearchStringChanged(Me, New EventArgs)
                End If
            Else
                ' A new character searches onward from the selected row, which already holds the
                ' best match for the shorter prefix.
                IncrementalSearchString &= e.KeyChar
                IncrementalSearchFind(dv, SelectedRow)    'SelectedRow is 0 based
                IncrementalSearchTimeout = DateTime.Now.AddSeconds(IncrementalSearchWaitSeconds)
                RaiseEvent IncrementalSearchStringChanged(Me, New EventArgs)
            End If
        End Sub

        ''' <summary>
        ''' Only the event is raised here; IncrementalSearchString and the timeout are left
        ''' unchanged.
        ''' </summary>
        Private Sub OnSelectedRowChanged(sender As Object, e As EventArgs)
            'The user explicitly changed the selected row meaning that the incremental search string is no longer valid.
            RaiseEvent IncrementalSearchStringChanged(Me, New EventArgs)
        End Sub
    End Class
End Namespace
