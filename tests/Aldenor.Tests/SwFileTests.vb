' A fresh temporary folder per test, removed on Dispose, holds files for checking SwFile's stream
' copy, path helpers that must treat names literally, and UTF-8 loading into a char array.
Imports System.IO
Imports Aldenor.IO
Imports Xunit

Public Class SwFileTests
  Implements IDisposable

  Private ReadOnly strDir As String = Path.Combine(Path.GetTempPath(), "aldenor-file-" & Guid.NewGuid.ToString("N"))

  Public Sub New()
    Directory.CreateDirectory(strDir)
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Directory.Delete(strDir, True)
  End Sub

  <Fact>
  Public Sub SeparateByteStreamIsSavedWhole()
    Dim strSource As String = Path.Combine(strDir, "Job.ssp")
    File.WriteAllText(strSource, "Tag,Qty" & vbCrLf & "V-101,2")
    Dim strError As String = ""
    ' The stream opened with True is saved to a second file, whose text must match the source in
    ' full.
    Dim stream As Stream = SwFile.OpenFileAsStream(strSource, strError, True)
    Assert.Equal("", strError)
    Assert.Equal("", SwFile.BinaryFileSave(Path.Combine(strDir, "Copy.ssp"), stream))
    Assert.Equal("Tag,Qty" & vbCrLf & "V-101,2", File.ReadAllText(Path.Combine(strDir, "Copy.ssp")))
  End Sub

  <Fact>
  Public Sub NamesAndFoldersAreTakenLiterally()
    ' Parentheses in the pattern match literally rather than acting as pattern syntax.
    Assert.True(SwFile.FileSpecMatchesPattern("C:\Jobs\Report (1).txt", "Report (1).txt"))
    Dim boolIsAncestor As Boolean = True
    ' "C:\ab" shares the text prefix "C:\a" but is not inside it, so the ByRef flag is cleared;
    ' backslash and slash separators are each kept in the result.
    SwFile.FileSpecRelativeTo("C:\ab\f.txt", "C:\a", boolIsAncestor)
    Assert.False(boolIsAncestor)
    Assert.Equal("b\f.txt", SwFile.FileSpecRelativeTo("C:\a\b\f.txt", "C:\a"))
    Assert.Equal("b/f.txt", SwFile.FileSpecRelativeTo("/a/b/f.txt", "/a"))
    ' The dot in "v1.2" belongs to the folder, so the extension is appended.
    Assert.Equal("C:\v1.2\Report.pdf", SwFile.FilePathEnsureExtension("C:\v1.2\Report", "pdf"))
  End Sub

  <Fact>
  Public Sub Utf8TextLoadsWithoutTrailingNulls()
    Dim strFile As String = Path.Combine(strDir, "Notes.txt")
    File.WriteAllText(strFile, "Größe 5°")
    ' The eight characters take eleven UTF-8 bytes; the char array must hold only the eight.
    Assert.Equal("Größe 5°", New String(SwFile.BinaryFileLoadAsCharArray(strFile, "")))
  End Sub
End Class
