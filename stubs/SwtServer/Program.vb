' Stand-in for the Aldenor (SWT) account server on this machine (usage: SwtServer.exe [port] [data folder]; default 8790 and
' the current folder). The Studio finds it by its ini entry [SwtServer] Url=http://127.0.0.1:<port>/.
Module Program

    Sub Main(ByVal args() As String)
        Dim server As New SwtServer(If(args.Length > 1, args(1), Environment.CurrentDirectory))
        Dim intPort As Integer = If(args.Length > 0, CInt(args(0)), 8790)
        server.Listen(intPort)
        Console.WriteLine("SWT stand-in listening on http://127.0.0.1:" & intPort & "/ ([SwtServer] Url), data in " & server.DataFile)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
