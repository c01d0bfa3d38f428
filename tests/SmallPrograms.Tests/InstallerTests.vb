' Drives two installer forms end to end against a temporary layout. Prepare builds an install
' folder, an ini inside a folder that WINDIR is pointed at, and an app folder for the zips, then
' sets the application path; each test shows a form, presses Install and checks the extracted
' files, the output log, the Cancel or Close button text and, in the PDF cases, the ini.
' MessageBoxCloser dismisses any message box the install raises so PerformClick can return. The
' shared collection keeps these tests from running in parallel, since WINDIR and the application
' path are process-wide.
Imports System.IO
Imports System.Windows.Forms
Imports Aldenor.IO
Imports Xunit

<Collection("SmallPrograms")>
Public Class InstallerTests
  ''' <summary>Lays out a Designer Suite folder, the ini that %WINDIR% names, and the installer's own folder.</summary>
  Private Shared Function Prepare(ByVal t As TryFolder, ByVal withReports As Boolean, ByVal iniBody As String, ByRef ds As String) As String
    Dim app As String = t.Folder("app")
    ds = t.Folder("ds")
    Directory.CreateDirectory(Path.Combine(ds, "Db"))
    If withReports Then Directory.CreateDirectory(Path.Combine(ds, "Reports", "Dsre"))
    Dim win As String = t.Folder("win")
    ' The ini always starts with [application] InstallPath=<ds>, lines joined by LF; each {ds} in
    ' iniBody becomes the ds path, so "DbManagerPath={ds}/DbManager" turns into
    ' DbManagerPath=<ds>/DbManager.
    File.WriteAllText(Path.Combine(win, "Designer Suite 2005.ini"), "[application]" & vbLf & "InstallPath=" & ds & vbLf & iniBody.Replace("{ds}", ds))
    Environment.SetEnvironmentVariable("WINDIR", win)
    SwFile.ApplicationPathSet(app)
    Return app
  End Function

  Private Shared Function Find(ByVal frm As Form, ByVal name As String) As Control
    ' Searches nested controls too; indexing (0) throws when no control has the name.
    Return frm.Controls.Find(name, True)(0)
  End Function

  <Fact>
  Public Sub DalvirixInstallExtractsIntoTheFoldersTheIniNames()
    Using t As New TryFolder, closer As New MessageBoxCloser
      Dim ds As String = Nothing
      Dim app As String = Prepare(t, True, "DbManagerPath={ds}/DbManager" & vbLf, ds)
      TryFolder.MakeZip(Path.Combine(app, "Dalvirix-DbManager.zip"), "parts.txt")
      TryFolder.MakeZip(Path.Combine(app, "Dalvirix-Reports.zip"), "report.txt")
      File.WriteAllText(Path.Combine(app, "PDF Manifest-Dalvirix.csv"), "x.pdf")
      Using frm As New Aldenor.Applications.DalvirixPartsForDs.frmMain
        frm.Show()
        ' The form keeps the ini value's forward slash as written and appends a backslash and its
        ' own subfolder.
        Assert.Equal(ds & "/DbManager\Dalvirix", Find(frm, "txtDbManagerPath").Text)
        CType(Find(frm, "btnInstall"), Button).PerformClick()
        Assert.True(File.Exists(Path.Combine(ds, "DbManager", "Dalvirix", "parts.txt")))
        Assert.True(File.Exists(Path.Combine(ds, "Reports", "Dsre", "report.txt")))
        ' The manifest csv is copied from the app folder into ds\Db, which Prepare always creates.
        Assert.True(File.Exists(Path.Combine(ds, "Db", "PDF Manifest-Dalvirix.csv")))
        Assert.Contains("Installation Complete Successfully", Find(frm, "txtOutputLog").Text)
        Assert.Equal("Close", Find(frm, "btnCancel").Text)
      End Using
    End Using
  End Sub

  <Fact>
  Public Sub DalvirixInstallStopsAtAMissingReportsFolder()
    Using t As New TryFolder, closer As New MessageBoxCloser
      Dim ds As String = Nothing
      ' withReports False leaves out Reports\Dsre, so the reports step has nowhere to go.
      Dim app As String = Prepare(t, False, "DbManagerPath={ds}/DbManager" & vbLf, ds)
      TryFolder.MakeZip(Path.Combine(app, "Dalvirix-DbManager.zip"), "parts.txt")
      TryFolder.MakeZip(Path.Combine(app, "Dalvirix-Reports.zip"), "report.txt")
      File.WriteAllText(Path.Combine(app, "PDF Manifest-Dalvirix.csv"), "x.pdf")
      Using frm As New Aldenor.Applications.DalvirixPartsForDs.frmMain
        frm.Show()
        CType(Find(frm, "btnInstall"), Button).PerformClick()
        ' The DbManager zip is still extracted before the failure, but the manifest copy that
        ' follows is not done and the button stays Cancel.
        Assert.True(File.Exists(Path.Combine(ds, "DbManager", "Dalvirix", "parts.txt")))
        Assert.False(File.Exists(Path.Combine(ds, "Db", "PDF Manifest-Dalvirix.csv")))
        Assert.Contains("There was an error during the installation", Find(frm, "txtOutputLog").Text)
        Assert.Equal("Cancel", Find(frm, "btnCancel").Text)
      End Using
    End Using
  End Sub

  Private Shared Function PrepareJalnobex(ByVal t As TryFolder, ByRef ds As String, ByRef pdf As String) As String
    pdf = t.Folder("pdf")
    ' LocalPath1 already holds the pdf folder, so a new PDF location has to go into the next slot.
    Dim app As String = Prepare(t, True, "[pdf]" & vbLf & "LocalPath1=" & pdf & vbLf, ds)
    TryFolder.MakeZip(Path.Combine(app, "Jalnobex-DbManager.zip"), "parts.txt")
    TryFolder.MakeZip(Path.Combine(app, "Jalnobex-Reports.zip"), "report.txt")
    TryFolder.MakeZip(Path.Combine(app, "Jalnobex-PDFs.zip"), "datasheet.pdf")
    Return app
  End Function

  <Fact>
  Public Sub JalnobexInstallIntoASeparatePdfFolderRecordsItInTheFirstFreeIniSlot()
    Using t As New TryFolder, closer As New MessageBoxCloser
      Dim ds As String = Nothing, pdf As String = Nothing
      PrepareJalnobex(t, ds, pdf)
      Using frm As New BraraTra.frmMain
        frm.Show()
        ' Without a DbManagerPath entry the default path is built from InstallPath with
        ' backslashes.
        Assert.Equal(ds & "\DbManager\Jalnobex", Find(frm, "txtDbManagerPath").Text)
        CType(Find(frm, "btnInstall"), Button).PerformClick()
        Assert.True(File.Exists(Path.Combine(ds, "DbManager", "Jalnobex", "parts.txt")))
        Assert.True(File.Exists(Path.Combine(ds, "Reports", "Dsre", "report.txt")))
        Assert.True(File.Exists(Path.Combine(ds, "PDF", "Jalnobex", "datasheet.pdf")))
        Assert.Equal("Close", Find(frm, "btnCancel").Text)
      End Using
      Dim ini As New SwIniFile(Path.Combine(t.Path, "win", "Designer Suite 2005.ini"))
      Assert.Equal(pdf, ini.ReadEntry("pdf", "LocalPath1"))
      ' LocalPath1 is left as it was and the new PDF folder under ds fills LocalPath2.
      Assert.Equal(ds & "\PDF\Jalnobex", ini.ReadEntry("pdf", "LocalPath2"))
    End Using
  End Sub

  <Fact>
  Public Sub JalnobexInstallIntoTheCurrentPdfFolderLeavesTheIniAlone()
    Using t As New TryFolder, closer As New MessageBoxCloser
      Dim ds As String = Nothing, pdf As String = Nothing
      PrepareJalnobex(t, ds, pdf)
      Using frm As New BraraTra.frmMain
        frm.Show()
        ' Installing into the current folder sends the PDFs to the folder LocalPath1 names.
        CType(Find(frm, "optPdfInstallIntoCurrent"), RadioButton).Checked = True
        CType(Find(frm, "btnInstall"), Button).PerformClick()
        Assert.True(File.Exists(Path.Combine(pdf, "datasheet.pdf")))
        Assert.False(Directory.Exists(Path.Combine(ds, "PDF")))
      End Using
      Dim ini As New SwIniFile(Path.Combine(t.Path, "win", "Designer Suite 2005.ini"))
      Assert.Equal("", ini.ReadEntry("pdf", "LocalPath2"))
    End Using
  End Sub

  <Fact>
  Public Sub JalnobexInstallPutsTheDbManagerFilesUnderTheChosenDesignerSuiteFolder()
    Using t As New TryFolder, closer As New MessageBoxCloser
      Dim ds As String = Nothing, pdf As String = Nothing
      PrepareJalnobex(t, ds, pdf)
      Dim other As String = t.Folder("other")
      Using frm As New BraraTra.frmMain
        frm.Show()
        ' The user picks another Designer Suite folder in the browser.
        Find(frm, "fnbDs2005").Controls.OfType(Of TextBox)().First().Text = other
        Assert.Equal(other & "\DbManager\Jalnobex", Find(frm, "txtDbManagerPath").Text)
        ' Skipping PDFs leaves the DbManager files as the only install target.
        CType(Find(frm, "optPdfDoNotInstall"), RadioButton).Checked = True
        CType(Find(frm, "btnInstall"), Button).PerformClick()
        Assert.True(File.Exists(Path.Combine(other, "DbManager", "Jalnobex", "parts.txt")))
        Assert.False(Directory.Exists(Path.Combine(ds, "DbManager")))
      End Using
    End Using
  End Sub
End Class
