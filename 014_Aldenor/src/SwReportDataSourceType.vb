''' <summary>
''' Tags a report data source as DataTable (1) or DataView (2); zero matches neither value.
''' </summary>
Public Enum SwReportDataSourceType
    DataTable = 1
    DataView = 2
End Enum
