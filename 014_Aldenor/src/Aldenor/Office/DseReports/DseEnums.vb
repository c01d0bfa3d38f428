Namespace Aldenor.Office.DseReports

    Public Enum DseFieldType
        DatabaseField = 1
        AggregateFormula = 2
        GroupField = 3
    End Enum

    ''' <summary>
    ''' Values are powers of two, so flags combine with Or and are tested with And.
    ''' </summary>
    Public Enum DseReportFlags
        None = 0
        StandAloneReport = 1
        EditableReport = 8
        ShowProgressBar = 16
        IsWorkBookReport = 32
        ' Other names callers give: the reports tab and the preview run stand-alone, so Excel is shown.
        BuildReports = StandAloneReport
        PreviewInExcel = StandAloneReport
        FormatCellsAutomated = 2
    End Enum

End Namespace
