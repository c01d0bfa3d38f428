' Date cells for a DataGridView that are edited with a DateTimePicker. The cell's EditType names
' the picker control, and InitializeEditingControl takes the picker the grid is hosting, applies
' the format and loads the cell value. An empty date leaves the picker's check box cleared. While
' editing, OnValueChanged marks the cell dirty so the grid will commit it. On commit, SetValue
' stores the picker's date, or an empty date if the box is unchecked. DetachEditingControl then
' drops the picker so that later SetValue calls store the value they are given.
Imports System.ComponentModel
Imports System

Imports Aldenor.Types

''' <summary>
''' Grid-hosted picker; the three private properties below hold the state that the
''' IDataGridViewEditingControl members report back to the grid.
''' </summary>
Public Class SwDataGridViewDateTimeEditingControl
    Inherits DateTimePicker
    Implements IDataGridViewEditingControl

#Region " Declarations "
    Private Property DataGridView As DataGridView
    Private Property RowIndex As Integer
    Private Property EditorValueChanged As Boolean
#End Region

#Region " Constructors "
    Public Sub New()
        Me.RowIndex = -1
        Me.EditorValueChanged = False

        ' Set this control to handle all dates.
        Me.MinDate = Date.MinValue
        Me.MaxDate = Date.MaxValue
        ' Starts with the localized SwDate format; InitializeEditingControl replaces it with the
        ' cell style's format when one is set.
        Me.Format = DateTimePickerFormat.Custom
        Me.CustomFormat = SwDate.DateTimeFormatLocalized(False, False)
    End Sub
#End Region

#Region " IDataGridViewEditingControl Interface Implementation "
    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = dataGridViewCellStyle.Font
    End Sub

    Public Property EditingControlDataGridView() As System.Windows.Forms.DataGridView Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return Me.DataGridView
        End Get
        Set(ByVal value As System.Windows.Forms.DataGridView)
            Me.DataGridView = value
        End Set
    End Property

    Public Property EditingControlFormattedValue() As Object Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            ' An empty date reads as empty text; any other date uses the short date pattern,
            ' whatever CustomFormat is.
            If SwDate.IsEmptyDate(Me.Value) Then Return String.Empty
            Return Me.Value.ToShortDateString()
        End Get
        Set(ByVal value As Object)
            ' Nothing is turned into an empty string before conversion, and Date.MinValue is
            ' passed to SafeCast as its fallback.
            If value Is Nothing Then value = String.Empty
            Dim tmp_result As Date = SwDate.SafeCast(value, Date.MinValue)
            Me.Value = tmp_result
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

    ''' <summary>
    ''' The arrow keys stay with the picker so they move between and change date parts; any other
    ''' key goes to the picker only when the grid does not want it.
    ''' </summary>
    Public Function EditingControlWantsInputKey(ByVal keyData As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.EditingControlWantsInputKey
        ' Let the DateTimePicker handle the keys listed.
        Select Case keyData
            Case Keys.Left, Keys.Up, Keys.Right, Keys.Down
                Return True
            Case Else
                Return Not dataGridViewWantsInputKey
        End Select
    End Function

    Public ReadOnly Property EditingPanelCursor() As System.Windows.Forms.Cursor Implements System.Windows.Forms.IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

    Public Function GetEditingControlFormattedValue(ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object Implements System.Windows.Forms.IDataGridViewEditingControl.GetEditingControlFormattedValue
        ' An unchecked box means no date, so the text is empty; otherwise the localized format is
        ' used, not the cell style's format.
        If Me.Checked = False Then
            Return String.Empty
        Else
            Return Me.Value.ToString(SwDate.DateTimeFormatLocalized(False, False))
        End If
    End Function

    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements System.Windows.Forms.IDataGridViewEditingControl.PrepareEditingControlForEdit
        ' No preparation needs to be done.
        Me.EditorValueChanged = False
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements System.Windows.Forms.IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property
#End Region

#Region " DateTimePicker Control Overrides "
    ' Need to also set the EditorValueChanged boolean if the value is changed NOT in the normal edit process.
    Protected Overrides Sub OnValueChanged(ByVal eventargs As System.EventArgs)
        ' Programmatic changes also count, such as InitializeEditingControl assigning Value, so
        ' the cell is flagged dirty and the grid commits the picker's date;
        ' PrepareEditingControlForEdit clears the flag again.
        Me.EditorValueChanged = True
        Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
        MyBase.OnValueChanged(eventargs)
    End Sub
#End Region

End Class

Public Class SwDataGridViewDateTimeCell
    Inherits System.Windows.Forms.DataGridViewTextBoxCell

#Region " Declarations "
    ''' <summary>
    ''' Only set between InitializeEditingControl and DetachEditingControl, and only when the grid's
    ''' editing control is this picker type.
    ''' </summary>
    Private Property EditingControl As SwDataGridViewDateTimeEditingControl = Nothing
#End Region

#Region " DataGridViewTextBoxCell Overrides "
    ''' <summary>
    ''' Once an editing control has been attached, the value passed in is ignored and the picker's
    ''' Value is stored instead, or an empty date when the picker's box is unchecked.
    ''' </summary>
    Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
        ' No picker is attached, for example when code sets the value outside editing, so the
        ' value is stored unchanged.
        If EditingControl Is Nothing Then
            Return MyBase.SetValue(rowIndex, value)
        ElseIf Not EditingControl.Checked Then
            ' For example, if the user clears the check box and commits, an empty date is stored
            ' whatever value the grid passes in.
            Return MyBase.SetValue(rowIndex, SwDate.EmptyDate())
        Else
            Return MyBase.SetValue(rowIndex, EditingControl.Value)
        End If
    End Function

    Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal valueTypeConverter As System.ComponentModel.TypeConverter, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object
        Try
            ' A value that CDate cannot convert throws here, and the catch sends it to the base
            ' text-box formatting below.
            Dim tmp_value As Date = CDate(value)
            If SwDate.IsEmptyDate(tmp_value) Then Return String.Empty
            ' An empty cellStyle.Format gives the general date and time format.
            Return tmp_value.ToString(cellStyle.Format)
        Catch
        End Try
        Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
    End Function

    ' Set the value of the editing control to the current cell value.
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        ' If the grid hosts another control type, EditingControl stays Nothing and SetValue keeps
        ' storing values as given.
        EditingControl = TryCast(Me.DataGridView.EditingControl, SwDataGridViewDateTimeEditingControl)
        If EditingControl Is Nothing Then Exit Sub

        EditingControl.Format = DateTimePickerFormat.Custom
        ' A format on the cell style takes priority over the localized default.
        If dataGridViewCellStyle.Format <> String.Empty Then
            EditingControl.CustomFormat = dataGridViewCellStyle.Format
        Else
            EditingControl.CustomFormat = SwDate.DateTimeFormatLocalized(False, False)
        End If

        ' The check box stands for whether the cell has a date at all.
        EditingControl.ShowCheckBox = True
        ' For an empty cell, the picker shows today's date but unchecked, so committing without
        ' ticking the box stores an empty date through SetValue.
        If SwDate.IsEmptyDate(SwDate.SafeCast(Me.Value, Date.MinValue)) Then
            EditingControl.Value = Date.Now
            EditingControl.Checked = False
        Else
            EditingControl.Checked = True
            ' The date is clamped into the picker's range; for example, a value later than MaxDate
            ' is shown as MaxDate.
            EditingControl.Value = SwDate.Min(SwDate.Max(CDate(Me.Value), EditingControl.MinDate), EditingControl.MaxDate)
        End If
    End Sub

    Public Overrides Sub DetachEditingControl()
        MyBase.DetachEditingControl()
        ' SetValue checks this field, so clearing it ends the override of stored values.
        If EditingControl Is Nothing Then Exit Sub

        ' Release the editor so later values are stored as given.
        EditingControl = Nothing
    End Sub

    Public Overrides ReadOnly Property EditType() As System.Type
        Get
            ' Return the type of the editing control that this cell uses.
            Return GetType(SwDataGridViewDateTimeEditingControl)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType() As System.Type
        Get
            ' Return the type of the value that this cell contains.
            Return GetType(Date)
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            ' Use an empty date as the default value.
            Return SwDate.EmptyDate()
        End Get
    End Property
#End Region

    ''' <summary>
    ''' The width is the measured text of the formatted value plus 70 pixels; a Nothing value or a
    ''' failed conversion falls back to the base size.
    ''' </summary>
    Protected Overrides Function GetPreferredSize(ByVal graphics As System.Drawing.Graphics, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal rowIndex As Integer, ByVal constraintSize As System.Drawing.Size) As System.Drawing.Size
        Try
            ' Reads the cell's value through the grid by row and column index.
            Dim cellValue = Me.DataGridView.Rows(rowIndex).Cells(Me.ColumnIndex).Value
            If cellValue Is Nothing Then Exit Try
            Dim valueFormatting = SwDate.DateTimeFormatLocalized(False, False)
            If cellStyle.Format <> String.Empty Then
                valueFormatting = cellStyle.Format
            End If
            Dim valueText = CDate(cellValue).ToString(valueFormatting)
            Dim textSize = graphics.MeasureString(valueText, cellStyle.Font).ToSize()
            Return Size.Add(textSize, New Size(70, 0))
        Catch
        End Try
        Return MyBase.GetPreferredSize(graphics, cellStyle, rowIndex, constraintSize)
    End Function
End Class
