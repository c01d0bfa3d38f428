' Part of the FlexCel stand-in: copies sheets between NPOI workbooks of any format (values, formulas, formats, sizes, merged cells, visibility).
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

Namespace XlsAdapter

    ''' <summary>
    ''' Copies sheets between NPOI workbooks. CopyBook creates one target sheet per source sheet
    ''' with the same name and visibility, then sets the active index. CopySheet copies row heights,
    ''' cell values and unchanged formula text, columns 0 to at least 25 (width, hidden flag and
    ''' default style), merged regions, repeating rows and some print settings. MapStyle rebuilds
    ''' each source style in the target book once per source index and caches it in the shared
    ''' dictionary; when both sheets are in one book it returns the style itself.
    ''' </summary>
    Friend Module SheetCopier

        Sub CopyBook(ByVal source As IWorkbook, ByVal target As IWorkbook)
            Dim styles As New Dictionary(Of Short, ICellStyle)
            For intSheet As Integer = 0 To source.NumberOfSheets - 1
                Dim sh As ISheet = target.CreateSheet(source.GetSheetName(intSheet))
                CopySheet(source.GetSheetAt(intSheet), sh, styles)
                target.SetSheetHidden(intSheet, If(source.IsSheetVeryHidden(intSheet), SheetState.VeryHidden, If(source.IsSheetHidden(intSheet), SheetState.Hidden, SheetState.Visible)))
            Next
            If source.NumberOfSheets > 0 Then target.SetActiveSheet(source.ActiveSheetIndex)
        End Sub

        ''' <summary>styles maps source style indexes to target styles; one map per source/target pair.</summary>
        Sub CopySheet(ByVal source As ISheet, ByVal target As ISheet, ByVal styles As Dictionary(Of Short, ICellStyle))
            Dim boolSameBook As Boolean = source.Workbook Is target.Workbook
            Dim intLastCol As Integer = 0
            target.DefaultRowHeight = source.DefaultRowHeight
            Dim rows As IEnumerator = source.GetRowEnumerator()
            While rows.MoveNext()
                Dim srcRow As IRow = DirectCast(rows.Current, IRow)
                Dim dstRow As IRow = target.CreateRow(srcRow.RowNum)
                dstRow.Height = srcRow.Height
                dstRow.ZeroHeight = srcRow.ZeroHeight
                If srcRow.IsFormatted AndAlso srcRow.RowStyle IsNot Nothing Then dstRow.RowStyle = MapStyle(srcRow.RowStyle, source.Workbook, target.Workbook, styles, boolSameBook)
                For Each srcCell As ICell In srcRow.Cells
                    Dim dstCell As ICell = dstRow.CreateCell(srcCell.ColumnIndex)
                    dstCell.CellStyle = MapStyle(srcCell.CellStyle, source.Workbook, target.Workbook, styles, boolSameBook)
                    Select Case srcCell.CellType
                        Case CellType.Numeric : dstCell.SetCellValue(srcCell.NumericCellValue)
                        Case CellType.String : dstCell.SetCellValue(srcCell.StringCellValue)
                        Case CellType.Boolean : dstCell.SetCellValue(srcCell.BooleanCellValue)
                        Case CellType.Error : dstCell.SetCellErrorValue(srcCell.ErrorCellValue)
                        Case CellType.Formula : dstCell.SetCellFormula(srcCell.CellFormula)
                    End Select
                    intLastCol = Math.Max(intLastCol, srcCell.ColumnIndex)
                Next
            End While
            For intCol As Integer = 0 To Math.Max(intLastCol, 25)
                target.SetColumnWidth(intCol, source.GetColumnWidth(intCol))
                If source.IsColumnHidden(intCol) Then target.SetColumnHidden(intCol, True)
                Dim colStyle As ICellStyle = source.GetColumnStyle(intCol)
                If colStyle IsNot Nothing AndAlso colStyle.Index <> 0 Then target.SetDefaultColumnStyle(intCol, MapStyle(colStyle, source.Workbook, target.Workbook, styles, boolSameBook))
            Next
            For intRegion As Integer = 0 To source.NumMergedRegions - 1
                target.AddMergedRegion(source.GetMergedRegion(intRegion).Copy())
            Next
            If source.RepeatingRows IsNot Nothing Then target.RepeatingRows = source.RepeatingRows.Copy()
            target.FitToPage = source.FitToPage
            target.PrintSetup.Landscape = source.PrintSetup.Landscape
            target.PrintSetup.FitWidth = source.PrintSetup.FitWidth
            target.PrintSetup.FitHeight = source.PrintSetup.FitHeight
            target.DisplayGridlines = source.DisplayGridlines
        End Sub

        Friend Function MapStyle(ByVal style As ICellStyle, ByVal sourceBook As IWorkbook, ByVal book As IWorkbook, ByVal styles As Dictionary(Of Short, ICellStyle), ByVal boolSameBook As Boolean) As ICellStyle
            If boolSameBook Then Return style
            Dim result As ICellStyle = Nothing
            If styles.TryGetValue(style.Index, result) Then Return result
            result = book.CreateCellStyle()
            result.DataFormat = book.CreateDataFormat().GetFormat(style.GetDataFormatString())
            result.Alignment = style.Alignment
            result.VerticalAlignment = style.VerticalAlignment
            result.WrapText = style.WrapText
            result.IsHidden = style.IsHidden
            result.IsLocked = style.IsLocked
            result.Indention = style.Indention
            result.Rotation = style.Rotation
            result.ShrinkToFit = style.ShrinkToFit
            result.FillPattern = style.FillPattern
            result.FillForegroundColor = style.FillForegroundColor
            result.FillBackgroundColor = style.FillBackgroundColor
            result.BorderLeft = style.BorderLeft : result.LeftBorderColor = style.LeftBorderColor
            result.BorderRight = style.BorderRight : result.RightBorderColor = style.RightBorderColor
            result.BorderTop = style.BorderTop : result.TopBorderColor = style.TopBorderColor
            result.BorderBottom = style.BorderBottom : result.BottomBorderColor = style.BottomBorderColor
            Dim srcFont As IFont = style.GetFont(sourceBook)
            Dim font As IFont = book.CreateFont()
            font.FontName = srcFont.FontName
            font.FontHeight = srcFont.FontHeight
            font.IsBold = srcFont.IsBold
            font.IsItalic = srcFont.IsItalic
            font.IsStrikeout = srcFont.IsStrikeout
            font.Underline = srcFont.Underline
            font.TypeOffset = srcFont.TypeOffset
            font.Color = srcFont.Color
            result.SetFont(font)
            styles(style.Index) = result
            Return result
        End Function
    End Module
End Namespace
