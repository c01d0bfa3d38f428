' Lazily caches the process culture and en-US with their regions. Keeps a case-insensitive list
' mapping country names to culture names, filled from a spreadsheet file plus built-in defaults.
' Builds .NET and spreadsheet format strings from culture settings. Reading CurrentCulture fills
' both caches on first use, and most formatting helpers read it or Globalization.SwCulture, so
' setting CurrentCulture early changes all later output. Column formats are positive;negative;zero
' sections: NumberFormatString or NumberPercentString makes the digit mask, and the Get...Pattern
' functions place the sign, symbol and spaces as the culture's pattern index says.
Imports System
Imports System.Globalization
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Office

Namespace Aldenor.Types
Public Class SwGlobalization

    ''' <summary>
    ''' Keys compare without regard to case, so "france" and "France" are one entry; values are
    ''' culture names such as "fr-FR".
    ''' </summary>
    Private Shared mvarRegionList As Dictionary(Of String, String) = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Nothing until CurrentCulture is first read or set; after that it is not refreshed from the
    ''' thread culture.
    ''' </summary>
    Private Shared mvarCurrentCulture As System.Globalization.CultureInfo = Nothing
    Private Shared mvarCurrentRegion As System.Globalization.RegionInfo = Nothing
    Private Shared mvarUSCulture As System.Globalization.CultureInfo = Nothing
    Private Shared mvarUSRegion As System.Globalization.RegionInfo = Nothing

    Public Shared ReadOnly Property RegionList As Dictionary(Of String, String)
        Get
            Return mvarRegionList
        End Get
    End Property

    Public Shared ReadOnly Property USCulture As System.Globalization.CultureInfo
        Get
            ' The first read also fills the US region cache, so USRegion need not build it.
            If mvarUSCulture Is Nothing Then
                mvarUSCulture = CultureInfo.GetCultureInfo("en-US")
                mvarUSRegion = New RegionInfo(mvarUSCulture.Name)
            End If
            Return mvarUSCulture
        End Get
    End Property

    Public Shared Property CurrentCulture As System.Globalization.CultureInfo
        Get
            If mvarCurrentCulture Is Nothing Then
                mvarCurrentCulture = CultureInfo.CurrentCulture
                ' The invariant culture has an empty name, which RegionInfo rejects, so the region
                ' falls back to en-US in that case.
                mvarCurrentRegion = New RegionInfo(If(mvarCurrentCulture.Name = String.Empty, "en-US", mvarCurrentCulture.Name))
            End If
            ' ALWAYS Set US Culture
            If mvarUSCulture Is Nothing Then
                mvarUSCulture = CultureInfo.GetCultureInfo("en-US")
                mvarUSRegion = New RegionInfo(mvarUSCulture.Name)
            End If
            Return mvarCurrentCulture
        End Get
        Set(value As System.Globalization.CultureInfo)
            mvarCurrentCulture = value
            CultureInfo.CurrentCulture = mvarCurrentCulture
            CultureInfo.CurrentUICulture = mvarCurrentCulture
            ' The default thread cultures make threads created later start with this culture too,
            ' not only the calling thread.
            CultureInfo.DefaultThreadCurrentCulture = mvarCurrentCulture
            CultureInfo.DefaultThreadCurrentUICulture = mvarCurrentCulture

            ' RegionInfo needs a specific culture. A neutral one such as "fr" throws here, after
            ' the thread cultures above have already changed.
            mvarCurrentRegion = New RegionInfo(mvarCurrentCulture.Name)
            ' ALWAYS Set US Culture
            If mvarUSCulture Is Nothing Then
                mvarUSCulture = CultureInfo.GetCultureInfo("en-US")
                mvarUSRegion = New RegionInfo(mvarUSCulture.Name)
            End If
        End Set
    End Property

    Public Shared ReadOnly Property CurrentRegion As System.Globalization.RegionInfo
        Get
            ' Normally already filled by the CurrentCulture getter or setter; reading
            ' CurrentCulture here fills that cache as well.
            If mvarCurrentRegion Is Nothing Then mvarCurrentRegion = New RegionInfo(If(CurrentCulture.Name = String.Empty, "en-US", CurrentCulture.Name))
            Return mvarCurrentRegion
        End Get
    End Property

    Public Shared ReadOnly Property USRegion As System.Globalization.RegionInfo
        Get
            ' USCulture and CurrentCulture may fill this first; the result is en-US whichever ran.
            If (mvarUSRegion Is Nothing) Then mvarUSRegion = New RegionInfo("en-US")
            Return mvarUSRegion
        End Get
    End Property

    Public Shared ReadOnly Property IsCurrentCultureUS As Boolean
        Get
            ' The name match ignores case, and the read fills the culture cache on first use; the
            ' GB, CA and AU checks below work the same way.
            Return CurrentCulture.Name.Equals("en-US", StringComparison.OrdinalIgnoreCase)
        End Get
    End Property

    Public Shared ReadOnly Property IsCurrentCultureGB As Boolean
        Get
            Return CurrentCulture.Name.Equals("en-GB", StringComparison.OrdinalIgnoreCase)
        End Get
    End Property

    Public Shared ReadOnly Property IsCurrentCultureCA As Boolean
        Get
            Return CurrentCulture.Name.Equals("en-CA", StringComparison.OrdinalIgnoreCase)
        End Get
    End Property

    Public Shared ReadOnly Property IsCurrentCultureAU As Boolean
        Get
            Return CurrentCulture.Name.Equals("en-AU", StringComparison.OrdinalIgnoreCase)
        End Get
    End Property

    ''' <summary>
    ''' Builds a new RegionInfo on every call rather than returning the cached CurrentRegion. Any
    ''' failure, such as a culture with an empty name, falls back to the US region.
    ''' </summary>
    Public Shared Function GetCurrentRegionInfo() As RegionInfo
        Try
            Return New RegionInfo(CurrentCulture.Name)
        Catch ex As Exception

        End Try
        Return New RegionInfo("US")
    End Function

    Public Shared Sub LoadCountryListFromFile(strFile As String)
        ' The list is cleared first, so a missing, unreadable or malformed file leaves only the
        ' defaults added at the end.
        mvarRegionList.Clear()
        If SwFile.FileExists(strFile) Then
            Try
                Dim strError As String = String.Empty
                ' A non-empty strError skips every row. An exception partway through the loop
                ' keeps the rows added before it.
                Dim dtRegions As DataTable = SwFlexCel.Table.ToDataTable(strFile, strError)
                If strError = String.Empty Then
                    For Each objRegionRow As DataRow In dtRegions.Rows
                        Dim strRegion As String = SwDataRow.GetStringValue(objRegionRow, "Region", "", "")
                        Dim strCulture As String = SwDataRow.GetStringValue(objRegionRow, "Culture", "", "")
                        If strRegion <> String.Empty AndAlso strCulture <> String.Empty Then
                            ' Rows missing either column are skipped, and for a duplicate region
                            ' name only the first row counts.
                            If mvarRegionList.ContainsKey(strRegion) = False Then mvarRegionList.Add(strRegion, strCulture)
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try
        End If
        ' Defaults are added only where the file gave no entry, so a file row overrides them.
        ' Because keys ignore case, a row named "united states" also blocks the default "United
        ' States".
        If Not mvarRegionList.ContainsKey("Australia") Then
            mvarRegionList.Add("Australia", "en-AU")
        End If
        If Not mvarRegionList.ContainsKey("Canada") Then
            mvarRegionList.Add("Canada", "en-CA")
        End If
        If Not mvarRegionList.ContainsKey("Canada (French)") Then
            mvarRegionList.Add("Canada (French)", "fr-CA")
        End If
        If Not mvarRegionList.ContainsKey("France") Then
            mvarRegionList.Add("France", "fr-FR")
        End If
        If Not mvarRegionList.ContainsKey("Germany") Then
            mvarRegionList.Add("Germany", "de-DE")
        End If
        If Not mvarRegionList.ContainsKey("Netherlands") Then
            mvarRegionList.Add("Netherlands", "nl-NL")
        End If
        If Not mvarRegionList.ContainsKey("United Kingdom") Then
            mvarRegionList.Add("United Kingdom", "en-GB")
        End If
        If Not mvarRegionList.ContainsKey("United States") Then
            mvarRegionList.Add("United States", "en-US")
        End If
    End Sub

    Public Shared Function IsObjectRegionUS(strRegion As String) As Boolean
        ' Surrounding spaces and case are ignored, so " EN-us " counts as US; a Nothing argument
        ' throws.
        Return strRegion.Trim.Equals("en-US", StringComparison.OrdinalIgnoreCase)
    End Function

    Public Shared Function FindCultureByRegionCountryCode(strCountryCode As String, strLanguage As String) As CultureInfo
        ' Cultures are in the format of en-US en-CA -- I need the last 2 chars to match strCountryCode
        ' And for 3 letter country codes (Australia) it is en-AU
        ' And then last 3 chars format of -[A-Z][A-Z]
        Try
            ' The first choice is the culture whose language code equals the country code, e.g.
            ' "fr" gives "fr-FR". The name comparison is case-sensitive, so both halves are cased
            ' here.
            Dim objCulture As CultureInfo = System.Globalization.CultureInfo.GetCultures(CultureTypes.SpecificCultures).FirstOrDefault(Function(cultureInfo) cultureInfo.Name = $"{strCountryCode.Trim.ToLower}-{strCountryCode.ToUpper.Trim}")
            If objCulture IsNot Nothing Then Return objCulture
            ' Otherwise every specific culture whose name ends in "-XX" is a candidate; "CA"
            ' yields en-CA and fr-CA among others.
            Dim objCultures As List(Of CultureInfo) = System.Globalization.CultureInfo.GetCultures(CultureTypes.SpecificCultures).Where(Function(x) x.Name.EndsWith($"-{strCountryCode.ToUpper.Trim}")).ToList()
            ' In Visual Basic, Nothing compares equal to String.Empty, so a Nothing language takes
            ' the Else branch. With "CA" and "fr" this returns fr-CA; a language matching no
            ' candidate returns Nothing.
            If strLanguage <> String.Empty Then
                objCulture = objCultures.FirstOrDefault(Function(x) x.TwoLetterISOLanguageName.Equals(strLanguage, StringComparison.OrdinalIgnoreCase))
            Else
                ' With no candidates, Item(0) throws, and the catch then returns its own search
                ' result, which is Nothing for an unknown code.
                objCulture = objCultures.Item(0)
            End If
            Return objCulture
        Catch ex As Exception
            Try
                Return System.Globalization.CultureInfo.GetCultures(CultureTypes.SpecificCultures).FirstOrDefault(Function(x) x.Name.EndsWith($"-{strCountryCode.ToUpper.Trim}"))
            Catch
                ' Don't care 
            End Try
        End Try
        ' Reached only when the catch's own search also throws, for example when the country code
        ' is Nothing.
        Return System.Globalization.CultureInfo.GetCultureInfo("en-US")
    End Function

    Public Shared Function ConvertDoubleToStringUS(dblValue As Double) As String
        ' The US culture always gives "." as the decimal point, whatever the thread culture;
        ' 1234.5 gives "1234.5".
        Return dblValue.ToString(USCulture)
    End Function

    Public Shared Function ConvertIntegerToStringUS(intValue As Integer) As String
        Return intValue.ToString(USCulture)
    End Function

    Public Shared Function ConvertLongToStringUS(intValue As Integer) As String
        Return intValue.ToString(USCulture)
    End Function

    Public Shared Function ConvertDateToStringUS(dateValue As Date) As String
        ' A fixed year-first layout with a 24-hour clock and five fractional-second digits; the US
        ' culture supplies the ":" time separator.
        Return dateValue.ToString("yyyy-MM-dd HH:mm:ss.fffff", USCulture)
    End Function

    Public Shared Function GlobalizeDateFormat(strFormat As String) As String
        ' strFormat should be month / day / year format = m/d/y
        If IsCurrentCultureUS Then Return strFormat
        ' For any culture but US, strFormat is ignored and the short date and long time patterns
        ' are returned, joined by three spaces.
        Return $"{Globalization.SwCulture.DateTimeFormat.ShortDatePattern}   {Globalization.SwCulture.DateTimeFormat.LongTimePattern}"
    End Function

    Public Shared Function GetFlexCelCurrencyFormat(strFormat As String) As String
        ' Every "$" is replaced, so "$" may appear in the format only as the currency placeholder.
        Return strFormat.Replace("$", Globalization.SwCulture.CurrencySymbol)
    End Function

    Public Shared Function FormatNumber(dblValue As Double, Optional intDecimalPlaces As Integer = 2) As String
        ' The N format groups digits and rounds to the given places, e.g. 1234.5 gives "1,234.50"
        ' for en-US and "1.234,50" for de-DE.
        Return dblValue.ToString(NumberFormatString(intDecimalPlaces), CurrentCulture)
    End Function

    Public Shared Function NumberFormatString(Optional intDecimalPlaces As Integer = 2) As String
        Return $"N{intDecimalPlaces}"
    End Function

    Public Shared Function GetNumberNegativePattern(strFormat As String) As String
        ' NumberNegativePattern 0 means "(n)" and falls to Case Else. Patterns 1 to 4 put the sign
        ' before or after the number, with or without a space; pattern 1 turns "000.00" into
        ' "-000.00".
        Select Case Globalization.SwCulture.NumberFormat.NumberNegativePattern
            Case 1
                Return $"{Globalization.SwCulture.NumberFormat.NegativeSign}{strFormat}"
            Case 2
                Return $"{Globalization.SwCulture.NumberFormat.NegativeSign} {strFormat}"
            Case 3
                Return $"{strFormat}{Globalization.SwCulture.NumberFormat.NegativeSign}"
            Case 4
                Return $"{strFormat} {Globalization.SwCulture.NumberFormat.NegativeSign}"
            Case Else
                Return $"({strFormat})"
        End Select
    End Function

    Public Shared Function GetNumberFormatForColumn(intSignificantDigits As Integer, intDecimalPlaces As Integer) As String
        Dim strFormat As String = NumberFormatString(intSignificantDigits, intDecimalPlaces)
        ' The sections are positive, negative and zero. A custom negative section adds no sign of
        ' its own, hence the explicit pattern, and the escaped space shows zero as blank. With
        ' pattern 1 and mask "000.00" the result is "000.00;-000.00;\ ".
        Return $"{strFormat};{GetNumberNegativePattern(strFormat)};\ "
    End Function

    ''' <summary>
    ''' Builds a number of ones, e.g. "111.11" for 3 and 2, parses it and prints it back in the
    ''' invariant culture, whose "." is the format's decimal placeholder, then turns each 1 into 0,
    ''' giving "000.00". No group separator is produced.
    ''' </summary>
    Public Shared Function NumberFormatString(intSignificantDigits As Integer, intDecimalPlaces As Integer) As String
        Dim strFormat As String = $"{SwString.StrRepeat("1", intSignificantDigits)}"
        ' With no decimal places the mask has only integer ones, e.g. 3 and 0 give "111" and then
        ' "000".
        If intDecimalPlaces > 0 Then strFormat = $"{strFormat}{Globalization.SwCulture.NumberFormat.NumberDecimalSeparator}{SwString.StrRepeat("1", intDecimalPlaces)}"
        strFormat = SwDouble.Parse(strFormat, 0.0, False).ToString(CultureInfo.InvariantCulture).Replace("1", "0")
        Return strFormat
    End Function

    Public Shared Function SeparatedNumericFormatString(Optional intDecimalPlaces As Integer = 2) As String
        ' Unlike NumberFormatString, this mask groups thousands; 2 gives "#,##0.00".
        Return "#,##0." & SwString.StrRepeat("0", intDecimalPlaces)
    End Function

    Public Shared Function SeparatedNumericFlexCelFormatString(Optional intDecimalPlaces As Integer = 2) As String
        ' The spreadsheet format takes the invariant ',' and '.' placeholders, which the
        ' spreadsheet shows with the culture's own group and decimal characters.
        Return "#,##0." & SwString.StrRepeat("0", intDecimalPlaces)
    End Function

    Public Shared Function SeparatedNumericFormatStringHideZeros(Optional intDecimalPlaces As Integer = 2) As String
        Dim strFormat As String = SeparatedNumericFormatString(intDecimalPlaces)
        ' Negatives appear in parentheses without a sign and zero as a blank, e.g.
        ' "#,##0.00;(#,##0.00);\ ".
        If strFormat <> String.Empty Then Return strFormat & ";(" & strFormat & ");\ "
        Return "F" & intDecimalPlaces
    End Function

    Public Shared Function FormatPercent(dblValue As Double, strFormat As String) As String
        ' No culture is passed, so separators come from the thread culture. When the symbol is
        ' "%", .NET also multiplies by 100, so 0.125 with "0.0" under pattern 1 gives "12.5%".
        Return dblValue.ToString(GetPercentPositivePattern(strFormat, CurrentCulture.NumberFormat.PercentSymbol))
    End Function

    Public Shared Function GetPercentPositivePattern(strFormat As String, strPercentSymbol As String) As String
        ' PercentPositivePattern 0 is "n %" and falls to Case Else; patterns 1 to 3 drop the space
        ' or put the symbol first.
        Select Case CurrentCulture.NumberFormat.PercentPositivePattern
            Case 1
                Return $"{strFormat}{strPercentSymbol}"
            Case 2
                Return $"{strPercentSymbol}{strFormat}"
            Case 3
                Return $"{strPercentSymbol} {strFormat}"
            Case Else
                Return $"{strFormat} {strPercentSymbol}"
        End Select
    End Function

    Public Shared Function GetPercentNegativePattern(strFormat As String, strPercentSymbol As String) As String
        ' Case Else covers pattern 0, "-n %". Each case writes the sign itself, because a custom
        ' negative section adds none.
        Select Case CurrentCulture.NumberFormat.PercentNegativePattern
            Case 1
                Return $"{CurrentCulture.NumberFormat.NegativeSign}{strFormat}{strPercentSymbol}"
            Case 2
                Return $"{CurrentCulture.NumberFormat.NegativeSign}{strPercentSymbol}{strFormat}"
            Case 3
                Return $"{strPercentSymbol}{CurrentCulture.NumberFormat.NegativeSign}{strFormat}"
            Case 4
                Return $"{strPercentSymbol}{strFormat}{CurrentCulture.NumberFormat.NegativeSign}"
            Case 5
                Return $"{strFormat}{CurrentCulture.NumberFormat.NegativeSign}{strPercentSymbol}"
            Case 6
                Return $"{strFormat}{strPercentSymbol}{CurrentCulture.NumberFormat.NegativeSign}"
            Case 7
                Return $"{CurrentCulture.NumberFormat.NegativeSign}{strPercentSymbol} {strFormat}"
            Case 8
                Return $"{strFormat} {strPercentSymbol}{CurrentCulture.NumberFormat.NegativeSign}"
            Case 9
                Return $"{strPercentSymbol} {strFormat}{CurrentCulture.NumberFormat.NegativeSign}"
            Case 10
                Return $"{strPercentSymbol} {CurrentCulture.NumberFormat.NegativeSign}{strFormat}"
            Case 11
                Return $"{strFormat} {CurrentCulture.NumberFormat.NegativeSign}{strPercentSymbol}"
            Case Else
                Return $"{CurrentCulture.NumberFormat.NegativeSign}{strFormat} {strPercentSymbol}"
        End Select
    End Function

    Public Shared Function GetPercentFormatForColumn(intSignificantDigits As Integer, intDecimalPlaces As Integer) As String
        Dim strFormat As String = NumberPercentString(intSignificantDigits, intDecimalPlaces)
        Dim strPercent As String = CurrentCulture.NumberFormat.PercentSymbol
        ' Uses the same positive;negative;zero layout as GetNumberFormatForColumn, with the
        ' percent symbol placed by the culture's patterns.
        Return $"{GetPercentPositivePattern(strFormat, strPercent)};{GetPercentNegativePattern(strFormat, strPercent)};\ "
    End Function

    Public Shared Function NumberPercentString(intSignificantDigits As Integer, intDecimalPlaces As Integer) As String
        Dim strFormat As String = $"{SwString.StrRepeat("1", intSignificantDigits)}"
        ' Takes the percent decimal separator from CurrentCulture, while NumberFormatString uses
        ' the number separator of Globalization.SwCulture; otherwise the steps are the same.
        If intDecimalPlaces > 0 Then strFormat = $"{strFormat}{CurrentCulture.NumberFormat.PercentDecimalSeparator}{SwString.StrRepeat("1", intDecimalPlaces)}"
        strFormat = SwDouble.Parse(strFormat, 0.0, False).ToString(CultureInfo.InvariantCulture).Replace("1", "0")
        Return strFormat
    End Function

    Public Shared Function FormatCurrency(dblValue As Double, Optional intDecimalPlaces As Integer = 2) As String
        ' The C format uses the current culture's own symbol, placement and negative pattern,
        ' unlike the column formats built below.
        Return dblValue.ToString($"C{intDecimalPlaces}", CurrentCulture)
    End Function

    Public Shared Function CurrencyFormatString(Optional intDecimalPlaces As Integer = 2) As String
        ' This is an exact, case-sensitive name match. Only en-US and en-CA embed "$" here; other
        ' cultures get a plain grouped mask, and the pattern functions add the symbol.
        Select Case CurrentCulture.Name
            Case "en-US", "en-CA"
                Return "$#,##0." & SwString.StrRepeat("0", intDecimalPlaces)
            Case Else
                Return SeparatedNumericFormatString(intDecimalPlaces)
        End Select
    End Function

    Public Shared Function CurrencyFormatStringForColumn(Optional intDecimalPlaces As Integer = 2) As String
        Select Case CurrentCulture.Name
            Case "en-US", "en-CA"
                Return CurrencyFormatString(intDecimalPlaces)
            Case Else
                ' Only a positive section is returned, with no negative or zero section.
                Return $"{GetCurrencyPositivePattern(CurrencyFormatString(intDecimalPlaces), Globalization.SwCulture.CurrencySymbol)}"
        End Select
    End Function

    Public Shared Function CurrencyFormatStringHideZeros(Optional intDecimalPlaces As Integer = 2) As String
        Dim strFormat As String = CurrencyFormatString(intDecimalPlaces)
        If strFormat <> String.Empty Then
            Select Case CurrentCulture.Name
                Case "en-US", "en-CA"
                    ' US and Canada show negatives in parentheses and zero as blank, e.g.
                    ' "$#,##0.00;($#,##0.00);\ ".
                    Return strFormat & ";(" & strFormat & ");\ "
                Case Else
                    Return $"{GetCurrencyPositivePattern(strFormat, Globalization.SwCulture.CurrencySymbol)};{GetCurrencyNegativePattern(strFormat, Globalization.SwCulture.CurrencySymbol)};\ "
            End Select
        End If
        Return "C" & intDecimalPlaces
    End Function

    Public Shared Function GetCurrencyPositivePattern(strFormat As String, strCurrencySymbol As String) As String
        ' CurrencyPositivePattern 0, "$n", falls to Case Else.
        Select Case CurrentCulture.NumberFormat.CurrencyPositivePattern
            Case 1
                Return $"{strFormat}{strCurrencySymbol}"
            Case 2
                Return $"{strCurrencySymbol} {strFormat}"
            Case 3
                Return $"{strFormat} {strCurrencySymbol}"
            Case Else
                Return $"{strCurrencySymbol}{strFormat}"
        End Select
    End Function

    Public Shared Function GetCurrencyNegativePattern(strFormat As String, strCurrencySymbol As String) As String
        If IsCurrentCultureUS Then
            ' US does not include the - sign -- per spec with paren's
            Return $"({strFormat})"
        End If
        ' Case Else covers pattern 0, "($n)". Cases 14 and 15 drop the space when the symbol is
        ' empty, so pattern 15 with no symbol gives "(000.00)".
        Select Case CurrentCulture.NumberFormat.CurrencyNegativePattern
            Case 1
                Return $"{CurrentCulture.NumberFormat.NegativeSign}{strCurrencySymbol}{strFormat}"
            Case 2
                Return $"{strCurrencySymbol}{CurrentCulture.NumberFormat.NegativeSign}{strFormat}"
            Case 3
                Return $"{strCurrencySymbol}{strFormat}{CurrentCulture.NumberFormat.NegativeSign}"
            Case 4
                Return $"({strFormat}{strCurrencySymbol})"
            Case 5
                Return $"{CurrentCulture.NumberFormat.NegativeSign}{strFormat}{strCurrencySymbol}"
            Case 6
                Return $"{strFormat}{CurrentCulture.NumberFormat.NegativeSign}{strCurrencySymbol}"
            Case 7
                Return $"{strFormat}{strCurrencySymbol}{CurrentCulture.NumberFormat.NegativeSign}"
            Case 8
                Return $"{CurrentCulture.NumberFormat.NegativeSign}{strFormat} {strCurrencySymbol}"
            Case 9
                Return $"{CurrentCulture.NumberFormat.NegativeSign}{strCurrencySymbol} {strFormat}"
            Case 10
                Return $"{strFormat} {strCurrencySymbol}{CurrentCulture.NumberFormat.NegativeSign}"
            Case 11
                Return $"{strCurrencySymbol} {strFormat}{CurrentCulture.NumberFormat.NegativeSign}"
            Case 12
                Return $"{strCurrencySymbol} {CurrentCulture.NumberFormat.NegativeSign}{strFormat}"
            Case 13
                Return $"{strFormat}{CurrentCulture.NumberFormat.NegativeSign} {strCurrencySymbol}"
            Case 14
                ' In a Visual Basic string comparison vbNullString equals String.Empty, so an
                ' empty symbol also leaves out the space.
                Return $"({SwString.IIf(strCurrencySymbol <> vbNullString, $"{strCurrencySymbol} ", "")}{strFormat})"
            Case 15
                Return $"({strFormat}{SwString.IIf(strCurrencySymbol <> vbNullString, $" {strCurrencySymbol}", "")})"
            Case Else
                Return $"({strCurrencySymbol}{strFormat})"
        End Select
    End Function

    Public Shared Function GetCurrencyFormatForColumn(intSignificantDigits As Integer, intDecimalPlaces As Integer, Optional boolShowCurrencySymbol As Boolean = True) As String
        Dim strFormat As String = NumberFormatString(intSignificantDigits, intDecimalPlaces)
        ' When boolShowCurrencySymbol is False the symbol is empty and Trim strips spaces left at
        ' the ends, e.g. pattern 3 gives "000.00 " and then "000.00". Inner spaces stay, so
        ' negative pattern 9 gives "- 000.00".
        Return $"{GetCurrencyPositivePattern(strFormat, SwString.IIf(boolShowCurrencySymbol, CurrentCulture.NumberFormat.CurrencySymbol, "")).Trim};" & $"{GetCurrencyNegativePattern(strFormat, SwString.IIf(boolShowCurrencySymbol, CurrentCulture.NumberFormat.CurrencySymbol, "")).Trim};\ "
    End Function

End Class
End Namespace
