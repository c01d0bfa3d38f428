' Generates reports from Word and Excel templates in a report folder and turns their output into
' saved documents, PDFs, CSV files, printouts or open application windows. GenerateReports drives
' the run: it stores its parameters in the Parameters field, expands report-group XML files with
' UnravelXml, and runs each report alone through RunSingleReport. The per-report methods use
' Office interop, FlexWord or FlexCel and append their temp file paths to the params.Temp lists.
' Later steps read those lists in a fixed order: PDF, merge, print, copy to the output folder,
' show. Word templates may contain [List ...] and [ExcelReport ...] tags that become paragraphs
' and pasted worksheet tables. The overridable hooks return empty defaults, and the WordApp field
' is shared and often replaced across steps.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports Aldenor.Data
Imports Aldenor.Drawing
Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Office.DseReports
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Xml

Namespace Aldenor.Data
Partial Public Class SwReports5

    ''' <summary>
    ''' Report kind chosen from the template extension in GenerateReports. Unknown never reaches
    ''' RunSingleReport, because any extension other than the Word and Excel ones ends the whole run
    ''' with an error first.
    ''' </summary>
    Public Enum ReportFileType
        Unknown = 0
        Excel = 1
        Word = 2
    End Enum

    ''' <summary>
    ''' Owning user control. When it is set, RunSingleReport switches the hourglass on its parent
    ''' form. It may be Nothing, and every use checks for that.
    ''' </summary>
    Public ParentUct As SwReportsUct5


    ''' <summary>
    ''' Parameters of the most recent GenerateReports call. CheckParameters validates this field
    ''' rather than an argument. AfterLocalDatabaseQueryExecutedHandler and
    ''' ProcessExcelReportBracketTag also read it, so they depend on GenerateReports having stored
    ''' it first. A nested GenerateReports call made for an embedded Excel report overwrites it.
    ''' </summary>
    Private Parameters As SwReportParameters

#Region " Variables and Properties"

    ''' <summary>
    ''' Word instance shared by merging, PDF export, printing and showing. Each user creates it when
    ''' it is Nothing. Before PDF export it passes through ValidateWordAppIsStillValid, and after
    ''' each interop Word report it is shut down and replaced. GenerateReports shuts it down at the
    ''' end only when documents are not shown and ShutdownWord is set.
    ''' </summary>
    Private WordApp As Microsoft.Office.Interop.Word.Application

    ''' <summary>
    ''' Marker written into worksheet cells that a merge covered, both by
    ''' PrepExcelWorksheetForEmbeddingInWord (real Excel merges) and by
    ''' MarkAutoMergedCellsBackInExcelReport (merges Word made while pasting). After the sheet is
    ''' pasted as a Word table, CellHasMergeFlagCharacter recognises it and RemergeCells joins those
    ''' cells again.
    ''' </summary>
    Private Const MERGE_CELL_FLAG_CHARACTER As String = "ͽ"

    ''' <summary>
    ''' Data source list used by interop Excel reports. CreateAndLoadDataIntoExcelReport hands this
    ''' same instance to each SwDseReport and fills it through LoadDataSources, so it is reused by
    ''' every interop Excel report this object runs.
    ''' </summary>
    Public Property DataSources As SwReportDataSourceList = New SwReportDataSourceList
    ''' <summary>
    ''' Printer that the interop Excel path prints to a PostScript file for Ghostscript conversion.
    ''' GenerateReports refuses SaveAsPdf while it is empty.
    ''' </summary>
    Public Overridable Property PostscriptPrinterName As String = String.Empty
    ''' <summary>
    ''' Working folder for intermediate workbooks, PostScript and PDF files. GenerateReports fills
    ''' it from params.TempSaveAsPath only while it is empty, so the first run's value is kept for
    ''' later runs on the same object.
    ''' </summary>
    Public Overridable Property TempFilePath As String = String.Empty

    Public Overridable Property FormIcon As Icon = Nothing

    ''' <summary>
    ''' Connection passed to LoadDataSources and to the report objects. Nothing is passed through
    ''' unchanged.
    ''' </summary>
    Public Overridable Property DbConnection As SwDbConnection = Nothing


#End Region

#Region "Report Management Methods"

    ''' <summary>
    ''' Lists the report templates a user can pick: full paths matching *.xls?, *.doc? and *.xml in
    ''' the report folder. Files named in any *hide.txt file in that folder are left out, and the
    ''' remaining paths are sorted with String.CompareTo. The hide files themselves do not match the
    ''' patterns, so they never show up as reports.
    ''' </summary>
    Public Function GetReportList() As List(Of String)
        Dim strError As String = String.Empty
        Dim strReportPath As String = ReportPath(False)
        Dim listHiddenTextFiles As List(Of String)
        Dim listReportDocuments As List(Of String)
        Dim listWordReports As List(Of String)
        Dim listExcelReports As List(Of String)
        Dim listReportGroupFiles As List(Of String)

        'Get all the hidden report lists in the report directory. 
        listHiddenTextFiles = SwDirectory.DirectoryGetFilesAsList(strReportPath, "*hide.txt", "")

        'Get the lines of the files in the list of hidden files
        Dim listAllLinesFromFiles As List(Of String) = New List(Of String)
        ' The lines of every hide file are pooled into one list, so a name hides a report no
        ' matter which hide file contains it. An empty or missing hide file contributes nothing.
        For Each strFile As String In listHiddenTextFiles

            Dim arrayLinesOfFile() As String = SwFile.FileReadAllLines(strFile, strError)

            'If the text file does not exists or is empty, then arrayLinesOfFile will be nothing.
            If Not arrayLinesOfFile Is Nothing Then
                listAllLinesFromFiles.AddRange(arrayLinesOfFile)
            End If
        Next

        'Get files that are not supposed to be hidden
        listReportDocuments = New List(Of String)

        ' Each pattern is queried separately and appended in turn. Before sorting, the list
        ' therefore holds the Excel files, then the Word files, then the group files.
        listExcelReports = SwDirectory.DirectoryGetFilesAsList(ReportPath(False), "*.xls?", "")
        listWordReports = SwDirectory.DirectoryGetFilesAsList(ReportPath(False), "*.doc?", "")
        listReportGroupFiles = SwDirectory.DirectoryGetFilesAsList(ReportPath(False), "*.xml", "")

        'Combine the lists for excel, word and xml together
        listReportDocuments.AddRange(listExcelReports)
        listReportDocuments.AddRange(listWordReports)
        listReportDocuments.AddRange(listReportGroupFiles)

        'If there are no reports, then there is nothing to remove or sort
        If listReportDocuments.Count > 0 Then

            'Loop thru all of the hidden reports and remove them from the return list.
            For Each strHiddenFile As String In listAllLinesFromFiles
                ' A hide entry that is not an existing path is taken as a name inside the report
                ' folder. For example, the line 'Old.xlsx' becomes ReportPath(True) & 'Old.xlsx'.
                ' The path must match the listed path exactly for List.Remove to drop it.
                Dim strFilespec As String = strHiddenFile
                If SwFile.FileExists(strFilespec) = False Then strFilespec = ReportPath(True) & strHiddenFile
                ' Remove only drops the first equal entry and ignores entries that are not in the
                ' list, so a hide line naming a file that does not exist has no effect.
                listReportDocuments.Remove(strFilespec)
            Next

            'Sort the file names.
            listReportDocuments.Sort(Function(x, y) x.CompareTo(y))

        End If

        GetReportList = listReportDocuments

    End Function

    ''' <summary>
    ''' Replaces report-group XML files in the list with the report files they reference and returns
    ''' the result as a new list. Other entries pass through unchanged. Referenced files are
    ''' appended at the end, so a group's members follow the reports listed directly. Returns
    ''' Nothing with strError set when a group fails to load or names a file that does not exist. An
    ''' XmlException from a group drops only that group from the result.
    ''' </summary>
    Private Function UnravelXml(ByVal listReportDocuments As List(Of String),
                                ByRef strDefaultReportName As String,
                                ByRef strError As String) As List(Of String)
        Dim listReportDocumentsParsed As List(Of String) = New List(Of String)
        ' The result starts as a copy of the input, and the loop walks the input. Removing
        ' expanded groups therefore never disturbs the iteration.
        listReportDocumentsParsed.AddRange(listReportDocuments)

        For Each strReportFile In listReportDocuments
            Dim strReportFilespec As String = strReportFile
            ' Only .xml entries are expanded. The extension is lowercased first, so 'Pack.XML' is
            ' expanded too.
            If SwFile.FileSpecFileExt(strReportFilespec).ToLower <> "xml" Then Continue For
            Try
                ' A bare file name is resolved against the report folder for loading.
                ' strReportFile keeps its original form so that the later Remove calls match the
                ' list entry.
                If SwFile.FileSpecPath(strReportFilespec, False) = String.Empty Then strReportFilespec = ReportPath(True) & strReportFile
                'Load Xml first as a check to ensure that the xml file is valid.
                Dim xmlDoc As XmlDocument = SwXml.Load(strReportFilespec, strError)
                ' A load that returns Nothing ends the whole expansion, and GenerateReports sees
                ' the error that SwXml.Load put into strError.
                If xmlDoc Is Nothing Then Return Nothing
                Dim xmlNodeList As XmlNodeList = xmlDoc.GetElementsByTagName("ReportGroup")
                ' A group file may use either a ReportGroup or a Reports element. The first such
                ' element is the one that supplies the FileName attribute below.
                If Not xmlNodeList.Count > 0 Then xmlNodeList = xmlDoc.GetElementsByTagName("Reports")

                ' The default name is only derived while the working list holds a single entry,
                ' for example when one group file is run on its own. It is computed before the
                ' group's members are added.
                If listReportDocumentsParsed.Count = 1 Then
                    If xmlNodeList.Count > 0 Then
                        strDefaultReportName = SwXml.GetAttributeString(xmlNodeList(0), "FileName", "")
                    End If
                    If strDefaultReportName = String.Empty Then
                        strDefaultReportName = SwFile.FileSpecFileName(strReportFilespec)
                        ' Without a FileName attribute, the group's own file name minus its last
                        ' extension is used. For example, 'Monthly Pack.xml' gives 'Monthly Pack'.
                        strDefaultReportName = SwString.StrLeftBeforeLastString(strDefaultReportName, ".", strDefaultReportName)
                    End If
                End If

                Dim listXmlChildElements As List(Of XmlElement) = SwXml.GetChildElementList(xmlDoc.DocumentElement, "Report", True, Nothing)

                For Each element As XmlElement In listXmlChildElements
                    ' The inner text of each Report element is a file name or a full path. A bare
                    ' name is again resolved against the report folder.
                    Dim strFilespec As String = element.InnerText

                    If SwFile.FileSpecPath(strFilespec, False) = "" Then strFilespec = ReportPath(True) & strFilespec
                    ' The first referenced file that does not exist aborts the whole expansion.
                    ' The message names both the missing report and the group file, for example:
                    ' The report file "Loads.xlsx" referenced in the Report Group file "Pack.xml"
                    ' could not be found.
                    If Not SwFile.FileExists(strFilespec) Then
                        strError = "The report file """ & SwFile.FileSpecFileName(strFilespec) & """ referenced in the Report Group file """ & SwFile.FileSpecFileName(strReportFile) & """ could not be found."
                        Return Nothing
                    Else
                        ' Each member is added, then the group entry is removed. After the first
                        ' member, Remove finds nothing, so the group disappears exactly once. A
                        ' group with no Report elements stays in the list.
                        listReportDocumentsParsed.Add(strFilespec)
                        listReportDocumentsParsed.Remove(strReportFile)
                    End If
                Next

            Catch XmlEx As XmlException

                'Not a valid xml file. Remove it from the list.
                listReportDocumentsParsed.Remove(strReportFile)
                Continue For

            End Try
        Next

        ' The list returned holds non-group entries in their input order, followed by the members
        ' of each group in document order.
        UnravelXml = listReportDocumentsParsed
    End Function

    Protected Overridable Sub InitializeForUct(uctReports As SwReportsUct5)

    End Sub


    ''' <summary>
    ''' Message that GenerateReports shows after saving when neither the document nor a PDF is
    ''' displayed and reports are not run per drawing. Derived classes can replace the wording.
    ''' </summary>
    Public Overridable Function GetPdfMessage() As String
        GetPdfMessage = "The reports were saved."
    End Function

    ''' <summary>
    ''' Prompts the user with the message
    ''' </summary>
    ''' <param name="strMessage"></param>
    ''' <remarks>ShowMessage is impleneted here separately from PromptForSave.
    '''  This makes SwReportsUct5.ShowMessage calls more versatile.</remarks>
    Public Overridable Sub ShowMessage(strMessage As String)
        SwMessageBox.ShowMessage(strMessage)
    End Sub

    ''' <summary>
    ''' Starting set of mail-merge values for each Word report. RunWordReport and RunFlexWordReport
    ''' append params.MailMergeParameters to the collection this returns, so each call's result is
    ''' changed by its caller.
    ''' </summary>
    Protected Overridable Function GetMailMergePropertyList() As SwParameterCollection

        Return New SwParameterCollection

    End Function

    ''' <summary>
    ''' The base version returns a new DataTable with no columns and leaves strError untouched.
    ''' </summary>
    Public Overridable Function GetHeaderTable(ByRef strError As String) As DataTable

        GetHeaderTable = New DataTable

    End Function

    ''' <summary>
    ''' Loads data from database. The SwReportDataSource objects refer to two data tables. 
    ''' The strHeaderTableName and strDetailTableName properties point the SwReportDataSource
    ''' objects to a a data table that is to be loaded. Instead of loading these two tables
    ''' LoadDataSources will load all of the data tables that the SwReportDataSource objects
    ''' are pointing to. 
    ''' It is up to the derived classes to complete this method.
    ''' The derived class must simply load the data tables into the SwReportDataSource objects.
    ''' </summary>
    ''' <param name="listDataSources"></param>
    ''' <returns>A human readable string detailing any error that may have occurred
    ''' while loading the data sources.</returns>
    ''' <remarks></remarks>
    Public Overridable Function LoadDataSources(listDataSources As SwReportDataSourceList, conn As SwDbConnection) As String

        ' The base version reports success without loading anything, so report runs continue with
        ' whatever data the lists already hold.
        LoadDataSources = String.Empty

    End Function

    ''' <summary>
    ''' Folder that ReportPath returns. Every report-name resolution in this class goes through
    ''' ReportPath, so a derived class can redirect all of them by overriding that method or by
    ''' calling SetReportPath.
    ''' </summary>
    Private ExplicitReportPath As String = String.Empty

    ''' <summary>
    ''' If strReportPath happens to be String.Empty, then the path is back to the default. 
    ''' </summary>
    ''' <param name="strReportPath"></param>
    Public Overridable Sub SetReportPath(strReportPath As String)
        ExplicitReportPath = strReportPath
    End Sub

    'This method can be overridden
    Public Overridable Function ReportPath(boolWithTrailingSlash As Boolean) As String
        ' With boolWithTrailingSlash True, the path ends with a separator. Callers only
        ' concatenate file names onto that form, for example ReportPath(True) & 'Loads.xlsx'.
        ReportPath = SwFile.FileSpecWithTrailingSlash(ExplicitReportPath, boolWithTrailingSlash)
    End Function

    ''' <summary>
    ''' Should check to see if there is any material that needs to be updated
    ''' </summary>
    ''' <returns>True if there is material that needs to be updated and it is not update.
    ''' False if there is no material that needs to be updated or if there is material
    ''' that needs to be updated and the material has been updated.</returns>
    Public Overridable Function CheckIfMaterialNeedsUpdating() As Boolean

        ' The base version reports nothing to update, so the UpdateCalculations check in
        ' GenerateReports never ends a run unless a derived class overrides this.
        Return False

    End Function

    Public Overridable Sub EnableDisableControls()

    End Sub

    Public Overridable Sub OnReportListItemCheckChanged(e As System.Windows.Forms.ItemCheckEventArgs)

    End Sub

#End Region

    Public Property RecalcIsCurrent As Boolean

    ''' <summary>
    ''' Called once by GenerateReports, after the progress form is ready and before any report runs.
    ''' Setting strError aborts the run through the normal cleanup.
    ''' </summary>
    Public Overridable Sub Recalc(params As SwReportParameters, ByRef strError As String)

    End Sub

    Public Overridable Sub CacheDatabaseUpdate(ByRef strError As String)

    End Sub

    Public Overridable Sub BeforeRunReport(params As SwReportParameters)

    End Sub

    ''' <summary>
    ''' Called after the outputs have been copied to their final location and before documents or
    ''' PDFs are shown. It is not reached when an earlier step fails.
    ''' </summary>
    Public Overridable Sub AfterRunReport(params As SwReportParameters)

    End Sub

    ''' <summary>
    ''' Returns params.OutputPath, with or without a trailing separator, or an empty string when
    ''' none is set. RunWordReport and RunFlexWordReport treat the empty result as an error.
    ''' </summary>
    Protected Overridable Function GetOutputPath(params As SwReportParameters, Optional boolWithTrailingSlash As Boolean = False) As String

        If params.OutputPath <> String.Empty Then
            Return SwFile.FileSpecWithTrailingSlash(params.OutputPath, boolWithTrailingSlash)
        Else
            Return String.Empty
        End If

    End Function

#Region "Running the Reports"

    ''' <summary>
    ''' Runs an Excel report through a nested GenerateReports call and opens the workbook it
    ''' produced, so the caller can copy ranges from it. Word and Excel are kept running and
    ''' calculations are not updated for this call. The nested GenerateReports also replaces the
    ''' Parameters field with these parameters. Returns Nothing when an error occurred or no Excel
    ''' output was recorded.
    ''' </summary>
    Protected Overridable Function RunExcelReportForWordDocument(params As SwReportParameters, ByRef strError As String) As Excel.Workbook

        params.ShutdownWord = False
        params.ShutdownExcel = False
        params.UpdateCalculations = False

        GenerateReports(params, strError)

        If strError <> String.Empty Then Return Nothing
        ' OutputExcelFilePaths is filled by SaveReportsInProperLocation, so a count of zero means
        ' the nested run produced no Excel output.
        If params.OutputExcelFilePaths.Count = 0 Then Return Nothing

        ' ExcelSaveAsPath is set by the merge step in the nested run. The workbook opens from
        ' there and is returned open to the caller.
        Dim wb As Excel.Workbook = SwExcel.Application.OpenWorkbook(params.ExcelSaveAsPath, True, strError)
        If strError <> String.Empty Then Return Nothing

        Return wb

    End Function

    ''' <summary>
    ''' If there is more than one Excel file in the active sheet temp save as path, 
    ''' then merge the output files.
    ''' </summary>
    ''' <param name="params"></param>
    ''' <param name="strError"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MergeExcelFilesAndReturnPath(params As SwReportParameters, ByRef strError As String) As String

        ' A single temp workbook's own path is returned. With several, the first is copied to the
        ' merged path, and the sheets of every other temp workbook are copied after the merged
        ' workbook's last sheet. The merged file is then saved and closed. With no temp workbooks,
        ' an empty string is returned without an error.
        Try

            Dim strActiveSheetSaveAsPath As String = String.Empty
            Dim wbActiveSheet As Microsoft.Office.Interop.Excel.Workbook
            Dim wsTempReport As Microsoft.Office.Interop.Excel.Worksheet
            If params.Temp.ListTempExcelOutputPaths.Count = 1 Then
                strActiveSheetSaveAsPath = params.Temp.ListTempExcelOutputPaths(0)

                Threading.Thread.Sleep(100)

            ElseIf params.Temp.ListTempExcelOutputPaths.Count > 1 Then

                'If a DefaultFileName was specified, then use it.
                If params.DefaultFileName <> String.Empty And params.SaveAsPdf = False Then
                    ' DefaultFileName is placed in the first temp workbook's folder. A name ending
                    ' in xls gets an x, so 'Summary.xls' becomes 'Summary.xlsx'. A PDF run skips
                    ' this branch and uses a timestamped name instead.
                    strActiveSheetSaveAsPath = SwFile.FileSpecPath(params.Temp.ListTempExcelOutputPaths(0), True) & params.DefaultFileName
                    If strActiveSheetSaveAsPath.ToLower.EndsWith("xls") Then strActiveSheetSaveAsPath &= "x"        '.xls to .xlsx
                Else
                    'Make a temporary save place for all 
                    Dim strReportWorkbookPath As String = SwFile.FileSpecPath(params.Temp.ListTempExcelOutputPaths(0), True)
                    ' The timestamp uses the pattern yyyy-MM-dd-HH-mm-ss, so the name contains
                    ' only hyphens and digits, for example 'Reports - <timestamp>.xlsx'. The
                    ' extension is taken from the first temp workbook. GetUniqueFileNameForSave is
                    ' given ' (0)' as its suffix pattern in case the name already exists.
                    Dim strReportFileNameAndExt As String = "Reports - " & Now.ToString("yyyy-MM-dd-HH-mm-ss") & "." & SwFile.FileSpecFileExt(params.Temp.ListTempExcelOutputPaths(0))
                    strActiveSheetSaveAsPath = strReportWorkbookPath & SwFile.GetUniqueFileNameForSave(strReportWorkbookPath, strReportFileNameAndExt, " (0)")
                End If


                ' The first temp workbook is copied, not opened in place, so the merged file is
                ' separate from the temp output. True allows an existing file at the target to be
                ' overwritten.
                strError = SwFile.FileCopy(params.Temp.ListTempExcelOutputPaths(0), strActiveSheetSaveAsPath, True)
                If strError <> String.Empty Then Return String.Empty

                ' The other temp workbooks are opened in this workbook's Excel instance, because
                ' Worksheet.Copy can only place sheets into a workbook of the same application.
                wbActiveSheet = SwExcel.Application.OpenWorkbook(strActiveSheetSaveAsPath, False, strError)
                If strError <> String.Empty Then Return String.Empty

                'Open the app of defaultSaveasPath
                Dim appExcel As Microsoft.Office.Interop.Excel.Application = wbActiveSheet.Application

                ' The first temp path is skipped by value, since its sheets are already in the
                ' merged copy.
                For Each strTempSheet In params.Temp.ListTempExcelOutputPaths
                    If strTempSheet = params.Temp.ListTempExcelOutputPaths(0) Then Continue For

                    SwFile.FileSetReadOnly(strTempSheet, False)
                    Dim wbTempReport As Microsoft.Office.Interop.Excel.Workbook = SwExcel.Application.OpenWorkbook(appExcel, strTempSheet, False, strError)
                    If strError <> String.Empty Then Return String.Empty

                    SwExcel.Workbook.DeleteDefaultWorksheets(wbTempReport)

                    'Copy the sheets from this report into the first report
                    For Each wsTempReport In wbTempReport.Worksheets
                        'After copying, the new Sheet is the Active Sheet. 
                        wsTempReport.Copy(Type.Missing, SwExcel.Workbook.GetLastWorksheet(wbActiveSheet))
                        ' After each copy, the merged workbook's first sheet is activated again,
                        ' so the saved file opens on its first sheet rather than on the last sheet
                        ' copied.
                        CType(SwExcel.Workbook.GetFirstWorksheet(wbActiveSheet), Excel._Worksheet).Activate()
                    Next

                    ' Each source workbook is closed without saving once its sheets have been
                    ' copied.
                    wbTempReport.Close(False)
                Next

                ' The merged workbook is saved in place at strActiveSheetSaveAsPath and closed
                ' before its path is returned.
                wbActiveSheet.Save()
                wbActiveSheet.Close()
                If strError <> String.Empty Then Return String.Empty

            Else
                Return String.Empty

            End If

            Return strActiveSheetSaveAsPath

        Catch ex As Exception

            ' Any COM or file exception becomes the error text and an empty path, which makes
            ' GenerateReports stop.
            strError = ex.Message
            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' If there is more than one Excel file in the active sheet temp save as path, 
    ''' then merge the output files.
    ''' </summary>
    ''' <param name="params"></param>
    ''' <param name="strError"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MergeFlexcelFilesAndReturnPath(params As SwReportParameters, ByRef strError As String) As String

        ' FlexCel version of the Excel merge, which can also write CSV output. A single temp
        ' workbook's path is returned and, with SaveToCSV, a CSV is exported next to it and
        ' recorded. With several workbooks, the first is copied to the merged path, the visible
        ' sheets of the others are appended under unique names, and the result is saved and
        ' optionally exported to CSV.
        Try

            Dim strActiveSheetSaveAsPath As String = String.Empty
            Dim xfActiveSheet As FlexCel.XlsAdapter.XlsFile
            Dim xfTempReport As FlexCel.XlsAdapter.XlsFile
            If params.Temp.ListTempExcelOutputPaths.Count = 1 Then
                strActiveSheetSaveAsPath = params.Temp.ListTempExcelOutputPaths(0)
                If params.SaveToCSV Then
                    Dim xf As FlexCel.XlsAdapter.XlsFile = SwFlexCel.Application.OpenWorkbook(strActiveSheetSaveAsPath,
                                                                                              False,
                                                                                              strError)
                    If strError <> String.Empty Then
                        Return String.Empty
                    End If

                    ' The CSV is written with a comma delimiter. Its path goes both to
                    ' CsvSaveAsPath, which SaveReportsInProperLocation copies out, and to the temp
                    ' CSV list.
                    Dim strCsvSaveAsPath = SwFlexCel.Workbook.SaveToCSV(xf, strActiveSheetSaveAsPath, strError, ","c, True)
                    params.CsvSaveAsPath = strCsvSaveAsPath
                    params.Temp.ListTempCSVOutputPaths.Add(strCsvSaveAsPath)

                End If

            ElseIf params.Temp.ListTempExcelOutputPaths.Count > 1 Then

                'If a DefaultFileName was specified, then use it.
                If params.DefaultFileName <> String.Empty AndAlso params.SaveAsPdf = False Then
                    ' FilePathEnsureExtension makes sure the merged name ends in xlsx. For
                    ' example, DefaultFileName 'Site Pack' becomes '<temp folder>\Site Pack.xlsx'.
                    strActiveSheetSaveAsPath = SwFile.FilePathEnsureExtension(SwFile.FileSpecPath(params.Temp.ListTempExcelOutputPaths(0), True) &
                    params.DefaultFileName, "xlsx")


                    'If each report is run separately for a given drawing, then append the report name and the report date now.

                    If params.RunReportsSeparatelyPerDrawing Then

                        ' When reports are run per drawing, the default name is replaced by
                        ' '<DefaultFileName without extension> - Reports - <timestamp>.xlsx', made
                        ' unique in the temp folder. For example, 'Pump 12' becomes 'Pump 12 -
                        ' Reports - <timestamp>.xlsx'.
                        Dim strTempOutputFileName As String = SwFile.FileSpecWithoutExt(params.DefaultFileName)
                        strTempOutputFileName &= " - Reports - " & Now.ToString("yyyy-MM-dd-HH-mm-ss") & ".xlsx"
                        Dim strReportWorkbookPath As String = SwFile.FileSpecPath(params.Temp.ListTempExcelOutputPaths(0), True)
                        strActiveSheetSaveAsPath = strReportWorkbookPath & SwFile.GetUniqueFileNameForSave(strReportWorkbookPath, strTempOutputFileName, " (0)")

                    End If

                Else
                    'Make a temporary save place for all 
                    Dim strReportWorkbookPath As String = SwFile.FileSpecPath(params.Temp.ListTempExcelOutputPaths(0), True)
                    Dim strReportFileNameAndExt As String = "Reports - " & Now.ToString("yyyy-MM-dd-HH-mm-ss") & "." & SwFile.FileSpecFileExt(params.Temp.ListTempExcelOutputPaths(0))
                    strActiveSheetSaveAsPath = strReportWorkbookPath & SwFile.GetUniqueFileNameForSave(strReportWorkbookPath, strReportFileNameAndExt, " (0)")
                End If


                ' The first temp workbook is copied to the merged path, overwriting any file
                ' there, and the copy is what receives the other sheets.
                strError = SwFile.FileCopy(params.Temp.ListTempExcelOutputPaths(0), strActiveSheetSaveAsPath, True)
                If strError <> String.Empty Then Return String.Empty

                xfActiveSheet = SwFlexCel.Application.OpenWorkbook(
                    strActiveSheetSaveAsPath,
                    False,
                    strError)
                If strError <> String.Empty Then Return String.Empty

                For Each strTempSheet In params.Temp.ListTempExcelOutputPaths
                    If strTempSheet = params.Temp.ListTempExcelOutputPaths(0) Then Continue For

                    xfTempReport = SwFlexCel.Application.OpenWorkbook(strTempSheet, False, strError)
                    SwFlexCel.Workbook.DeleteDefaultWorksheets(xfTempReport)

                    'Copy the sheets from this report into the first report
                    Dim sheetNames As List(Of String) = SwFlexCel.Workbook.GetSheetNames(xfActiveSheet)
                    Dim sheetCount As Integer = xfTempReport.SheetCount

                    ' FlexCel sheet indexes start at 1. Selecting each sheet as ActiveSheet is
                    ' what lets SheetVisible and SheetName report on it, and hidden sheets are not
                    ' carried into the merged file.
                    For sheetIndex As Integer = 1 To sheetCount
                        ' Select the current sheet for reading
                        xfTempReport.ActiveSheet = sheetIndex

                        ' Skip hidden sheets
                        If xfTempReport.SheetVisible <> FlexCel.Core.TXlsSheetVisible.Visible Then
                            Continue For
                        End If

                        ' Get the sheet name
                        Dim sheetName As String = xfTempReport.SheetName

                        Dim uniqueSheetName As String = sheetName
                        Dim suffix As Integer = 1

                        ' A clash replaces the whole name with SheetN, counting from 1. For
                        ' example, if 'Summary' and 'Sheet1' already exist, an incoming 'Summary'
                        ' tries 'Sheet1' and then becomes 'Sheet2'.
                        While sheetNames.Contains(uniqueSheetName)
                            uniqueSheetName = String.Format("Sheet{0}", suffix.ToString())
                            suffix += 1
                        End While

                        ' The source sheet is renamed before copying, then the appended sheet,
                        ' which is now at index SheetCount, is given the same name in the merged
                        ' workbook.
                        SwFlexCel.Worksheet.SetWorksheetName(xfTempReport, uniqueSheetName, 0, False)

                        'Create a new sheet on active sheet and copy sheet to it.
                        xfActiveSheet.InsertAndCopySheets(sheetIndex, xfActiveSheet.SheetCount + 1, 1, xfTempReport)
                        SwFlexCel.Worksheet.SetWorksheetName(xfActiveSheet, uniqueSheetName, xfActiveSheet.SheetCount, False)

                    Next

                Next

                ' The merged workbook is saved over the copied file.
                strError = SwFlexCel.Workbook.SaveAs(xfActiveSheet, strActiveSheetSaveAsPath, False, "")
                If strError <> String.Empty Then Return String.Empty

                ' The merged CSV comes from the merged workbook. It is added to the temp list only
                ' when a path came back, while CsvSaveAsPath is always assigned.
                If params.SaveToCSV = True Then

                    Dim strCsvSaveAsPath = SwFlexCel.Workbook.SaveToCSV(xfActiveSheet, strActiveSheetSaveAsPath, strError, ","c, True)
                    If strError <> String.Empty Then
                        Return String.Empty
                    End If

                    'Only add to the list if the path has no errors
                    If strCsvSaveAsPath <> String.Empty Then
                        params.Temp.ListTempCSVOutputPaths.Add(strCsvSaveAsPath)
                    End If
                    params.CsvSaveAsPath = strCsvSaveAsPath

                End If

            Else
                Return String.Empty

            End If

            Return strActiveSheetSaveAsPath

        Catch ex As Exception

            strError = ex.Message
            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Combines the temp Word outputs into one document and returns its path. A single output is
    ''' returned unchanged. With several, a copy of the first receives the rest in list order:
    ''' FlexWord appends whole files, and Word interop inserts each one after a next-page section
    ''' break. Returns an empty string when there are no Word outputs or on error.
    ''' </summary>
    Private Function MergeWordFilesAndReturnPath(params As SwReportParameters, ByRef strError As String) As String

        Dim strDefaultWordSaveAsPath As String = String.Empty

        If params.Temp.ListTempWordOutputPaths.Count = 1 Then
            strDefaultWordSaveAsPath = params.Temp.ListTempWordOutputPaths(0)
        ElseIf params.Temp.ListTempWordOutputPaths.Count > 1 Then

            'Copy the file since we are going to be modifying it.
            'If a DefaultFileName was specified, then use it.
            If params.DefaultFileName <> String.Empty And params.SaveAsPdf = False Then
                ' The name is built in the first temp document's folder with that document's
                ' extension. For example, DefaultFileName 'Site' and first temp file 'Audit -
                ' <timestamp>.docx' give '<temp folder>\Site.docx'. The following line then strips
                ' and re-adds the extension.
                strDefaultWordSaveAsPath = SwFile.FileSpecPath(params.Temp.ListTempWordOutputPaths(0), True) & params.DefaultFileName & "." & SwFile.FileSpecFileExt(params.Temp.ListTempWordOutputPaths(0))
                strDefaultWordSaveAsPath = SwFile.FileSpecWithoutExt(strDefaultWordSaveAsPath) & "." & SwFile.FileSpecFileExt(params.Temp.ListTempWordOutputPaths(0))
            Else
                ' Without a usable DefaultFileName, or when saving as PDF, the merged name is
                ' 'Reports - <timestamp>.<ext>'. It is not made unique, and the copy below
                ' overwrites any file of that name.
                strDefaultWordSaveAsPath = SwFile.FileSpecPath(params.Temp.ListTempWordOutputPaths(0), True) & "Reports - " & Now.ToString("yyyy-MM-dd-HH-mm-ss") & "." & SwFile.FileSpecFileExt(params.Temp.ListTempWordOutputPaths(0))
            End If

            strError = SwFile.FileCopy(params.Temp.ListTempWordOutputPaths(0), strDefaultWordSaveAsPath, True)
            If strError <> String.Empty Then Return String.Empty

            If params.UseFlexword = True Then

                ' The FlexWord document opens on the merged copy. Every other temp file is
                ' appended in list order, and the result is saved and closed.
                Dim appendedDocFx As New SwFlexWordDocument(strDefaultWordSaveAsPath, strError, False)
                If strError <> String.Empty Then Return String.Empty

                For Each strTempDoc In params.Temp.ListTempWordOutputPaths
                    If strTempDoc = params.Temp.ListTempWordOutputPaths(0) Then Continue For

                    appendedDocFx.AppendFile(strTempDoc, strError)
                    If strError <> String.Empty Then Return String.Empty

                Next

                appendedDocFx.Save(strError)
                If strError <> String.Empty Then Return String.Empty

                appendedDocFx.CloseDocument(strError)
                If strError <> String.Empty Then Return String.Empty

            Else

                ' Created when needed. The same instance is later used by ShowDocuments and
                ' printing unless something replaces it first.
                If WordApp Is Nothing Then
                    WordApp = New Microsoft.Office.Interop.Word.Application
                End If

                Dim appendedDoc As Microsoft.Office.Interop.Word.Document = Word.Application.OpenDocument(strDefaultWordSaveAsPath,
                                                         False, False, False, strError, WordApp, False)
                If strError <> String.Empty Then Return String.Empty

                For Each strTempDoc In params.Temp.ListTempWordOutputPaths
                    If strTempDoc = params.Temp.ListTempWordOutputPaths(0) Then Continue For

                    'Add new page before inserting appending file
                    appendedDoc.Characters.Last.InsertBreak(Type:=Microsoft.Office.Interop.Word.WdBreakType.wdSectionBreakNextPage)

                    ' InsertFile at the last character appends the whole temp document after the
                    ' section break, so the order of ListTempWordOutputPaths becomes the page
                    ' order.
                    appendedDoc.Characters.Last.InsertFile(strTempDoc)
                Next

                Word.Document.Save(appendedDoc, strDefaultWordSaveAsPath)
                ' Close is called through the _Document interface because, in VB, Document.Close
                ' clashes with the Close event of the interop type.
                CType(appendedDoc, Word._Document).Close()
                Word.Document.CloseNoSave(appendedDoc)

            End If

        Else
            Return String.Empty

        End If

        Return strDefaultWordSaveAsPath

    End Function

    ''' <summary>
    ''' Runs every requested report and finishes their output, reporting problems through strError
    ''' rather than exceptions. The order is fixed: validate, check the PDF prerequisites, optional
    ''' material check, expand groups, progress form, Recalc, run each report alone, PDF
    ''' consolidation, merge (unless reports are saved individually), print, copy to the output
    ''' folder, AfterRunReport, show, and a final message. Every failure jumps to ExitSub, which
    ''' still shuts down applications as requested and hides the progress form.
    ''' </summary>
    Public Overridable Sub GenerateReports(params As SwReportParameters, ByRef strError As String)

        ' Stored first because CheckParameters and the query event handler read the field, not the
        ' argument.
        Parameters = params

        CheckParameters(strError)
        If strError <> String.Empty Then GoTo ExitSub

        ' Only fills TempFilePath while it is empty. A later call with a different TempSaveAsPath
        ' keeps writing intermediate files to the first folder.
        If TempFilePath = String.Empty Then TempFilePath = params.TempSaveAsPath

        'Check PDF printer installed

        If params.SaveAsPdf Then
            ' PDF output needs both Ghostscript and a selected PostScript printer, and both are
            ' checked before any report runs, so nothing is generated when either is missing.
            If Not SwGhostscript.IsGhostscriptInstalled() Then
                strError = "In order to generate PDF versions of the reports, you will need to install the Ghostscript drivers and a PostScript printer driver." & vbCrLf & vbCrLf & "Select Tools-->Options-->PDF Generator for more information"
                GoTo ExitSub
            End If

            If PostscriptPrinterName = String.Empty Then
                strError = "In order to generate PDF versions of the reports, you will need to install and select a PostScript printer driver." & vbCrLf & vbCrLf & "Select Tools-->Options-->PDF Generator for more information"
                GoTo ExitSub
            End If
        End If

        'TFS-424
        If params.UpdateCalculations Then
            ' Exit Sub here bypasses ExitSub, so strError stays empty, no application shutdown
            ' happens and no progress form has been created yet.
            If CheckIfMaterialNeedsUpdating() = True Then Exit Sub
        End If

        'We will be modifying params.ReportsToRun, so keep the full list of reports to run
        Dim listOfReportsToRun As New List(Of String)(params.ReportsToRun)
        Dim strDefaultReportName As String = String.Empty
        ' The expanded list from UnravelXml drives the loop, while params.ReportsToRun is
        ' rewritten to one entry per report. If UnravelXml fails, strError sends the run to
        ' ExitSub.
        listOfReportsToRun = UnravelXml(params.ReportsToRun, strDefaultReportName, strError)
        If strError <> String.Empty Then GoTo ExitSub

        ' A group's name fills DefaultFileName only when the caller gave none. For example, a
        ' single group with FileName 'Weekly Pack' names the merged outputs after 'Weekly Pack'.
        If params.DefaultFileName = String.Empty AndAlso Not strDefaultReportName = String.Empty Then
            params.DefaultFileName = strDefaultReportName
        End If

        'Create the progress form
        If params.ProgressForm5 Is Nothing Then

            ' A caller-supplied progress form is reused as is. A new one is sized for the expanded
            ' report count and shown on top only when ShowProgressForm is set. Either way a form
            ' exists from here on, because later lines dereference it without checks.
            params.ProgressForm5 = New SwDseProgressForm5
            params.ProgressForm5.InitializeForMultiple(listOfReportsToRun.Count, FormIcon)
            If params.ShowProgressForm Then
                params.ProgressForm5.Show()
                SwForm.SetAlwaysOnTop(params.ProgressForm5, True)
            End If

        End If

        ' The bar is reset to the expanded count, for example five steps when one group expands
        ' into five reports.
        SwProgressBar.Reset(params.ProgressForm5.pbReports, listOfReportsToRun.Count)


        Recalc(params, strError)
        If strError <> String.Empty Then GoTo ExitSub

        'We are going to run each report one at a time because we want to update the progess bar.
        For Each strSingleReportToRun In listOfReportsToRun

            'Set only one report to be run
            params.ReportsToRun.Clear()
            ' ReportsToRun holds only the report currently running. The full list is put back
            ' after the loop.
            params.ReportsToRun.Add(strSingleReportToRun)

            params.ProgressForm5.lblReportName.Text = "Generating '" & SwFile.FileSpecWithoutExt(SwFile.FileSpecFileName(strSingleReportToRun)) & "'"
            ' The bar advances before the report runs, so it shows reports started rather than
            ' reports finished.
            SwProgressBar.IncrementValue(params.ProgressForm5.pbReports, 1)

            Dim intFileType As ReportFileType = ReportFileType.Unknown

            ' The lowercased extension picks the engine. For example, 'Costs.XLSM' becomes xlsm
            ' and runs as Excel. Any other extension stops the whole run with an error, even if
            ' earlier reports succeeded, and ExitSub cleanup still runs.
            Select Case SwFile.FileSpecFileExt(strSingleReportToRun).ToLower
                Case "doc", "docx", "docm"
                    intFileType = ReportFileType.Word

                Case "xls", "xlsx", "xlsm"
                    intFileType = ReportFileType.Excel

                Case Else
                    strError = String.Format("Unable to run report with file type of '{0}'", SwFile.FileSpecFileExt(strSingleReportToRun).ToLower)
                    GoTo ExitSub

            End Select

            'Each report is run separately. 
            RunSingleReport(params,
                             strSingleReportToRun,
                             intFileType,
                             strError,
                             params.ProgressForm5)
            ' The loop stops on an error, on a cancel recorded by an Excel run, or on Abort from
            ' the progress form. DoEvents lets the form process its clicks between reports.
            If strError <> String.Empty Then GoTo ExitSub
            If params.IsCancelled Then GoTo ExitSub

            If params.ShowProgressForm Then
                System.Windows.Forms.Application.DoEvents()
                If params.ProgressForm5.Abort Then GoTo ExitSub
            End If

        Next

        'We will need to hide the progress bar form since the print dialog will be shown at the end.

        params.ProgressForm5.Hide()

        ' Restores the full expanded list, which PrintDocuments walks to pair each report with its
        ' temp output.
        params.ReportsToRun = listOfReportsToRun

        ' With a trailing separator, so SaveDocumentsToPdf can append file names directly.
        Dim strOutputPath As String = GetOutputPath(params, True)

        'Need to Convert to PDF If required 
        If params.SaveAsPdf Then


            ' PDF consolidation runs before merging and reads the temp PDF list that the
            ' per-report methods filled.
            SaveDocumentsToPdf(params, strOutputPath, strError)
            If strError <> String.Empty Then
                GoTo ExitSub
            End If
        End If

        ' Merged files are only built when outputs are not kept individually. Each merge method
        ' returns an empty path when it has nothing to merge, which later steps treat as "no file
        ' of that kind".
        If params.SaveMultipleReportsIndividually = False Then

            params.WordSaveAsPath = MergeWordFilesAndReturnPath(params, strError)
            If strError <> String.Empty Then GoTo ExitSub

            ' FlexCel outputs must be merged with FlexCel and interop outputs with Excel, so the
            ' same UseFlexcel flag that chose the engine per report chooses the merger.
            If params.UseFlexcel = True Then
                params.ExcelSaveAsPath = MergeFlexcelFilesAndReturnPath(params, strError)
                If strError <> String.Empty Then GoTo ExitSub
            Else
                params.ExcelSaveAsPath = MergeExcelFilesAndReturnPath(params, strError)
                If strError <> String.Empty Then GoTo ExitSub
            End If
        End If

        'Need to Print If required
        If params.PrintImmediately Then
            ' Prints from the temp lists, so it runs before SaveReportsInProperLocation deletes
            ' temp files.
            PrintDocuments(params, params.ExcelSaveAsPath, params.WordSaveAsPath, params.ProgressForm5, strError)
            If strError <> String.Empty Then GoTo ExitSub
        End If

        ' Copies outputs into the output folder (or points the output lists at the temp files) and
        ' fills the Output*FilePaths lists that ShowDocuments uses.
        SaveReportsInProperLocation(params, strError)
        If strError <> String.Empty Then GoTo ExitSub

        AfterRunReport(params)

        If params.ShowDocument Then
            ShowDocuments(params, strError)
            If strError <> String.Empty Then GoTo ExitSub
        End If

        'Need to Show PDF if required.
        If params.SaveAsPdf AndAlso params.ShowPdf Then
            ' Only the first PDF is opened. When reports are merged, that is the combined PDF.
            If params.OutputPdfFilePaths.Count > 0 Then
                SwFile.ShowPdfFile(params.OutputPdfFilePaths(0))
            Else
                SwMessageBox.ShowError("The PDF File was not generated.")
            End If
        End If

        'Show a message stating that no document and no PDF was displayed.
        Dim strDocumentSavedMessage As String = String.Empty
        ' A message is built only when nothing was displayed. For example, SaveDocument with
        ' PrintImmediately produces the saved text, a line break, and 'The reports were sent to
        ' the printer.'
        If params.ShowDocument = False AndAlso params.ShowPdf = False Then

            If params.SaveDocument OrElse params.SaveAsPdf Then

                If params.RunReportsSeparatelyPerDrawing Then
                    strDocumentSavedMessage &= "The reports were saved on the Files tab of the Systems folder, next to the drawings."
                Else
                    strDocumentSavedMessage &= GetPdfMessage()
                End If

            End If

            If params.PrintImmediately Then
                If strDocumentSavedMessage <> String.Empty Then
                    strDocumentSavedMessage &= vbCrLf
                End If
                strDocumentSavedMessage &= "The reports were sent to the printer."
            End If

        End If

        ' Shown only when ShowSuccessMessage is set and there is something to say.
        If params.ShowSuccessMessage AndAlso strDocumentSavedMessage <> String.Empty Then ShowMessage(strDocumentSavedMessage)


' Reached on success and after every GoTo. Excel is shut down, and dead instances killed, only
' when ShutdownExcel is set. Word is shut down only when documents are not shown, ShutdownWord is
' set and an instance exists.
ExitSub:
        If params.ShutdownExcel Then

            SwExcel.Application.ShutdownApplication(params.ExcelApplication)
            SwExcel.Application.KillAllDeadInstances()

        End If

        If params.ShowDocument = False AndAlso params.ShutdownWord AndAlso Not WordApp Is Nothing Then

            Word.Application.Shutdown(WordApp)

        End If

        If Not params.ProgressForm5 Is Nothing Then
            ' The progress form is hidden but not disposed, so a caller that supplied it can show
            ' it again.
            params.ProgressForm5.Hide()
        End If


    End Sub

    ''' <summary>
    ''' Opens the final outputs. FlexCel and FlexWord files are started with their associated
    ''' program, 100 ms apart. Interop files are opened in params.ExcelApplication or WordApp, which
    ''' are then made visible. The method stops at the first error.
    ''' </summary>
    Private Sub ShowDocuments(params As SwReportParameters,
                              ByRef strError As String)

        Try

            If params.UseFlexcel = True Then

                For Each strTempDoc In params.OutputExcelFilePaths
                    SwProcess.Start(strTempDoc, strError)
                    If strError <> String.Empty Then Exit Sub

                    Threading.Thread.Sleep(100)
                Next

            Else

                For Each strTempDoc In params.OutputExcelFilePaths
                    ' One Excel instance is created when needed and all workbooks are opened into
                    ' it, so a single window list shows them.
                    If params.ExcelApplication Is Nothing Then
                        params.ExcelApplication = New Excel.Application()
                    End If

                    SwExcel.Application.OpenWorkbook(params.ExcelApplication, strTempDoc, False, strError)

                    If strError <> String.Empty Then Exit Sub
                Next

                'Show the workbooks
                If params.OutputExcelFilePaths.Count > 0 AndAlso Not params.ExcelApplication Is Nothing Then
                    ' The instance is made visible once, after every workbook has been opened.
                    params.ExcelApplication.Visible = True
                End If

            End If

            For Each strTempDoc In params.OutputWordFilePaths
                If params.UseFlexword = False Then
                    If WordApp Is Nothing Then
                        WordApp = New Microsoft.Office.Interop.Word.Application
                    End If

                    Word.Application.OpenDocument(strTempDoc, False, True, False, strError, WordApp, False)

                    If strError <> String.Empty Then Exit Sub
                Else

                    SwProcess.Start(strTempDoc, strError)
                    If strError <> String.Empty Then Exit Sub

                    Threading.Thread.Sleep(100)

                End If
            Next

            If params.UseFlexword = False Then

                'Show the documents
                If Not WordApp Is Nothing AndAlso params.OutputWordFilePaths.Count > 0 Then
                    ' Print layout is set on Word's active window, which is the last document
                    ' opened, and Word is then made visible.
                    WordApp.ActiveWindow.View.Type = WdViewType.wdPrintView
                    WordApp.Visible = True

                End If

            End If

        Catch ex As Exception

            ' Any exception becomes the error text. Files opened before the failure stay open.
            strError = ex.Message
            Exit Sub

        End Try


    End Sub

    ''' <summary>
    ''' Checks the values passed to the method to ensure that things can be run
    ''' </summary>
    ''' <param name="strError"></param>
    ''' <remarks></remarks>
    Private Sub CheckParameters(ByRef strError As String)

        ' Stops at the first failed check. Showing documents is refused together with either
        ' shutdown flag, because ExitSub would close the applications that display them.
        If Parameters Is Nothing Then
            strError = "The Parameters obejct is nothing"
        ElseIf Parameters.TempSaveAsPath = String.Empty Then
            strError = "No temporary file path entered"
        ElseIf Parameters.ShowDocument AndAlso
            (Parameters.ShutdownExcel OrElse
             Parameters.ShutdownWord) Then

            strError = "Can not display the document and shut down the applications"

        End If

        ' Every failure gets the same prefix, for example 'The report parameters are invalid: No
        ' temporary file path entered'.
        If strError <> String.Empty Then strError = "The report parameters are invalid: " & strError

    End Sub


    ''' <summary>
    ''' Runs one report and adds the paths to the temp strings in the params object. It does not save the files in the correct directory.
    ''' </summary>
    ''' <param name="params"></param>
    ''' <param name="strReportFileFullPath"></param>
    ''' <param name="intFileType"></param>
    ''' <param name="strError"></param>
    ''' <remarks></remarks>
    Private Sub RunSingleReport(params As SwReportParameters,
                                      strReportFileFullPath As String,
                                   intFileType As ReportFileType,
                                      ByRef strError As String,
                                   Optional frmProgress As SwDseProgressForm5 = Nothing)

        Dim dlgPrintDialog As PrintDialog = Nothing

        Try

            If ParentUct IsNot Nothing Then SwForm.HourglassOn(ParentUct.ParentForm)
            If ParentUct IsNot Nothing Then SwForm.HourglassOff(ParentUct.ParentForm, False)

            ' An Abort requested before the report starts skips it without setting strError.
            ' GenerateReports then sees the Abort after this returns and ends the run.
            If params.ShowProgressForm Then
                System.Windows.Forms.Application.DoEvents()
                If params.ProgressForm5.Abort Then Exit Sub
            End If

            Select Case intFileType

                Case ReportFileType.Word
                    ' FlexWord handles only docx and docm. A .doc template always goes through
                    ' Word interop, even when UseFlexword is set.
                    If params.UseFlexword = True AndAlso
                        (SwFile.FileSpecFileExt(strReportFileFullPath).ToLower = "docx" OrElse
                         SwFile.FileSpecFileExt(strReportFileFullPath).ToLower = "docm") Then

                        RunFlexWordReport(strReportFileFullPath, params, strError)
                        If strError <> String.Empty Then Exit Sub

                    Else
                        RunWordReport(strReportFileFullPath, params, strError)
                        If strError <> String.Empty Then Exit Sub
                    End If
                Case ReportFileType.Excel

                    ' The same UseFlexcel flag later chooses the merger in GenerateReports, so
                    ' every Excel report in a run uses one engine.
                    If params.UseFlexcel = True Then

                        RunFlexcelReport(strReportFileFullPath, params, strError)

                    Else

                        RunExcelReport(strReportFileFullPath, params, strError)
                        If strError <> String.Empty Then Exit Sub

                    End If

            End Select

            If params.ShowProgressForm Then
                System.Windows.Forms.Application.DoEvents()
                If params.ProgressForm5.Abort Then Exit Sub
            End If

        Catch ex As Exception

            ' Exceptions from either engine get the prefix 'Unable to run report: '.
            strError = "Unable to run report: " & ex.Message

            Exit Sub

        End Try


    End Sub

    ''' <summary>
    ''' Produces one Word report through interop. The template is copied to a timestamped temp file
    ''' and opened in its own Word instance. Document variables are set, the before and after
    ''' callbacks run around tag replacement, and [List] and [ExcelReport] tags are expanded. The
    ''' document is then saved, closed and recorded, and a PDF is exported when requested.
    ''' </summary>
    Private Sub RunWordReport(strReportFileFullPath As String,
                              params As SwReportParameters,
                              ByRef strError As String)

        Try

            Dim strOutputPathAndFileName As String
            Dim outputFilePath As String = GetOutputPath(params)

            ' Only the presence of an output folder is checked here. The file is written to the
            ' temp folder, and SaveReportsInProperLocation copies it out later.
            If outputFilePath = String.Empty Then
                strError = "Unable to determine output path for reports"
                Exit Sub
            End If

            Dim strExt As String
            Dim strDateTime As String

            'This makes the temp file unique
            strOutputPathAndFileName = params.TempSaveAsPath

            strExt = SwFile.FileSpecFileExt(strReportFileFullPath)
            strDateTime = " - " & Now.ToString("yyyy-MM-dd-HH-mm-ss")
            If params.DefaultFileName <> String.Empty Then
                strOutputPathAndFileName &= "\" & SwFile.FileSpecWithoutExt(params.DefaultFileName) & strDateTime & "." & strExt
            Else
                Dim strTempNameOnly As String = SwString.StrLeftBeforeLastString(SwFile.FileSpecFileName(strReportFileFullPath), ".", "")
                strOutputPathAndFileName &= "\" & strTempNameOnly & strDateTime & "." & strExt
            End If

            If WordApp Is Nothing Then
                WordApp = New Microsoft.Office.Interop.Word.Application
            End If

            'Copy the file since we are going to be modifying it.
            strError = SwFile.FileCopy(strReportFileFullPath, strOutputPathAndFileName, True)
            If strError <> String.Empty Then Exit Sub
            SwFile.FileSetReadOnly(strOutputPathAndFileName, False)

            'Add the Document Variables to the copied document.
            Dim mmDoc As Microsoft.Office.Interop.Word.Document = Word.Application.OpenDocument(strOutputPathAndFileName,
                                    False, False, False, strError, New Microsoft.Office.Interop.Word.Application, False)
            If strError <> String.Empty Then Exit Sub

            Dim listMailmergeFields As SwParameterCollection = GetMailMergePropertyList()

            Dim dictionaryDocVariableMappings As Dictionary(Of String, String) = SwReportDataSourceList.NR_ConvertParamsCollectionToDictionary(listMailmergeFields)

            ' The caller's mail-merge parameters are added after the overridable defaults from
            ' GetMailMergePropertyList.
            For Each paramDocVariableMap As SwParameter In params.MailMergeParameters
                listMailmergeFields.Add(paramDocVariableMap)
            Next

            ' Each report gets a fresh data source list, filled by the overridable
            ' LoadDataSources. The list tag processing uses it.
            Dim reportDataSources As SwReportDataSourceList = New SwReportDataSourceList
            strError = LoadDataSources(reportDataSources, DbConnection)
            If strError <> String.Empty Then Exit Sub

            ' Missing variables are created first, with their own names as values, so that
            ' SetDocumentVariableValues has a variable for every mapping.
            Call CreateDocumentVariables(mmDoc, params.DocVariableMappings)
            Call Word.Document.SetDocumentVariableValues(mmDoc,
                                           params.DocVariableMappings, strError)

            ' The callback can change the document before tags are processed. Setting strError
            ' stops this report.
            If Not params.WordCallbackBeforeProcessTags Is Nothing Then

                params.WordCallbackBeforeProcessTags.Invoke(mmDoc, params, strError)
                If strError <> String.Empty Then Exit Sub

            End If

            'Genererate report, processing tags
            Dim listWordReportFieldCodeValues As SwParameterCollection = GetWordReportFieldCodeValues(mmDoc, reportDataSources)

            ' The document is saved to the temp path before tags are replaced, and
            ' ReplaceDocumentVariablesAndTags receives that same path.
            strError = Word.Document.Save(mmDoc, strOutputPathAndFileName)
            If strError <> String.Empty Then Exit Sub

            Word.Document.ReplaceDocumentVariablesAndTags(mmDoc, listMailmergeFields, strError, False,
                                                                   strOutputPathAndFileName,
                                                                   False, False,
                                                                   params.ReplaceTagsWithDocVariables, False)

            If strError <> String.Empty Then Exit Sub


            ' The second callback sees the document after variables and tags have been replaced
            ' but before lists and embedded Excel tables are inserted.
            If Not params.WordCallbackAfterProcessTags Is Nothing Then

                params.WordCallbackAfterProcessTags.Invoke(mmDoc, params, strError)
                If strError <> String.Empty Then Exit Sub

            End If

            Dim booleanAtLeastOneTagReplaced As Boolean = False

            ' Both tag passes always run. Or, rather than OrElse, keeps the Excel pass running
            ' after the list pass, and the flag records whether either one changed the document.
            booleanAtLeastOneTagReplaced = booleanAtLeastOneTagReplaced Or InsertListsIntoWordDocument(mmDoc, reportDataSources, strError)
            If strError <> String.Empty Then Exit Sub

            booleanAtLeastOneTagReplaced = booleanAtLeastOneTagReplaced Or InsertExcelSpreadSheetsIntoWordDocument(mmDoc, params, strError)
            If strError <> String.Empty Then Exit Sub

            'TFS-3903: Must be saved before getting document variables
            If booleanAtLeastOneTagReplaced Then
                strError = Word.Document.Save(mmDoc, "")
                If strError <> String.Empty Then Exit Sub
            End If

            ' The document's own application is captured before closing, so that instance, not
            ' WordApp, is shut down.
            Dim wrdApplication As Microsoft.Office.Interop.Word.Application = mmDoc.Application

            Word.Document.CloseNoSave(mmDoc)
            Word.Application.Shutdown(wrdApplication)


            ' Recorded only after a successful run. The order of this list sets the page order of
            ' the merged document and the pairing used when printing.
            params.Temp.ListTempWordOutputPaths.Add(strOutputPathAndFileName)

            If params.SaveAsPdf Then

                'The output PDFs are stored into their own temp locations
                'and added to the list of Pdf files to save as one large PDF
                Dim strPdfOutputPath As String = SwFile.FileSpecWithTrailingSlash(params.TempSaveAsPath) & SwString.StrLeftBeforeLastString(SwFile.FileSpecFileName(strOutputPathAndFileName), ".", "") & ".pdf"

                ' The PDF keeps the temp document's base name. For example, 'Audit -
                ' <timestamp>.docx' gives '<TempSaveAsPath>\Audit - <timestamp>.pdf', which
                ' SaveDocumentsToPdf later moves or combines.
                params.Temp.ListTempPdfOutputPaths.Add(strPdfOutputPath)

                ' WordApp may have been shut down or lost its server. The check replaces it with a
                ' new instance when probing it throws, so the export gets a working application.
                WordApp = ValidateWordAppIsStillValid(WordApp)
                SwPdfGenerator.WordSaveToPdf(WordApp, strOutputPathAndFileName, strPdfOutputPath, strError)
                If strError <> String.Empty Then Exit Sub

            End If

            ' WordApp is recycled after every interop Word report, with or without a PDF, so each
            ' report starts with a fresh instance.
            Word.Application.Shutdown(WordApp)
            WordApp = New Microsoft.Office.Interop.Word.Application

        Catch ex As Exception

            strError = ex.Message
            Exit Sub

        End Try

    End Sub

    ''' <summary>
    ''' FlexWord (Open XML) version of RunWordReport for docx and docm templates. It uses the same
    ''' temp naming and copy. Field codes are resolved against the loaded data sources and passed
    ''' along as extra values, tags are replaced, and [List] and [ExcelReport] paragraphs are
    ''' processed before the document is saved, closed and recorded. PDF export still uses Word
    ''' interop through WordApp.
    ''' </summary>
    Private Sub RunFlexWordReport(strReportFileFullPath As String,
                              params As SwReportParameters,
                              ByRef strError As String)

        Try

            Dim strOutputPathAndFileName As String
            Dim outputFilePath As String = GetOutputPath(params)

            If outputFilePath = String.Empty Then
                strError = "Unable to determine output path for reports"
                Exit Sub
            End If

            Dim strExt As String
            Dim strDateTime As String

            'This makes the temp file unique
            strOutputPathAndFileName = params.TempSaveAsPath

            strExt = SwFile.FileSpecFileExt(strReportFileFullPath)
            strDateTime = " - " & Now.ToString("yyyy-MM-dd-HH-mm-ss")
            If params.DefaultFileName <> String.Empty Then
                strOutputPathAndFileName &= "\" & SwFile.FileSpecWithoutExt(params.DefaultFileName) & strDateTime & "." & strExt
            Else
                Dim strTempNameOnly As String = SwString.StrLeftBeforeLastString(SwFile.FileSpecFileName(strReportFileFullPath), ".", "")
                strOutputPathAndFileName &= "\" & strTempNameOnly & strDateTime & "." & strExt
            End If
            'Copy the file since we are going to be modifying it.
            strError = SwFile.FileCopy(strReportFileFullPath, strOutputPathAndFileName, True)
            If strError <> String.Empty Then Exit Sub
            SwFile.FileSetReadOnly(strOutputPathAndFileName, False)

            ' The copied file is opened with FlexWord, and all changes below go to this temp copy.
            Dim AppendedSwFlexWordDocument As New SwFlexWordDocument(strOutputPathAndFileName, strError, False)
            If strError <> String.Empty Then Exit Sub


            Dim listMailmergeFields As SwParameterCollection = GetMailMergePropertyList()


            For Each paramDocVariableMap As SwParameter In params.MailMergeParameters
                listMailmergeFields.Add(paramDocVariableMap)
            Next

            Dim reportDataSources As SwReportDataSourceList = New SwReportDataSourceList
            strError = LoadDataSources(reportDataSources, DbConnection)
            If strError <> String.Empty Then Exit Sub


            'Genererate report, processing tags
            Dim listDocVariables As List(Of String) = AppendedSwFlexWordDocument.GetAllFieldCodes()
            ' The field codes found in the document are looked up in the data sources. The
            ' resulting name-to-value map reaches ReplaceDocumentVariablesAndTags through
            ' NR_ExtraValuesDictionary.
            Dim dictListWordReportFieldCodeValues As Dictionary(Of String, String) = reportDataSources.NR_GetFieldCodeValueDictionary(listDocVariables)

            ' The copy is saved before tags are replaced, so the replacement starts from the saved
            ' state.
            AppendedSwFlexWordDocument.SaveAs(strOutputPathAndFileName, strError, True, False, False)
            If strError <> String.Empty Then Exit Sub


            Dim oAppendedSwFlexWordDoc As New SwFlexWordParameters
            oAppendedSwFlexWordDoc.FxwDataSources = reportDataSources
            oAppendedSwFlexWordDoc.ReportParams = params
            oAppendedSwFlexWordDoc.FxwDataSources.NR_ExtraValuesDictionary = dictListWordReportFieldCodeValues

            AppendedSwFlexWordDocument.ReplaceDocumentVariablesAndTags(oAppendedSwFlexWordDoc, strError, False,
                                                                   "",
                                                                   False, True,
                                                                   params.ReplaceTagsWithDocVariables, False)

            If strError <> String.Empty Then Exit Sub

            Dim booleanAtLeastOneTagReplaced As Boolean = False

            ' Bracket tags are processed after variable replacement. The document is saved again
            ' only when one of them changed it.
            booleanAtLeastOneTagReplaced = ProcessBracketTagsInFlexWordDocument(AppendedSwFlexWordDocument, reportDataSources, strError)
            If strError <> String.Empty Then Exit Sub

            If booleanAtLeastOneTagReplaced Then
                AppendedSwFlexWordDocument.Save(strError)
                If strError <> String.Empty Then Exit Sub
            End If

            ' Closed before its path is recorded, so later steps read a finished file.
            AppendedSwFlexWordDocument.CloseDocument(strError)
            If strError <> String.Empty Then Exit Sub


            params.Temp.ListTempWordOutputPaths.Add(strOutputPathAndFileName)

            If params.SaveAsPdf Then

                'The output PDFs are stored into their own temp locations
                'and added to the list of Pdf files to save as one large PDF
                Dim strPdfOutputPath As String = SwFile.FileSpecWithTrailingSlash(params.TempSaveAsPath) & SwString.StrLeftBeforeLastString(SwFile.FileSpecFileName(strOutputPathAndFileName), ".", "") & ".pdf"

                params.Temp.ListTempPdfOutputPaths.Add(strPdfOutputPath)

                WordApp = ValidateWordAppIsStillValid(WordApp)
                SwPdfGenerator.WordSaveToPdf(WordApp, strOutputPathAndFileName, strPdfOutputPath, strError)
                If strError <> String.Empty Then Exit Sub

                ' Here WordApp is recycled only when a PDF was exported, because FlexWord itself
                ' never starts Word.
                Word.Application.Shutdown(WordApp)
                WordApp = New Microsoft.Office.Interop.Word.Application
            End If

        Catch ex As Exception

            strError = ex.Message
            Exit Sub

        End Try


    End Sub

    ''' <summary>
    ''' Reading ActiveDocument is the probe. Any exception, including Word's error when no document
    ''' is open, yields a new instance. Nothing also yields a new instance, so the result is never
    ''' Nothing.
    ''' </summary>
    Private Function ValidateWordAppIsStillValid(ByVal wrdApp As Microsoft.Office.Interop.Word.Application) As Microsoft.Office.Interop.Word.Application
        If wrdApp IsNot Nothing Then
            Try
                Dim tempDoc As Microsoft.Office.Interop.Word.Document = wrdApp.ActiveDocument
            Catch ex As Exception
                wrdApp = New Microsoft.Office.Interop.Word.Application
            End Try
        Else
            wrdApp = New Microsoft.Office.Interop.Word.Application
        End If

        Return wrdApp

    End Function

    ''' <summary>
    ''' Collects every field code in the document and returns their values from the data sources as
    ''' a parameter collection.
    ''' </summary>
    Private Function GetWordReportFieldCodeValues(doc As Microsoft.Office.Interop.Word.Document,
                                                  listDataSources As SwReportDataSourceList) As SwParameterCollection
        Dim listDocVariables As List(Of String) = Word.WordReport.GetAllFieldCodes(doc)

        Return listDataSources.NR_GetFieldCodeValueCollection(listDocVariables)

    End Function

    ''' <summary>
    ''' Produces one Excel report through interop. It picks a unique output name, then opens either
    ''' a temp copy of a '(workbook)' template or a new blank workbook.
    ''' CreateAndLoadDataIntoExcelReport adds the report sheets, after which sheet names and print
    ''' titles are tidied. The workbook is saved to TempFilePath and recorded there, and is
    ''' optionally printed to PostScript and converted to PDF.
    ''' </summary>
    Private Sub RunExcelReport(strReportFileFullPath As String,
                               params As SwReportParameters,
                               ByRef strError As String)

        Try

            If params.ExcelApplication Is Nothing Then
                params.ExcelApplication = New Excel.Application()
            End If

            ' Any path containing '(workbook)', in any case, runs as a whole-workbook report. The
            ' flag is set on params and is not cleared here for the reports that follow.
            If strReportFileFullPath.ToLower Like "*(workbook)*" Then
                params.IsWorkbookReport = True
            End If

            Dim strOutputPathAndFileName As String = String.Empty
            ' Unlike the Word reports, the timestamp here follows a bare hyphen: 'Loads' becomes
            ' 'Loads-<timestamp>'.
            Dim strDateTime As String = "-" & Now.ToString("yyyy-MM-dd-HH-mm-ss")
            Dim outputFilePath As String

            If params.DefaultFileName <> String.Empty Then

                outputFilePath = GetOutputPath(params, True)

                ' With DefaultFileName 'Plant.xlsx', the name is 'Plant-<timestamp>.xls', made
                ' unique in the output folder. Without it, template 'Loads.xlsm' gives
                ' 'Loads-<timestamp>.xlsx'. Only the file name is used later, because the workbook
                ' is saved in TempFilePath.
                Dim strUniqueDefaultFileNameWithoutExtension As String = SwFile.GetUniqueFileNameForSave(outputFilePath,
                                                                                                         SwFile.FileSpecWithoutExt(params.DefaultFileName) &
                                                                                                         strDateTime & ".xls",
                                                                                                         " (0)")

                strOutputPathAndFileName = GetOutputPath(params, True) & strUniqueDefaultFileNameWithoutExtension
            Else
                Dim strTempNameOnly As String = SwFile.FileSpecFileName(SwFile.FileSpecWithoutExt(strReportFileFullPath))
                Dim strUniqueTempFilename As String = SwFile.GetUniqueFileNameForSave(GetOutputPath(params, True), strTempNameOnly & strDateTime & ".xlsx", " (0)")
                strOutputPathAndFileName = GetOutputPath(params, True) & strUniqueTempFilename
            End If

            Dim workbookOutput As Excel.Workbook = Nothing

            If params.IsWorkbookReport Then

                'This is done to keep the read only setting on the original report. 
                Dim strWorkbookReportFilenameTemp As String = SwFile.TempFileGetName(TempFilePath, "Temp Workbook Report", ".xlsx")
                strError = SwFile.FileCopy(strReportFileFullPath, strWorkbookReportFilenameTemp, True)
                If strError <> String.Empty Then Exit Sub

                workbookOutput = SwExcel.Application.OpenWorkbook(params.ExcelApplication, strWorkbookReportFilenameTemp, False, strError)
                If workbookOutput Is Nothing Then Exit Sub

            Else

                'Create a new workbook for the output
                Dim xlsWorksheet As Excel.Worksheet = SwExcel.Application.NewWorkbook(strError, params.ExcelApplication)
                If xlsWorksheet Is Nothing Then Exit Sub

                workbookOutput = SwExcel.Worksheet.GetWorksheetParent(xlsWorksheet)
                If workbookOutput Is Nothing Then Exit Sub

                SwExcel.Workbook.RenameWorksheet(workbookOutput, "Sheet1", "Sheet4")

            End If

            ' Display alerts are turned off so that sheet deletion and SaveAs do not stop to ask
            ' the user.
            SwExcel.Application.SetDisplayAlerts(workbookOutput.Application, False)

            ' The cancel flag is reset for each report. The report run can set it through the
            ' ByRef argument.
            params.IsCancelled = False

            'this is the name of the report to run.
            Dim STR_ActiveSheetFileName As String = SwFile.FileSpecFileName(strReportFileFullPath)

            CreateAndLoadDataIntoExcelReport(workbookOutput, STR_ActiveSheetFileName, params.AllowDetailGenerationV2, params.IsCancelled, strError)
            If strError <> String.Empty Then Exit Sub

            ' This reads params.ProgressForm, not ProgressForm5. An Abort there, or a cancel from
            ' the run, becomes the error 'Report Generation Canceled'.
            If Not params.ProgressForm Is Nothing Then
                If params.ProgressForm.Abort Then params.IsCancelled = True
                If params.IsCancelled Then
                    strError = "Report Generation Canceled"
                    Exit Sub
                End If
            End If

            ' In a workbook report, the first sheet is deleted and its name given to the last
            ' sheet. For example, with sheets 'Data', 'Calc' and an appended output sheet, 'Data'
            ' goes away and the output sheet is renamed 'Data'.
            If params.IsWorkbookReport Then

                SwExcel.Application.SetDisplayAlerts(workbookOutput.Application, False)

                Dim strFirstWorksheetName As String = "Output"

                Dim worksheetFirst As Excel.Worksheet = SwExcel.Workbook.GetFirstWorksheet(workbookOutput)
                If Not worksheetFirst Is Nothing Then
                    strFirstWorksheetName = worksheetFirst.Name
                    Try
                        worksheetFirst.Delete()
                    Catch ex As Exception

                    End Try
                End If

                Dim worksheetLast As Excel.Worksheet = SwExcel.Workbook.GetLastWorksheet(workbookOutput)
                If Not worksheetLast Is Nothing Then SwExcel.Worksheet.SetWorksheetName(worksheetLast, strFirstWorksheetName)
            Else
                SwExcel.Workbook.DeleteDefaultWorksheets(workbookOutput)
            End If

            'Reapply the print titles on each sheet
            Try
                ' Assigning each print-title setting to itself applies it again on every sheet.
                ' Any failure is ignored so the report still gets saved.
                For Each ws As Excel.Worksheet In workbookOutput.Worksheets
                    ws.PageSetup.PrintTitleRows = ws.PageSetup.PrintTitleRows
                    ws.PageSetup.PrintTitleColumns = ws.PageSetup.PrintTitleColumns
                Next
            Catch ex As Exception

            End Try

            ' The output is saved in TempFilePath under the name chosen above. The folder is
            ' created when missing, and the extension may be changed to xlsx by
            ' UpgradeFileNameToXlsxIfPossible.
            Dim strMacroOutputPath2 As String = SwFile.FileSpecWithTrailingSlash(TempFilePath) & SwFile.FileSpecFileName(strOutputPathAndFileName)

            SwDirectory.DirectoryEnsureExists(SwFile.FileSpecPath(strMacroOutputPath2, True))

            strMacroOutputPath2 = SwExcel.Workbook.UpgradeFileNameToXlsxIfPossible(workbookOutput, strMacroOutputPath2)

            ' The path is recorded before SaveAs runs, and a save error stops the run with a
            ' message that names the file.
            params.Temp.ListTempExcelOutputPaths.Add(strMacroOutputPath2)

            strError = SwExcel.Workbook.SaveAs(workbookOutput, strMacroOutputPath2, True, CType(-1, Excel.XlFileFormat))

            If strError <> String.Empty Then

                'TFS-3124
                strError = "Unable to save Excel version of report '" & strMacroOutputPath2 & "': " & strError
                Exit Sub

            End If

            If params.SaveAsPdf Then

                'The output PDFs are stored into their own temp locations
                'and added to the list of Pdf files to save as one large PDF
                Try
                    'Create the name of the PostScript file.
                    Dim strPostScriptFile As String = SwFile.FileSpecWithoutTrailingSlash(TempFilePath) & "\Report.ps"
                    Dim strPdfOutputPath As String = SwFile.FileSpecWithoutExt(strOutputPathAndFileName) & ".pdf"

                    ' When reports are merged, the PDF goes to TempFilePath and joins the list
                    ' that SaveDocumentsToPdf combines. When they are saved individually, it is
                    ' written straight beside the output-folder name and is not listed.
                    If params.SaveMultipleReportsIndividually = False Then
                        strPdfOutputPath = SwFile.FileSpecWithTrailingSlash(TempFilePath) & SwString.StrLeftBeforeLastString(SwFile.FileSpecFileName(strOutputPathAndFileName), ".", "") & ".pdf"
                        params.Temp.ListTempPdfOutputPaths.Add(strPdfOutputPath)
                    End If

                    ' Printing to file with the PostScript printer produces the input that
                    ' Ghostscript turns into the PDF.
                    workbookOutput.PrintOut(ActivePrinter:=PostscriptPrinterName, PrintToFile:=True, PrToFileName:=strPostScriptFile)

                    Dim pdfGenerator As SwGhostscript = New SwGhostscript
                    strError = pdfGenerator.PostscriptToPDF(strPostScriptFile, strPdfOutputPath)
                    If strError <> String.Empty Then Exit Sub

                Catch ex3 As Exception
                    strError = "Unable to convert report to PDF: " & ex3.Message
                    Exit Sub
                End Try
            End If

            ' Closed without saving, because the file was already written by SaveAs.
            workbookOutput.Close(SaveChanges:=False)

        Catch ex As Exception
            strError = "Error creating report: " & ex.Message

        End Try

    End Sub

    ''' <summary>
    ''' FlexCel version of RunExcelReport. It chooses an xlsx or xlsm output name, then opens a temp
    ''' copy of a '(workbook)' template, a cleared copy of a macro template, or a blank workbook.
    ''' Report sheets are added, and the result is saved to TempFilePath, recorded, and optionally
    ''' exported to PDF and, for individually saved reports, to CSV.
    ''' </summary>
    Private Sub RunFlexcelReport(strReportFileFullPath As String,
                                 params As SwReportParameters,
                                 ByRef strError As String)

        Try

            If strReportFileFullPath.ToLower Like "*(workbook)*" Then
                params.IsWorkbookReport = True
            End If

            Dim strOutputPathAndFileName As String = String.Empty
            Dim strDateTime As String = "-" & Now.ToString("yyyy-MM-dd-HH-mm-ss")

            ' Output extension: an .xls template becomes .xlsm when it has macros and
            ' ExcludeMacrosFromOutputFlexcelReport is off, otherwise .xlsx. An .xlsm template
            ' stays .xlsm, and everything else becomes .xlsx. From here on, strExt includes the
            ' dot.
            Dim strExt As String = SwFile.FileSpecFileExt(strReportFileFullPath).ToLower

            If strExt = "xls" Then
                Dim tempFxFile As FlexCel.XlsAdapter.XlsFile = SwFlexCel.Application.OpenWorkbook(strReportFileFullPath, False, strError)
                If strError <> String.Empty Then Exit Sub

                If tempFxFile.HasMacros AndAlso params.ExcludeMacrosFromOutputFlexcelReport = False Then
                    strExt = ".xlsm"
                Else
                    strExt = ".xlsx"
                End If

            ElseIf strExt = "xlsm" Then
                strExt = ".xlsm"
            Else
                strExt = ".xlsx"
            End If

            If params.DefaultFileName <> String.Empty Then

                Dim strOutputPath As String = GetOutputPath(params, True)

                Dim strUniqueDefaultFileNameWithoutExtension As String = SwFile.GetUniqueFileNameForSave(strOutputPath,
                                                                                                         SwFile.FileSpecWithoutExt(params.DefaultFileName) &
                                                                                                         strDateTime & strExt,
                                                                                                         " (0)")

                'If each report is run separately for a given drawing, then append the report name and the report date now.
                If params.RunReportsSeparatelyPerDrawing Then
                    ' Per drawing, the name is rebuilt as '<DefaultFileName> - <template name> -
                    ' <timestamp><ext>' and made unique. For example, 'Unit A' with 'Valves.xlsx'
                    ' gives 'Unit A - Valves - <timestamp>.xlsx'.
                    strUniqueDefaultFileNameWithoutExtension = SwFile.FileSpecWithoutExt(params.DefaultFileName)
                    strUniqueDefaultFileNameWithoutExtension &= " - " & SwFile.FileSpecFileName(SwFile.FileSpecWithoutExt(strReportFileFullPath))
                    strUniqueDefaultFileNameWithoutExtension &= " - " & Now.ToString("yyyy-MM-dd-HH-mm-ss") & strExt
                    strUniqueDefaultFileNameWithoutExtension = SwFile.GetUniqueFileNameForSave(strOutputPath, strUniqueDefaultFileNameWithoutExtension, " (0)")
                End If


                strOutputPathAndFileName = strOutputPath & strUniqueDefaultFileNameWithoutExtension

            Else
                ' Without DefaultFileName, the template's own name is used, for example
                ' 'Loads.xlsm' gives 'Loads-<timestamp>.xlsm', made unique in the output folder.
                Dim strTempNameOnly As String = SwFile.FileSpecFileName(SwFile.FileSpecWithoutExt(strReportFileFullPath))
                Dim outputFilePath As String = GetOutputPath(params, True)
                Dim strUniqueTempFilename As String = SwFile.GetUniqueFileNameForSave(outputFilePath, strTempNameOnly & strDateTime & strExt, " (0)")

                Dim strOutputPathAndFileNameTemp As String = outputFilePath & strUniqueTempFilename

                strOutputPathAndFileName = strOutputPathAndFileNameTemp

            End If

            Dim workbookOutput As FlexCel.XlsAdapter.XlsFile = Nothing

            ' A workbook report opens a temp copy with the same extension, so the template file
            ' itself is never written.
            If params.IsWorkbookReport Then

                'This is done to keep the read only setting on the original report. 
                Dim strWorkbookReportFilenameTemp As String = SwFile.TempFileGetName(TempFilePath,
                                                                                 "Temp Workbook Report",
                                                                                 strExt)

                strError = SwFile.FileCopy(strReportFileFullPath, strWorkbookReportFilenameTemp, True)
                If strError <> String.Empty Then Exit Sub

                workbookOutput = SwFlexCel.Application.OpenWorkbook(strWorkbookReportFilenameTemp,
                                                                    False,
                                                                    strError)
                If workbookOutput Is Nothing OrElse strError <> String.Empty Then Exit Sub

            ElseIf strExt = ".xlsm" Then

                'This is to allow a workbook with macros to be saved with macros.

                Dim source As String = TempFilePath & "\" & SwFile.GetUniqueFileNameForSave(TempFilePath,
                             "Temp Macro File.xlsm", " (0)")

                ' A macro template is copied to a unique 'Temp Macro File.xlsm' in TempFilePath
                ' and opened, so its macros carry into the output.
                strError = SwFile.FileCopy(strReportFileFullPath, source, False)
                If strError <> String.Empty Then Exit Sub

                workbookOutput = SwFlexCel.Application.OpenWorkbook(source, False, strError)
                If strError <> String.Empty Then Exit Sub


                Dim listDataValidationInfo As List(Of Tuple(Of FlexCel.Core.TDataValidationInfo, List(Of FlexCel.Core.TXlsCellRange)))
                listDataValidationInfo = New List(Of Tuple(Of FlexCel.Core.TDataValidationInfo, List(Of FlexCel.Core.TXlsCellRange)))

                ' The data validations of the active sheet, numbered from 1, are captured with
                ' their ranges. Entries that are Nothing, have no ranges or throw are skipped.
                Dim lastSheetIndex As Integer = workbookOutput.DataValidationCount
                For i As Integer = 1 To lastSheetIndex
                    Try
                        Dim dataValidationInfo As FlexCel.Core.TDataValidationInfo = workbookOutput.GetDataValidationInfo(i)
                        If dataValidationInfo Is Nothing Then Continue For
                        Dim ranges As FlexCel.Core.TXlsCellRange() = workbookOutput.GetDataValidationRanges(i)
                        If ranges.Count = 0 Then Continue For

                        listDataValidationInfo.Add(New Tuple(Of FlexCel.Core.TDataValidationInfo, List(Of FlexCel.Core.TXlsCellRange))(dataValidationInfo, ranges.ToList))
                    Catch ex2 As Exception

                    End Try
                Next

                ' The template's cells are cleared so the report starts empty, and each captured
                ' validation rule is then added back on every one of its original ranges.
                workbookOutput.ClearSheet()
                For Each validationTuple As Tuple(Of FlexCel.Core.TDataValidationInfo, List(Of FlexCel.Core.TXlsCellRange)) In listDataValidationInfo
                    Dim dataValidationInfo As FlexCel.Core.TDataValidationInfo = validationTuple.Item1
                    Dim ranges As List(Of FlexCel.Core.TXlsCellRange) = validationTuple.Item2

                    For Each cellRange As FlexCel.Core.TXlsCellRange In ranges

                        workbookOutput.AddDataValidation(cellRange, dataValidationInfo)

                    Next
                Next

            Else
                'Open Blank
                workbookOutput = SwFlexCel.Application.NewWorkbook(strError,
                                                                   1,
                                                                   True)

            End If

            ' The cancel flag is reset for each report before the run, which can set it through
            ' the ByRef argument.
            params.IsCancelled = False

            'this is the name of the report to run.
            Dim strActiveSheetFileName As String = SwFile.FileSpecFileName(strReportFileFullPath)

            CreateAndLoadDataIntoFlexcelReport(workbookOutput, strActiveSheetFileName, params.IsCancelled, params.IsWorkbookReport, strError)
            If strError <> String.Empty Then Exit Sub

            ' As in the interop path, an Abort on params.ProgressForm or a cancel from the run
            ' stops with 'Report Generation Canceled'.
            If Not params.ProgressForm Is Nothing Then
                If params.ProgressForm.Abort Then params.IsCancelled = True
                If params.IsCancelled Then
                    strError = "Report Generation Canceled"
                    Exit Sub
                End If
            End If

            ' In a workbook report, the first sheet's name is read and given to the last sheet,
            ' the one at index SheetCount. The first sheet is not deleted on this path.
            If params.IsWorkbookReport Then

                Dim strFirstWorksheetName As String = "Output"
                workbookOutput.ActiveSheet = 1
                strFirstWorksheetName = workbookOutput.SheetName
                'Set the last sheet to the original name 
                workbookOutput.ActiveSheet = 1
                SwFlexCel.Worksheet.SetWorksheetName(workbookOutput, strFirstWorksheetName, workbookOutput.SheetCount, False)
            Else
                SwFlexCel.Workbook.DeleteDefaultWorksheets(workbookOutput)
            End If

            'Set sheets to print to fit.
            Try

                ' PrintToFit is set on every sheet in turn, and the sheet that was active before
                ' is restored afterwards. Errors here are ignored.
                Dim savedSheet As Integer = workbookOutput.ActiveSheet
                Dim sheetCount As Integer = workbookOutput.SheetCount

                For i = 1 To sheetCount

                    workbookOutput.ActiveSheet = i

                    Dim mg1 As New FlexCel.Core.TXlsMargins(1, 1, workbookOutput.ColCount, workbookOutput.RowCount, 1, 1)

                    workbookOutput.PrintToFit = True

                Next

                workbookOutput.ActiveSheet = savedSheet

            Catch ex As Exception

            End Try

            Dim outputPath As String = SwFile.FileSpecWithTrailingSlash(TempFilePath)

            SwDirectory.DirectoryEnsureExists(outputPath)

            Dim strFile As String = String.Empty

            'Keep macros if the workbook has them
            If workbookOutput.HasMacros Then
                ' A workbook with macros gets an xlsm-style name and any other workbook an
                ' xlsx-style name, made unique in TempFilePath. This is the file the merge step
                ' and SaveReportsInProperLocation work with.
                strFile = SwFile.GetUniqueFileNameForSave(outputPath, SwFlexCel.Workbook.UpgradeFileNameToXlsMIfPossible(SwFile.FileSpecFileName(strOutputPathAndFileName)), " (0)")
            Else
                strFile = SwFile.GetUniqueFileNameForSave(outputPath, SwFlexCel.Workbook.UpgradeFileNameToXlsxIfPossible(SwFile.FileSpecFileName(strOutputPathAndFileName)), " (0)")
            End If

            Dim strMacroOutputPath3 As String = outputPath & strFile

            ' Recorded before saving. A save error stops the run with a message that names the
            ' file.
            params.Temp.ListTempExcelOutputPaths.Add(strMacroOutputPath3)

            strError = SwFlexCel.Workbook.SaveAs(workbookOutput, strMacroOutputPath3, False, "")

            If strError <> String.Empty Then

                'TFS-3124
                strError = "Unable to save Excel version of report '" & strMacroOutputPath3 & "': " & strError
                Exit Sub

            End If

            If params.SaveAsPdf Then

                Try

                    Dim strPdfOutputPath As String = SwFile.FileSpecWithoutExt(strOutputPathAndFileName) & ".pdf"

                    If params.SaveMultipleReportsIndividually = False Then
                        ' For merged output, the PDF gets a unique name in TempFilePath and is
                        ' listed for SaveDocumentsToPdf. For individual output, it goes beside the
                        ' output-folder name and is not listed.
                        strPdfOutputPath = SwFile.FileSpecWithTrailingSlash(TempFilePath) & SwFile.GetUniqueFileNameForSave(SwFile.FileSpecWithTrailingSlash(TempFilePath), SwString.StrLeftBeforeLastString(SwFile.FileSpecFileName(strOutputPathAndFileName), ".", "") & ".pdf", " (0)")
                        params.Temp.ListTempPdfOutputPaths.Add(strPdfOutputPath)
                    End If

                    Dim intFirstCol As Integer = 0
                    Dim intFirstRow As Integer = 0
                    Dim intLastRow As Integer = 0
                    Dim intLastCol As Integer = 0
                    SwFlexCel.Worksheet.GetUsedArea(workbookOutput, intFirstRow, intFirstCol, intLastRow, intLastCol)
                    ' Fit-to-page printing is set again on the active sheet before FlexCel renders
                    ' the PDF.
                    workbookOutput.PrintToFit = True
                    workbookOutput.PrintNumberOfVerticalPages = 0

                    SwPdfGenerator.FlexcelSaveToPdf(workbookOutput, strPdfOutputPath, strError)
                    If strError <> String.Empty Then Exit Sub

                Catch ex3 As Exception
                    strError = "Unable to convert report to PDF: " & ex3.Message
                    Exit Sub
                End Try
            End If

            ' A CSV per report is written only when reports are saved individually. For merged
            ' output, MergeFlexcelFilesAndReturnPath writes one CSV from the merged workbook
            ' instead.
            If params.SaveToCSV Then
                If params.SaveMultipleReportsIndividually Then
                    Dim strCsvName = SwFile.FileSpecWithoutExt(strMacroOutputPath3) & ".csv"
                    Dim strOutputCsvPath = SwFlexCel.Workbook.SaveToCSV(workbookOutput, strCsvName, strError, ","c, False)

                    If strError <> String.Empty Then Exit Sub
                    If strOutputCsvPath <> String.Empty Then
                        params.Temp.ListTempCSVOutputPaths.Add(strOutputCsvPath)
                    End If
                End If
            End If

        Catch ex As Exception
            strError = "Error creating report: " & ex.Message

        End Try

    End Sub

    ''' <summary>
    ''' Runs one interop report definition against the data sources and copies its result sheets to
    ''' the end of xlBookOutput. A single-sheet result becomes one sheet named from the report's
    ''' TabName property or from the report file name. A multi-sheet result is copied sheet by
    ''' sheet. A macro named '&lt;active sheet&gt;.AfterReportCreated' in the result is run when
    ''' present, and the result workbook is then closed unsaved.
    ''' </summary>
    Private Sub CreateAndLoadDataIntoExcelReport(xlBookOutput As Excel.Workbook,
                                                 strReportFileName As String,
                                                 boolAllowDetailGenerationV2 As Boolean,
                                                 ByRef boolCanceled As Boolean,
                                                 ByRef strError As String)

        Dim dbConn As SwDbConnection
        Dim strReportFullPath As String
        Dim strReportName As String
        Dim report As SwDseReport
        Dim ds As SwReportDataSource
        Dim wbOutputOneSheet As Excel.Workbook

        dbConn = DbConnection

        ' Without an output workbook, a new one is created here. Since xlBookOutput is passed
        ' ByVal, the caller never receives it.
        If xlBookOutput Is Nothing Then
            Dim wksOutput As Excel.Worksheet = SwExcel.Application.NewWorkbook(strError, Nothing)
            If strError <> String.Empty Then Exit Sub

            xlBookOutput = wksOutput.Parent
        End If

        'Execute the report
        strReportFullPath = ReportPath(True) & strReportFileName

        ' The file name without extension becomes the default tab name and appears in error
        ' messages, for example 'Unable to generate report 'Loads': ...'.
        strReportName = SwFile.FileSpecWithoutExt(strReportFileName)

        ' The report shares the DataSources property, which LoadDataSources fills next, so the
        ' report sees the loaded tables.
        report = New SwDseReport(strReportFullPath, DataSources, dbConn)

        'Load the data sources into the report
        strError = LoadDataSources(DataSources, dbConn)
        If strError <> String.Empty Then Exit Sub

        'TFS-3854
        ds = DataSources.FindByDataSourceName("_Header", True, False, "", Nothing, Nothing)
        ' When a _Header data source exists, the report's file prefix is written into the
        ' ReportName column of its first row.
        If Not ds Is Nothing Then
            Dim dt As DataTable = ds.DataTable
            If Not dt Is Nothing Then
                dt.Rows(0).SetValue("ReportName", SwFile.FileSpecFilePrefix(strReportFileName))
            End If
        End If

        report.AllowDetailGenerationV2 = boolAllowDetailGenerationV2

        ' Query events raised by the report are passed on to the Parameters field through
        ' AfterLocalDatabaseQueryExecutedHandler.
        AddHandler report.AfterLocalDatabaseQueryExecuted, AddressOf AfterLocalDatabaseQueryExecutedHandler

        wbOutputOneSheet = Nothing

        Try

            ' Exceptions from the run are turned into strError, so both kinds of failure get the
            ' same report-name prefix below.
            wbOutputOneSheet = report.RunReport(DseReportFlags.None, Nothing, xlBookOutput, boolCanceled, strError, Nothing)
        Catch ex As Exception
            strError = ex.Message
        End Try

        If strError <> String.Empty Then
            strError = "Unable to generate report '" & strReportName & "': " & strError
        Else

            If xlBookOutput Is Nothing Then
                Dim wksOutput As Excel.Worksheet = SwExcel.Application.NewWorkbook(strError, wbOutputOneSheet.Application)
                If strError <> String.Empty Then Exit Sub

                xlBookOutput = wksOutput.Parent
            End If

            Try
                ' A cancel, or a run that returned no workbook, ends here without copying anything
                ' into the output.
                If boolCanceled Then Exit Sub
                If wbOutputOneSheet Is Nothing Then Exit Sub

                Dim worksheetActive As Excel.Worksheet = SwExcel.Workbook.GetActiveWorksheet(wbOutputOneSheet)

                Try
                    ' Runs the sheet macro, quoted so that names with spaces work: sheet 'Cost
                    ' Summary' calls ''Cost Summary.AfterReportCreated''. A workbook without that
                    ' macro throws, and that is ignored.
                    wbOutputOneSheet.Application.Run("'" & worksheetActive.Name & ".AfterReportCreated'")
                Catch ex As Exception

                End Try

                If wbOutputOneSheet.Worksheets.Count = 1 Then

                    Dim worksheetCopy As Excel.Worksheet = Nothing
                    Dim worksheetOutput As Excel.Worksheet = SwExcel.Workbook.GetLastWorksheet(xlBookOutput)
                    ' The active sheet is copied after the current last sheet of the output. The
                    ' copy then becomes the new last sheet, which is the one renamed below.
                    worksheetActive.Copy(Type.Missing, worksheetOutput)
                    worksheetCopy = SwExcel.Workbook.GetLastWorksheet(xlBookOutput)

                    If Not worksheetCopy Is Nothing Then

                        Dim strTabName As String = strReportName
                        ' Section X may hold ReportProperties/TabName, which overrides the
                        ' file-based name. For example, 'Loads.xlsx' with TabName 'Load Table'
                        ' names the sheet 'Load Table'.
                        Dim dseSection As DseSection = report.GetSection("X")

                        If Not dseSection Is Nothing Then

                            Dim xnodeReportProperties = dseSection.Root.GetNodeByName("ReportProperties")

                            If Not xnodeReportProperties Is Nothing Then

                                Dim xnodeTabName = xnodeReportProperties.GetNodeByName("TabName")

                                If Not xnodeTabName Is Nothing Then

                                    strTabName = xnodeTabName.Value

                                End If

                            End If

                        End If

                        SwExcel.Worksheet.SetWorksheetName(worksheetCopy, strTabName)

                    End If
                Else
                    'Copy each worksheet of the report output to the end of the output workbook.

                    For Each worksheetActive In wbOutputOneSheet.Worksheets
                        Try
                            ' Each result sheet goes after the current last sheet, so the order is
                            ' kept. A sheet that fails to copy is skipped without an error.
                            worksheetActive.Copy(Type.Missing, SwExcel.Workbook.GetLastWorksheet(xlBookOutput))
                            Dim tempWs As Excel.Worksheet = SwExcel.Workbook.GetLastWorksheet(xlBookOutput)
                        Catch ex As Exception

                        End Try
                    Next

                End If


            Catch ex As Exception
                strError = "Error Creating Report: " & ex.Message
                Exit Sub
            End Try

            Try
                ' The result workbook is closed without saving. A failure here sets strError even
                ' though the sheets were already copied.
                wbOutputOneSheet.Close(SaveChanges:=False)
            Catch ex2 As Exception
                strError = "Unable to close Workbook: " & ex2.Message

            End Try
        End If
    End Sub

    ''' <summary>
    ''' FlexCel version of CreateAndLoadDataIntoExcelReport. It runs the report with its own data
    ''' sources into fxlsBookOutput, passing the IsWorkBookReport flag for workbook reports. When
    ''' the result is a one-sheet file, that sheet is appended to the output if it is a separate
    ''' object, and the active sheet is named from TabName or from the report file name.
    ''' </summary>
    Private Sub CreateAndLoadDataIntoFlexcelReport(fxlsBookOutput As FlexCel.XlsAdapter.XlsFile,
                                                    strReportFileName As String,
                                                    ByRef boolCanceled As Boolean,
                                                    boolIsWorkbookReport As Boolean,
                                                     ByRef strError As String)

        Dim dbConn As SwDbConnection
        Dim strReportFullPath As String
        Dim strReportName As String
        Dim report As SwFlexReport
        Dim ds As SwReportDataSource
        Dim isXlsm As Boolean = SwFile.FileSpecFileExt(strReportFileName).ToLower = "xlsm"

        dbConn = DbConnection

        ' Without an output workbook, an xlsm report is copied to a unique temp file whose first
        ' sheet is cleared, which keeps its macros. Other reports get a new blank workbook.
        If fxlsBookOutput Is Nothing Then
            'Create a blank workbook
            If isXlsm = True Then

                Dim strSource As String = TempFilePath & SwFile.GetUniqueFileNameForSave(TempFilePath,
                                                                                         "Temp Macro File.xlsm", " (0)")

                strError = SwFile.FileCopy(strReportFileName, strSource, False)
                If strError <> String.Empty Then Exit Sub

                fxlsBookOutput = SwFlexCel.Application.OpenWorkbook(strSource, False, strError)
                If strError <> String.Empty Then Exit Sub

                fxlsBookOutput.ActiveSheet = 1
                fxlsBookOutput.ClearSheet()

            Else
                fxlsBookOutput = SwFlexCel.Application.NewWorkbook(strError,
                                                                   1,
                                                                   False)
                If strError <> String.Empty Then Exit Sub
            End If

        End If

        'Execute the report

        strReportFullPath = ReportPath(True) & strReportFileName

        strReportName = SwFile.FileSpecWithoutExt(strReportFileName)

        ' Unlike the interop path, the report creates its own data source list (Nothing is
        ' passed), and LoadDataSources fills that list.
        report = New SwFlexReport(strReportFullPath, Nothing, dbConn)

        'load the data.
        strError = LoadDataSources(report.DataSources, dbConn)
        If strError <> String.Empty Then Exit Sub

        'TFS-3854
        ds = report.DataSources.FindByDataSourceName("_Header", True, False, "", Nothing, Nothing)
        If Not ds Is Nothing Then
            Dim dt As DataTable = ds.DataTable
            If Not dt Is Nothing Then
                dt.Rows(0).SetValue("ReportName", SwFile.FileSpecFilePrefix(strReportFileName))
            End If
        End If

        AddHandler report.AfterLocalDatabaseQueryExecuted, AddressOf AfterLocalDatabaseQueryExecutedHandler

        Dim fxlsReportOutputWorksheet As FlexCel.XlsAdapter.XlsFile = Nothing

        Try
            Dim flags As DseReportFlags = DseReportFlags.None
            ' Workbook reports run with IsWorkBookReport so the report fills the template workbook
            ' instead of a fresh sheet.
            If boolIsWorkbookReport Then

                flags = DseReportFlags.IsWorkBookReport

            End If

            fxlsReportOutputWorksheet = report.RunReport(flags, Nothing, fxlsBookOutput, boolCanceled, strError, Nothing)


        Catch ex As Exception
            strError = ex.Message
        End Try

        If strError <> String.Empty Then
            strError = "Unable to generate report '" & strReportName & "': " & strError
        Else

            If fxlsBookOutput Is Nothing Then

                fxlsBookOutput = SwFlexCel.Application.NewWorkbook(strError,
                                                                   1,
                                                                   True)
                If strError <> String.Empty Then Exit Sub
            End If

            Try
                If boolCanceled Then Exit Sub
                If fxlsBookOutput Is Nothing Then Exit Sub
                ' When the report returned a separate one-sheet file, its sheet is appended and
                ' made active. When it wrote into the output directly, the active sheet is simply
                ' renamed. In both cases SheetName renames the active sheet.
                If fxlsReportOutputWorksheet.SheetCount = 1 Then
                    If fxlsBookOutput IsNot fxlsReportOutputWorksheet Then
                        fxlsBookOutput.InsertAndCopySheets(1, fxlsBookOutput.SheetCount + 1, 1, fxlsReportOutputWorksheet)
                        fxlsBookOutput.ActiveSheet = fxlsBookOutput.SheetCount
                    End If


                    If Not fxlsBookOutput Is Nothing Then
                        Dim strTabName As String = strReportName

                        Dim dseSection As DseSection = report.GetSection("X")

                        If Not dseSection Is Nothing Then

                            Dim xnodeReportProperties = dseSection.Root.GetNodeByName("ReportProperties")

                            If Not xnodeReportProperties Is Nothing Then

                                Dim xnodeTabName = xnodeReportProperties.GetNodeByName("TabName")

                                If Not xnodeTabName Is Nothing Then

                                    strTabName = xnodeTabName.Value

                                End If

                            End If

                        End If

                        fxlsBookOutput.SheetName = strTabName

                    End If
                End If
            Catch ex As Exception
                strError = "Error Creating Report: " & ex.Message
                Exit Sub
            End Try

            Try

            Catch ex As Exception
                strError = "Unable to close Workbook: " & ex.Message

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Passes the event raised after a local database query was executed on to the report parameters.
    ''' </summary>
    Public Sub AfterLocalDatabaseQueryExecutedHandler(sender As Object, e As SwReportsAfterLocalDatabaseQueryExecutedEventArgs)

        ' Forwards to whichever parameters GenerateReports stored last. That includes the nested
        ' parameters of an embedded Excel report once such a report has run.
        Parameters.RaiseAfterLocalDatabaseQueryExecuted(e)

    End Sub

    ''' <summary>
    ''' Decides where the outputs end up and records them in the params.Output*FilePaths lists. With
    ''' SaveDocument, files are copied from the temp folder into the output folder: each temp file
    ''' individually, or the merged Excel, Word and CSV files under unique names. The temp files are
    ''' then deleted. Without SaveDocument, the output lists point at the temp files themselves.
    ''' </summary>
    Private Sub SaveReportsInProperLocation(params As SwReportParameters,
                                            ByRef strError As String)

        Dim strOutputPath As String = GetOutputPath(params, True)
        SwDirectory.DirectoryEnsureExists(strOutputPath)

        If params.SaveDocument Then

            If params.SaveMultipleReportsIndividually Then

                For Each strFilespec In params.Temp.ListTempWordOutputPaths

                    ' Individual outputs keep their temp file names. For example, '<temp>\Audit -
                    ' <timestamp>.docx' becomes '<output>\Audit - <timestamp>.docx', and the copy
                    ' below overwrites a file of that name.
                    params.OutputWordFilePaths.Add(strOutputPath & SwFile.FileSpecFileName(strFilespec))

                Next

                For Each strFilespec In params.Temp.ListTempExcelOutputPaths

                    params.OutputExcelFilePaths.Add(strOutputPath & SwFile.FileSpecFileName(strFilespec))

                Next

                For Each strFilespec In params.Temp.ListTempCSVOutputPaths

                    params.OutputCSVFilePaths.Add(strOutputPath & SwFile.FileSpecFileName(strFilespec))

                Next


                ' The copies pair each Output list with its Temp list by index. They stay aligned
                ' only if the Output lists were empty when this method started.
                For intIndexExcel As Integer = 0 To params.OutputExcelFilePaths.Count - 1
                    strError = SwFile.FileCopy(params.Temp.ListTempExcelOutputPaths(intIndexExcel), params.OutputExcelFilePaths(intIndexExcel), True)
                    If strError <> String.Empty Then Exit Sub
                Next

                For intIndexCsv As Integer = 0 To params.OutputCSVFilePaths.Count - 1
                    strError = SwFile.FileCopy(params.Temp.ListTempCSVOutputPaths(intIndexCsv), params.OutputCSVFilePaths(intIndexCsv), True)
                    If strError <> String.Empty Then Exit Sub
                Next

                For intIndexWord As Integer = 0 To params.OutputWordFilePaths.Count - 1
                    strError = SwFile.FileCopy(params.Temp.ListTempWordOutputPaths(intIndexWord), params.OutputWordFilePaths(intIndexWord), True)
                    If strError <> String.Empty Then Exit Sub
                Next

            Else

                If params.ExcelSaveAsPath <> String.Empty Then

                    ' Merged files get a name made unique in the output folder, so an existing
                    ' file is kept. Index 0 is then the entry just added, assuming the list
                    ' started empty.
                    params.OutputExcelFilePaths.Add(strOutputPath & SwFile.GetUniqueFileNameForSave(strOutputPath, SwFile.FileSpecFileName(params.ExcelSaveAsPath), " (0)"))
                    strError = SwFile.FileCopy(params.ExcelSaveAsPath, params.OutputExcelFilePaths(0), True)
                    If strError <> String.Empty Then Exit Sub

                End If

                If params.WordSaveAsPath <> String.Empty Then

                    params.OutputWordFilePaths.Add(strOutputPath & SwFile.GetUniqueFileNameForSave(strOutputPath, SwFile.FileSpecFileName(params.WordSaveAsPath), " (0)"))
                    strError = SwFile.FileCopy(params.WordSaveAsPath, params.OutputWordFilePaths(0), True)
                    If strError <> String.Empty Then Exit Sub

                End If

                If params.CsvSaveAsPath <> String.Empty Then

                    params.OutputCSVFilePaths.Add(strOutputPath & SwFile.GetUniqueFileNameForSave(strOutputPath, SwFile.FileSpecFileName(params.CsvSaveAsPath), " (0)"))
                    strError = SwFile.FileCopy(params.CsvSaveAsPath, params.OutputCSVFilePaths(0), True)
                    If strError <> String.Empty Then Exit Sub

                End If

            End If

            ' Temp files are deleted once the copies exist. The first deletion error stops the
            ' remaining deletions.
            For Each strTempOutputFile As String In params.Temp.ListTempWordOutputPaths
                SwFile.FileDelete(strTempOutputFile, False, strError)
                If strError <> String.Empty Then Exit Sub
            Next

            For Each strTempOutputFile As String In params.Temp.ListTempExcelOutputPaths
                SwFile.FileDelete(strTempOutputFile, False, strError)
                If strError <> String.Empty Then Exit Sub
            Next

            For Each strTempOutputFile As String In params.Temp.ListTempCSVOutputPaths
                SwFile.FileDelete(strTempOutputFile, False, strError)
                If strError <> String.Empty Then Exit Sub
            Next

            ' The merged Excel file is deleted as well, since its copy now sits in the output
            ' folder.
            If params.ExcelSaveAsPath <> String.Empty Then

                SwFile.FileDelete(params.ExcelSaveAsPath, False, strError)
                If strError <> String.Empty Then Exit Sub

            End If

            If params.WordSaveAsPath <> String.Empty AndAlso params.OutputWordFilePaths.Count > 0 Then

                SwFile.FileDelete(params.WordSaveAsPath, False, strError)
                If strError <> String.Empty Then Exit Sub

                ' WordSaveAsPath now points at the copy in the output folder, which showing then
                ' uses.
                params.WordSaveAsPath = params.OutputWordFilePaths.Item(0)
            End If

        Else

            'The files stay in the temp folder.
            If params.SaveMultipleReportsIndividually Then

                ' Without SaveDocument, the output lists become the same list objects as the temp
                ' lists, so a later change to one shows in the other.
                params.OutputExcelFilePaths = params.Temp.ListTempExcelOutputPaths
                params.OutputWordFilePaths = params.Temp.ListTempWordOutputPaths
                params.OutputCSVFilePaths = params.Temp.ListTempCSVOutputPaths

            Else

                If params.ExcelSaveAsPath <> String.Empty Then

                    params.OutputExcelFilePaths.Add(params.ExcelSaveAsPath)

                End If

                If params.WordSaveAsPath <> String.Empty Then

                    params.OutputWordFilePaths.Add(params.WordSaveAsPath)

                End If

                If params.CsvSaveAsPath <> String.Empty Then

                    params.OutputCSVFilePaths.Add(params.CsvSaveAsPath)

                End If

            End If
        End If

    End Sub

#Region "Insert Excel Spreadsheets into Word Documents"

    'Runs all the Excel reports needed, 
    '   fixes their formats to conform to the style needed for Word
    '   replaces [ExcelReport X] tags with the proper content
    Private Function InsertExcelSpreadSheetsIntoWordDocument(doc As Microsoft.Office.Interop.Word.Document,
                                                         listParams As SwReportParameters,
                                                         ByRef strError As String) As Boolean
        ' Filled for each tag by RunAndPrepExcelReportForEmbeddingInWord.
        ' InsertExcelWorksheetIntoWordDocument then shrinks it by one row through its ByRef
        ' parameter.
        Dim rectUsed As System.Drawing.Rectangle
        Dim boolDocumentModified As Boolean = False
        Dim strErrorMsgHeader As String = String.Empty

        Try

            'loop through each [ExcelReport ] tag in the document
            Do While True

                ' Each pass searches again from the start of the document. This relies on every
                ' processed tag being replaced by its table, so the next search finds the next
                ' tag.
                Dim rngSearch As Microsoft.Office.Interop.Word.Range = doc.Content

                'clear formatting, search forward without wrapping for the next tag
                With rngSearch
                    .Find.ClearFormatting()
                    .Find.Forward = True
                    .Find.Wrap = WdFindWrap.wdFindStop
                    .Find.Text = "[ExcelReport "
                    .Find.Execute()
                End With

                'loop until the end of all [ExcelReport ] Tags
                If Not rngSearch.Find.Found Then
                    Exit Do
                End If

                'Collapse the range to remove the start tag
                'and move the end of the range to the end of the tag
                With rngSearch
                    ' Collapsing to the end of the found text and extending to the next ']' leaves
                    ' only the parameters. For example, '[ExcelReport
                    ' Name=Loads.xlsx;TableWidth=6.5]' gives 'Name=Loads.xlsx;TableWidth=6.5'.
                    .Collapse(WdCollapseDirection.wdCollapseEnd)
                    .MoveEndUntil("]", WdConstants.wdForward)
                End With

                Dim strTag As String = rngSearch.Text
                ' Parameters are split on ';' into pairs and on '=' into name and value, for
                ' example Name, TableWidth, RepeatHeaderRows and FontPercentage.
                Dim paramTagContents As SwParameterCollection = SwParameterCollection.FromString(strTag, ";", "=", False)

                'Read Tag parameters
                Dim strExcelReportName As String = paramTagContents.GetParameterString("Name", "").Trim()

                ' A tag without a Name stops all tag processing with an error that quotes the tag
                ' text.
                If strExcelReportName = String.Empty Then
                    strError = $"Unable to generate embedded Excel Report.  Name parameter not specified in tag {strTag}"
                    Exit Do
                End If

                strErrorMsgHeader = $"Error running embedded Excel report {strExcelReportName}"

                'Store location of tag to be replaced
                With rngSearch
                    ' Widening back by the length of '[ExcelReport ' (13 characters) and forward
                    ' by one covers the whole tag, including ']', so the paste replaces it.
                    .Start -= rngSearch.Find.Text.Length
                    .End += 1
                End With

                Dim listRowsWithMerges As New List(Of Integer)

                ' Runs the report and prepares its first sheet. rectUsed and listRowsWithMerges
                ' come back describing that sheet.
                Dim xlSheet As Excel.Worksheet = RunAndPrepExcelReportForEmbeddingInWord(strExcelReportName, listParams, rectUsed, listRowsWithMerges, strError)
                If strError <> String.Empty Then Exit Do

                Dim intRepeatHeaderRows As Integer = paramTagContents.GetParameterInteger("RepeatHeaderRows", 0)

                Dim strTableWidth As String = paramTagContents.GetParameterString("TableWidth", "").Trim()

                ' FontPercentage is a percentage, so 80 becomes 0.8. When it is absent the value
                ' is 0, which the insert step treats as "scale to the table width".
                Dim dblFontPercentage As Double = paramTagContents.GetParameterDouble("FontPercentage", 0) / 100


                'Insert Excel Worksheet into Word Document.
                boolDocumentModified = boolDocumentModified Or InsertExcelWorksheetIntoWordDocument(doc, rngSearch, xlSheet, rectUsed,
                                                                                                    listRowsWithMerges, strError,
                                                                                                    intRepeatHeaderRows, strTableWidth, dblFontPercentage)
                If strError <> String.Empty Then Exit Do

                'Proceed to the next bracket tag.

            Loop

        Catch ex As Exception

            strError = ex.Message

        End Try

        ' The header exists only once a tag's name is known, giving for example 'Error running
        ' embedded Excel report Loads.xlsx: <message>'.
        If strError <> String.Empty And strErrorMsgHeader <> String.Empty Then
            strError = $"{strErrorMsgHeader}: {strError}"
        End If

        InsertExcelSpreadSheetsIntoWordDocument = boolDocumentModified

    End Function
    ''' <summary>
    ''' Pastes the used area of the worksheet into the Word document at the tag range as a table
    ''' and formats the table.
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="wrdRange"></param>
    ''' <param name="xlSheet">Should already have been fixed up by calling PrepExcelWorksheetForEmbeddingInWord</param>
    ''' <param name="rectUsed"></param>
    ''' <param name="listRowsWithMerges"></param>
    ''' <param name="strError"></param>
    ''' <param name="intRepeatHeaderRows"></param>
    ''' <param name="strTableWidthParameter"></param>
    ''' <param name="dblFontPercentage"></param>
    ''' <returns></returns>
    Private Function InsertExcelWorksheetIntoWordDocument(ByVal doc As Microsoft.Office.Interop.Word.Document,
                                                         ByVal wrdRange As Microsoft.Office.Interop.Word.Range,
                                                         ByVal xlSheet As Excel.Worksheet,
                                                         ByRef rectUsed As System.Drawing.Rectangle,
                                                         ByVal listRowsWithMerges As List(Of Integer),
                                                         ByRef strError As String,
                                                         Optional intRepeatHeaderRows As Integer = 0,
                                                         Optional strTableWidthParameter As String = "",
                                                         Optional dblFontPercentage As Double = 1) As Boolean
        ' Works in two pastes. The first paste includes the flag row and shows which cells Word
        ' merged on its own. Those cells are marked in the sheet, the flag row is deleted, and the
        ' sheet is pasted again in place of the first table. Widths, padding, header repeat and
        ' font scaling are then applied, and Excel is shut down.
        Dim boolWordDocModified As Boolean = False
        Dim strErrorMsgHeader As String = String.Empty

        Try
            'copy range from Excel, including the flag row
            Dim xlCopyRange As Excel.Range = SwExcel.Range.GetRange(xlSheet, rectUsed.Top, rectUsed.Left, rectUsed.Bottom + 1, rectUsed.Right)
            xlCopyRange.Copy()
            boolWordDocModified = True


            'paste range into word document
            With wrdRange
                .Select()

                ' Pasted as an unlinked table that keeps Excel's formatting rather than Word's.
                .PasteExcelTable(LinkedToExcel:=False, WordFormatting:=False, RTF:=False)

                .Select()   'This is the selection that was just pasted in

                'Extend the range up to the next opening bracket
                .MoveEndUntil(Cset:="[")

                .Select()

                'Get Colum Widths on the Excel Worksheet
                Dim listColumnWidths As New List(Of Double)
                Dim dblTotalWidth As Double = 0
                ' The Excel widths of the used columns, and their total, later give each Word
                ' column its share of the table width. For example, widths 20, 10 and 10 give
                ' shares of 50%, 25% and 25%.
                For intCol As Integer = rectUsed.Left To rectUsed.Right
                    Dim dblWidth As Double = SwDouble.SafeCast(SwExcel.Range.GetColumn(xlSheet, intCol).Width, 0)
                    listColumnWidths.Add(dblWidth)
                    dblTotalWidth += dblWidth
                Next

                If .Tables.Count = 0 Then
                    strError = $"No table ranges found after pasting Excel table"
                    GoTo ExitFunction
                End If

                'Get table pasted into word document.
                'There should only be ONE table
                Dim tbl As Microsoft.Office.Interop.Word.Table = .Tables(1)

                'Store column widths
                Dim intColCount As Integer = tbl.Rows(1).Cells.Count

                ' Row 1 is the flag row, with a value in every used column and nothing merged, so
                ' its cells give the true column count and the unmerged widths used as reference.
                Dim listWordTableInitialColumnWidths As New List(Of Single)
                For intCol As Integer = 1 To intColCount
                    tbl.Rows(1).Cells(intCol).Select()
                    listWordTableInitialColumnWidths.Add(tbl.Rows(1).Cells(intCol).Width)
                Next

                'Mark the cells that Word merged automatically back in the Excel Worksheet
                Dim dictRowsWithMerges As Dictionary(Of Integer, List(Of Integer)) = MarkAutoMergedCellsBackInExcelReport(xlSheet, tbl, intColCount, listWordTableInitialColumnWidths)

                'now delete the injected flag row
                SwExcel.Range.GetRow(xlSheet, 1).Delete()

                ' rectUsed is ByRef, so the caller's rectangle also loses the flag row.
                rectUsed.Height -= 1

                'Recopy the range without the flag row.
                SwExcel.Range.GetRange(xlSheet, rectUsed).Copy()

                'Select the last pasted table and delete it.
                tbl.Range.Select()
                ' The first table is deleted through the selection, so the second paste lands in
                ' the same place.
                doc.Application.Selection.Tables(1).Delete()

                'Paste the recopied table into the range.
                doc.Application.Selection.PasteExcelTable(LinkedToExcel:=False, WordFormatting:=False, RTF:=False)
                ' From here on, tbl is the table without the flag row, whose rows line up with the
                ' worksheet's data rows.
                tbl = doc.Application.Selection.Tables(1)


                'Set table padding
                tbl.LeftPadding = 2
                tbl.RightPadding = 2
                tbl.TopPadding = 2
                tbl.BottomPadding = 2
                tbl.Spacing = 0 'only needed if tables stop being adjacent

                If intRepeatHeaderRows > 0 Then
                    ' HeadingFormat is set on the row whose number is RepeatHeaderRows, for
                    ' example row 2 for a value of 2. A value of 0 sets nothing.
                    tbl.Rows(intRepeatHeaderRows).HeadingFormat = True
                End If

                'Set Table Width
                Dim dblTableWidth As Double = 7.5

                If strTableWidthParameter <> String.Empty Then
                    ' Straight quotes and Chr(147)/Chr(148) are stripped before parsing, so
                    ' TableWidth="6.5" reads as 6.5 inches. A result of zero or below keeps the
                    ' 7.5-inch default.
                    strTableWidthParameter = strTableWidthParameter.Replace(Chr(147), String.Empty).Replace(Chr(148), String.Empty).Replace(ControlChars.Quote, String.Empty)

                    Dim dblTableWidthParameter As Double = SwDouble.Parse(strTableWidthParameter, 0, False)
                    If dblTableWidthParameter > 0 Then
                        dblTableWidth = dblTableWidthParameter
                    End If
                End If

                ' InchesToPoints uses 72 points per inch, so the default 7.5 inches becomes 540
                ' points.
                Dim sngTableWidthInPoints As Single = doc.Application.InchesToPoints(SwSingle.SafeCast(dblTableWidth, 0))

                ' Autofit is switched off and a fixed preferred width is set, so Word keeps the
                ' computed widths instead of resizing to the content.
                tbl.AllowAutoFit = False
                tbl.PreferredWidthType = WdPreferredWidthType.wdPreferredWidthPoints
                tbl.PreferredWidth = sngTableWidthInPoints

                Dim intIndexCol As Integer = 0
                Try
                    For Each col As Microsoft.Office.Interop.Word.Column In tbl.Columns
                        ' Each column's width is its Excel share times the table width. For
                        ' example, shares 0.5, 0.25 and 0.25 of 540 points give 270, 135 and 135
                        ' points. Any failure leaves the remaining columns as they were pasted.
                        Dim sngColWidthinPoints As Single = SwSingle.SafeCast((listColumnWidths.Item(intIndexCol) / dblTotalWidth), 0) * sngTableWidthInPoints
                        col.SetWidth(sngColWidthinPoints, Microsoft.Office.Interop.Word.WdRulerStyle.wdAdjustNone)
                        intIndexCol += 1
                    Next
                Catch ex As Exception

                End Try

                tbl.Select()

                'Set Font Percentage
                If dblFontPercentage = 0 Then
                    ' Without FontPercentage, the scale is the table width in points divided by
                    ' the total Excel width. For example, 540 / 600 gives 0.9, shrinking fonts and
                    ' row heights by 10%.
                    dblFontPercentage = doc.Application.InchesToPoints(SwSingle.SafeCast(dblTableWidth, 0)) / SwSingle.SafeCast(dblTotalWidth, 0)
                End If

                'Scale the font size and row height of each row
                Dim sngMaxRowHeight As Single = 0
                Dim intCounter As Integer = 0
                For Each wordRow As Microsoft.Office.Interop.Word.Row In tbl.Rows

                    intCounter += 1

                    ' Word row n is data row n. Keys in dictRowsWithMerges count the flag row, so
                    ' key n + 1 means data row n. listRowsWithMerges holds worksheet rows from the
                    ' prep step, where the data already started at row 1.
                    If dictRowsWithMerges.ContainsKey(intCounter + 1) OrElse listRowsWithMerges.Contains(intCounter) Then
                        'This row has cells that need to be re-merged
                        RemergeCells(wordRow, intColCount)
                    End If

                    For Each wordCell As Microsoft.Office.Interop.Word.Cell In wordRow.Cells
                        With wordCell.Range.Font
                            ' The scale factor multiplies each cell's font size.
                            .Size *= SwSingle.SafeCast(dblFontPercentage, 0)
                        End With

                        With wordCell.Range.ParagraphFormat
                            ' Alignment is set to left and then back to the value read first, so
                            ' each cell ends with its original alignment applied explicitly.
                            Dim enAlignment As Microsoft.Office.Interop.Word.WdParagraphAlignment = .Alignment
                            .Alignment = Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphLeft
                            .Alignment = enAlignment
                        End With
                    Next

                    ' Row heights scale by the same factor and become exact, so Word does not grow
                    ' rows back to fit the text.
                    wordRow.Height = SwSingle.SafeCast(wordRow.Height * dblFontPercentage, 0)
                    wordRow.HeightRule = Microsoft.Office.Interop.Word.WdRowHeightRule.wdRowHeightExactly

                Next

                Dim xlWorkbook As Excel.Workbook = SwExcel.Worksheet.GetWorksheetParent(xlSheet)
                Dim xlApplication As Excel.Application = If(xlWorkbook Is Nothing, Nothing, xlWorkbook.Application)

                ' The Excel instance that ran the embedded report is shut down once its table is
                ' in Word. xlApplication is Nothing when the sheet has no parent workbook.
                SwExcel.Application.Shutdown(xlApplication)

            End With

        Catch ex As Exception
            strError = ex.Message

        End Try

ExitFunction:
        If strError <> String.Empty And strErrorMsgHeader <> String.Empty Then
            strError = $"{strErrorMsgHeader}: {strError}"
        End If

        InsertExcelWorksheetIntoWordDocument = boolWordDocModified

    End Function

    ''' <summary>
    ''' MarkAutoMergedCellsBackInExcelReport
    '''     
    '''     When an excel spreadsheet is pasted into a word document as a table,
    '''     Word may automatically merge columns of a row. This method detects cells
    '''     in the Word table that are wider than the cells of the first row and
    '''     marks the columns that were merged into them in the Excel worksheet
    '''     with the merge flag character.
    ''' </summary>
    ''' <param name="xlSheet">The worksheet to add the marks to.</param>
    ''' <param name="tbl">Word table to obtain the column sizes from.</param>
    ''' <returns>A dictionary with the index of the rows that
    ''' have cells that are supposed to be merged. 
    ''' The value is the list of the merged columns.</returns>
    ''' 
    ''' <remarks></remarks>
    Private Function MarkAutoMergedCellsBackInExcelReport(xlSheet As Excel.Worksheet,
                                                          tbl As Microsoft.Office.Interop.Word.Table,
                                                          intWordColumnCount As Integer,
                                                          listWordTableInitialColumnWidths As List(Of Single)) As Dictionary(Of Integer, List(Of Integer))

        ' Keys are rows of the first pasted table, counting the flag row as row 1. Values are the
        ' 1-based columns that Word folded into a wider cell.
        Dim dictRowsWithMerges As New Dictionary(Of Integer, List(Of Integer))

        'now, walk thru the table one row at a time after the first row
        Dim intWordTableRowCount As Integer = tbl.Rows.Count
        For intRow = 2 To intWordTableRowCount
            Dim rowWord As Microsoft.Office.Interop.Word.Row
            ' Any COM error for a row, such as an index past the reference widths, abandons the
            ' rest of that row and moves on to the next.
            Try
                rowWord = tbl.Rows(intRow)

                'traverse row, cell by cell, left to right
                'if a cell is wider than expected, then it was automatically merged.
                'In that case, figure out what cells got merged and mark them in the spreadsheet.

                'TFS-3866

                If rowWord.Cells.Count < intWordColumnCount Then

                    ' Only rows with fewer cells than the flag row are examined. Example:
                    ' reference widths 50, 30 and 20, and a row whose first cell is 80 wide. Cell
                    ' 1 exceeds 50, so column 2 is recorded, the running width reaches 80, and the
                    ' loop stops with (row, 2) marked.
                    Dim intCellCount As Integer = rowWord.Cells.Count

                    'Step through each column to test its width
                    For intCell As Integer = 1 To intCellCount

                        'If it is wider than the initial column, then it was merged automatically.
                        If rowWord.Cells.Item(intCell).Width > listWordTableInitialColumnWidths(intCell - 1) Then

                            Dim sngRowWidth As Single = listWordTableInitialColumnWidths(intCell - 1)
                            Dim intColumn As Integer = intCell + 1
                            Do While sngRowWidth < rowWord.Cells(intCell).Width
                                'the next column is also merged,
                                'until the column widths account for all of the width of this merged cell.

                                If dictRowsWithMerges.Keys.Contains(intRow) Then
                                    dictRowsWithMerges(intRow).Add(intColumn)
                                Else
                                    dictRowsWithMerges.Add(intRow, New List(Of Integer)({intColumn}))
                                End If


                                sngRowWidth += listWordTableInitialColumnWidths(intColumn - 1)
                                intColumn += 1
                            Loop

                            'next column to test is after the last merged column.
                            intCell = intColumn + 1

                        End If

                    Next

                End If

            Catch ex As Exception
            End Try

        Next

        'Mark the merged cells in the Excel Spreadsheet
        For Each intRow As Integer In dictRowsWithMerges.Keys

            For Each intColumn As Integer In dictRowsWithMerges(intRow)
                ' Word row numbers are used directly as worksheet rows. They match because the
                ' flag row is row 1 in both the sheet and the first table.
                SwExcel.Cell.SetCellValue(xlSheet, intRow, intColumn, MERGE_CELL_FLAG_CHARACTER)
            Next

        Next

        Return dictRowsWithMerges

    End Function

    ''' <summary>
    ''' Hook to adjust the nested parameters of an embedded Excel report before it runs. The base
    ''' version is empty.
    ''' </summary>
    Protected Overridable Sub BeforeRunningEmbeddedExcelReport(paramsForWorkbook As SwReportParameters)

    End Sub

    ''' <summary>
    ''' Runs the named report from the report folder as a nested GenerateReports call with its own
    ''' parameters and temp path, then prepares the first sheet of the resulting workbook for
    ''' pasting into Word. Only xls, xlsx, xlsm and xlsb names are run. Any other extension returns
    ''' Nothing without setting strError.
    ''' </summary>
    Private Function RunAndPrepExcelReportForEmbeddingInWord(
            strReportName As String,
            params As SwReportParameters,
            ByRef rectUsed As System.Drawing.Rectangle,
            listRowsWithMerges As List(Of Integer),
            ByRef strError As String) As Excel.Worksheet

        Try

            SwExcel.Application.KillAllDeadInstances()

            Dim strReportFullPath As String = ReportPath(True) & strReportName
            ' Takes the text after the last dot, lowercased, so 'Loads.XLSB' gives 'xlsb'.
            Dim strReportType As String = SwString.StrRightAfterLastString(strReportFullPath, ".", "").ToLower

            'TFS-3841
            Select Case strReportType
                Case "xls", "xlsx", "xlsm", "xlsb"

                    ' The nested parameters get a unique location named after the report,
                    ' concatenated onto the outer TempSaveAsPath. They reuse the outer Excel
                    ' instance, so the workbook opens where the caller can copy from it.
                    Dim ws2 As New SwReportParameters(params.TempSaveAsPath & SwFile.GetUniqueFileNameForSave(params.TempSaveAsPath, strReportName, " (0)"))

                    ws2.ReportsToRun.Add(strReportFullPath)
                    ws2.ExcelApplication = params.ExcelApplication

                    BeforeRunningEmbeddedExcelReport(ws2)

                    ' The nested GenerateReports also replaces the Parameters field with ws2.
                    Dim xlsSheet As Excel.Workbook = RunExcelReportForWordDocument(ws2, strError)
                    If strError <> String.Empty OrElse xlsSheet Is Nothing Then Exit Try

                    Dim xlsOutputWorksheet As Excel.Worksheet = SwExcel.Workbook.GetFirstWorksheet(xlsSheet)
                    ' Prepares the sheet in place and fills rectUsed and listRowsWithMerges for
                    ' the caller.
                    PrepExcelWorksheetForEmbeddingInWord(xlsOutputWorksheet, rectUsed, listRowsWithMerges, strError)
                    If strError <> String.Empty Then Exit Try

                    Return xlsOutputWorksheet

            End Select

        Catch ex As Exception

            strError = ex.Message
            Exit Try

        End Try

        'If we make it here, the report was not run
        If strError <> String.Empty Then
            ' Any failure is wrapped by StrSqlErrorMsg under a header that names the report.
            strError = SwString.StrSqlErrorMsg($"Unable to run embedded report {strReportName}", strError, "")
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Prepares the worksheet to be pasted into Word: converts the used area to values, deletes hidden columns,
    ''' empty leading rows and columns, unmerges merged cells and marks them, and inserts a flag row at the top.
    ''' </summary>
    '''  
    ''' <param name="xlSheet"></param>
    Private Function PrepExcelWorksheetForEmbeddingInWord(ByRef xlSheet As Excel.Worksheet,
                                                          ByRef rectUsed As System.Drawing.Rectangle,
                                                          listRowsWithMerges As List(Of Integer),
                                                          ByRef strError As String) As Excel.Worksheet

        ' The steps run in order: values only, hidden columns removed, leading rows and columns
        ' removed, merges split and flagged, then the flag row. Each step that moves cells is
        ' followed by a save-and-reopen and a fresh used-area measurement.
        Try

            'Get Used Area
            rectUsed = SwExcel.Worksheet.GetUsedArea(xlSheet, 65000)

            'PasteSpecial to fix formatting, such as hyperlinks and embedded objects

            Dim xlCopyRange As Excel.Range = SwExcel.Range.GetRange(xlSheet, rectUsed)
            ' Copying the used area and pasting values and number formats onto itself replaces
            ' formulas with their results before the sheet is reshaped.
            xlCopyRange.Copy()
            xlCopyRange.PasteSpecial(Excel.XlPasteType.xlPasteValuesAndNumberFormats,,,)

            'Delete Hidden Columns
            'Starting at the last used column, and walk right to left,
            'so that cells don't move away from the ones under evaluation
            'until after they are evaluated.

            Dim boolRecalcNeeded As Boolean = False

            For intCol As Integer = rectUsed.Right To rectUsed.Left Step -1
                Dim xcolCurrentColumn As Excel.Range = SwExcel.Range.GetColumn(xlSheet, intCol)
                ' Any deletion forces the save-and-reopen below, so the used area is measured on
                ' the narrowed sheet.
                If SwBoolean.SafeCast(xcolCurrentColumn.Hidden, False) Then
                    xcolCurrentColumn.Delete(Excel.XlDeleteShiftDirection.xlShiftToLeft)
                    boolRecalcNeeded = True
                End If
            Next

            If boolRecalcNeeded Then
                RefreshUsedAreaBySavingAndReopeningWorkbook(xlSheet, strError)
                If strError <> String.Empty Then Exit Try

                'Reacquire Used Area
                rectUsed = SwExcel.Worksheet.GetUsedArea(xlSheet, 65000)
            End If


            'if the used area does not start at the first row and column,
            'then delete the rows above and the columns to the left
            'and recalculate the used area.
            If rectUsed.Top <> 1 OrElse rectUsed.Left <> 1 Then
                ' Example: a used area starting at row 3, column 2 deletes rows 1 and 2 and column
                ' A, so the data starts at A1 before the workbook is reopened.
                If rectUsed.Top <> 1 Then
                    SwExcel.Range.GetRangeOfRows(xlSheet, 1, rectUsed.Top - 1).Delete()
                End If
                If rectUsed.Left <> 1 Then
                    SwExcel.Range.GetRangeOfColumns(xlSheet, 1, rectUsed.Left - 1).Delete()
                End If

                RefreshUsedAreaBySavingAndReopeningWorkbook(xlSheet, strError)
                If strError <> String.Empty Then Exit Try

                'Reacquire Used Area
                rectUsed = SwExcel.Worksheet.GetUsedArea(xlSheet, 65000)
            End If


            'Unmerge each merged cell in the used area, mark the cells that were merged
            'with the flag character and remember the row.

            For intRow As Integer = rectUsed.Top To rectUsed.Bottom
                For intCol As Integer = rectUsed.Left To rectUsed.Right
                    Dim rngCell As Excel.Range = SwExcel.Cell.GetCellAsRange(xlSheet, intRow, intCol)
                    ' A merged cell is split, and each column it covered to its right gets the
                    ' flag. For example, a merge over B5:D5 flags C5 and D5 and records row 5.
                    ' UnMerge splits the whole area, so the remaining cells of that merge are not
                    ' merged any more when the loop reaches them.
                    If SwBoolean.SafeCast(rngCell.MergeCells, False) Then
                        Dim intMergeWidth As Integer = rngCell.MergeArea.Columns.Count

                        rngCell.UnMerge()

                        For intNext As Integer = intCol + 1 To intCol + intMergeWidth - 1
                            'Set value to flag
                            SwExcel.Cell.SetCellValue(xlSheet, intRow, intNext, MERGE_CELL_FLAG_CHARACTER)
                        Next

                        ' Each row is recorded once, however many merges it held.
                        SwObjectExtensions.AddIfAbsent(listRowsWithMerges, intRow)

                    End If
                Next
            Next

            'insert a flag row at the top of the spreadsheet
            SwExcel.Range.GetRow(xlSheet, 1).Insert(Excel.XlInsertShiftDirection.xlShiftDown)

            'mark the flag cells
            For intCol As Integer = rectUsed.Left To rectUsed.Right
                ' Each used column gets the value 1 in the inserted row. The first pasted Word row
                ' therefore has one cell per column, and InsertExcelWorksheetIntoWordDocument
                ' records its widths.
                SwExcel.Cell.SetCellValue(xlSheet, 1, intCol, 1, False)
            Next

            Return xlSheet

        Catch ex As Exception
            strError = ex.Message

        End Try

        ' Nothing is returned only after an exception, with strError holding its message.
        Return Nothing

    End Function

    ''' <summary>
    ''' TFS-3841
    ''' Saves the workbook under a new name, waits until the file is written,
    ''' then closes and reopens it so that the used area of the worksheet is refreshed.
    ''' </summary>
    ''' <param name="xlSheet"></param>
    ''' <param name="strError"></param>
    ''' <remarks>
    ''' The used area of a worksheet is only updated when the workbook is saved and reopened.
    ''' </remarks>
    Private Sub RefreshUsedAreaBySavingAndReopeningWorkbook(ByRef xlSheet As Excel.Worksheet, ByRef strError As String)
        Try

            Dim strActiveWorksheetName As String = xlSheet.Name
            Dim xlWorkbook As Excel.Workbook = SwExcel.Worksheet.GetWorksheetParent(xlSheet)
            Dim xlApplication As Excel.Application = xlWorkbook.Application

            'Save to a separate workbook
            Dim strRecalcPath2 As String = xlWorkbook.FullName
            ' The copy's name adds '-A' before '.xls', so 'Loads.xlsx' becomes 'Loads-A.xlsx'.
            ' Replace changes every '.xls' found anywhere in the full path.
            strRecalcPath2 = strRecalcPath2.Replace(".xls", "-A.xls")

            ' The save counts as finished when the file's last write time differs from its value
            ' before the save. This is polled every 150 ms for up to 20 seconds, and the code goes
            ' on after a timeout as well.
            Dim datFileDateStart As Date = SwFile.FileGetLastWriteTime(strRecalcPath2)
            Dim datFileDateTemporary As Date = datFileDateStart

            strError = SwExcel.Workbook.SaveAs(xlWorkbook, strRecalcPath2, False, CType(-1, Excel.XlFileFormat))

            If strError <> String.Empty Then Exit Sub

            System.Windows.Forms.Application.DoEvents()
            Dim dateLoopTimeOut As Date = Now.AddSeconds(20)
            Dim boolTimeOut As Boolean = False
            Dim boolSaveAsCompleted As Boolean = False
            Do Until boolSaveAsCompleted OrElse boolTimeOut
                Threading.Thread.Sleep(150)
                System.Windows.Forms.Application.DoEvents()
                datFileDateStart = SwFile.FileGetLastWriteTime(strRecalcPath2)
                boolSaveAsCompleted = Not SwDate.IsEffectivelyEqual(datFileDateTemporary, datFileDateStart)
                boolTimeOut = Now > dateLoopTimeOut
            Loop

            ' The original workbook is closed, then the saved copy is reopened. The used area of
            ' the reopened sheet reflects the deletions.
            SwExcel.Workbook.CloseWorkbook(xlWorkbook)
            System.Windows.Forms.Application.DoEvents()

            xlWorkbook = SwExcel.Application.OpenWorkbook(strRecalcPath2, False, strError)
            If strError <> String.Empty Then Exit Try

            ' xlSheet is ByRef, so the caller carries on with the sheet of the same name in the
            ' reopened copy.
            xlSheet = SwExcel.Workbook.GetWorksheetByName(xlWorkbook, strActiveWorksheetName)

        Catch ex As Exception
            strError = $"Unable to close and reopen report workbook: {ex.Message}"
        End Try
    End Sub

    ''' <summary>
    ''' RemergeCells
    ''' 
    ''' When an excel spreadsheet is copied into word as a word table,
    ''' the cells that were merged in Excel are marked with the merge flag character.
    ''' Starting in the last column and walking to the left, each run of marked cells
    ''' is merged back into the first unmarked cell to its left, keeping that cell's
    ''' text and paragraph alignment.
    ''' </summary>
    ''' <param name="wordRow"></param>
    ''' <param name="intWordColumnCount"></param>
    Private Sub RemergeCells(wordRow As Microsoft.Office.Interop.Word.Row,
                              intWordColumnCount As Integer)

        Dim intCol As Integer

        'Start in the last column and walk to the left
        'looking for a marked cell.
        For intCol = intWordColumnCount To 1 Step -1

            Try

                If CellHasMergeFlagCharacter(wordRow, intCol) Then
                    Dim cellWithData As Microsoft.Office.Interop.Word.Cell
                    Dim intCurrentCell As Integer = 1
                    Dim strText As String
                    Dim paragraphAlignment As Microsoft.Office.Interop.Word.WdParagraphAlignment

                    'Look for the first unmarked cell.
                    For intCheck As Integer = intCol - 1 To 1 Step -1
                        If Not CellHasMergeFlagCharacter(wordRow, intCheck) Then
                            intCurrentCell = intCheck
                            Exit For
                        End If
                    Next intCheck

                    cellWithData = wordRow.Cells.Item(intCurrentCell)
                    strText = cellWithData.Range.Text.Trim()
                    cellWithData.Select()
                    paragraphAlignment = cellWithData.Range.ParagraphFormat.Alignment

                    'the cells right of the 'current cell'
                    'should be merged until the marked column
                    For intNext As Integer = 1 To intCol - intCurrentCell
                        ' Each merge absorbs the cell just right of the kept cell. The row's
                        ' remaining cells shift left after every merge, so the same index always
                        ' names the next cell to absorb.
                        cellWithData.Merge(wordRow.Cells.Item(intCurrentCell + 1))
                    Next intNext

                    ' Merging joins the cells' text, so the saved original text, with Chr(7)
                    ' removed, is written back, followed by the saved alignment.
                    cellWithData.Range.Text = strText.Replace(Chr(7), String.Empty).Trim
                    cellWithData.Range.ParagraphFormat.Alignment = paragraphAlignment

                    'continue left of the merged cell
                    intCol = intCurrentCell

                End If
            Catch ex As Exception
                Dim intBoo As Integer = 0
            End Try


        Next intCol

    End Sub

    Private Function CellHasMergeFlagCharacter(wordRow As Microsoft.Office.Interop.Word.Row,
                                                intCol As Integer) As Boolean

        'The marking is placed by PrepExcelWorksheetForEmbeddingInWord
        'and MarkAutoMergedCellsBackInExcelReport.
        Dim cellCurrentCell As Microsoft.Office.Interop.Word.Cell = wordRow.Cells(intCol)
        cellCurrentCell.Select()

        ' Chr(7) ends the text of a Word cell range. Without it, and after trimming, a flagged
        ' cell's text equals the marker exactly.
        Dim strMerge As String = cellCurrentCell.Range.Text.Replace(Chr(7), String.Empty).Trim

        Return strMerge = MERGE_CELL_FLAG_CHARACTER

    End Function

#End Region


    ''' <summary>
    ''' Applies the document's style of that name to the selection; an unknown style leaves it as it is.
    ''' </summary>
    Private Shared Sub SetSelectionStyle(doc As Microsoft.Office.Interop.Word.Document, sel As Microsoft.Office.Interop.Word.Selection, strStyleName As String)
        Try
            sel.Style = doc.Styles(strStyleName)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds the document variables that do not exist yet, with their names as values.
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="listDocVariableMappings"></param>
    ''' <remarks></remarks>
    Private Shared Sub CreateDocumentVariables(doc As Microsoft.Office.Interop.Word.Document,
                                              listDocVariableMappings As SwParameterCollection)

        ' For each mapping, the existing variables are searched by name, and a new variable is
        ' added only when none matches. An exception for one mapping is swallowed and the next one
        ' continues.
        For Each paramDocVariableMapping As SwParameter In listDocVariableMappings

            Try

                Dim boolFound As Boolean = False
                For Each varWord As Microsoft.Office.Interop.Word.Variable In doc.Variables

                    boolFound = varWord.Name = paramDocVariableMapping.ParameterName
                    If boolFound Then
                        Exit For
                    End If

                Next

                'If matching document variable was found, then don't add one.
                'If the matching document variable was not found, then add one.
                If Not boolFound Then
                    doc.Variables.Add(paramDocVariableMapping.ParameterName, paramDocVariableMapping.ParameterName)
                End If

            Catch ex As Exception

                Dim strMessage As String = ex.Message

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Moves or combines the temp PDFs into strOutputPath and records the result in
    ''' OutputPdfFilePaths. For individually saved reports, each listed temp PDF is moved,
    ''' overwriting, under its own name. Otherwise a single PDF keeps its name, and several are
    ''' combined by PdfsSaveToPdf under a per-drawing, DefaultFileName or timestamped name.
    ''' </summary>
    Private Sub SaveDocumentsToPdf(params As SwReportParameters,
                                   strOutputPath As String,
                                   ByRef strError As String)


        'Always make sure the target directory exists
        SwDirectory.DirectoryEnsureExists(strOutputPath)

        If params.SaveMultipleReportsIndividually Then

            If params.Temp.ListTempPdfOutputPaths.Count > 0 Then

                For Each strTempPdfOutputPath As String In params.Temp.ListTempPdfOutputPaths

                    Dim strSaveAsPath As String = strOutputPath & SwFile.FileSpecFileName(strTempPdfOutputPath)

                    ' FileMove with True replaces an existing file of the same name in the output
                    ' folder.
                    strError = SwFile.FileMove(strTempPdfOutputPath, strOutputPath & SwFile.FileSpecFileName(strTempPdfOutputPath), True)

                    If strError <> String.Empty Then Exit Sub

                    params.OutputPdfFilePaths.Add(strSaveAsPath)

                Next

            End If

        Else
            If params.Temp.ListTempPdfOutputPaths.Count > 0 Then

                Dim strSaveAsPath As String = strOutputPath
                'Set the output pdf path to either a single output or a multi page PDF.
                If params.Temp.ListTempPdfOutputPaths.Count = 1 Then
                    strSaveAsPath &= SwFile.FileSpecFileName(params.Temp.ListTempPdfOutputPaths.Item(0))
                Else
                    If params.RunReportsSeparatelyPerDrawing Then
                        ' Per drawing, the combined name is '<DefaultFileName without extension> -
                        ' Reports - <timestamp>.pdf', made unique in the output folder.
                        Dim strTempOutputFileName As String = SwFile.FileSpecWithoutExt(params.DefaultFileName)
                        strTempOutputFileName &= " - Reports - " & Now.ToString("yyyy-MM-dd-HH-mm-ss") & ".pdf"
                        strSaveAsPath &= SwFile.GetUniqueFileNameForSave(strOutputPath, strTempOutputFileName, " (0)")
                    Else
                        ' DefaultFileName is used only if it already ends in .pdf, so 'Pack.pdf'
                        ' is used as a unique 'Pack.pdf', while 'Pack' falls back to 'Reports -
                        ' <timestamp>.pdf'.
                        If params.DefaultFileName <> String.Empty AndAlso params.DefaultFileName.ToLower.EndsWith(".pdf") Then
                            strSaveAsPath &= SwFile.GetUniqueFileNameForSave(strOutputPath, params.DefaultFileName, " (0)")
                        Else
                            strSaveAsPath &= "Reports - " & Now.ToString("yyyy-MM-dd-HH-mm-ss") & ".pdf"
                        End If
                    End If
                End If

                ' The temp PDFs are combined in list order, which is the order the reports ran.
                SwPdfGenerator.PdfsSaveToPdf(params.Temp.ListTempPdfOutputPaths, strSaveAsPath, strError)
                If strError <> String.Empty Then Exit Sub

                params.OutputPdfFilePaths.Add(strSaveAsPath)

            End If
        End If

    End Sub

    ''' <summary>
    ''' Asks for a printer once per params object, since a stored PrintDlg skips the dialog. It then
    ''' prints each report's temp output in ReportsToRun order, pairing Excel and Word entries with
    ''' their temp lists through separate counters. The progress form is hidden meanwhile and shown
    ''' again at the end, even after an error.
    ''' </summary>
    Private Sub PrintDocuments(params As SwReportParameters,
                               strMergedExcelPath As String,
                               strMergedWordPath As String,
                               frmProgress As System.Windows.Forms.Form,
                               ByRef strError As String)

        If Not frmProgress Is Nothing Then
            frmProgress.Hide()
        End If

        Dim dlgrslt As DialogResult

        dlgrslt = DialogResult.OK

        ' A dialog already stored on params is reused as OK without being shown again, so later
        ' runs print to the same printer.
        If params.PrintDlg Is Nothing Then

            params.PrintDlg = New PrintDialog

            params.PrintDlg.AllowPrintToFile = False

            dlgrslt = params.PrintDlg.ShowDialog

        End If

        ' Cancel skips all printing and leaves strError empty.
        If dlgrslt <> DialogResult.Cancel Then

            Dim intIndexWord As Integer = 0
            Dim intIndexExcel As Integer = 0

            For Each strReport As String In params.ReportsToRun

                ' Only xls/xlsx and doc/docx entries are printed. Other extensions, such as xlsm
                ' or docm, are skipped without advancing either counter.
                Select Case SwFile.FileSpecFileExt(strReport)
                    Case "xls", "xlsx"
                        PrintIndividualDocument(params, params.Temp.ListTempExcelOutputPaths(intIndexExcel), params.PrintDlg, strError)
                        If strError <> String.Empty Then GoTo ExitSub
                        intIndexExcel += 1

                    Case "doc", "docx"
                        PrintIndividualDocument(params, params.Temp.ListTempWordOutputPaths(intIndexWord), params.PrintDlg, strError)
                        If strError <> String.Empty Then GoTo ExitSub
                        intIndexWord += 1

                End Select

            Next

        End If

ExitSub:
        If Not frmProgress Is Nothing Then
            frmProgress.Show()
        End If

    End Sub

    Private Sub PrintIndividualDocument(params As SwReportParameters,
                                        strPath As String,
                                        dlg As System.Windows.Forms.PrintDialog,
                                        ByRef strError As String)

        ' An empty path is ignored, and an extension other than the four handled ones is an error.
        If strPath = String.Empty Then Exit Sub

        Dim strExt As String = SwFile.FileSpecFileExt(strPath)

        Try

            Select Case strExt
                Case "xls", "xlsx"
                    Dim wb As Excel.Workbook = SwExcel.Application.OpenWorkbook(params.ExcelApplication, strPath, False, strError)
                    If strError <> String.Empty Then Exit Sub

                    ' The number of copies and the printer name come from the settings chosen in
                    ' the dialog.
                    wb.PrintOut(Copies:=dlg.PrinterSettings.Copies, ActivePrinter:=dlg.PrinterSettings.PrinterName)
                    wb.Close()

                Case "doc", "docx"
                    Dim wrdDoc As Microsoft.Office.Interop.Word.Document = Word.Application.OpenDocument(strPath, False, False, False, strError, WordApp, False)
                    If strError <> String.Empty Then Exit Sub

                    wrdDoc.Activate()
                    wrdDoc.PrintOut(Copies:=dlg.PrinterSettings.Copies, ActivePrinterMacGX:=dlg.PrinterSettings.PrinterName)
                    ' Close goes through the _Document interface because, in VB, Document.Close
                    ' clashes with the Close event.
                    CType(wrdDoc, Word._Document).Close()

                Case Else
                    strError = "Invalid File Type for printing"
                    Exit Sub

            End Select

        Catch ex As Exception

            strError = String.Format("Unable to print document: {0}", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Copies the report to strSaveFileToPath (unless both paths are the same),
    ''' sets the values of the document variables starting with "swx" or "sw" from params,
    ''' updates the fields and saves the document.
    ''' </summary>
    ''' <param name="strFilePath"></param>
    ''' <param name="params"></param>
    ''' <param name="strSaveFileToPath"></param>
    ''' <returns>strFilePath on success, otherwise String.Empty</returns>
    Public Shared Function UpdateParametersInReport(strFilePath As String,
                                                    params As SwParameterCollection,
                                                    strSaveFileToPath As String,
                                                    ByRef strError As String) As String


        Dim strRunDateTime As String = Now.ToString("yyyy-MM-dd-HH-mm-ss")

        Try

            Word.Application.KillAllDeadWordInstances()

            Dim strTempFilePathDefaultSave As String = strSaveFileToPath

            ' When source and target are the same file, the document is edited in place. Otherwise
            ' the source is first copied over the target, and the target is edited.
            If strFilePath = strSaveFileToPath Then

                'We will work on the original report
                strTempFilePathDefaultSave = strFilePath

            Else

                strError = SwFile.FileCopy(strFilePath, strSaveFileToPath, True)
                If strError <> String.Empty Then
                    Return String.Empty
                End If

            End If

            Dim appendedDoc As Microsoft.Office.Interop.Word.Document = Word.Application.OpenDocument(strTempFilePathDefaultSave,
                                                                                           False, False, False, strError, Nothing, False)

            If strError <> String.Empty Then Return String.Empty

            For Each var As Microsoft.Office.Interop.Word.Variable In appendedDoc.Variables

                ' Any exception for one variable leaves that variable as it was and moves on to
                ' the next.
                Try

                    ' A variable named 'swx<Name>' takes parameter <Name>, or '<Name>' when that
                    ' parameter is empty; for example, swxPumpTag with no value shows '<PumpTag>'.
                    ' An 'sw<Name>' variable falls back to a space. The swx test comes first
                    ' because every swx name also starts with sw.
                    If var.Name.ToLower.StartsWith("swx") Then 'Product Parameters

                        'TFS-3903 - the name of a missing parameter is displayed between angle-brackets
                        var.Value = SwString.IIf(params(SwString.StrRightAfterString(var.Name, "swx", "")).ParameterValue <> "",
                                                 params(SwString.StrRightAfterString(var.Name, "swx", "")).ParameterValue,
                                                 "<" & SwString.StrRightAfterString(var.Name, "swx", "") & ">")

                    ElseIf var.Name.ToLower.StartsWith("sw") Then

                        var.Value = SwString.IIf(params(SwString.StrRightAfterString(var.Name, "sw", "")).ParameterValue <> "",
                                                 params(SwString.StrRightAfterString(var.Name, "sw", "")).ParameterValue,
                                                 " ")

                    End If

                Catch ex As Exception

                End Try

            Next

            ' Fields are updated after the variables are set, so the fields that show them pick up
            ' the new values before saving.
            UpdateFields(appendedDoc, strError)
            If strError <> String.Empty Then
                Return String.Empty
            End If

            'Set Save File As Path
            strError = Word.Document.Save(appendedDoc, strTempFilePathDefaultSave)
            If strError <> String.Empty Then
                Return String.Empty
            End If

            Word.Document.CloseNoSave(appendedDoc)

            'Set function return value to success
            UpdateParametersInReport = strFilePath

        Catch ex As Exception

            strError = ex.Message
            Return String.Empty

        End Try

    End Function

    Public Shared Function UpdateParametersInFlexReport(strFilePath As String,
                                                        paramsFieldCodeValues As SwParameterCollection,
                                                        strSaveFileToPath As String,
                                                        ByRef strError As String) As String
        ' Always opens strFilePath and writes the result to strSaveFileToPath, so unlike the
        ' interop version it needs no separate copy. The values reach the document as extra values
        ' on the FlexWord data sources.
        Try
            Dim strActiveTempFilePathDefaultSave As String = strSaveFileToPath

            If strFilePath = strSaveFileToPath Then

                'We will work on the original report
                strActiveTempFilePathDefaultSave = strFilePath

            End If

            Dim appendedDoc As SwFlexWordDocument = New SwFlexWordDocument(strFilePath, strError, False)

            If strError <> String.Empty Then Return String.Empty

            Dim appendedParams As New SwFlexWordParameters
            appendedParams.FxwDataSources.NR_ExtraValuesCollection = paramsFieldCodeValues
            appendedDoc.UpdateDocumentVariablesAndFieldCodes(appendedParams)

            'Set Save File As Path
            appendedDoc.SaveAs(strActiveTempFilePathDefaultSave, strError, True, False, False)

            If strError <> String.Empty Then Return String.Empty

            appendedDoc.CloseDocument(strError)
            If strError <> String.Empty Then Return String.Empty

            'Set function return value to success
            Return strFilePath

        Catch ex As Exception

            strError = ex.Message
            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' TFS-3903
    ''' Updates the fields of the document, its headers, footers, shapes and story ranges.
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <remarks></remarks>
    Private Shared Sub UpdateFields(doc As Microsoft.Office.Interop.Word.Document,
                                     ByRef strError As String)

        Try

            ' A range covering the whole main text is taken first, so its fields are updated
            ' before those of the headers, shapes and sections.
            Dim rngStart As Microsoft.Office.Interop.Word.Range = doc.Range(doc.Content.Start, doc.Content.End)

            'TFS-1843 Update Cross-References after document generation is complete
            rngStart.Fields.Update()

            For intSection As Integer = 1 To doc.Sections.Count
                ' Updates the header collection of every section. Footers are handled in the
                ' per-section loop further down.
                For Each oheader As Microsoft.Office.Interop.Word.HeaderFooter In doc.Sections(intSection).Headers
                    oheader.Range.Fields.Update()
                Next
            Next

            For Each shp As Microsoft.Office.Interop.Word.Shape In doc.Shapes

                ' Picture shapes are skipped. A failure updating any other shape's text frame is
                ' ignored.
                If shp.Type <> Microsoft.Office.Core.MsoShapeType.msoPicture Then

                    Try
                        shp.TextFrame.ContainingRange.Fields.Update()
                    Catch ex As Exception
                    End Try

                End If

            Next

            ' Every section is updated again, together with the even-page, first-page and primary
            ' headers and footers.
            For intSectionIndex As Integer = 1 To doc.Sections.Count

                Dim sect As Microsoft.Office.Interop.Word.Section = doc.Sections.Item(intSectionIndex)
                sect.Range.Fields.Update()
                sect.Headers(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterEvenPages).Range.Fields.Update()
                sect.Headers(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterFirstPage).Range.Fields.Update()
                sect.Headers(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Range.Fields.Update()
                sect.Footers(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterEvenPages).Range.Fields.Update()
                sect.Footers(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterFirstPage).Range.Fields.Update()
                sect.Footers(Microsoft.Office.Interop.Word.WdHeaderFooterIndex.wdHeaderFooterPrimary).Range.Fields.Update()

            Next

            'TFS-2274: Documents with Textboxes
            If Not doc.FullName.EndsWith(".docx") Then

                ' Story ranges and their shapes are updated only for files not ending in '.docx'.
                For Each rngStory As Microsoft.Office.Interop.Word.Range In doc.StoryRanges
                    rngStory.Fields.Update()
                    If rngStory.ShapeRange.Count > 0 Then
                        For Each shp As Microsoft.Office.Interop.Word.Shape In rngStory.ShapeRange
                            If shp.Type <> Microsoft.Office.Core.MsoShapeType.msoPicture Then
                                Try
                                    shp.TextFrame.TextRange.Fields.Update()
                                Catch ex As Exception
                                End Try
                            End If
                        Next
                    End If
                Next

            End If

            doc.PrintPreview()

        Catch ex As Exception

            strError = "An error has occured while updating document variables: " & ex.Message

        End Try


    End Sub

    ''' <summary>
    ''' Will handle the following tags:
    ''' 
    ''' [List ]
    ''' [ExcelReport ]
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="listDataSources"></param>
    ''' <param name="strError"></param>
    ''' <returns>
    ''' True of at least one bracketed tag was successfully processed.
    ''' False if nothing was done.
    ''' Error will have a non empty string if there is an error condition
    ''' </returns>
    Private Function ProcessBracketTagsInFlexWordDocument(doc As SwFlexWordDocument,
                                                  listDataSources As SwReportDataSourceList,
                                                  ByRef strError As String) As Boolean

        Dim boolDocumentModified As Boolean = False
        Dim strErrorMsgHeader As String = String.Empty

        Dim listParagraphs As List(Of SwFlexWordParagraph) = doc.Paragraphs

        For Each flexParagraph As SwFlexWordParagraph In listParagraphs
            Dim strText As String = String.Empty

            'Check if the paragraph contains a list tag
            strText = SwString.StrFindInsideDelimiters(flexParagraph.GetAllText, "[List ", "]")
            If strText <> String.Empty Then
                boolDocumentModified = boolDocumentModified Or ProcessListBracketTag(doc, flexParagraph, strText, listDataSources, strError)
                ' The first error stops the scan. Tags already processed stay in the document, and
                ' the flag still reports them.
                If strError <> String.Empty Then Exit For

                Continue For
            End If

            'Check if the tag is an Excel Report
            strText = SwString.StrFindInsideDelimiters(flexParagraph.GetAllText, "[ExcelReport ", "]")
            If strText <> String.Empty Then
                boolDocumentModified = boolDocumentModified Or ProcessExcelReportBracketTag(doc, flexParagraph, strText, listDataSources, strError)
                If strError <> String.Empty Then Exit For
                Continue For
            End If

        Next

        If strError <> String.Empty And strErrorMsgHeader <> String.Empty Then
            strError = $"{strErrorMsgHeader}: {strError}"
        End If

        ProcessBracketTagsInFlexWordDocument = boolDocumentModified

    End Function

    Private Function ProcessListBracketTag(doc As SwFlexWordDocument,
                                           pgraph As SwFlexWordParagraph,
                                           strParameters As String,
                                           listDataSources As SwReportDataSourceList,
                                           ByRef strError As String) As Boolean

        ' Loads the named data source on demand with the tag's parameters, clears the tag
        ' paragraph, and fills it and new paragraphs after it with the list rows. StyleName is
        ' optional on this path, and AutoBullet is read but does not affect the output.
        Dim boolDocumentModified As Boolean = False
        Dim strErrorMsgHeader As String = String.Empty

        Dim paramTagContents As SwParameterCollection = SwParameterCollection.FromString(strParameters, ";", "=", False)

        Dim boolAutoBullet As Boolean = paramTagContents.GetParameterBoolean("AutoBullet", False, False)

        'Store the stylename to be applied to the numbers and text
        Dim strStyleName As String = paramTagContents.GetParameterString("StyleName", "").Trim

        Dim strDataSource As String = paramTagContents.GetParameterString("DataSource", "").Trim
        If strDataSource = String.Empty Then
            strError = $"Unable to generate embedded List.  DataSource parameter not specified in tag [List {strParameters}]"
            GoTo ExitFunction
        End If

        Dim sds As SwReportDataSource = listDataSources.FindByDataSourceName(strDataSource, False, True, strError, Nothing, Nothing)
        If strError <> String.Empty Then GoTo ExitFunction

        If sds Is Nothing Then
            strError = $"Unable to generate embedded List.  DataSource '{strDataSource}' not found."
            GoTo ExitFunction
        End If

        ' Cached on-demand data is discarded first, so this tag's own parameters, passed as
        ' AdditionalParameters, decide what is loaded.
        sds.ClearCachedLoadOnDemandDataTable()
        sds.AdditionalParameters = paramTagContents
        strError = sds.LoadDataTableOnDemandIfNeeeded

        If strError <> String.Empty Then
            strError = $"Unable to generate embedded List.  DataSource '{strDataSource}' could not be loaded: {strError}."
            GoTo ExitFunction
        End If

        'Remove the tag
        pgraph.ClearAllText()

        ' The header is set only after loading succeeds, so earlier errors keep their own wording
        ' without a prefix.
        strErrorMsgHeader = $"Error running embedded List for DataSource {strDataSource}"

        'Insert List into Word Document.
        boolDocumentModified = boolDocumentModified Or InsertBracketTagListIntoFlexWordDocument(doc, pgraph,
                                                                                                sds.GetDataTable, strStyleName, strError)
        If strError <> String.Empty Then GoTo ExitFunction

ExitFunction:
        If strError <> String.Empty And strErrorMsgHeader <> String.Empty Then
            strError = $"{strErrorMsgHeader}: {strError}"
        End If

        ProcessListBracketTag = boolDocumentModified

    End Function

    Private Function ProcessExcelReportBracketTag(doc As SwFlexWordDocument,
                                           pgraph As SwFlexWordParagraph,
                                           strParameters As String,
                                           listDataSources As SwReportDataSourceList,
                                           ByRef strError As String) As Boolean


        ' Runs the named report with FlexCel into a new workbook, turns its sheet into an Open XML
        ' table inserted after the tag paragraph, and then removes that paragraph. A tag without
        ' Name returns False and leaves strError empty, so the tag stays in the document.
        Dim paramTagContents As SwParameterCollection = SwParameterCollection.FromString(strParameters, ";", "=", False)

        Dim strExcelReportName As String = paramTagContents.GetParameterString("Name", "").Trim

        If strExcelReportName = String.Empty Then
            GoTo ExitFunction
        End If

        Dim intRepeatHeaderRows As Integer = paramTagContents.GetParameterInteger("RepeatHeaderRows", 0)

        Dim strTableWidth As String = paramTagContents.GetParameterString("TableWidth", "").Trim

        Dim dblFontPercentage As Double = paramTagContents.GetParameterDouble("FontPercentage", 0) / 100

        'Convert table width to a double
        Dim dblTableWidth As Double = SwDouble.SafeCast(strTableWidth, 0)

        Dim STR_ActiveSheetFileName As String = strExcelReportName

        Dim outputXlsBook As FlexCel.XlsAdapter.XlsFile

        'Create the output workbook
        outputXlsBook = SwFlexCel.Application.NewWorkbook(strError, 1, True)
        If strError <> String.Empty Then GoTo ExitFunction


        ' Cancellation is read from and written to the Parameters field, which holds the
        ' parameters of the current run.
        CreateAndLoadDataIntoFlexcelReport(outputXlsBook, STR_ActiveSheetFileName, Parameters.IsCancelled, False, strError)
        If strError <> String.Empty Then GoTo ExitFunction

        'Create a word table from the output workbook.
        Dim wordTable As DocumentFormat.OpenXml.Wordprocessing.Table = SwFlexWord.GetFlexWordTableFromFlexcelSheet(outputXlsBook,
                                                                                                    dblTableWidth,
                                                                                                    intRepeatHeaderRows,
                                                                                                    dblFontPercentage,
                                                                                                    strError,
                                                                                                    0)
        If strError <> String.Empty Then GoTo ExitFunction

        ' The table is inserted before the paragraph is removed, so it takes the tag's place in
        ' the document order.
        pgraph.Paragraph.InsertAfterSelf(wordTable)
        pgraph.ClearAllText()
        pgraph.Paragraph.Remove()

        Return True

ExitFunction:
        If strError <> String.Empty Then strError = "Error generating excel report: " & strError
        Return False

    End Function

    Public Shared Function GetListDataSourceEmptyDataTable() As DataTable

        ' Column layout expected of list data sources, each given as name:type. The list-insertion
        ' methods read Level, Text, NumberText, BulletIndex and StyleIndex and default missing
        ' values to 0 or an empty string.
        Return SwDataTable.CreateDataTable({"Level:Integer", "Text:String", "NumberText:String", "BulletIndex:Integer", "StyleIndex:Integer"},
                                           ":")

    End Function

    ''' <summary>
    ''' [List ]
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="listDataSources"></param>
    ''' <param name="strError"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InsertListsIntoWordDocument(doc As Microsoft.Office.Interop.Word.Document,
                                                  listDataSources As SwReportDataSourceList,
                                                  ByRef strError As String) As Boolean

        'Declare local variables
        Dim boolDocumentModified As Boolean = False
        ' Set once a tag's DataSource is known, so errors name the source, for example 'Error
        ' running embedded List for DataSource Items: <message>'.
        Dim strErrorMsgHeader As String = String.Empty

        Try
            'loop through each bracket tag in the document
            Do While True

                ' Each pass searches from the start of the document and relies on the previous tag
                ' having been typed over by its list.
                Dim rngSearch As Microsoft.Office.Interop.Word.Range = doc.Content

                'clear formatting, search forward without wrapping for the next tag
                With rngSearch
                    .Find.ClearFormatting()
                    .Find.Forward = True
                    .Find.Wrap = WdFindWrap.wdFindStop
                    .Find.Text = "[List "
                    .Find.Execute()
                End With

                'loop until the end of all [List ] Tags
                If Not rngSearch.Find.Found Then
                    Exit Do
                End If

                'Collapse the range to remove the start tag
                'and move the end of the range to the end of the tag
                With rngSearch
                    .Collapse(WdCollapseDirection.wdCollapseEnd)
                    ' Leaves only the parameter text. For example, '[List
                    ' DataSource=Items;StyleName=Item #]' gives 'DataSource=Items;StyleName=Item
                    ' #'.
                    .MoveEndUntil("]", WdConstants.wdForward)
                End With

                'now rngSearch.Text is the parameter string 
                Dim strTag As String = rngSearch.Text
                Dim paramTagContents As SwParameterCollection = SwParameterCollection.FromString(strTag, ";", "=", False)

                'Read Tag parameters
                Dim strDataSource As String = paramTagContents.GetParameterString("DataSource", "").Trim
                If strDataSource = String.Empty Then
                    strError = $"Unable to generate embedded List.  DataSource parameter not specified in tag {strTag}"
                    Exit Do
                End If
                strErrorMsgHeader = $"Error running embedded List for DataSource {strDataSource}"

                'Store location of tag to be replaced
                With rngSearch
                    ' Widening back by the length of '[List ' (6 characters) and forward by one
                    ' selects the whole tag, including ']'.
                    .Start -= rngSearch.Find.Text.Length
                    .End += 1
                End With

                'Store the stylename to be applied to the numbers and text
                Dim strStyleName As String = paramTagContents.GetParameterString("StyleName", "").Trim
                ' The interop path requires StyleName. A tag without it stops all list processing
                ' with an error.
                If strStyleName = String.Empty Then
                    strError = $"Unable to generate embedded List.  StyleName parameter not specified in tag {strTag}"
                    Exit Do
                End If

                'Load the data set
                Dim sds As SwReportDataSource = listDataSources.FindByDataSourceName(strDataSource, True, True, strError, Nothing, Nothing)
                If strError <> String.Empty Then Exit Do

                If sds Is Nothing Then
                    strError = $"Unable to generate embedded List.  DataSource '{strDataSource}' not found."
                    Exit Do
                End If


                ' Read after the data source is found and passed on to decide whether rows without
                ' NumberText get bullets.
                Dim boolAutoBullet As Boolean = paramTagContents.GetParameterBoolean("AutoBullet", False, False)


                'Insert List into Word Document.
                boolDocumentModified = boolDocumentModified Or
                            InsertBracketListIntoWordDocument(doc, rngSearch, sds.GetDataTable, strStyleName, boolAutoBullet, strError)
                If strError <> String.Empty Then Exit Do

                'Proceed to the next bracket tag.
            Loop

        Catch ex As Exception

            strError = ex.Message

        End Try

        If strError <> String.Empty And strErrorMsgHeader <> String.Empty Then
            strError = $"{strErrorMsgHeader}: {strError}"
        End If

        InsertListsIntoWordDocument = boolDocumentModified

    End Function

    Private Sub InsertBulletCharacter(sel As Microsoft.Office.Interop.Word.Selection,
                                      intLevel As Integer)

        ' Odd levels get 8226 and even levels get 9702, so level 1 is solid, level 2 white and
        ' level 3 solid again. The symbol is inserted as Unicode.
        Dim intBulletChar As Integer = If(intLevel Mod 2 = 1, 8226, 9702)

        'Select the bullet character based on the level.
        '   8226 - Solid round bullet.
        '   9702 - White bullet.
        sel.InsertSymbol(intBulletChar, , True)

    End Sub

    Private Function InsertBracketListIntoWordDocument(doc As Microsoft.Office.Interop.Word.Document,
                                        wrdRange As Microsoft.Office.Interop.Word.Range,
                                        dt As DataTable,
                                        strStyleName As String,
                                        boolAutoBullet As Boolean,
                                        ByRef strError As String) As Boolean

        ' Types one paragraph per data row over the selected tag. Rows with NumberText get tabs
        ' and the number, while other rows get tabs, a bullet and their text when AutoBullet is
        ' set, or just their text. Each paragraph then takes a style derived from StyleName.
        Dim boolWordDocModified As Boolean = False
        Dim strErrorMsgHeader As String = String.Empty

        Try

            boolWordDocModified = True

            'select the tag range in the word document
            wrdRange.Select()

            Dim selWorking As Microsoft.Office.Interop.Word.Selection = doc.ActiveWindow.Selection

            ' An empty table types nothing, so the tag is removed here instead.
            If dt.Rows.Count = 0 Then wrdRange.Delete()

            Dim intListItemCount As Integer = 0

            For Each dr As DataRow In dt.Rows

                ' Paragraph breaks go between items only, so the paragraph that held the tag ends
                ' with the last item and no empty paragraph is left behind.
                intListItemCount += 1

                Dim intLevel As Integer = dr.GetIntegerValue("Level", 0, 0)
                Dim strNumberText As String = dr.GetStringValue("NumberText", String.Empty, String.Empty)
                Dim strText As String = dr.GetStringValue("Text", String.Empty, String.Empty)

                'Indent the line with one tab per level below the first.
                'If the NumberText is there, insert that first, and then
                'follow it with a tab.

                If strNumberText <> String.Empty Then

                    ' One tab per level after the first: level 3 gives two leading tabs, and level
                    ' 1 gives none.
                    selWorking.TypeText(SwString.StrRepeat(ControlChars.Tab, intLevel - 1))

                    selWorking.TypeText(strNumberText & ControlChars.Tab)

                Else

                    If boolAutoBullet Then

                        selWorking.TypeText(SwString.StrRepeat(ControlChars.Tab, intLevel - 1))

                        'Get Bullet index from data table
                        Dim intBulletIndex As Integer = dr.GetIntegerValue("BulletIndex", 0, 0)

                        ' A positive BulletIndex picks the bullet by its parity instead of the
                        ' level. For example, BulletIndex 2 gives the white bullet even at level
                        ' 1.
                        If intBulletIndex > 0 Then
                            'Use bullet at specific index
                            InsertBulletCharacter(selWorking, intBulletIndex)
                        Else
                            InsertBulletCharacter(selWorking, intLevel)
                        End If

                        'the bullet character is first, then 
                        'the spaces and finally the text.
                        selWorking.TypeText("  " & strText)
                    Else
                        selWorking.TypeText(strText)

                    End If

                End If

                'Handle text formatting

                'Store index of style to use
                Dim intStyleIndex As Integer = dr.GetIntegerValue("StyleIndex", 0, 0)

                ' A '#' in the style name is replaced by StyleIndex when it is positive, otherwise
                ' by Level. For example, 'List #' with StyleIndex 0 and Level 2 gives 'List 2'. An
                ' unknown style leaves the paragraph's style unchanged.
                If intStyleIndex > 0 Then
                    'Intented style indexes were provided, so use them to format output.
                    SetSelectionStyle(doc, selWorking, strStyleName.Replace("#", intStyleIndex.ToString))
                ElseIf strStyleName.Contains("#") Then
                    'No style indexes provided but style name requires one, so use level
                    SetSelectionStyle(doc, selWorking, strStyleName.Replace("#", intLevel.ToString))
                Else
                    'No style indexes available, so just use style directly
                    SetSelectionStyle(doc, selWorking, strStyleName)
                End If

                'Start a new paragraph unless this is the last item
                If intListItemCount <> (dt.Rows.Count) Then _
                    selWorking.TypeParagraph()

            Next

        Catch ex As Exception

            strError = ex.Message

        End Try

        If strError <> String.Empty And strErrorMsgHeader <> String.Empty Then
            strError = $"{strErrorMsgHeader}: {strError}"
        End If

        InsertBracketListIntoWordDocument = boolWordDocModified

    End Function

    Private Function InsertBracketTagListIntoFlexWordDocument(doc As SwFlexWordDocument,
                                        pgraph As SwFlexWordParagraph,
                                        dt As DataTable,
                                        strStyleName As String,
                                        ByRef strError As String) As Boolean

        Dim boolWordDocModified As Boolean = False
        Dim strErrorMsgHeader As String = String.Empty

        ' Returns False without touching anything when the document, the paragraph or its
        ' underlying XML is missing.
        If doc Is Nothing OrElse pgraph Is Nothing OrElse doc.Document Is Nothing Then
            Exit Function
        End If

        If pgraph.Paragraph Is Nothing Then
            Exit Function
        End If

        Try

            boolWordDocModified = True

            Dim rgraph As SwFlexWordParagraph = pgraph

            Dim intListItemCount As Integer = -1
            Dim intListParaCount As Integer = 0

            For Each dr As DataRow In dt.Rows

                intListParaCount += 1

                Dim intLevel As Integer = dr.GetIntegerValue("Level", 0, 0)

                'Store an intended style index if it was provided
                Dim intStyleIndex As Integer = dr.GetIntegerValue("StyleIndex", 0, 0)

                Dim strStyleVal As String = strStyleName
                ' Same style naming as the interop path: 'List #' with StyleIndex 3 gives 'List
                ' 3', and with StyleIndex 0 at Level 1 gives 'List 1'.
                If intStyleIndex > 0 Then
                    'Intented style indexes were provided, so use them to format output.
                    strStyleVal = strStyleName.Replace("#", intStyleIndex.ToString)
                ElseIf strStyleName.Contains("#") Then
                    'No style indexes provided but style name requires one, so use level
                    strStyleVal = strStyleName.Replace("#", intLevel.ToString)
                End If

                Dim strNumberText As String = dr.GetStringValue("NumberText", String.Empty, String.Empty)
                Dim strText As String = dr.GetStringValue("Text", String.Empty, String.Empty)

                ' The first row fills the tag paragraph. Each further row inserts a new paragraph
                ' after the previous one and fills it on the next pass, so the rows keep their
                ' order.
                pgraph.SetParagraphText(strText)
                SetStyleNameForParagraph(doc.Document, pgraph, strStyleVal)

                'the first row is for this paragraph. all other rows must create a new paragraph 
                'after the one that was last inserted 
                If intListParaCount <> (dt.Rows.Count) Then
                    pgraph = pgraph.InsertParagraphAfterSelf(String.Empty, Nothing)
                End If

            Next

        Catch ex As Exception

            strError = ex.Message

        End Try

        If strError <> String.Empty And strErrorMsgHeader <> String.Empty Then
            strError = $"{strErrorMsgHeader}: {strError}"
        End If

        InsertBracketTagListIntoFlexWordDocument = boolWordDocModified

    End Function
    Private Sub SetStyleNameForParagraph(doc As DocumentFormat.OpenXml.Packaging.WordprocessingDocument,
                                         pgraph As SwFlexWordParagraph,
                                         strStyleName As String)
        ' Does nothing when the paragraph or its XML is missing. Otherwise the named style is
        ' applied through the document's style definitions.
        If pgraph Is Nothing OrElse pgraph.Paragraph Is Nothing Then Exit Sub

        pgraph.ApplyNamedStyleToParagraph(doc, strStyleName)
    End Sub

    Private Sub AddNumberingAndStylingParagraphPropertiesToParagraphForLevel(pgraph As SwFlexWordParagraph,
                                                              strStyleName As String,
                                                              intNumberingID As Integer,
                                                              intLevel As Integer)
        ' Overload taking the wrapper paragraph. It skips a missing paragraph and passes the
        ' underlying Open XML paragraph on.
        If pgraph Is Nothing OrElse pgraph.Paragraph Is Nothing Then Exit Sub

        AddNumberingAndStylingParagraphPropertiesToParagraphForLevel(pgraph.Paragraph, strStyleName, intNumberingID, intLevel)
    End Sub

    Private Sub AddNumberingAndStylingParagraphPropertiesToParagraphForLevel(pgraph As DocumentFormat.OpenXml.Wordprocessing.Paragraph,
                                                              strStyleName As String,
                                                              intNumberingID As Integer,
                                                              intLevel As Integer)

        Dim paragraphPropertiesLetter As DocumentFormat.OpenXml.Wordprocessing.ParagraphProperties

        ' Does nothing for a missing paragraph, a negative numbering id, or a level of 0 or below.
        ' Levels 1 and 2 get numbering id 0 and level 0. Level 3 and above use intNumberingID with
        ' level intLevel - 3, so level 5 becomes level 2.
        If pgraph Is Nothing OrElse intNumberingID < 0 OrElse intLevel <= 0 Then Exit Sub

        paragraphPropertiesLetter = New DocumentFormat.OpenXml.Wordprocessing.ParagraphProperties
        paragraphPropertiesLetter.ParagraphStyleId = New DocumentFormat.OpenXml.Wordprocessing.ParagraphStyleId
        paragraphPropertiesLetter.ParagraphStyleId.Val = New DocumentFormat.OpenXml.StringValue(strStyleName)
        paragraphPropertiesLetter.NumberingProperties = New DocumentFormat.OpenXml.Wordprocessing.NumberingProperties
        paragraphPropertiesLetter.NumberingProperties.NumberingLevelReference = New DocumentFormat.OpenXml.Wordprocessing.NumberingLevelReference
        paragraphPropertiesLetter.NumberingProperties.NumberingId = New DocumentFormat.OpenXml.Wordprocessing.NumberingId
        If intLevel <= 2 Then
            paragraphPropertiesLetter.NumberingProperties.NumberingId.Val = 0
            paragraphPropertiesLetter.NumberingProperties.NumberingLevelReference.Val = 0
        Else
            paragraphPropertiesLetter.NumberingProperties.NumberingId.Val = intNumberingID
            paragraphPropertiesLetter.NumberingProperties.NumberingLevelReference.Val = intLevel - 3
        End If

        ' The new properties replace the paragraph's existing properties entirely, not just the
        ' style and numbering parts.
        pgraph.ParagraphProperties = paragraphPropertiesLetter

    End Sub

#End Region

End Class
End Namespace
