Imports Aldenor.Enumeration
Imports Aldenor.Node.Graph

''' <summary>
''' VeltaLiaEstimateExpenseManager defines manager to manage expense items.
''' </summary>
''' <remarks></remarks>
Public Class VeltaLiaEstimateExpenseManager
End Class
