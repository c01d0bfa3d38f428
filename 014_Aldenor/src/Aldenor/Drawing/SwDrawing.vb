' Converts between a rotation plus separate X and Y flips and the single
' System.Drawing.RotateFlipType value that GDI+ rotate-and-flip calls take. GetRotateFlipType maps
' a rotation of 0, 90, 180 or 270 with two flips onto the enum, relying on the fact that flipping
' on both axes equals a 180-degree turn. ParseFlipAndRotation goes the other way and only ever
' reports a rotation of 0 or 90, expressing the rest as flips. A round trip therefore yields an
' equivalent transform, not necessarily the same inputs.
Namespace Aldenor.Drawing
  Public Class SwDrawing
    Public Shared Function GetRotateFlipType(ByVal intRotation As Integer, ByVal boolFlipX As Boolean, ByVal boolFlipY As Boolean) As System.Drawing.RotateFlipType
      ' A rotation other than 0, 90, 180 or 270 matches no case, so the function ends without a
      ' Return and yields the enum's default value, RotateNoneFlipNone.
      Select Case intRotation
        Case 0
          If boolFlipX Then
            If boolFlipY Then
              Return System.Drawing.RotateFlipType.Rotate180FlipNone
            Else
              Return System.Drawing.RotateFlipType.RotateNoneFlipX
            End If
          Else
            If boolFlipY Then
              ' A vertical flip alone is the same as a 180-degree turn followed by a horizontal
              ' flip, so it is reported as Rotate180FlipX.
              Return System.Drawing.RotateFlipType.Rotate180FlipX
            Else
              Return System.Drawing.RotateFlipType.RotateNoneFlipNone
            End If
          End If
        Case 90
          If boolFlipX Then
            If boolFlipY Then
              Return System.Drawing.RotateFlipType.Rotate270FlipNone
            Else
              Return System.Drawing.RotateFlipType.Rotate90FlipX
            End If
          Else
            If boolFlipY Then
              Return System.Drawing.RotateFlipType.Rotate270FlipX
            Else
              Return System.Drawing.RotateFlipType.Rotate90FlipNone
            End If
          End If
        Case 180
          If boolFlipX Then
            If boolFlipY Then
              ' Both flips add another 180 degrees, and 180 + 180 = 360 cancels the turn entirely.
              Return System.Drawing.RotateFlipType.RotateNoneFlipNone
            Else
              Return System.Drawing.RotateFlipType.Rotate180FlipX
            End If
          Else
            If boolFlipY Then
              Return System.Drawing.RotateFlipType.RotateNoneFlipX
            Else
              Return System.Drawing.RotateFlipType.Rotate180FlipNone
            End If
          End If
        Case 270
          If boolFlipX Then
            If boolFlipY Then
              ' 270 degrees plus the 180 from the double flip is 450, which is 90.
              Return System.Drawing.RotateFlipType.Rotate90FlipNone
            Else
              Return System.Drawing.RotateFlipType.Rotate270FlipX
            End If
          Else
            If boolFlipY Then
              Return System.Drawing.RotateFlipType.Rotate90FlipX
            Else
              Return System.Drawing.RotateFlipType.Rotate270FlipNone
            End If
          End If
      End Select
    End Function
    Public Shared Sub ParseFlipAndRotation(ByVal intRotationFlipType As System.Drawing.RotateFlipType, ByRef intRotation As Integer, ByRef boolFlipX As Boolean, ByRef boolFlipY As Boolean)
      ' All outputs are reset first, so RotateNoneFlipNone, which has no case below, yields
      ' rotation 0 with no flips.
      boolFlipX = False
      boolFlipY = False
      intRotation = 0
      Select Case intRotationFlipType
        Case System.Drawing.RotateFlipType.RotateNoneFlipX : boolFlipX = True
        Case System.Drawing.RotateFlipType.Rotate180FlipNone : boolFlipX = True : boolFlipY = True
        Case System.Drawing.RotateFlipType.Rotate180FlipX : boolFlipY = True
        Case System.Drawing.RotateFlipType.Rotate90FlipNone : intRotation = 90
        Case System.Drawing.RotateFlipType.Rotate90FlipX : intRotation = 90 : boolFlipX = True
        ' The 270-degree members are reported as 90 plus the 180 carried by a double flip. For
        ' example, Rotate270FlipNone parses to (90, True, True), which GetRotateFlipType maps back
        ' to Rotate270FlipNone.
        Case System.Drawing.RotateFlipType.Rotate270FlipNone : intRotation = 90 : boolFlipX = True : boolFlipY = True
        Case System.Drawing.RotateFlipType.Rotate270FlipX : intRotation = 90 : boolFlipY = True
      End Select
    End Sub

  End Class
End Namespace
