' Static helpers over an interop Workbook: reaching sheets by 1-based index or by name, deleting
' sheets, closing and saving. GetWorksheetByIndex catches interop errors and returns Nothing; the
' first, last, by-name and list lookups all go through it. DeleteWorksheet and SaveAs turn off
' DisplayAlerts and afterwards restore the value they found.
Imports Microsoft.Office.Interop
Imports Aldenor.IO

Namespace Aldenor.Office.SwExcel
Public Class Workbook

	Shared Function GetApplication(xlBook As Excel.Workbook) As Excel.Application
		Return xlBook.Application
	End Function

	Shared Function GetActiveWorksheet(xlBook As Excel.Workbook) As Excel.Worksheet
		Try
			Return CType(xlBook.ActiveSheet, Excel.Worksheet)
		Catch ex As Exception
			Return Nothing
		End Try
	End Function

	Shared Function GetFirstWorksheet(xlBook As Excel.Workbook) As Excel.Worksheet
		Return GetWorksheetByIndex(xlBook, 1)
	End Function

	Shared Function GetLastWorksheet(xlBook As Excel.Workbook) As Excel.Worksheet
		' The collection is 1-based, so Count is the index of the last sheet.
		Return GetWorksheetByIndex(xlBook, xlBook.Worksheets.Count)
	End Function

	''' <summary>
	''' The 1-based sheet, or Nothing when there is none.
	''' </summary>
	Shared Function GetWorksheetByIndex(xlBook As Excel.Workbook, intIndex As Integer) As Excel.Worksheet
		Try
			Return CType(xlBook.Worksheets(intIndex), Excel.Worksheet)
		Catch ex As Exception
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' The sheet of that name (ignoring case), or Nothing.
	''' </summary>
	Shared Function GetWorksheetByName(xlBook As Excel.Workbook, strWorksheetName As String) As Excel.Worksheet
		For intIndex As Integer = 1 To xlBook.Worksheets.Count
			Dim xlSheet As Excel.Worksheet = GetWorksheetByIndex(xlBook, intIndex)
			' Both names are lowercased, and the first match in tab order wins.
			If xlSheet.Name.ToLower = strWorksheetName.ToLower Then Return xlSheet
		Next
		Return Nothing
	End Function

	Shared Function GetWorksheetList(xlBook As Excel.Workbook) As List(Of String)
		Dim list As New List(Of String)
		For intIndex As Integer = 1 To xlBook.Worksheets.Count
			list.Add(GetWorksheetByIndex(xlBook, intIndex).Name)
		Next
		Return list
	End Function

	Shared Sub RenameWorksheet(xlBook As Excel.Workbook, strOldName As String, strNewName As String)
		Dim xlSheet As Excel.Worksheet = GetWorksheetByName(xlBook, strOldName)
		If xlSheet IsNot Nothing Then xlSheet.Name = strNewName
	End Sub

	Shared Sub DeleteWorksheet(xlBook As Excel.Workbook, intIndex As Integer)
		Dim boolAlerts As Boolean = xlBook.Application.DisplayAlerts
		' With alerts off, Excel shows no delete confirmation. A failed Delete is caught, so the
		' old setting is still restored.
		xlBook.Application.DisplayAlerts = False
		Try
			GetWorksheetByIndex(xlBook, intIndex).Delete()
		Catch ex As Exception
		End Try
		xlBook.Application.DisplayAlerts = boolAlerts
	End Sub

	''' <summary>
	''' Deletes the empty sheets Excel named SheetN itself, keeping at least one sheet.
	''' </summary>
	Shared Sub DeleteDefaultWorksheets(xlBook As Excel.Workbook)
		If xlBook Is Nothing Then Exit Sub
		' Going from the last index down keeps the lower indexes valid after a delete; the Count
		' check stops before the last sheet.
		For intIndex As Integer = xlBook.Worksheets.Count To 1 Step -1
			If xlBook.Worksheets.Count = 1 Then Exit For
			Dim xlSheet As Excel.Worksheet = GetWorksheetByIndex(xlBook, intIndex)
			' Mid from position 6 takes the text after "Sheet", e.g. Sheet3 gives 3. Only such
			' sheets with no filled cell (CountA of UsedRange is 0) are deleted, so a Sheet2
			' holding data is kept.
			If xlSheet.Name.StartsWith("Sheet") AndAlso IsNumeric(Mid(xlSheet.Name, 6)) AndAlso xlBook.Application.WorksheetFunction.CountA(xlSheet.UsedRange) = 0 Then
				DeleteWorksheet(xlBook, intIndex)
			End If
		Next
	End Sub

	Shared Sub CloseWorkbook(xlBook As Excel.Workbook, Optional boolSaveChanges As Boolean = False)
		Try
			xlBook.Close(SaveChanges:=boolSaveChanges)
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' A .xls name becomes .xlsx (.xlsm when the workbook holds macros), for Excel 2007 and later.
	''' </summary>
	Shared Function UpgradeFileNameToXlsxIfPossible(xlBook As Excel.Workbook, strSaveAsFileName As String) As String
		If Not strSaveAsFileName.ToLower.EndsWith(".xls") Then Return strSaveAsFileName
		' Version is text such as "16.0". Below 12, or when it cannot be parsed (0), the name is
		' kept as .xls.
		If Types.SwDouble.Parse(xlBook.Application.Version, 0, False) < 12 Then Return strSaveAsFileName
		' Adding one letter turns .xls into .xlsm for a book with a VBA project, or .xlsx
		' otherwise.
		If xlBook.HasVBProject Then Return strSaveAsFileName & "m"
		Return strSaveAsFileName & "x"
	End Function

	''' <summary>
	''' Saves without prompts; returns "" or the error. intFileFormat -1 lets Excel pick the format from the name.
	''' </summary>
	Shared Function SaveAs(xlBook As Excel.Workbook, strFilePath As String, Optional boolOverwrite As Boolean = True, Optional intFileFormat As Excel.XlFileFormat = CType(-1, Excel.XlFileFormat)) As String
		Dim boolAlerts As Boolean = xlBook.Application.DisplayAlerts
		Try
			' An existing file is deleted first, so SaveAs never asks about overwriting; with
			' boolOverwrite False the function returns a message instead.
			If SwFile.FileExists(strFilePath) Then
				If Not boolOverwrite Then Return "File '" & strFilePath & "' already exists."
				Dim strError As String = String.Empty
				If Not SwFile.FileDelete(strFilePath, False, strError) Then Return strError
			End If
			xlBook.Application.DisplayAlerts = False
			' -1 is not a real format and means the argument is left out, so Excel takes the
			' format from the extension.
			If intFileFormat = CType(-1, Excel.XlFileFormat) Then
				xlBook.SaveAs(strFilePath)
			Else
				xlBook.SaveAs(strFilePath, intFileFormat)
			End If
			Return String.Empty
		Catch ex As Exception
			Return "Unable to save workbook '" & strFilePath & "': " & ex.Message
		Finally
			' Runs on every path, so the caller's alert setting is back after both the early
			' returns and a failed save.
			xlBook.Application.DisplayAlerts = boolAlerts
		End Try
	End Function

End Class
End Namespace
