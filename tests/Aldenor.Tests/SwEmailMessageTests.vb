' A one-attachment .msg compound file is written with OpenMcdf, holding four raw bytes in the
' attachment's data stream, and LoadEmail must return exactly those bytes as the first
' attachment's FileData with no error.
Imports System.IO
Imports Aldenor.Email
Imports Xunit

Public Class SwEmailMessageTests
  Private ReadOnly strDir As String = Path.Combine(Path.GetTempPath(), "aldenor-msg-" & Guid.NewGuid.ToString("N"))

  <Fact>
  Public Sub MsgAttachmentKeepsItsExactBytes()
    Directory.CreateDirectory(strDir)
    Dim strMsg As String = Path.Combine(strDir, "Quote.msg")
    ' The root storage is disposed before loading so the file is complete on disk.
    Using root As OpenMcdf.RootStorage = OpenMcdf.RootStorage.Create(strMsg, OpenMcdf.Version.V3, OpenMcdf.StorageModeFlags.None)
      Dim stgAttach As OpenMcdf.Storage = root.CreateStorage("__attach_version1.0_#00000000")
      Using s As Stream = stgAttach.CreateStream("__substg1.0_37010102")
        s.Write({80, 75, 3, 4}, 0, 4)
      End Using
    End Using

    Dim strError As String = ""
    Dim msg As SwEmailMessage = SwEmailMessage.LoadEmail(strMsg, strError)
    Assert.Equal("", strError)
    Assert.Equal(New Byte() {80, 75, 3, 4}, msg.Attachments(0).FileData)
    Directory.Delete(strDir, True)
  End Sub
End Class
