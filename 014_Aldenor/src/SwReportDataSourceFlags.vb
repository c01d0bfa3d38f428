''' <summary>
''' Members are powers of two, so they can be combined with Or.
''' </summary>
Public Enum SwReportDataSourceFlags
    None = 0
    TransposeSingleton = 1
    DontShowInViewer = 2

    ' Css style for table layout auto is to expand very wide, 
    ' set fixed width to 100% so that a limited number of fields in the data table expand to page width
    DontAutosizeColumns = 4
    OnlyShowInViewer = 8
End Enum
