' Defines a grid column whose cells are edited through a ComboBox-based editing control, together
' with that control. The column keeps lists of display and data values, empty-value and null-value
' settings, installs SwDataGridViewComboBoxCell as its cell template, and raises GetItemList so
' handlers can supply a list for each cell. The editing control keeps two dirty flags. A selection
' change sets Dirty, which notifies the grid at once. Typed text only sets TextDirty, which is
' reported to the grid when focus leaves or when Left/Right moves past the edge of the text.
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports Aldenor.Data

Namespace Aldenor.Windows.Forms
    ''' <summary>
    ''' The grid hosts this as the editing control. Setting EditingControlFormattedValue clears
    ''' TextDirty, so text the grid loads is not counted as a user edit.
    ''' </summary>
    Public Class SwDataGridViewComboBoxEditingControl : Inherits ComboBox : Implements System.Windows.Forms.IDataGridViewEditingControl

#Region "Private Variables"
        Private mvarDataGridView As DataGridView
        Private mvarRowIndex As Integer
        ''' <summary>
        ''' Set by selection changes or by the grid through EditingControlValueChanged.
        ''' </summary>
        Private mvarDirty As Boolean
        ''' <summary>
        ''' Set only by user typing. It is reported to the grid lazily, on LostFocus or on a
        ''' Left/Right key that leaves the text.
        ''' </summary>
        Friend Property TextDirty As Boolean
#End Region

        Public Sub New()
            MyBase.new()
            TextDirty = False
        End Sub
#Region "Public Properties"
        ''' <summary>
        ''' The getter ORs both flags, so typed but unreported text still counts as a change. The
        ''' setter notifies the grid only when the value is True and a grid is attached. Setting
        ''' False leaves TextDirty untouched.
        ''' </summary>
        Public Property Dirty As Boolean
            Get
                Dirty = mvarDirty OrElse TextDirty
            End Get
            Set(ByVal Value As Boolean)
                mvarDirty = Value
                If mvarDirty Then
                    If Not mvarDataGridView Is Nothing Then
                        mvarDataGridView.NotifyCurrentCellDirty(mvarDirty)
                    End If
                End If
            End Set
        End Property
#End Region

#Region "Implements IDataGridViewEditingControl"
        Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle) Implements System.Windows.Forms.IDataGridViewEditingControl.ApplyCellStyleToEditingControl
            With dataGridViewCellStyle
                Me.ForeColor = .ForeColor
                Me.BackColor = .BackColor
                Me.Font = .Font
            End With

        End Sub

        ''' <summary>
        ''' Resets only mvarDirty. TextDirty keeps its last value, which the formatted-value setter
        ''' normally cleared. The selectAll argument is not used.
        ''' </summary>
        Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements System.Windows.Forms.IDataGridViewEditingControl.PrepareEditingControlForEdit
            Dirty = False
            SwComboBox.AutosizeDropDownWidth(Me)
        End Sub

        ''' <summary>
        ''' Enter ends the grid edit before normal dialog-key handling. Any exception, including a
        ''' missing grid, is swallowed and the function then returns its default False.
        ''' </summary>
        Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
            Try
                If keyData = Keys.Enter Then
                    Me.EditingControlDataGridView.EndEditSafe
                End If
                ProcessDialogKey = MyBase.ProcessDialogKey(keyData)
            Catch
            End Try
        End Function

        Public Property EditingControlDataGridView As System.Windows.Forms.DataGridView Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlDataGridView
            Get
                EditingControlDataGridView = mvarDataGridView
            End Get
            Set(ByVal Value As System.Windows.Forms.DataGridView)
                mvarDataGridView = Value
            End Set
        End Property

        ''' <summary>
        ''' The value is always handled as the control's Text, not as a selected item or data value.
        ''' </summary>
        Public Property EditingControlFormattedValue As Object Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlFormattedValue
            Get
                EditingControlFormattedValue = Text
            End Get
            Set(ByVal Value As Object)
                Text = Value.ToString
                TextDirty = false
            End Set
        End Property

        Public Property EditingControlRowIndex As Integer Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlRowIndex
            Get
                EditingControlRowIndex = mvarRowIndex
            End Get
            Set(ByVal Value As Integer)
                mvarRowIndex = Value
            End Set
        End Property

        Public Property EditingControlValueChanged As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlValueChanged
            Get
                EditingControlValueChanged = Dirty
            End Get
            Set(ByVal Value As Boolean)
                Dirty = Value
            End Set
        End Property

        ''' <summary>
        ''' Only the editable DropDown style keeps arrow keys for caret movement. Example: with Text
        ''' "abc", SelectionStart 3 and no selection, Right is not kept and falls through to the
        ''' flush below. Left at position 1 is kept and returns True.
        ''' </summary>
        Public Function EditingControlWantsInputKey(ByVal keyData As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlWantsInputKey
'           is in DropDown style ?
            If (Me.DropDownStyle = ComboBoxStyle.DropDown) Then
                Select Case keyData
                    Case Keys.Left
                        If (Me.SelectionStart > 0) OrElse (Me.SelectionLength > 0) Then
                            Return True
                        End If
                    Case Keys.Right
                        If (Me.SelectionStart < Me.Text.Length) OrElse (Me.SelectionLength > 0) Then
                            Return True
                        End If
                End Select
                ' Reached only when the arrow would leave the text. Pending typed text is reported
                ' to the grid before the grid moves to another cell.
                If keyData = Keys.Left OrElse keyData = Keys.Right Then
                    If Me.TextDirty Then
                        Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
                    End If
                    Me.TextDirty = False
                End If
            End If
            ' For all other keys, and in DropDownList style, the control claims a key only when
            ' the grid does not want it.
            Return Not dataGridViewWantsInputKey
        End Function

        Public ReadOnly Property EditingPanelCursor As System.Windows.Forms.Cursor Implements System.Windows.Forms.IDataGridViewEditingControl.EditingPanelCursor
            Get
                EditingPanelCursor = MyBase.Cursor
            End Get
        End Property

        Public Function GetEditingControlFormattedValue(ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object Implements System.Windows.Forms.IDataGridViewEditingControl.GetEditingControlFormattedValue
            GetEditingControlFormattedValue = Text
        End Function

        ''' <summary>
        ''' False tells the grid not to move the editing control when the value changes.
        ''' </summary>
        Public ReadOnly Property RepositionEditingControlOnValueChange As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.RepositionEditingControlOnValueChange
            Get
                RepositionEditingControlOnValueChange = False
            End Get
        End Property

#End Region

#Region "Private Methods"
        ''' <summary>
        ''' Flushes pending typed text so an edit is not lost when focus moves away without an arrow
        ''' key.
        ''' </summary>
        Private Sub SwDataGridViewComboBoxEditingControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
            If TextDirty Then
                Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
            End If
            TextDirty = False
        End Sub

        Private Sub Me_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SelectedIndexChanged
            Dirty = True
        End Sub

        Private Sub Me_TextUpdate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextUpdate
            TextDirty = True

        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Stores the item configuration for its cells. The base is a text-box column, and the combo
    ''' behaviour comes from the cell template set in New.
    ''' </summary>
    Public Class SwDataGridViewComboBoxColumn : Inherits DataGridViewTextBoxColumn 'DataGridViewComboBoxColumn

#Region "Private Member Variables"
        Private mvarAllowCustomValues As Boolean = False
        ''' <summary>
        ''' These read-only references are filled in place by callers. Clone copies their entries
        ''' into the new column's lists.
        ''' </summary>
        Private mvarDisplayValues As New List(Of String)
        Private mvarDataValues As New List(Of String)
        ''' <summary>
        ''' Kept apart from NullDataValue. Both default to an empty string.
        ''' </summary>
        Private mvarEmptyDataValue As String = String.Empty
        Private mvarShowEmptyValue As Boolean = True
        ''' <summary>
        ''' Distinguishes "never assigned" from "assigned an empty string", which the NullDataValue
        ''' value alone cannot show.
        ''' </summary>
        Public Property NullDataValueIsSet As Boolean
#End Region

#Region "Events"
#Region "SelectedIndexChanged"
        Public Event SelectedIndexChanged(sender As Object, e As DataGridViewCellEventArgs)

        ''' <summary>
        ''' Public so other code can raise the column event for a given cell position.
        ''' </summary>
        Public Sub RaiseSelectedIndexChangedEvent(intColIndex As integer,intRowIndex As integer)
            RaiseEvent SelectedIndexChanged(Me, New DataGridViewCellEventArgs(intColIndex,intRowIndex))
        End Sub
#End Region

        Public Property NullDataValue As String
            Get
                Return mvarNullDataValue
            End Get
            Set(value As String)
                ' Any assignment, even of an empty string, marks the value as set.
                mvarNullDataValue = value
                NullDataValueIsSet = True
            End Set
        End Property
        Private mvarNullDataValue As String = String.Empty

        ''' <summary>
        ''' Replaces the default text-box cell template, so new rows get combo cells.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            NullDataValueIsSet = False
            Dim comboCell As New SwDataGridViewComboBoxCell
            CellTemplate = comboCell
        End Sub
#End Region

#Region "Public Properties"
        Public ReadOnly Property DisplayValues As List(Of String)
            Get
                Return mvarDisplayValues
            End Get
        End Property
        Public ReadOnly Property DataValues As List(Of String)
            Get
                Return mvarDataValues
            End Get
        End Property
        Public Property EmptyDataValue As String
            Get
                Return mvarEmptyDataValue
            End Get
            Set(ByVal Value As String)
                mvarEmptyDataValue = Value
            End Set
        End Property
        Public Property ShowEmptyValue As Boolean
            Get
                Return mvarShowEmptyValue
            End Get
            Set(ByVal Value As Boolean)
                mvarShowEmptyValue = Value
            End Set
        End Property
        Public Property AllowCustomValues As Boolean
            Get
                Return mvarAllowCustomValues
            End Get
            Set(ByVal value As Boolean)
                mvarAllowCustomValues = value
            End Set
        End Property

        ''' <summary>
        ''' The base Clone gives a column with its own, initially empty lists. AddRange copies the
        ''' entries into them, so the clone does not share list instances with the original.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim DataGridViewColumn As SwDataGridViewComboBoxColumn = CType(MyBase.Clone, SwDataGridViewComboBoxColumn)
            DataGridViewColumn.AllowCustomValues = AllowCustomValues
            DataGridViewColumn.DisplayValues.AddRange(DisplayValues)
            DataGridViewColumn.DataValues.AddRange(DataValues)
            DataGridViewColumn.EmptyDataValue = EmptyDataValue
            DataGridViewColumn.ShowEmptyValue = ShowEmptyValue
            ' Assigning NullDataValue always sets NullDataValueIsSet to True. The next line must
            ' come after it to restore the source's real flag, for example False when the source
            ' never set a null value.
            DataGridViewColumn.NullDataValue = NullDataValue
            DataGridViewColumn.NullDataValueIsSet = NullDataValueIsSet

            Return (DataGridViewColumn)
        End Function
#End Region

#Region "Custom Events"

#Region "GetItemList"
        Public Event GetItemList(sender As Object, e As GetItemListEventArgs)
        ''' <summary>
        ''' Handlers fill the passed-in arguments object. The caller reads the results back from it
        ''' after the event returns.
        ''' </summary>
        Public Sub RaiseGetItemListEvent(e As GetItemListEventArgs)
            RaiseEvent GetItemList(Me, e)
        End Sub
    
        ''' <summary>
        ''' DataSource is an alias of Custom, so both have value 2 and compare equal.
        ''' </summary>
        Public Enum ItemSource
            Column = 1
            Custom = 2
            DataSource = Custom
        End Enum

        ''' <summary>
        ''' Defaults match the column's own defaults: item source Column, empty lists, an empty
        ''' EmptyDataValue and ShowEmptyValue True.
        ''' </summary>
        Public Class GetItemListEventArgs : Inherits EventArgs
            Public ColumnIndex As Integer
            Public RowIndex As Integer
            Public DataGridView As DataGridView
            Public Column As SwDataGridViewComboBoxColumn
            Public Cell As SwDataGridViewComboBoxCell
            Public DataRow As DataRow
            Public ItemSource As SwDataGridViewComboBoxColumn.ItemSource = SwDataGridViewComboBoxColumn.ItemSource.Column
            Public DisplayValues As New List(Of String)
            Public DataValues As New List(Of String)
            Public EmptyDataValue As String = String.Empty
            Public ShowEmptyValue As Boolean = True
        End Class
#End Region


#End Region

    End Class
End Namespace
