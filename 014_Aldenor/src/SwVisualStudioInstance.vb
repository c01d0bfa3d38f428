' Sends a command and its arguments to another process, either through SwIpc.CallIpc or as ASCII
' text over a TCP connection to Port on the local host. Both paths join the command's arguments
' with backticks. Before an IPC call, the executable at the fixed path can be started with the
' startup flags, but only when CreateVisualStudioInstance is True, and here it is False. Socket
' failures come back in strError rather than as exceptions.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Public Class SwVisualStudioInstance

    Private Shared ReadOnly Property VisualStudio2017DefaultExeFullPath As String = "C:\Program Files (x86)\Microsoft Visual Studio\2017\Enterprise\Common7\IDE\devenv.exe"
    Private Shared ReadOnly Property CreateVisualStudioInstance As Boolean = False
    Public Shared ReadOnly Property Port As Integer = 55162

    Private Property VisualStudioProcess As Process = Nothing
    Private Property StartupFlags As String = String.Empty
    Private Property IpcChannelObjectPath As String = String.Empty

    Sub New(strStartupFlags As String,
            strIpcChannelObjectPath As String)
        Me.StartupFlags = strStartupFlags
        Me.IpcChannelObjectPath = strIpcChannelObjectPath
    End Sub

    Public Sub InitializeVisualStudioProcess()
        Me.VisualStudioProcess = New Process() With {
            .StartInfo = New ProcessStartInfo With {
                .FileName = VisualStudio2017DefaultExeFullPath,
                .Arguments = Me.StartupFlags
            }
        }
        Me.VisualStudioProcess.Start()
    End Sub

    Public Sub SendIpcCommand(strCommand As String,
                              arrArgs() As String,
                              ByRef strError As String)
        If CreateVisualStudioInstance AndAlso
           (Me.VisualStudioProcess Is Nothing OrElse
            Me.VisualStudioProcess.HasExited) Then
            InitializeVisualStudioProcess()
        End If
        ' The arguments are joined with backticks, so {"a","b"} is sent as "a`b".
        SwIpc.CallIpc(Me.IpcChannelObjectPath, "IpcService", strCommand, String.Join("`", arrArgs), strError)
    End Sub

    Public Sub SendSocketCommand(strCommand As String,
                                 arrArgs() As String,
                                 ByRef strError As String)
        Try
            Dim ipHostInfo As IPHostEntry = Dns.GetHostEntry(Dns.GetHostName())
            ' Only the first address the host name resolves to is used, and the socket's address
            ' family is taken from it.
            Dim address As IPAddress = ipHostInfo.AddressList(0)
            Dim endPoint As IPEndPoint = New IPEndPoint(address, Port)
            Using clientSocket As Socket = New Socket(address.AddressFamily, SocketType.Stream, ProtocolType.Tcp)

                clientSocket.Connect(endPoint)
                ' The payload is the command, a backtick, then the joined arguments. For example,
                ' "Open" with {"x","y"} sends "Open`x`y", and with no arguments it sends "Open`".
                clientSocket.Send(System.Text.Encoding.ASCII.GetBytes(strCommand + "`" + String.Join("`", arrArgs)))
                clientSocket.Shutdown(SocketShutdown.Both)
                clientSocket.Close()
            End Using
        Catch ex As Exception
            ' strError is set only on failure, so on success the caller's value is left unchanged.
            strError = ex.Message
            Exit Sub
        End Try
    End Sub

End Class
