' Helpers for a loaded FlexCel workbook: one restyles a whole row's font and the other finds a
' column by its heading text.
Namespace Aldenor.Office.SwFlexCel

    Public Class ManualReports

        ''' <summary>
        ''' Clones the row's current format, changes only its font style, adds the result as a new
        ''' format and applies it to the row. A Nothing book and any failure are ignored silently.
        ''' </summary>
        Public Shared Sub CsvBoldHeadingRow(fxlsBook As FlexCel.XlsAdapter.XlsFile, intRow As Integer, boolBold As Boolean)
            Try
                If fxlsBook Is Nothing Then Exit Sub
                Dim objFormat As FlexCel.Core.TFlxFormat = fxlsBook.GetFormat(fxlsBook.GetRowFormat(intRow))
                Dim objFormatNew As FlexCel.Core.TFlxFormat = DirectCast(objFormat.Clone(), FlexCel.Core.TFlxFormat)
                ' When bolding, this assigns Bold outright, replacing any other font styles; otherwise only Bold is cleared.
                If boolBold Then objFormatNew.Font.Style = FlexCel.Core.TFlxFontStyles.Bold Else objFormatNew.Font.Style = objFormatNew.Font.Style And Not FlexCel.Core.TFlxFontStyles.Bold
                Dim intNewFormat As Integer = fxlsBook.AddFormat(objFormatNew)
                fxlsBook.SetRowFormat(intRow, intNewFormat, True)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Compares headings case-insensitively in columns 1 to intMaxColumn of intHeadingRow and
        ''' returns the first match, or 0 when none matches; Name matches a heading NAME.
        ''' </summary>
        Public Shared Function FindColumnByColumnHeading(fxlbook As FlexCel.XlsAdapter.XlsFile, strColumnName As String, Optional intMaxColumn As Integer = 100, Optional intHeadingRow As Integer = 1) As Integer
            strColumnName = strColumnName.ToLower
            For intColumn As Integer = 1 To intMaxColumn
                Dim strThisColumn As String = Cell.GetCellStringValue(fxlbook, intHeadingRow, intColumn)
                If strThisColumn.ToLower = strColumnName Then Return intColumn
            Next
            Return 0
        End Function

    End Class

End Namespace
