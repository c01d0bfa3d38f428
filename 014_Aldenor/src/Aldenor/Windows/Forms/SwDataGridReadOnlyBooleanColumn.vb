' Draws a read-only grid column that shows a centred "X" for true values and leaves false, Nothing
' and DBNull cells blank. The constructor sets the mapping, header, empty null text and centre
' alignment. Paint then draws each cell from the value bound to that row.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Diagnostics
Imports Aldenor.Types

Namespace Aldenor.Windows.Forms

Public Class SwDataGridReadOnlyBooleanColumn
    Inherits SwDataGridReadOnlyColumn

    Public Sub New()
    End Sub
    Public Sub New(ByVal strMappingName As String, ByVal strHeaderText As String, Optional ByVal intColumnWidth As Integer = -1)
        MappingName = strMappingName
        [ReadOnly] = True
        HeaderText = strHeaderText
        NullText = ""
        Alignment = HorizontalAlignment.Center

        ' -1 is the default and keeps the inherited width; any other value, including 0, is
        ' applied.
        If intColumnWidth <> -1 Then Width = intColumnWidth
    End Sub

#Region "Properties"


#End Region ' Properties

    Protected Overrides Sub Paint(graph As Graphics, rectbounds As Rectangle, curmngrSrc As CurrencyManager, RowNumber As Integer, ForeColorBrush As Brush, BackColorBrush As Brush, AlignmentRight As Boolean)
        Try
            Dim valueCheck = GetColumnValueAtRow(curmngrSrc, RowNumber)
            Dim rectFloat As New RectangleF(rectbounds.X, rectbounds.Y, rectbounds.Width, rectbounds.Height)
            ' The cell is filled with the foreground brush and the X is drawn with the background
            ' brush, which inverts the usual colours.
            graph.FillRectangle(ForeColorBrush, rectbounds)
            If Not IsNothing(valueCheck) And Not IsDBNull(valueCheck) Then
                ' CBool also accepts numbers and "True"/"False" strings; any value it cannot
                ' convert throws and goes to the Catch.
                Dim boolCheck As Boolean = CBool(valueCheck)
                If boolCheck Then
                    Using drawStringFormat As StringFormat = New StringFormat()
                        drawStringFormat.Alignment = StringAlignment.Center
                        graph.DrawString("X", DataGridTableStyle.HeaderFont, BackColorBrush, rectFloat, drawStringFormat)
                    End Using
                End If
            End If
        Catch ex As Exception
            Debugger.Break()
        End Try
    End Sub


End Class

End Namespace
