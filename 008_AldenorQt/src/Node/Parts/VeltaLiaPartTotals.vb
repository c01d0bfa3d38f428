' Holds running sums of list price, net cost, estimate price and part count, and adds in another
' set of totals scaled by a quantity.
Namespace Node.Parts
    Public Class VeltaLiaPartTotals
        Public TotalListPrice As Double
        Public TotalNetCost As Double
        Public TotalEstimatePrice As Double
        Public TotalPartCount As Double

        ''' <summary>
        ''' Each field of totals is multiplied before adding, e.g. a list price of 12.5 with
        ''' intMultiplyBy 3 adds 37.5.
        ''' </summary>
        Public Sub Add(ByVal totals As VeltaLiaPartTotals, ByVal intMultiplyBy As Integer)
            TotalListPrice += totals.TotalListPrice * intMultiplyBy
            TotalNetCost += totals.TotalNetCost * intMultiplyBy
            TotalEstimatePrice += totals.TotalEstimatePrice * intMultiplyBy
            TotalPartCount += totals.TotalPartCount * intMultiplyBy
        End Sub
    End Class
End Namespace
