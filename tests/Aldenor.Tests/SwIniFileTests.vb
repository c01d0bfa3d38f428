' SwIniFile is checked for writing entries and reading them back through a new instance, for
' defaults, typed reads, values split over numbered keys, cascaded fallback files and failed
' writes. Errors are reported through ErrorMsg rather than thrown. Each test gets its own
' temporary folder, also set as WINDIR, so a bare file name such as Studio.ini lands in that
' folder.
Imports System.IO
Imports Aldenor.IO
Imports Xunit

''' <summary>
''' DisableParallelization runs this collection apart from all other tests, not only those in it.
''' </summary>
<CollectionDefinition("Environment", DisableParallelization:=True)>
Public Class EnvironmentCollection
End Class

' WINDIR is set through setenv, which other threads' getenv calls must not race.
<Collection("Environment")>
Public Class SwIniFileTests
  Implements IDisposable

  Private ReadOnly strDir As String = Path.Combine(Path.GetTempPath(), "aldenor-ini-" & Guid.NewGuid.ToString("N"))

  Public Sub New()
    Directory.CreateDirectory(strDir)
    Environment.SetEnvironmentVariable("WINDIR", strDir)
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Directory.Delete(strDir, True)
  End Sub

  <Fact>
  Public Sub EntryWrittenIsReadBackByTheNextStart()
    Dim ini As New SwIniFile("Studio.ini")
    ini.WriteEntry("Server Settings", "ProxyHost", "proxy.local")
    ini.WriteEntry("Server Settings", "Filter", "Type=Valve")
    ini.WriteEntry("Server Settings", "Blank", "")
    Assert.Equal("", ini.ErrorMsg)
    ' An equals sign inside a value is written as ::: so the line still splits at its first =, and
    ' it is turned back into = when read.
    Assert.Contains("Filter=Type:::Valve", File.ReadAllText(Path.Combine(strDir, "Studio.ini")))

    Dim iniNext As New SwIniFile("Studio.ini")
    Assert.Equal("proxy.local", iniNext.ReadEntry("Server Settings", "ProxyHost", "none"))
    Assert.Equal("Type=Valve", iniNext.ReadEntry("Server Settings", "Filter"))
    ' An entry written empty reads back as empty, not as the default; a missing key or section
    ' gives the default.
    Assert.Equal("", iniNext.ReadEntry("Server Settings", "Blank", "none"))
    Assert.Equal("none", iniNext.ReadEntry("Server Settings", "Missing", "none"))
    Assert.Equal("none", iniNext.ReadEntry("No Section", "ProxyHost", "none"))
    Assert.False(iniNext.EntryExists("Server Settings", "Missing"))
  End Sub

  <Fact>
  Public Sub MissingDefaultIsWrittenOnlyWhenAsked()
    Dim ini As New SwIniFile(Path.Combine(strDir, "Site.ini"))
    ' A default is returned without being written; with True as fourth argument it is stored, so a
    ' new instance reads 30 despite offering 60.
    Assert.Equal("30", ini.ReadEntry("Connectivity", "Timeout", "30"))
    Assert.False(ini.EntryExists("Connectivity", "Timeout"))
    Assert.Equal("30", ini.ReadEntry("Connectivity", "Timeout", "30", True))
    Assert.Equal("30", New SwIniFile(Path.Combine(strDir, "Site.ini")).ReadEntry("Connectivity", "Timeout", "60"))
  End Sub

  <Fact>
  Public Sub TypedReadsFallBackToTheDefaultWithAMessage()
    Dim ini As New SwIniFile(Path.Combine(strDir, "Typed.ini"))
    ini.WriteEntry("S", "Flag", " TRUE ")
    ini.WriteEntry("S", "Yes", "yes")
    ini.WriteEntry("S", "Count", "12")
    ini.WriteEntry("S", "Word", "twelve")
    ' Spaces and case around TRUE are ignored; "yes" is not read as a boolean, so the default True
    ' comes back with ErrorMsg set.
    Assert.True(ini.ReadBoolean("S", "Flag"))
    Assert.True(ini.ReadBoolean("S", "Yes", True))
    Assert.NotEqual("", ini.ErrorMsg)
    Assert.Equal(12, ini.ReadInteger("S", "Count", 5))
    ' Text that is not a number returns the default 5 and ErrorMsgFull includes the rejected text;
    ' a missing key just gives the default.
    Assert.Equal(5, ini.ReadInteger("S", "Word", 5))
    Assert.Contains("twelve", ini.ErrorMsgFull())
    Assert.Equal(7, ini.ReadInteger("S", "Missing", 7))
  End Sub

  <Fact>
  Public Sub LongValuesAreSplitIntoNumberedPartsAndJoinedBack()
    Dim ini As New SwIniFile(Path.Combine(strDir, "Long.ini"))
    ' Parts hold up to 246 characters: the 496-character value is stored as Path, Path.1 and
    ' Path.2 and joined back by ReadDetailedEntry.
    Dim strValue As String = New String("a"c, 246) & New String("b"c, 246) & "tail"
    ini.WriteDetailedEntry("Paths", "Path", strValue)
    Assert.Equal(New String("b"c, 246), ini.ReadEntry("Paths", "Path.1"))
    Assert.Equal("tail", ini.ReadEntry("Paths", "Path.2"))
    Assert.Equal(strValue, ini.ReadDetailedEntry("Paths", "Path"))
    Assert.Equal("dflt", ini.ReadDetailedEntry("Paths", "Other", "dflt"))
  End Sub

  <Fact>
  Public Sub LongValuesWithEqualsSignsAndShorterRewritesReadBackWhole()
    Dim ini As New SwIniFile(Path.Combine(strDir, "Filter.ini"))
    ' 40 copies of an 11-character piece make 440 characters, two parts; the later short write
    ' must not let the stale second part be joined on.
    Dim strValue As String = String.Concat(Enumerable.Repeat("Type=Valve;", 40))
    Assert.True(ini.WriteDetailedEntry("Filters", "Filter", strValue))
    Assert.Equal(strValue, ini.ReadDetailedEntry("Filters", "Filter"))
    Assert.True(ini.WriteDetailedEntry("Filters", "Filter", "Type=Pump"))
    Assert.Equal("Type=Pump", ini.ReadDetailedEntry("Filters", "Filter"))
  End Sub

  <Fact>
  Public Sub CascadedFilesAnswerWhatTheFirstLacks()
    Dim iniSite As New SwIniFile(Path.Combine(strDir, "Site.ini"))
    iniSite.WriteEntry("Mail", "Server", "site-mail")
    iniSite.WriteEntry("Mail", "Port", "25")
    Dim ini As New SwIniFile(Path.Combine(strDir, "User.ini"))
    ini.WriteEntry("Mail", "Port", "2525")
    ini.AddCascadedIniFile(iniSite)
    ' The user file answers Port itself and falls back to the site file for Server, and
    ' WriteEntryIfNotFound writes nothing when a cascaded file already has the key.
    Assert.Equal("site-mail", ini.ReadEntry("Mail", "Server"))
    Assert.Equal("2525", ini.ReadEntry("Mail", "Port"))
    ini.WriteEntryIfNotFound("Mail", "Server", "user-mail")
    Assert.DoesNotContain("user-mail", File.ReadAllText(Path.Combine(strDir, "User.ini")))
    ini.AddCascadedIniFile(iniSite)
    Assert.Throws(Of Exception)(Sub() ini.AddCascadedIniFile(iniSite))
  End Sub

  <Fact>
  Public Sub FailedWriteLeavesAMessage()
    Dim ini As New SwIniFile(Path.Combine(strDir, "no-such-folder", "x.ini"))
    ' The folder does not exist, so the write fails with a fixed message and a later read returns
    ' the default.
    ini.WriteEntry("S", "K", "v")
    Assert.Equal("Unable to write value", ini.ErrorMsg)
    Assert.Equal("gone", ini.ReadEntry("S", "K", "gone"))
  End Sub
End Class
