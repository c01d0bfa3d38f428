' Changes row formatting on a FlexCel worksheet and reads row heights as whole points. Wrap text
' is applied the same way as in Column: clone the row's format, add the clone, then assign its
' index.
Imports FlexCel
Imports FlexCel.Core
Imports FlexCel.XlsAdapter

Namespace Aldenor.Office.SwFlexCel
Public Class Row

    Public Shared Sub SetRowWrapText(fxlSheet As XlsFile, intRow As Integer, boolWrapText As Boolean)
        Try
            Dim objFormat As TFlxFormat
            Dim intFormatIndex As Integer

            objFormat = fxlSheet.GetFormat(fxlSheet.GetRowFormat(intRow))
            objFormat = objFormat.Clone()

            objFormat.WrapText = boolWrapText
            intFormatIndex = fxlSheet.AddFormat(objFormat)

            fxlSheet.SetRowFormat(intRow, intFormatIndex, True)
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Function GetRowHeightInPoints(fxlSheet As XlsFile, intRow As Integer) As Integer
        If fxlSheet Is Nothing OrElse intRow <= 0 Then Return 0
        ' Integer division truncates the result, so a raw height of 310 gives 15.
        Return fxlSheet.GetRowHeight(intRow) \ 20
    End Function

End Class
End Namespace
