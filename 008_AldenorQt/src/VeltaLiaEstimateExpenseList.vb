Imports Aldenor.Enumeration
Imports Aldenor.Xml.SwXml

''' <summary>
''' VeltaLiaEstimateExpenseList defines a list of expense items.  The list is used to return filtered
'''   lists of expense items.
''' </summary>
''' <remarks></remarks>
Public Class VeltaLiaEstimateExpenseList
    Inherits Generic.List(Of VeltaLiaEstimateExpenseNode)
End Class
