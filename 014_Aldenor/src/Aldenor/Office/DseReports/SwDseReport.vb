Imports System.Drawing
Imports Aldenor.Data
Imports Aldenor.Reports
Imports excel = Microsoft.Office.Interop.Excel

Namespace Aldenor.Office.DseReports

''' <summary>
''' A DseReport fed from named data sources. The detail rows come from the X section's
''' &lt;RecordSource&gt; query run on DbConnection when the template has one, else from the source the
''' X section's &lt;DataSource&gt; names, else from the first source whose name does not start with "_".
''' The first row of each "_" source (such as "_Header") fills field codes the detail data lacks.
''' </summary>
<CLSCompliant(False)>
Public Class SwDseReport
    Inherits DseReport

    Public Property DataSources As SwReportDataSourceList
    Public Property DbConnection As SwDbConnection
    Public Property AllowDetailGenerationV2 As Boolean

    Public Event AfterLocalDatabaseQueryExecuted(sender As Object, e As SwReportsAfterLocalDatabaseQueryExecutedEventArgs)

    Private mIconForTitleBar As Icon

    Public Sub New(strTemplateFileName As String, dataSources As SwReportDataSourceList, dbConn As SwDbConnection)
        MyBase.New()
        TemplateFileName = strTemplateFileName
        Me.DataSources = If(dataSources, New SwReportDataSourceList)
        DbConnection = dbConn
    End Sub

    ''' <summary>
    ''' Runs the report in xlBookOutput's Excel (a new one when Nothing) from xlTemplateSheet, or the
    ''' template file when Nothing, and returns the new report workbook. boolCanceled is set when the
    ''' user aborted; strError when the data could not be loaded or the template not opened.
    ''' </summary>
    Public Overloads Function RunReport(intFlags As DseReportFlags, xlTemplateSheet As excel.Worksheet, xlBookOutput As excel.Workbook,
                                        ByRef boolCanceled As Boolean, ByRef strError As String, Optional iconForTitleBar As Icon = Nothing) As excel.Workbook
        If xlTemplateSheet IsNot Nothing Then
            xlTemplate = xlTemplateSheet
        Else
            Dim xlApp As excel.Application = If(xlBookOutput Is Nothing, Nothing, xlBookOutput.Application)
            If Not LoadTemplate(xlApp) Then
                strError = "Unable to load report template '" & TemplateFileName & "'"
                Return Nothing
            End If
        End If

        Dim secX As DseSection = Me("X")
        Dim ds As SwReportDataSource = Nothing
        Dim strSelect As String = String.Empty, strFrom As String = String.Empty, strGroup As String = String.Empty, strWhere As String = String.Empty
        If secX IsNot Nothing AndAlso secX.Root IsNot Nothing AndAlso secX.Root.Children IsNot Nothing Then secX.Root.LoadRecordsource(False, strSelect, strFrom, strGroup, strWhere)

        If strFrom <> String.Empty AndAlso DbConnection IsNot Nothing Then
            Dim strSql As String = "SELECT " & If(strSelect = String.Empty, "*", strSelect) & " FROM " & strFrom &
                                   If(strWhere = String.Empty, "", " WHERE " & strWhere) & If(strGroup = String.Empty, "", " GROUP BY " & strGroup)
            Dim dt As DataTable = DbConnection.ExecuteDataTable(strSql, strError)
            If strError <> String.Empty Then Return Nothing
            RaiseEvent AfterLocalDatabaseQueryExecuted(Me, New SwReportsAfterLocalDatabaseQueryExecutedEventArgs With {.DataSourceName = "RecordSource", .DataTable = dt})
            Me.DataTable = dt
        Else
            Dim nodeDataSource As DseXNode = If(secX Is Nothing OrElse secX.Root Is Nothing, Nothing, secX.Root.GetNodeByName("DataSource"))
            If nodeDataSource IsNot Nothing Then
                ds = DataSources.FindByDataSourceName(nodeDataSource.Value, True, True, strError, Me, Me("D"))
            Else
                ds = DataSources.Find(Function(s) Not s.DataSourceName.StartsWith("_"))
                If ds IsNot Nothing Then ds = DataSources.FindByDataSourceName(ds.DataSourceName, True, False, strError, Me, Me("D"))
            End If
            If strError <> String.Empty Then Return Nothing
            If ds IsNot Nothing Then Me.DataTable = ds.GetDataTable()
        End If

        For Each dsExtra As SwReportDataSource In DataSources.Where(Function(s) s.DataSourceName.StartsWith("_")).ToList
            Dim dtExtra As DataTable = dsExtra.GetDataTable()
            If dtExtra Is Nothing OrElse dtExtra.Rows.Count = 0 Then Continue For
            For Each col As DataColumn In dtExtra.Columns
                DataExtraValues(col.ColumnName) = SwDataRow.GetStringValue(dtExtra.Rows(0), col.ColumnName, "")
            Next
        Next

        mIconForTitleBar = iconForTitleBar
        Dim xlBookReport As excel.Workbook = MyBase.RunReport(intFlags)
        boolCanceled = (xlBookReport Is Nothing)
        Return xlBookReport
    End Function

    Private Sub SwDseReport_AfterTemplateLoaded(sender As Object, e As EventArgs) Handles MyBase.AfterTemplateLoaded
        ' The progress form is shown by then; it takes the caller's icon.
        If mIconForTitleBar IsNot Nothing AndAlso ProgressBar()?.FindForm() IsNot Nothing Then ProgressBar().FindForm().Icon = mIconForTitleBar
    End Sub

    ''' <summary>
    ''' Runs a template over one table: the stand-alone form shows Excel when done.
    ''' </summary>
    Public Overloads Shared Function RunReport(strTemplateFileName As String, dt As DataTable, ByRef strError As String,
                                               Optional boolShowProgressBar As Boolean = False, Optional xlBookOutput As excel.Workbook = Nothing,
                                               Optional boolStandAloneReport As Boolean = True, Optional iconForTitleBar As Icon = Nothing) As excel.Workbook
        Dim list As New SwReportDataSourceList
        list.AddDataTable("Data", dt)
        Dim dse As New SwDseReport(strTemplateFileName, list, Nothing)
        Dim intFlags As DseReportFlags = DseReportFlags.None
        If boolShowProgressBar Then intFlags = intFlags Or DseReportFlags.ShowProgressBar
        If boolStandAloneReport Then intFlags = intFlags Or DseReportFlags.StandAloneReport
        Dim boolCanceled As Boolean
        Return dse.RunReport(intFlags, Nothing, xlBookOutput, boolCanceled, strError, iconForTitleBar)
    End Function

End Class

End Namespace
