' Wraps Excel interop to start an instance, create or open workbooks, build workbooks from
' DataTables, and shut Excel down. Most functions return Nothing on failure and write a message to
' the ByRef strError, so callers should test the returned object. The DataTable builders get a new
' Excel through NewWorkbook and fill its sheets. They bold the heading row and fit the columns
' through ManualReports and Range, then save through Workbook.SaveAs. A new Excel.Application
' starts hidden, so these instances stay invisible until boolMakeVisible, BringToFront or the
' caller shows them. GetWorksheetList quits the Excel it starts; the builders leave theirs running
' for the caller.
Imports Microsoft.Office.Interop
Imports Aldenor.IO

Namespace Aldenor.Office.SwExcel
''' <summary>
''' Starting, opening into and shutting down Excel through its interop objects. Functions that take
''' ByRef strError set it only on failure.
''' </summary>
Public Class Application

	Shared Function StartApplication(ByRef strError As String) As Excel.Application
		Try
			' Creating the Application object launches a new Excel process through COM; when Excel
			' cannot be started, the exception becomes the strError message.
			Return New Excel.Application
		Catch ex As Exception
			strError = "Unable to start Excel: " & ex.Message
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' A new workbook in xlApp (a new Excel when Nothing); returns its active sheet.
	''' </summary>
	Shared Function NewWorkbook(ByRef strError As String, Optional xlApp As Excel.Application = Nothing) As Excel.Worksheet
		' With no xlApp passed, a new Excel is started, and the caller then owns it through the
		' returned sheet's Application.
		If xlApp Is Nothing Then xlApp = StartApplication(strError)
		If xlApp Is Nothing Then Return Nothing
		Try
			Dim xlBook As Excel.Workbook = xlApp.Workbooks.Add()
			' Workbooks.Add gives Excel's default blank sheets; only the active one is returned,
			' and OpenWorkbookFromDataTables later deletes the blank ones.
			Return CType(xlBook.ActiveSheet, Excel.Worksheet)
		Catch ex As Exception
			strError = "Unable to create workbook: " & ex.Message
			Return Nothing
		End Try
	End Function

	Shared Function OpenWorkbook(strFileName As String, boolReadOnly As Boolean, ByRef strError As String) As Excel.Workbook
		' This overload always starts a new Excel, which the caller must shut down or the process
		' keeps running.
		Dim xlApp As Excel.Application = StartApplication(strError)
		If xlApp Is Nothing Then Return Nothing
		Return OpenWorkbook(xlApp, strFileName, boolReadOnly, strError)
	End Function

	Shared Function OpenWorkbook(xlApp As Excel.Application, strFileName As String, boolReadOnly As Boolean, ByRef strError As String) As Excel.Workbook
		Try
			Return xlApp.Workbooks.Open(strFileName, ReadOnly:=boolReadOnly)
		Catch ex As Exception
			strError = "Unable to open workbook '" & strFileName & "': " & ex.Message
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Writes strCsv to strTempFileName and opens it as a workbook.
	''' </summary>
	Shared Function OpenCsvFromString(strCsv As String, strTempFileName As String, ByRef strError As String, Optional xlApp As Excel.Application = Nothing) As Excel.Workbook
		' The file is written before any Excel is started, so a write failure starts no instance.
		' The file stays on disk after opening; OpenWorkbookFromDataTables deletes it once the
		' sheet is copied.
		Dim strWriteError As String = SwFile.FileWriteAll(strTempFileName, strCsv)
		If strWriteError <> String.Empty Then
			strError = strWriteError
			Return Nothing
		End If
		If xlApp Is Nothing Then xlApp = StartApplication(strError)
		If xlApp Is Nothing Then Return Nothing
		Return OpenWorkbook(xlApp, strTempFileName, False, strError)
	End Function

	''' <summary>
	''' The table as a sheet (bold headings, fitted columns), saved as strSaveAsFileName (.xls becomes .xlsx)
	''' and shown when boolMakeVisible. boolFormatAllTextColumnsAsFormulas writes text columns as
	''' formulas (="text") so Excel keeps them as text.
	''' </summary>
	Shared Function OpenWorkbookFromDataTable(dt As DataTable, strSaveAsFileName As String, strWorksheetTabName As String, boolMakeVisible As Boolean, ByRef strError As String, Optional boolFormatAllTextColumnsAsFormulas As Boolean = False) As Excel.Workbook
		Dim xlSheet As Excel.Worksheet = NewWorkbook(strError, Nothing)
		If xlSheet Is Nothing Then Return Nothing
		Try
			' Row 1 holds the column names and data starts at row 2. DataTable row r, column index
			' c lands in sheet row r + 2, column c + 1, e.g. row 0, index 0 goes to cell (2, 1).
			For intColumn As Integer = 1 To dt.Columns.Count
				Cell.SetCellValue(xlSheet, 1, intColumn, dt.Columns(intColumn - 1).ColumnName)
			Next
			For intRow As Integer = 0 To dt.Rows.Count - 1
				For intColumn As Integer = 1 To dt.Columns.Count
					Dim objValue As Object = dt.Rows(intRow)(intColumn - 1)
					' DBNull values leave the cell blank.
					If IsDBNull(objValue) Then Continue For
					If TypeOf objValue Is String AndAlso boolFormatAllTextColumnsAsFormulas Then
						' Quotes in the text are doubled inside the formula's string literal. E.g.
						' the text 007 becomes ="007", which Excel shows as 007 instead of the
						' number 7.
						Cell.SetCellFormula(xlSheet, intRow + 2, intColumn, "=""" & CStr(objValue).Replace("""", """""") & """")
					Else
						Cell.GetCellAsRange(xlSheet, intRow + 2, intColumn).Value = objValue
					End If
				Next
			Next
			ManualReports.CsvBoldHeadingRow(xlSheet, 1, True)
			' Columns are fitted with 150 as the width cap here, against the default of 1500 in
			' OpenWorkbookFromDataTables.
			Range.AutoFitColumns(xlSheet, 1, dt.Columns.Count, 150)
			If strWorksheetTabName <> String.Empty Then Worksheet.SetWorksheetName(xlSheet, strWorksheetTabName)
			Dim xlBook As Excel.Workbook = Worksheet.GetWorksheetParent(xlSheet)
			If strSaveAsFileName <> String.Empty Then
				' The saved name can differ from strSaveAsFileName: report.xls is saved as
				' report.xlsx (or .xlsm with macros) from Excel version 12 on.
				strError = Workbook.SaveAs(xlBook, Workbook.UpgradeFileNameToXlsxIfPossible(xlBook, strSaveAsFileName))
				If strError <> String.Empty Then Return Nothing
			End If
			If boolMakeVisible Then xlBook.Application.Visible = True
			Return xlBook
		Catch ex As Exception
			strError = "Unable to create workbook: " & ex.Message
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' One sheet per table, named from listWorksheetTabNames; saved as strSaveAsFileName when given.
	''' strTempFileName names the temporary CSV files.
	''' </summary>
	Shared Function OpenWorkbookFromDataTables(listDt As List(Of DataTable), strTempFileName As String, strSaveAsFileName As String, listWorksheetTabNames As List(Of String), boolMakeVisible As Boolean, ByRef strError As String, Optional intMaxAutoFitWidth As Integer = 1500) As Excel.Workbook
		' An empty list returns Nothing without setting strError, unlike the other failure paths.
		If listDt.Count = 0 Then Return Nothing
		Dim xlSheet As Excel.Worksheet = NewWorkbook(strError, Nothing)
		If xlSheet Is Nothing Then Return Nothing
		Dim xlBook As Excel.Workbook = Worksheet.GetWorksheetParent(xlSheet)
		' Every table reuses this one CSV path. Each CSV book is closed and the file deleted
		' before the next table writes it again.
		Dim strTempCsvFileName As String = Types.SwString.StrEnsureSuffix(strTempFileName, ".csv")
		Try
			For intTable As Integer = 0 To listDt.Count - 1
				' Excel parses the CSV text itself. The CSV book opens in the same Excel as
				' xlBook, so its sheet can be copied across.
				Dim xlCsvBook As Excel.Workbook = OpenCsvFromString(Data.SwDataTable.ToCsvString(listDt(intTable)), strTempCsvFileName, strError, xlBook.Application)
				If xlCsvBook Is Nothing Then Return Nothing
				Dim xlCsvSheet As Excel.Worksheet = Workbook.GetFirstWorksheet(xlCsvBook)
				' Each copy goes after the current last sheet, so the next lines find the new
				' sheet as the last one.
				xlCsvSheet.Copy(After:=Workbook.GetLastWorksheet(xlBook))
				xlCsvBook.Close(SaveChanges:=False)
				SwFile.FileDelete(strTempCsvFileName)
				Dim xlNewSheet As Excel.Worksheet = Workbook.GetLastWorksheet(xlBook)
				' A missing or empty tab name for this table keeps the copied sheet's own name.
				If intTable < listWorksheetTabNames.Count AndAlso listWorksheetTabNames(intTable) <> String.Empty Then Worksheet.SetWorksheetName(xlNewSheet, listWorksheetTabNames(intTable))
				ManualReports.CsvBoldHeadingRow(xlNewSheet, 1, True)
				Range.AutoFitColumns(xlNewSheet, 1, listDt(intTable).Columns.Count, intMaxAutoFitWidth)
			Next
			' The blank default sheets are removed only after the copies are in, so the book
			' always keeps at least one sheet.
			Workbook.DeleteDefaultWorksheets(xlBook)
			If strSaveAsFileName <> String.Empty Then
				strError = Workbook.SaveAs(xlBook, strSaveAsFileName)
				If strError <> String.Empty Then Return Nothing
			End If
			If boolMakeVisible Then xlBook.Application.Visible = True
			Return xlBook
		Catch ex As Exception
			strError = "Unable to create workbook: " & ex.Message
			Return Nothing
		End Try
	End Function

	Shared Function GetActiveWorksheet(xlApp As Excel.Application) As Excel.Worksheet
		Try
			Return CType(xlApp.ActiveSheet, Excel.Worksheet)
		Catch ex As Exception
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' The sheet names of a workbook file, or Nothing with strError set.
	''' </summary>
	Shared Function GetWorksheetList(strFileName As String, ByRef strError As String) As List(Of String)
		' The book opens read-only in its own new Excel; that book is closed and that Excel quit
		' before the names are returned.
		Dim xlBook As Excel.Workbook = OpenWorkbook(strFileName, True, strError)
		If xlBook Is Nothing Then Return Nothing
		Dim xlApp As Excel.Application = xlBook.Application
		Dim list As List(Of String) = Workbook.GetWorksheetList(xlBook)
		Workbook.CloseWorkbook(xlBook)
		ShutdownApplication(xlApp)
		Return list
	End Function

	Shared Sub SetDisplayAlerts(xlApp As Excel.Application, boolDisplayAlerts As Boolean)
		Try
			xlApp.DisplayAlerts = boolDisplayAlerts
		Catch ex As Exception
		End Try
	End Sub

	Shared Sub BringToFront(xlApp As Excel.Application)
		Try
			xlApp.Visible = True
			' The window is made visible first, then raised by its handle; any failure is ignored.
			Aldenor.Windows.SwWin32.Window.BringToFront(xlApp.Hwnd)
		Catch ex As Exception
		End Try
	End Sub

	Shared Sub Shutdown(xlApp As Excel.Application)
		ShutdownApplication(xlApp)
	End Sub

	''' <summary>
	''' Quits Excel without prompts and releases the COM object.
	''' </summary>
	Shared Sub ShutdownApplication(xlApp As Excel.Application)
		If xlApp Is Nothing Then Exit Sub
		Try
			' With alerts off, Quit does not stop on a save prompt for unsaved books; releasing
			' the COM object lets the process end.
			xlApp.DisplayAlerts = False
			xlApp.Quit()
			SwOffice.ReleaseComObjects(xlApp)
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Ends Excel processes left running without a window (automation instances that were not shut down).
	''' </summary>
	Shared Sub KillAllDeadInstances()
		' This matches every process named EXCEL, also ones this program did not start; those
		' without a main window are killed.
		For Each proc As Process In Process.GetProcessesByName("EXCEL")
			Try
				If proc.MainWindowHandle = IntPtr.Zero Then proc.Kill()
			Catch ex As Exception
			End Try
		Next
	End Sub

	''' <summary>
	''' The installed Excel's major version (e.g. 16) from the registered Excel.Application\CurVer, 0 if none.
	''' </summary>
	Shared Function DetermineInstalledVersion() As Integer
		Try
			' The CurVer default value is a ProgID ending in the version, e.g.
			' "Excel.Application.16" gives 16 from the text after the last dot. A missing key or
			' unparsable text gives 0.
			Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("Excel.Application\CurVer")
				If key Is Nothing Then Return 0
				Return Types.SwInteger.Parse(Types.SwString.StrRightAfterLastString(CStr(key.GetValue("")), ".", ""), 0, "")
			End Using
		Catch ex As Exception
			Return 0
		End Try
	End Function

End Class
End Namespace
