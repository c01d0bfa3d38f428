' Turns a text box into a lookup field. Typing, or clicking the arrow picture, shows a separate
' form holding a read-only grid bound to a DataView, and the grid's selected row follows the
' closest match to the typed text by walking the view sorted on the value field. Initialize must
' run first: it builds the columns, sizes the form, and hooks the grid, the secondary search box
' and the parent form. A clicked row or Enter copies the row's value field into Value, which
' raises SelectedValueChanged and writes Text with IgnoreTextChangedMessage set so the list does
' not reopen. Clicking a column header opens a second search box that sorts and searches on that
' column, and leaving the control or moving, resizing or deactivating the parent closes the list
' and restores the last accepted Value.
Imports Aldenor.Drawing

Namespace Aldenor.Windows.Forms
    Public Class SwMultiColumnDropDownList
        Inherits TextBox

        ''' <summary>
        ''' Arrow picture placed at the right edge by the Resize handler; its hover and click events
        ''' swap the image and toggle the list.
        ''' </summary>
        Private WithEvents pbxDropDownIcon As PictureBox
        Private imgDropDownIcon As Image
        Private imgDropDownIconHover As Image
        ''' <summary>
        ''' Separate top-level form that hosts the grid and the secondary search label and text box;
        ''' created once in the constructor and afterwards only shown or hidden.
        ''' </summary>
        Private frmDropDown As frmSwMultiColumnDropDownList
        Private mvarDataGridView As DataGridView
        Private mvarDataView As DataView
        Private mvarValueFieldName As String
        ''' <summary>
        ''' Last accepted value-field string; Text is reset to it when a selection is abandoned.
        ''' </summary>
        Private mvarValue As String
        Private mvarSecondarySearchFieldName As String
        ''' <summary>
        ''' Set only when a grid row is clicked, so hover or keyboard selection does not change it;
        ''' -1 means no row has been clicked.
        ''' </summary>
        Private mvarSelectedRowIndex As Integer = -1
        ''' <summary>
        ''' Text of the previous incremental search, compared with the new text to decide whether
        ''' the search can resume from the current row.
        ''' </summary>
        Private mvarIncrementalSearchString As String = String.Empty
        Private mvarSecondarySearchString As String = String.Empty
        ''' <summary>
        ''' While True, TextChanged does nothing, so code can change Text without reopening the
        ''' list.
        ''' </summary>
        Private mvarIgnoreTextChangedMessage As Boolean
        ''' <summary>
        ''' True only while the drop-down form is being shown, so the parent's Deactivate caused by
        ''' that show does not close it again.
        ''' </summary>
        Private mvarDroppingDownList As Boolean

        Public Event SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs)

        Property ValueFieldName() As String
            Get
                Return mvarValueFieldName
            End Get
            Set(value As String)
                mvarValueFieldName = value
            End Set
        End Property

        Property Value() As String
            Get
                Return mvarValue
            End Get
            Set(value As String)
                ' The new value is stored before the event is raised, so handlers read the new
                ' Value while Text still shows the old text; the event fires only when the string
                ' actually differs.
                Dim valueChanged As Boolean = (mvarValue <> value)
                mvarValue = value
                Dim ignorePrevious As Boolean
                If valueChanged Then RaiseEvent SelectedValueChanged(Me, New EventArgs())

                ' Saving and restoring the flag, rather than clearing it, keeps it set for a
                ' caller that had already set it.
                ignorePrevious = IgnoreTextChangedMessage
                IgnoreTextChangedMessage = True
                Text = value
                IgnoreTextChangedMessage = ignorePrevious
            End Set
        End Property

        Private Property DataView() As DataView
            Get
                Return mvarDataView
            End Get
            Set(value As DataView)
                mvarDataView = value
                ' No view, or a view with no rows, disables the control; an empty table passed to
                ' Initialize leaves it disabled.
                Enabled = (value IsNot Nothing AndAlso value.Count > 0)
            End Set
        End Property

        ReadOnly Property DataGridView() As DataGridView
            Get
                Return mvarDataGridView
            End Get
        End Property

        Property IgnoreTextChangedMessage() As Boolean
            Get
                Return mvarIgnoreTextChangedMessage
            End Get
            Set(value As Boolean)
                mvarIgnoreTextChangedMessage = value
            End Set
        End Property

        Property DroppingDownList() As Boolean
            Get
                Return mvarDroppingDownList
            End Get
            Set(value As Boolean)
                mvarDroppingDownList = value
            End Set
        End Property

        Property IncrementalSearchString() As String
            Get
                Return mvarIncrementalSearchString
            End Get
            Set(value As String)
                mvarIncrementalSearchString = value
            End Set
        End Property

        Property SecondarySearchString() As String
            Get
                Return mvarSecondarySearchString
            End Get
            Set(value As String)
                mvarSecondarySearchString = value
            End Set
        End Property

        Property SecondarySearchFieldName() As String
            Get
                Return mvarSecondarySearchFieldName
            End Get
            Set(value As String)
                mvarSecondarySearchFieldName = value
            End Set
        End Property

        Private Property SelectedRowIndex() As Integer
            Get
                Return mvarSelectedRowIndex
            End Get
            Set(value As Integer)
                mvarSelectedRowIndex = value
            End Set
        End Property

        ReadOnly Property SelectedDataRow() As DataRow
            Get
                ' Reads the row recorded by the last cell click through the grid row's bound
                ' DataRowView; returns Nothing until a row has been clicked.
                If mvarSelectedRowIndex >= 0 Then
                    Return DirectCast(mvarDataGridView.Rows(mvarSelectedRowIndex).DataBoundItem, DataRowView).Row
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Sub New()
            ' Skips building the icon and drop-down form in design mode; the Resize handler's
            ' Nothing check and the DesignMode tests in other handlers rely on this.
            If DesignMode Then Return

            imgDropDownIcon = SwImage.LoadImageFromAssembly("DropDownIcon.bmp", "")
            imgDropDownIconHover = SwImage.LoadImageFromAssembly("DropDownIconHover.bmp", "")

            pbxDropDownIcon = New PictureBox()
            pbxDropDownIcon.Image = imgDropDownIcon
            pbxDropDownIcon.Cursor = Cursors.Default
            Controls.Add(pbxDropDownIcon)

            frmDropDown = New frmSwMultiColumnDropDownList
            ' The control works on the form's grid directly, so all binding and sizing below
            ' happen on that one grid.
            mvarDataGridView = frmDropDown.DataGridView1
        End Sub

        Sub Initialize(ByVal dtData As DataTable,
                       ByVal strFieldNames() As String,
                       ByVal strHeaderText() As String,
                       ByVal intColumnWidths() As Integer,
                       ByVal strValueFieldName As String,
                       ByVal strDropDownFormTitleText As String)
            ' Wraps the table in a new DataView with no filter or sort and hands off to the
            ' DataView overload.
            Dim dvData As New DataView(dtData)
            Initialize(dvData, strFieldNames, strHeaderText, intColumnWidths, strValueFieldName, strDropDownFormTitleText)
        End Sub

        Sub Initialize(ByVal dvData As DataView,
                       ByVal strFieldNames() As String,
                       ByVal strHeaderText() As String,
                       ByVal intColumnWidths() As Integer,
                       ByVal strValueFieldName As String,
                       ByVal strDropDownFormTitleText As String)

            With DataGridView
                SwDataGridView.FormatForReadOnlyTable(DataGridView, False, True, False)
                .RowsDefaultCellStyle.Font = New Font("Arial", 9)
                .RowTemplate.Height = 15
                ' Columns are added by hand with automatic generation off, so only the listed
                ' fields appear, in the listed order.
                .AutoGenerateColumns = False

                Dim dgvc As DataGridViewTextBoxColumn
                Dim intWidth As Integer
                For i As Integer = 0 To strFieldNames.Length - 1
                    dgvc = New DataGridViewTextBoxColumn()

                    dgvc.DataPropertyName = strFieldNames(i)
                    ' Header and width arrays may be shorter than the field list; missing headers
                    ' fall back to the field name and missing widths to 120, e.g. three fields
                    ' with widths {80} give columns of 80, 120 and 120, a grid of 320 plus the
                    ' scroll bar width.
                    If strHeaderText.Length > i Then
                        dgvc.HeaderText = strHeaderText(i)
                    Else
                        dgvc.HeaderText = strFieldNames(i)
                    End If

                    If intColumnWidths.Length > i Then
                        dgvc.Width = intColumnWidths(i)
                    Else
                        dgvc.Width = 120
                    End If
                    .Columns.Add(dgvc)
                    intWidth += dgvc.Width
                Next

                ' The vertical scroll bar width is added so the summed column widths still fit
                ' when the list scrolls.
                .Width = intWidth + SystemInformation.VerticalScrollBarWidth
                .DataSource = dvData
            End With
            ' Going through the property rather than the field also enables or disables the
            ' control by row count.
            DataView = dvData
            ValueFieldName = strValueFieldName

            SwDataGridView.MakeLastColumnFill(DataGridView)

            ' Capture relevant events.
            AddHandler DataGridView.CellMouseEnter, AddressOf DataGridView_CellMouseEnter
            AddHandler DataGridView.CellClick, AddressOf DataGridView_CellContentClick
            AddHandler DataGridView.KeyPress, AddressOf DataGridView_KeyPress
            AddHandler DataGridView.ColumnHeaderMouseClick, AddressOf DataGridView_ColumnHeaderMouseClick

            ' Prepare secondary search textbox
            AddHandler frmDropDown.txtSecondaryColumn.TextChanged, AddressOf txtSecondarySearch_TextChanged
            AddHandler frmDropDown.txtSecondaryColumn.KeyPress, AddressOf txtSecondarySearch_KeyPress

            ' Size and position the dropdown listbox form
            Dim intHeight As Integer = DataGridView.ColumnHeadersHeight + (DataGridView.Rows.Count * DataGridView.RowTemplate.Height)
            ' The grid only shrinks to fit a short list: header height plus rows times 15, plus 1,
            ' e.g. a 20-pixel header and 3 rows gives 66; a long list keeps the grid's designed
            ' height and scrolls.
            If intHeight < DataGridView.Height Then DataGridView.Height = intHeight + 1
            frmDropDown.Text = strDropDownFormTitleText
            ' The form takes the grid's final size, and ShowSecondarySearch later positions its
            ' box against this height.
            frmDropDown.Width = DataGridView.Width
            frmDropDown.Height = DataGridView.Height

            ' Don't let DropDownList window get left behind when parent form is moved or sized.
            Dim frmParent As Form = SwForm.FindParentForm(Me)
            ' Moving, resizing or deactivating the parent closes the list, because the drop-down
            ' is a separate form whose position is fixed when it opens.
            AddHandler frmParent.Move, AddressOf frmParent_Move
            AddHandler frmParent.Resize, AddressOf frmParent_Resize
            AddHandler frmParent.Deactivate, AddressOf frmParent_Decativate
        End Sub

        Private Sub MoveDropDownList()
            Dim location As Point = SwForm.GetControlLocationRelativeToScreen(Me)
            ' Screen coordinates are needed because the drop-down is a separate form, not a child
            ' of the text box.
            frmDropDown.Left = location.X + SystemInformation.BorderSize.Width + 3
            frmDropDown.Top = location.Y + Height + SystemInformation.CaptionHeight + 5
        End Sub

        Private Sub DropDownList()
            If DataView Is Nothing Then Return  ' Control has not yet been initialized.

            MoveDropDownList()

            ' Use the value field for incremental search.     
            DataView.Sort = ValueFieldName
            ' Sorting on the value field first means the search walks the view in the same order
            ' it compares in.
            IncrementalSearchFind(Text)

            ' Showing the form activates it and deactivates the parent; the flag makes
            ' frmParent_Decativate ignore that event.
            DroppingDownList = True
            frmDropDown.Show()
            ' Set focus back to original control.  This way the user can continue typing.
            SwForm.SetAlwaysOnTop(frmDropDown, True)
            DroppingDownList = False
            Focus()
        End Sub

        Private Sub CloseDropDownList()
            SwForm.SetAlwaysOnTop(frmDropDown, False)
            frmDropDown.Hide()
            ' Focus returns to the text box, whose GotFocus handler hides any secondary search
            ' box.
            Focus()
        End Sub

        Private Sub AcceptSelectedRow()
            ' Uses the grid's selected row, which hover, a search or a click may have set; with
            ' none selected, Value is left as it was.
            Dim dr As DataRow = SwDataGridView.SelectedDataRow(DataGridView)
            If dr IsNot Nothing Then Value = Data.SwDataRow.GetStringValue(dr, ValueFieldName, "", "")

            ' Text is written without IgnoreTextChangedMessage, so if it differs TextChanged
            ' reopens the list; closing it afterwards leaves it hidden.
            Text = Value
            CloseDropDownList()
        End Sub

        Private Sub RevertSelection()
            ' An emptied text box counts as clearing the selection and raises SelectedValueChanged
            ' if Value was set; any other typed text is discarded in favour of the last accepted
            ' Value.
            If Text = String.Empty Then Value = String.Empty

            Text = Value
            CloseDropDownList()
        End Sub

        Private Sub ShowSecondarySearch(ByVal intColumnNumber As Integer)
            Dim reduceDataGridHeight As Boolean
            ' The grid is shortened only when the box was hidden, so clicking another header while
            ' it is open does not shrink the grid twice; HideSecondarySearch gives back the same
            ' amount.
            If frmDropDown.lblSecondaryColumn.Visible = False Then reduceDataGridHeight = True

            ' The clicked column's bound field becomes the secondary search field, and the search
            ' string is cleared so the first character typed counts as one appended character.
            SecondarySearchFieldName = DataGridView.Columns(intColumnNumber).DataPropertyName
            SecondarySearchString = String.Empty
            With frmDropDown.lblSecondaryColumn
                .Visible = True
                frmDropDown.txtSecondaryColumn.Visible = True

                ' Initialize labels and textboxes.
                Dim strLabelText As String = DataGridView.Columns(intColumnNumber).HeaderText
                .Text = strLabelText & ":"
                .Left = 1
                ' The label sits 4 pixels lower than the text box at the form's bottom edge, in
                ' the space freed by shortening the grid.
                .Top = (frmDropDown.Height - frmDropDown.txtSecondaryColumn.Height) + 2
            End With
            With frmDropDown.txtSecondaryColumn
                .Text = String.Empty
                .Left = frmDropDown.lblSecondaryColumn.Width + 2
                ' The text box fills the width left after the label with 2-pixel margins, and
                ' takes focus so typing goes to the secondary search.
                .Width = frmDropDown.Width - .Left - 2
                .Top = (frmDropDown.Height - .Height) - 2
                .Focus()
            End With

            If reduceDataGridHeight Then
                DataGridView.Height -= frmDropDown.txtSecondaryColumn.Height + 1
            End If

        End Sub

        Private Sub HideSecondarySearch()
            ' Nothing to undo when the box is already hidden, which keeps the grid from growing on
            ' repeated calls.
            If frmDropDown.lblSecondaryColumn.Visible = False Then Return

            DataGridView.Height += frmDropDown.txtSecondaryColumn.Height + 1
            frmDropDown.lblSecondaryColumn.Visible = False
            frmDropDown.txtSecondaryColumn.Visible = False
        End Sub

        Private Sub SwMultiColumnDropDownList_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
            If DesignMode Then Return

            ' Any key typed in the main text box returns to the value-field search.
            HideSecondarySearch()

            ' Enter accepts the highlighted row only while the list is open; otherwise the key is
            ' left to the text box.
            If e.KeyChar = vbCr Then
                If frmDropDown.Visible Then AcceptSelectedRow()
            End If
        End Sub

        Private Sub SwMultiColumnDropDownList_Resize(sender As Object, e As EventArgs) Handles Me.Resize
            If pbxDropDownIcon Is Nothing Then Return
            ' The icon sits 19 pixels from the right edge and must be moved on every resize; it is
            ' Nothing in design mode.
            pbxDropDownIcon.Left = Width - 19
            pbxDropDownIcon.Top = 0
        End Sub

        Private Sub SwMultiColumnDropDownList_TextChanged(sender As Object, e As EventArgs) Handles Me.TextChanged
            If DesignMode Then Return

            ' Whenever the textbox text changes as a result of user typing, 
            ' we want to revert the control to its original state.  We do not 
            ' want to revert the contol to its original state just because the SelectedValue
            ' property was programmatically set to a different value.
            If IgnoreTextChangedMessage = True Then Return

            ' Any typed change hides the secondary box and re-runs the value-field search before
            ' the list is shown.
            HideSecondarySearch()
            ' Redisplay the list of possible data from the dropdown list
            IncrementalSearchFind(Text)
            DropDownList()
        End Sub

        Private Sub SwMultiColumnDropDownList_Leave(sender As Object, e As EventArgs) Handles Me.Leave
            If DesignMode Then Return

            ' Leaving with the list open abandons the selection rather than accepting the
            ' highlighted row.
            If frmDropDown.Visible = True Then
                RevertSelection()
            End If
        End Sub

        Private Sub SwMultiColumnDropDownList_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
            HideSecondarySearch()
        End Sub

        Private Sub pbxDropDownIcon_MouseEnter(sender As Object, e As EventArgs) Handles pbxDropDownIcon.MouseEnter
            pbxDropDownIcon.Image = imgDropDownIconHover
        End Sub

        Private Sub pbxDropDownIcon_MouseLeave(sender As Object, e As EventArgs) Handles pbxDropDownIcon.MouseLeave
            pbxDropDownIcon.Image = imgDropDownIcon
        End Sub

        Private Sub pbxDropDownIcon_Click(sender As Object, e As EventArgs) Handles pbxDropDownIcon.Click
            ' The icon toggles: it opens the list, or closes it without accepting when it is
            ' already open.
            If frmDropDown.Visible = False Then
                DropDownList()
            Else
                RevertSelection()
            End If
        End Sub

        Private Sub DataGridView_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            ' Hovering selects the row under the pointer, so a following Enter accepts that row;
            ' header cells have RowIndex -1 and are skipped.
            If e.RowIndex >= 0 Then
                With frmDropDown.DataGridView1
                    .Rows(e.RowIndex).Selected = True
                End With
            End If
        End Sub

        Private Sub DataGridView_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            ' Clicking a data row accepts it at once; a click with RowIndex -1 is on a header and
            ' opens the secondary search for that column.
            If e.RowIndex >= 0 Then

                DataGridView.Rows(e.RowIndex).Selected = True
                SelectedRowIndex = e.RowIndex
                AcceptSelectedRow()
            Else
                ShowSecondarySearch(e.ColumnIndex)
            End If
        End Sub

        Private Sub DataGridView_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            ' Sorts the view by the field stored in SecondarySearchFieldName, which
            ' ShowSecondarySearch sets from the clicked header.
            DataView.Sort = SecondarySearchFieldName
        End Sub

        Private Sub DataGridView_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)

            If e.KeyChar = vbCr Then
                If frmDropDown.Visible Then AcceptSelectedRow()
            End If
        End Sub

        ''' <summary>
        ''' Since the drop-down does not follow the parent, a move closes it and reverts the text
        ''' instead of repositioning it.
        ''' </summary>
        Private Sub frmParent_Move(ByVal sender As Object, ByVal e As EventArgs)
            If frmDropDown.Visible Then RevertSelection()
        End Sub

        Private Sub frmParent_Decativate(ByVal sender As Object, ByVal e As EventArgs)
            ' Ignores the deactivation caused by showing the drop-down itself.
            If DroppingDownList Then Return
            ' A click into the drop-down deactivates the parent before the grid takes focus.
            If frmDropDown.Bounds.Contains(MousePosition) Then Return
            If DataGridView.Focused Then
                '
                ' Within dropdown list. but the user has clicked on a vertical
                ' scroll bar and will continue scrolling.
                '
                Return
            Else
                ' In any other case the list closes and the typed text reverts.
                If frmDropDown.Visible Then RevertSelection()
            End If
        End Sub

        Private Sub frmParent_Resize(ByVal sender As Object, ByVal e As EventArgs)
            If frmDropDown.Visible Then RevertSelection()
        End Sub

        Sub IncrementalSearchFind(ByVal strNewSearchString As String)
            Dim strPreviousSearchString As String = IncrementalSearchString
            IncrementalSearchString = strNewSearchString

            ' The search resumes from the selected row only when exactly one character was
            ' appended, e.g. "AB" to "ABC"; "ABC" to "AB" or any replacement restarts at row 0,
            ' and going from empty to one character counts as appending.
            If strNewSearchString.StartsWith(strPreviousSearchString) AndAlso
               strNewSearchString.Length = strPreviousSearchString.Length + 1 Then
                Dim dgv As DataGridView = DataGridView
                ' The user added a character to the end of the search
                ' string.  Therefore, we can simply continue searching 
                ' starting with the current row.
                Dim intCurrentRow As Integer = SwDataGridView.SelectedRowIndex(dgv)
                ' A -1 from SwDataGridView.SelectedRowIndex is treated by the private overload as
                ' row 0.
                IncrementalSearchFind(intCurrentRow)
            Else
                ' The user has done something other than simply adding
                ' a character to the end of the search string.
                ' Therefore, we need to search from the beginning of
                ' the search list.
                IncrementalSearchFind()
            End If
        End Sub

        Private Sub IncrementalSearchFind(Optional ByVal intRowStart As Integer = 0)
            ' Case and hyphens are ignored on both sides, e.g. "ab-1" and "AB1" compare equal.
            Dim strSearchString As String = IncrementalSearchString.ToUpper.Replace("-", "")
            Dim intRow As Integer = intRowStart

            Dim dvData As DataView = DataView
            If dvData Is Nothing Then Return

            ' If another sort was applied, for example by a header click, the value-field sort is
            ' restored, the stored search string is cleared and the walk starts at row 0.
            If dvData.Sort <> ValueFieldName Then
                dvData.Sort = ValueFieldName
                IncrementalSearchString = ""
                intRowStart = 0
            End If

            If intRowStart = -1 Then intRowStart = 0 ' Begin at the beginning
            intRow = intRowStart

            ' Keeps the last row that sorts before the search text and stops at an exact match, at
            ' the first row that starts with the text, or at the first row after it; e.g. values
            ' 100, 120, 130 with search "12": 100 sorts before, so row 0 is kept, then 120 starts
            ' with "12", so row 1 is chosen.
            For i As Integer = intRowStart To dvData.Count - 1
                Dim dr As DataRow = dvData(i).Row
                Dim strSortField As String = Data.SwDataRow.GetStringValue(dr, ValueFieldName, "", "").ToUpper.Replace("-", "")

                If strSearchString = strSortField Then
                    ' Exact match
                    intRow = i
                    Exit For
                ElseIf strSearchString >= strSortField Then
                    ' No match yet
                    intRow = i
                Else
                    If strSortField.StartsWith(strSearchString) Then
                        ' Match on first characters (partial)
                        intRow = i
                        Exit For
                    Else
                        ' String in sort field column comes after search string:  Give up
                        Exit For
                    End If
                End If
            Next

            ' The chosen row is selected and made current in column 0, which scrolls it into view;
            ' if the first row examined already sorts after the text, the starting row is kept.
            DataGridView.Rows(intRow).Selected = True
            DataGridView.CurrentCell = DataGridView.Item(0, intRow)
        End Sub

        ' 
        ' Because the user has not specified the column by which to sort
        ' the second search box, we simply assume the secondary search 
        ' should be on the same table that is displayed in the dropdown 
        ' list.  Further, we further assume that the user wants to see the 
        ' sort column in the leftmost column of the dropdown list table.
        '
        Private Sub txtSecondarySearch_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            If DesignMode Then Return

            ' Each edit re-runs the search on the secondary field.
            SecondarySearchFind(frmDropDown.txtSecondaryColumn.Text)
        End Sub

        Private Sub txtSecondarySearch_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            If DesignMode Then Return

            ' Enter in the secondary box accepts the highlighted row even though focus is outside
            ' the grid.
            If e.KeyChar = vbCr Then AcceptSelectedRow()
        End Sub

        Sub SecondarySearchFind(ByVal strNewSearchString As String)
            Dim strPreviousSearchString As String = SecondarySearchString
            SecondarySearchString = strNewSearchString

            ' Same append rule as IncrementalSearchFind, tracked in SecondarySearchString so the
            ' two searches keep separate histories.
            If strNewSearchString.StartsWith(strPreviousSearchString) AndAlso
               strNewSearchString.Length = strPreviousSearchString.Length + 1 Then
                Dim dgv As DataGridView = DataGridView
                ' The user added a character to the end of the search
                ' string.  Therefore, we can simply continue searching 
                ' starting with the current row.
                Dim intCurrentRow As Integer = SwDataGridView.SelectedRowIndex(dgv)
                SecondarySearchFind(intCurrentRow)
            Else
                ' The user has done something other than simply adding
                ' a character to the end of the search string.
                ' Therefore, we need to search from the beginning of
                ' the search list.
                SecondarySearchFind()
            End If
        End Sub

        Private Sub SecondarySearchFind(Optional ByVal intRowStart As Integer = 0)
            Dim strSearchString As String = SecondarySearchString.ToUpper.Replace("-", "")
            Dim intRow As Integer = intRowStart

            Dim dvData As DataView = DataView
            If dvData Is Nothing Then Return

            ' A view still sorted on another field is re-sorted on the secondary field and
            ' searched from row 0.
            If dvData.Sort <> SecondarySearchFieldName Then
                dvData.Sort = SecondarySearchFieldName
                SecondarySearchString = ""
                intRowStart = 0
            End If

            If intRowStart = -1 Then intRowStart = 0 ' Begin at the beginning
            intRow = intRowStart

            ' Same walk as the value-field search, comparing the secondary field; the current cell
            ' is still set in column 0 whatever field matched.
            For i As Integer = intRowStart To dvData.Count - 1
                Dim dr As DataRow = dvData(i).Row
                Dim strSortField As String = Data.SwDataRow.GetStringValue(dr, SecondarySearchFieldName, "", "").ToUpper.Replace("-", "")

                If strSearchString = strSortField Then
                    ' Exact match
                    intRow = i
                    Exit For
                ElseIf strSearchString >= strSortField Then
                    ' No match yet
                    intRow = i
                Else
                    If strSortField.StartsWith(strSearchString) Then
                        ' Match on first characters (partial)
                        intRow = i
                        Exit For
                    Else
                        ' String in sort field column comes after search string:  Give up
                        Exit For
                    End If
                End If
            Next

            DataGridView.Rows(intRow).Selected = True
            DataGridView.CurrentCell = DataGridView.Item(0, intRow)
        End Sub


    End Class

End Namespace
