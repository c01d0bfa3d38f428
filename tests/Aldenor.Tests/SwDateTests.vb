' Tests the date helpers under fixed cultures. InCulture swaps CurrentCulture for a single call
' and restores it in Finally, so the results do not depend on the machine's settings. The cases
' cover VB6 format codes, culture-based and US parsing, the empty-date sentinels, rounding to the
' second, a US timestamp under a non-Gregorian default calendar, and date properties that must
' read back unchanged.
Imports System.Globalization
Imports Aldenor.Types
Imports Xunit

Public Class SwDateTests
  Private Shared Function InCulture(Of T)(strCulture As String, f As Func(Of T)) As T
    Dim saved As CultureInfo = CultureInfo.CurrentCulture
    Try
      CultureInfo.CurrentCulture = New CultureInfo(strCulture)
      Return f()
    Finally
      CultureInfo.CurrentCulture = saved
    End Try
  End Function

  <Fact>
  Public Sub FormatTakesVb6Codes()
    Dim dt As New Date(2020, 3, 7, 15, 5, 9)
    ' In these codes, mm means month next to dd and yyyy but minutes after hh. The hh code gives
    ' 24-hour time (15:05), and A/P adds a one-letter meridiem after a 12-hour h.
    Assert.Equal("03/07/2020", InCulture("en-US", Function() SwDate.Format(dt, "mm/dd/yyyy")))
    Assert.Equal("15:05", InCulture("en-US", Function() SwDate.Format(dt, "hh:mm")))
    Assert.Equal("3:05P", InCulture("en-US", Function() SwDate.Format(dt, "h:mmA/P")))
    Assert.Equal("2020-03-07-15-05-09", InCulture("en-US", Function() SwDate.Format(dt, "yyyy-MM-dd-HH-mm-ss")))
    Assert.Equal("03072020-150509", InCulture("en-US", Function() SwDate.Format(dt, "MMddyyyy-HHmmss")))
  End Sub

  <Fact>
  Public Sub ParseFollowsCultureOrUsRules()
    Assert.Equal(New Date(2020, 3, 7), InCulture("de-DE", Function() SwDate.Parse("7.3.2020")))
    ' Passing True forces month-first parsing, so "3/7" is month 3 even under German culture.
    Assert.Equal(New Date(2020, 3, 7), InCulture("de-DE", Function() SwDate.Parse("3/7/2020", True)))
    Assert.Equal(New TimeSpan(23, 59, 0), InCulture("en-US", Function() SwDate.Parse("11:59pm").TimeOfDay))
    ' Text that cannot be parsed, and empty text, both give EmptyDate instead of throwing.
    Assert.Equal(SwDate.EmptyDate, SwDate.Parse("not a date"))
    Assert.Equal(SwDate.EmptyDate, SwDate.Parse(""))
  End Sub

  <Fact>
  Public Sub EmptyDatesAndCasts()
    Assert.True(SwDate.IsEmptyDate(SwDate.EmptyDate))
    ' Date.MinValue also counts as empty, so either sentinel passes the check.
    Assert.True(SwDate.IsEmptyDate(Date.MinValue))
    Assert.False(SwDate.IsEmptyDate(New Date(2020, 1, 1)))
    Assert.Equal(SwDate.EmptyDate, SwDate.CDate(DBNull.Value))
    Assert.Equal(Date.MinValue, SwDate.SafeCast("junk", Date.MinValue))
  End Sub

  <Fact>
  Public Sub SecondRoundingComparisons()
    Dim dt As New Date(2020, 3, 7, 15, 5, 9, 600)
    ' Rounding down drops the 600 ms, but the comparison rounds to the nearest second, so 9.6 s
    ' matches 10 s.
    Assert.Equal(New Date(2020, 3, 7, 15, 5, 9), SwDate.RoundDownToNearestSecond(dt))
    Assert.Equal(0, SwDate.CompareRoundedToNearestSecond(dt, New Date(2020, 3, 7, 15, 5, 10)))
    Assert.True(SwDate.IsEffectivelyEqual(dt, dt.AddMilliseconds(900)))
    Assert.False(SwDate.IsEffectivelyEqual(dt, dt.AddSeconds(1)))
  End Sub

  <Fact>
  Public Sub UsTimestampKeepsGregorianYearAndColons()
    ' Thai culture defaults to the Buddhist calendar, but the US conversion must still give the
    ' Gregorian year, colons, and five fractional digits.
    Assert.Equal("2020-03-07 15:05:09.00000", InCulture("th-TH", Function() SwGlobalization.ConvertDateToStringUS(New Date(2020, 3, 7, 15, 5, 9))))
  End Sub

  <Fact>
  Public Sub FormatHmsCountsHoursPastADay()
    ' One day plus one hour shows as 25 hours instead of wrapping at 24.
    Assert.Equal("25:02:03", SwTimeSpan.FormatHms(New TimeSpan(1, 1, 2, 3)))
  End Sub

  <Fact>
  Public Sub BoxTokenExpiryReadsBackInADayFirstCulture()
    ' ExpiresIn is in seconds, so 3600 gives roughly an hour ahead, and the range allows for the
    ' time the test takes.
    Dim dtExpire As Date = InCulture("en-GB", Function() New SwBoxAuthenticationAttributes With {.ExpiresIn = 3600}.TokenAccessExpires)
    Assert.InRange(dtExpire, Now.AddMinutes(58), Now.AddMinutes(61))
  End Sub

  <Fact>
  Public Sub BoxUnshareDateReadsBackUnderDayFirstCulture()
    Dim link As New SwBoxCreateSharedLink
    ' If the date were read day-first here, day 4 of month 3 would come back as day 3 of month 4.
    Assert.Equal(New Date(2026, 3, 4), InCulture("en-GB", Function()
                                                             link.UnshareAt = New Date(2026, 3, 4)
                                                             Return link.UnshareAt
                                                           End Function))
  End Sub

  <Fact>
  Public Sub BoxUpdateSendsParentIdInsideParent()
    Dim strError As String = String.Empty
    Dim strJson As String = Aldenor.Net.SwJson.SerializeJson(New Aldenor.Data.SwBoxUpdateParameters With {.ParentId = "42"}, strError)
    ' The id must sit inside a parent object, and nothing else may appear at the top level.
    Assert.Matches("^\{""parent"":\{[^}]*""id"":""42""[^}]*\}\}$", strJson)
  End Sub
End Class
