''' <summary>
''' Abstract text cell that edits through a SwDataGridViewComboDialog and can show a 16x16 image 19
''' pixels in from the column's right edge. When editing starts, it passes its flags and
''' ValueConverterFunction to the editor, clears old handlers, wires the button and text events to
''' its hooks, and loads Value without raising events. Paint greys read-only cells, draws the base
''' text, then draws the image from GetDisplayImage. A left click inside that image area calls
''' OnEditorImageClicked. HandleError turns a non-blank strError into an exception, which the
''' caller's own Catch absorbs. GetPreferredSize returns converted-text width plus 30, or the base
''' size on any failure.
''' </summary>
Public MustInherit Class SwDataGridViewComboDialogCell
    Inherits DataGridViewTextBoxCell

    Protected Property AllowFreeForm As Boolean = False
    Protected Property DisplayButton As Boolean = True

    Protected MustOverride Sub OnEditorButtonClicked(sender As Object, e As SwDataGridViewComboDialog.ValueEditedEventArgs)

    Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim ctl = TryCast(DataGridView.EditingControl, SwDataGridViewComboDialog)

        If ctl IsNot Nothing Then
            Me.OnInitializingEditingControl()
            ctl.AllowFreeForm = Me.AllowFreeForm
            ctl.DisplayButton = Me.DisplayButton
            ctl.ValueConverterFunction = AddressOf Me.ValueConverterFunction
            ctl.RemoveExistingHandlers()
            AddHandler ctl.ButtonClicked, AddressOf OnEditorButtonClicked
            AddHandler ctl.TextChanged, AddressOf OnEditorTextChanged
            ctl.SetEditorValue(objValue:=Me.Value, boolWithEvents:=False)
        End If
    End Sub

    Protected Overrides Sub OnMouseClick(e As DataGridViewCellMouseEventArgs)
        MyBase.OnMouseClick(e)
        Dim strError As String = String.Empty
        Try
            Dim img As Image = Me.GetDisplayImage(strError)
            HandleError(strError)
            If img IsNot Nothing Then
                If e.Button = MouseButtons.Left Then
                    Dim boundingRect As Rectangle = Nothing
                    boundingRect.Location = New Point With {
                        .X = Me.OwningColumn.Width - 19,
                        .Y = (Me.OwningRow.Height \ 2) - 8
                    }
                    boundingRect.Size = New Size With {
                        .Height = 16,
                        .Width = 16
                    }
                    If boundingRect.Contains(e.Location) Then
                        Me.OnEditorImageClicked(Me, New EventArgs())
                    End If
                End If
            End If
        Catch ex As Exception
            strError = ex.Message
        End Try
    End Sub

    Protected Overrides Sub Paint(
        graphics As Graphics,
        clipBounds As Rectangle,
        cellBounds As Rectangle,
        rowIndex As Integer,
        cellState As DataGridViewElementStates,
        value As Object,
        formattedValue As Object,
        errorText As String,
        cellStyle As DataGridViewCellStyle,
        advancedBorderStyle As DataGridViewAdvancedBorderStyle,
        paintParts As DataGridViewPaintParts)
        Dim strError As String = String.Empty
        Try
            If Me.[ReadOnly] Then
                cellStyle.BackColor = Color.LightGray
            End If
            MyBase.Paint(graphics,
                         clipBounds,
                         cellBounds,
                         rowIndex,
                         cellState,
                         value,
                         formattedValue,
                         errorText,
                         cellStyle,
                         advancedBorderStyle,
                         paintParts)
            Dim img As Image = Me.GetDisplayImage(strError)
            ' An error here skips only the image; the base text is already painted.
            HandleError(strError)
            If img IsNot Nothing Then
                Dim pointImage As Point = New Point With {
                    .X = cellBounds.X + Me.OwningColumn.Width - 19,
                    .Y = cellBounds.Y + (Me.OwningRow.Height \ 2) - 8
                }
                graphics.DrawImage(img, pointImage.X, pointImage.Y, 16, 16)
            End If
        Catch ex As Exception
            strError = ex.Message
        End Try
    End Sub

    Protected Overridable Sub OnInitializingEditingControl()
    End Sub

    Public Overrides ReadOnly Property EditType As Type
        Get
            Return GetType(SwDataGridViewComboDialog)
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultNewRowValue As Object
        Get
            Return String.Empty
        End Get
    End Property

    Protected Overrides Function GetPreferredSize(graphics As Graphics, cellStyle As DataGridViewCellStyle, rowIndex As Integer, constraintSize As Size) As Size
        Dim retVal As Size = Nothing
        Try
            Dim value As Object = Me.DataGridView.Rows(rowIndex).Cells(Me.ColumnIndex).Value
            Dim valueString As String = Me.ValueConverterFunction(value)
            Dim valueSize = graphics.MeasureString(valueString, cellStyle.Font).ToSize()
            retVal = System.Drawing.Size.Add(valueSize, New Size(30, 0))
        Catch
            GoTo BaseImplementation
        End Try

        Return retVal
BaseImplementation:
        Return MyBase.GetPreferredSize(graphics, cellStyle, rowIndex, constraintSize)
    End Function

    Protected Overridable Sub OnEditorTextChanged(sender As Object, e As SwDataGridViewComboDialog.ValueEditedEventArgs)
    End Sub

    Protected Overridable Sub OnEditorImageClicked(sender As Object, e As EventArgs)
    End Sub

    Protected Overridable Function GetDisplayImage(ByRef strError As String) As Image
        Return Nothing
    End Function

    Protected Shared Sub HandleError(strError As String)
        If Not String.IsNullOrWhiteSpace(strError) Then
            Throw New ApplicationException(strError)
        End If
    End Sub

    Protected Overridable Function ValueConverterFunction(value As Object) As String
        If value Is Nothing Then
            Return String.Empty
        Else
            Return value.ToString()
        End If
    End Function

End Class
