' Numeric helpers for Double that fall back to a default value instead of throwing. They cover
' text parsing, object casting, formatting with an optional blank for zero, ordering, division
' guarded against zero, a fixed tolerance test, finiteness and integer-range checks, a population
' standard deviation and reading eight bytes as a double. SafeCast sends string values through
' Parse, so both share the same trimming, culture and default rules. The only shared state is the
' CloseEnough constant used by AreNotEqualOrCloseEnough.
Imports System.Globalization

Namespace Aldenor.Types

    Public Class SwDouble

        ''' <summary>
        ''' Tolerance of AreNotEqualOrCloseEnough.
        ''' </summary>
        Private Const CloseEnough As Double = 0.001

        ''' <summary>
        ''' The caller computes both values before the choice is made, so unlike the If operator
        ''' neither argument is skipped.
        ''' </summary>
        Public Shared Function IIf(ByVal bool As Boolean, ByVal dblTrue As Double, ByVal dblFalse As Double) As Double
            If bool Then Return dblTrue
            Return dblFalse
        End Function

        ''' <summary>
        ''' Parses with the current culture, group separators allowed; with boolParseUsingEnUs the US
        ''' culture is used whatever the current one, and "(12.5)" gives -12.5. Empty or unparsable
        ''' text gives dblDefault.
        ''' </summary>
        Public Shared Function Parse(ByVal strValue As String, Optional ByVal dblDefault As Double = 0, Optional ByVal boolParseUsingEnUs As Boolean = False) As Double
            If strValue Is Nothing Then Return dblDefault
            strValue = strValue.Trim
            If strValue = String.Empty Then Return dblDefault
            Dim culture As CultureInfo = CultureInfo.CurrentCulture
            If boolParseUsingEnUs Then
                culture = SwGlobalization.USCulture
                ' Only the outer pair becomes a minus sign, and group separators still parse
                ' afterwards: "(1,234.5)" becomes "-1,234.5" and then -1234.5.
                If strValue.StartsWith("(") AndAlso strValue.EndsWith(")") Then strValue = "-" & strValue.Substring(1, strValue.Length - 2)
            End If
            Dim dblValue As Double
            ' Float allows surrounding white space, a leading sign, a decimal point and an
            ' exponent; AllowThousands adds the culture's group separator, so under a culture with
            ' "." for groups and "," for decimals "1.234,5" gives 1234.5.
            If Double.TryParse(strValue, NumberStyles.Float Or NumberStyles.AllowThousands, culture, dblValue) Then Return dblValue
            Return dblDefault
        End Function

        Public Shared Function SafeCast(ByVal value As Object, Optional ByVal dblDefault As Double = 0) As Double
            Try
                If value Is Nothing OrElse IsDBNull(value) Then Return dblDefault
                ' Strings go through Parse with the current culture, so the parenthesised negative
                ' form is not read here.
                If TypeOf value Is String Then Return Parse(CStr(value), dblDefault)
                ' Other types convert by VB rules, so True gives -1; a value with no conversion
                ' throws, and the catch returns dblDefault.
                Return CDbl(value)
            Catch ex As Exception
                Return dblDefault
            End Try
        End Function

        Public Shared Function Format(ByVal dblValue As Double, ByVal strFormat As String, Optional ByVal boolShowZeroAsBlank As Boolean = False) As String
            If dblValue = 0 AndAlso boolShowZeroAsBlank Then Return String.Empty
            ' VB string equality treats Nothing as "", so a missing format falls back to the
            ' general ToString form.
            If strFormat = "" Then Return dblValue.ToString
            Return dblValue.ToString(strFormat)
        End Function

        ''' <summary>
        ''' Fixed decimals without group separators: 1234.5 with 2 gives "1234.50".
        ''' </summary>
        Public Shared Function FormatSimple(ByVal dblValue As Double, ByVal intDecimals As Integer, Optional ByVal boolShowZeroAsBlank As Boolean = False) As String
            If dblValue = 0 AndAlso boolShowZeroAsBlank Then Return String.Empty
            ' A negative decimal count is raised to 0, giving "F0"; the current culture supplies
            ' the decimal separator.
            Return dblValue.ToString("F" & Math.Max(0, intDecimals).ToString)
        End Function

        ''' <summary>
        ''' Orders ascending: -1 when dblA is smaller.
        ''' </summary>
        Public Shared Function Compare(ByVal dblA As Double, ByVal dblB As Double) As Integer
            ' NaN fails both comparisons, so any call involving NaN returns 1.
            If dblA = dblB Then Return 0
            If dblA < dblB Then Return -1
            Return 1
        End Function

        ''' <summary>
        ''' dblA / dblB, or dblDefault when dblB is 0.
        ''' </summary>
        Public Shared Function Divide(ByVal dblA As Double, ByVal dblB As Double, Optional ByVal dblDefault As Double = 0) As Double
            If dblB = 0 Then Return dblDefault
            Return dblA / dblB
        End Function

        Public Shared Function AreNotEqualOrCloseEnough(ByVal dblA As Double, ByVal dblB As Double) As Boolean
            ' True only when the gap exceeds 0.001: 1.0 and 1.0005 give False, 1.0 and 1.002 give
            ' True.
            Return Math.Abs(dblA - dblB) > CloseEnough
        End Function

        Public Shared Function IsNumber(ByVal dblValue As Double) As Boolean
            Return Not (Double.IsNaN(dblValue) OrElse Double.IsInfinity(dblValue))
        End Function

        Public Shared Function CanCastToIntegerWithoutLoss(ByVal dblValue As Double) As Boolean
            ' 3.0 passes, 3.5 fails the truncation test and 2147483648.0 fails the range test; NaN
            ' never equals its own truncation, so it fails too.
            Return dblValue = Math.Truncate(dblValue) AndAlso dblValue >= Integer.MinValue AndAlso dblValue <= Integer.MaxValue
        End Function

        ''' <summary>
        ''' Population standard deviation of the values about dblAverage; 0 for no values.
        ''' </summary>
        Public Shared Function StandardDeviation(ByVal values As IEnumerable(Of Double), ByVal dblAverage As Double) As Double
            If values Is Nothing OrElse Not values.Any Then Return 0
            ' Any, Sum and Count each enumerate the sequence, so it must yield the same values
            ' every time. For values 2 and 4 about an average of 3, the squared gaps are 1 and 1,
            ' the sum 2 divided by 2 is 1, and the root is 1.
            Return Math.Sqrt(values.Sum(Function(d) (d - dblAverage) ^ 2) / values.Count)
        End Function

        ''' <summary>
        ''' Reads a little-endian IEEE 754 double from bytes(intByteOffset) to bytes(intByteOffset + 7).
        ''' </summary>
        Public Shared Function FromBinary(ByVal bytes() As Byte, Optional ByVal intByteOffset As Integer = 0) As Double
            Dim b(7) As Byte
            ' Copying into a local buffer leaves the caller's array untouched while the bytes are
            ' reordered; Array.Copy throws when fewer than eight bytes follow intByteOffset.
            Array.Copy(bytes, intByteOffset, b, 0, 8)
            ' BitConverter reads in the machine's byte order, so on a big-endian machine the
            ' little-endian bytes are flipped first.
            If Not BitConverter.IsLittleEndian Then Array.Reverse(b)
            Return BitConverter.ToDouble(b, 0)
        End Function

    End Class

End Namespace
