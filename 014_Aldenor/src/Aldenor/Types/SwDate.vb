Imports System.Globalization

Namespace Aldenor.Types

    ''' <summary>
    ''' Date helpers. EmptyDate (1/1/9999) marks "no date"; IsEmptyDate also takes Date.MinValue,
    ''' the value of an unset Date.
    ''' </summary>
    Public Class SwDate

        Public Const DateTimeFormat As String = "MM/dd/yyyy hh:mm:ss tt"

        Private Shared ReadOnly mdtEmptyDate As Date = New Date(9999, 1, 1)

        Public Shared Function EmptyDate() As Date
            Return mdtEmptyDate
        End Function

        Public Shared Function IsEmptyDate(ByVal dt As Date) As Boolean
            Return dt = mdtEmptyDate OrElse dt = Date.MinValue
        End Function

        Public Shared Function IsNotEmptyDate(ByVal dt As Date) As Boolean
            Return Not IsEmptyDate(dt)
        End Function

#Region " Parse / cast "

        ''' <summary>
        ''' Parses with the current culture, or month-first US rules when boolParseUsingEnUs. Text
        ''' with only a time ("11:59pm") gives that time today. An ls listing's "MMM d HH:mm" is the
        ''' latest such date not past tomorrow. Empty or unparsable text gives EmptyDate.
        ''' </summary>
        Public Shared Function Parse(ByVal strValue As String, Optional ByVal boolParseUsingEnUs As Boolean = False) As Date
            If strValue Is Nothing OrElse strValue.Trim = String.Empty Then Return EmptyDate()
            Dim culture As CultureInfo = If(boolParseUsingEnUs, SwGlobalization.USCulture, CultureInfo.CurrentCulture)
            Dim styles As DateTimeStyles = DateTimeStyles.AllowWhiteSpaces
            Dim dt As Date
            ' The dates of an ls-style listing (FTP LIST): "Dec 15 02:09" within the last year, else "Nov 03  2025".
            If Date.TryParseExact(strValue.Trim, "MMM d HH:mm", CultureInfo.InvariantCulture, styles, dt) Then Return If(dt > Date.Now.AddDays(1), dt.AddYears(-1), dt)
            If Date.TryParseExact(strValue.Trim, "MMM d yyyy", CultureInfo.InvariantCulture, styles, dt) Then Return dt
            If Date.TryParse(strValue.Trim, culture, styles, dt) Then Return dt
            If Date.TryParse(strValue.Trim, CultureInfo.InvariantCulture, styles, dt) Then Return dt
            Return EmptyDate()
        End Function

        Public Shared Function SafeCast(ByVal value As Object, ByVal dtDefault As Date) As Date
            Try
                If value Is Nothing OrElse IsDBNull(value) Then Return dtDefault
                If TypeOf value Is Date Then Return CType(value, Date)
                If TypeOf value Is String Then
                    Dim dt As Date = Parse(CStr(value))
                    If dt = EmptyDate() Then Return dtDefault
                    Return dt
                End If
                Return CType(value, Date)
            Catch ex As Exception
                Return dtDefault
            End Try
        End Function

        ''' <summary>
        ''' SafeCast with EmptyDate as the fallback, so DBNull gives EmptyDate.
        ''' </summary>
        Public Shared Function [CDate](ByVal value As Object) As Date
            Return SafeCast(value, EmptyDate())
        End Function

#End Region

#Region " Format "

        ''' <summary>
        ''' Formats with VB6 Format codes, which also covers most .NET custom codes: m/mm is the
        ''' minute after an hour or before seconds and the month elsewhere; n/nn is the minute;
        ''' h/hh is 24-hour unless AM/PM, A/P or tt is present; AM/PM gives "AM"/"PM", A/P "A"/"P".
        ''' So "mm/dd/yyyy" gives 03/07/2020 and "hh:mm" 15:30.
        ''' </summary>
        Public Shared Function Format(ByVal dt As Date, ByVal strFormat As String) As String
            If String.IsNullOrEmpty(strFormat) Then Return dt.ToString()
            Return dt.ToString(ToNetFormat(strFormat), CultureInfo.CurrentCulture)
        End Function

        Private Shared Function ToNetFormat(ByVal strFormat As String) As String
            Dim strUpper As String = strFormat.ToUpper
            Dim bool12Hour As Boolean = strUpper.Contains("AM/PM") OrElse strUpper.Contains("A/P") OrElse strFormat.Contains("tt")
            Dim sb As New System.Text.StringBuilder
            Dim boolAfterHour As Boolean = False
            Dim i As Integer = 0
            While i < strFormat.Length
                Dim c As Char = strFormat(i)
                If strUpper.Substring(i).StartsWith("AM/PM") Then
                    sb.Append("tt") : i += 5 : Continue While
                ElseIf strUpper.Substring(i).StartsWith("A/P") Then
                    sb.Append("t") : i += 3 : Continue While
                ElseIf c = """"c OrElse c = "'"c Then
                    Dim intEnd As Integer = strFormat.IndexOf(c, i + 1)
                    If intEnd < 0 Then intEnd = strFormat.Length - 1
                    sb.Append(strFormat, i, intEnd - i + 1) : i = intEnd + 1 : Continue While
                ElseIf c = "\"c Then
                    sb.Append(strFormat, i, Math.Min(2, strFormat.Length - i)) : i += 2 : Continue While
                End If
                Dim intRun As Integer = 1
                While i + intRun < strFormat.Length AndAlso Char.ToLower(strFormat(i + intRun)) = Char.ToLower(c) AndAlso Char.IsLetter(c)
                    intRun += 1
                End While
                Select Case Char.ToLower(c)
                    Case "h"c
                        sb.Append(If(bool12Hour, "h"c, "H"c), Math.Min(intRun, 2))
                        boolAfterHour = True
                    Case "n"c
                        sb.Append("m"c, Math.Min(intRun, 2))
                    Case "m"c
                        If intRun <= 2 AndAlso (boolAfterHour OrElse NextLetterIs(strFormat, i + intRun, "s"c)) Then
                            sb.Append("m"c, intRun)
                        Else
                            sb.Append("M"c, Math.Min(intRun, 4))
                        End If
                        boolAfterHour = False
                    Case "s"c
                        sb.Append("s"c, Math.Min(intRun, 2))
                    Case "d"c, "y"c
                        sb.Append(Char.ToLower(c), intRun)
                        boolAfterHour = False
                    Case Else
                        sb.Append(strFormat, i, intRun)
                End Select
                i += intRun
            End While
            If sb.Length = 1 Then sb.Insert(0, "%")
            Return sb.ToString
        End Function

        Private Shared Function NextLetterIs(ByVal str As String, ByVal intStart As Integer, ByVal c As Char) As Boolean
            For i As Integer = intStart To str.Length - 1
                If Char.IsLetter(str(i)) Then Return Char.ToLower(str(i)) = c
            Next
            Return False
        End Function

        Public Shared Function FormatShortDate(ByVal dt As Date, Optional ByVal boolShowEmptyDateAsBlank As Boolean = False) As String
            If boolShowEmptyDateAsBlank AndAlso IsEmptyDate(dt) Then Return String.Empty
            Return dt.ToShortDateString
        End Function

        ''' <summary>
        ''' A quoted SQL Server date literal, e.g. '2020-03-07T15:30:00'.
        ''' </summary>
        Public Shared Function FormatMsSql(ByVal dt As Date) As String
            Return "'" & dt.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture) & "'"
        End Function

        ''' <summary>
        ''' A .NET format string from the current culture: short date, plus short or long time
        ''' (boolIncludeSeconds) unless boolIncludeTime is False.
        ''' </summary>
        Public Shared Function DateTimeFormatLocalized(ByVal boolIncludeSeconds As Boolean, Optional ByVal boolIncludeTime As Boolean = True) As String
            Dim dtfi As DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat
            If Not boolIncludeTime Then Return dtfi.ShortDatePattern
            Return dtfi.ShortDatePattern & " " & If(boolIncludeSeconds, dtfi.LongTimePattern, dtfi.ShortTimePattern)
        End Function

#End Region

#Region " Compare "

        Public Shared Function RoundDownToNearestSecond(ByVal dt As Date) As Date
            Return New Date(dt.Ticks - dt.Ticks Mod TimeSpan.TicksPerSecond, dt.Kind)
        End Function

        Private Shared Function RoundToNearestSecond(ByVal dt As Date) As Date
            If dt.Ticks > Date.MaxValue.Ticks - TimeSpan.TicksPerSecond Then Return RoundDownToNearestSecond(dt)
            Return RoundDownToNearestSecond(dt.AddTicks(TimeSpan.TicksPerSecond \ 2))
        End Function

        Public Shared Function CompareRoundedToNearestSecond(ByVal dtA As Date, ByVal dtB As Date) As Integer
            Return Date.Compare(RoundToNearestSecond(dtA), RoundToNearestSecond(dtB))
        End Function

        ''' <summary>
        ''' True when the two dates are less than one second apart.
        ''' </summary>
        Public Shared Function IsEffectivelyEqual(ByVal dtA As Date, ByVal dtB As Date) As Boolean
            Return Math.Abs((dtA - dtB).Ticks) < TimeSpan.TicksPerSecond
        End Function

        Public Shared Function IsAfter(ByVal dtA As Date, ByVal dtB As Date) As Boolean
            Return dtA > dtB
        End Function

        Public Shared Function IsBefore(ByVal dtA As Date, ByVal dtB As Date) As Boolean
            Return dtA < dtB
        End Function

        Public Shared Function Max(ByVal dtA As Date, ByVal dtB As Date) As Date
            If dtA > dtB Then Return dtA
            Return dtB
        End Function

        Public Shared Function Min(ByVal dtA As Date, ByVal dtB As Date) As Date
            If dtA < dtB Then Return dtA
            Return dtB
        End Function

#End Region

    End Class

End Namespace
