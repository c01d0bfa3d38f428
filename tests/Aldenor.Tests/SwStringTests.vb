' Pins down SwString's text helpers: SQL literal building, substring cutting around separators,
' value stripping, plurals, version and prefix-index comparison, word splitting, CSV and XML
' escaping, Triple DES round trips and number formats. Two SwEnum cases sit at the end. Each test
' feeds literal inputs and compares exact outputs, so a change in spacing, quoting or case shows
' up here first.
Imports System.Globalization
Imports Aldenor.Types
Imports Xunit

Public Class SwStringTests
  <Fact>
  Public Sub StrSqlQuotesAndDoublesApostrophes()
    ' The apostrophe inside is doubled and the whole value wrapped in single quotes.
    Assert.Equal("'O''Neil'", SwString.StrSql("O'Neil"))
    ' The length limit cuts the text to 3 characters before it is quoted.
    Assert.Equal("'abc'", SwString.StrSql("abcdef", 3))
    ' The second argument picks the form of a Boolean: False gives the digit 1, True gives the
    ' word True.
    Assert.Equal("1", SwString.StrSql(True, False))
    Assert.Equal("True", SwString.StrSql(True, True))
  End Sub

  <Fact>
  Public Sub StrSqlParamAddsSeparatorUnlessLastAndIgnoresCulture()
    ' The culture is swapped for one that writes 1.5 as 1,5 and restored in Finally, so other
    ' tests running later on this thread keep the original culture.
    Dim saved As CultureInfo = CultureInfo.CurrentCulture
    Try
      CultureInfo.CurrentCulture = New CultureInfo("de-DE")
      Assert.Equal("'a''b', ", SwString.StrSqlParam("a'b"))
      ' The trailing ", " separator is added unless the last-parameter flag is True.
      Assert.Equal("5", SwString.StrSqlParam(5, True))
      ' Under the comma-decimal culture the number still comes out as 1.5, so parameters are
      ' written independently of the current culture.
      Assert.Equal("1.5, ", SwString.StrSqlParam(1.5, False))
      Assert.Equal("'abc'", SwString.StrSqlParam("abcdef", 3, True))
      Assert.Equal("Null, ", SwString.StrSqlParam(DBNull.Value))
      ' With the third argument True the date-time is wrapped in # marks; with False, as on the
      ' next line, it is a quoted text value.
      Assert.Equal("#12/31/2024 10:30:00#", SwString.StrSqlParam(New Date(2024, 12, 31, 10, 30, 0), True, True))
      Assert.Equal("'2024-12-31 10:30:00', ", SwString.StrSqlParam(New Date(2024, 12, 31, 10, 30, 0), False, False))
      ' An empty date is written as the SQL keyword Null rather than as a quoted value.
      Assert.Equal("Null", SwString.StrSqlDate(SwDate.EmptyDate, False))
    Finally
      CultureInfo.CurrentCulture = saved
    End Try
  End Sub

  <Fact>
  Public Sub LeftRightOfStringsUseDefaultWhenNotFound()
    Assert.Equal("a", SwString.StrLeftBeforeString("a.b.c", ".", "x"))
    Assert.Equal("a.b", SwString.StrLeftBeforeLastString("a.b.c", ".", "x"))
    Assert.Equal("c", SwString.StrRightAfterLastString("a.b.c", ".", "x"))
    ' When the separator is missing, the third argument comes back as the result.
    Assert.Equal("x", SwString.StrRightAfterString("abc", ";", "x"))
    Assert.Equal("ab", SwString.StrLeft("abc", 2))
    ' Asking for more characters than the text holds returns the whole text.
    Assert.Equal("abc", SwString.StrRight("abc", 9))
    Assert.Equal("5", SwString.StrSubStringBetween("x{5}y", "{", "}"))
  End Sub

  <Fact>
  Public Sub StrStripValueTakesFirstValueOff()
    ' StrStripValue changes str in place: each call returns the text before the first separator
    ' and leaves str holding what follows it.
    Dim str As String = "P11,P112,"
    Assert.Equal("P11", SwString.StrStripValue(str, ","))
    Assert.Equal("P112,", str)
    Assert.Equal("P112", SwString.StrStripValue(str, ","))
    ' Once str is used up, further calls return an empty result and str stays empty.
    Assert.Equal("", SwString.StrStripValue(str, ","))
    Assert.Equal("", str)
  End Sub

  <Fact>
  Public Sub PluralsCarryTheCount()
    Assert.Equal("1 file", SwString.StrPlural("file", 1))
    Assert.Equal("3 files", SwString.StrPlural("file", 3, "s"))
    ' With only a count, 0 gives just the suffix s.
    Assert.Equal("s", SwString.StrPlural(0))
    Assert.Equal("are 2 logs", SwString.StrIsArePlural(2, "log"))
  End Sub

  <Fact>
  Public Sub VersionNumbersCompareNumerically()
    ' Parts compare as numbers, so 10 is later than 9, unlike in an ordinal text comparison.
    Assert.True(SwString.StrVersionNumberBIsLaterThanA("1.9", "1.10"))
    ' A missing trailing part counts the same as 0, so 1.2 and 1.2.0 are equal: not later, but the
    ' same or later.
    Assert.False(SwString.StrVersionNumberBIsLaterThanA("1.2", "1.2.0"))
    Assert.True(SwString.StrVersionNumberBIsSameOrLaterThanA("1.2", "1.2.0"))
    ' Expected False, consistent with the second argument being the one tested for being later:
    ' 1.99 is not later than 2.0.
    Assert.False(SwString.StrVersionNumberIsLater("2.0", "1.99"))
  End Sub

  <Fact>
  Public Sub PrefixAndIndexNamesSortByNumber()
    Dim strPrefix As String = String.Empty
    Dim intIndex As Integer
    Assert.True(SwString.StrParsePrefixAndIndex("AI12", strPrefix, intIndex))
    Assert.Equal("AI", strPrefix)
    Assert.Equal(12, intIndex)
    ' With a prefix already set, a name that does not start with it is expected to be refused.
    strPrefix = "Schedule "
    Assert.False(SwString.StrParsePrefixAndIndex("Sched 3", strPrefix, intIndex))
    ' The index is padded with zeros to the given width, so 5 with width 2 becomes 05.
    Assert.Equal("AI05", SwString.StrFormatPrefixAndIndex("AI5", 2))
    ' Names compare by their numeric index, so AI9 sorts before AI10.
    Assert.True(SwString.StrComparePrefixAndIndex("AI9", "AI10") < 0)
    Assert.True(SwString.StrCompareNumberAndSuffix("12A", "12B") < 0)
  End Sub

  <Fact>
  Public Sub UncramSplitsWords()
    ' A run of capitals stays together as one word until the capital that starts the next word, so
    ' ASDBlock splits into ASD and Block.
    Assert.Equal("This Is ASD Block", SwString.StrUncram("ThisIsASDBlock"))
    ' Underscores become spaces and a digit run starts its own word.
    Assert.Equal("Valve Size 2", SwString.StrUncram("Valve_Size2"))
    Assert.Equal("AirHandler1", SwString.StrCram("Air Handler 1"))
  End Sub

  <Fact>
  Public Sub CsvAndXmlEscaping()
    Assert.Equal("plain", SwString.StrCsv("plain"))
    ' The value holds a comma and quotes, so it is wrapped in quotes and each inner quote doubled.
    Assert.Equal("""a,""""b""""""", SwString.StrCsv("a,""b"""))
    Assert.Equal("a &lt; b &amp; &quot;c&quot;", SwString.StrXml("a < b & ""c"""))
  End Sub

  <Fact>
  Public Sub TripleDesRoundTripsWithTheCallersKey()
    Dim strEncrypted As String = SwString.EncryptTripleDes("secret", "key1")
    Assert.NotEqual("secret", strEncrypted)
    Assert.Equal("secret", SwString.DecryptTripleDes(strEncrypted, "key1", ""))
    ' With the wrong key decryption does not succeed and the third argument comes back instead.
    Assert.Equal("?", SwString.DecryptTripleDes(strEncrypted, "other", "?"))
    Assert.Equal("secret", SwString.StrDecryptFromHexBytes(SwString.StrEncryptAsHexBytes("secret", "k"), "k"))
  End Sub

  <Fact>
  Public Sub NumberFormats()
    ' The leading 1 is dropped and "ext 12" becomes " x12" when the extension flag is True.
    Assert.Equal("(555) 123-4567 x12", SwString.StrFormatPhone("1-555-123-4567 ext 12", True))
    Assert.Equal("(555) 123-4567", SwString.StrFormatPhone("555.123.4567", False))
    ' 10 is written as hex and padded to 2 digits in upper case.
    Assert.Equal("0A", SwString.StrHex(10, 2))
    Assert.Equal(255, SwString.StrFromHex("ff", 0))
    ' Text that is not hex gives back the default passed as the second argument.
    Assert.Equal(-1, SwString.StrFromHex("zz", -1))
    Assert.Equal("Z", SwString.StrHex36(35))
    ' 27 is expected to give the two-letter index AA.
    Assert.Equal("AA", SwString.StrNumberAsOneOrTwoLetterIndex(27))
    Assert.Equal(vbCrLf, SwString.StrHexBytesToBuffer(SwString.StrBufferToHexBytes(vbCrLf)))
  End Sub

  <Fact>
  Public Sub EnumByNameTakesANameInAnotherCase()
    ' The name is matched without regard to case.
    Assert.Equal(DayOfWeek.Monday, SwEnum.GetEnumByName(Of DayOfWeek)("monday"))
  End Sub

  <Fact>
  Public Sub EnumByNameGivesTheDefaultForNoName()
    ' Nothing gives the enum's default value, which for DayOfWeek is Sunday (0).
    Assert.Equal(DayOfWeek.Sunday, SwEnum.GetEnumByName(Of DayOfWeek)(Nothing))
  End Sub
End Class
