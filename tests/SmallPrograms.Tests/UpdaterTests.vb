' Tests the update form's DownloadFile against a local HTTP server that returns a zip, or 404.
' DownloadFile is given the URL, the expected byte count and a destination; on success it keeps
' the download as temp.zip in the application folder and copies the contents of the zip's single
' top folder into the destination, and the tests that count message boxes expect exactly one. A
' failed or wrongly sized download leaves neither an Unzipped folder under the application folder
' nor the destination.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading.Tasks
Imports Aldenor.IO
Imports Xunit

<Collection("SmallPrograms")>
Public Class UpdaterTests
  ''' <summary>An HTTP server on 127.0.0.1 that answers every request with the given body, or 404 when there is none.</summary>
  Private Class LoopbackServer
    Implements IDisposable

    Private ReadOnly mvarListener As New HttpListener
    Public ReadOnly Url As String

    Public Sub New(ByVal body As Byte())
      Dim probe As New TcpListener(IPAddress.Loopback, 0)
      probe.Start()
      ' Binding to port 0 lets the system pick a free port; the probe is stopped again so
      ' HttpListener can claim that port under the prefix.
      Url = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
      probe.Stop()
      mvarListener.Prefixes.Add(Url)
      mvarListener.Start()
      ' Serving runs on the thread pool so the constructor returns once the listener is up.
      Task.Run(Sub() Serve(body))
    End Sub

    Private Sub Serve(ByVal body As Byte())
      Try
        While True
          ' Requests are handled one at a time and every path gets the same answer.
          Dim ctx As HttpListenerContext = mvarListener.GetContext()
          If body Is Nothing Then
            ctx.Response.StatusCode = 404
          Else
            ctx.Response.OutputStream.Write(body, 0, body.Length)
          End If
          ctx.Response.Close()
        End While
      Catch ex As Exception
        ' the listener was stopped
      End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      ' Closing the listener makes the blocked GetContext throw, which ends Serve.
      mvarListener.Close()
    End Sub
  End Class

  <Fact>
  Public Sub DownloadUnzipsAndCopiesTheSingleTopFolderIntoTheDestination()
    Using t As New TryFolder, closer As New MessageBoxCloser
      Dim app As String = t.Folder("app")
      Dim zip As String = Path.Combine(t.Path, "update.zip")
      ' Both entries sit under one top folder, selectpro, whose contents should appear directly in
      ' dest.
      TryFolder.MakeZip(zip, "selectpro/readme.txt", "selectpro/help/help.txt")
      Dim dest As String = Path.Combine(t.Path, "dest")
      SwFile.ApplicationPathSet(app)
      Using server As New LoopbackServer(File.ReadAllBytes(zip)), frm As New WelraDex.frmSelectProUpdater
        frm.Show()
        frm.DownloadFile(server.Url & "update.zip", CInt(New FileInfo(zip).Length), dest)
      End Using
      Assert.True(File.Exists(Path.Combine(app, "temp.zip")))
      ' MakeZip writes each entry's name as its content, hence this text.
      Assert.Equal("selectpro/readme.txt", File.ReadAllText(Path.Combine(dest, "readme.txt")))
      Assert.True(File.Exists(Path.Combine(dest, "help", "help.txt")))
      Assert.Equal(1, closer.Count)
    End Using
  End Sub

  ' The update's folders land under their own names in a destination named in mixed case.
  <Fact>
  Public Sub CopiedFoldersKeepTheirNames()
    Using t As New TryFolder, closer As New MessageBoxCloser
      Dim zip As String = Path.Combine(t.Path, "update.zip")
      TryFolder.MakeZip(zip, "selectpro/Docs/readme.txt")
      Dim dest As String = Path.Combine(t.Path, "Dest")
      SwFile.ApplicationPathSet(t.Folder("app"))
      Using server As New LoopbackServer(File.ReadAllBytes(zip)), frm As New WelraDex.frmSelectProUpdater
        frm.Show()
        frm.DownloadFile(server.Url & "update.zip", CInt(New FileInfo(zip).Length), dest)
      End Using
      ' Only Docs, in that casing, may appear: the top folder is not copied as a folder itself.
      Assert.Equal({"Docs"}, Directory.GetDirectories(dest).Select(Function(d) Path.GetFileName(d)))
    End Using
  End Sub

  <Fact>
  Public Sub AFailedDownloadCopiesNothing()
    Using t As New TryFolder, closer As New MessageBoxCloser
      Dim app As String = t.Folder("app")
      Dim dest As String = Path.Combine(t.Path, "dest")
      SwFile.ApplicationPathSet(app)
      Using server As New LoopbackServer(Nothing), frm As New WelraDex.frmSelectProUpdater
        frm.Show()
        ' The server has no body, so this request gets 404; the size 100 is never reached.
        frm.DownloadFile(server.Url & "update.zip", 100, dest)
      End Using
      Assert.False(Directory.Exists(Path.Combine(app, "Unzipped")))
      Assert.False(Directory.Exists(dest))
      Assert.Equal(1, closer.Count)
    End Using
  End Sub

  ' A download of another size than the one given is not unzipped or copied.
  <Fact>
  Public Sub ADownloadOfAnotherSizeCopiesNothing()
    Using t As New TryFolder, closer As New MessageBoxCloser
      Dim app As String = t.Folder("app")
      Dim zip As String = Path.Combine(t.Path, "update.zip")
      TryFolder.MakeZip(zip, "selectpro/readme.txt")
      Dim dest As String = Path.Combine(t.Path, "dest")
      SwFile.ApplicationPathSet(app)
      Using server As New LoopbackServer(File.ReadAllBytes(zip)), frm As New WelraDex.frmSelectProUpdater
        frm.Show()
        ' One byte more than the served zip, so the size check fails.
        frm.DownloadFile(server.Url & "update.zip", CInt(New FileInfo(zip).Length) + 1, dest)
      End Using
      Assert.False(Directory.Exists(Path.Combine(app, "Unzipped")))
      Assert.False(Directory.Exists(dest))
      Assert.Equal(1, closer.Count)
    End Using
  End Sub
End Class
