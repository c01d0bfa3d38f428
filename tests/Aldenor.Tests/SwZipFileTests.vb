' Tests SwZipFile and SwZipFile2 against archives read or written with System.IO.Compression, so
' both sides have to agree on the zip format. xUnit builds a new instance for each test, so the
' constructor writes two source files into a fresh temp folder and Dispose deletes that folder and
' everything in it afterwards. The SwZipFile methods return an empty string on success and an
' error message otherwise, which is what the assertions compare.
Imports System.IO
Imports System.IO.Compression
Imports Aldenor.IO
Imports Xunit

Public Class SwZipFileTests
  Implements IDisposable

  ''' <summary>
  ''' A GUID-named folder with a trailing separator lets the tests build paths by plain
  ''' concatenation.
  ''' </summary>
  Private ReadOnly strDir As String = Path.Combine(Path.GetTempPath(), "aldenor-zip-" & Guid.NewGuid.ToString("N")) & Path.DirectorySeparatorChar

  Public Sub New()
    Directory.CreateDirectory(strDir & "src")
    File.WriteAllText(strDir & "src/report.tmp", "Tag,Qty" & vbCrLf & "V-101,2")
    File.WriteAllText(strDir & "src/project.ssp", "project")
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Directory.Delete(strDir, True)
  End Sub

  ''' <summary>
  ''' Reads one named entry of an open archive back as text.
  ''' </summary>
  Private Function EntryText(zip As ZipArchive, strName As String) As String
    Using reader As New StreamReader(zip.GetEntry(strName).Open())
      Return reader.ReadToEnd()
    End Using
  End Function

  <Fact>
  Public Sub ZipsWrittenOpenInSystemIoCompression()
    ' The third argument is the name stored in the archive, which may differ from the source
    ' file's name.
    Assert.Equal("", New SwZipFile().ZipSingleFile(strDir & "mail.zip", strDir & "src/report.tmp", "Report.xls"))
    Dim zf As New SwZipFile()
    ' Create, add and Close must run in this order; the archive is read back only after Close.
    Assert.Equal("", zf.ZipCreate(strDir & "backup.zip"))
    Assert.Equal("", zf.ZipAddFile(strDir & "src/project.ssp", False))
    Assert.Equal("", zf.Close())

    Using zip As ZipArchive = ZipFile.OpenRead(strDir & "mail.zip")
      ' The archive made by ZipSingleFile is expected to hold exactly one entry, under the given
      ' name.
      Assert.Equal({"Report.xls"}, zip.Entries.Select(Function(e) e.FullName).ToArray())
      Assert.Equal("Tag,Qty" & vbCrLf & "V-101,2", EntryText(zip, "Report.xls"))
    End Using
    Using zip As ZipArchive = ZipFile.OpenRead(strDir & "backup.zip")
      Assert.Equal("project", EntryText(zip, "project.ssp"))
    End Using
  End Sub

  <Fact>
  Public Sub EntriesAreFoundWithoutCaseAndExtractedToFolders()
    ' The archive is built with System.IO.Compression under a non-zip extension, which the Open
    ' call below accepts.
    Using zip As ZipArchive = ZipFile.Open(strDir & "kit.kst", ZipArchiveMode.Create)
      Using w As New StreamWriter(zip.CreateEntry("Est/Job.cst").Open())
        w.Write("estimate")
      End Using
    End Using
    Dim zf As New SwZipFile()
    Assert.Equal("", zf.Open(strDir & "kit.kst"))
    ' The entry is found although the name differs in case from "Est/Job.cst", and it is written
    ' to a file of another name.
    Assert.Equal("", zf.ZipExtractFile("est/job.CST", strDir & "job.mdb"))
    Assert.Equal("estimate", File.ReadAllText(strDir & "job.mdb"))
    Assert.Equal("Unable to find 'none.cst'", zf.ZipExtractFile("none.cst", strDir & "x"))
    ' The archive has only one entry, so entry number 5 cannot be found.
    Assert.StartsWith("Unable to find entry number 5", zf.ZipExtractFile(5, strDir & "x"))
    zf.Close()

    ' Extracting the whole archive keeps the entry's folder path and its original case.
    Assert.Equal("", New SwZipFile().ZipExtractToFolder(strDir & "kit.kst", strDir & "out"))
    Assert.Equal("estimate", File.ReadAllText(strDir & "out/Est/Job.cst"))
    Assert.StartsWith("Unable to Open", New SwZipFile().Open(strDir & "none.zip"))
  End Sub

  <Fact>
  Public Sub EntriesPointingOutsideTheFolderAreNotExtracted()
    ' The entry name climbs one level up, so extracting into "out" would place the file in the
    ' test folder itself.
    Using zip As ZipArchive = ZipFile.Open(strDir & "bad.zip", ZipArchiveMode.Create)
      Using w As New StreamWriter(zip.CreateEntry("../escaped.txt").Open())
        w.Write("x")
      End Using
    End Using
    ' Extraction is refused with this message and, as the next line checks, nothing is written
    ' outside the destination.
    Assert.EndsWith("entry path is outside the destination folder", New SwZipFile().ZipExtractToFolder(strDir & "bad.zip", strDir & "out"))
    Assert.False(File.Exists(strDir & "escaped.txt"))
  End Sub

  <Fact>
  Public Sub ProgressOfAnEmptyFileIsReported()
    ' With a total size of 0 the progress is reported as 100% instead of being computed from the
    ' sizes.
    Assert.Equal("empty.txt (100%)", New SwZipFile().ProgressMessage(New C1.C1Zip.ZipProgressEventArgs("empty.txt", 0, 0)))
  End Sub

  <Fact>
  Public Sub InsertingIntoAnExistingZipKeepsItsEntriesAndTheSourceFile()
    Dim strError As String = String.Empty
    ' The first call has no archive to insert into yet and creates kit.zip; the later calls add to
    ' it. One error variable is shared by all three calls and checked only after the last.
    SwZipFile2.InsertSingleFile(strDir & "kit.zip", strDir & "src/report.tmp", "", strError)
    SwZipFile2.InsertSingleFile(strDir & "kit.zip", strDir & "src/project.ssp", "", strError)
    SwZipFile2.InsertSingleFileB(strDir & "kit.zip", strDir & "src/project.ssp", strError)
    Assert.Equal("", strError)
    ' Inserting must leave the source file in place with its content.
    Assert.Equal("project", File.ReadAllText(strDir & "src/project.ssp"))
    Using zip As ZipArchive = ZipFile.OpenRead(strDir & "kit.zip")
      Assert.Equal("Tag,Qty" & vbCrLf & "V-101,2", EntryText(zip, "report.tmp"))
      Assert.Equal("project", EntryText(zip, "project.ssp"))
    End Using
  End Sub

  <Fact>
  Public Sub EmptyFilesAreExtractedAsFiles()
    Using zip As ZipArchive = ZipFile.Open(strDir & "kit.zip", ZipArchiveMode.Create)
      ' An entry ending in "/" is a folder entry, and the entry after it has no content.
      zip.CreateEntry("Est/")
      zip.CreateEntry("Est/empty.log")
    End Using
    Assert.Equal("", New SwZipFile().ZipExtractToFolder(strDir & "kit.zip", strDir & "out"))
    Assert.True(Directory.Exists(strDir & "out/Est"))
    ' The zero-length entry must come out as an empty file, not as a folder.
    Assert.True(File.Exists(strDir & "out/Est/empty.log"))
  End Sub
End Class
