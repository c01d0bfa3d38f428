' Static helpers turn 1-based row and column numbers into Excel Range objects for blocks, whole
' rows and whole columns, then format or group them. Row spans are addressed with "start:end" text
' and column spans with letters from Cell.GetColumnName, while single columns use their number.
' Column fitting can start from a heading name, which is resolved to a column number first and
' skipped if not found, and can cap the fitted width. GetRangeExtents works backwards, splitting a
' range's R1C1 address through Cell.ParseR1C1 into its bounding rows and columns.
Imports Microsoft.Office.Interop

Namespace Aldenor.Office.SwExcel
Public Class Range

	Shared Function GetRange(xlsSource As Excel.Worksheet, intRowStart As Integer, intColumnStart As Integer, intRowEnd As Integer, intColumnEnd As Integer) As Excel.Range

		Return xlsSource.Range(xlsSource.Cells(intRowStart, intColumnStart), xlsSource.Cells(intRowEnd, intColumnEnd))

	End Function

	Shared Function GetRange(xlsSource As Excel.Worksheet, rect As Global.System.Drawing.Rectangle) As Excel.Range

		' Rectangle.Bottom is Top + Height and Right is Left + Width, so New Rectangle(2, 1, 3, 4)
		' covers rows 1 to 5 and columns 2 to 5.
		Return xlsSource.Range(xlsSource.Cells(rect.Top, rect.Left), xlsSource.Cells(rect.Bottom, rect.Right))

	End Function

	Shared Function GetRow(xlsSource As Excel.Worksheet, intRow As Integer) As Excel.Range
		Return GetRangeOfRows(xlsSource, intRow, intRow)
	End Function

	Shared Function GetRangeOfRows(xlsSource As Excel.Worksheet, intRowStart As Integer, intRowEnd As Integer) As Excel.Range
		' Rows takes address text, so rows 3 to 7 become "3:7" and a single row 5 becomes "5:5".
		Return xlsSource.Rows(intRowStart.ToString & ":" & intRowEnd.ToString)
	End Function

	Shared Function GetColumn(xlsSource As Excel.Worksheet, intColumn As Integer) As Excel.Range
		Return xlsSource.Columns(intColumn)
	End Function

	Shared Function GetRangeOfColumns(xlsSource As Excel.Worksheet, intColumnStart As Integer, intColumnEnd As Integer) As Excel.Range
		' Column spans need letter text, so columns 2 to 28 become "B:AB".
		Return CType(xlsSource.Columns(Cell.GetColumnName(intColumnStart) & ":" & Cell.GetColumnName(intColumnEnd)), Excel.Range)
	End Function

	Shared Sub FillDown(xlsSource As Excel.Worksheet, intRowTop As Integer, intRowBottom As Integer, strColumn As String)

		' strColumn is a column letter; "D" with rows 2 and 10 fills "D2:D10" from the contents of
		' D2.
		xlsSource.Range(strColumn & intRowTop.ToString() & ":" & strColumn & intRowBottom.ToString()).FillDown()

	End Sub

	Shared Sub AutoFitColumn(xlsSource As Excel.Worksheet, strColumnName As String, Optional dblMaxWidth As Double = -1, Optional boolDontUnhide As Boolean = False)

		Dim intColumn As Integer = ManualReports.FindColumnByColumnHeading(xlsSource, strColumnName, 100, 1)
		' A result of 0 means no matching heading, and nothing is resized.
		If intColumn = 0 Then Exit Sub

		AutoFitColumn(xlsSource, intColumn, dblMaxWidth, boolDontUnhide)

	End Sub

	Shared Sub AutoFitColumn(xlsSource As Excel.Worksheet, intColumn As Integer, Optional dblMaxWidth As Double = -1, Optional boolDontUnhide As Boolean = False)

		Dim rng As Excel.Range = GetColumn(xlsSource, intColumn)
		' With boolDontUnhide set, a zero-width column is left untouched; otherwise AutoFit
		' resizes it to its content.
		If boolDontUnhide AndAlso rng.ColumnWidth = 0 Then Exit Sub

		rng.AutoFit()
		' The cap applies only when dblMaxWidth is positive; with a cap of 15, a fitted width of
		' 22.3 rounds to 22, exceeds 15 and is set to 15.
		If dblMaxWidth > 0 AndAlso CInt(GetColumn(xlsSource, intColumn).ColumnWidth) > dblMaxWidth Then rng.ColumnWidth = dblMaxWidth

	End Sub

	Shared Sub AutoFitColumns(xlsSource As Excel.Worksheet, intColumnStart As Integer, intColumnEnd As Integer, Optional dblMaxWidth As Double = -1, Optional boolDontUnhide As Boolean = False)

		For intColumn As Integer = intColumnStart To intColumnEnd
			AutoFitColumn(xlsSource, intColumn, dblMaxWidth, boolDontUnhide)
		Next

	End Sub

	Shared Sub AutoFitColumns(xlsSource As Excel.Worksheet, listColumnNames As IEnumerable(Of String), Optional intMaxWidth As Integer = -1, Optional boolDontUnhide As Boolean = False)

		For Each strColumnName As String In listColumnNames
			' The Integer cap widens to the Double parameter, and names with no matching heading
			' are skipped.
			AutoFitColumn(xlsSource, strColumnName, intMaxWidth, boolDontUnhide)
		Next

	End Sub

	Shared Sub CenterColumn(xlsSource As Excel.Worksheet, intColumn As Integer)

		GetColumn(xlsSource, intColumn).HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

	End Sub
	Shared Sub CenterColumns(xlsSource As Excel.Worksheet, intColumns As Integer())

		For Each intColumn As Integer In intColumns
			CenterColumn(xlsSource, intColumn)
		Next

	End Sub

	Shared Sub CenterColumns(xlsSource As Excel.Worksheet, intColumnStart As Integer, intColumnEnd As Integer)

		For z As Integer = intColumnStart To intColumnEnd

			CenterColumn(xlsSource, z)

		Next

	End Sub

	Shared Function GroupRows(xlSheet As Excel.Worksheet, intRowStart As Integer, intRowEnd As Integer) As String

		Try
			GetRangeOfRows(xlSheet, intRowStart, intRowEnd).Group()
		Catch ex As Exception
			' Returns the exception text instead of throwing, so callers detect failure by a
			' non-empty result.
			Return ex.Message
		End Try

		Return String.Empty

	End Function


	Shared Sub GetRangeExtents(rng As Excel.Range, ByRef intColLeft As Integer, ByRef intColRight As Integer, ByRef intRowTop As Integer, ByRef intRowBottom As Integer)

		' The address comes back as "R2C3" for one cell or "R2C3:R5C7" for a block; the colon
		' decides which form is parsed.
		Dim strR1C1Range As String = rng.AddressLocal(ReferenceStyle:=Excel.XlReferenceStyle.xlR1C1)

		Dim intP As Integer = InStr(strR1C1Range, ":")
		If intP = 0 Then
			Cell.ParseR1C1(strR1C1Range, intRowTop, intColLeft)
			intColRight = intColLeft
			' A single cell is its own bounding box, so both corners get the same row and column.
			intRowBottom = intRowTop
		Else
			Dim strLeft As String = Left(strR1C1Range, intP - 1)
			Cell.ParseR1C1(strLeft, intRowTop, intColLeft)

			strLeft = Mid(strR1C1Range, intP + 1)
			Cell.ParseR1C1(strLeft, intRowBottom, intColRight)
		End If

	End Sub

End Class
End Namespace
