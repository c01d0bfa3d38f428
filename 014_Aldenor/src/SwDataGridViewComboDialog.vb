Imports Aldenor.Data

''' <summary>
''' An editing control for the DataGridView that allows a
''' value to be selected via its button
''' </summary>
Public Class SwDataGridViewComboDialog
    Inherits UserControl
    Implements IDataGridViewEditingControl

    Private Property DataGridView As DataGridView = Nothing
    Private Property RowIndex As Integer = -1
    Private Property EditorValueChanged As Boolean = False
    Private Property SettingTextBox As Boolean = False
    Private Property TextBoxValueChanged As Boolean

    Private Property Value As Object

    Public Property ValueConverterFunction As Func(Of Object, String)

    Private mvarAllowFreeForm As Boolean = False
    Public Property AllowFreeForm() As Boolean
        Get
            AllowFreeForm = mvarAllowFreeForm
        End Get
        Set(rhs As Boolean)
            ' Make the property change if the new value is not the same.
            If mvarAllowFreeForm <> rhs Then
                ' Set the new value.
                mvarAllowFreeForm = rhs
                ' Change the BackColor to reflect if this combo dialog allows free form.
                If mvarAllowFreeForm Then
                    Me.BackColor = Color.White
                    Me.txtDisplay.BackColor = Color.White
                    ' ReadOnly follows AllowFreeForm. KeyUp and EditingControlWantsInputKey also
                    ' check the flag, so without free form Enter and the arrow keys get no special
                    ' handling.
                    Me.txtDisplay.ReadOnly = False
                Else
                    Me.BackColor = SystemColors.Control
                    Me.txtDisplay.BackColor = SystemColors.Control
                    Me.txtDisplay.ReadOnly = True
                End If
            End If
        End Set
    End Property

    Private mvarDisplayButton As Boolean = True
    Public Property DisplayButton() As Boolean
        Get
            DisplayButton = mvarDisplayButton
        End Get
        Set(rhs As Boolean)
            ' Only update the property if the new value is not the same.
            If mvarDisplayButton <> rhs Then
                ' Set the new value.
                mvarDisplayButton = rhs
                If mvarDisplayButton Then
                    Me.btnSelect.Visible = True
                    ' The width shifts only on a real change, so repeated sets cannot shrink the
                    ' box twice. With the designer sizes, hiding the 27-wide button widens the box
                    ' from 187 to 214.
                    Me.txtDisplay.Width -= Me.btnSelect.Width
                Else
                    Me.btnSelect.Visible = False
                    Me.txtDisplay.Width += Me.btnSelect.Width
                End If
            End If
        End Set
    End Property

    Public Class ValueEditedEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Only btnSelect_Click reads EndEdit, and TextChanged ignores it.
        ''' </summary>
        Public Property EndEdit As Boolean = True
    End Class

    Public Event ButtonClicked As EventHandler(Of ValueEditedEventArgs)
    ''' <summary>
    ''' This event is raised only from RaiseTextChangedEventIfNeeded, after Enter or when a cell
    ''' edit ends, not on each keystroke.
    ''' </summary>
    Public Event TextChanged As EventHandler(Of ValueEditedEventArgs)

    ''' <summary>
    ''' Used to return the display text on a GridView.
    ''' </summary>
    Public Overloads Property Text As String
        Get
            ' The text is trimmed here and in both formatted-value members, unlike GetEditorText,
            ' which returns the raw text.
            Return Me.txtDisplay.Text.Trim()
        End Get
        Set(ByVal swText As String)
            ' While this flag is set, txtDisplay_TextChanged neither flags a user edit nor dirties
            ' the cell, so text loaded from code does not count as an edit.
            Me.SettingTextBox = True
            Me.txtDisplay.Text = swText
            Me.SettingTextBox = False
        End Set
    End Property

    Public Sub RemoveExistingHandlers()
        ' ButtonClickedEvent is the delegate behind ButtonClicked and is Nothing while no handler
        ' is attached. GetInvocationList returns a copy, so removing handlers inside the loop does
        ' not disturb the iteration.
        If ButtonClickedEvent Is Nothing = False Then
            For Each d As EventHandler(Of ValueEditedEventArgs) In ButtonClickedEvent.GetInvocationList()
                RemoveHandler ButtonClicked, d
            Next
        End If

        If TextChangedEvent Is Nothing = False Then
            For Each d As EventHandler(Of ValueEditedEventArgs) In TextChangedEvent.GetInvocationList()
                RemoveHandler TextChanged, d
            Next
        End If
    End Sub

    ''' <summary>
    ''' The default mechanism for converting objects to strings uses .ToString(). To override this, set up the
    ''' ValueConverterFunction delegate. In this delegate, write your code to convert the object into the desired output string.
    ''' </summary>
    Private Shared Function DefaultValueConverter(value As Object) As String
        If value Is Nothing Then Return String.Empty
        Return value.ToString
    End Function

    ''' <summary>
    ''' The string itself becomes Value, and the change is flagged as a user edit.
    ''' </summary>
    Public Sub SetEditorText(strValue As String)
        ' Call the sub which allows the caller to choose whether the change in value triggers the combobox events.
        SetEditorValue(strValue, True)
    End Sub

    Public Function GetEditorText() As String
        Return txtDisplay.Text
    End Function

    Public Sub SetEditorValue(objValue As Object, boolWithEvents As Boolean)

        ' Value is kept apart from the shown text. Typing in free-form mode never changes it, and
        ' btnSelect_Click writes this object, not the text, into the cell.
        Value = objValue

        ' Set the display text.
        ' Make sure to set this code defensively: if any client code has already set the ValueConverterFunction, use that.
        Dim valueConverter As Func(Of Object, String) = Nothing
        ' With the default converter a Nothing value becomes an empty string. A custom converter
        ' receives Nothing as is.
        If ValueConverterFunction Is Nothing Then
            valueConverter = AddressOf DefaultValueConverter
        Else
            valueConverter = ValueConverterFunction
        End If
        Dim strDisplayText = valueConverter.Invoke(objValue)
        ' True writes the text box directly, so txtDisplay_TextChanged flags a user edit and marks
        ' the cell dirty. False goes through Text, whose SettingTextBox guard suppresses both.
        If boolWithEvents Then
            txtDisplay.Text = strDisplayText
        Else
            Text = strDisplayText
        End If

    End Sub
    Public Function GetEditorValue() As Object
        Return Me.Value
    End Function

    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.txtDisplay.Font = dataGridViewCellStyle.Font
        ' This copies the text box colour set by AllowFreeForm rather than the cell style's
        ' BackColor, so the control keeps its free-form or read-only look.
        Me.BackColor = Me.txtDisplay.BackColor
    End Sub

    Public Property EditingControlDataGridView() As System.Windows.Forms.DataGridView Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return Me.DataGridView
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridView)
            If Me.DataGridView Is Nothing = False Then
                RemoveHandler Me.DataGridView.CellEndEdit, AddressOf DataGridView_CellEndEdit
            End If
            Me.DataGridView = value
            If Me.DataGridView Is Nothing = False Then
                ' The handler moves to the assigned grid and fires for every cell of the grid. The
                ' TextBoxValueChanged flag still limits TextChanged to one raise per edit.
                AddHandler Me.DataGridView.CellEndEdit, AddressOf DataGridView_CellEndEdit
            End If
        End Set
    End Property
    Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Me.txtDisplay.Text.Trim()
        End Get
        Set(ByVal value As Object)
            SetFormattedValue(value)
        End Set
    End Property
    Public Property EditingControlRowIndex() As Integer Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return Me.RowIndex
        End Get
        Set(ByVal value As Integer)
            Me.RowIndex = value
        End Set
    End Property

    Public Property EditingControlValueChanged() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return Me.EditorValueChanged
        End Get
        Set(ByVal value As Boolean)
            Me.EditorValueChanged = value
        End Set
    End Property

    Public Function EditingControlWantsInputKey(ByVal keyData As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlWantsInputKey
        If Me.AllowFreeForm Then
            Select Case keyData
                Case Keys.Left
                    ' Left and Right stay in the box while the caret can still move or a selection
                    ' can collapse. At the edge they fall through, so the grid moves to the next
                    ' cell. For example, with text "abc" and the caret at 3, Right goes to the
                    ' grid.
                    If Me.txtDisplay.SelectionStart > 0 OrElse Me.txtDisplay.SelectionLength > 0 Then
                        Return True
                    End If
                Case Keys.Right
                    If Me.txtDisplay.SelectionStart < Me.txtDisplay.Text.Length OrElse Me.txtDisplay.SelectionLength > 0 Then
                        Return True
                    End If
                Case Keys.Enter, Keys.Return
                    ' Enter is kept only after an edit, so txtDisplay_KeyUp can commit it.
                    ' Otherwise the grid handles Enter as usual.
                    If Me.TextBoxValueChanged Then
                        ' Only want the enter key if a change to the underlying text has been made.
                        Return True
                    End If
            End Select
        End If
        Return Not dataGridViewWantsInputKey
    End Function

    Public ReadOnly Property EditingPanelCursor() As System.Windows.Forms.Cursor Implements System.Windows.Forms.IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return Me.Cursor
        End Get
    End Property
    Public Function GetEditingControlFormattedValue(ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object Implements System.Windows.Forms.IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Me.txtDisplay.Text.Trim()
    End Function

    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements System.Windows.Forms.IDataGridViewEditingControl.PrepareEditingControlForEdit
        If selectAll = True Then
            Me.txtDisplay.SelectAll()
        Else
            Me.txtDisplay.Select(Me.txtDisplay.Text.Length, 0)
        End If
        Me.EditorValueChanged = False
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property

    Private Sub SetFormattedValue(objFormattedValue As Object)
        ' Set the display text.
        If objFormattedValue Is Nothing Then
            ' Only the shown text changes here. Value keeps its object and the converter is not
            ' used.
            Me.Text = String.Empty
        Else
            Me.Text = objFormattedValue.ToString()
        End If
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        Dim _args As New ValueEditedEventArgs
        RaiseEvent ButtonClicked(Me, _args)
        ' EndEdit starts True, so the cell is overwritten with Me.Value when no handler is
        ' attached or a handler leaves EndEdit alone. A handler that sets it False keeps the edit
        ' open and leaves the cell unchanged.
        If _args.EndEdit Then
            ' Make sure that the current cell value is updated.
            Dim _dataGridViewCell = Me.DataGridView.CurrentCell
            Me.DataGridView.EndEditSafe
            Me.DataGridView.CurrentCell = Nothing
            _dataGridViewCell.Value = Me.Value
            Me.DataGridView.CurrentCell = _dataGridViewCell
        End If
    End Sub

    Private Sub txtDisplay_KeyUp(sender As Object, e As KeyEventArgs) Handles txtDisplay.KeyUp
        If Not Me.AllowFreeForm Then Exit Sub

        Select Case e.KeyData
            Case Keys.Return, Keys.Enter
                If Me.TextBoxValueChanged Then
                    ' Commit the value.
                    Me.DataGridView.CommitEdit(DataGridViewDataErrorContexts.Commit)
                    Me.RaiseTextChangedEventIfNeeded()
                    ' Selecting all means further typing replaces the committed text.
                    txtDisplay.SelectAll()
                End If
        End Select
    End Sub

    Private Sub txtDisplay_TextChanged(sender As Object, e As EventArgs) Handles txtDisplay.TextChanged
        If Not Me.SettingTextBox Then
            Me.TextBoxValueChanged = True
            Me.DataGridView.NotifyCurrentCellDirty(True)
        End If
    End Sub

    Private Sub DataGridView_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs)
        ' Depending on whether the DataGridView merely loses focus on committing a change, or does so in addition to
        ' leaving edit mode (which occurs if the End key - and possibly others - are pressed afterwards), we won't
        ' always want to trigger a commit upon a key press. Therefore, I'm not doing it as part of the EditingControlWantsInputKey
        ' function, but rather doing it when the cell no longer has the focus.
        ' The principal problem, of course, is in the last row of the DataGridView.
        Me.RaiseTextChangedEventIfNeeded()
    End Sub

    Private Sub RaiseTextChangedEventIfNeeded()
        ' As the parent code is notified of the change, discard any notification from the DataGridView.CellEndEdit.
        If Me.TextBoxValueChanged Then
            ' The flag is cleared before raising, so a handler that ends the edit and re-enters
            ' through CellEndEdit finds nothing left to report.
            Me.TextBoxValueChanged = False
            RaiseEvent TextChanged(Me, New ValueEditedEventArgs)
        End If
    End Sub

End Class
