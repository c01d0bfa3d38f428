' Accumulates material prices, part counts and labor factor totals, folding one set of totals into
' another scaled by a quantity.
Namespace Node.Parts
Public Class VeltaLiaSystemTotals
    Public MaterialListPrice As Double
    Public MaterialNetCost As Double
    Public MaterialSellPrice As Double
    Public TotalPartCount As Double
    Public LaborFactorTotals As VeltaLiaLaborCodeFactorList

    Public Sub New()
        ' Add uses this list on both the target and the source totals.
        Me.LaborFactorTotals = New VeltaLiaLaborCodeFactorList
    End Sub

    ''' <summary>
    ''' Each source field is multiplied by intMultiplyBy and added, so a MaterialListPrice of 2.5
    ''' with a multiplier of 4 adds 10.
    ''' </summary>
    Public Sub Add(ByVal totals As VeltaLiaSystemTotals, ByVal intMultiplyBy As Integer)
        Me.MaterialListPrice += totals.MaterialListPrice * intMultiplyBy
        Me.MaterialNetCost += totals.MaterialNetCost * intMultiplyBy
        Me.MaterialSellPrice += totals.MaterialSellPrice * intMultiplyBy
        Me.TotalPartCount += totals.TotalPartCount * intMultiplyBy

        Me.LaborFactorTotals.AddLaborFactorValues(totals.LaborFactorTotals, intMultiplyBy)
    End Sub

End Class
End Namespace
