Imports Microsoft.Office.Interop

Namespace Aldenor.Office.SwExcel
''' <summary>
''' Helpers for reports built by hand: column definitions, CSV text for them, and heading, column and
''' page formatting of the sheet Excel makes from that text.
''' </summary>
Public Class ManualReports

	''' <summary>
	''' One report column. Alignment is "L", "C" or "R"; a Width of -1 fits the column to its text, and a
	''' MaxWidth above 0 caps it (wrapping the text when WrapText). HeaderFormatType other than Default is
	''' the Excel colour index of the heading text. ColumnNumber is set by ColumnDefinitionList.SetColumnNumbers.
	''' </summary>
	Public Class ColumnDefinition
		Public Enum HeaderFormat
			[Default] = -1
			Include = 5
		End Enum

		Public Enum DataColumnType
			[String]
			[Integer]
		End Enum

		Public Heading As String
		Public Alignment As String
		Public Width As Double
		Public MaxWidth As Double
		Public WrapText As Boolean
		Public HeaderFormatType As HeaderFormat
		Public ColumnNumber As Integer
		Public DataColumnName As String = String.Empty
		Public DataType As DataColumnType = DataColumnType.String

		Public Sub New(strHeading As String, Optional strAlignment As String = "C", Optional dblWidth As Double = -1, Optional dblMaxWidth As Double = -1,
		               Optional boolWrapText As Boolean = False, Optional intHeaderFormat As Integer = HeaderFormat.Default)
			Heading = strHeading
			Alignment = strAlignment
			Width = dblWidth
			MaxWidth = dblMaxWidth
			WrapText = boolWrapText
			HeaderFormatType = CType(intHeaderFormat, HeaderFormat)
		End Sub
	End Class

	Public Class ColumnDefinitionList
		Inherits List(Of ColumnDefinition)

		Public Function AddColumn(strHeading As String, strAlignment As String, dblWidth As Double) As ColumnDefinition
			Dim col As New ColumnDefinition(strHeading, strAlignment, dblWidth)
			Add(col)
			Return col
		End Function

		''' <summary>
		''' A left-aligned column filled by CsvSetValues from the row's column strDataColumnName.
		''' </summary>
		Public Function AddStringDataColumn(strHeading As String, strDataColumnName As String) As ColumnDefinition
			Dim col As ColumnDefinition = AddColumn(strHeading, "L", -1)
			col.DataColumnName = strDataColumnName
			Return col
		End Function

		Public Function AddIntegerDataColumn(strHeading As String, strDataColumnName As String) As ColumnDefinition
			Dim col As ColumnDefinition = AddColumn(strHeading, "C", -1)
			col.DataColumnName = strDataColumnName
			col.DataType = ColumnDefinition.DataColumnType.Integer
			Return col
		End Function

		''' <summary>
		''' Numbers the columns in list order from intFirstColumn.
		''' </summary>
		Public Sub SetColumnNumbers(intFirstColumn As Integer)
			For intIndex As Integer = 0 To Count - 1
				Item(intIndex).ColumnNumber = intFirstColumn + intIndex
			Next
		End Sub

		Public Function FindByHeading(strHeading As String) As ColumnDefinition
			Return Find(Function(c) c.Heading = strHeading)
		End Function
	End Class

	Public Shared Function FindColumnByColumnHeading(xlSheet As Excel.Worksheet, strColumnName As String, Optional intMaxColumn As Integer = 100, Optional intHeadingRow As Integer = 1) As Integer
		strColumnName = strColumnName.ToLower
		For intColumn As Integer = 1 To intMaxColumn
			If Cell.GetCellStringValue(xlSheet, intHeadingRow, intColumn).ToLower = strColumnName Then Return intColumn
		Next
		Return 0
	End Function

	Public Shared Sub CsvBoldHeadingRow(xlSheet As Excel.Worksheet, Optional intRow As Integer = 1, Optional boolBold As Boolean = True)
		Try
			Range.GetRow(xlSheet, intRow).Font.Bold = boolBold
		Catch ex As Exception
		End Try
	End Sub

	Private Shared Function CsvField(strValue As String) As String
		If strValue Is Nothing Then Return String.Empty
		If strValue.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return strValue
		Return """" & strValue.Replace("""", """""") & """"
	End Function

	Public Shared Sub CsvEmitHeadings(sb As Text.StringBuilder, cols As ColumnDefinitionList)
		sb.AppendLine(String.Join(",", cols.Select(Function(c) CsvField(c.Heading))))
	End Sub

	''' <summary>
	''' One CSV line of strValues(ColumnNumber) for each column; a missing value is empty.
	''' </summary>
	Public Shared Sub CsvEmitRow(sb As Text.StringBuilder, cols As ColumnDefinitionList, strValues() As String)
		sb.AppendLine(String.Join(",", cols.Select(Function(c) CsvField(If(c.ColumnNumber >= 0 AndAlso c.ColumnNumber < strValues.Length, strValues(c.ColumnNumber), String.Empty)))))
	End Sub

	''' <summary>
	''' Fills strValues(ColumnNumber) from dr for every column that names a data column present in the row.
	''' </summary>
	Public Shared Sub CsvSetValues(strValues() As String, cols As ColumnDefinitionList, dr As DataRow)
		For Each col As ColumnDefinition In cols
			If col.DataColumnName = String.Empty OrElse Not dr.Table.Columns.Contains(col.DataColumnName) Then Continue For
			If col.DataType = ColumnDefinition.DataColumnType.Integer Then
				strValues(col.ColumnNumber) = Data.SwDataRow.GetIntegerValue(dr, col.DataColumnName, 0).ToString
			Else
				strValues(col.ColumnNumber) = Data.SwDataRow.GetStringValue(dr, col.DataColumnName, "")
			End If
		Next
	End Sub

	Private Shared Function GetHAlign(strAlignment As String) As Integer
		Select Case strAlignment.ToUpper
			Case "L" : Return -4131
			Case "R" : Return -4152
			Case Else : Return Constants.xlCenter
		End Select
	End Function

	''' <summary>
	''' Headings from intColumn on in row intRow.
	''' </summary>
	Public Shared Sub SetHeadings(xlSheet As Excel.Worksheet, intRow As Integer, intColumn As Integer, strHeadings() As String, boolBold As Boolean)
		Cell.SetCellRowValues(xlSheet, intRow, intColumn, strHeadings)
		Range.GetRange(xlSheet, intRow, intColumn, intRow, intColumn + strHeadings.Length - 1).Font.Bold = boolBold
	End Sub

	''' <summary>
	''' Each column's heading in row intRow at its ColumnNumber, with the row dblRowHeight high (when above 0);
	''' boolFreezeHeadings keeps the rows down to intRow in view when scrolling.
	''' </summary>
	Public Shared Sub SetHeadings(xlSheet As Excel.Worksheet, cols As ColumnDefinitionList, intRow As Integer, boolBold As Boolean,
	                              Optional dblRowHeight As Double = -1, Optional boolFreezeHeadings As Boolean = False)
		If cols.Count > 0 AndAlso cols(0).ColumnNumber = 0 Then cols.SetColumnNumbers(1)
		For Each col As ColumnDefinition In cols
			Cell.SetCellValue(xlSheet, intRow, col.ColumnNumber, col.Heading)
			Dim rng As Excel.Range = Cell.GetCellAsRange(xlSheet, intRow, col.ColumnNumber)
			rng.Font.Bold = boolBold
			If col.HeaderFormatType <> ColumnDefinition.HeaderFormat.Default Then rng.Font.ColorIndex = CInt(col.HeaderFormatType)
		Next
		If dblRowHeight > 0 Then Range.GetRow(xlSheet, intRow).RowHeight = dblRowHeight
		If boolFreezeHeadings Then
			xlSheet.Activate()
			xlSheet.Application.ActiveWindow.SplitRow = intRow
			xlSheet.Application.ActiveWindow.FreezePanes = True
		End If
	End Sub

	''' <summary>
	''' Alignment, width and wrapping of each column; boolAutoFilter adds filter buttons to the heading
	''' row over rows 1 to intRowEnd (-1 = the used rows).
	''' </summary>
	Public Shared Sub SetColumnFormats(xlSheet As Excel.Worksheet, cols As ColumnDefinitionList, Optional boolAutoFilter As Boolean = False, Optional intRowEnd As Integer = -1)
		If cols.Count > 0 AndAlso cols(0).ColumnNumber = 0 Then cols.SetColumnNumbers(1)
		For Each col As ColumnDefinition In cols
			Dim rng As Excel.Range = Range.GetColumn(xlSheet, col.ColumnNumber)
			rng.HorizontalAlignment = GetHAlign(col.Alignment)
			If col.Width > 0 Then
				rng.ColumnWidth = col.Width
			Else
				rng.AutoFit()
			End If
			If col.MaxWidth > 0 AndAlso CDbl(rng.ColumnWidth) > col.MaxWidth Then rng.ColumnWidth = col.MaxWidth
			rng.WrapText = col.WrapText
		Next
		If boolAutoFilter AndAlso cols.Count > 0 Then
			If intRowEnd < 1 Then intRowEnd = Worksheet.GetUsedArea(xlSheet).Bottom
			Range.GetRange(xlSheet, 1, cols(0).ColumnNumber, intRowEnd, cols(cols.Count - 1).ColumnNumber).AutoFilter()
		End If
	End Sub

	''' <summary>
	''' Widths (character units, -1 = fit) and alignments ("L", "C", "R") for the columns from intColumn on.
	''' </summary>
	Public Shared Sub SetColumnFormats(xlSheet As Excel.Worksheet, intColumn As Integer, dblWidths() As Double, strAlignments() As String)
		For intIndex As Integer = 0 To dblWidths.Length - 1
			Dim rng As Excel.Range = Range.GetColumn(xlSheet, intColumn + intIndex)
			If dblWidths(intIndex) > 0 Then rng.ColumnWidth = dblWidths(intIndex) Else rng.AutoFit()
			If intIndex < strAlignments.Length Then rng.HorizontalAlignment = GetHAlign(strAlignments(intIndex))
		Next
	End Sub

	''' <summary>
	''' As above with one alignment letter per column in strAlignments ("CLR"); dblWidths Nothing fits every column.
	''' </summary>
	Public Shared Sub SetColumnFormats(xlSheet As Excel.Worksheet, intColumn As Integer, dblWidths() As Double, strAlignments As String)
		Dim astrAlignments As String() = strAlignments.Select(Function(c) c.ToString).ToArray
		SetColumnFormats(xlSheet, intColumn, If(dblWidths, Enumerable.Repeat(-1.0, astrAlignments.Length).ToArray), astrAlignments)
	End Sub

	''' <summary>
	''' Orientation, quarter-inch side margins, the first row repeated on every page and one page wide.
	''' </summary>
	Public Shared Sub SetPageSetup(xlSheet As Excel.Worksheet, orientation As Excel.XlPageOrientation)
		With xlSheet.PageSetup
			.Orientation = orientation
			.LeftMargin = xlSheet.Application.InchesToPoints(0.25)
			.RightMargin = xlSheet.Application.InchesToPoints(0.25)
			.PrintTitleRows = "$1:$1"
			.Zoom = False
			.FitToPagesWide = 1
			.FitToPagesTall = 100
		End With
	End Sub

End Class
End Namespace
