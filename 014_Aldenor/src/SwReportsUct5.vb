' A user control that lists report template files from ReportHelper, lets the user check some of
' them and runs them with output options taken from its check boxes. Initialize fills the list
' through GetReportListViewItems and UpdateReportListBox, then sets IsInitialized. From that point
' on, every check-box change passes through EnableDisableControls, which also calls
' ReportHelper.EnableDisableControls. Running builds a SwReportParameters from the controls and
' sets macro exclusion from a custom property in any checked .xls template. It then calls
' BeforeRunReport and GenerateReports. ReportHelper must be assigned before Initialize, and errors
' travel as ByRef strings that are shown in one message at the end.
Imports System.ServiceModel
Imports System.IO

Imports FC = FlexCel.Core
Imports FXL = FlexCel.XlsAdapter
Imports FXW = FlexCel.Pdf

Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.MathTools
Imports Aldenor.Office
Imports Aldenor.IO

Imports System.Runtime.InteropServices

Public Class SwReportsUct5

    ''' <summary>
    ''' Supplies the report list, data sources and generation; Initialize, EnableDisableControls
    ''' after initialization, and SelectedIndexChanged all use it without a null check.
    ''' </summary>
    Public Property ReportHelper As SwReports5

    Public Property FormIcon As Icon = Nothing
    ''' <summary>
    ''' Passed to the SwReportParameters constructor, to both the Excel and Word save-as paths, and
    ''' to the data sources form.
    ''' </summary>
    Public Property TempSaveAsPath As String = String.Empty
    ''' <summary>
    ''' Stays False while Initialize fills the list, so the ItemCheck events raised during filling
    ''' do not reach ReportHelper.
    ''' </summary>
    Public Property IsInitialized As Boolean = False
    Public Property UseFlexcel As Boolean = True
    Public Property ReportIndexesToSelect As List(Of Integer) = Nothing
    ''' <summary>
    ''' Full report paths to check the next time the control becomes visible; they are consumed once
    ''' and then cleared.
    ''' </summary>
    Public Property ReportNamesToSelect As List(Of String) = Nothing

    Public Event SplitterMoved(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' The list must be filled before IsInitialized is set, so that EnableDisableControls does not
    ''' call into ReportHelper too early.
    ''' </summary>
    Public Sub Initialize(ByRef strError As String)
        'set list box
        Dim listReportFiles As List(Of SwListBoxItem) = GetReportListViewItems()
        UpdateReportListBox(listReportFiles)
        EnableDisableControls()
        IsInitialized = True

        ' Each call adds another handler, so calling Initialize twice would raise SplitterMoved
        ' twice per move.
        AddHandler SplitContainer1.SplitterMoved, Sub() RaiseEvent SplitterMoved(Me, New EventArgs())
    End Sub

    ''' <summary>
    ''' The display text is the file name after the last backslash, without its extension unless
    ''' that box is checked, and the value keeps the full path; for example, "C:\R\Sales.xlsx" shows
    ''' as "Sales".
    ''' </summary>
    Public Function GetReportListViewItems() As List(Of SwListBoxItem)
        Dim listReportFiles As New List(Of SwListBoxItem)

        Dim listPaths As List(Of String) = ReportHelper.GetReportList()
        Dim showFileExtensions As Boolean = chkShowFileExtensions.Checked
        For Each strPath As String In listPaths
            Dim strShortenedFileName As String = SwString.StrRightAfterLastString(strPath, "\", strPath)
            If showFileExtensions = False Then
                strShortenedFileName = SwString.StrLeftBeforeLastString(strShortenedFileName, ".", strShortenedFileName)
            End If
            listReportFiles.Add(New SwListBoxItem(strShortenedFileName, strPath))
        Next

        ' The items are sorted by display text, so the order can shift when the extensions are
        ' hidden or shown.
        listReportFiles.Sort(Function(x, y) x.DisplayText.CompareTo(y.DisplayText))

        Return listReportFiles
    End Function

    ''' <summary>
    ''' Being ByRef, a Nothing argument is replaced in the caller's variable by the list built here.
    ''' </summary>
    Public Sub UpdateReportListBox(Optional ByRef listReportFiles As List(Of SwListBoxItem) = Nothing)
        'set list box
        If listReportFiles Is Nothing Then listReportFiles = GetReportListViewItems()

        'only clear report names if the list is different
        Dim blnClearList As Boolean = True
        ' The list is rebuilt only when the count differs or some display text is missing;
        ' otherwise the existing items and their check states are kept. Matching is by display
        ' text, so the same names in another folder count as unchanged.
        If lbxReports.Items.Count = listReportFiles.Count Then
            blnClearList = False
            For Each lbxItem As SwListBoxItem In listReportFiles
                Dim strReportName As String = lbxItem.DisplayText
                If Not ReportIsInList(strReportName) Then
                    blnClearList = True
                    Exit For
                End If
            Next
        End If

        If blnClearList Then
            lbxReports.Items.Clear()
            For Each lbxItem As SwListBoxItem In listReportFiles
                lbxReports.Items.Add(lbxItem)
            Next
        End If
    End Sub

    ''' <summary>
    ''' A linear scan over the items, making the comparison above quadratic in the number of
    ''' reports.
    ''' </summary>
    Private Function ReportIsInList(ByVal strDisplayText As String) As Boolean
        For Each lbxItem As SwListBoxItem In lbxReports.Items
            If lbxItem.DisplayText = strDisplayText Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the zero-based position of the item whose full path equals strPath, or -1 when there
    ''' is none.
    ''' </summary>
    Private Function GetIndexOfFile(ByVal strPath As String) As Integer
        Dim index As Integer = 0
        For Each lbxItem As SwListBoxItem In lbxReports.Items
            If lbxItem.ValueText = strPath Then
                Return index
            End If
            index += 1
        Next
        Return -1
    End Function

    Private Sub chkShowInExcel_CheckedChanged(sender As Object, e As EventArgs) Handles chkShow.CheckedChanged
        EnableDisableControls()
    End Sub

    Private Sub chkSaveExcel_CheckedChanged(sender As Object, e As EventArgs) Handles chkSave.CheckedChanged
        EnableDisableControls()
    End Sub

    Private Sub chkSavePdf_CheckedChanged(sender As Object, e As EventArgs) Handles chkSavePdf.CheckedChanged
        EnableDisableControls()
    End Sub

    Private Sub chkPrintNow_CheckedChanged(sender As Object, e As EventArgs) Handles chkPrintNow.CheckedChanged
        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' WinForms raises ItemCheck before the new state is applied, so CheckedItems is not yet
    ''' updated; that is why e is passed on to the count.
    ''' </summary>
    Private Sub lbxReports_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lbxReports.ItemCheck
        EnableDisableControls(e)
        If IsInitialized = True AndAlso ReportHelper IsNot Nothing Then
            ReportHelper.OnReportListItemCheckChanged(e)
        End If
    End Sub

    Public Sub EnableDisableControls(Optional ByVal e As System.Windows.Forms.ItemCheckEventArgs = Nothing)
        ' Running needs at least one checked report and at least one of show, save, PDF or print;
        ' the CSV option alone does not enable it.
        btnRunReports.Enabled = SwCheckedListBox.GetCheckedItemCount(lbxReports, e) > 0 AndAlso
                    (chkShow.Checked = True OrElse
                     chkSave.Checked = True OrElse
                     chkSavePdf.Checked = True OrElse
                     chkPrintNow.Checked = True)

        If IsInitialized = True Then
            ReportHelper.EnableDisableControls()
        End If
    End Sub

    Private Sub btnRunReports_Click(sender As Object, e As EventArgs) Handles btnRunReports.Click
        Dim strError As String = String.Empty

        'check box selections to run individually only
        If lbxReports.CheckedItems.Count = 0 Then
            btnRunReports.Enabled = False
            Exit Sub
        End If

        SwForm.HourglassOn(Me.ParentForm)

        'verify save path
        Dim reportParameters As New SwReportParameters(TempSaveAsPath)
        reportParameters.ExcelSaveAsPath = TempSaveAsPath
        reportParameters.WordSaveAsPath = TempSaveAsPath
        reportParameters.SaveAsPdf = chkSavePdf.Checked
        reportParameters.PrintImmediately = chkPrintNow.Checked
        reportParameters.ShowDocument = chkShow.Checked
        reportParameters.SaveDocument = chkSave.Checked
        reportParameters.SaveToCSV = chkSaveToCSV.Checked

        ' When the doc-variables option is hidden, tag replacement with document variables
        ' defaults to on.
        If chkUseDocVariables.Visible = False Then
            reportParameters.ReplaceTagsWithDocVariables = True
        Else
            reportParameters.ReplaceTagsWithDocVariables = chkUseDocVariables.Checked
        End If

        reportParameters.AllowDetailGenerationV2 = chkAllowDetailGenerationV2.Checked
        reportParameters.SaveMultipleReportsIndividually = chkRunReportsIndividually.Checked
        reportParameters.ReportsToRun = New List(Of String)
        ' The control's UseFlexcel is used unless its check box is visible. UseFlexword keeps the
        ' parameter default when its box is hidden.
        reportParameters.UseFlexcel = Me.UseFlexcel
        If chkUseFlexcel.Visible = True Then
            reportParameters.UseFlexcel = chkUseFlexcel.Checked
        End If
        If chkUseFlexword.Visible = True Then
            reportParameters.UseFlexword = chkUseFlexword.Checked
        End If
        ' Excel and Word are shut down after generation only when the document is not being shown.
        reportParameters.ShutdownExcel = Not reportParameters.ShowDocument
        reportParameters.ShutdownWord = Not reportParameters.ShowDocument

        'set report list
        For Each lbxItem As SwListBoxItem In lbxReports.CheckedItems
            reportParameters.ReportsToRun.Add(lbxItem.ValueText)
        Next

        'set macro exclusion bool
        reportParameters.ExcludeMacrosFromOutputFlexcelReport = ShouldMacrosBeExcluded(reportParameters.ReportsToRun, strError)
        If strError <> String.Empty Then
            GoTo Cleanup
        End If

        Me.ReportHelper.BeforeRunReport(reportParameters)

        'run individual reports
        Me.ReportHelper.GenerateReports(reportParameters, strError)
        If strError <> String.Empty Then
            GoTo Cleanup
        End If

        ' Reached on both success and error. It re-enables the controls, including the run button,
        ' whatever is checked.
        Cleanup:
        lbxReports.Enabled = True
        grpOptions.Enabled = True
        btnRunReports.Enabled = True

        'kill any dead word instances that may hang around
        Word.Application.KillAllDeadWordInstances()

        'turn off hourglass, show errors
        SwForm.HourglassOff(Me.ParentForm, False)
        SwMessageBox.ShowError(strError)
    End Sub

    ''' <summary>
    ''' Only paths whose extension, lowercased, is exactly "xls" are opened; "A.XLS" is checked but
    ''' "A.xlsm" is skipped. A template without the property throws and is skipped. The first True
    ''' found wins, and an open error stops the loop with strError set.
    ''' </summary>
    Private Function ShouldMacrosBeExcluded(ByVal listReportsToRun As List(Of String), ByRef strError As String) As Boolean
        Dim shouldExclude As Boolean = False
        If listReportsToRun Is Nothing Then Return shouldExclude

        For Each strExcelPath As String In listReportsToRun
            If SwFile.FileSpecFileExt(strExcelPath).ToLower <> "xls" Then
                Continue For
            End If
            Dim flexcelWorkbook As FXL.XlsFile = SwFlexCel.Application.OpenWorkbook(strExcelPath, True, strError)
            If strError <> String.Empty Then Exit For

            Dim docCustomProperty As New FC.TDocumentCustomProperty
            Try
                docCustomProperty = flexcelWorkbook.DocumentProperties.GetCustomProperty("ExcludeMacrosFromOutput")
            Catch ex As Exception
                Continue For
            End Try

            ' Uses False as the fallback value for the cast.
            Dim value As Boolean = SwBoolean.SafeCast(docCustomProperty.Value, False)
            If value = True Then
                shouldExclude = value
                Exit For
            End If
        Next

        Return shouldExclude
    End Function

    Private Sub lbxReports_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lbxReports.SelectedIndexChanged
        ' This repeats the rule in EnableDisableControls, passing Nothing because a selection
        ' change does not alter check states, but without the IsInitialized guard.
        btnRunReports.Enabled = SwCheckedListBox.GetCheckedItemCount(lbxReports, Nothing) > 0 AndAlso
                    (chkShow.Checked = True OrElse
                     chkSave.Checked = True OrElse
                     chkSavePdf.Checked = True OrElse
                     chkPrintNow.Checked = True)
        ReportHelper.EnableDisableControls()
    End Sub

    Private Sub btnViewDataSources_Click(sender As Object, e As EventArgs) Handles btnViewDataSources.Click
        Dim strError As String = String.Empty
        ' This early exit still passes through Cleanup, which turns the hourglass off without it
        ' having been turned on.
        If ReportHelper Is Nothing = True Then GoTo Cleanup

        SwForm.HourglassOn(Me.ParentForm)

        ReportHelper.CacheDatabaseUpdate(strError)
        If strError <> String.Empty Then
            GoTo Cleanup
        End If

        Dim dataSourceList As New SwReportDataSourceList

        Try
            ReportHelper.LoadDataSources(dataSourceList, ReportHelper.DbConnection)
        Catch ex As Exception
            strError = String.Format("Error loading Data Sources: {0}", ex.Message)
            GoTo Cleanup
        End Try

        Dim dataSourceForm As New SwReportsDataSourcesForm
        dataSourceForm.Initialize(dataSourceList, FormIcon, TempSaveAsPath, strError)
        If strError <> String.Empty Then
            dataSourceForm.Dispose()
            GoTo Cleanup
        End If

        ' The hourglass is turned off before the modal dialog; Cleanup calls HourglassOff again
        ' after the dialog closes.
        SwForm.HourglassOff(Me.ParentForm, False)
        dataSourceForm.ShowDialog()
        dataSourceForm.Dispose()

        Cleanup:
        SwForm.HourglassOff(Me.ParentForm, False)
        SwMessageBox.ShowError(strError)
    End Sub

    Public Property IgnoreItemCheckEvents As Boolean = False
    Private Sub Me_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        'need to re-calculate namespace when form is made visible
        If ReportHelper IsNot Nothing Then ReportHelper.RecalcIsCurrent = False

        If ReportNamesToSelect IsNot Nothing Then
            ' Held True for the whole bulk check update and reset after it.
            IgnoreItemCheckEvents = True
            lbxReports.ClearSelected()

            'set all to unchecked, increases loading speed when around > 100
            SwCheckedListBox.SetAllCheckState(lbxReports, CheckState.Unchecked)
            ' Names are matched against full paths (ValueText), not display text, and paths not
            ' found in the list are skipped.
            For Each strReportPath As String In ReportNamesToSelect
                Dim pathIndex As Integer = GetIndexOfFile(strReportPath)
                If pathIndex >= 0 Then
                    Try
                        lbxReports.SetItemChecked(pathIndex, True)
                    Catch ex As Exception
                    End Try
                End If
            Next

            ' Clearing these applies the preselection only once, so later visibility changes keep
            ' the user's checks.
            ReportIndexesToSelect = Nothing
            ReportNamesToSelect = Nothing
            IgnoreItemCheckEvents = False
        End If
    End Sub

    Private Sub lblOpenReportTemplateFolder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblOpenReportTemplateFolder.Click
        If ReportHelper Is Nothing = True Then Exit Sub
        SwDirectory.OpenFolderInWindowsExplorer(ReportHelper.ReportPath(False))
    End Sub

    Public Function CustomControlLeftPosition() As Integer
        Return grpOptions.Left
    End Function

    Public Function CustomControlTopPosition() As Integer
        ' Places hosted custom controls 20 pixels below the run button.
        Return btnRunReports.Bottom + 20
    End Function

    Public Function CustomControlContainer() As Control
        Return SplitContainer1.Panel2
    End Function

    ''' <summary>
    ''' Rebuilds each display text from the stored full path by the same rule as
    ''' GetReportListViewItems, but the list is not re-sorted.
    ''' </summary>
    Private Sub chkShowFileExtensions_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowFileExtensions.CheckedChanged
        For Each lbxItem As SwListBoxItem In lbxReports.Items
            Dim strPath As String = lbxItem.ValueText
            Dim strShortenedFileName As String = SwString.StrRightAfterLastString(strPath, "\", strPath)
            Dim showFileExtensions As Boolean = chkShowFileExtensions.Checked
            If showFileExtensions = False Then
                strShortenedFileName = SwString.StrLeftBeforeLastString(strShortenedFileName, ".", strShortenedFileName)
            End If
            lbxItem.DisplayText = strShortenedFileName
        Next
        ' Changing DisplayText on an existing item does not repaint the list, so a refresh is
        ' forced.
        lbxReports.Refresh()
    End Sub

End Class
