' Static helpers read and write single worksheet cells addressed by 1-based row and column
' numbers, and convert between column numbers, column letters and R1C1 address text. Typed getters
' read Range.Value through GetCellAsRange, and most of them return a fixed fallback such as 0,
' False or SwDate.EmptyDate when conversion throws. Every SetCellValue overload writes through
' SetCellValueWithRetry, which retries the write and then asks the user whether to retry, ignore
' or abort. The copy helpers go through the clipboard with Copy followed by PasteSpecial.
Imports Microsoft.Office.Interop

Namespace Aldenor.Office.SwExcel
Public Class Cell

	' Convert a cell reference of the form "R12C14" to integers for row and column
	Shared Sub ParseR1C1(strCellRef As String, ByRef intRow As Integer, ByRef intCol As Integer)

		' InStr is 1-based and finds the first "C"; for "R12C14" it is 4, so the row is the two
		' characters after the leading R and the column is everything after position 4.
		Dim iC As Integer = InStr(strCellRef, "C")

		' A column-only reference such as "C5" has C at position 1 and yields row 0.
		If iC = 1 Then
			intRow = 0
		Else
			intRow = CInt(Mid(strCellRef, 2, iC - 2))
		End If

		intCol = CInt(Mid(strCellRef, iC + 1))

	End Sub

	' Convert an integer column to its name:  27 -> AA
	Shared Function GetColumnName(intColumnNumber As Integer) As String

		Dim intColumnFirst As Integer
		Dim intColumnSecond As Integer

		' Columns 1 to 26 map straight to A to Z by offsetting the character code from 64.
		If intColumnNumber <= 26 Then
			Return Chr(64 + intColumnNumber)
		Else
			' Past Z the number is rebased so 27 becomes 0, giving two letters: 27 -> AA, 52 ->
			' AZ, 53 -> BA; this branch always returns exactly two letters.
			intColumnNumber -= 27
			intColumnFirst = intColumnNumber \ 26
			intColumnSecond = intColumnNumber Mod 26
			Return Chr(65 + intColumnFirst) & Chr(65 + intColumnSecond)
		End If

	End Function

	''' <summary>
	''' Returns the column letters followed by the row number, so row 5, column 27 gives "AA5";
	''' Formula.SumColumn builds its range text from this.
	''' </summary>
	Shared Function GetR1C1(intRowNumber As Integer, intColumnNumber As Integer) As String

		Return (GetColumnName(intColumnNumber) & intRowNumber.ToString)

	End Function

	Shared Function GetCellAsRange(xlsSheet As Excel.Worksheet, intRow As Integer, intColumn As Integer) As Excel.Range

		' Cells takes row then column; the cast gives the typed Range that every getter reads
		' from.
		Return CType(xlsSheet.Cells(intRow, intColumn), Excel.Range)

	End Function

	Shared Function GetCellStringValue(xlsSheet As Excel.Worksheet, intRow As Integer, intColumn As Integer) As String

		Dim rngCell As Excel.Range = GetCellAsRange(xlsSheet, intRow, intColumn)

		' An empty cell's Nothing value stays Nothing through CStr and is mapped to String.Empty,
		' so callers never receive Nothing.
		Dim strReturnValue As String = CStr(rngCell.Value)

		If strReturnValue Is Nothing Then
			Return String.Empty
		End If

		Return strReturnValue

	End Function

	Shared Function GetCellIntegerValue(xlsSheet As Excel.Worksheet, intRow As Integer, intColumn As Integer) As Integer


		Try
			Dim rngCell As Excel.Range = GetCellAsRange(xlsSheet, intRow, intColumn)
			' Relies on late-bound conversion of Value to Integer; any failure, such as
			' non-numeric text, is swallowed and returns 0.
			Return rngCell.Value
		Catch ex As Exception
			Return 0
		End Try

	End Function

	Shared Function GetCellDoubleValue(xlsSheet As Excel.Worksheet, intRow As Integer, intColumn As Integer) As Double

		Try
			Dim rngCell As Excel.Range = GetCellAsRange(xlsSheet, intRow, intColumn)

			Dim objCell = rngCell.Value
			If objCell Is Nothing Then Return 0

			' Text is returned as 0 without parsing, so a cell holding the text "12" gives 0, not
			' 12.
			If objCell.GetType Is GetType(String) Then Return 0

			' Any other value is converted to Double by late binding, and a conversion that throws
			' falls to the catch.
			Return objCell

		Catch ex As Exception
			Return 0
		End Try

	End Function

	Shared Function GetCellBooleanValue(xlsSheet As Excel.Worksheet, intRow As Integer, intColumn As Integer) As Boolean

		Try
			Dim rngCell As Excel.Range = GetCellAsRange(xlsSheet, intRow, intColumn)
			' A value that can't convert to Boolean, such as arbitrary text, throws and returns
			' False.
			Return rngCell.Value
		Catch ex As Exception
			Return False
		End Try

	End Function

	Shared Function GetCellDateValue(xlsSheet As Excel.Worksheet, intRow As Integer, intColumn As Integer) As Date

		Try
			Dim rngCell As Excel.Range = GetCellAsRange(xlsSheet, intRow, intColumn)
			Dim value = rngCell.Value
			' Only a conversion that throws reaches the SwDate.EmptyDate fallback.
			Return value
		Catch ex As Exception
			Return Types.SwDate.EmptyDate
		End Try

	End Function

	Shared Function GetCellFormula(xlsSheet As Excel.Worksheet, intRow As Integer, intColumn As Integer) As String

		' For a cell without a formula, Formula returns its constant as text.
		Return GetCellAsRange(xlsSheet, intRow, intColumn).Formula

	End Function

	' Generic "set a cell value" routine.  Embedded within is logic to retry on a failure to
	' allow for the user working directly in Excel or other external processes grabbing the app
	' and displaying a dialog.
	Private Shared Sub SetCellValueWithRetry(xlsSheet As Excel.Worksheet, intRow As Integer, intColumn As Integer, objValue As Object)
' Choosing Retry in the dialog jumps back here and starts a fresh run of 50 attempts.
again:
		' Fifty attempts with a 100 ms pause after each failure give Excel roughly five seconds
		' before the user is asked.
		For z As Integer = 1 To 50
			Try
				' Writing through FormulaR1C1 means a string starting with "=" is stored as a
				' formula read in R1C1 notation, while other values are stored as constants.
				CType(xlsSheet.Cells(intRow, intColumn), Excel.Range).FormulaR1C1 = objValue
			Catch ex As Exception
				Debug.WriteLine(Now() & vbTab & Now().Ticks.ToString & "SetCellValueWithRetry failed: " & ex.Message)

				Threading.Thread.Sleep(100)
				Continue For
			End Try
			' Reached only after a write succeeds.
			Exit Sub
		Next
		Select Case MessageBox.Show("Unable to set a cell value into the Excel Workbook. " & _
			" This could indicate that Excel was busy doing something else, or that" & _
			" you are interacting with it directly (opening a menu, etc.)" & vbCrLf & vbCrLf & _
					  "You can " & vbCrLf & _
					  "    (a) Retry this action after ensuring that Excel is not busy" & vbCrLf & _
					  "    (b) Ignore this error" & vbCrLf & _
					  "    (c) Abort this action, which may abort the program that is running and possibly lose data" & vbCrLf & vbCrLf & _
					  "If you choose Ignore, you'll want to check Excel to see if the output is incorrect." & _
					  "  If so, retry the initial action.  You may also get repeated instances of this" & _
					  " dialog if the program was filling in multiple values.", "Excel Is Busy", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Exclamation)
			' Abort throws after the notice, leaving the cell unset and ending the caller's
			' action.
			Case DialogResult.Abort
				MessageBox.Show("Excel is busy and the User has selected Abort")
				Throw New OperationCanceledException("Excel is busy and the User has selected Abort")

			Case DialogResult.Retry
				GoTo again

			' Ignore returns without setting the cell and without raising an error.
			Case Else
				Exit Sub

		End Select

	End Sub

	Shared Sub SetCellValue(xlsSheet As Excel.Worksheet, intRow As Integer, intColumn As Integer, dtValue As Date)

		SetCellValueWithRetry(xlsSheet, intRow, intColumn, dtValue)

	End Sub

	Shared Sub SetCellValue(xlsSheet As Excel.Worksheet, intRow As Integer, intColumn As Integer, strValue As String)

		SetCellValueWithRetry(xlsSheet, intRow, intColumn, strValue)

	End Sub

	Shared Sub SetCellValue(xlsSheet As Excel.Worksheet, intRow As Integer, intColumn As Integer, boolValue As Boolean)

		SetCellValueWithRetry(xlsSheet, intRow, intColumn, boolValue)

	End Sub

	Shared Sub SetCellValue(xlsSheet As Excel.Worksheet, intRow As Integer, intColumn As Integer, intValue As Integer, Optional boolIgnoreZeros As Boolean = False)

		' With boolIgnoreZeros set, a zero is not written and the cell keeps whatever it already
		' held.
		If boolIgnoreZeros And intValue = 0 Then Exit Sub

		SetCellValueWithRetry(xlsSheet, intRow, intColumn, intValue)

	End Sub

	Shared Sub SetCellValue(xlsSheet As Excel.Worksheet, intRow As Integer, intColumn As Integer, dblValue As Double, Optional boolIgnoreZeros As Boolean = False)

		If boolIgnoreZeros And dblValue = 0 Then Exit Sub

		SetCellValueWithRetry(xlsSheet, intRow, intColumn, dblValue)

	End Sub

	Shared Sub SetCellFormula(xlsSheet As Excel.Worksheet, intRow As Integer, intColumn As Integer, strValue As String)

		' Writes directly through Formula in A1 notation, bypassing the retry loop and the dialog.
		xlsSheet.Cells(intRow, intColumn).Formula = strValue

	End Sub

	Shared Sub SetCellRowValues(xlsSheet As Excel.Worksheet, intRow As Integer, intColumnStart As Integer, strValues As String())

		' Element k goes to column intColumnStart + k, so a start of 3 with two values fills
		' columns 3 and 4; an empty array writes nothing.
		For z As Integer = intColumnStart To intColumnStart + strValues.Length - 1
			SetCellValue(xlsSheet, intRow, z, strValues(z - intColumnStart))
		Next

	End Sub

	Shared Sub CopyCellFormula(xlsSheet As Excel.Worksheet, intRowSource As Integer, intColumnSource As Integer, intRowDest As Integer, intColumnDest As Integer)

		' Replaces the clipboard contents; pasting formulas lets Excel adjust relative references
		' to the destination cell.
		CType(xlsSheet.Cells(intRowSource, intColumnSource), Excel.Range).Copy()
		xlsSheet.Cells(intRowDest, intColumnDest).PasteSpecial(Excel.XlPasteType.xlPasteFormulas, Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone)

	End Sub

	Shared Sub CopyCellValue(xlsSource As Excel.Worksheet, intRowSource As Integer, intColumnSource As Integer,
							 xlsDest As Excel.Worksheet, intRowDest As Integer, intColumnDest As Integer,
							 boolIgnoreBadValues As Boolean)

		If boolIgnoreBadValues Then
			Try
				' Only values readable as Double reach the check; a value that throws here is
				' swallowed and the cell is still copied.
				Dim dblVal As Double = CType(xlsSource.Cells(intRowSource, intColumnSource), Excel.Range).Value
				' A value within 10 of -2146826281 is skipped, leaving the destination unchanged.
				If Math.Abs(dblVal + 2146826281) < 10.0 Then Exit Sub
			Catch
			End Try
		End If

		CType(xlsSource.Cells(intRowSource, intColumnSource), Excel.Range).Copy()
		' A values-only paste writes formula results rather than formulas, and source and
		' destination may be different sheets.
		xlsDest.Cells(intRowDest, intColumnDest).PasteSpecial(Excel.XlPasteType.xlPasteValues, Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone)

	End Sub

End Class
End Namespace
