' Shows a Boolean cell value as a drawn X. The column installs SwDataGridViewBooleanXCell as its
' template. The cell declares Boolean as its value type and gives the base image cell a blank
' image as its formatted value. Paint then draws two crossing lines in the cell's fore color when
' the value is True. EditType is Nothing, so the grid creates no editing control for these cells.
Imports System.ComponentModel
Public Class SwDataGridViewBooleanXColumn
    Inherits DataGridViewImageColumn

    Public Sub New()
        MyBase.CellTemplate = New SwDataGridViewBooleanXCell
    End Sub

End Class

Public Class SwDataGridViewBooleanXCell
    Inherits DataGridViewImageCell

    ''' <summary>
    ''' One blank 1x1 bitmap is shared by every cell, so formatting allocates no image per cell or
    ''' per paint.
    ''' </summary>
    Private Shared Property EmptyImage As Image =
        New Bitmap(1, 1, System.Drawing.Imaging.PixelFormat.Format32bppArgb)

    Public Overrides ReadOnly Property EditType As Type = Nothing

    Public Sub New()
        MyBase.New
        Me.ValueType = GetType(Boolean)
    End Sub


    Protected Overrides Function GetFormattedValue(
        value As Object,
        rowIndex As Integer,
        ByRef cellStyle As DataGridViewCellStyle,
        valueTypeConverter As TypeConverter,
        formattedValueTypeConverter As TypeConverter,
        context As DataGridViewDataErrorContexts
        ) As Object
        ' Every value gets the blank image, so the base Paint shows no image of its own and only
        ' the lines drawn below mark a True value.
        Return SwDataGridViewBooleanXCell.EmptyImage
    End Function

    Protected Overrides Sub Paint(
        graphics As Graphics,
        clipBounds As Rectangle,
        cellBounds As Rectangle,
        rowIndex As Integer,
        elementState As DataGridViewElementStates,
        value As Object,
        formattedValue As Object,
        errorText As String,
        cellStyle As DataGridViewCellStyle,
        advancedBorderStyle As DataGridViewAdvancedBorderStyle,
        paintParts As DataGridViewPaintParts
        )
        ' Nothing and DBNull, such as a database null in a bound column, paint as False.
        Dim boolValue As Boolean = value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso CBool(value)
        MyBase.Paint(
            graphics,
            clipBounds,
            cellBounds,
            rowIndex,
            elementState,
            value,
            formattedValue,
            errorText,
            cellStyle,
            advancedBorderStyle,
            paintParts)
        Dim foreBrush As New SolidBrush(cellStyle.ForeColor)
        Dim pen1 As New System.Drawing.Pen(foreBrush, 1)
        ' The Graphics object comes from the grid's own painting, so its smoothing mode is saved
        ' here and restored after drawing.
        Dim prevSmoothingMode = graphics.SmoothingMode
        graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Const sngHalfImageSize As Single = 5.0
        Const sngPenWidth As Single = 1.0
        ' The X spans a 10 by 10 box centred in the cell and raised by the pen width. With X=0,
        ' Y=0, Width=40 and Height=20, it runs from (15,4) to (25,14).
        Dim sngStartX As Single = cellBounds.X + cellBounds.Width / 2 - sngHalfImageSize
        Dim sngStopX As Single = cellBounds.X + cellBounds.Width / 2 + sngHalfImageSize
        Dim sngStartY As Single = cellBounds.Y + cellBounds.Height / 2 - sngHalfImageSize - sngPenWidth
        Dim sngStopY As Single = cellBounds.Y + cellBounds.Height / 2 + sngHalfImageSize - sngPenWidth
        ' False draws nothing after the base paint, so the cell shows only its background.
        If boolValue Then
            graphics.DrawLine(pen1, sngStartX, sngStartY, sngStopX, sngStopY)
            graphics.DrawLine(pen1, sngStartX, sngStopY, sngStopX, sngStartY)
        End If
        graphics.SmoothingMode = prevSmoothingMode
        pen1.Dispose()
        foreBrush.Dispose()
    End Sub

End Class
