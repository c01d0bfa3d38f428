Imports Microsoft.Office.Interop

Namespace Aldenor.Office.SwExcel
Public Class Worksheet

	Shared Function GetWorksheetParent(xlSheet As Excel.Worksheet) As Excel.Workbook
		Return CType(xlSheet.Parent, Excel.Workbook)
	End Function

	''' <summary>
	''' Renames the sheet after replacing the characters Excel refuses and cutting it to 31 characters;
	''' returns the name given, or "" when Excel refused it.
	''' </summary>
	Shared Function SetWorksheetName(xlSheet As Excel.Worksheet, strName As String) As String
		strName = strName.Replace(":"c, "-"c).Replace("\"c, "-"c).Replace("/"c, "-"c).Replace("?"c, " "c).Replace("*"c, " "c).Replace("["c, "("c).Replace("]"c, ")"c)
		strName = Left$(strName, 31)
		If strName = "" Then strName = "Worksheet"
		Try
			xlSheet.Name = strName
		Catch ex As Exception
			Return String.Empty
		End Try
		Return strName
	End Function

	''' <summary>
	''' First and last used column and row (from UsedRange); the right edge is cut at intMaxColumns when it is above 0.
	''' </summary>
	Shared Sub GetUsedArea(xlSheet As Excel.Worksheet, ByRef intLeft As Integer, ByRef intRight As Integer, ByRef intTop As Integer, ByRef intBottom As Integer, Optional intMaxColumns As Integer = -1)
		Dim rng As Excel.Range = xlSheet.UsedRange
		intLeft = rng.Column
		intTop = rng.Row
		intRight = intLeft + rng.Columns.Count - 1
		intBottom = intTop + rng.Rows.Count - 1
		If intMaxColumns > 0 AndAlso intRight > intMaxColumns Then intRight = intMaxColumns
	End Sub

	''' <summary>
	''' The used area as a rectangle whose Right and Bottom are the last used column and row.
	''' </summary>
	Shared Function GetUsedArea(xlSheet As Excel.Worksheet, Optional intMaxColumns As Integer = -1) As Global.System.Drawing.Rectangle
		Dim intLeft, intRight, intTop, intBottom As Integer
		GetUsedArea(xlSheet, intLeft, intRight, intTop, intBottom, intMaxColumns)
		Return New Global.System.Drawing.Rectangle(intLeft, intTop, intRight - intLeft, intBottom - intTop)
	End Function

	''' <summary>
	''' What is selected in the sheet's Excel: a Range, or shapes.
	''' </summary>
	Shared Function GetSelection(xlSheet As Excel.Worksheet) As Object
		Return GetSelection(xlSheet.Application)
	End Function

	Shared Function GetSelection(xlApp As Excel.Application) As Object
		Return xlApp.Selection
	End Function

	''' <summary>
	''' A copy of the sheet in the same workbook, at the end or just before the original, renamed.
	''' </summary>
	Shared Function DuplicateWorksheet(xlSheet As Excel.Worksheet, strNewWorksheetName As String, Optional boolAddToEnd As Boolean = True) As Excel.Worksheet
		Dim xlBook As Excel.Workbook = GetWorksheetParent(xlSheet)
		Dim xlCopy As Excel.Worksheet
		If boolAddToEnd Then
			xlSheet.Copy(After:=Workbook.GetLastWorksheet(xlBook))
			xlCopy = Workbook.GetLastWorksheet(xlBook)
		Else
			xlSheet.Copy(Before:=xlSheet)
			xlCopy = Workbook.GetWorksheetByIndex(xlBook, xlSheet.Index - 1)
		End If
		SetWorksheetName(xlCopy, strNewWorksheetName)
		Return xlCopy
	End Function

	''' <summary>
	''' A copy of the sheet in a new workbook of the same Excel, renamed.
	''' </summary>
	Shared Function DuplicateWorksheetToNewWorkbook(xlSheet As Excel.Worksheet, strNewWorksheetName As String) As Excel.Worksheet
		Try
			xlSheet.Copy()
			Dim xlCopy As Excel.Worksheet = CType(xlSheet.Application.ActiveSheet, Excel.Worksheet)
			SetWorksheetName(xlCopy, strNewWorksheetName)
			Return xlCopy
		Catch ex As Exception
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Outline summary rows go above their detail rows.
	''' </summary>
	Shared Sub GroupSummaryAbove(xlSheet As Excel.Worksheet)
		xlSheet.Outline.SummaryRow = Excel.XlSummaryRow.xlSummaryAbove
	End Sub

End Class
End Namespace
