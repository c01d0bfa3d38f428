' Stand-in for an NW8000 controller on this machine: serves its text menu over TCP (usage: Nw8000Controller.exe [port] [older], default 2323; "older" serves the older revision's VEO screens).
Module Program

    Sub Main(ByVal args() As String)
        Dim controller As New Nw8000Controller With {.OlderRevision = args.Length > 1 AndAlso args(1).ToLower = "older"}
        Dim intPort As Integer = controller.Listen(If(args.Length > 0, CInt(args(0)), 2323))
        Console.WriteLine("NW8000 stand-in listening on 127.0.0.1:" & intPort & " (Settings.ini [Comm] TcpAddress=127.0.0.1:" & intPort & ")")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
