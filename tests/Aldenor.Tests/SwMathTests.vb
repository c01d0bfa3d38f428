' Checks rounding: RoundToNearest and Round push halves away from zero, RoundToNearest with a
' negative step of -5 still lands on a multiple of 5, and RoundBanker rounds halves to the even
' neighbour.
Imports Aldenor.Types
Imports Xunit

Public Class SwMathTests
  <Fact>
  Public Sub RoundToNearestRoundsHalvesAwayFromZero()
    Assert.Equal(10.0, SwMath.RoundToNearest(7.5, 5))
    Assert.Equal(-10.0, SwMath.RoundToNearest(-7.5, 5))
    Assert.Equal(5.0, SwMath.RoundToNearest(7.4, -5))
    Assert.Equal(3, SwMath.Round(2.5))
    Assert.Equal(2, SwMath.RoundBanker(2.5))
  End Sub
End Class
