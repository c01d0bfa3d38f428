' Data contract for a push registration request carrying account numbers, a registration ID and a
' server address and port. ServerPort starts at -1, and IsReference makes the serializer write
' object-identity attributes.
Imports System.Runtime.Serialization

Namespace Aldenor.Net
<DataContract(IsReference:=True)>
Public Class SwPushRegistrationRequest

    <DataMember()> Public CustomerAccountNumber As Integer = 0
    <DataMember()> Public UserAccountNumber As Integer = 0
    <DataMember()> Public RegistrationID As String = String.Empty
    <DataMember()> Public ServerAddress As String = String.Empty
    <DataMember()> Public ServerPort As Integer = -1

    Public Sub New()
    End Sub

End Class
End Namespace
