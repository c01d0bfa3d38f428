' Part of the FlexCel stand-in: turns NPOI cell styles into TFlxFormat and back.
Imports FlexCel.Core
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel

Namespace XlsAdapter

    ''' <summary>
    ''' Converts between NPOI cell styles and TFlxFormat values. ToFormat reads the number format,
    ''' hidden flag, alignments, wrap, and the font's name, height and bold, italic and strikeout
    ''' flags, and it looks up the named parent style through reflection. Apply writes the same
    ''' fields back. It reuses a matching workbook font, or creates one that keeps the old font's
    ''' color, offset and underline.
    ''' </summary>
    Friend Module FormatConverter

        Function ToFormat(ByVal book As IWorkbook, ByVal style As ICellStyle) As TFlxFormat
            Dim font As IFont = style.GetFont(book)
            Dim result As New TFlxFormat With {
                .SourceIndex = style.Index,
                .Format = style.GetDataFormatString(),
                .Hidden = style.IsHidden,
                .HAlignment = CType(CInt(style.Alignment), THFlxAlignment),
                .VAlignment = CType(CInt(style.VerticalAlignment), TVFlxAlignment),
                .WrapText = style.WrapText,
                .NotNullParentStyle = ParentStyleName(book, style)}
            result.Font.Name = font.FontName
            result.Font.Size20 = CInt(font.FontHeight)
            result.Font.Style = If(font.IsBold, TFlxFontStyles.Bold, TFlxFontStyles.None) Or If(font.IsItalic, TFlxFontStyles.Italic, TFlxFontStyles.None) Or If(font.IsStrikeout, TFlxFontStyles.StrikeOut, TFlxFontStyles.None)
            Return result
        End Function

        Sub Apply(ByVal book As IWorkbook, ByVal style As ICellStyle, ByVal format As TFlxFormat)
            style.DataFormat = book.CreateDataFormat().GetFormat(If(String.IsNullOrEmpty(format.Format), "General", format.Format))
            style.IsHidden = format.Hidden
            style.Alignment = CType(CInt(format.HAlignment), HorizontalAlignment)
            style.VerticalAlignment = CType(CInt(format.VAlignment), VerticalAlignment)
            style.WrapText = format.WrapText
            Dim old As IFont = style.GetFont(book)
            Dim boolBold As Boolean = (format.Font.Style And TFlxFontStyles.Bold) <> 0
            Dim boolItalic As Boolean = (format.Font.Style And TFlxFontStyles.Italic) <> 0
            Dim boolStrike As Boolean = (format.Font.Style And TFlxFontStyles.StrikeOut) <> 0
            Dim font As IFont = book.FindFont(boolBold, old.Color, CShort(format.Font.Size20), format.Font.Name, boolItalic, boolStrike, old.TypeOffset, old.Underline)
            If font Is Nothing Then
                font = book.CreateFont()
                font.FontName = format.Font.Name
                font.FontHeight = format.Font.Size20
                font.IsBold = boolBold
                font.IsItalic = boolItalic
                font.IsStrikeout = boolStrike
                font.Color = old.Color
                font.TypeOffset = old.TypeOffset
                font.Underline = old.Underline
            End If
            style.SetFont(font)
        End Sub

        ''' <summary>Name of the named cell style (Normal, Currency, …) the style is based on.</summary>
        Private Function ParentStyleName(ByVal book As IWorkbook, ByVal style As ICellStyle) As String
            Dim xssf As XSSFCellStyle = TryCast(style, XSSFCellStyle)
            If xssf Is Nothing Then Return "Normal"
            Dim table As Object = DirectCast(book, XSSFWorkbook).GetStylesSource()
            Dim sheet As NPOI.OpenXmlFormats.Spreadsheet.CT_Stylesheet = DirectCast(table.GetType().GetMethod("GetCTStylesheet", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic).Invoke(table, Nothing), NPOI.OpenXmlFormats.Spreadsheet.CT_Stylesheet)
            Dim styles As NPOI.OpenXmlFormats.Spreadsheet.CT_CellStyles = sheet.cellStyles
            If styles Is Nothing OrElse styles.cellStyle Is Nothing Then Return "Normal"
            For Each named As NPOI.OpenXmlFormats.Spreadsheet.CT_CellStyle In styles.cellStyle
                If named.xfId = xssf.GetCoreXf().xfId AndAlso Not String.IsNullOrEmpty(named.name) Then Return named.name
            Next
            Return "Normal"
        End Function
    End Module
End Namespace
