' A DataGridView that outlines selected cells with a 2-pixel highlight-colored line instead of the
' usual selection fill. It also offers shared helpers that style cells as blue underlined links.
' OnSelectionChanged and the end of a horizontal scroll repaint the whole grid so OnCellPainting
' redraws every outline, and underlined fonts are cached in a shared dictionary keyed by the
' grid's default font.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Collections.Generic

Public Class DalvirixDataGridView
    Inherits DataGridView

    ''' <summary>
    ''' When True, selection changes still raise the base event but do not force a full repaint.
    ''' </summary>
    Property IgnoreSelectionChanged As Boolean

    Private Shared ReadOnly underlineFonts As New Dictionary(Of Font, Font)()

    Protected Overrides Sub OnSelectionChanged(e As EventArgs)
        MyBase.OnSelectionChanged(e)

        If Not IgnoreSelectionChanged Then
            Refresh()
        End If
    End Sub

    Protected Overrides Sub OnCellPainting(e As DataGridViewCellPaintingEventArgs)
        ' Header rows (negative index) keep default painting.
        If e.RowIndex < 0 Then
            MyBase.OnCellPainting(e)
            Return
        End If

        ' Normal painting
        If (e.State And DataGridViewElementStates.Selected) <> DataGridViewElementStates.Selected Then
            e.Paint(e.ClipBounds, DataGridViewPaintParts.Border)
            ' False keeps selection colors out of the background; the selected branch passes False
            ' too, so a selected cell keeps its normal look and only gains the outline.
            e.PaintBackground(e.ClipBounds, False)
            e.PaintContent(e.ClipBounds)

            ' Tell base not to repaint
            e.Handled = True
            MyBase.OnCellPainting(e)

        Else
            ' Selected painting
            e.PaintBackground(e.ClipBounds, False)
            e.PaintContent(e.ClipBounds)
            e.Paint(e.ClipBounds, DataGridViewPaintParts.Border)

            ' Draw selection border
            Dim pen As New Pen(SystemColors.Highlight, 2)
            Dim t As Single = e.CellBounds.Top + 1
            Dim b As Single = e.CellBounds.Bottom - 2
            Dim l As Single = e.CellBounds.Left
            Dim r As Single = e.CellBounds.Right - 2

            ' Bottom line
            e.Graphics.DrawLine(pen, l, b, r + 1, b)

            ' With row selection only the first column draws a left edge and only the last draws a
            ' right edge, so the lines join into one box around the row. In CellSelect each cell
            ' draws both sides and gets its own box.
            If e.ColumnIndex = 0 Then
                ' Top line and first column side line
                e.Graphics.DrawLine(pen, l + 1, t, r + 1, t)
                e.Graphics.DrawLine(pen, l + 2, t, l + 2, b)
            Else
                ' Top line
                If Me.SelectionMode = DataGridViewSelectionMode.CellSelect Then
                    e.Graphics.DrawLine(pen, l, t, r + 1, t)
                    e.Graphics.DrawLine(pen, l + 1, t, l + 1, b)
                Else
                    e.Graphics.DrawLine(pen, l, t, r + 1, t)
                End If
            End If

            ' Right side line
            If e.ColumnIndex = Me.ColumnCount - 1 OrElse Me.SelectionMode = DataGridViewSelectionMode.CellSelect Then
                e.Graphics.DrawLine(pen, r, t, r, b)
            End If
            pen.Dispose()

            ' Tell base paint border, because it seems to delete the line just painted
            e.Paint(e.ClipBounds, DataGridViewPaintParts.Border)

            ' Tell base not to repaint
            e.Handled = True
            MyBase.OnCellPainting(e)
        End If
    End Sub

    Protected Overrides Sub OnScroll(e As ScrollEventArgs)
        MyBase.OnScroll(e)
        If e.ScrollOrientation = ScrollOrientation.HorizontalScroll Then
            If e.Type = ScrollEventType.EndScroll Then
                Refresh()
            End If
        End If
    End Sub

    Public Shared Sub FormatLinkCell(cell As DataGridViewCell)
        cell.Style.ForeColor = Color.Blue
        ' Matching the selection color keeps the link blue while selected.
        cell.Style.SelectionForeColor = cell.Style.ForeColor
        Dim baseFont As Font = cell.DataGridView.DefaultCellStyle.Font
        Dim linkFont As Font = Nothing
        ' The key is a clone, so the cache holds its own Font and lookups match by Font equality.
        If Not underlineFonts.TryGetValue(baseFont, linkFont) Then
            linkFont = New Font(baseFont, FontStyle.Underline)
            underlineFonts(CType(baseFont.Clone(), Font)) = linkFont
        End If
        cell.Style.Font = linkFont
    End Sub

    ''' <summary>
    ''' Matches columns by DataPropertyName, not Name, and formats the row's cell in every matching
    ''' column.
    ''' </summary>
    Public Shared Sub FormatLinkCell(ByVal strColumnName As String, ByVal dgvRow As DataGridViewRow, ByVal dgv As DataGridView)
        For Each c As DataGridViewColumn In dgv.Columns
            If c.DataPropertyName <> strColumnName Then
                Continue For
            End If

            FormatLinkCell(dgvRow.Cells(c.Index))
        Next
    End Sub

    Public Shared Sub RemoveFormatting(ByVal strColumnName As String, ByVal dgvRow As DataGridViewRow, ByVal dgv As DataGridView)
        For Each c As DataGridViewColumn In dgv.Columns
            If c.DataPropertyName <> strColumnName Then
                Continue For
            End If

            ' A fresh style drops all per-cell styling, not only the link color and font.
            dgvRow.Cells(c.Index).Style = New DataGridViewCellStyle()
        Next
    End Sub

End Class
