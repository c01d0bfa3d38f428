''' <summary>
''' Holds a plain X/Y coordinate pair of doubles.
''' </summary>
Public Class SwFlexVisioPoint
  Public Property XPos As Double
  Public Property YPos As Double

  Public Sub New(dblXPos As Double, dblYPos As Double)
    XPos = dblXPos
    YPos = dblYPos
  End Sub
End Class
