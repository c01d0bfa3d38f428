' Produces PDFs from Visio drawings, Excel workbooks, Word documents and existing PDFs, gathering
' pages in a PdfSharp output document before saving it. The SaveToPdf methods open a file,
' starting an Office application only when the caller passes none and shutting that one down at
' the end, then call the matching PrintToPdf method, close the file and save. Each PrintToPdf
' method writes a temporary PDF, either through the application's own PDF export or by printing
' PostScript to a temp file and converting it, then appends that file's pages and deletes the temp
' files. Errors come back through the ByRef strError string rather than exceptions, and callers
' check it after each step.
Imports Aldenor.DotNetWrapper
Imports Aldenor.IO
Imports Aldenor.Types

Namespace Aldenor.Office

	Public Class SwPdfGenerator

		''' <summary>
		''' Shared by all calls; when set, it takes precedence over the printer lookup in
		''' GetPostscriptPrinterName.
		''' </summary>
		Public Shared PostscriptPrinterName As String = String.Empty

		''' <summary>
		''' Sends each page, by its Visio Index, through the single-page overload into the same
		''' output document, and stops at the first page that sets strError; a document that is not
		''' open adds nothing and leaves strError as it was.
		''' </summary>
		Public Shared Sub VisioPrintToPdf(ByVal visDoc As Microsoft.Office.Interop.Visio.Document, ByVal pdfOutputDocument As PdfSharp.Pdf.PdfDocument, ByRef strError As String)
			If SwVisioDocument.DocumentIsOpen(visDoc) Then
				Dim vsdPage As Microsoft.Office.Interop.Visio.Page
				For Each vsdPage In visDoc.Pages
					VisioPrintToPdf(visDoc, vsdPage.Index, pdfOutputDocument, strError)
					If strError <> String.Empty Then Return
				Next
			End If
		End Sub

		Public Shared Sub ExcelPrintToPdf(ByVal xlBook As Microsoft.Office.Interop.Excel.Workbook, ByVal pdfOutputDocument As PdfSharp.Pdf.PdfDocument, ByRef strError As String)
			' Worksheet indexes 1 through Count cover the whole workbook.
			ExcelPrintToPdf(xlBook, 1, xlBook.Worksheets.Count, pdfOutputDocument, strError)
		End Sub

		Public Shared Sub WordPrintToPdf(ByVal wdDoc As Microsoft.Office.Interop.Word.Document, ByVal pdfOutputDocument As PdfSharp.Pdf.PdfDocument, ByRef strError As String)
			WordPrintToPdf(wdDoc, 1, Word.Document.PageCount(wdDoc), pdfOutputDocument, strError)
		End Sub

		Public Shared Sub PdfPrintToPdf(ByVal pdfInputDocument As PdfSharp.Pdf.PdfDocument, ByVal pdfOutputDocument As PdfSharp.Pdf.PdfDocument, ByRef strError As String)
			' The full range 1 to PageCount is passed as 1-based page numbers, which the range
			' overload turns into 0-based indexes.
			PdfPrintToPdf(pdfInputDocument, 1, pdfInputDocument.PageCount, pdfOutputDocument, strError)
		End Sub

		Public Shared Sub VisioSaveToPdf(ByVal strVsdFullPath As String, ByVal strPdfFullPath As String, ByRef strError As String)
			VisioSaveToPdf(Nothing, strVsdFullPath, strPdfFullPath, strError)
		End Sub

		Public Shared Sub VisioSaveToPdf(ByVal visApp As Microsoft.Office.Interop.Visio.Application, ByVal strVsdFullPath As String, ByVal strPdfFullPath As String, ByRef strError As String)
			' Records whether this call starts Visio itself, so a caller's application keeps
			' running while one opened here is shut down at Finished, even after an error.
			Dim boolCloseVisioWhenDone As Boolean = visApp Is Nothing
			Dim visDoc As Microsoft.Office.Interop.Visio.Document
			If visApp Is Nothing Then
				visDoc = SwVisioApplication.OpenDrawing(strVsdFullPath, False, strError) : If strError <> String.Empty Then GoTo Finished
				visApp = visDoc.Application
			Else
				visDoc = SwVisioApplication.OpenDrawing(strVsdFullPath, visApp, strError)
			End If
			Dim pdfOutputDocument As New PdfSharp.Pdf.PdfDocument
			VisioPrintToPdf(visDoc, pdfOutputDocument, strError)
			' The drawing is closed before the error check, so it is closed whether or not
			' printing worked.
			SwVisioDocument.Close(visDoc)
			' An output with no pages, e.g. when every page was skipped, is reported as an error
			' and nothing is saved.
			If strError <> String.Empty Then
				'Do nothing
			ElseIf pdfOutputDocument.PageCount = 0 Then
				strError = "There were no pages to save as PDF."
			Else
				Try
					pdfOutputDocument.Save(strPdfFullPath)
				Catch ex As Exception
					strError = ex.Message
				End Try
				' Waits until the saved file's size stops changing before returning.
				FinishSavingFile(strPdfFullPath)
			End If
Finished:
			If boolCloseVisioWhenDone Then
				SwVisioApplication.Shutdown(visApp)
			End If
		End Sub

		Public Shared Sub ExcelSaveToPdf(ByVal strXlFullPath As String, ByVal strPdfFullPath As String, ByRef strError As String)
			ExcelSaveToPdf(Nothing, strXlFullPath, strPdfFullPath, strError)
		End Sub

		Public Shared Sub ExcelSaveToPdf(ByVal xlApp As Microsoft.Office.Interop.Excel.Application, ByVal strXlFullPath As String, ByVal strPdfFullPath As String, ByRef strError As String)
			' Same ownership rule as the Visio overload: Excel is shut down at Finished only when
			' this call opened it.
			Dim boolCloseExcelWhenDone As Boolean = xlApp Is Nothing
			Dim xlBook As Microsoft.Office.Interop.Excel.Workbook
			If xlApp Is Nothing Then
				xlBook = SwExcel.Application.OpenWorkbook(strXlFullPath, False, strError) : If strError <> String.Empty Then GoTo Finished
				xlApp = xlBook.Application
			Else
				xlBook = SwExcel.Application.OpenWorkbook(xlApp, strXlFullPath, False, strError) : If strError <> String.Empty Then GoTo Finished
			End If
			Dim pdfOutputDocument As New PdfSharp.Pdf.PdfDocument
			ExcelPrintToPdf(xlBook, pdfOutputDocument, strError)
			SwExcel.Workbook.CloseWorkbook(xlBook)
			If strError <> String.Empty Then
				'Do nothing
			ElseIf pdfOutputDocument.PageCount = 0 Then
				strError = "There were no pages to save as PDF."
			Else
				Try
					pdfOutputDocument.Save(strPdfFullPath)
				Catch ex As Exception
					strError = ex.Message
				End Try
				FinishSavingFile(strPdfFullPath)
			End If
Finished:
			If boolCloseExcelWhenDone Then
				SwExcel.Application.Shutdown(xlApp)
			End If
		End Sub

		Public Shared Sub FlexcelSaveToPdf(ByVal strXlFullPath As String, ByVal strPdfFullPath As String, ByRef strError As String)
			' FlexCel reads the workbook itself, so no Excel instance is started; an error or a
			' Nothing workbook returns before any export.
			Dim fxlBook As FlexCel.XlsAdapter.XlsFile = SwFlexCel.Application.OpenWorkbook(strXlFullPath, False, strError)
			If strError <> String.Empty OrElse fxlBook Is Nothing Then Return
			FlexcelSaveToPdf(fxlBook, strPdfFullPath, strError) : If strError <> String.Empty Then GoTo Finished
Finished:
		End Sub

		Public Shared Sub FlexcelSaveToPdf(ByVal fxlBook As FlexCel.XlsAdapter.XlsFile, ByVal strPdfFullPath As String, ByRef strError As String)
			Try
				Dim v As New FlexCel.Render.FlexCelPdfExport(fxlBook)
				' UseExcelProperties makes the export follow the workbook's own page settings, and
				' ExportAllVisibleSheets writes the visible sheets straight to strPdfFullPath, so
				' no PdfSharp document or FinishSavingFile wait is involved.
				v.UseExcelProperties = True
				v.ExportAllVisibleSheets(strPdfFullPath, False, String.Empty)
			Catch ex As Exception
				strError = ex.Message
			End Try
		End Sub

		Public Shared Sub WordSaveToPdf(ByVal strDocFullPath As String, ByVal strPdfFullPath As String, ByRef strError As String)
			WordSaveToPdf(Nothing, strDocFullPath, strPdfFullPath, strError)
		End Sub

		Public Shared Sub WordSaveToPdf(ByVal wordApp As Microsoft.Office.Interop.Word.Application, ByVal strDocFullPath As String, ByVal strPdfFullPath As String, ByRef strError As String)
			Dim boolCloseWordWhenDone As Boolean = wordApp Is Nothing
			' wordApp may be Nothing here; a Nothing document jumps to Finished, where Shutdown
			' runs only when no application was passed in.
			Dim wdDoc As Microsoft.Office.Interop.Word.Document = Word.Application.OpenDocument(strDocFullPath, False, True, False, strError, wordApp, False) : If wdDoc Is Nothing Then GoTo Finished
			Dim pdfOutputDocument As New PdfSharp.Pdf.PdfDocument
			WordPrintToPdf(wdDoc, pdfOutputDocument, strError)
			' Closed without saving, before the error check, so the document is closed on every
			' path after printing.
			Word.Document.CloseNoSave(wdDoc)
			If strError <> String.Empty Then GoTo Finished
			If pdfOutputDocument.PageCount = 0 Then
				strError = "There were no pages to save as PDF."
			Else
				Try
					pdfOutputDocument.Save(strPdfFullPath)
				Catch ex As Exception
					strError = ex.Message
				End Try
				FinishSavingFile(strPdfFullPath)
			End If
Finished:
			If boolCloseWordWhenDone Then
				Word.Application.Shutdown(wordApp)
			End If
		End Sub

		''' <summary>
		''' Appends every page of each listed PDF in list order; the first file that fails to open
		''' ends the method with strError set and no file saved.
		''' </summary>
		Public Shared Sub PdfsSaveToPdf(ByVal listDocsFullPaths As List(Of String), ByVal strPdfFullPath As String, ByRef strError As String)
			'Get input document
			Dim pdfOutputDocument As New PdfSharp.Pdf.PdfDocument
			For Each strFullName As String In listDocsFullPaths
				Dim pdfInputDocument As PdfSharp.Pdf.PdfDocument = SwPdfSharp.OpenDocument(strFullName, strError) : If strError <> String.Empty Then Exit Sub
				'Print from input document to output document
				For Each pdfPage As PdfSharp.Pdf.PdfPage In pdfInputDocument.Pages
					pdfOutputDocument.AddPage(pdfPage)
				Next
			Next
			Try
				pdfOutputDocument.Save(strPdfFullPath)
			Catch ex As Exception
				strError = ex.Message
			End Try
			FinishSavingFile(strPdfFullPath)
		End Sub

		Private Shared Function GetOutputPsFileName() As String
			' Temp PostScript name in the application folder; if that name is already taken,
			' GetUniqueFileNameForSave supplies another one.
			Dim strFullNameForSaving As String = SwFile.TempFileGetName(SwFile.ApplicationPathWithTrailingSlash, "PrintManager", ".ps")
			If SwFile.FileExists(strFullNameForSaving) Then
				strFullNameForSaving = SwFile.GetUniqueFileNameForSave(SwFile.ApplicationPathWithTrailingSlash, "PrintManager.ps", " (0)")
			End If
			Return strFullNameForSaving
		End Function

		Private Shared Function GetGeneratedPdfFileName() As String
			Dim strFullNameForSaving As String = SwFile.TempFileGetName(SwFile.ApplicationPathWithTrailingSlash, "PrintManager", ".pdf")
			If SwFile.FileExists(strFullNameForSaving) Then
				strFullNameForSaving = SwFile.GetUniqueFileNameForSave(SwFile.ApplicationPathWithTrailingSlash, "PrintManager.pdf", " (0)")
			End If
			Return strFullNameForSaving
		End Function

		''' <summary>
		''' Renders one page into a temp PDF and appends it; strError is reset on entry, so a caller
		''' looping over pages sees only this page's result.
		''' </summary>
		Public Shared Sub VisioPrintToPdf(ByVal visDoc As Microsoft.Office.Interop.Visio.Document, ByVal intPage As Integer, ByVal pdfOutputDocument As PdfSharp.Pdf.PdfDocument, ByRef strError As String)
			strError = String.Empty
			'Set file name
			Dim strOutputFullPath As String = GetOutputPsFileName()
			Dim strGeneratedPdfFileName As String = GetGeneratedPdfFileName()
			If Not SwVisioDocument.DocumentIsOpen(visDoc) Then
				'Do nothing
				GoTo Finished
			End If
			Dim visPage As Microsoft.Office.Interop.Visio.Page = SwVisioDocument.FindPageByIndex(visDoc, intPage)
			' A missing page, or one whose Background is -1, adds nothing and is not an error.
			If visPage Is Nothing OrElse visPage.Background = -1 Then GoTo Finished
			'Set paper size
			Try
				Dim dblWidth As Double = SwVisioPage.PageWidth(visPage)
				Dim dblHeight As Double = SwVisioPage.PageHeight(visPage)
				' For a 17 by 11 page whose document paper size is neither of the two accepted
				' codes, the paper size is set to one of them, and AlertResponse makes Visio
				' answer its alert dialogs itself instead of showing them.
				If dblWidth = 17 AndAlso dblHeight = 11 Then
					If visPage.Document.PaperSize <> CType(3, Microsoft.Office.Interop.Visio.VisPaperSizes) AndAlso visPage.Document.PaperSize <> CType(17, Microsoft.Office.Interop.Visio.VisPaperSizes) Then
						visPage.Document.PaperSize = CType(3, Microsoft.Office.Interop.Visio.VisPaperSizes)
						visPage.Application.AlertResponse = 7
					End If
				End If
			Catch ex As Exception
				strError = ex.Message
				GoTo Finished
			End Try
			If SwDouble.Parse(visDoc.Application.Version, 0#, False) >= 14 AndAlso False Then
				'On some systems, exporting as PDF in Visio 2010 corrupts the document (at least when printing to a PDF writer driver). So don't export as PDF in any version.
				'Save file using VisSaveAsPDF
				Try
					SwLateBinding.VisioSaveAsPDF(visDoc, intPage, intPage, strGeneratedPdfFileName)
					FinishSavingFile(strGeneratedPdfFileName)
				Catch exSaveAsPDF As Exception
					strError = exSaveAsPDF.Message
					GoTo Finished
				End Try
			Else
				'Save file using VisPrintOut
				Try
					' Prints only page intPage to the PostScript file, then waits for the file to
					' settle before it is converted.
					SwLateBinding.VisioPrintOut(visDoc, intPage, intPage, GetPostscriptPrinterName, strOutputFullPath)
					FinishSavingFile(strOutputFullPath)
				Catch exPrintOut As Exception
					strError = exPrintOut.Message
					GoTo Finished
				End Try
				'Convert file from PS to PDF
				SwGhostscript.PostscriptToPDF(strOutputFullPath, strGeneratedPdfFileName, strError) : If strError <> String.Empty Then GoTo Finished
			End If
			'Get input document
			Dim pdfInputDocument As PdfSharp.Pdf.PdfDocument = SwPdfSharp.OpenDocument(strGeneratedPdfFileName, strError) : If strError <> String.Empty Then GoTo Finished
			'Print from input document to output document
			For Each pdfPage As PdfSharp.Pdf.PdfPage In pdfInputDocument.Pages
				' Pages are added to the caller's document, so repeated calls build one PDF in
				' page order.
				pdfOutputDocument.AddPage(pdfPage)
			Next
' Every exit, success or failure, reaches this point, so both temp files are deleted even when one
' was never created.
Finished:
			'Cleanup
			SwFile.FileDelete(strOutputFullPath, False, "")
			SwFile.FileDelete(strGeneratedPdfFileName, False, "")
		End Sub

		''' <summary>
		''' Renders each worksheet in the 1-based, inclusive range separately, reusing the same two
		''' temp names per sheet, and appends the pages in sheet order; strError is reset on entry.
		''' </summary>
		Public Shared Sub ExcelPrintToPdf(ByVal xlBook As Microsoft.Office.Interop.Excel.Workbook, ByVal intFromWorksheetIndex As Integer, ByVal intToWorksheetIndex As Integer, ByVal pdfOutputDocument As PdfSharp.Pdf.PdfDocument, ByRef strError As String)
			strError = String.Empty
			'Set file name
			Dim strOutputFullPath As String = GetOutputPsFileName()
			Dim strGeneratedPdfFileName As String = GetGeneratedPdfFileName()
			If xlBook Is Nothing Then Exit Sub
			Dim xlApp As Microsoft.Office.Interop.Excel.Application = SwExcel.Workbook.GetApplication(xlBook) : If xlApp Is Nothing Then Exit Sub
			' Alerts are turned off so dialogs do not stop the export.
			SwExcel.Application.SetDisplayAlerts(xlApp, False)
			For intWorksheetIndex As Integer = intFromWorksheetIndex To intToWorksheetIndex
				Dim xlWks As Microsoft.Office.Interop.Excel.Worksheet = SwExcel.Workbook.GetWorksheetByIndex(xlBook, intWorksheetIndex) : If xlWks Is Nothing Then Continue For
				' Worksheets that are missing or not fully visible add no pages.
				If xlWks.Visible <> Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVisible Then Continue For
				Dim xlRange As Microsoft.Office.Interop.Excel.Range = xlWks.UsedRange
				' A used range of a single cell with no value marks a blank sheet, such as a new
				' sheet whose used range is just A1; it is skipped.
				If xlRange.Count = 1 AndAlso xlRange.Cells.Value2 Is Nothing Then Continue For
				' The version string is parsed with 0 as fallback, e.g. "14.0" gives 14: version
				' 14 or later uses Excel's own PDF export, while lower or unparsable versions
				' print PostScript and convert it.
				If SwDouble.Parse(xlApp.Version, 0#, False) >= 14 Then
					'Save file using ExcelSaveAsPDF
					Try
						SwLateBinding.ExcelSaveAsPDF(xlWks, strGeneratedPdfFileName)
						FinishSavingFile(strGeneratedPdfFileName)
					Catch exSaveAsPDF As Exception
						' An export failure on a sheet with more than one used cell is an error
						' that ends the loop; on a one-cell sheet the sheet is just skipped.
						If xlRange.Count > 1 Then
							strError = exSaveAsPDF.Message
							Exit For
						End If
						Continue For
					End Try
				Else
					'Save file using ExcelPrintOut
					Try
						SwLateBinding.ExcelPrintOut(xlWks, GetPostscriptPrinterName, strOutputFullPath)
						FinishSavingFile(strOutputFullPath)
					Catch exPrintOut As Exception
						strError = exPrintOut.Message
						Exit For
					End Try
					'Convert file from PS to PDF
					SwGhostscript.PostscriptToPDF(strOutputFullPath, strGeneratedPdfFileName, strError) : If strError <> String.Empty Then Exit For
				End If
				'Get input document
				Dim pdfInputDocument As PdfSharp.Pdf.PdfDocument = SwPdfSharp.OpenDocument(strGeneratedPdfFileName, strError) : If strError <> String.Empty Then Exit For
				'Print from input document to output document
				For Each pdfPage As PdfSharp.Pdf.PdfPage In pdfInputDocument.Pages
					pdfOutputDocument.AddPage(pdfPage)
				Next
				'Cleanup
				SwFile.FileDelete(strOutputFullPath, False, "")
				' Deleting both temp files after each sheet keeps the next sheet from reading this
				' sheet's output.
				SwFile.FileDelete(strGeneratedPdfFileName, False, "")
			Next
			'Cleanup
			SwFile.FileDelete(strOutputFullPath, False, "")
			' These deletes cover sheets left early by Exit For or Continue For.
			SwFile.FileDelete(strGeneratedPdfFileName, False, "")
		End Sub

		''' <summary>
		''' Renders the 1-based page range of a Word document into a temp PDF and appends its pages;
		''' strError is reset on entry.
		''' </summary>
		Public Shared Sub WordPrintToPdf(ByVal wdDoc As Microsoft.Office.Interop.Word.Document, ByVal intFromPage As Integer, ByVal intToPage As Integer, ByVal pdfOutputDocument As PdfSharp.Pdf.PdfDocument, ByRef strError As String)
			strError = String.Empty
			'Set file name
			Dim strOutputFullPath As String = GetOutputPsFileName()
			Dim strGeneratedPdfFileName As String = GetGeneratedPdfFileName()
			If wdDoc Is Nothing Then
				'Do nothing
				GoTo Finished
			End If
			Dim wdApp As Microsoft.Office.Interop.Word.Application = Word.Document.GetApplication(wdDoc) : If wdApp Is Nothing Then GoTo Finished
			' Alerts are switched off so Word does not stop on dialogs while printing.
			wdApp.DisplayAlerts = Microsoft.Office.Interop.Word.WdAlertLevel.wdAlertsNone
			wdDoc.Activate()
			' Version 14 or later writes the page range straight to PDF; lower or unparsable
			' versions print the range as PostScript and convert it.
			If SwDouble.Parse(wdApp.Version, 0#, False) >= 14 Then
				'Save file using WordSaveAsPDF
				Try
					SwLateBinding.WordPrintToPDF(wdDoc, intFromPage, intToPage, strGeneratedPdfFileName)
					FinishSavingFile(strGeneratedPdfFileName)
				Catch exSaveAs As Exception
					strError = exSaveAs.Message
					GoTo Finished
				End Try
			Else
				'Save file using WordPrintOut
				Try
					SwLateBinding.WordPrintOut(wdDoc, GetPostscriptPrinterName, intFromPage, intToPage, strOutputFullPath)
					FinishSavingFile(strOutputFullPath)
				Catch exPrintOut As Exception
					strError = exPrintOut.Message
					GoTo Finished
				End Try
				'Convert file from PS to PDF
				SwGhostscript.PostscriptToPDF(strOutputFullPath, strGeneratedPdfFileName, strError) : If strError <> String.Empty Then GoTo Finished
			End If
			'Get input document
			Dim pdfInputDocument As PdfSharp.Pdf.PdfDocument = SwPdfSharp.OpenDocument(strGeneratedPdfFileName, strError) : If strError <> String.Empty Then GoTo Finished
			'Print from input document to output document
			Try
				For Each pdfPage As PdfSharp.Pdf.PdfPage In pdfInputDocument.Pages
					pdfOutputDocument.AddPage(pdfPage)
				Next
			Catch ex As Exception
				strError = "Unable to generate PDF: " & ex.Message
			End Try
Finished:
			'Cleanup
			SwFile.FileDelete(strOutputFullPath, False, "")
			SwFile.FileDelete(strGeneratedPdfFileName, False, "")
		End Sub

		Public Shared Sub PdfPrintToPdf(ByVal pdfInputDocument As PdfSharp.Pdf.PdfDocument, ByVal intFromPage As Integer, ByVal intToPage As Integer, ByVal pdfOutputDocument As PdfSharp.Pdf.PdfDocument, ByRef strError As String)
			' Copies pages intFromPage to intToPage, 1-based and inclusive, from the input
			' document into the output document.
			strError = String.Empty
			'Set file name
			Dim strGeneratedPdfFileName As String = GetGeneratedPdfFileName()
			'Get input document
			If Not pdfInputDocument.IsImported Then
				' PdfSharp only takes pages added from a document opened for import, so an input
				' that is not imported is saved to a temp file and reopened through
				' SwPdfSharp.OpenDocument before copying.
				Try
					pdfInputDocument.Save(strGeneratedPdfFileName)
				Catch ex As Exception
					strError = "Unable to Save PDF: " & ex.Message
					GoTo Finished
				End Try
				FinishSavingFile(strGeneratedPdfFileName)
				pdfInputDocument = SwPdfSharp.OpenDocument(strGeneratedPdfFileName, strError) : If strError <> String.Empty Then GoTo Finished
			End If
			'Print from input document to output document
			Try
				' 1-based pages become 0-based indexes: from 2 to 4 gives indexes 1, 2 and 3; an
				' index out of range is caught and reported.
				For i As Integer = intFromPage - 1 To intToPage - 1
					pdfOutputDocument.AddPage(pdfInputDocument.Pages(i))
				Next
			Catch ex As Exception
				strError = "Unable to generate PDF: " & ex.Message
			End Try
Finished:
			'Cleanup
			SwFile.FileDelete(strGeneratedPdfFileName, False, "")
		End Sub

		Private Shared Sub FinishSavingFile(ByVal strFileName As String)
			' Compares file sizes one second apart and returns only when two readings agree, e.g.
			' 0, then 40000, then 40000 bytes returns after about two seconds; there is always at
			' least a one-second wait.
			Dim lngLastSize As Long = SwFile.FileSize(strFileName)
Again:
			System.Threading.Thread.Sleep(1000)
			If lngLastSize <> SwFile.FileSize(strFileName) Then
				lngLastSize = SwFile.FileSize(strFileName)
				GoTo Again
			End If
		End Sub

		Private Shared Function GetPostscriptPrinterName() As String
			' A configured name comes first; otherwise one specific printer is used if installed,
			' else an empty string is passed to the print calls as the printer name.
			If PostscriptPrinterName <> String.Empty Then Return PostscriptPrinterName
			Dim listPrinters As List(Of String) = SwPrinter.GetInstalledPrinters
			If listPrinters.Contains("CutePDF Writer") Then Return "CutePDF Writer"
			Return String.Empty
		End Function

	End Class

End Namespace
