' Newtonsoft.Json payloads for push messages. The base class carries the recipient's registration,
' customer and user numbers under the short names tor, toc and tou, and SwPushNotification adds
' the message text as msg. Required.Always makes deserialization throw when any of these names is
' missing.
Imports Newtonsoft.Json

Namespace Aldenor.Net
<JsonObject()>
Public Class SwPushMessageDataObjectBase

    <JsonProperty(PropertyName:="tor", Required:=Required.Always)>
    Public ToRegistrationID As String = String.Empty

    <JsonProperty(PropertyName:="toc", Required:=Required.Always)>
    Public ToCustomerAcctNum As Integer = 0

    <JsonProperty(PropertyName:="tou", Required:=Required.Always)>
    Public ToUserAcctNum As Integer = 0

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Serializes the runtime object, so a SwPushNotification includes msg; the type argument does
    ''' not change the output.
    ''' </summary>
    Public Function Serialize(Of T)() As String
        Return JsonConvert.SerializeObject(Me)
    End Function

    Public Shared Function Deserialize(Of T)(strObject As String) As T
        Return JsonConvert.DeserializeObject(Of T)(strObject)
    End Function

End Class

<JsonObject(MemberSerialization:=MemberSerialization.OptIn)>
Public Class SwPushNotification
    Inherits SwPushMessageDataObjectBase

    <JsonProperty(PropertyName:="msg", Required:=Required.Always)>
    Public MessageData As String

    Public Sub New()
    End Sub

End Class
End Namespace
