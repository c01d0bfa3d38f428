' Tells a data source whether its rows come from a DataTable or a DataView.
Namespace Aldenor.Office.DseReports

Public Enum SwDseDataSourceType
  DataTable = 1
  DataView = 2
End Enum

End Namespace
