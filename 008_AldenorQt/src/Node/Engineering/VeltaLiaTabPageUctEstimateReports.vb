Option Explicit On
Option Strict On

Imports Aldenor.Windows.Forms

Imports Aldenor.IO

Imports Aldenor.Data

Imports Aldenor.Office.DseReports

Imports Aldenor.Office

Namespace Node.Engineering
Partial Public Class VeltaLiaTabPageUctEstimateReports
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

    Public ReadOnly Property EstimateNode() As VeltaLiaEstimateNode
        Get
            ' DirectCast throws if the page is attached to a node that is not a
            ' VeltaLiaEstimateNode.
            Return DirectCast(QtNode, VeltaLiaEstimateNode)
        End Get
    End Property

    ''' <summary>
    ''' RunReport passes True so that it can append a bare file name straight onto the folder.
    ''' </summary>
    Public Function ReportPath(ByVal boolWithTrailingSlash As Boolean) As String

        Return SwFile.FileSpecWithTrailingSlash _
            (SwFile.ApplicationPathWithTrailingSlash() & "Reports\Estimating", boolWithTrailingSlash)

    End Function

    ''' <summary>
    ''' The page edits nothing, so it never reports dirty.
    ''' </summary>
    Public Overrides Function IsPageDirty() As Boolean
        Return False
    End Function

    Public Overrides Function LoadPageFromNode() As String

        SwForm.HourglassOn(ParentForm)

        Dim strError As String

        Dim watch As New Stopwatch
        watch.Start()

        ' The cache must be current before any report queries it. If this fails, loading stops
        ' before the list is refilled, and the Stopwatch only feeds the debug timing line.
        strError = EstimateNode.CacheDatabaseUpdate()
        watch.Stop()

        Diagnostics.Debug.WriteLine("Load Cache Database: " & watch.Elapsed.TotalSeconds & " seconds")

        SwForm.HourglassOff(ParentForm)

        If strError <> String.Empty Then
            Return strError
        End If


        Dim strReportFiles() As String
        ' Only .xls templates are picked up, and the list holds bare file names that RunReport
        ' joins back onto ReportPath.
        strReportFiles = SwDirectory.DirectoryGetFiles(ReportPath(False), "*.xls")
        ' When no file array comes back, the list keeps its previous contents rather than being
        ' cleared.
        If strReportFiles Is Nothing Then
            Return String.Empty
        End If
        ' Clearing first keeps a reload from duplicating entries.
        lbxReports.Items.Clear()
        For Each strFileSpec As String In strReportFiles
            lbxReports.Items.Add(SwFile.FileSpecFileName(strFileSpec))
        Next

        ' Without the estimator module the templates are still listed, but they cannot be run.
        If VeltaLiaGlobals.Current.HasModuleSsEstimator = False Then
            btnRunReports.Enabled = False
        End If

        Return String.Empty

    End Function

    Public Overrides Function SavePageToNode() As String
        Return String.Empty
    End Function

    Public Overrides Function ValidatePage() As Boolean
        Return True
    End Function

    Private Sub btnRunReports_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRunReports.Click

        Dim strError As String = String.Empty

        ' Reports run in selection order. The first failure skips the rest, while reports already
        ' built stay built.
        For Each strReportName As String In lbxReports.SelectedItems
            strError = RunReport(strReportName)
            If strError <> String.Empty Then
                Exit For
            End If
        Next

        If strError <> String.Empty Then
            SwMessageBox.ShowError(strError)
        End If

    End Sub

    Private Function RunReport(ByVal strReportName As String) As String

        Dim strError As String = String.Empty
        Dim strSql As String = String.Empty

        SwForm.HourglassOn(ParentForm)

        Try

        ' For example, "Cost.xls" becomes ...\Reports\Estimating\Cost.xls.
        Dim strReportPath As String = ReportPath(True) & strReportName
        Dim strFromTables As String = String.Empty
        Dim strJoins As String = String.Empty
        Dim strWhereConditions As String = String.Empty
        Dim strOrderBy As String = String.Empty
        Dim workbook As Microsoft.Office.Interop.Excel.Workbook
        ' On failure the loader leaves its message in strError. GoTo skips the remaining work, but
        ' the Finally block still clears the hourglass.
        Dim xnodeReportTemplateTree As DseXNode = _
            DseXNode.LoadTemplateXNodeTree(strReportPath, strError)
        If xnodeReportTemplateTree Is Nothing Then
            GoTo DoExit
        End If

        ' The four SQL fragments are filled by reference from the template.
        xnodeReportTemplateTree.LoadRecordsource _
            (False, strFromTables, strJoins, strOrderBy, strWhereConditions)

        ' If no connection is returned, nothing runs, and strError carries whatever this call set.
        Dim connection As SwDbConnection = EstimateNode.CacheDatabaseGetConnection(strError, False)

        If connection Is Nothing Then
            'do nothing
        Else

            ' Fragments are joined with single spaces, so an empty fragment only leaves extra
            ' whitespace.
            strSql = _
                strFromTables & " " & strJoins & " " & strWhereConditions & " " & strOrderBy

            Dim dt As DataTable = connection.ExecuteDataTable(strSql, strError)
            If dt Is Nothing Then
                GoTo DoExit
            End If

            ' The hourglass is cleared before the workbook is built, and Finally clears it again
            ' on every path.
            SwForm.HourglassOff(ParentForm)

            Dim dseReport As New DseReport(strReportPath, dt)

            workbook = dseReport.RunReport _
                (DseReportFlags.BuildReports Or DseReportFlags.FormatCellsAutomated)

            SwExcel.Application.KillAllDeadInstances()

        End If

DoExit:

        Finally
            SwForm.HourglassOff(ParentForm)
        End Try

        ' An empty string means every step succeeded.
        Return strError

    End Function

End Class
End Namespace
