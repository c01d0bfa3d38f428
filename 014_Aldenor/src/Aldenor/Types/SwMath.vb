Imports System.Drawing

Namespace Aldenor.Types
  Public Class SwMath
    Public Shared Function DegreesToRadians(dblDegrees As Double) As Double
      Return dblDegrees / 180.0 * Math.PI
    End Function

    ''' <summary>
    ''' X uses Sin and Y uses Cos, so 0 degrees lies at (cx, cy + r) and 90 degrees at (cx + r, cy).
    ''' </summary>
    Public Shared Function PointOnACircle(dblCX As Double, dblCY As Double, dblRadius As Double, dblThetaDegrees As Double) As PointF
      '  A circle is denoted as 360 degrees so a degree is 2 PI Radians / 360 or PI / 180.
      '  The extreme positions on a circle are PI / 2, PI, 3 PI / 2, and 2 PI, which are 90, 180, 270, and 360 degrees.
      Dim dblRadians As Double = DegreesToRadians(dblThetaDegrees)
      Dim pt As New PointF()
      pt.X = dblCX + Math.Sin(dblRadians) * dblRadius
      pt.Y = dblCY + Math.Cos(dblRadians) * dblRadius
      Return pt
    End Function

    ''' <summary>
    ''' Math.Round rounds halves to even: 2.5 gives 2. Values outside the Integer range throw
    ''' OverflowException.
    ''' </summary>
    Public Shared Function RoundBanker(dblNumber As Double) As Integer
      Return CInt(Math.Round(dblNumber))
    End Function

    ''' <summary>
    ''' Halves go away from zero, so 2.5 gives 3, unlike RoundBanker.
    ''' </summary>
    Public Shared Function Round(dblNumber As Double) As Integer
      Return RoundToNearest(dblNumber, 1)
    End Function

    Public Shared Function RoundToNearest(dblNumber As Double, dblMultiple As Double) As Double
      ' The absolute value of the multiple.
      ' If number is < 0, return the negative value.
      Dim decNumber As Decimal = dblNumber
      Dim decMultiple As Decimal = System.Math.Abs(CDec(dblMultiple))
      Dim intSignOfNumber As Integer = System.Math.Sign(decNumber)
      ' Decimal Mod keeps the sign of decNumber. For -7.5 with multiple 5, the remainder is -2.5,
      ' the adjusted value is -5 and the result is -10. A zero multiple throws
      ' DivideByZeroException.
      Dim decBaseNumber As Decimal = decNumber Mod decMultiple ' baseNumber is how far we are from the multiple.
      Dim decAdjustedNumber As Decimal = decNumber - decBaseNumber
      If System.Math.Abs(decBaseNumber) >= decMultiple / 2 Then
        Return decAdjustedNumber + intSignOfNumber * decMultiple
      Else
        Return decAdjustedNumber
      End If
    End Function

    Public Shared Function RoundDown(dblValue As Double, intRoundDownToNearest As Integer) As Integer
      ' Floors toward negative infinity: -7 to the nearest 5 gives -10.
      Return System.Math.Floor(System.Math.Floor(dblValue / intRoundDownToNearest) * intRoundDownToNearest)
    End Function

    Public Shared Function DistanceBetweenPoints(ptA As Point, ptB As Point) As Double
      ' Sqrt((x1-x2)^2 + (y1-y2)^2)
      Return Math.Sqrt(
        (ptA.X - ptB.X) * (ptA.X - ptB.X) +
        (ptA.Y - ptB.Y) * (ptA.Y - ptB.Y))
    End Function
  End Class
End Namespace
