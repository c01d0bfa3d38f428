Imports System.Drawing
Imports FlexCel.Core
Imports FlexCel.Report
Imports FlexCel.XlsAdapter
Imports Aldenor.IO
Imports Aldenor.Types.SwString

Namespace Aldenor.Office.SwFlexCel

    ''' <summary>
    ''' Functions for operating on FlexCel Workbooks
    ''' </summary>
    Public Class Workbook

#Region " Workbook Level "

        ''' <summary>
        ''' Auto fit all the columns with data on all the sheets
        ''' </summary>
        ''' <param name="fxlBook">XLS workbook</param>
        ''' <param name="intMaxWidth">Ignored if = -1 (default). Can be used to set a maximum column width in 
        ''' 'number of characters' (Excel's column width unit) instead of default.</param>
        ''' <param name="boolDontUnhide">Do not change columns where GetColWidth returns 0</param>
        ''' <remarks></remarks>
        Public Shared Sub AutoFitColumnsOnAllSheets(ByVal fxlBook As XlsFile, Optional ByVal intMaxWidth As Integer = -1, Optional ByVal boolDontUnhide As Boolean = False)
            ' Worksheet.AutoFitColumns works only on the active sheet, so each sheet is made
            ' active in turn and the caller's sheet is restored afterwards.
            Dim intSaveActiveSheet As Integer = fxlBook.ActiveSheet
            Dim intSheetCount As Integer = fxlBook.SheetCount
            For intCount As Integer = 1 To intSheetCount
                fxlBook.ActiveSheet = intCount
                Office.SwFlexCel.Worksheet.AutoFitColumns(fxlBook, intMaxWidth, boolDontUnhide)
            Next
            fxlBook.ActiveSheet = intSaveActiveSheet
        End Sub

        ''' <summary>
        ''' Delete any empty default worksheets (the ones with no name)
        ''' </summary>
        ''' <param name="fxlsBook">XLS workbook</param>
        ''' <remarks></remarks>
        Public Shared Sub DeleteDefaultWorksheets(ByVal fxlsBook As XlsFile)

            Try

                ' A book with a single sheet is left as is, since a workbook must keep at least
                ' one sheet.
                If fxlsBook Is Nothing OrElse fxlsBook.SheetCount = 1 Then Return

                Dim OriginalActiveSheet As String = fxlsBook.SheetName

                Dim intSheetCount As Integer = fxlsBook.SheetCount

                ' Sheets are walked from the last one down, so deleting sheet i does not shift the
                ' indexes still to be visited.
                For i As Integer = intSheetCount To 1 Step -1

                    ' Can't delete last sheet
                    If fxlsBook.SheetCountVisible = 1 Then Exit For

                    ' Set sheet index
                    fxlsBook.ActiveSheet = i

                    ' Get sheet name
                    Dim strSheetName As String = fxlsBook.SheetName

                    ' This is a 'default' sheet name created by Excel
                    If strSheetName.StartsWith("Sheet") AndAlso IsNumeric(Mid(strSheetName, 6)) = True Then

                        ' Check to make certain there is no data on this user - created sheet
                        Dim rctUsedArea As Rectangle = Office.SwFlexCel.Worksheet.GetUsedArea(fxlsBook)

                        ' A used area with zero width or height is treated as empty, and so is one
                        ' whose area multiplies to zero.
                        If Not (rctUsedArea.Width > 0 AndAlso rctUsedArea.Height > 0) OrElse (rctUsedArea.Width * rctUsedArea.Height) = 0 Then
                            ' Delete this sheet
                            Office.SwFlexCel.Workbook.DeleteWorksheet(fxlsBook, i)
                        End If
                    End If
                Next

                ' Restore original default sheet
                Try
                    ' The original sheet is found again by name, not by index, because deletions
                    ' ahead of it change its index.
                    fxlsBook.ActiveSheetByName = OriginalActiveSheet
                Catch ex As Exception
                    ' Exception occurred (renamed worksheet, etc), default to first sheet
                    fxlsBook.ActiveSheet = 1
                End Try

            Catch ex As Exception
                ' For debugging purposes
            End Try
        End Sub

        ''' <summary>
        ''' Select worksheet by name as the active sheet
        ''' </summary>
        ''' <param name="fxlsBook">Excel workbook object</param>
        ''' <param name="strWorksheetName">Name of worksheet to get</param>
        ''' <param name="strError">Returns string value containing error information</param>
        ''' <remarks></remarks>
        Public Shared Sub GetWorksheetByName(ByVal fxlsBook As XlsFile, ByVal strWorksheetName As String, ByRef strError As String)
            If fxlsBook Is Nothing Then
                strError = "Workbook object reference not set to an instance of object"
            ElseIf strWorksheetName = String.Empty Then
                strError = "Worksheet name can not be blank"
            Else
                ' GetWorksheetIndexByName returns -1 for a blank name or a missing book and a
                ' value below 1 when no sheet matches, so both cases set strError.
                Dim intSheetNum As Integer = GetWorksheetIndexByName(fxlsBook, strWorksheetName)

                If intSheetNum < 1 Then
                    strError = String.Format("No worksheet found with name '{0}'", strWorksheetName)
                Else
                    ' strError is only written on failure, so callers should pass it in empty and
                    ' test it afterwards.
                    fxlsBook.ActiveSheet = intSheetNum
                End If
            End If
        End Sub

        ''' <summary>
        ''' Return the index number for the specified worksheet by name
        ''' </summary>
        ''' <param name="fxlsBook">Excel workbook object</param>
        ''' <param name="strWorksheetName">Name to find</param>
        ''' <returns>Integer value representing worksheet index on success. A -1 value is returned on failure.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetWorksheetIndexByName(ByVal fxlsBook As XlsFile, ByVal strWorksheetName As String) As Integer
            If fxlsBook Is Nothing OrElse strWorksheetName = String.Empty Then Return -1
            ' The False argument makes a missing name return a value below 1 instead of throwing.
            Return fxlsBook.GetSheetIndex(strWorksheetName, False)
        End Function

        ''' <summary>
        ''' Return a list of worksheet names from the workbook
        ''' </summary>
        ''' <param name="strFilePath">Path to XLS file on disk</param>
        ''' <param name="strError">Return value containing error information if any</param>
        ''' <returns>List(of String) object containing list of worksheet names</returns>
        ''' <remarks></remarks>
        Public Shared Function GetWorksheetList(ByVal strFilePath As String, ByRef strError As String, Optional ByVal boolIncludeHiddenSheets As Boolean = False) As List(Of String)
            Dim alSheetNames As New List(Of String)

            Dim xlsBook As XlsFile = Office.SwFlexCel.Application.OpenWorkbook(strFilePath, False, strError)

            ' The file's own error or a null book yields an empty list, never Nothing.
            If strError <> String.Empty OrElse xlsBook Is Nothing Then Return alSheetNames
            alSheetNames = GetWorksheetList(xlsBook, boolIncludeHiddenSheets)
            Return alSheetNames
        End Function

        ''' <summary>
        ''' Return a list of worksheet sheet names for the specified workbook
        ''' </summary>
        ''' <param name="fxlsBook">Excel workbook object</param>
        ''' <returns>List(of String) object containing workbook sheet names</returns>
        ''' <remarks></remarks>
        Public Shared Function GetWorksheetList(ByVal fxlsBook As XlsFile, Optional ByVal boolIncludeHiddenSheets As Boolean = False) As List(Of String)
            Dim alSheetNames As New List(Of String)

            If fxlsBook Is Nothing Then Return alSheetNames

            Dim intSheetCount As Integer = fxlsBook.SheetCount

            For i As Integer = 1 To intSheetCount

                ' This parses as (GetSheetVisible(i) = Visible) = False, so hidden and very hidden
                ' sheets are skipped unless boolIncludeHiddenSheets is set.
                If Not boolIncludeHiddenSheets AndAlso fxlsBook.GetSheetVisible(i) = TXlsSheetVisible.Visible = False Then Continue For

                alSheetNames.Add(fxlsBook.GetSheetName(i))
            Next
            Return alSheetNames
        End Function

        ''' <summary>
        ''' Delete a worksheet (in a workbook with macros the worksheet is hidden instead)
        ''' </summary>
        ''' <param name="fxlsBook">Workbook containing worksheet</param>
        ''' <param name="intIndex">Index of worksheet to be deleted</param>
        ''' <remarks></remarks>
        Public Shared Sub DeleteWorksheet(ByVal fxlsBook As XlsFile, ByVal intIndex As Integer)
            Try
                ' DeleteSheet(1) removes one sheet starting at the active sheet, so the target
                ' must be made active first.
                fxlsBook.ActiveSheet = intIndex
                ' Hide the worksheet instead of deleting it when the workbook has macros
                If fxlsBook.HasMacros() Then
                    ' VeryHidden sheets cannot be shown again from Excel's user interface, and the
                    ' macros keep any code that refers to the sheet.
                    fxlsBook.SheetVisible = TXlsSheetVisible.VeryHidden
                Else
                    fxlsBook.DeleteSheet(1)
                End If
            Catch ex As Exception
                ' For debugging purposes, trap exception
            End Try

        End Sub

        ''' <summary>
        ''' Upgrade file extension we can to xlsx if possible
        ''' </summary>
        ''' <param name="strSaveAsFileName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function UpgradeFileNameToXlsxIfPossible(ByVal strSaveAsFileName As String) As String
            ' Only names ending in .xls are changed; .xlsx, .xlsm and other names come back
            ' unchanged.
            If strSaveAsFileName.ToLower.EndsWith(".xls") = False Then Return strSaveAsFileName

            ' Save as xlsx if possible
            Return strSaveAsFileName.Substring(0, strSaveAsFileName.Length - 4) & ".xlsx"
        End Function

        ''' <summary>
        ''' Upgrade XLS file to XLSM (macro enabled workbook format) if possible
        ''' </summary>
        ''' <param name="strSaveAsFileName">Path to XLS file on disk</param>
        ''' <returns>String value containing updated XLSM file path</returns>
        ''' <remarks>In general, it's best to save with the same file name as the 
        ''' original workbook template.</remarks>
        Public Shared Function UpgradeFileNameToXlsMIfPossible(ByVal strSaveAsFileName As String) As String

            ' Only save macro-enabled workbooks as XLSM
            If strSaveAsFileName.ToLower.EndsWith(".xls") = False Then Return strSaveAsFileName

            ' Save as XLSM if possible
            Return strSaveAsFileName.Substring(0, strSaveAsFileName.Length - 4) & ".xlsm"

        End Function

        ''' <summary>
        ''' Save workbook to disk under new name and return file path it was actually saved to
        ''' </summary>
        ''' <param name="fxlsBook">Workbook to be saved to disk</param>
        ''' <param name="strFilePath">File path to save workbook to</param>
        ''' <param name="boolEnsureUniquePath">If set to true, ensures a unique file path is used (no
        ''' existing file is overwritten. Otherwise, if false, the existing file will be overwritten (Default).</param>
        ''' <param name="strPathSavedTo">Contains actual string path used to save the file, in case Boolean value
        ''' boolEnsureUniquePath is passed into this function as 'True'.</param>
        ''' <returns>String value containing return message (empty string on success, error message on failure)</returns>
        ''' <remarks>Even if the boolEnsureUniquePath flag is set to true, this function will overwrite an existing file 
        ''' if that file is currently open in Excel. This needs to be handled separately.</remarks>
        Public Shared Function SaveAs(ByVal fxlsBook As XlsFile, ByVal strFilePath As String, _
        Optional ByVal boolEnsureUniquePath As Boolean = False, Optional ByRef strPathSavedTo As String = "") As String

            ' Return value
            Dim strError As String = String.Empty

            ' If saving to .csv
            If SwFile.FileSpecFileExt(strFilePath).ToLower = "csv" Then
                ' The CSV branch returns SaveToCSV's error text; strPathSavedTo is empty when the
                ' CSV save fails.
                strPathSavedTo = Office.SwFlexCel.Workbook.SaveToCSV(fxlsBook, strFilePath, strError, ","c, boolEnsureUniquePath)
                Return strError
            End If

            Try
                ' Ensure save to unique path (no overwriting)
                If boolEnsureUniquePath Then

                    ' The folder part is kept, and GetUniqueFileNameForSave picks a name within
                    ' that folder, which strPathSavedTo then reports.
                    Dim strPath As String = Aldenor.IO.SwFile.FileSpecPath(strFilePath, True)
                    Dim strFileName As String = Aldenor.IO.SwFile.FileSpecFileName(strFilePath)
                    strFilePath = strPath & SwFile.GetUniqueFileNameForSave(strPath, strFileName, " (0)")

                Else
                    ' Overwrite the file if it exists
                    fxlsBook.AllowOverwritingFiles = True
                End If

                ' Find index of first visible sheet (will be made the active sheet
                ' after the save completes successfully
                Dim intActiveSheetIndex As Integer = 0

                ' If not originally set to a visible sheet
                If fxlsBook.SheetVisible <> TXlsSheetVisible.Visible Then
                    ' Select the first visible worksheet as the active sheet before saving,
                    ' store originally selected sheet
                    intActiveSheetIndex = fxlsBook.ActiveSheet
                    ' If no sheet is visible, the loop leaves the last sheet active.
                    For intCount As Integer = 1 To fxlsBook.SheetCount
                        fxlsBook.ActiveSheet = intCount
                        If fxlsBook.SheetVisible = TXlsSheetVisible.Visible Then
                            Exit For
                        End If
                    Next
                End If

                ' Save the workbook
                fxlsBook.Save(strFilePath)
                ' strPathSavedTo is set only after Save succeeds, so on error it keeps the value
                ' the caller passed in.
                strPathSavedTo = strFilePath

                ' Select the original active sheet
                If intActiveSheetIndex > 0 Then
                    ' intActiveSheetIndex stays 0 when the active sheet was already visible, so
                    ' nothing is restored in that case.
                    fxlsBook.ActiveSheet = intActiveSheetIndex
                End If

            Catch ex As Exception
                ' Errors come back as text instead of being thrown; an empty string means success.
                strError = ex.Message
            End Try

            Return strError

        End Function


        ''' <summary>
        ''' Save workbook to disk under new name and return file path it was actually saved to
        ''' </summary>
        ''' <param name="strFilePath">File path to save .csv workbook to</param>
        ''' <param name="strError">String value containing return message (empty string on success, error message on failure)</param>
        ''' <param name="charDelimeter">Delimiter - Comma is the default.</param>
        ''' <param name="boolEnsureUniqueName">If false, it will overwrite the original file. If true, current file path with file name
        ''' ending with " (0)" is appended to file name.</param>
        ''' <returns>String value containing path to actual file path saved (in case boolEnsureUniqueName is set to 'true'</returns>
        ''' <remarks>
        ''' Note: Only saves the first worksheet to CSV.
        ''' </remarks>
        Public Shared Function SaveToCSV(ByVal fxlsBook As XlsFile, ByVal strFilePath As String, ByRef strError As String, _
                Optional ByVal charDelimeter As Char = ","c, Optional ByVal boolEnsureUniqueName As Boolean = False) As String
            ' Returns an empty path without setting strError for a null book or a blank path.
            If fxlsBook Is Nothing OrElse strFilePath = String.Empty Then Return String.Empty
            Try

                Dim strPath As String = SwFile.FileSpecPath(strFilePath, True)
                Dim strFileName As String = SwFile.FileSpecFileName(strFilePath)
                ' A path with no folder or no file name part is not saved, and strError is left
                ' unchanged.
                If strPath = String.Empty OrElse strFileName = String.Empty Then Return String.Empty

                ' Force file extension to .csv
                strFileName = Aldenor.Types.SwString.StrLeftBeforeLastString(strFileName, ".", "") & ".csv"

                ' Ensure unique file name for save event
                If boolEnsureUniqueName Then strFileName = SwFile.GetUniqueFileNameForSave(strPath, strFileName, " (0)")

                ' Save to CSV file
                Dim strPathSavedTo As String = strPath & strFileName
                ' Text format writes plain delimited values using charDelimeter, for example ";"c
                ' for semicolon-separated files.
                fxlsBook.Save(strPathSavedTo, TFileFormats.Text, charDelimeter)

                ' The returned path has the .csv extension forced above, so it can differ from
                ' strFilePath even when no unique name was requested.
                Return strPathSavedTo

            Catch ex As Exception
                strError = String.Format("Error saving to CSV: {0}", ex.Message)
            End Try

            ' No value, saving to CSV failed.
            Return String.Empty

        End Function

        ''' <summary>
        ''' Select first visible worksheet as active sheet
        ''' </summary>
        ''' <param name="fxlsBook">FlexCel workbook object</param>
        ''' <returns>String value containing error information if any</returns>
        ''' <remarks></remarks>
        Public Shared Function SelectFirstVisibleWorksheet(ByVal fxlsBook As XlsFile) As String

            For intCount As Integer = 1 To fxlsBook.SheetCount
                ' This parses as (GetSheetVisible(intCount) = Visible) = True, so only fully
                ' visible sheets qualify.
                If fxlsBook.GetSheetVisible(intCount) = TXlsSheetVisible.Visible = True Then
                    fxlsBook.ActiveSheet = intCount
                    Return String.Empty
                End If
            Next

            ' No visible worksheets found, return error information
            Return "No visible sheet found"
        End Function


        ''' <summary>
        ''' Copy a worksheet from one workbook to the other, or within a workbook.
        ''' </summary>
        ''' <param name="fxlsSource"></param>
        ''' <param name="fxlsTarget"></param>
        ''' <param name="intSourceSheetIndex"></param>
        ''' <param name="intInsertAfter"></param>
        ''' <returns></returns>
        ''' <remarks>Either fxlsSource and fxlsTarget may be identical if
        ''' we're just moving the sheet within the same workbook. This is
        ''' the safest thing to do with hidden sheets with macros in them.</remarks>
        Public Shared Function CopyWorksheet(ByVal fxlsSource As XlsFile, ByVal fxlsTarget As XlsFile, _
                Optional ByVal intSourceSheetIndex As Integer = -1, Optional ByVal intInsertAfter As Integer = -1) As String

            ' Default to no error
            Dim strError As String = String.Empty

            ' On failure the error text is returned and nothing is thrown.
            Try
                ' Default target to source
                If fxlsTarget Is Nothing Then fxlsTarget = fxlsSource

                ' Use active worksheet if no input is passed
                If intSourceSheetIndex <= 0 Then intSourceSheetIndex = fxlsSource.ActiveSheet
                ' This value is passed as the insert position, so SheetCount + 1 places the copy
                ' after the last sheet.
                If intInsertAfter <= 0 Then intInsertAfter = fxlsTarget.SheetCount + 1

                ' Simple, straightforward
                fxlsTarget.InsertAndCopySheets(New Integer() {intSourceSheetIndex}, intInsertAfter, fxlsSource)
            Catch ex As Exception
                strError = ex.Message
            End Try
            Return strError

        End Function

        ''' <summary>
        ''' Unlike GetWorksheetList, hidden and very hidden sheets are included, in sheet order.
        ''' </summary>
        Public Shared Function GetSheetNames(ByVal fxlsFile As XlsFile) As List(Of String)
            Dim alSheets As New List(Of String)
            If fxlsFile Is Nothing Then Return alSheets
            For intCount As Integer = 1 To fxlsFile.SheetCount
                alSheets.Add(fxlsFile.GetSheetName(intCount))
            Next
            Return alSheets
        End Function

#End Region ' Workbook Level

    End Class
End Namespace
