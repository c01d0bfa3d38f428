' Declares the WCF contract for a push service: registering a client by ID, acknowledging
' messages, sending messages and command replies, and answering TzMessage calls, with each
' exchanged type listed as known to the serializer.
Imports System.ServiceModel
Imports System.Runtime.Serialization

Namespace Aldenor.Net

    <ServiceContract()>
    <ServiceKnownType(GetType(SwPushRegistrationRequest))>
    <ServiceKnownType(GetType(SwPushRegistrationResponse))>
    <ServiceKnownType(GetType(SwPushTzCommand))>
    <ServiceKnownType(GetType(SwPushMessageData))>
    Public Interface ISwWcfPushService

        <OperationContract()>
        Function RegisterForNotifications(intClientID As Integer) As SwPushRegistrationRequest

        <OperationContract()>
        Sub MarkMessageAsReceived(strMessageID As String)

        <OperationContract()>
        Sub SendMessageToUser(ByVal regInfo As SwPushRegistrationResponse, ByVal message As SwPushMessageData)

        ''' <summary>
        ''' The Name setting fixes the operation's name on the wire, so renaming the method in code
        ''' leaves what clients call unchanged.
        ''' </summary>
        <OperationContract(Name:="TzMessage")>
        Function TzMessage(ByVal intCustomerAccountNumber As Integer, ByVal gpd As String) As String

        <OperationContract()>
        Sub ReceivedCustomerClientResponse(ByVal regInfo As SwPushRegistrationResponse, strCommandID As String, strData As String)

    End Interface

    ''' <summary>
    ''' Under a DataContract, only members marked EnumMember serialize, so a new push kind needs the
    ''' attribute before it can be sent.
    ''' </summary>
    <DataContract(Name:="SwPushType")>
    Public Enum SwPushType
        <EnumMember()> KeepAlive = 1
        <EnumMember()> RegistrationComplete = 2
        <EnumMember()> Message = 3
        <EnumMember()> DataObject = 4
        <EnumMember()> TzCommand = 5
    End Enum

End Namespace
