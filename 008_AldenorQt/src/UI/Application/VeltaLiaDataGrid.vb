Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel

Namespace UI.Application
Public Class VeltaLiaDataGrid
    Inherits DataGridView

    Private mvarRotationAngle As Double = 0
    Private mvarMaximumRotatedLength As Integer
    Private mvarRotatedColumnNames As New List(Of String)

#Region "Public Properties"

    <Category("Appearance"), Description("Maximum Rotated Length")> _
        Public Property MaximumRotatedLength() As Integer
        Get
            Return mvarMaximumRotatedLength
        End Get
        Set(ByVal value As Integer)
            mvarMaximumRotatedLength = value
        End Set
    End Property

    Public Property RotatedColumnNames() As List(Of String)
        Get
            Return mvarRotatedColumnNames
        End Get
        Set(ByVal value As List(Of String))
            mvarRotatedColumnNames = value
        End Set
    End Property

#End Region

    Protected Overrides Sub OnCellPainting(ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        If (e.ColumnIndex >= 0 AndAlso e.RowIndex = -1) Then
            If RotatedColumnNames.Contains(Me.Columns(e.ColumnIndex).DataPropertyName) Then
                ' Copy column display name
                Dim v_DisplayName As String = Me.Columns(e.ColumnIndex).HeaderText

                ' Cell paint parts initialization
                Dim v_StringFormat As New StringFormat()
                ' MeasureString wraps at MaximumRotatedLength, so a long header is measured as
                ' several lines. The width becomes the header height and the height becomes the
                ' column width.
                Dim v_CellWidth As Double = e.Graphics.MeasureString(v_DisplayName, e.CellStyle.Font, MaximumRotatedLength).Width
                Dim v_CellHeight As Double = e.Graphics.MeasureString(v_DisplayName, e.CellStyle.Font, MaximumRotatedLength).Height
                Dim v_Angle As Double
                Dim v_BkStartX As Double
                Dim v_BkStartY As Double
                Dim v_CellOffsetX As Double
                Dim v_CellOffsetY As Double

                ' Draw the cell background and text
                e.PaintBackground(e.CellBounds, True)
                e.Paint(e.ClipBounds, DataGridViewPaintParts.Focus)

                ' This is 3π/2 radians (270°), matching the Rotate below. Sin is -1 and cos is
                ' effectively 0, so BkStartX = -height, CellOffsetX = -width, and the other two
                ' are about 0.
                v_Angle = 4.71238898038469
                v_BkStartX = v_CellHeight * Math.Sin(v_Angle)
                v_BkStartY = v_CellWidth * Math.Cos(v_Angle)

                v_CellOffsetY = v_CellHeight * Math.Cos(v_Angle)
                v_CellOffsetX = v_CellWidth * Math.Sin(v_Angle)

                ' These come to about -height and +width. For text measuring 60 by 14, the column
                ' grows to 29 and the header row to 75.
                Dim v_XTriangleSide As Double = v_BkStartX - v_BkStartY
                Dim v_YTriangleSide As Double = v_CellOffsetY - v_CellOffsetX

                ' Calculate the string draw start point
                Dim v_TextStartX As Double = (e.CellBounds.Width + v_BkStartX - v_BkStartY) / 2
                ' This value is not used by the drawing below.
                Dim v_TextStartY As Double = (e.CellBounds.Height - v_CellOffsetY - v_CellOffsetX) / 2

                ' Alter the size of the column header
                Dim v_ColumnWidth As Integer = CInt(Math.Abs(v_XTriangleSide)) + 15
                ' The column and header row only ever grow. Repeated paints then settle instead of
                ' resizing back and forth.
                If (Me.Columns(e.ColumnIndex).Width < v_ColumnWidth) Then
                    Me.Columns(e.ColumnIndex).Width = v_ColumnWidth
                End If
                Dim v_ColumnHeaderHeight As Integer = CInt(Math.Abs(v_YTriangleSide)) + 15
                If (Me.ColumnHeadersHeight < v_ColumnHeaderHeight) Then
                    Me.ColumnHeadersHeight = v_ColumnHeaderHeight
                End If

                ' Create a matrix to rotate and shift the reference matrix, moving the text to the desired position
                Dim v_HorizontalAlignedMatrix As New System.Drawing.Drawing2D.Matrix()
                ' "Tilt" the matrix so that x and y coords are interchanged
                ' should display the text vertically in the cell
                v_HorizontalAlignedMatrix.Rotate(270, System.Drawing.Drawing2D.MatrixOrder.Append)
                ' Shift the matrix to the cell start point
                Dim v_CellGraphicsStartY As Single = CType(e.CellBounds.Y + 10, Single)
                ' After the 270° rotation, rotated x runs up the screen and rotated y runs right.
                ' TextStartX is (cell width - text height) / 2, which centres the text line
                ' horizontally.
                v_HorizontalAlignedMatrix.Translate(CType(v_TextStartX + e.CellBounds.X, Single), v_CellGraphicsStartY, System.Drawing.Drawing2D.MatrixOrder.Append)
                ' Set the transformation matrix
                e.Graphics.Transform = v_HorizontalAlignedMatrix

                ' Create the rectangle where the text has to be drawn
                Dim v_CellBounds As System.Drawing.RectangleF = New System.Drawing.RectangleF(0 - (e.CellBounds.Height - 15), 0, CSng(v_CellWidth), CSng(v_CellHeight))

                ' Paint the text vertically
                e.Graphics.DrawString(v_DisplayName, e.CellStyle.Font, Brushes.Black, v_CellBounds, StringFormat.GenericTypographic)
                ' Reset the transformation
                e.Graphics.ResetTransform()
                v_HorizontalAlignedMatrix.Dispose()
                v_StringFormat.Dispose()

                ' Suppresses the grid's default header drawing so the horizontal caption is not
                ' painted over the rotated one.
                e.Handled = True
            Else
                ' Columns are matched by DataPropertyName, not by Name or HeaderText.
                MyBase.OnCellPainting(e)
            End If
        Else
            MyBase.OnCellPainting(e)
        End If
    End Sub

End Class
End Namespace
