' Builds a SUM formula over one column's rows, e.g. column 2, rows 1 to 10 gives "=SUM(B1:B10)".
Namespace Aldenor.Office.SwExcel
Public Class Formula

	Shared Function SumColumn(intColumnNumber As Integer, intRowStart As Integer, intRowEnd As Integer) As String
		Return "=SUM(" & Cell.GetR1C1(intRowStart, intColumnNumber) & ":" & Cell.GetR1C1(intRowEnd, intColumnNumber) & ")"
	End Function

End Class
End Namespace
