Imports System.Globalization
Imports Aldenor.Types
Imports Xunit

Public Class FtpListingDateTests
  ''' <summary>
  ''' The dates of an FTP LIST (ls) line, as SwFtp.GetFileList parses them: "MMM dd HH:mm" is the latest such date not past
  ''' tomorrow (so last year's for a later month), "MMM dd  yyyy" gives its year.
  ''' </summary>
  <Fact>
  Public Sub ListingDatesKeepDayAndTime()
    Dim dtRecent As Date = Date.Today.AddDays(-3).AddHours(8).AddMinutes(15)
    Assert.Equal(dtRecent, SwDate.Parse(dtRecent.ToString("MMM dd HH:mm", CultureInfo.InvariantCulture)))
    Dim dtAhead As Date = Date.Today.AddDays(40).AddHours(2).AddMinutes(9)
    Assert.Equal(dtAhead.AddYears(-1), SwDate.Parse(dtAhead.ToString("MMM dd HH:mm", CultureInfo.InvariantCulture)))
    Assert.Equal(New Date(2025, 11, 3), SwDate.Parse("Nov 03  2025"))
  End Sub
End Class
