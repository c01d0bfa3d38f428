' Parses text and casts objects to Long, returning a caller-chosen default instead of throwing,
' and compares and formats Long values. Parse converts with the current culture unless asked to
' hand off to ParseEnUs, which applies fixed US number rules. In both, an exception is turned into
' the default, and Parse also reports the exception's message through strWarning.
Namespace Aldenor.Types
  Public Class SwLong
    Public Shared Function Compare(intA As Long, intB As Long) As Integer
      If intA = intB Then Return 0
      If intA < intB Then Return -1
      Return 1
    End Function

    Public Shared Function Parse(strValue As String, Optional lngDefault As Long = 0,
      Optional ByRef strWarning As String = "",
      Optional boolParseUsingEnUs As Boolean = False) As Long
      ' A SQL string that is empty will come across as msEmpty.

      strWarning = String.Empty
      Try
        If boolParseUsingEnUs Then Return ParseEnUs(strValue, lngDefault, strWarning)
        ' CLng follows the current culture and rounds fractions to even, so "2.5" gives 2 and
        ' "3.5" gives 4; a value beyond Long's range throws and is caught below.
        If IsNumeric(strValue) Then Return CLng(strValue)
        ' Every comma is removed before one more try, after which the default is returned. A
        ' Nothing input throws here and ends up as the default.
        strValue = strValue.Replace(",", "")
        If IsNumeric(strValue) Then Return CLng(strValue)
        Return lngDefault
      Catch ex As Exception
        strWarning = ex.Message
        Return lngDefault
      End Try
    End Function

    Public Shared Function ParseEnUs(strValue As String, Optional lngDefault As Long = 0,
     Optional strWarning As String = "") As Long
      ' A SQL string that is empty will come across as msEmpty.

      strWarning = String.Empty
      Try
        If strValue = String.Empty Then Return lngDefault
        ' Group separators are stripped before the parenthesis check, so "(1,234)" becomes
        ' "(1234)" and then "-1234".
        strValue = strValue.Replace(SwGlobalization.USCulture.NumberFormat.NumberGroupSeparator, "")
        If (strValue.StartsWith("(") AndAlso strValue.EndsWith(")")) Then strValue = "-" & strValue.Substring(1, strValue.Length - 2)

        If (SwString.StrIsNumericEnUs(strValue) = False) Then Return lngDefault

        Dim lngValue As Long = 0
        ' AllowDecimalPoint is left out, so text such as "12.5" makes TryParse fail and returns
        ' the default rather than a rounded value.
        Dim numStyles As Global.System.Globalization.NumberStyles = Global.System.Globalization.NumberStyles.AllowLeadingWhite Or
          Global.System.Globalization.NumberStyles.AllowTrailingWhite Or
          Global.System.Globalization.NumberStyles.AllowLeadingSign Or
          Global.System.Globalization.NumberStyles.AllowThousands
        ' Decimal Separator is not allowed.
        ' Currency symbols is not allowed.

        If Long.TryParse(strValue, numStyles, SwGlobalization.USCulture, lngValue) Then Return lngValue
        Return lngDefault
      Catch ex As Exception
        strWarning = ex.Message
        Return lngDefault
      End Try
    End Function

    Public Shared Function SafeCast(value As Object, Optional lngDefault As Long = 0) As Long
      ' nDefault If casting fails lngValue will be nDefault.
      Try
        If value Is Nothing Then Return lngDefault
        If IsDBNull(value) Then Return lngDefault
        ' CLng rounds fractional numbers to even, so 2.5 gives 2, and an out-of-range value throws
        ' and returns the default.
        Return CLng(value)
      Catch ex As Exception
        Return lngDefault
      End Try
    End Function

    Public Shared Function FormatInvariantString(lngValue As Long) As String
      Return lngValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
  End Class
End Namespace
