' Runs a minimal SMTP server on loopback port 2525 that accepts whatever a client sends and
' records it. The constructor starts the listener and a background thread running Serve, which
' handles one connection at a time, answers each command with 250 and stores a message once the
' lone "." after DATA arrives. Mails hands out a copy of the stored list under the same lock Serve
' uses, and Dispose stops the listener so the blocked accept fails and the thread ends.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' An SMTP server on 127.0.0.1:2525, the relay the service settings name: it accepts every mail and keeps its envelope
''' and text.
''' </summary>
Friend Class SmtpSink
    Implements IDisposable

    Private ReadOnly mvarListener As New TcpListener(IPAddress.Loopback, 2525)
    ''' <summary>
    ''' Each entry is one message: the command lines received since the previous message ended, the
    ''' DATA line, then the body lines without the closing dot.
    ''' </summary>
    Private ReadOnly mvarMails As New List(Of String)

    Public Sub New()
        mvarListener.Start()
        Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Public ReadOnly Property Mails As List(Of String)
        Get
            SyncLock mvarMails
                Return mvarMails.ToList()
            End SyncLock
        End Get
    End Property

    Private Sub Serve()
        Try
            Do
                Try
                    ' A second client waits in the backlog until this session ends.
                    Using client As TcpClient = mvarListener.AcceptTcpClient()
                        Dim reader As New StreamReader(client.GetStream())
                        Dim writer As New StreamWriter(client.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
                        Dim sbMail As New StringBuilder
                        writer.WriteLine("220 localhost")
                        Dim strLine As String = reader.ReadLine()
                        While strLine IsNot Nothing AndAlso Not strLine.StartsWith("QUIT", StringComparison.OrdinalIgnoreCase)
                            sbMail.AppendLine(strLine)
                            If strLine.StartsWith("DATA", StringComparison.OrdinalIgnoreCase) Then
                                writer.WriteLine("354 end with .")
                                strLine = reader.ReadLine()
                                While strLine IsNot Nothing AndAlso strLine <> "."
                                    sbMail.AppendLine(strLine)
                                    strLine = reader.ReadLine()
                                End While
                                SyncLock mvarMails
                                    mvarMails.Add(sbMail.ToString())
                                End SyncLock
                                sbMail.Clear()
                            End If
                            ' Any command, known or not, gets 250; after DATA this also
                            ' acknowledges the stored message.
                            writer.WriteLine("250 OK")
                            strLine = reader.ReadLine()
                        End While
                        writer.WriteLine("221 bye")
                    End Using
                Catch ex As IOException
                End Try
            Loop
        Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mvarListener.Stop()
    End Sub
End Class
