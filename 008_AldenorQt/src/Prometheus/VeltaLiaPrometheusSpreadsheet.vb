' Builds point, part and labor list worksheets by copying a named sheet from the system data
' workbook into a new workbook and reshaping it according to "<name>" markers in its top row.
' PreProcessSpreadsheet reads that header row into a SpreadsheetParameters record of column
' positions, marker columns and row ranges. ProcessSpreadsheet then walks the data rows from the
' bottom up: it deletes rows whose conditions fail, substitutes inline expressions through the
' form, and optionally fills blank "Parts." cells from the parts database. It finishes by
' stripping marker columns, column 1 and the header rows. The embedded variants place the
' generated point list on a Visio page or into a Word document, and every public entry reports
' failure through its ByRef strError and clears frm.StatusText on the way out.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Collections.Generic
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Interop

Imports Aldenor.Office
Imports Aldenor.IO
Imports Aldenor.Settings
Imports Aldenor.Data
Imports Aldenor.Data.Expressions
Imports Aldenor.Types
Imports Aldenor.Access
Imports Aldenor.Prometheus

Namespace Prometheus

	''' <summary>
	''' Has only Shared functions plus one nested record class, so no state carries over between
	''' calls; each Generate function opens its own copy of the source sheet.
	''' </summary>
	Public Class VeltaLiaPrometheusSpreadsheet

		''' <summary>
		''' Only the top used row is read as headers. A cell starting with "&lt;" yields the text
		''' between "&lt;" and "&gt;" as its field name, matched here case-insensitively but stored
		''' in Columns with its original case. For example "&lt;Parts.MfgID&gt;" falls to Case Else
		''' and becomes Columns("Parts.MfgID") = col. A field name repeated in two headers makes
		''' Dictionary.Add throw.
		''' </summary>
		Public Shared Function PreProcessSpreadsheet(ByVal xlsSheet As Excel.Worksheet, ByRef strError As String) As SpreadsheetParameters
			Dim parms As New SpreadsheetParameters()

			' The four bounds fields are handed to GetUsedArea so it can set the sheet's used
			' rectangle; every loop here and in ProcessSpreadsheet iterates over these bounds.
			SwExcel.Worksheet.GetUsedArea(xlsSheet, parms.ColumnLeft, parms.ColumnRight, parms.RowTop, parms.RowBottom)

			For col As Integer = parms.ColumnLeft To parms.ColumnRight
				Dim strHeader As String = SwExcel.Cell.GetCellStringValue(xlsSheet, parms.RowTop, col).Trim()

				' Headers without "<" are not recorded, but their columns stay and still get
				' expression substitution.
				If strHeader.StartsWith("<") Then
					Dim strFieldName As String = SwString.StrFindInsideDelimiters(strHeader, "<", ">").Trim()
					Select Case strFieldName.ToLower()
						Case "condition"
							parms.ConditionColumns.Add(col)

						Case "configuration"
							parms.ConfigurationColumns.Add(col)

						Case "configurationpropertyname"
							' Property names are listed down this column below the header until
							' the first blank cell. On a duplicate name the first row is kept.
							' HeaderRowBottom ends at the last listed row, so names in rows 2 to 4
							' give 4, and ProcessSpreadsheet later deletes rows 1 to 4.
							parms.Columns.Add(strFieldName, col)

							For row As Integer = parms.RowTop + 1 To parms.RowBottom
								Dim strProperty As String = SwExcel.Cell.GetCellStringValue(xlsSheet, row, col).Trim()
								If strProperty = String.Empty Then Exit For

								Dim intPropRow As Integer = 0
								If Not parms.ConfigurationPropertyRows.TryGetValue(strProperty, intPropRow) Then
									parms.ConfigurationPropertyRows.Add(strProperty, row)
								End If

								parms.HeaderRowBottom = Math.Max(parms.HeaderRowBottom, row)
							Next

						Case "pointname"
							parms.Columns.Add(strFieldName, col)
							' Recorded in RemoveColumns so the column can still be read while rows
							' are processed, then deleted at the end.
							parms.RemoveColumns.Add(col)

							' Finds the first run of non-blank names below the header. With blanks
							' in rows 2 and 3, names in rows 4 to 9 and a blank in row 10,
							' PointRowTop is 4 and PointRowBottom is 9. If the run reaches
							' RowBottom with no blank after it, PointRowBottom stays 0.
							For row As Integer = parms.RowTop + 1 To parms.RowBottom
								Dim strCellValue As String = SwExcel.Cell.GetCellStringValue(xlsSheet, row, col).Trim()
								If strCellValue <> String.Empty AndAlso parms.PointRowTop = 0 Then
									parms.PointRowTop = row
								ElseIf strCellValue = String.Empty AndAlso parms.PointRowTop > 0 Then
									parms.PointRowBottom = row - 1
									Exit For
								End If
							Next

						Case "pointtype"
							parms.Columns.Add(strFieldName, col)
							parms.RemoveColumns.Add(col)

						Case "pointdescription"
							parms.Columns.Add(strFieldName, col)

						Case Else
							' Keys keep the header's exact case, and ProcessSpreadsheet looks them
							' up with exact strings such as "Parts.MfgID" and "Qty", because the
							' Dictionary uses the default case-sensitive comparer.
							parms.Columns.Add(strFieldName, col)

					End Select
				End If
			Next

			Return parms
		End Function

		''' <summary>
		''' Transforms the worksheet in place and returns an empty string on success or a message on
		''' failure. boolDoPartLookup turns on the database fill of "Parts." columns.
		''' </summary>
		Private Shared Function ProcessSpreadsheet(ByVal frm As VeltaLiaFormPrometheus, ByVal xlsSheet As Excel.Worksheet, ByVal boolDoPartLookup As Boolean) As String
			Dim strError As String = String.Empty
			Dim dbPrometheus As SwDbConnection = Nothing
			Dim evalParms As New SwExpressionEvaluateParameters()
			Dim strTemp As String
			Dim boolConditionFailed As Boolean
			Dim intColMfgID As Integer
			Dim intColMfgPartNumber As Integer
			Dim strMfgID As String
			Dim strMfgPartNumber As String
			Dim dblMfgListPrice, dblQty, dblVendorPrice As Double
			Dim dbTable As DataTable
			Dim drDbParts As DataRow
			Dim strSqlExec As String

			' The symbol table is captured once, so every row is evaluated against the same symbol
			' values.
			evalParms.SymbolTableVariantCollection = frm.GetSymbolValues()

			Dim parms As SpreadsheetParameters = PreProcessSpreadsheet(xlsSheet, strError)

			If strError <> String.Empty Then Return strError
			' A missing header leaves the column number at 0. Excel columns start at 1, so the
			' later checks treat 0 as "no such column".
			parms.Columns.TryGetValue("Parts.MfgID", intColMfgID)
			parms.Columns.TryGetValue("Parts.MfgPartNumber", intColMfgPartNumber)

			'****************************************************
			'** For each row, make a pass over data from bottom to top...
			'****************************************************
			dbPrometheus = New SwDbConnection(frm.PartsDatabaseFile)

			dbTable = New DataTable("Parts")
			For Each strColumn As String In New String() {"MfgID", "MfgPartNumber", "DescriptionShort", "Qty", "MfgListPrice", "VendorPrice", "PdfSubmittal"}
				dbTable.Columns.Add(strColumn)
			Next

			' Deleting a row shifts the rows below it up. Walking from RowBottom upward means only
			' rows already visited move. RowTop is excluded because it holds the headers.
			For row As Integer = parms.RowBottom To parms.RowTop + 1 Step -1
				boolConditionFailed = False
				' Every condition column is evaluated. A blank cell counts as a pass, and any
				' single false result marks the row for deletion, so "A>1" true with a blank
				' second condition keeps the row.
				For Each Condition As Integer In parms.ConditionColumns
					strTemp = SwExcel.Cell.GetCellStringValue(xlsSheet, row, Condition).Trim()
					If strTemp <> String.Empty Then
						Dim boolConditionEval As Boolean = frm.EvaluateConditionBoolean(strTemp, evalParms, strError)
						If strError <> String.Empty Then
							strError = "Error at Cell (Row,Col) (" & row.ToString() & ", " & Condition.ToString() & ") condition '" & strTemp & "': " & strError
							' Jumping to exitpoint skips the column and header cleanup, leaving
							' the sheet partly processed. The database connection is still closed
							' there.
							GoTo exitpoint
						End If
						If Not boolConditionEval Then
							boolConditionFailed = True
						End If
					End If
				Next

				If boolConditionFailed Then
					'*** This row must be killed
					SwExcel.Range.GetRangeOfRows(xlsSheet, row, row).Delete()
					Continue For
				End If

				'** Process all the columns, evaluating inline expressions
				For col As Integer = parms.ColumnLeft To parms.ColumnRight
					' The formula text is read and written back rather than the value, so cells
					' holding formulas keep them after substitution.
					strTemp = SwExcel.Cell.GetCellFormula(xlsSheet, row, col)
					strTemp = frm.EvaluateAndSubstituteInString(strTemp, evalParms)
					SwExcel.Cell.SetCellFormula(xlsSheet, row, col, strTemp)
				Next

				' The point list passes False, so its rows get only condition filtering and
				' substitution.
				If Not boolDoPartLookup Then Continue For

				'****************************************************
				'** Lookup Part Information
				'****************************************************
				strMfgID = String.Empty
				strMfgPartNumber = String.Empty
				' Zero means the header was absent, so the string stays empty.
				If intColMfgID <> 0 Then strMfgID = SwExcel.Cell.GetCellStringValue(xlsSheet, row, intColMfgID).Trim()
				If intColMfgPartNumber <> 0 Then strMfgPartNumber = SwExcel.Cell.GetCellStringValue(xlsSheet, row, intColMfgPartNumber).Trim()

				' Rows without a part number are kept but get no lookup.
				If strMfgPartNumber = String.Empty Then Continue For

				'*** Lookup Part
				If strMfgID <> String.Empty Then
					' With a manufacturer both fields must match; otherwise the part number alone
					' selects the row. StrSql builds the literal for each value.
					strSqlExec = "SELECT TOP 1 * FROM qryParts " & _
							"WHERE MfgID = " & SwString.StrSql(strMfgID) & " AND MfgPartNumber = " & SwString.StrSql(strMfgPartNumber)
				Else
					strSqlExec = "SELECT TOP 1 * FROM qryParts " & _
							"WHERE MfgPartNumber = " & SwString.StrSql(strMfgPartNumber)
				End If
				' A Nothing result means no match, and the row is then left exactly as the sheet
				' has it.
				drDbParts = dbPrometheus.ExecuteDataRow(strSqlExec, "Parts", strError)
				If strError <> String.Empty Then
					strError = SwString.StrSqlErrorMsg("Error looking up part '" & strMfgPartNumber & "'", strError, strSqlExec)
					GoTo exitpoint
				End If

				Dim strDescriptionShort As String = String.Empty
				Dim strPdfSubmittal As String = String.Empty

				'*** Now process all columns.  Fill in blank columns with info from qryParts
				If drDbParts IsNot Nothing Then
					' Only blank "Parts." cells are filled, so values typed in the sheet win. The
					' query column is the text after the prefix, for example "Parts.VendorPrice"
					' reads "VendorPrice".
					For Each FieldName As String In parms.Columns.Keys
						Dim intColNo As Integer = parms.Columns(FieldName)
						If intColNo <> 0 AndAlso FieldName.StartsWith("Parts.") Then
							Dim CellValue As String = SwExcel.Cell.GetCellStringValue(xlsSheet, row, intColNo).Trim()
							If CellValue = String.Empty Then
								Dim strQueryFldName As String = SwString.StrRightAfterString(FieldName, "Parts.").Trim()
								SwExcel.Cell.SetCellValue(xlsSheet, row, intColNo, SwDataRow.GetStringValue(drDbParts, strQueryFldName, String.Empty, String.Empty))
							End If
						End If

						'*** Next, put certain columns aside for class evt processing
						Select Case FieldName
						' MfgID is taken from the matched database row rather than the cell, so a
						' lookup by part number alone still records the manufacturer found.
						' Description and submittal are read after the fill above, so they reflect
						' any filled-in value. "Qty" has no "Parts." prefix and is never filled
						' from the database.
						Case "Parts.MfgID"
							strMfgID = SwDataRow.GetStringValue(drDbParts, "MfgID", String.Empty, String.Empty)
						Case "Parts.DescriptionShort"
							strDescriptionShort = SwExcel.Cell.GetCellStringValue(xlsSheet, row, intColNo).Trim()
						Case "Parts.PdfSubmittal"
							strPdfSubmittal = SwExcel.Cell.GetCellStringValue(xlsSheet, row, intColNo).Trim()
						Case "Qty"
							dblQty = SwExcel.Cell.GetCellDoubleValue(xlsSheet, row, intColNo)
						Case "Parts.MfgListPrice"
							dblMfgListPrice = SwExcel.Cell.GetCellDoubleValue(xlsSheet, row, intColNo)
						End Select
					Next

					'*** Get value that doesn't come out of the spreadsheet
					dblVendorPrice = SwDataRow.GetDoubleValue(drDbParts, "VendorPrice", 0.0R, 0.0R)
					' VendorPrice comes only from the database row and falls back to 0.0.
					dbTable.Rows.Add(strMfgID, strMfgPartNumber, strDescriptionShort, _
							dblQty, dblMfgListPrice, dblVendorPrice, strPdfSubmittal)

				End If
			Next

			'****************************************************
			'** Kill any columns we want to completely remove
			Dim arnColumnsToDelete As New ArrayList()
			' Condition, configuration and removal columns are merged into one list with
			' duplicates collapsed, so a column is deleted only once.
			For Each intColumn As Integer In parms.ConditionColumns
				SwArrayList.AddUnique(arnColumnsToDelete, intColumn, -1)
			Next

			For Each intColumn As Integer In parms.ConfigurationColumns
				SwArrayList.AddUnique(arnColumnsToDelete, intColumn, -1)
			Next

			For Each intColumn As Integer In parms.RemoveColumns
				SwArrayList.AddUnique(arnColumnsToDelete, intColumn, -1)
			Next

			' Column 1 is deleted along with the marker columns.
			SwArrayList.AddUnique(arnColumnsToDelete, 1, -1)

			' Deleting a column shifts the ones to its right left, so deletion runs from the
			' highest index down. For example 1, 3 and 5 are removed as 5, 3, 1.
			arnColumnsToDelete.Sort()
			arnColumnsToDelete.Reverse()

			For Each intColumn As Integer In arnColumnsToDelete
				SwExcel.Range.GetColumn(xlsSheet, intColumn).Delete()
			Next

			' With no configuration properties, only row RowTop (the "<name>" header row) is removed.
			' Otherwise RowTop through HeaderRowBottom go, deleted bottom up for the same reason
			' as the row loop.
			If parms.HeaderRowBottom = 0 Then
				SwExcel.Range.GetRangeOfRows(xlsSheet, parms.RowTop, parms.RowTop).Delete()
			Else
				'*** Delete the header section
				For row As Integer = parms.HeaderRowBottom To parms.RowTop Step -1
					SwExcel.Range.GetRangeOfRows(xlsSheet, row, row).Delete()
				Next
			End If

exitpoint:
			' Reached on both success and error paths, so the connection opened above is closed
			' either way.
			If dbPrometheus IsNot Nothing Then dbPrometheus.Close()

			Return strError
		End Function

		''' <summary>
		''' Returns the processed worksheet in a new workbook, or Nothing on error after quitting
		''' its Excel application. boolMakeVisible only affects the success path.
		''' </summary>
		Public Shared Function GeneratePointListSpreadsheet(ByVal frm As VeltaLiaFormPrometheus, ByVal boolMakeVisible As Boolean, ByRef strError As String) As Excel.Worksheet
			Dim xlsWorksheetPointList As Excel.Worksheet = Nothing

			'*** Instantiate the Excel spreadsheet and get references to important sections
			frm.StatusText = "Generating Point List Spreadsheet..."
			Dim xlsWorkbookMaster As Excel.Workbook = SwExcel.Application.OpenWorkbook(frm.SystemDataXlsFile, True, strError)
			If xlsWorkbookMaster Is Nothing Then GoTo exitpoint
			Dim xlsWorksheetBillOfMaterials As Excel.Worksheet = SwExcel.Workbook.GetWorksheetByName(xlsWorkbookMaster, "Point List")
			' Without a "Point List" sheet, the Excel application is quit with alerts off so no
			' prompt blocks the exit.
			If xlsWorksheetBillOfMaterials Is Nothing Then
				xlsWorkbookMaster.Application.DisplayAlerts = False
				xlsWorkbookMaster.Application.Quit()
				xlsWorkbookMaster = Nothing
				GoTo exitpoint
			End If
			' Working on a copy in a new workbook means the master file is only read. The master
			' is then closed with alerts suppressed.
			xlsWorksheetPointList = SwExcel.Worksheet.DuplicateWorksheetToNewWorkbook(xlsWorksheetBillOfMaterials, "Point List")
			If xlsWorksheetPointList Is Nothing Then GoTo exitpoint
			SwExcel.Workbook.DeleteDefaultWorksheets(SwExcel.Worksheet.GetWorksheetParent(xlsWorksheetPointList))
			' A failure while closing the master is ignored because the copy already exists
			' independently.
			Try
				xlsWorkbookMaster.Application.DisplayAlerts = False
				xlsWorkbookMaster.Close()
				xlsWorkbookMaster = Nothing
			Catch ex As Exception
				'*** Nothing to do
			End Try

			' False skips the part database lookup for the point list.
			strError = ProcessSpreadsheet(frm, xlsWorksheetPointList, False)
			If strError <> String.Empty Then GoTo exitpoint

exitpoint:
			frm.StatusText = String.Empty

			If strError <> String.Empty Then
				If xlsWorksheetPointList IsNot Nothing Then
					xlsWorksheetPointList.Application.Quit()
					xlsWorksheetPointList = Nothing
				End If
			Else
				If boolMakeVisible AndAlso xlsWorksheetPointList IsNot Nothing Then xlsWorksheetPointList.Application.Visible = True
			End If

			Return xlsWorksheetPointList
		End Function

		Public Shared Function GenerateEmbeddedPointListSpreadsheet( _
				ByVal frm As VeltaLiaFormPrometheus, _
				ByVal visDoc As Visio.Document, _
				ByVal strTemplatePageName As String, _
				ByRef strError As String) As Boolean

			frm.StatusText = "Generating Embedded Point List..."

			'*** Find the page in the drawing that receives the point list
			Dim pagePointList As Visio.Page
			Try
				' Pages.Item throws when no page has that name, so the exception becomes the error
				' message.
				pagePointList = visDoc.Pages.Item(strTemplatePageName)
			Catch ex As Exception
				strError = "Unable to find '" & strTemplatePageName & "' page in template drawing file: " & ex.Message()
				GoTo exitpoint
			End Try

			'*** Generate the Point List spreadsheet.  We'll copy it and then drop it on the page
			Dim xlsBomSheet As Excel.Worksheet = VeltaLiaPrometheusSpreadsheet.GeneratePointListSpreadsheet(frm, False, strError)
			If xlsBomSheet Is Nothing Then
				strError = "Unable to generate Point List spreadsheet: " & strError
				GoTo exitpoint
			End If
			xlsBomSheet.PageSetup.PrintGridlines = False

			'*** Save the point list spreadsheet to the temp folder so we can drop it on the drawing page
			Dim strSpreadsheetFile As String = SwFile.TempFileGetName(frm.TempFilePath, "Points") & ".xls"
			Dim xlsWorkbook As Excel.Workbook = Nothing
			Try
				xlsWorkbook = SwExcel.Worksheet.GetWorksheetParent(xlsBomSheet)
				xlsWorkbook.SaveAs(strSpreadsheetFile)
				' Quitting Excel after the save releases the workbook before Visio reads the file.
				xlsWorkbook.Application.Quit()
			Catch ex As Exception
				strError = "Unable to Save Point List spreadsheet: " & ex.Message()
				' The workbook is unsaved here, so alerts are off or Quit would wait on a save prompt.
				xlsBomSheet.Application.DisplayAlerts = False
				xlsBomSheet.Application.Quit()
				GoTo exitpoint
			End Try

			'*** Need to insert the shape using Page.InsertFromFile() form
			'*** in order to get an object reference to it
			Dim shapeSpreadsheet As Visio.Shape
			Try
				shapeSpreadsheet = pagePointList.InsertFromFile(strSpreadsheetFile, CShort(0))
			Catch ex As Exception
				strError = "Unable to drop Point List spreadsheet on page: " & ex.Message()
				GoTo exitpoint
			End Try

			' LocPin at the top center makes PinX and PinY position the shape's top-center point.
			' For a shape 6 units wide, its left edge lands at 7.875 - 3 = 4.875 and its top at
			' 10.0.
			SwVisioShape.SetCellFormula(shapeSpreadsheet, "LocPinX", "Width * 0.5")
			SwVisioShape.SetCellFormula(shapeSpreadsheet, "LocPinY", "Height")
			SwVisioShape.SetCellDoubleValue(shapeSpreadsheet, "PinX", 7.875)
			SwVisioShape.SetCellDoubleValue(shapeSpreadsheet, "PinY", 10.0)

exitpoint:
			frm.StatusText = String.Empty

			Return (strError = String.Empty)
		End Function

		''' <summary>
		''' Copies the point list's used range to the clipboard, finds the placeholder paragraph and
		''' pastes the range there as an inline metafile picture. The picture is a static image of
		''' the cells, not a linked Excel object.
		''' </summary>
		Public Shared Function GenerateEmbeddedPointListSpreadsheet( _
				ByVal frm As VeltaLiaFormPrometheus, _
				ByVal wordDoc As Microsoft.Office.Interop.Word.Document, _
				ByVal strPlaceHolderTag As String, _
				ByRef strError As String) As Boolean

			Dim paraPointList As Word.Paragraph
			Dim xlsPointListSheet As Excel.Worksheet

			'********************************************************************
			frm.StatusText = "Generating Embedded Point List..."

			xlsPointListSheet = GeneratePointListSpreadsheet(frm, False, strError)
			If xlsPointListSheet Is Nothing Then
				strError = "Unable to generate Point List spreadsheet: " & strError
				GoTo exitpoint
			End If
			xlsPointListSheet.PageSetup.PrintGridlines = False
			xlsPointListSheet.UsedRange.Select()
			' The copy is made before the placeholder search, so the clipboard already holds the
			' range when the paste runs.
			CType(SwExcel.Worksheet.GetSelection(xlsPointListSheet), Excel.Range).Copy()

			'****************************************************
			'** Find the Point List place holder tag
			paraPointList = VeltaLiaPrometheusDocument.FindPlaceHolderTag(wordDoc, strPlaceHolderTag, strError)
			If paraPointList Is Nothing Then
				strError = "Unable to find placeholder tag '" & strPlaceHolderTag & "' in destination document"
				GoTo exitpoint
			End If

			'****************************************************
			'*** Insert Point List paragraph
			paraPointList.Range.InsertParagraphAfter()
			paraPointList.Range.Select()
			wordDoc.Application.Selection.PasteSpecial(Placement:=Word.WdOLEPlacement.wdInLine, _
					DataType:=Word.WdPasteDataType.wdPasteMetafilePicture)

exitpoint:
			' Runs on both success and failure, because the worksheet was generated hidden and is
			' never returned to the caller.
			SwExcel.Application.KillAllDeadInstances()

			frm.StatusText = String.Empty

			Return (strError = String.Empty)
		End Function

		''' <summary>
		''' Same flow as the point list, but with the part database lookup on, and on success the
		''' Excel window is always made visible.
		''' </summary>
		Public Shared Function GeneratePartListSpreadsheet(ByVal frm As VeltaLiaFormPrometheus, ByRef strError As String) As Excel.Worksheet
			Dim xlsWorksheetPartList As Excel.Worksheet = Nothing

			'*** Instantiate the Excel spreadsheet and get references to important sections
			frm.StatusText = "Generating Part List Spreadsheet..."
			Dim xlsWorkbookMaster As Excel.Workbook = SwExcel.Application.OpenWorkbook(frm.SystemDataXlsFile, True, strError)
			If xlsWorkbookMaster Is Nothing Then GoTo exitpoint
			Dim xlsWorksheetBillOfMaterials As Excel.Worksheet = SwExcel.Workbook.GetWorksheetByName(xlsWorkbookMaster, "Part List")
			If xlsWorksheetBillOfMaterials Is Nothing Then GoTo exitpoint
			xlsWorksheetPartList = SwExcel.Worksheet.DuplicateWorksheetToNewWorkbook(xlsWorksheetBillOfMaterials, "Part List")
			If xlsWorksheetPartList Is Nothing Then GoTo exitpoint
			Try
				xlsWorkbookMaster.Application.DisplayAlerts = False
				xlsWorkbookMaster.Close()
				xlsWorkbookMaster = Nothing
			Catch ex As Exception
				'*** Nothing to do
			End Try

			strError = ProcessSpreadsheet(frm, xlsWorksheetPartList, True)
			If strError <> String.Empty Then GoTo exitpoint

exitpoint:
			frm.StatusText = String.Empty

			If strError <> String.Empty Then
				If xlsWorksheetPartList IsNot Nothing Then
					xlsWorksheetPartList.Application.Quit()
					xlsWorksheetPartList = Nothing
				End If
			Else
				If xlsWorksheetPartList IsNot Nothing Then xlsWorksheetPartList.Application.Visible = True
			End If

			SwExcel.Application.KillAllDeadInstances()

			Return xlsWorksheetPartList
		End Function

		''' <summary>
		''' Same flow as the part list, applied to the "Labor" sheet, with the part lookup also
		''' enabled.
		''' </summary>
		Public Shared Function GenerateLaborListSpreadsheet(ByVal frm As VeltaLiaFormPrometheus, ByRef strError As String) As Excel.Worksheet
			Dim xlsWorksheetLabor As Excel.Worksheet = Nothing

			'*** Instantiate the Excel spreadsheet and get references to important sections
			frm.StatusText = "Generating Labor List Spreadsheet..."
			Dim xlsWorkbookMaster As Excel.Workbook = SwExcel.Application.OpenWorkbook(frm.SystemDataXlsFile, True, strError)
			If xlsWorkbookMaster Is Nothing Then GoTo exitpoint
			Dim xlsWorksheetBillOfMaterials As Excel.Worksheet = SwExcel.Workbook.GetWorksheetByName(xlsWorkbookMaster, "Labor")
			If xlsWorksheetBillOfMaterials Is Nothing Then GoTo exitpoint
			xlsWorksheetLabor = SwExcel.Worksheet.DuplicateWorksheetToNewWorkbook(xlsWorksheetBillOfMaterials, "Labor")
			If xlsWorksheetLabor Is Nothing Then GoTo exitpoint
			Try
				xlsWorkbookMaster.Application.DisplayAlerts = False
				xlsWorkbookMaster.Close()
				xlsWorkbookMaster = Nothing
			Catch ex As Exception
				'*** Nothing to do
			End Try

			strError = ProcessSpreadsheet(frm, xlsWorksheetLabor, True)
			If strError <> String.Empty Then GoTo exitpoint

exitpoint:
			frm.StatusText = String.Empty

			If strError <> String.Empty Then
				If xlsWorksheetLabor IsNot Nothing Then
					xlsWorksheetLabor.Application.Quit()
					xlsWorksheetLabor = Nothing
				End If
			Else
				If xlsWorksheetLabor IsNot Nothing Then xlsWorksheetLabor.Application.Visible = True
			End If

			SwExcel.Application.KillAllDeadInstances()

			Return xlsWorksheetLabor
		End Function

		''' <summary>
		''' Row and column numbers are 1-based sheet coordinates taken before ProcessSpreadsheet
		''' deletes anything; 0 means not found or not set.
		''' </summary>
		Public Class SpreadsheetParameters
			Public RowTop As Integer
			Public RowBottom As Integer
			Public ColumnLeft As Integer
			Public ColumnRight As Integer

			''' <summary>
			''' Maps header text without the angle brackets, in its original case, to its column.
			''' </summary>
			Public Columns As New Dictionary(Of String, Integer)
			Public ConditionColumns As New List(Of Integer)
			Public RemoveColumns As New List(Of Integer)
			Public ConfigurationColumns As New List(Of Integer)
			''' <summary>
			''' Maps each configuration property name to the row where it was first listed.
			''' </summary>
			Public ConfigurationPropertyRows As New Dictionary(Of String, Integer)
			Public PointRowTop As Integer
			Public PointRowBottom As Integer
			''' <summary>
			''' Stays 0 when the sheet has no configurationpropertyname column, which makes
			''' ProcessSpreadsheet delete only the top header row.
			''' </summary>
			Public HeaderRowBottom As Integer

			''' <summary>
			''' The answer comes only from the dictionary built in PreProcessSpreadsheet, and
			''' unknown names give 0.
			''' </summary>
			Public Function FindConfigurationPropertyRow(ByVal xlsSheet As Excel.Worksheet, ByVal strPropertyName As String) As Integer
				Dim intRow As Integer
				If ConfigurationPropertyRows.TryGetValue(strPropertyName, intRow) Then
					Return intRow
				Else
					Return 0
				End If
			End Function

			''' <summary>
			''' Reads the cell where the property's row meets the given configuration column. The
			''' stored indices only match the sheet before ProcessSpreadsheet removes header rows
			''' and columns.
			''' </summary>
			Public Function ReadConfigurationProperty( _
					ByVal xlsSheet As Excel.Worksheet, _
					ByVal intConfigurationColumn As Integer, _
					ByVal strPropertyName As String) _
					As String

				Dim intRow As Integer
				If ConfigurationPropertyRows.TryGetValue(strPropertyName, intRow) Then
					Return SwExcel.Cell.GetCellStringValue(xlsSheet, intRow, intConfigurationColumn)
				Else
					Return String.Empty
				End If
			End Function

			''' <summary>
			''' Returns an empty string when the column name was not among the headers. Otherwise it
			''' reads the given row in that column, with the same before-deletion coordinates as
			''' above.
			''' </summary>
			Public Function ReadCellValue( _
					ByVal xlsSheet As Excel.Worksheet, _
					ByVal intRow As Integer, _
					ByVal strColumnName As String) _
					As String

				Dim intColumn As Integer
				If Columns.TryGetValue(strColumnName, intColumn) Then
					Return SwExcel.Cell.GetCellStringValue(xlsSheet, intRow, intColumn)
				Else
					Return String.Empty
				End If
			End Function

		End Class

	End Class

End Namespace
