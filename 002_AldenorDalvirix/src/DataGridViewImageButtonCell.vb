' Draws a grid cell as a themed push button with an image on top, ignoring any cell value. The
' mouse overrides move a per-cell ButtonState between Normal, Hot and Pressed, and the property
' setter repaints the cell on each change, so Paint shows the latest state. Paint reads Image's
' size, so Image must be set before a cell with DisplayButton true is painted.
Imports System.Windows.Forms.VisualStyles

Public Class DataGridViewImageButtonCell
    Inherits DataGridViewButtonCell

    Private mvarImage As Image
    Private mvarButtonState As PushButtonState
    Private mvarDisplayButton As Boolean

    Public Property Image() As Image
        Get
            Return mvarImage
        End Get
        Set(value As Image)
            mvarImage = value
        End Set
    End Property

    Public Property ButtonState() As PushButtonState
        Get
            Return mvarButtonState
        End Get
        Set(value As PushButtonState)
            ' Invalidating only on a real change avoids redundant repaints; a cell not attached to
            ' a grid, such as a template, just stores the state.
            If Not value = mvarButtonState Then
                mvarButtonState = value
                If DataGridView Is Nothing Then Exit Property
                DataGridView.InvalidateCell(ColumnIndex, RowIndex)
            End If
        End Set
    End Property

    Public Property DisplayButton As Boolean
        Get
            Return mvarDisplayButton
        End Get
        Set(value As Boolean)
            mvarDisplayButton = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        ' The setter exits before invalidating here because the new cell has no grid yet.
        ButtonState = PushButtonState.Normal
        DisplayButton = True
    End Sub

    Protected Overrides Function GetValue(rowIndex As Integer) As Object
        ' Always returns Nothing, so the row's bound value is never read for this cell.
        Return Nothing
    End Function


    Public Overrides Function Clone() As Object
        ' The grid builds new cells by cloning the column's template, so copying Image here makes
        ' them share the same Image object.
        Dim c As DataGridViewImageButtonCell = DirectCast(MyBase.Clone(), DataGridViewImageButtonCell)
        c.Image = Image
        Return c
    End Function


    Protected Overrides Sub OnMouseEnter(rowIndex As Integer)
        MyBase.OnMouseEnter(rowIndex)
        ' Entering or releasing shows Hot, pressing shows Pressed, and leaving restores Normal.
        ButtonState = PushButtonState.Hot
    End Sub

    Protected Overrides Sub OnMouseLeave(rowIndex As Integer)
        MyBase.OnMouseLeave(rowIndex)
        ButtonState = PushButtonState.Normal
    End Sub

    Protected Overrides Sub OnMouseDown(e As DataGridViewCellMouseEventArgs)
        MyBase.OnMouseDown(e)
        ButtonState = PushButtonState.Pressed
    End Sub

    Protected Overrides Sub OnMouseUp(e As DataGridViewCellMouseEventArgs)
        MyBase.OnMouseUp(e)
        ButtonState = PushButtonState.Hot
    End Sub


    Protected Overrides Sub Paint(graphics As Graphics, _
            clipBounds As Rectangle, cellBounds As Rectangle, _
            rowIndex As Integer, elementState As DataGridViewElementStates, _
            value As Object, formattedValue As Object, _
            errorText As String, cellStyle As DataGridViewCellStyle, _
            advancedBorderStyle As DataGridViewAdvancedBorderStyle, _
            paintParts As DataGridViewPaintParts)

        If (paintParts And DataGridViewPaintParts.Background) = _
                DataGridViewPaintParts.Background Then
            ' Paint the background
            Dim backBrush As New SolidBrush(cellStyle.BackColor)
            graphics.FillRectangle(backBrush, cellBounds)
            backBrush.Dispose()
        End If


        If (paintParts And DataGridViewPaintParts.Border) = _
                DataGridViewPaintParts.Border Then
            PaintBorder(graphics, clipBounds, cellBounds, _
                    cellStyle, advancedBorderStyle)
        End If

        ' Background and border follow paintParts, but the button and image are drawn whenever
        ' DisplayButton is true.
        If Not DisplayButton Then Exit Sub

        ' Draw the button
            Dim buttonArea As Rectangle = cellBounds
            Dim buttonAdjustment As Rectangle = _
            BorderWidths(advancedBorderStyle)
            ' X and Y move by the left and top border widths, and Width and Height lose the right
            ' and bottom ones; a cell (0,0,100,24) with right and bottom borders of 1 gives
            ' (0,0,99,23).
            buttonArea.X = buttonArea.X + buttonAdjustment.X
            buttonArea.Y = buttonArea.Y + buttonAdjustment.Y
            buttonArea.Height = buttonArea.Height - buttonAdjustment.Height
            buttonArea.Width = buttonArea.Width - buttonAdjustment.Width

            Dim ip As Rectangle
            ' The image sits 6 px right of and 4 px below the button corner, at its own width and
            ' one pixel taller; a button at (10,20) puts it at (16,24).
            ip.X = buttonArea.X + 6
            ip.Y = buttonArea.Y + 4
            ip.Width = Image.Width
            ip.Height = Image.Height + 1

            ' The button is drawn first so the image lands on top of it.
            ButtonRenderer.DrawButton(graphics, buttonArea, False, ButtonState)
            graphics.DrawImage(Image, ip)
    End Sub
End Class
