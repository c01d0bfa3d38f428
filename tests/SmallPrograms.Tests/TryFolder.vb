Imports System.IO
Imports System.IO.Compression
Imports System.Windows.Forms

' A fresh folder per test and helpers to build its files.
Friend Class TryFolder
  Implements IDisposable

  Public ReadOnly Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "small-" & Guid.NewGuid().ToString("N"))

  Public Sub New()
    Directory.CreateDirectory(Path)
  End Sub

  Public Function Folder(ByVal name As String) As String
    Return Directory.CreateDirectory(IO.Path.Combine(Path, name)).FullName
  End Function

  ''' <summary>Writes a zip holding one text file per entry name.</summary>
  Public Shared Sub MakeZip(ByVal zipPath As String, ParamArray entryNames As String())
    Using zip As ZipArchive = ZipFile.Open(zipPath, ZipArchiveMode.Create)
      For Each name As String In entryNames
        Using writer As New StreamWriter(zip.CreateEntry(name).Open())
          writer.Write(name)
        End Using
      Next
    End Using
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Directory.Delete(Path, True)
  End Sub
End Class

' Closes every message box that the program under test opens, counting them.
Friend Class MessageBoxCloser
  Implements IDisposable

  Private ReadOnly mvarTimer As New Timer With {.Interval = 100}
  Public Count As Integer

  Public Sub New()
    AddHandler mvarTimer.Tick, AddressOf CloseMessageBoxes
    mvarTimer.Start()
  End Sub

  Private Sub CloseMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
    For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
      If frm.GetType().Name = "MessageBoxForm" Then
        Count += 1
        frm.Close()
      End If
    Next
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    mvarTimer.Dispose()
  End Sub
End Class
