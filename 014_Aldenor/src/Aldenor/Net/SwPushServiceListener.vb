' Runs a single TCP push server that accepts client sockets, keeps them in a shared collection,
' reads their incoming bytes and pushes messages to clients that match a registration.
' StartListenerServer binds the listener and starts a periodic keep-alive broadcast. It then
' accepts sockets until accepting throws ObjectDisposedException, and after that it cancels,
' closes every client and awaits their read tasks. Each accepted client gets a ProcessClientAsync
' task that removes it from the collection when its stream ends or fails. The client collection
' and task list are shared by these tasks under ClientListLock, and writes to one client are
' serialized by a per-client semaphore.
Imports System
Imports System.Data
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Threading.Tasks
Imports Aldenor.Web

Namespace Aldenor.Net


    Public NotInheritable Class SwPushServiceListener

        ''' <summary>
        ''' ExecutionAndPublication means only one instance is ever built, even if several threads
        ''' read Instance first at once; the private constructor leaves Instance as the only way to
        ''' get it.
        ''' </summary>
        Shared ReadOnly _instance As New Lazy(Of SwPushServiceListener)(Function() New SwPushServiceListener, Threading.LazyThreadSafetyMode.ExecutionAndPublication)
        Private PushListener As TcpListener = Nothing
        Private ClientTasks As New List(Of Task)
        Private ReadOnly ClientListLock As New Object
        ''' <summary>
        ''' Keyed by client object identity, and it does not keep a closed client alive; a client's
        ''' semaphore is created on its first send.
        ''' </summary>
        Private ReadOnly ClientWriteLocks As New System.Runtime.CompilerServices.ConditionalWeakTable(Of SwPushServerClient, SemaphoreSlim)

        Public Property ServerEventLog As Diagnostics.EventLog

        Private mvarClientList As New SwPushServerClientCollection

        Private ThreadKeepAlive As Threading.Thread = Nothing
        Private _mvarIsConnected As Boolean = False
        Public Property IsConnected As Boolean
            Get
                Return _mvarIsConnected
            End Get
            Private Set(value As Boolean)
                _mvarIsConnected = value
            End Set
        End Property

        Public Property ClientConnections As SwPushServerClientCollection
            Get
                Return mvarClientList
            End Get
            Private Set(value As SwPushServerClientCollection)
                mvarClientList = value
            End Set
        End Property

        ''' <summary>
        ''' Read by WaitKeepAlive as a number of minutes between broadcasts.
        ''' </summary>
        Public Property KeepAliveInterval As Integer

        Public Shared ReadOnly Property Instance As SwPushServiceListener
            Get
                Return _instance.Value
            End Get
        End Property

        ''' <summary>
        ''' ServerPort -1 marks the port as unset, and StartListenerServer replaces it with 4790.
        ''' </summary>
        Private Sub New()

            ServerEventLog = Nothing
            ServerAddress = String.Empty
            ServerClientAddress = String.Empty
            ServerPort = -1

        End Sub

        ' ----------------------------------------------------------------
        '
        ' WRITE EVENT LOG SECTION
        '
        ' ----------------------------------------------------------------
#Region " WRITE EVENT LOG SECTION "

        ''' <summary>
        ''' Both overloads do nothing when ServerEventLog is Nothing, so logging is optional.
        ''' </summary>
        Public Sub WriteEventLog(ex As Exception)

            If ServerEventLog IsNot Nothing Then
                ServerEventLog.WriteEntry(SwPushGlobals.GetStringFromException(ex))
            End If

        End Sub

        Public Sub WriteEventLog(strMessage As String)

            If ServerEventLog IsNot Nothing Then
                ServerEventLog.WriteEntry(strMessage)
            End If

        End Sub

#End Region

        ' ----------------------------------------------------------------
        '
        ' START AND STOP THE SERVER SECTION
        '
        ' ----------------------------------------------------------------
#Region " START AND STOP THE SERVER SECTION "

        Private TokenSource As CancellationTokenSource = Nothing

        ''' <summary>
        ''' Declared Async Sub, so callers cannot await it, and its exceptions end up in the Catch
        ''' below and are written to the event log instead of reaching the caller.
        ''' </summary>
        Public Async Sub StartListenerServer()

            Try
                ' Calling again stops any earlier listener before binding a new one.
                If PushListener IsNot Nothing Then
                    PushListener.Stop()
                    PushListener = Nothing
                End If

                Dim listenAddress As IPAddress = Nothing
                ' An empty or unparseable address falls back to all interfaces, e.g. "abc" listens
                ' on 0.0.0.0.
                If ServerAddress = String.Empty OrElse Not IPAddress.TryParse(ServerAddress, listenAddress) Then
                    listenAddress = IPAddress.Any
                End If

                ' The default of -1 or any negative port becomes 4790, and the value is written
                ' back so later reads of ServerPort see it.
                If ServerPort < 0 Then
                    ServerPort = 4790
                End If

                PushListener = New TcpListener(listenAddress, ServerPort)
                PushListener.Start()
                If ServerEventLog IsNot Nothing Then ServerEventLog.WriteEntry(String.Format("Server started on Address {0} on Port {1}", listenAddress.ToString, ServerPort))

                ' The local tokenSrc is captured so this run's keep-alive and client tasks keep
                ' using this run's token even if a later start replaces TokenSource.
                Dim tokenSrc As New CancellationTokenSource()
                TokenSource = tokenSrc
                Task.Run(Function() WaitKeepAlive(tokenSrc.Token))

                Do
                    Try
                        Dim tcpClient As TcpClient = Await PushListener.AcceptTcpClientAsync()
                        Dim pushClient As SwPushServerClient = New SwPushServerClient(tcpClient)
                        ' Adding the client and recording its task under one lock keeps the
                        ' collection and task list in step for other threads.
                        SyncLock ClientListLock
                            Me.ClientConnections.Add(pushClient)
                            pushClient.Task = Me.ProcessClientAsync(pushClient, tokenSrc.Token)
                            ClientTasks.Add(pushClient.Task)
                        End SyncLock
                    Catch ex As ObjectDisposedException
                        ' Only ObjectDisposedException ends the loop normally; any other exception
                        ' skips the shutdown steps below.
                        Exit Do
                    End Try
                Loop

                ' Shutdown order matters: cancelling first ends pending reads and the keep-alive
                ' delay, closing the sockets then unblocks anything still reading, and only then
                ' are the tasks awaited.
                tokenSrc.Cancel()
                Dim clientsToClose As List(Of SwPushServerClient) = SnapshotClients()
                For index As Integer = 0 To clientsToClose.Count - 1
                    clientsToClose(index).Close()
                Next

                ' Copied under the lock because each finishing task removes itself from
                ' ClientTasks.
                Dim pendingTasks As Task()
                SyncLock ClientListLock
                    pendingTasks = ClientTasks.ToArray()
                End SyncLock
                Await Task.WhenAll(pendingTasks)
                tokenSrc.Dispose()

            Catch ex As Exception
                If ServerEventLog IsNot Nothing Then
                    ServerEventLog.WriteEntry(String.Format("Exception occurred: {0}{1}{2}", ex.Message, Environment.NewLine, ex.StackTrace))
                End If
            End Try

        End Sub

        Property ServerAddress As String

        Property ServerClientAddress As String

        Property ServerPort As Integer

        ''' <summary>
        ''' A broadcast is sent before the first delay, so clients get a keep-alive right after
        ''' start; cancelling during the delay throws TaskCanceledException and ends the loop.
        ''' </summary>
        Private Async Function WaitKeepAlive(token As CancellationToken) As Task
            While Not token.IsCancellationRequested
                Me.BroadcastKeepAlive()
                Try
                    Await Task.Delay(TimeSpan.FromMinutes(KeepAliveInterval), token)
                Catch ex As TaskCanceledException
                    Exit While
                End Try
            End While
        End Function

        ''' <summary>
        ''' Returns a copy so callers can iterate and await sends without holding ClientListLock
        ''' while the collection changes.
        ''' </summary>
        Private Function SnapshotClients() As List(Of SwPushServerClient)
            Dim clients As New List(Of SwPushServerClient)
            SyncLock ClientListLock
                For index As Integer = 0 To Me.ClientConnections.Count - 1
                    clients.Add(Me.ClientConnections(index))
                Next
            End SyncLock
            Return clients
        End Function

        ''' <summary>
        ''' Async Sub, so WaitKeepAlive does not wait for it and slow sends do not push back the
        ''' next interval; one message object is reused for every client.
        ''' </summary>
        Private Async Sub BroadcastKeepAlive()

            Dim msg As SwPushMessage = SwPushMessageData.CreatePushMessage(SwPushType.KeepAlive, String.Empty)

            Dim clients As List(Of SwPushServerClient) = SnapshotClients()
            For index As Integer = 0 To clients.Count - 1
                Try
                    ' Goes through the identifier lookup in SendPushMessage rather than writing to
                    ' this client directly.
                    Await Me.SendPushMessage(clients(index).RegistrationInfo, msg)
                Catch ex As IndexOutOfRangeException

                End Try
            Next

        End Sub

        ''' <summary>
        ''' Reads until ReadAsync returns 0 (peer closed), the token is cancelled or any error
        ''' occurs; every exception is swallowed, and Finally always closes the socket and
        ''' deregisters the client.
        ''' </summary>
        Private Async Function ProcessClientAsync(client As SwPushServerClient, cancel As CancellationToken) As Task

            Try
                Using networkStream As NetworkStream = client.TcpClient.GetStream()

                    ' The buffer is sized to the socket's receive buffer and reused, so only the
                    ' first intBytesRead bytes of each read are valid.
                    Dim byteBuffer As Byte() = New Byte(client.TcpClient.ReceiveBufferSize - 1) {}
                    Dim intBytesRead As Integer = 1

                    While intBytesRead > 0

                        intBytesRead = Await networkStream.ReadAsync(byteBuffer, 0, byteBuffer.Length, cancel)
                        ' Also called with a count of 0 on the final read before the loop ends.
                        Dim rc As Boolean = Await client.ProcessMessages(byteBuffer, intBytesRead)

                    End While

                End Using

            Catch ex As OperationCanceledException
            Catch ex As ObjectDisposedException
            Catch ex As Global.System.IO.IOException
            Catch ex As Exception
            Finally
                client.TcpClient.Close()
                SyncLock ClientListLock
                    ClientConnections.Remove(client)
                    ClientTasks.Remove(client.Task)
                End SyncLock
            End Try

        End Function

        ''' <summary>
        ''' Returns each matched client's registration mapped to whether its write succeeded, or an
        ''' empty dictionary when nothing matches.
        ''' </summary>
        Public Async Function SendPushMessage(regInfo As SwPushRegistrationResponse, msg As SwPushMessage) As Task(Of Dictionary(Of SwPushRegistrationResponse, Boolean))

            Dim result As Dictionary(Of SwPushRegistrationResponse, Boolean) = New Dictionary(Of SwPushRegistrationResponse, Boolean)

            Dim searchResult As SwPushServerClientCollection = Nothing
            SyncLock ClientListLock
                searchResult = Me.ClientConnections.FindByIdentifier(regInfo, False)
            End SyncLock

            If searchResult IsNot Nothing AndAlso searchResult.Count > 0 Then
                For index As Integer = 0 To searchResult.Count - 1
                    Dim retVal As Boolean = Await Me.SendByteDataToClient(client:=searchResult(index), msg:=msg)
                    result.Add(searchResult(index).RegistrationInfo, retVal)
                Next
            End If

            Return result

        End Function

        ''' <summary>
        ''' Sends a serialized object to a client
        ''' </summary>
        Public Async Function SendSerializedObjectToClient(Of T)(regInfo As SwPushRegistrationResponse, eType As SwPushType, obj As T) As Task(Of Dictionary(Of SwPushRegistrationResponse, Boolean))

            Dim result As Dictionary(Of SwPushRegistrationResponse, Boolean) = New Dictionary(Of SwPushRegistrationResponse, Boolean)

            Dim searchResult As SwPushServerClientCollection = Nothing
            SyncLock ClientListLock
                searchResult = Me.ClientConnections.FindByIdentifier(regInfo, False)
            End SyncLock

            ' Convert the object to a serialized string first
            Dim strSerializedString As String = SwPushMessageData.SerializeObject(Of T)(obj)
            ' A new push message is built for each matched client from the one serialized string.
            If searchResult IsNot Nothing AndAlso searchResult.Count > 0 Then
                For index As Integer = 0 To searchResult.Count - 1
                    Dim retVal As Boolean = Await Me.SendByteDataToClient(client:=searchResult(index), msg:=SwPushMessageData.CreatePushMessage(eType, strSerializedString))
                    result.Add(searchResult(index).RegistrationInfo, retVal)
                Next
            End If

            Return result

        End Function

        ''' <summary>
        ''' Returns False on any failure, so callers see a failed send as a value rather than an
        ''' exception.
        ''' </summary>
        Private Async Function SendByteDataToClient(client As SwPushServerClient, msg As SwPushMessage) As Task(Of Boolean)

            Dim result As Dictionary(Of SwPushRegistrationResponse, Boolean) = New Dictionary(Of SwPushRegistrationResponse, Boolean)

            Dim strErr As String = String.Empty

            Try
                Dim SslStream As NetworkStream = client.TcpClient.GetStream()
                Dim byteMessage As Byte() = msg.ToByteArray(strErr, True)
                ' GetValue creates the semaphore at most once per client, and its count of 1 lets
                ' only one write run at a time, so keep-alives and sends to the same client do not
                ' interleave their bytes.
                Dim writeLock As SemaphoreSlim = ClientWriteLocks.GetValue(client, Function(c) New SemaphoreSlim(1, 1))
                Await writeLock.WaitAsync()
                Try
                    Await SslStream.WriteAsync(byteMessage, 0, byteMessage.Length)
                    Await SslStream.FlushAsync()
                Finally
                    ' Released in Finally so a failed write does not block every later send to
                    ' this client.
                    writeLock.Release()
                End Try
                Return True

            Catch ex As Exception
                Return False
            End Try

        End Function

#End Region

    End Class

End Namespace
