Imports System.IO
Imports System.Drawing
Imports FlexCel.Core
Imports FlexCel.XlsAdapter
Imports System.Web
Imports Aldenor.Types.SwString
Imports Aldenor.Types.SwDate


Namespace Aldenor.Office.SwFlexCel
    ''' <summary>
    ''' Functions for operating on FlexCel worksheets
    ''' </summary>
    Public Class Worksheet

#Region " Worksheet Level "

        Public Shared Sub SaveWorksheetToCSV(ByVal fxls As XlsFile, _
                ByVal strFilePath As String, Optional intSheetToSave As Integer = 0, Optional boolEnsureUniquePath As Boolean = False)

            If fxls Is Nothing OrElse strFilePath.Trim = String.Empty Then Return

            ' Ensure unique file path
            If boolEnsureUniquePath Then

                Dim strPath As String = Aldenor.IO.SwFile.FileSpecPath(strFilePath, True)
                Dim strFileName As String = Aldenor.IO.SwFile.FileSpecFileName(strFilePath)
                strFilePath = strPath & Aldenor.IO.SwFile.GetUniqueFileNameForSave(strPath, strFileName, " (0)")

            End If

            ' save with active sheet
            If intSheetToSave = 0 Then intSheetToSave = fxls.ActiveSheet

            ' copy the current sheet to a new spreadsheet
            Dim strOutFile As String = String.Empty
            Dim fxlOut As XlsFile = Aldenor.Office.SwFlexCel.Application.NewWorkbook(strOutFile, 1, True)

            If fxlOut Is Nothing Then Return

            ' Copies one sheet from fxls and places it before sheet 1 of the new book.
            fxlOut.InsertAndCopySheets(intSheetToSave, 1, 1, fxls)

            ' Runs from the last sheet down so every sheet after the first is removed without
            ' shifting the indexes still to be visited.
            For intCount As Integer = fxlOut.SheetCount To 2 Step -1
                Aldenor.Office.SwFlexCel.Workbook.DeleteWorksheet(fxlOut, intCount)
            Next

            fxlOut.AllowOverwritingFiles = True
            fxlOut.Save(strFilePath, TFileFormats.Text, ","c)

        End Sub

        ''' <summary>
        ''' Set name of current worksheet
        ''' </summary>
        ''' <param name="fxls">FlexCel workbook object</param>
        ''' <param name="strName">New worksheet name</param>
        ''' <param name="intSheetIndex">Optional index of sheet to change name in. Pass 0 to use current worksheet (default)</param>
        ''' <param name="boolForceSheetNameChangeIfConflict">Change name of any worksheet already using that name. If set to
        ''' false (default), no name change occurs (and an exception may be thrown when attempting to save the workbook).</param>
        ''' <returns>Revised worksheet name</returns>
        ''' <remarks></remarks>
        Public Shared Function SetWorksheetName(ByVal fxls As XlsFile, ByVal strName As String, _
                Optional ByVal intSheetIndex As Integer = 0, Optional ByVal boolForceSheetNameChangeIfConflict As Boolean = False) As String

            If fxls Is Nothing Then Return String.Empty

            ' Strip illegal characters out of name
            strName = strName.Replace(":"c, "-"c).Replace("\"c, "-"c).Replace("/"c, "-"c).Replace("?"c, " "c).Replace("*"c, " "c).Replace("["c, "("c).Replace("]"c, ")"c)

            ' Truncate worksheet name to 31 characters
            strName = Left$(strName, 31)

            ' Names that are empty after stripping and truncation fall back to "Worksheet".
            If strName = "" Then strName = "Worksheet"

            ' Store original active sheet
            Dim intOriginalSheetIndex As Integer = 0

            Try

                ' Switch to the requested sheet if one was passed, otherwise use the active sheet
                If intSheetIndex > 0 AndAlso intSheetIndex <= fxls.SheetCount Then
                    intOriginalSheetIndex = fxls.ActiveSheet
                    fxls.ActiveSheet = intSheetIndex
                End If

                If boolForceSheetNameChangeIfConflict Then
                    'Rename any other sheet with the same name. They have to be different
                    For i As Integer = 1 To fxls.SheetCount
                        ' The sheet being renamed is skipped, so giving a sheet its current name
                        ' does not rename it.
                        If i = fxls.ActiveSheet Then Continue For
                        Dim strExistingSheetName As String = fxls.GetSheetName(i)
                        If String.Equals(strExistingSheetName, strName, StringComparison.OrdinalIgnoreCase) Then
                            ' Only the first clash is renamed. SetWorksheetNameToDefault calls
                            ' back without the force flag, so this does not recurse.
                            SetWorksheetNameToDefault(fxls, i)
                            Exit For
                        End If
                    Next
                End If

                'change the sheet name.
                fxls.SheetName = strName

                ' Restore original active sheet
                If intOriginalSheetIndex > 0 Then fxls.ActiveSheet = intOriginalSheetIndex

            Catch ex As Exception
                ' Error, exit with no return value
                If intOriginalSheetIndex > 0 Then fxls.ActiveSheet = intOriginalSheetIndex
                ' An empty return value signals failure, and the caller's active sheet is restored
                ' before returning.
                Return String.Empty
            End Try
            Return strName

        End Function

        ''' <summary>
        ''' Picks the lowest free "SheetN" name; with Sheet1 and Sheet3 taken, the sheet becomes
        ''' Sheet2.
        ''' </summary>
        Public Shared Sub SetWorksheetNameToDefault(ByVal fxlsSheet As XlsFile, ByVal intSheetIndex As Integer)
            If fxlsSheet Is Nothing OrElse intSheetIndex < 1 OrElse intSheetIndex > fxlsSheet.SheetCount Then Return
            Dim alSheets As List(Of String) = Workbook.GetSheetNames(fxlsSheet)
            Dim nCount As Integer = 1
            Dim strDef As String = "Sheet"

            ' List.Contains compares case-sensitively, so "sheet2" does not block "Sheet2".
            Do While alSheets.Contains(strDef & nCount.ToString)
                nCount += 1
            Loop
            'rename the sheet
            strDef &= nCount.ToString
            SetWorksheetName(fxlsSheet, strDef, intSheetIndex)
        End Sub

        Public Shared Sub GetUsedAreaVisible(ByVal fxls As XlsFile, ByRef intLeft As Integer, _
                ByRef intRight As Integer, ByRef intTop As Integer, ByRef intBottom As Integer, ByRef strError As String)
            ' Only columns holding data count; columns that carry only formatting are ignored.
            Dim intMaxX As Integer = fxls.ColCountOnlyData()
            Dim intMaxY As Integer = fxls.GetRowCount(fxls.ActiveSheet)

            'Max area
            For i As Integer = intMaxX To 1 Step -1
                If fxls.GetColHidden(i) = False Then
                    ' If every column is hidden, intRight keeps the value passed in.
                    intRight = i
                    Exit For
                End If
            Next
            For i As Integer = intMaxY To 1 Step -1
                If fxls.GetRowHidden(i) = False Then
                    intBottom = i
                    Exit For
                End If
            Next

            'Determine if columns to the right are either hidden or do not even exist as cells
            Dim intStartRow As Integer = 0
            ' Starts at the right edge and shrinks to the smallest first stored column found in
            ' any row.
            Dim intStartColumn As Integer = intRight

            For iRow As Integer = 1 To intBottom
                Dim intColCountInRow As Integer = fxls.ColCountInRow(iRow)

                'Ignore blank rows
                If intColCountInRow = 0 Then
                    Continue For
                End If

                If intStartRow = 0 Then intStartRow = iRow

                ' This is the column of the first stored cell in the row, which may hold only
                ' formatting.
                Dim intFirstColumn As Integer = fxls.ColFromIndex(iRow, 1)

                If intFirstColumn < intStartColumn Then intStartColumn = intFirstColumn
            Next

            If intStartRow = 0 Then
                ' A sheet with no stored cells gets its top set to its bottom.
                intStartRow = intBottom
            End If


            Dim intMinColFound As Integer = intRight
            Dim intMinRowFound As Integer = intBottom

            For iColCounter As Integer = intStartColumn To intRight
                If fxls.GetColHidden(iColCounter) = False Then
                    intMinColFound = iColCounter
                    Exit For
                End If
            Next

            'get top left
            For iRowCounter As Integer = intStartRow To intBottom
                If fxls.GetRowHidden(iRowCounter) = False Then
                    For iColCounter As Integer = intMinColFound To intRight
                        If fxls.GetColHidden(iColCounter) = False Then
                            ' The top row is the first visible row with non-empty text in a
                            ' visible column from intMinColFound onward.
                            If Cell.GetCellStringValue(fxls, iRowCounter, iColCounter) <> String.Empty Then
                                intMinRowFound = iRowCounter
                                Exit For
                            End If
                        End If
                    Next
                    ' The search ends once a row other than intBottom is found; if only intBottom
                    ' has text, it is kept as the default.
                    If intMinRowFound <> intBottom Then
                        Exit For
                    End If
                End If
            Next

            intLeft = intMinColFound
            intTop = intMinRowFound

        End Sub

        ''' <summary>
        ''' Get area of worksheet containing static values and formulas (eg., empty leading rows/columns cut out).
        ''' </summary>
        ''' <param name="fxls"></param>
        ''' <param name="intLeft"></param>
        ''' <param name="intRight"></param>
        ''' <param name="intTop"></param>
        ''' <param name="intBottom"></param>
        ''' <remarks></remarks>
        Public Shared Sub GetUsedArea(ByVal fxls As XlsFile, ByRef intLeft As Integer, _
                ByRef intRight As Integer, ByRef intTop As Integer, ByRef intBottom As Integer)
            intRight = fxls.GetColCount(fxls.ActiveSheet)
            ' The right edge counts only columns with data.
            intRight = fxls.ColCountOnlyData
            intBottom = fxls.GetRowCount(fxls.ActiveSheet)

            Dim intStartRow As Integer = 0
            Dim intStartColumn As Integer = intRight

            For iRow As Integer = 1 To intBottom
                Dim intColCountInRow As Integer = fxls.ColCountInRow(iRow)

                'Ignore blank rows
                If intColCountInRow = 0 Then
                    Continue For
                End If

                If intStartRow = 0 Then intStartRow = iRow

                Dim intFirstColumn As Integer = fxls.ColFromIndex(iRow, 1)

                ' The left edge is the smallest first stored column over all non-blank rows.
                If intFirstColumn < intStartColumn Then intStartColumn = intFirstColumn
            Next

            If intStartRow = 0 Then
                intStartRow = intBottom
            End If

            intLeft = intStartColumn
            intTop = intStartRow
        End Sub

        Public Shared Function GetUsedArea(ByVal fxls As XlsFile) As Rectangle
            Dim intLeft, intRight, intTop, intBottom As Integer
            GetUsedArea(fxls, intLeft, intRight, intTop, intBottom)
            ' Width and height are differences, not counts: columns 2 to 5 and rows 1 to 10 give
            ' Rectangle(2, 1, 3, 9), whose Right is 5 and Bottom is 10.
            Return New Rectangle(intLeft, intTop, intRight - intLeft, intBottom - intTop)
        End Function

        Public Shared Sub AutoFitColumns(ByVal fxlSheet As XlsFile, Optional ByVal intMaxWidth As Integer = -1, Optional ByVal boolDontUnhide As Boolean = False)

            Dim intFirstCol, intLastCol, intFirstRow, intLastRow As Integer
            ' Columns left of the used area are not resized.
            GetUsedArea(fxlSheet, intFirstCol, intLastCol, intFirstRow, intLastRow)

            For intCount As Integer = intFirstCol To intLastCol
                AutoFitColumn(fxlSheet, intCount, intMaxWidth, boolDontUnhide)
            Next
        End Sub

        Public Shared Sub AutoFitColumn(ByVal fxlsheet As XlsFile, ByVal intColumn As Integer, Optional ByVal intMaxWidth As Integer = -1, Optional boolDontUnhide As Boolean = False)
            Try
                ' Don't touch columns that are hidden
                If boolDontUnhide AndAlso fxlsheet.GetColWidth(intColumn) = 0 Then Return

                ' False keeps text cells in the measurement, and 1.1 widens the fitted width by
                ' 10%.
                fxlsheet.AutofitCol(intColumn, False, 1.1)

                ' The width is converted to Excel's character units; SafeCast gives 0 if the
                ' conversion fails.
                Dim intNumberOfCharacters As Integer = Aldenor.Types.SwInteger.SafeCast(fxlsheet.GetColWidth(intColumn) / ExcelMetrics.ColMult(fxlsheet), 0)
                If intMaxWidth > 0 AndAlso intNumberOfCharacters > intMaxWidth Then
                    ' The cap only narrows a column; columns already under intMaxWidth keep their
                    ' fitted width.
                    Aldenor.Office.SwFlexCel.Column.SetColumnWidth(fxlsheet, intColumn, intMaxWidth, True)
                End If
            Catch ex As Exception
                ' For debugging purposes, trap exception
            End Try
        End Sub

        Public Shared Sub DuplicateWorksheet(ByVal xlsSource As XlsFile, ByVal strNewWorksheetName As String, Optional ByVal boolAddToEnd As Boolean = True)
            If Not boolAddToEnd Then
                xlsSource.InsertAndCopySheets(xlsSource.ActiveSheet, 1, 1)
                ' The new sheet sits at position 1, so it is made active before it is renamed.
                xlsSource.ActiveSheet = 1
                SetWorksheetName(xlsSource, strNewWorksheetName, 1)
            Else
                xlsSource.InsertAndCopySheets(xlsSource.ActiveSheet, xlsSource.SheetCount + 1, 1)
                ' The new sheet is last, so SheetCount is its index.
                xlsSource.ActiveSheet = xlsSource.SheetCount
                SetWorksheetName(xlsSource, strNewWorksheetName, xlsSource.SheetCount)
            End If


        End Sub

        ' Returns an list of tuplees containing the row, column and style (as TFlxFormat)
        ' of all cells whose parent style is "Currency" (or "Accounting", if requested).
        Public Shared Function GetListOfCurrencyCells(ByVal xlsSource As XlsFile, ByVal boolIncludeAccountingFormat As Boolean) As List(Of Tuple(Of Integer, Integer, TFlxFormat))
            Dim tpList As New List(Of Tuple(Of Integer, Integer, TFlxFormat))

            ' Get area of used cells
            Dim rctUsedArea As Rectangle = GetUsedArea(xlsSource)

            ' Iterate through used area for cells with the currency style
            For x As Integer = rctUsedArea.Top To rctUsedArea.Bottom
                ' Here x is the row and y is the column; Rectangle.Bottom and Right equal the last
                ' row and column, so both loops include the edges.
                For y As Integer = rctUsedArea.Left To rctUsedArea.Right
                    Dim cellFormat As TFlxFormat = Office.SwFlexCel.Cell.GetCellFormat(xlsSource, x, y)
                    If cellFormat.NotNullParentStyle.Equals("Currency", StringComparison.OrdinalIgnoreCase) _
                           OrElse (boolIncludeAccountingFormat AndAlso cellFormat.NotNullParentStyle.Equals("Accounting", StringComparison.OrdinalIgnoreCase)) Then
                        ' Each tuple holds (row, column, format).
                        tpList.Add(New Tuple(Of Integer, Integer, TFlxFormat)(x, y, cellFormat))
                    End If
                Next
            Next
            Return tpList

        End Function

#End Region ' Worksheet Level

#Region " Worksheet Properties "

        ''' <summary>
        ''' Set print titles for worksheet - here only the first rows, repeated on each printed page
        ''' </summary>
        ''' <param name="fxlBook">Workbook to update</param>
        ''' <param name="intNumberOfRows">Number of rows to repeat as print titles</param>
        ''' <remarks></remarks>
        Public Shared Sub SetPrintTitleRows(ByVal fxlBook As XlsFile, ByVal intNumberOfRows As Integer)
            If fxlBook Is Nothing Then Return
            Dim strPrintTitleRows As String = String.Empty

            ' 3 rows gives "$1:$3"; 0 or less leaves the formula empty.
            If intNumberOfRows > 0 Then strPrintTitleRows = String.Format("$1:${0}", intNumberOfRows)
            Dim strNamedRangeName As String = TXlsNamedRange.GetInternalName(InternalNameRange.Print_Titles)
            ' The name is local to the active sheet, so only that sheet's print titles change.
            Dim xlsNamedRange As New TXlsNamedRange(strNamedRangeName, fxlBook.ActiveSheet, 0, strPrintTitleRows)
            fxlBook.SetNamedRange(xlsNamedRange)
        End Sub

#End Region ' Worksheet Properties


    End Class


End Namespace
