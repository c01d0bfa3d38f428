' A temporary folder tree src/Sub/Empty with two files in Sub is built per test and deleted on
' Dispose, and SwDirectory is checked to copy it while skipping excluded names and to prune empty
' folders below a given top.
Imports System.IO
Imports Aldenor.IO
Imports Xunit

Public Class SwDirectoryTests
  Implements IDisposable

  Private ReadOnly strDir As String = Path.Combine(Path.GetTempPath(), "aldenor-dir-" & Guid.NewGuid.ToString("N"))

  Public Sub New()
    Directory.CreateDirectory(Path.Combine(strDir, "src", "Sub", "Empty"))
    File.WriteAllText(Path.Combine(strDir, "src", "Sub", "Thumbs.db"), "x")
    File.WriteAllText(Path.Combine(strDir, "src", "Sub", "Job.ssp"), "project")
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Directory.Delete(strDir, True)
  End Sub

  <Fact>
  Public Sub CopySkipsExcludedFilesInSubfolders()
    ' The exclusion list is lower case yet still drops Thumbs.db, so names are matched without
    ' regard to case.
    Assert.Equal("", SwDirectory.DirectoryCopy(Path.Combine(strDir, "src"), Path.Combine(strDir, "dest"), True, "", New List(Of String) From {"thumbs.db"}))
    Assert.True(File.Exists(Path.Combine(strDir, "dest", "Sub", "Job.ssp")))
    Assert.False(File.Exists(Path.Combine(strDir, "dest", "Sub", "Thumbs.db")))
  End Sub

  <Fact>
  Public Sub CleanUpKeepsTheTopFolder()
    Dim strTop As String = Path.Combine(strDir, "src", "Sub", "Empty")
    Directory.CreateDirectory(Path.Combine(strTop, "Inner"))
    SwDirectory.CleanUpEmptyFolders(strTop)
    Assert.True(Directory.Exists(strTop))
    Assert.False(Directory.Exists(Path.Combine(strTop, "Inner")))
  End Sub
End Class
