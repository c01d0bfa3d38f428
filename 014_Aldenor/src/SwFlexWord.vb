' Converts between inches and DXA, and turns the used area of a FlexCel sheet into a bordered
' OpenXML Word table. The table builder first picks the sheet and reads its used bounds. It then
' sets the borders and a width, using ConvertInchesToDXA when a width is given. Each sheet row
' becomes a table row, and each column in the bounds becomes a cell holding one run of the cell's
' shown text. Failures come back through strError, with Nothing returned.
Imports DocumentFormat.OpenXml.Wordprocessing
Imports FlexCel.XlsAdapter

''' <summary>
''' Unit conversions and helpers for building Word documents with OpenXML.
''' </summary>
Public Class SwFlexWord

    ''' <summary>
    ''' The values start at 1, so a default of 0 matches neither member.
    ''' </summary>
    Public Enum ListGenerationType
        BulletList = 1
        NumberedList = 2
    End Enum

    ''' <summary>
    ''' DXA are twentieths of a point: 1440 per inch.
    ''' </summary>
    Public Shared Function ConvertInchesToDXA(dblInches As Double) As Integer
        ' Math.Round rounds a half to the nearest even number before CInt. For example, 1.5 inches
        ' gives 2160, and 0.5 inches gives 720.
        Return CInt(Math.Round(dblInches * 1440))
    End Function

    ''' <summary>
    ''' The division is in floating point despite the parameter name, so 2160 gives 1.5 and 100
    ''' gives about 0.0694.
    ''' </summary>
    Public Shared Function ConvertDXAToInches(intDXA As Double) As Double
        Return intDXA / 1440
    End Function

    ''' <summary>
    ''' A bordered Word table of the sheet's used area, cell text as shown. dblTableWidth is in inches
    ''' (0 = automatic); the first intRepeatHeaderRows rows repeat on every page; dblFontPercentage scales
    ''' the 11 pt text (0 = unchanged); intSheet picks the sheet (0 = the active sheet).
    ''' </summary>
    Public Shared Function GetFlexWordTableFromFlexcelSheet(fxls As XlsFile, dblTableWidth As Double, intRepeatHeaderRows As Integer,
                                                            dblFontPercentage As Double, ByRef strError As String, Optional intSheet As Integer = 0) As Table
        Try
            ' Setting ActiveSheet changes the workbook the caller holds, and the bounds and cell
            ' reads below use the active sheet. A value of 0 or less leaves the sheet as it is.
            If intSheet > 0 Then fxls.ActiveSheet = intSheet
            Dim intLeft, intRight, intTop, intBottom As Integer
            ' The four bounds come back by reference, and both loops below include both ends.
            Aldenor.Office.SwFlexCel.Worksheet.GetUsedArea(fxls, intLeft, intRight, intTop, intBottom)

            Dim tbl As New Table()
            ' OpenXML border sizes are in eighths of a point, so 4 gives half-point lines.
            Dim tblProps As New TableProperties(New TableBorders(New TopBorder With {.Val = BorderValues.Single, .Size = 4},
                                                                 New BottomBorder With {.Val = BorderValues.Single, .Size = 4},
                                                                 New LeftBorder With {.Val = BorderValues.Single, .Size = 4},
                                                                 New RightBorder With {.Val = BorderValues.Single, .Size = 4},
                                                                 New InsideHorizontalBorder With {.Val = BorderValues.Single, .Size = 4},
                                                                 New InsideVerticalBorder With {.Val = BorderValues.Single, .Size = 4}))
            If dblTableWidth > 0 Then
                tblProps.Append(New TableWidth With {.Width = ConvertInchesToDXA(dblTableWidth).ToString, .Type = TableWidthUnitValues.Dxa})
            Else
                ' An Auto width of "0" lets Word size the columns from their contents.
                tblProps.Append(New TableWidth With {.Width = "0", .Type = TableWidthUnitValues.Auto})
            End If
            ' The properties are appended before any row, because the schema needs tblPr as the
            ' table's first child.
            tbl.Append(tblProps)

            For intRow As Integer = intTop To intBottom
                Dim tr As New TableRow()
                ' For example, with intTop = 3 and intRepeatHeaderRows = 2, rows 3 and 4 are
                ' marked as repeating headers. A count of 0 or less marks none.
                If intRow - intTop < intRepeatHeaderRows Then tr.Append(New TableRowProperties(New TableHeader()))
                For intCol As Integer = intLeft To intRight
                    ' Preserve keeps leading and trailing spaces of the shown text, which Word
                    ' would otherwise drop.
                    Dim run As New Run(New Text(Aldenor.Office.SwFlexCel.Cell.GetCellStringValue(fxls, intRow, intCol)) With {.Space = DocumentFormat.OpenXml.SpaceProcessingModeValues.Preserve})
                    ' FontSize is in half-points, so 22 is 11 pt. A percentage of 0.8 gives 17.6,
                    ' which rounds to 18, or 9 pt. PrependChild puts the properties before the
                    ' Text, as the run schema needs.
                    If dblFontPercentage > 0 Then run.PrependChild(New RunProperties(New FontSize With {.Val = CInt(Math.Round(22 * dblFontPercentage)).ToString}))
                    tr.Append(New TableCell(New Paragraph(run)))
                Next
                tbl.Append(tr)
            Next
            Return tbl
        Catch ex As Exception
            ' The partly built table is dropped, and the caller only gets the message.
            strError = ex.Message
            Return Nothing
        End Try
    End Function

End Class
