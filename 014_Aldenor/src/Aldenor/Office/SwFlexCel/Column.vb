' Sets a column's number format or its width on a FlexCel worksheet. Any exception in either
' method is swallowed, so the caller gets no sign of whether the change was made.
Imports FlexCel
Imports FlexCel.Core
Imports FlexCel.XlsAdapter

Namespace Aldenor.Office.SwFlexCel
Public Class Column

    Public Shared Sub SetColumnNumberFormat(fxlSheet As XlsFile, intCol As Integer, strNumberFormat As String)
        Try
            Dim objFormat As TFlxFormat
            Dim intFormatIndex As Integer

            objFormat = fxlSheet.GetFormat(fxlSheet.GetColFormat(intCol))
            ' The cloned copy is edited, so the existing format record stays as it was. AddFormat
            ' then returns the index that the column is pointed at.
            objFormat = objFormat.Clone()

            objFormat.Format = strNumberFormat
            intFormatIndex = fxlSheet.AddFormat(objFormat)

            fxlSheet.SetColFormat(intCol, intFormatIndex, True)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Sub SetColumnWidth(ByVal fxlSheet As XlsFile, intCol As Integer, ByVal intWidth As Integer,
                                      Optional ByVal boolWidthIsInPixels As Boolean = False)
        Try
            If fxlSheet Is Nothing OrElse intCol < 1 Then Exit Sub
            ' A width of zero or less hides the column rather than sizing it.
            If intWidth <= 0 Then
                fxlSheet.SetColHidden(intCol, True)
            Else
                If boolWidthIsInPixels Then
                    intWidth = Types.SwInteger.SafeCast(intWidth * ExcelMetrics.ColMult(fxlSheet), 0)
                Else
                    'Here, width is in Excel Columns: 1 Column = Width of number zero
                    Dim dblTextMult As Double = ExcelMetrics.ColMult(fxlSheet)
                    ' The factor is converted to an integer before it is multiplied by the width,
                    ' so any rounding in the factor grows with the width.
                    intWidth = intWidth * Types.SwInteger.SafeCast(dblTextMult * 7.1, 0)
                End If
                fxlSheet.SetColWidth(intCol, intWidth)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
