#Region " Imports "

Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Ipc

#End Region
Public Class SwIpc

#Region " Public Events "

#End Region

#Region " Properties "

#End Region

#Region " Methods "

    Public Shared Sub RegisterIpc(
        strChannelName As String,
        typeIpcService As Type,
        strObjectUri As String)

        Dim Channel As New IpcChannel(strChannelName)
        ChannelServices.RegisterChannel(Channel, False)
        ' In Singleton mode one server object instance answers every client call made to this URI.
        RemotingConfiguration.RegisterWellKnownServiceType(typeIpcService,
                                                           strObjectUri,
                                                           WellKnownObjectMode.Singleton)
    End Sub

    Public Shared Sub UnregisterIpc()
        Dim channel As IChannel
        ' An IpcChannel built from a port name keeps the default channel name "ipc", so this
        ' lookup finds the channel whatever strChannelName was passed to RegisterIpc.
        channel = ChannelServices.GetChannel("ipc")
        ChannelServices.UnregisterChannel(channel)
    End Sub

    Public Shared Function CallIpc(
        strChannelObjectPath As String,
        strCommand As String,
        strParameters As String,
        ByRef strError As String) As String

        Try
            Dim obj As ISwIpcService
            ' GetObject only builds a proxy; a missing server shows up when IpcCalled runs, and
            ' the Catch turns that into strError.
            obj = CType(Activator.GetObject(GetType(ISwIpcService), "ipc://" & strChannelObjectPath), ISwIpcService)
            Return obj.IpcCalled(strCommand, strParameters)

        Catch ex As Exception
            ' strError is assigned only on failure, so a caller checking it should clear it before
            ' the call.
            strError = ex.Message
            Return String.Empty
        End Try

    End Function

    ' Process1/SwIpc
    Public Shared Function CallIpc(
        strChannelName As String,
        strObjectUri As String,
        strCommand As String,
        strParameters As String,
        ByRef strError As String) As String

        Return CallIpc(strChannelName & "/" & strObjectUri, strCommand, strParameters, strError)

    End Function

#End Region

#Region " Private and Protected Methods "
#End Region

#Region " Inner Classes "

    Public MustInherit Class SwIpcService
        Inherits MarshalByRefObject
        Implements ISwIpcService

        ''' <summary>
        ''' Remote callers invoke IpcCalled, and the Implements clause maps that call to this
        ''' method.
        ''' </summary>
        Public MustOverride Function CallIpc(
            strCommand As String,
            strParameters As String) As String Implements ISwIpcService.IpcCalled

    End Class

    Public Interface ISwIpcService

        Function IpcCalled(
            strCommand As String,
            strParameters As String) As String

    End Interface
#End Region

End Class
