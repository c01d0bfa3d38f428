' Converts System.Drawing colors to and from strings. ToXmlString and Parse form a pair. An empty
' color becomes "Empty", a known color becomes its name, and anything else becomes "RGB:" plus the
' hex digits from ToRgbHexString, which Parse reads back through FromHexPairTriplet. The display
' and Excel formats use decimal channels instead.
Option Explicit On
Option Strict On

Imports Aldenor.Types.SwString

Public Class SwColor
   ''' <summary>
   ''' Alpha is dropped, so a semi-transparent color comes back opaque after a round trip through
   ''' FromHexPairTriplet.
   ''' </summary>
   Public Shared Function ToRgbHexString(ByVal color As Drawing.Color) As String
      Return StrHex(color.R, 2) + StrHex(color.G, 2) + StrHex(color.B, 2)
   End Function

   Public Shared Function FromHexPairTriplet( _
              ByVal strHexTriplet As String) _
              As Color
      ' Mid is 1-based, so for "FF8000" the pairs are "FF", "80" and "00". Each pair goes to
      ' StrFromHex with 0 as its second argument.
      Dim intR As Int32 = StrFromHex(Mid(strHexTriplet, 1, 2), 0)
      Dim intG As Int32 = StrFromHex(Mid(strHexTriplet, 3, 2), 0)
      Dim intB As Int32 = StrFromHex(Mid(strHexTriplet, 5, 2), 0)

      Return Drawing.Color.FromArgb(intR, intG, intB)
   End Function

   Public Shared Function IsAllZero(ByVal c As Drawing.Color) As Boolean
      Return c.A = 0 AndAlso _
                      c.R = 0 AndAlso _
                      c.G = 0 AndAlso _
                      c.B = 0
   End Function

   Public Shared Function IIf( _
                     ByVal boolCondition As Boolean, _
                     ByVal colorTrue As Drawing.Color, _
                     ByVal colorFalse As Drawing.Color) _
                     As Drawing.Color
      If boolCondition Then
         Return colorTrue
      Else
         Return colorFalse
      End If
   End Function

   Public Shared Function ToXmlString(ByVal c As Drawing.Color) As String
      If c.IsEmpty Then Return "Empty"
      If c.IsKnownColor Then Return c.Name
      Return "RGB:" + SwColor.ToRgbHexString(c)
   End Function

   Public Shared Function Parse(ByVal strColor As String) As Drawing.Color
      Return SwColor.Parse(strColor, Drawing.Color.Empty)
   End Function

   ''' <summary>
   ''' Input is trimmed first. A blank string gives colorDefault, "empty" in any letter case gives
   ''' Color.Empty, and the "RGB:" prefix is matched case-sensitively.
   ''' </summary>
   Public Shared Function Parse( _
                     ByVal strColor As String, _
                     ByVal colorDefault As Drawing.Color) _
                     As Drawing.Color
      strColor = strColor.Trim

      If strColor = String.Empty Then Return colorDefault
      If strColor.ToLower = "empty" Then Return Drawing.Color.Empty
      If strColor.StartsWith("RGB:") Then
         Return FromHexPairTriplet(Mid(strColor, 5))
      End If

      '  Try to find color name.
      Dim c As Drawing.Color = Color.FromName(strColor)

      ' Color.FromName gives a color with all four components 0 for an unrecognised name. That
      ' result is treated as no match, and colorDefault is returned instead.
      If IsAllZero(c) = False Then Return c

      Return colorDefault
   End Function

   Public Shared Function FormatForDisplay(ByVal c As Drawing.Color) As String
      If c.IsEmpty Then Return "(None)"

      If c.IsKnownColor Then Return c.Name

      ' Unnamed colors show decimal channels, e.g. "RGB = (255, 128, 0)".
      Return "RGB = " + _
                  "(" + _
                        CStr(c.R) + ", " + _
                        CStr(c.G) + ", " + _
                        CStr(c.B) + _
                   ")"
   End Function

   '  Use this method to format a color string that is to be exported
   '  to Excel.
   Public Shared Function FormatForExcel(ByVal c As Drawing.Color) As String
      ' An empty color exports as an empty string rather than "(None)".
      If c.IsEmpty Then Return String.Empty

      If c.IsKnownColor Then Return c.Name

      Return "RGB: " + _
                        CStr(c.R) + ", " + _
                        CStr(c.G) + ", " + _
                        CStr(c.B)
   End Function
End Class
