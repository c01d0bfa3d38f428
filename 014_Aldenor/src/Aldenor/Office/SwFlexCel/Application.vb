' Creates, opens and compares FlexCel workbooks, turns CSV text and DataTables into formatted
' workbooks, and fills tagged templates with parameter values. Errors travel back through a ByRef
' strError string: callers test it against String.Empty after each call and return Nothing once it
' holds text, so NewWorkbook, OpenWorkbook and OpenCsvFromString are the building blocks of the
' higher-level functions. CSV text becomes a workbook only by being written to a file on disk that
' OpenCsvFromString then loads as comma-separated text and gives the Calibri 11 default format.
' The comparison builds its report as CSV text in a StringBuilder and reloads it as a workbook.
' Comparison and multi-table building leave ActiveSheet changed on the books they touch, while tag
' replacement restores it.
Option Explicit On
Option Strict On

Imports FlexCel.Core
Imports FlexCel.XlsAdapter

Namespace Aldenor.Office.SwFlexCel

    Public Class Application
        ''' <summary>
        ''' A sheet count below 1 is raised to 1, so NewWorkbook(err, 0) gives a one-sheet book. On
        ''' success strError is left untouched, so callers must pass it in empty for their
        ''' String.Empty checks to mean success.
        ''' </summary>
        Public Shared Function NewWorkbook(ByRef strError As String, Optional intSheetCount As Integer = 1, Optional boolUseStandardExcelFormtting As Boolean = True) As XlsFile
            Try
                If intSheetCount < 1 Then intSheetCount = 1
                Dim fxlsBook As New XlsFile()
                fxlsBook.NewFile(intSheetCount)
                If boolUseStandardExcelFormtting Then
                    SetWookbookToDefaultFormat(fxlsBook)
                End If
                Return fxlsBook
            Catch ex As Exception
                strError = String.Format("Unable to create file: {0}", ex.Message)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Changes the workbook's default cell format in place: it reads the format at
        ''' DefaultFormatId, sets Calibri at 220 twentieths of a point (11 pt), fixes the default
        ''' row height and writes the format back under the same id. A Nothing book and any
        ''' exception are ignored silently, so a caller cannot tell whether it applied.
        ''' </summary>
        Public Shared Sub SetWookbookToDefaultFormat(ByVal fxlBook As XlsFile)
            If fxlBook Is Nothing Then Exit Sub
            Try
                Dim intFormatCode As Integer = fxlBook.DefaultFormatId
                Dim tFormat As TFlxFormat = fxlBook.GetDefaultFormat
                tFormat.Font.Name = "Calibri"
                tFormat.Font.Size20 = 20 * 11
                ' Automatic row height is switched off so that the fixed default height set next
                ' is the one rows use.
                fxlBook.DefaultRowHeightAutomatic = False
                ' 15 points times 20 gives 300, the height in twentieths of a point that FlexCel
                ' row heights use.
                fxlBook.DefaultRowHeight = Types.SwInteger.SafeCast(15 * 20.0, 300)
                fxlBook.SetFormat(intFormatCode, tFormat)
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' The same Not boolReadOnly value goes to the constructor and to AllowOverwritingFiles, so
        ''' a read-only open also forbids saving over existing files.
        ''' </summary>
        Public Shared Function OpenWorkbook(strFileName As String, boolReadOnly As Boolean, ByRef strError As String) As XlsFile
            Try
                Dim fxlBook As New XlsFile(strFileName, Not boolReadOnly)
                fxlBook.AllowOverwritingFiles = Not boolReadOnly
                Return fxlBook
            Catch ex As Exception
                strError = String.Format("Unable to open workbook: {0}", ex.Message)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The CSV text is first written to strTempFileName and then loaded as comma-separated
        ''' text. The file is left on disk here, so deleting it is up to the caller. A write failure
        ''' returns its message before any workbook is made.
        ''' </summary>
        Public Shared Function OpenCsvFromString(ByVal strCsv As String, strTempFileName As String, ByRef strError As String) As XlsFile
            ' strError is assigned outright, so any text the caller passed in is replaced by the
            ' write result.
            strError = IO.SwFile.FileWriteAll(strTempFileName, strCsv)
            If strError <> String.Empty Then
                Return Nothing
            End If

            Dim fxlBook As New XlsFile
            Try
                ' TFileFormats.Text with a comma delimiter parses the file as CSV, and the two 1s
                ' place the data from row 1, column 1.
                fxlBook.Open(strTempFileName, TFileFormats.Text, ","c, 1, 1, Nothing)
                SetWookbookToDefaultFormat(fxlBook)
            Catch ex As Exception
                strError = ex.Message
                Return Nothing
            End Try
            Return fxlBook
        End Function

        ''' <summary>
        ''' Both books are opened with boolReadOnly False and handed to the XlsFile overload. Each
        ''' step stops on a non-empty strError, so the caller sees the first failure's message.
        ''' </summary>
        Public Shared Function CompareExcelFiles(strPath1 As String, strPath2 As String, ByRef strError As String) As XlsFile
            Dim fxlsFile1 As XlsFile = OpenWorkbook(strPath1, False, strError)
            If strError <> String.Empty Then Return Nothing

            Dim fxlsFile2 As XlsFile = OpenWorkbook(strPath2, False, strError)
            If strError <> String.Empty Then Return Nothing

            Dim fxlsComparisonBook As XlsFile = CompareExcelFiles(fxlsFile1, fxlsFile2, strError)
            If strError <> String.Empty Then Return Nothing

            Return fxlsComparisonBook
        End Function

        ''' <summary>
        ''' Writes one CSV line per difference between the two books, matching each sheet of book 1
        ''' to the sheet of book 2 that has the same name; sheets that exist only in book 2 are
        ''' never visited. For each matched sheet it checks row heights and hidden flags, cell text,
        ''' and then column widths and format details. It then turns the CSV into a workbook with a
        ''' bold header row and a sheet named Comparison.
        ''' </summary>
        Public Shared Function CompareExcelFiles(fxlsFile1 As XlsFile, fxlsFile2 As XlsFile, ByRef strError As String, Optional boolShowAtEnd As Boolean = False) As XlsFile
            Dim sb As New Text.StringBuilder()
            ' Header row: Tab, Cell, then the two file names. Cell differences follow this
            ' four-field layout, while row and column differences write five fields.
            sb.AppendLine(String.Format("Tab,Cell,{0},{1}", IO.SwFile.FileSpecFileName(fxlsFile1.ActiveFileName), IO.SwFile.FileSpecFileName(fxlsFile2.ActiveFileName)))

            For intSheetNumber As Integer = 1 To fxlsFile1.SheetCount
                fxlsFile1.ActiveSheet = intSheetNumber
                Try
                    ' A name that book 2 lacks raises an exception here, and the catch records the
                    ' missing sheet and moves on to the next one.
                    fxlsFile2.ActiveSheetByName = fxlsFile1.SheetName
                Catch ex As Exception
                    sb.AppendLine(String.Format("{0},NOT FOUND IN BOOK 2", fxlsFile1.SheetName))
                    Continue For
                End Try
                sb.AppendLine(String.Format("{0},Comparing...", fxlsFile1.SheetName))

                Dim intMaxCol As Integer = 0
                Dim intMaxRow As Integer = 0
                ' The row and column bounds for every check below come from book 1's used area
                ' only.
                Worksheet.GetUsedArea(fxlsFile1, 0, intMaxCol, 0, intMaxRow)

                ' Row checks run five rows past the last used row: a used area ending at row 20
                ' checks rows 1 to 25, so height or hidden-state changes just below the data are
                ' caught.
                Dim intTotalRows As Integer = intMaxRow + 5
                For intRow As Integer = 1 To intTotalRows
                    Dim db1H As Double = fxlsFile1.GetRowHeight(intRow)
                    Dim db2H As Double = fxlsFile2.GetRowHeight(intRow)
                    Dim bol1V As Boolean = fxlsFile1.GetRowHidden(intRow)
                    Dim bol2V As Boolean = fxlsFile2.GetRowHidden(intRow)
                    If Types.SwDouble.AreNotEqualOrCloseEnough(db1H, db2H) Then
                        'didn't filp properly
                        sb.AppendLine(String.Format("{0},Row {1}, {2}, {3}, Different Heights",
                                                fxlsFile1.SheetName, intRow, db1H, db2H))
                    End If

                    If bol1V <> bol2V Then
                        'didn't filp properly
                        sb.AppendLine(String.Format("{0},Row {1}, {2}, {3}, Different Visibility",
                                                fxlsFile1.SheetName, intRow, bol1V, bol2V))
                    End If
                Next

                Dim intTotalColumns As Integer = intMaxRow + 5
                For intCol As Integer = 1 To intTotalColumns
                    For intRow As Integer = 1 To intMaxCol
                        Dim str1 As String = Cell.GetCellStringValue(fxlsFile1, intCol, intRow)
                        Dim str2 As String = Cell.GetCellStringValue(fxlsFile2, intCol, intRow)
                        ' Each differing value adds a line with the sheet name, the address built
                        ' by GetR1C1, the book 1 value and the book 2 value.
                        If str1 <> str2 Then
                            sb.AppendLine(String.Format("{0},{1},{2},{3}", fxlsFile1.SheetName, Aldenor.Office.SwExcel.Cell.GetR1C1(intCol, intRow), str1, str2))
                        End If
                    Next
                Next

                'column widths
                For intCol As Integer = 1 To intMaxCol
                    ' Each width is divided by its own book's ColMult, so the two widths are
                    ' compared on a common scale even when the books' default fonts differ.
                    Dim db1W As Double = fxlsFile1.GetColWidth(intCol) / FlexCel.Core.ExcelMetrics.ColMult(fxlsFile1)
                    Dim db2W As Double = fxlsFile2.GetColWidth(intCol) / FlexCel.Core.ExcelMetrics.ColMult(fxlsFile2)
                    ' Formats are fetched through the column's format index. A Nothing on either
                    ' side skips every format check for that column.
                    Dim objFmt1 As TFlxFormat = fxlsFile1.GetFormat(fxlsFile1.GetColFormat(intCol))
                    Dim objFmt2 As TFlxFormat = fxlsFile2.GetFormat(fxlsFile2.GetColFormat(intCol))

                    If Types.SwDouble.AreNotEqualOrCloseEnough(db1W, db2W) Then
                        'didn't filp properly
                        sb.AppendLine(String.Format("{0},Column {1}, {2}, {3}, Different Widths",
                                                fxlsFile1.SheetName, intCol, db1W, db2W))
                    End If

                    If objFmt1 IsNot Nothing AndAlso objFmt2 IsNot Nothing Then
                        ' Escaped spaces are made plain on both sides before comparing, so 0\ %
                        ' and 0 % count as equal, and the report shows the unescaped form.
                        If objFmt1.Format.Replace("\ ", " ") <> objFmt2.Format.Replace("\ ", " ") Then
                            'didn't filp properly
                            sb.AppendLine(String.Format("{0},Column {1}, {2}, {3}, Different Formats",
                                                    fxlsFile1.SheetName, intCol, objFmt1.Format.Replace("\ ", " "), objFmt2.Format.Replace("\ ", " ")))
                        End If

                        ' Font.Style is a set of flags, so any difference in the combination of
                        ' bold, italic and other styles is reported, not just bold.
                        If objFmt1.Font.Style <> objFmt2.Font.Style Then
                            'didn't filp properly
                            sb.AppendLine(String.Format("{0},Column {1}, {2}, {3}, Different Font Styles",
                                                    fxlsFile1.SheetName, intCol, objFmt1.Font.Style.ToString, objFmt2.Font.Style.ToString))
                        End If

                        If objFmt1.Hidden <> objFmt2.Hidden Then
                            'didn't filp properly
                            sb.AppendLine(String.Format("{0},Column {1}, {2}, {3}, Different Visibility",
                                                    fxlsFile1.SheetName, intCol, objFmt1.Hidden.ToString, objFmt2.Hidden.ToString))
                        End If

                        If objFmt1.HAlignment <> objFmt2.HAlignment Then
                            'didn't filp properly
                            sb.AppendLine(String.Format("{0},Column {1}, {2}, {3}, Different Horizontal Alignment",
                                                    fxlsFile1.SheetName, intCol, objFmt1.HAlignment.ToString, objFmt2.HAlignment.ToString))
                        End If

                        If objFmt1.VAlignment <> objFmt2.VAlignment Then
                            'didn't filp properly
                            sb.AppendLine(String.Format("{0},Column {1}, {2}, {3}, Different Vertical Alignment",
                                                    fxlsFile1.SheetName, intCol, objFmt1.VAlignment.ToString, objFmt2.VAlignment.ToString))
                        End If

                        If objFmt1.WrapText <> objFmt2.WrapText Then
                            'didn't filp properly
                            sb.AppendLine(String.Format("{0},Column {1}, {2}, {3}, Different Wrap Text Value",
                                                    fxlsFile1.SheetName, intCol, objFmt1.WrapText.ToString, objFmt2.WrapText.ToString))
                        End If
                    End If
                Next
            Next


            ' The report CSV goes to a fixed directory. If the previous report there cannot be
            ' deleted, GetUniqueFileNameForSave supplies another name in the same directory.
            Dim strDirectory As String = "C:\Temp\"
            Dim strFileName As String = "Excel Comparison.csv"
            Dim boolSuccess As Boolean = IO.SwFile.FileDelete(strDirectory & strFileName)
            If Not boolSuccess Then
                strFileName = IO.SwFile.GetUniqueFileNameForSave(strDirectory, "Excel Comparison.csv")
            End If
            Dim strFullPath As String = strDirectory & strFileName
            ' The CSV is reloaded so the report comes back as a workbook, and the file at
            ' strFullPath stays on disk.
            Dim fxlsComparisonBook As XlsFile = OpenCsvFromString(sb.ToString(), strFullPath, strError)

            If strError <> String.Empty Then
                Return Nothing
            End If

            ' The report is styled in this order: bold first row, auto-fit on every sheet with 150
            ' passed as the limit, then the sheet is renamed.
            ManualReports.CsvBoldHeadingRow(fxlsComparisonBook, 1, True)
            Workbook.AutoFitColumnsOnAllSheets(fxlsComparisonBook, 150)
            Worksheet.SetWorksheetName(fxlsComparisonBook, "Comparison")

            Return fxlsComparisonBook
        End Function

        ''' <summary>
        ''' Merges an array of files into a single xlsx file
        ''' </summary>
        ''' <returns></returns>
        Private Function GetMergedFlexcelFiles(listPaths As List(Of String), ByRef strError As String, Optional fxlOutputBook As XlsFile = Nothing) As XlsFile
            ' Copies every sheet of each input book into the output book in list order, then runs
            ' DeleteDefaultWorksheets on the result. An empty list returns fxlOutputBook as given,
            ' which is Nothing when none was passed. Any failure returns Nothing, dropping sheets
            ' already copied. As an instance member, it needs an Application object to be called.
            Try
                If listPaths.Count = 0 Then Return fxlOutputBook
                If fxlOutputBook Is Nothing Then
                    fxlOutputBook = NewWorkbook(strError)
                    If strError <> String.Empty Then GoTo ErrorExit
                End If

                For Each strFilePath As String In listPaths
                    Dim fxlInput1 As XlsFile = OpenWorkbook(strFilePath, False, strError)
                    If strError <> String.Empty Then GoTo ErrorExit

                    ' Copies source sheets 1 through fxlInput1.SheetCount, with the output's
                    ' current SheetCount as the destination position; a 3-sheet input copies
                    ' sheets 1 to 3.
                    fxlOutputBook.InsertAndCopySheets(1, fxlOutputBook.SheetCount, fxlInput1.SheetCount, fxlInput1)
                Next

                Workbook.DeleteDefaultWorksheets(fxlOutputBook)

                Return fxlOutputBook
            Catch ex As Exception
                strError = String.Format("Unable to merge files: {0}", ex.Message)
            End Try

ErrorExit:
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds the sheet cell by cell: column names go in row 1, then one row per DataRow from
        ''' row 2, so a 10-row table fills rows 2 to 11. The book is saved to strSaveAsFileName and,
        ''' when asked, started through SwProcess.Start. A Nothing table or an empty file name
        ''' returns Nothing without setting strError.
        ''' </summary>
        Public Shared Function OpenWorkbookFromDataTable(dt As DataTable, strSaveAsFileName As String, strWorksheetTabName As String, boolMakeVisible As Boolean, ByRef strError As String, Optional boolFormatAllTextColumnsAsFormulas As Boolean = False) As XlsFile
            Dim fx As XlsFile
            If dt Is Nothing Then
                Return Nothing
            End If

            If strSaveAsFileName Is Nothing OrElse strSaveAsFileName = String.Empty Then
                Return Nothing
            End If

            fx = NewWorkbook(strError)
            If strError <> String.Empty Then
                GoTo ErrorExit
            End If

            ' The bold format for row 1 is set before any headings are written into the new book's
            ' active sheet.
            Range.SetRowBold(fx, 1, True)
            Dim lsColumnNames As List(Of String) = Data.SwDataTable.GetColumnNamesAsStringList(dt)
            Dim intColumn As Integer = 1
            For Each strColumnName As String In lsColumnNames
                Cell.SetCellValue(fx, 1, intColumn, strColumnName)
                intColumn += 1
            Next

            Dim intRow As Integer = 2
            For Each dr As DataRow In dt.Rows
                intColumn = 1
                For Each strColumnName As String In lsColumnNames
                    ' Each value is looked up by column name, so the column order follows
                    ' GetColumnNamesAsStringList.
                    Cell.SetCellValueForObject(fx, intRow, intColumn, dr.Item(strColumnName))
                    intColumn += 1
                Next
                intRow += 1
            Next

            If strWorksheetTabName <> String.Empty Then
                Worksheet.SetWorksheetName(fx, strWorksheetTabName)
            End If

            Range.AutoFitColumns(fx, 1, dt.Columns.Count, 150)
            strError = Workbook.SaveAs(fx, strSaveAsFileName, True, strSaveAsFileName)
            If strError <> String.Empty Then
                GoTo ErrorExit
            End If

            If boolMakeVisible Then
                SwProcess.Start(strSaveAsFileName, strError)
                If strError <> String.Empty Then GoTo ErrorExit
            End If

            Return fx

ErrorExit:
            Return Nothing
        End Function

        ''' <summary>
        ''' Goes through CSV: the table is written as CSV text to strTempFileName and reloaded,
        ''' given a bold header row and fitted columns, and then saved under strSaveAsFileName after
        ''' UpgradeFileNameToXlsxIfPossible has adjusted that name.
        ''' </summary>
        Public Shared Function OpenWorkbookFromDataTable(dt As DataTable, strTempFileName As String, strSaveAsFileName As String, strWorksheetTabName As String, boolMakeVisible As Boolean, ByRef strError As String) As XlsFile
            Dim fx As XlsFile
            If strSaveAsFileName Is Nothing OrElse strSaveAsFileName = String.Empty Then
                Return Nothing
            End If

            strSaveAsFileName = Workbook.UpgradeFileNameToXlsxIfPossible(strSaveAsFileName)
            Dim strFileContents As String = Data.SwDataTable.ToCsvString(dt)
            fx = OpenCsvFromString(strFileContents, strTempFileName, strError)
            If strError <> String.Empty Then GoTo ErrorExit
            Range.SetRowBold(fx, 1, True)
            Range.AutoFitColumns(fx, 1, dt.Columns.Count, 150)
            If strWorksheetTabName <> String.Empty Then
                Worksheet.SetWorksheetName(fx, strWorksheetTabName)
            End If

            If strSaveAsFileName <> String.Empty Then
                strError = Workbook.SaveAs(fx, strSaveAsFileName)
                ' When the temp and save names are the same, the file just saved is the temp file,
                ' so it is kept rather than deleted.
                If strTempFileName <> strSaveAsFileName Then
                    IO.SwFile.FileDelete(strTempFileName)
                Else
                    strSaveAsFileName = strTempFileName
                End If
            End If

            If boolMakeVisible Then
                SwProcess.Start(strSaveAsFileName, strError)

                If strError <> String.Empty Then GoTo ErrorExit
            End If

            Return fx

ErrorExit:
            Return Nothing
        End Function

        ''' <summary>
        ''' Each DataTable becomes one sheet: it is turned into CSV text, loaded through a temp .csv
        ''' file, named, saved once to a temp .xlsx, and copied into a new book, where its header
        ''' row is bolded and its columns fitted with intMaxAutoFitWidth. Tab names are matched to
        ''' tables by index. After the loop the default sheets are removed, the temp .xlsx is
        ''' deleted, and the book is saved and, when asked, opened.
        ''' </summary>
        Public Shared Function OpenWorkbookFromDataTables(listDt As List(Of DataTable), strTempFileName As String, strSaveAsFileName As String, listWorksheetTabNames As List(Of String), boolMakeVisible As Boolean, ByRef strError As String, Optional intMaxAutoFitWidth As Integer = 1500) As XlsFile
            ' Both temp names are built from the same base with StrEnsureSuffix, one ending in
            ' .csv and one in .xlsx.
            Dim strTempCsvFileName As String = Types.SwString.StrEnsureSuffix(strTempFileName, ".csv")
            strTempFileName = Types.SwString.StrEnsureSuffix(strTempFileName, ".xlsx")

            Dim fx As XlsFile = NewWorkbook(strError)
            If strError <> String.Empty Then GoTo ErrorExit

            Dim intSheet As Integer = 1

            ' An empty list returns Nothing with strError still empty, although a new book has
            ' already been created.
            If listDt.Count = 0 Then
                Return Nothing
            End If

            ' The padding changes the caller's list: with 3 tables and 1 name, two empty strings
            ' are appended, so tables 2 and 3 get empty tab names.
            If listWorksheetTabNames.Count < listDt.Count Then
                'we need to add some names.
                listWorksheetTabNames.AddRange(Types.SwList.Repeat(String.Empty, (listDt.Count - listWorksheetTabNames.Count)))
            End If

            For intTable As Integer = 0 To listDt.Count - 1
                Dim strFileContents As String = Data.SwDataTable.ToCsvString(listDt.Item(intTable), False, Nothing, True)
                Dim fx2 As XlsFile = OpenCsvFromString(strFileContents, strTempCsvFileName, strError)
                If strError <> String.Empty OrElse fx2 Is Nothing Then GoTo ErrorExit
                Worksheet.SetWorksheetName(fx2, listWorksheetTabNames.Item(intTable), fx2.SheetCount)

                'save as an XLSX
                IO.SwFile.FileDelete(strTempFileName)
                Workbook.SaveAs(fx2, strTempFileName)
                IO.SwFile.FileDelete(strTempCsvFileName)

                'now we need to copy everything onto Fx
                Workbook.CopyWorksheet(fx2, fx)
                ' The name, the ActiveSheet and the bold and auto-fit calls that follow all target
                ' the last sheet, fx.SheetCount.
                Worksheet.SetWorksheetName(fx, listWorksheetTabNames.Item(intTable), fx.SheetCount)
                fx.ActiveSheet = fx.SheetCount
                ManualReports.CsvBoldHeadingRow(fx, 1, True)

                Range.AutoFitColumns(fx, 1, listDt(intTable).Columns.Count, intMaxAutoFitWidth)
            Next
            Workbook.DeleteDefaultWorksheets(fx)

            IO.SwFile.FileDelete(strTempFileName)

            If strSaveAsFileName <> String.Empty Then
                strError = Workbook.SaveAs(fx, strSaveAsFileName)
                If strError <> String.Empty Then
                    GoTo ErrorExit
                End If
            End If

            ' With no save name, the book is saved to the temp .xlsx path, which was deleted
            ' earlier in this method, and that file is opened.
            If boolMakeVisible Then
                If strSaveAsFileName <> String.Empty Then
                    Process.Start(strSaveAsFileName)
                Else
                    strError = Workbook.SaveAs(fx, strTempFileName)
                    If strError <> String.Empty Then
                        GoTo ErrorExit
                    End If
                    Process.Start(strTempFileName)
                End If
            End If

' Success also falls through this label, so the result depends only on whether strError is empty.
ErrorExit:


            If strError <> String.Empty Then Return Nothing
            Return fx
        End Function

        ''' <summary>
        ''' Opens the template with boolReadOnly True and delegates to the XlsFile overload. Unlike
        ''' the other openers, it returns whatever book it holds even after a failure, so callers
        ''' must check strError rather than test for Nothing.
        ''' </summary>
        Public Shared Function OpenFlexcelAndReplaceAllTagsWithValues(ByVal strFileName As String, ByVal params As SwParameterCollection,
                                                                  ByRef strError As String, Optional ByVal boolShowExcel As Boolean = False,
                                                                  Optional ByVal strSaveAsFullPath As String = "", Optional ByVal boolParmsFormatedWithBraces As Boolean = False) As XlsFile

            Dim fxlsFile As XlsFile = Nothing
            Try
                If strFileName = String.Empty Then strError = "No filename was set." : GoTo ErrorExit
                fxlsFile = OpenWorkbook(strFileName, True, strError)
                If fxlsFile Is Nothing OrElse strError <> String.Empty Then GoTo ErrorExit

                fxlsFile = OpenFlexcelAndReplaceAllTagsWithValues(fxlsFile, params, strError, boolShowExcel, strSaveAsFullPath, boolParmsFormatedWithBraces)
                If strError <> String.Empty Then GoTo ErrorExit

            Catch ex As Exception
                strError = "Unable to replace values: " & ex.Message
            End Try
ErrorExit:
            Return fxlsFile
        End Function

        ''' <summary>
        ''' Works through every sheet and every parameter, repeatedly searching for the parameter's
        ''' tag and writing its value into each cell found through SetCellValue. The active sheet is
        ''' restored afterwards, and the book is then saved and, when asked, opened. A Nothing book
        ''' or params returns the book unchanged with no error.
        ''' </summary>
        Public Shared Function OpenFlexcelAndReplaceAllTagsWithValues(ByVal fxlBook As XlsFile, ByVal params As SwParameterCollection,
                                                                  ByRef strError As String, Optional ByVal boolShowExcel As Boolean = False,
                                                                  Optional ByRef strSaveAsFullPath As String = "", Optional ByVal boolParmsFormatedWithBraces As Boolean = False) As XlsFile

            If fxlBook Is Nothing OrElse params Is Nothing Then Return fxlBook
            Try
                Dim intStartingSheet As Integer = fxlBook.ActiveSheet
                Dim intSheetCount As Integer = fxlBook.SheetCount
                For intSheet As Integer = 1 To intSheetCount
                    fxlBook.ActiveSheet = intSheet
                    For Each param As SwParameter In params
                        Dim strSearchText As String = param.ParameterName
                        If boolParmsFormatedWithBraces Then
                            ' A parameter named Total is searched for as {Total} here and as
                            ' <Total> otherwise.
                            strSearchText = "{" & strSearchText & "}"
                        Else
                            strSearchText = "<" & strSearchText & ">"
                        End If
                        Dim strFindWith As String = Types.SwString.StrLeft(param.ParameterValue, 254) 'StringCell only allow 255 char

                        'replace
                        Try
                            ' An exception from Find or SetCellValue is swallowed for this
                            ' parameter only, and replacement goes on with the next one.
                            Dim caStart As TCellAddress = Nothing
                            Do
                                ' The previous hit is passed in as the starting address for the
                                ' next search, and a Nothing result ends the loop.
                                caStart = fxlBook.Find(strSearchText, Nothing, caStart, False, True, False, True)
                                If caStart IsNot Nothing Then
                                    Cell.SetCellValue(fxlBook, caStart.Row, caStart.Col, strFindWith, strError)
                                    ' A SetCellValue error jumps straight to the exit, skipping
                                    ' the ActiveSheet restore and the save.
                                    If strError <> String.Empty Then GoTo ErrorExit
                                End If
                            Loop While caStart IsNot Nothing
                        Catch ex As Exception

                        End Try
                    Next
                Next
                fxlBook.ActiveSheet = intStartingSheet

                If strSaveAsFullPath <> String.Empty Then
                    strError = Workbook.SaveAs(fxlBook, strSaveAsFullPath, True, strSaveAsFullPath)
                    If strError <> String.Empty Then GoTo ErrorExit
                End If

                ' The book is opened for viewing only when a save path was given to this call.
                If boolShowExcel AndAlso strSaveAsFullPath <> String.Empty Then
                    Process.Start(strSaveAsFullPath)
                End If

            Catch ex As Exception
                strError = "Unable to replace values: " & ex.Message
            End Try

ErrorExit:
            Return fxlBook
        End Function

    End Class

End Namespace
