' Formats a FlexCel XlsFile: bolds or unbolds a whole row through a new format, and autofits a
' span of columns one at a time.
Imports FlexCel.Core
Imports FlexCel.XlsAdapter

Namespace Aldenor.Office.SwFlexCel
Public Class Range

    Public Shared Sub SetRowBold(fxlSheet As XlsFile, intRow As Integer, boolBold As Boolean)
        ' Cloned so the format read from the file stays unchanged and only the copy gets the new
        ' font style.
        Dim objFormat As TFlxFormat = fxlSheet.GetFormat(fxlSheet.GetRowFormat(intRow)).Clone()
        If boolBold Then
            ' Or sets only the Bold bit and And Not clears it, so italic, underline and other
            ' style bits keep their state.
            objFormat.Font.Style = objFormat.Font.Style Or TFlxFontStyles.Bold
        Else
            objFormat.Font.Style = objFormat.Font.Style And Not TFlxFontStyles.Bold
        End If
        fxlSheet.SetRowFormat(intRow, fxlSheet.AddFormat(objFormat), True)
    End Sub

    Public Shared Sub AutoFitColumns(fxlSheet As XlsFile, intColumnStart As Integer, intColumnEnd As Integer, Optional intMaxWidth As Integer = -1)
        ' Both ends are inclusive, and a start above the end fits no column.
        For intColumn As Integer = intColumnStart To intColumnEnd
            Worksheet.AutoFitColumn(fxlSheet, intColumn, intMaxWidth)
        Next
    End Sub

End Class
End Namespace
