' Frames and parses a length-prefixed JSON push protocol over TCP, and provides a WCF client used
' to register for notifications. Outgoing data becomes a {"type","data"} JObject through
' CreatePushMessage, then bytes through ToByteArray. Incoming bytes collect in each
' SwPushServerClient's buffer, are cut into whole frames by SplitArrayToSwPushMessages, parsed by
' FromByteArray and read back by the SwPushMessageData constructor. The framing and payload code
' reports failure through a ByRef error string instead of throwing. A client's RegistrationInfo,
' set from a RegistrationComplete frame, is what FindByIdentifier matches against.
Imports System.Net.Sockets
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports System.Threading.Tasks
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace Aldenor.Net

    ''' <summary>
    ''' One push frame on the wire: a 4-byte little-endian length, then that many bytes of UTF-8 JSON.
    ''' </summary>
    Public Class SwPushMessage
        Public Property JElement As JObject

        Public Sub New(jElem As JObject)
            JElement = jElem
        End Sub

        Public Function ToByteArray(ByRef strError As String, boolIncludeLength As Boolean) As Byte()
            Try
                ' Serializes the JSON without indentation, so the byte count depends only on the
                ' content.
                Dim bytesJson As Byte() = Text.Encoding.UTF8.GetBytes(JElement.ToString(Formatting.None))
                If Not boolIncludeLength Then Return bytesJson
                ' The prefix counts only the JSON bytes, not itself, and uses BitConverter's
                ' native byte order. Example: {"type":1,"data":""} is 20 bytes, which gives a
                ' 24-byte frame starting 20,0,0,0 on a little-endian machine.
                Return BitConverter.GetBytes(bytesJson.Length).Concat(bytesJson).ToArray
            Catch ex As Exception
                strError = ex.Message
                ' Callers tell failure by strError, which is only set here and never cleared.
                Return New Byte() {}
            End Try
        End Function

        Public Shared Function IsMessageComplete(bytes As List(Of Byte)) As Boolean
            ' True once the buffer holds the 4-byte prefix and at least the number of JSON bytes
            ' that it announces; bytes of a following frame may come after.
            Return bytes.Count >= 4 AndAlso bytes.Count >= 4 + BitConverter.ToInt32(bytes.ToArray, 0)
        End Function

        Public Shared Function FromByteArray(bytes As Byte(), ByRef strError As String) As SwPushMessage
            Try
                ' bytes must start with the length prefix, as the frames from
                ' SplitArrayToSwPushMessages do. A buffer shorter than 4 + length throws, which is
                ' reported through strError with Nothing returned.
                Dim intLength As Integer = BitConverter.ToInt32(bytes, 0)
                Return New SwPushMessage(JObject.Parse(Text.Encoding.UTF8.GetString(bytes, 4, intLength)))
            Catch ex As Exception
                strError = ex.Message
                Return Nothing
            End Try
        End Function
    End Class

    <DataContract()>
    Public Class SwPushMessageData
        ''' <summary>
        ''' Sent as its integer value, which is what CreatePushMessage writes and the JObject
        ''' constructor casts back.
        ''' </summary>
        <DataMember()> Public PushType As SwPushType
        <DataMember()> Public PushData As String = String.Empty

        Public Sub New()
        End Sub

        Public Sub New(eType As SwPushType, strData As String)
            PushType = eType
            PushData = strData
        End Sub

        Public Sub New(jElem As JObject, ByRef strError As String)
            Try
                ' Reads the keys that CreatePushMessage writes. If a read throws, strError is set
                ' and the fields keep whatever they held at that point.
                PushType = CType(CInt(jElem("type")), SwPushType)
                PushData = CStr(jElem("data"))
            Catch ex As Exception
                strError = ex.Message
            End Try
        End Sub

        Public Shared Function CreatePushMessage(eType As SwPushType, strData As String) As SwPushMessage
            ' Builds the JSON shape that the JObject constructor above reads back: the enum's
            ' integer under "type" and the text under "data".
            Return New SwPushMessage(New JObject(New JProperty("type", CInt(eType)), New JProperty("data", strData)))
        End Function

        Public Shared Function SerializeObject(Of T)(obj As T) As String
            Return JsonConvert.SerializeObject(obj)
        End Function
    End Class

    <DataContract()>
    Public Class SwPushTzCommand
    End Class

    Public Class SwPushGlobals
        Public Shared Function GetStringFromException(ex As Exception) As String
            Dim sb As New Text.StringBuilder
            While ex IsNot Nothing
                ' Walks the InnerException chain from the outer exception inward, appending the
                ' message and then the stack trace at each level.
                sb.AppendLine(ex.Message).AppendLine(ex.StackTrace)
                ex = ex.InnerException
            End While
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Takes every complete frame off the front of listBytes; an unfinished frame stays for the next read.
        ''' </summary>
        Public Shared Function SplitArrayToSwPushMessages(listBytes As List(Of Byte)) As Dictionary(Of Int32, List(Of Byte))
            Dim dict As New Dictionary(Of Int32, List(Of Byte))
            While SwPushMessage.IsMessageComplete(listBytes)
                Dim intFrame As Integer = 4 + BitConverter.ToInt32(listBytes.ToArray, 0)
                ' Keys are 0, 1, 2 and so on, in arrival order. Example: a prefix of 5, 5 JSON
                ' bytes and 3 bytes of the next prefix yield one 9-byte frame under key 0 and
                ' leave those 3 bytes in listBytes.
                dict.Add(dict.Count, listBytes.GetRange(0, intFrame))
                listBytes.RemoveRange(0, intFrame)
            End While
            Return dict
        End Function
    End Class

    ''' <summary>
    ''' A client connection held by SwPushServiceListener; a RegistrationComplete frame from the client sets RegistrationInfo.
    ''' </summary>
    Public Class SwPushServerClient
        Public Property TcpClient As TcpClient
        Public Property Task As Task
        Public Property RegistrationInfo As New SwPushRegistrationResponse
        ''' <summary>
        ''' Holds bytes received but not yet framed; a partial frame stays here between calls to
        ''' ProcessMessages.
        ''' </summary>
        Private Received As New List(Of Byte)

        Public Sub New(client As TcpClient)
            TcpClient = client
        End Sub

        Public Sub Close()
            TcpClient.Close()
        End Sub

        Public Function ProcessMessages(byteBuffer As Byte(), intBytesRead As Integer) As Task(Of Boolean)
            Received.AddRange(byteBuffer.Take(intBytesRead))
            For Each kvp In SwPushGlobals.SplitArrayToSwPushMessages(Received)
                Dim strError As String = String.Empty
                Dim msg As SwPushMessage = SwPushMessage.FromByteArray(kvp.Value.ToArray, strError)
                ' A frame that fails to parse is skipped, and the loop goes on with the next one.
                If strError <> String.Empty Then Continue For
                Dim data As New SwPushMessageData(msg.JElement, strError)
                If strError = String.Empty AndAlso data.PushType = SwPushType.RegistrationComplete Then
                    ' Only a RegistrationComplete frame replaces RegistrationInfo; its data string
                    ' is itself JSON for SwPushRegistrationResponse.
                    RegistrationInfo = JsonConvert.DeserializeObject(Of SwPushRegistrationResponse)(data.PushData)
                End If
            Next
            ' The work runs synchronously, so the returned task is already complete with True.
            Return Global.System.Threading.Tasks.Task.FromResult(True)
        End Function
    End Class

    Public Class SwPushServerClientCollection
        Inherits List(Of SwPushServerClient)

        Public Function FindByIdentifier(regInfo As SwPushRegistrationResponse, boolMatchSingleUser As Boolean) As SwPushServerClientCollection
            Dim result As New SwPushServerClientCollection
            If regInfo Is Nothing Then Return result
            ' ToArray takes a snapshot, so clients added or removed during matching do not break
            ' the loop; clients with no RegistrationInfo are skipped.
            For Each client In Me.ToArray
                If client.RegistrationInfo IsNot Nothing AndAlso regInfo.IsUser(client.RegistrationInfo, boolMatchSingleUser) Then result.Add(client)
            Next
            Return result
        End Function
    End Class

    ''' <summary>
    ''' WCF client of ISwWcfPushService at net.tcp://address:port/SwWcfPushService.
    ''' </summary>
    Public Class SwPushWcfClientHelper
        Private mFactory As ChannelFactory(Of ISwWcfPushService)

        Public Sub New(strAddress As String, intPort As Integer, boolSecure As Boolean)
            Dim binding As New NetTcpBinding(If(boolSecure, SecurityMode.Transport, SecurityMode.None))
            mFactory = New ChannelFactory(Of ISwWcfPushService)(binding, New EndpointAddress(String.Format("net.tcp://{0}:{1}/SwWcfPushService", strAddress, intPort)))
        End Sub

        Public Function RegisterForNotifications(intClientID As Integer) As SwPushRegistrationRequest
            ' Opens a new channel for each call and closes it in Finally, whether the call returns
            ' or throws.
            Dim channel As ISwWcfPushService = mFactory.CreateChannel()
            Try
                Return channel.RegisterForNotifications(intClientID)
            Finally
                CType(channel, IClientChannel).Close()
            End Try
        End Function
    End Class

End Namespace
