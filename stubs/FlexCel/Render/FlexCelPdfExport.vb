' Stand-in for FlexCel's FlexCelPdfExport: prints the visible sheets of an XlsFile to a PDF file through PDFsharp.
Imports System.IO
Imports FlexCel.Core
Imports FlexCel.XlsAdapter
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

Namespace Render

    ''' <summary>
    ''' Only cell text is drawn, in black, and bold and italic are the only font styles used;
    ''' FlexCel's exporter also renders fills, borders, font colours, images, headers and footers.
    ''' </summary>
    Public Class FlexCelPdfExport
        ''' <summary>
        ''' These fixed margins replace the sheet's own page margins, which FlexCel uses.
        ''' </summary>
        Private Const Margin As Double = 36
        Private ReadOnly mvarXls As XlsFile

        Public Sub New(ByVal xls As XlsFile)
            mvarXls = xls
        End Sub

        ''' <summary>When set, each sheet's page orientation is used, else portrait; wide sheets shrink to the page width.</summary>
        Public Property UseExcelProperties As Boolean = True

        Public Sub ExportAllVisibleSheets(ByVal fileName As String, ByVal boolAddSheetBookmarks As Boolean, ByVal title As String)
            ' With this resolver every font family prints as DejaVu Sans, whereas FlexCel draws
            ' each cell in the font its format names.
            If GlobalFontSettings.FontResolver Is Nothing AndAlso GlobalFontSettings.FallbackFontResolver Is Nothing Then GlobalFontSettings.FallbackFontResolver = New SystemFontResolver()
            Dim doc As New PdfDocument()
            doc.Info.Title = title
            Dim intSaved As Integer = mvarXls.ActiveSheet
            For intSheet As Integer = 1 To mvarXls.SheetCount
                If mvarXls.GetSheetVisible(intSheet) <> TXlsSheetVisible.Visible Then Continue For
                mvarXls.ActiveSheet = intSheet
                Dim intFirstPage As Integer = doc.PageCount
                ExportActiveSheet(doc)
                If boolAddSheetBookmarks AndAlso doc.PageCount > intFirstPage Then doc.Outlines.Add(mvarXls.SheetName, doc.Pages(intFirstPage))
            Next
            mvarXls.ActiveSheet = intSaved
            If doc.PageCount = 0 Then doc.AddPage()
            doc.Save(fileName)
        End Sub

        Private Sub ExportActiveSheet(ByVal doc As PdfDocument)
            Dim intRows As Integer = mvarXls.RowCount, intCols As Integer = mvarXls.ColCount
            If intRows = 0 OrElse intCols = 0 Then Return
            Dim widths(intCols) As Double
            Dim dblTotal As Double = 0
            For intCol As Integer = 1 To intCols
                widths(intCol) = If(mvarXls.GetColHidden(intCol), 0, mvarXls.GetColWidth(intCol) / 256.0 * 7 * 0.75)
                dblTotal += widths(intCol)
            Next
            Dim boolLandscape As Boolean = UseExcelProperties AndAlso mvarXls.Sheet.PrintSetup.Landscape
            Dim page As PdfPage = Nothing
            Dim gfx As XGraphics = Nothing
            Dim dblScale As Double = 1
            Dim dblY As Double = 0
            For intRow As Integer = 1 To intRows
                Dim dblHeight As Double = If(mvarXls.GetRowHidden(intRow), 0, mvarXls.GetRowHeight(intRow) / 20.0)
                ' Pages break only when a row would pass the bottom margin; FlexCel also honours
                ' the sheet's manual page breaks and print area.
                If page Is Nothing OrElse dblY + dblHeight * dblScale > page.Height.Point - Margin Then
                    If gfx IsNot Nothing Then gfx.Dispose()
                    page = doc.AddPage()
                    page.Orientation = If(boolLandscape, PdfSharp.PageOrientation.Landscape, PdfSharp.PageOrientation.Portrait)
                    gfx = XGraphics.FromPdfPage(page)
                    Dim dblFit As Double = (page.Width.Point - 2 * Margin) / dblTotal
                    dblScale = Math.Min(1, dblFit)
                    dblY = Margin
                End If
                If dblHeight = 0 Then Continue For
                Dim dblX As Double = Margin
                For intCol As Integer = 1 To intCols
                    Dim strText As String = mvarXls.GetStringFromCell(intRow, intCol)
                    If strText <> String.Empty AndAlso widths(intCol) > 0 Then
                        Dim fmt As TFlxFormat = mvarXls.GetFormat(mvarXls.GetCellFormat(intRow, intCol))
                        Dim style As XFontStyleEx = If((fmt.Font.Style And TFlxFontStyles.Bold) <> 0, XFontStyleEx.Bold, XFontStyleEx.Regular) Or If((fmt.Font.Style And TFlxFontStyles.Italic) <> 0, XFontStyleEx.Italic, XFontStyleEx.Regular)
                        Dim font As New XFont(fmt.Font.Name, Math.Max(1, fmt.Font.Size20 / 20.0 * dblScale), style)
                        Dim dbl As Double
                        Dim boolRight As Boolean = fmt.HAlignment = THFlxAlignment.right OrElse (fmt.HAlignment = THFlxAlignment.general AndAlso Double.TryParse(strText, dbl))
                        Dim align As XStringFormat = If(boolRight, XStringFormats.BottomRight, If(fmt.HAlignment = THFlxAlignment.center, XStringFormats.BottomCenter, XStringFormats.BottomLeft))
                        gfx.DrawString(strText, font, XBrushes.Black, New XRect(dblX + 2 * dblScale, dblY, widths(intCol) * dblScale - 4 * dblScale, dblHeight * dblScale), align)
                    End If
                    dblX += widths(intCol) * dblScale
                Next
                dblY += dblHeight * dblScale
            Next
            If gfx IsNot Nothing Then gfx.Dispose()
        End Sub
    End Class

    ''' <summary>Serves every font family from the DejaVu Sans files of the system (regular, bold, oblique).</summary>
    Friend Class SystemFontResolver
        Implements IFontResolver

        Private Shared ReadOnly Files As Dictionary(Of String, String) = FindFiles()

        Private Shared Function FindFiles() As Dictionary(Of String, String)
            Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            If Directory.Exists("/usr/share/fonts") Then
                For Each strFile As String In Directory.GetFiles("/usr/share/fonts", "*.ttf", SearchOption.AllDirectories)
                    result(Path.GetFileNameWithoutExtension(strFile)) = strFile
                Next
            End If
            Return result
        End Function

        Public Function ResolveTypeface(ByVal familyName As String, ByVal bold As Boolean, ByVal italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Dim strFace As String = "DejaVuSans" & If(bold AndAlso italic, "-BoldOblique", If(bold, "-Bold", If(italic, "-Oblique", "")))
            If Files.ContainsKey(strFace) Then Return New FontResolverInfo(strFace)
            Return New FontResolverInfo("DejaVuSans", bold, italic)
        End Function

        Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
            Dim strFile As String = Nothing
            If Not Files.TryGetValue(faceName, strFile) Then Throw New FileNotFoundException("No font file for " & faceName & " under /usr/share/fonts.")
            Return File.ReadAllBytes(strFile)
        End Function
    End Class
End Namespace
