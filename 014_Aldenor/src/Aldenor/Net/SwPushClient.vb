' Keeps a client connected to a push notification server over TCP, reconnecting with a bounded
' retry count and delivering decoded messages as events. Callers construct it with the WCF service
' address, call Initialize to register and learn the listener address, hook the events, then call
' OpenConnection. StartConnecting loops over Open, which connects and starts the asynchronous
' receive loop and a keep-alive watchdog. The receive loop and the watchdog share
' LastMessageOrKeepAlive. The watchdog restarts StartConnecting when no traffic has arrived for
' too long. CurrentRetryCount is updated under objLock because the retry loop and Open both change
' it from thread-pool threads.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Web.Script.Serialization

Namespace Aldenor.Net
Public Class SwPushClient
    Inherits SwPushClientBase

#Region "Events"
    Public Event OnConnect()
    Public Event OnMessageReceived(incomingMessage As SwPushMessageData)
    Public Event OnDisconnect()
    Public Event OnReconnectExceeded()
    Public Event OnExceptionCaught(strLocation As String, ex As System.Exception)
#End Region

    ''' <summary>
    ''' Stamped in UTC on connect and for each split message; WaitKeepAlive compares against it to
    ''' detect a silent connection.
    ''' </summary>
    Dim LastMessageOrKeepAlive As DateTime = Nothing

#Region "Properties"

    Public Property MaximumReconnectRetries As Int32 = 30

    Public Property ReconnectInterval As Int32 = 60

    Private CurrentRetryCount As Int32 = 0

    Private KeepAliveMinutesInterval As Int32 = 5

    Private KeepAliveRetryDelay As Int32 = 5


    Private mvarRegistrationID As String = String.Empty
    Public Property RegistrationID As String
        Get
            Return mvarRegistrationID
        End Get
        Private Set(value As String)
            mvarRegistrationID = value
        End Set
    End Property

    ''' <summary>
    ''' This is the request that is sent to the designated wcf service
    ''' </summary>
    Public Property RegistrationRequest As SwPushRegistrationRequest = Nothing

    Public Property RegistrationInfo As SwPushRegistrationResponse = Nothing

    Public Property WcfServiceAddress As String = String.Empty

    Public Property WcfServicePort As Int32 = 4700

    ''' <summary>
    ''' Sometimes services need this, sometimes not.
    ''' </summary>
    Public Property CustomerAccountNumber As Int32 = 0

    Public Property SwPushWcfClient As SwPushWcfClientHelper = Nothing

    Dim TcpClient As TcpClient = Nothing

    Dim TokenSource As CancellationTokenSource = Nothing

    Dim ThreadKeepAlive As Thread = Nothing

    Dim objLock As New Object

    ''' <summary>
    ''' Incoming bytes are appended here across reads, and the whole list goes to the splitter after
    ''' each read, so one message may span several reads.
    ''' </summary>
    Private Received As List(Of Byte) = New List(Of Byte)

#End Region

    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The WCF helper and the base ServerAddress/ServerPort start with the same values; Initialize
    ''' later replaces the server endpoint with the one returned by registration.
    ''' </summary>
    Sub New(strWcfServiceAddress As String, intWcfServicePort As Int32)
        MyBase.New()

        SwPushWcfClient = New SwPushWcfClientHelper(strWcfServiceAddress, intWcfServicePort, False)

        ServerAddress = strWcfServiceAddress
        ServerPort = intWcfServicePort

    End Sub

    ''' <summary>
    ''' Must run before OpenConnection, because it sets ServerAddress and ServerPort from the
    ''' registration request that Open connects to.
    ''' </summary>
    Public Sub Initialize(intClientID As Int32)
        RegistrationRequest = SwPushWcfClient.RegisterForNotifications(intClientID)

        RegistrationInfo = New SwPushRegistrationResponse
        RegistrationInfo.UpdateFromRequest(RegistrationRequest, 0)

        '' CALLING ROUTINE NEEDS TO HOOK INTO THE EVENTS
        ConfigureNotificationConnection(RegistrationRequest.ServerAddress, RegistrationRequest.ServerPort)

    End Sub

#Region "Private methods"
    Private Sub OnException(strLocation As String, ex As System.Exception)

    End Sub

    Public Sub ConfigureNotificationConnection(strListenerIPAddress As String, intListenerPort As Int32)
        ServerAddress = strListenerIPAddress
        ServerPort = intListenerPort
    End Sub

    Public Sub OpenConnection()
        Task.Run(Sub() Me.StartConnecting())
    End Sub


    ''' <summary>
    ''' Returns True only after a successful connect; an unparsable or empty address, or any caught
    ''' exception, falls through and returns False, the default for a VB Boolean function.
    ''' </summary>
    Protected Overrides Function Open() As Boolean

        Dim ipAddr As IPAddress = Nothing

        If ServerAddress <> String.Empty AndAlso IPAddress.TryParse(ServerAddress, ipAddr) Then

            If ServerPort <= 0 Then ServerPort = 4789

            Try


                TcpClient = New TcpClient()

                TcpClient.Connect(ipAddr, ServerPort)

                IsConnected = True

                LastMessageOrKeepAlive = DateTime.UtcNow

                RaiseEvent OnConnect()

                SyncLock objLock
                    CurrentRetryCount = 0
                End SyncLock

                ' This is an Async Sub, so it returns at its first pending read and Open can
                ' report success while receiving continues in the background.
                ConnectAndReceiveData()

                Return True

            Catch ex As System.ObjectDisposedException
                Me.Close()

            Catch ex As SocketException
                ' A socket failure only resets the client without raising OnDisconnect, so a
                ' refused connection during retries stays quiet.
                ResetConnection()

            Catch ex As System.Exception
                Me.Close()

            End Try
        Else

        End If
    End Function


    Protected Overrides Sub Close()
        ResetConnection()

        RaiseEvent OnDisconnect()
    End Sub

    ''' <summary>
    ''' Cancelling the token ends any pending retry delay in StartConnecting and the watchdog's
    ''' delay, so neither reconnects; unlike Close, OnDisconnect is not raised.
    ''' </summary>
    Public Sub CloseConnection()

        Try
            TokenSource.Cancel()
        Catch ex As Exception

        End Try

        ResetConnection()

    End Sub

    Private Sub ResetConnection()
        mvarIsConnected = False

        Try

            TcpClient.Close()
        Catch ex As Exception

        End Try

        TcpClient = Nothing

    End Sub

    ''' <summary>
    ''' A fresh CancellationTokenSource per run means a previous CloseConnection cancellation does
    ''' not block a later reconnect.
    ''' </summary>
    Private Async Sub StartConnecting()

        Dim Connected As Boolean = False

        TokenSource = New CancellationTokenSource

        SyncLock objLock
            CurrentRetryCount = 0
        End SyncLock

        ' Using <= allows MaximumReconnectRetries + 1 attempts: with 30, after 30 failures the
        ' count is 30 and a 31st attempt still runs; if it also fails the count becomes 31 and the
        ' loop ends.
        While Not TokenSource.IsCancellationRequested AndAlso CurrentRetryCount <= MaximumReconnectRetries
            Connected = Await Task.Run(Function() Open())

            If Not Connected Then

                SyncLock objLock
                    CurrentRetryCount += 1
                End SyncLock

                Try
                    Await Task.Delay(TimeSpan.FromSeconds(ReconnectInterval), TokenSource.Token)
                Catch ex As System.Threading.Tasks.TaskCanceledException
                    Exit While
                End Try

            Else
                Exit While
            End If

        End While

        ' After a successful Open the count was reset to 0, so the event fires only when retries
        ' ran out, or when a cancel arrived with the count already at the limit.
        If CurrentRetryCount >= MaximumReconnectRetries Then
            RaiseEvent OnReconnectExceeded()
        End If

    End Sub

    Private Async Sub ConnectAndReceiveData()

        Dim readData As Int32 = 0

        Try
            '' START CONNECTION MONITOR
            Task.Run(Function() Me.WaitKeepAlive(TokenSource.Token))

            Dim TcpStream As NetworkStream = TcpClient.GetStream()

            ' A zero-byte read means the server closed the stream; the loop then exits without
            ' calling Close, so OnDisconnect is not raised on that path.
            While TcpClient.Connected

                Dim bytes(TcpClient.ReceiveBufferSize - 1) As Byte

                readData = Await TcpStream.ReadAsync(bytes, 0, bytes.Length)

                If readData > 0 Then

                    Received.AddRange(bytes.Take(readData))

                    Dim dictMessages As Dictionary(Of Int32, List(Of Byte)) = SwPushGlobals.SplitArrayToSwPushMessages(Received)

                    If dictMessages.Count > 0 Then
                        For Each kvp As KeyValuePair(Of Int32, List(Of Byte)) In dictMessages
                            Dim strMsgErr As String = String.Empty

                            ' Each entry returned by the splitter is checked for completeness, and
                            ' any decoding error leaves strMsgErr non-empty so that no event is
                            ' raised for that entry.
                            If SwPushMessage.IsMessageComplete(kvp.Value) Then

                                Dim swMessage As SwPushMessage = SwPushMessage.FromByteArray(kvp.Value.ToArray, strMsgErr)

                                If strMsgErr = String.Empty Then
                                    Dim swPushData As SwPushMessageData = New SwPushMessageData(swMessage.JElement, strMsgErr)

                                    If strMsgErr = String.Empty Then
                                        RaiseEvent OnMessageReceived(swPushData)
                                    End If
                                End If
                            End If

                            ' Every entry refreshes the timestamp, including incomplete or
                            ' undecodable ones, so any received traffic keeps the watchdog from
                            ' reconnecting.
                            LastMessageOrKeepAlive = DateTime.UtcNow

                        Next
                    End If
                Else
                    Exit While

                End If

            End While

        Catch ex As System.ObjectDisposedException
            Me.Close()
        Catch ex As System.Exception
            Me.Close()
        End Try

    End Sub

    Private Async Function WaitKeepAlive(token As CancellationToken) As Task

        While Not token.IsCancellationRequested
            ' The check and the sleep both use KeepAliveRetryDelay (5 minutes); with the last
            ' traffic at minute 0, a check at minute 5 plus a little finds just over 5 minutes and
            ' forces a reconnect.
            If DateTime.UtcNow.Subtract(LastMessageOrKeepAlive).TotalMinutes > Me.KeepAliveRetryDelay Then

                Close()

                ' StartConnecting replaces TokenSource, so this watchdog exits and the new
                ' connection starts its own watchdog.
                Await Task.Run(AddressOf Me.StartConnecting)

                Exit While
            Else
                Try
                    Await Task.Delay(TimeSpan.FromMinutes(Me.KeepAliveRetryDelay), token)
                Catch ex As System.Threading.Tasks.TaskCanceledException
                    Exit While
                End Try
            End If

        End While

    End Function

    ''' <summary>
    ''' Writes only while connected; the method is fire-and-forget and any write failure is caught
    ''' without being reported to the caller.
    ''' </summary>
    Public Async Sub SendMessageToServer(msg As SwPushMessageData)

        Dim strMsgErr As String = String.Empty

        If TcpClient IsNot Nothing AndAlso TcpClient.Connected Then

            Try

                Dim TcpStream As NetworkStream = TcpClient.GetStream

                Dim serializer As JavaScriptSerializer = New JavaScriptSerializer

                Dim swMessage As SwPushMessage = SwPushMessageData.CreatePushMessage(msg.PushType, msg.PushData)

                Dim bytes As Byte() = swMessage.ToByteArray(strMsgErr, True)

                Await TcpStream.WriteAsync(bytes, 0, bytes.Length)

                Await TcpStream.FlushAsync()

            Catch ex As Exception

            End Try

        End If

    End Sub

#End Region


End Class

End Namespace
