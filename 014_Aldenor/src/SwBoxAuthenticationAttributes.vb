' Holds a token response for a cloud account and exposes it through the shared authentication
' interface. The access token, refresh token, token type and lifetime in seconds are read from
' their JSON names. Setting the lifetime stamps the current time, and each read of the expiry date
' adds the lifetime to that stamp. Assigning an expiry directly clears the stamp, so the assigned
' text is returned unchanged. The event-args type hands a token set to handlers.
Imports AldenorCore
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

<DataContract()>
Public Class SwBoxAuthenticationAttributes
    Implements ISwCloudAuthenticationAttributes

    <DataMember(Name:="access_token", IsRequired:=True)>
    Private Property mvarAccessToken As String = String.Empty

    <DataMember(Name:="expires_in", IsRequired:=True)>
    Public Property ExpiresIn As Integer
        Get
            Return mvarExpiresIn
        End Get
        Set(value As Integer)
            mvarExpiresIn = value
            ' The stamp keeps only hours and minutes, so seconds are lost: a lifetime of 3600 set
            ' at 10:15:59 gives an expiry of 11:15. During deserialization this setter runs, so
            ' the stamp records load time.
            mvarCreateTime = Now.ToString("MM/dd/yyyy H:mm", System.Globalization.CultureInfo.InvariantCulture)
        End Set
    End Property

    Private Property mvarExpiresIn As Integer = 0

    <DataMember(Name:="restricted_to", IsRequired:=False)>
    Private Property mvarRestrictedTo As String = String.Empty

    <DataMember(Name:="token_type", IsRequired:=True)>
    Public Property TokenType As String = String.Empty

    <DataMember(Name:="refresh_token", IsRequired:=True)>
    Private Property mvarRefreshToken As String = String.Empty

    ''' <summary>
    ''' These fields have no DataMember, so serialization neither writes nor reads them; they are
    ''' filled only through the interface properties.
    ''' </summary>
    Private mvarAccessExpireDate As String = String.Empty
    Private mvarClientId As String = String.Empty
    Private mvarClientSecret As String = String.Empty
    Private mvarNextStreamPosition As String = String.Empty
    Private mvarCreateTime As String = String.Empty

    Public Sub New()

    End Sub

    Public Property AccessExpireDate As String
        Get
            ' The expiry is recomputed only while a stamp exists and the lifetime is positive;
            ' otherwise the last stored text is returned, which is empty until something is
            ' assigned.
            If mvarCreateTime <> String.Empty AndAlso mvarExpiresIn > 0 Then
                Dim dtmExpire = DateAdd(DateInterval.Second, mvarExpiresIn, Date.ParseExact(mvarCreateTime, "MM/dd/yyyy H:mm", System.Globalization.CultureInfo.InvariantCulture))
                ' Written in the current culture, which CDate reads back in TokenAccessExpires and SwBox.
                mvarAccessExpireDate = String.Format("{0:g}", dtmExpire)
            End If

            Return mvarAccessExpireDate
        End Get
        Set(value As String)
            mvarAccessExpireDate = value
            ' Clearing the stamp keeps the getter from overwriting the value just assigned.
            mvarCreateTime = String.Empty
        End Set
    End Property

    Public Property Password As String Implements ISwCloudAuthenticationAttributes.Password
        Get
            Return mvarClientSecret
        End Get
        Set(value As String)
            mvarClientSecret = value
        End Set
    End Property

    Public Property TokenAccessExpires As Date Implements ISwCloudAuthenticationAttributes.TokenAccessExpires
        Get
            Return CDate(AccessExpireDate)
        End Get
        Set(value As Date)
            ' Stored in current-culture text through the setter above, which also clears the
            ' stamp.
            AccessExpireDate = value.ToString
        End Set
    End Property

    Public Property TokenAccess As String Implements ISwCloudAuthenticationAttributes.TokenAccess
        Get
            Dim uctResult = String.Empty

            ' A Nothing token is returned as an empty string, so callers never receive Nothing
            ' here.
            If mvarAccessToken Is Nothing Then
            Else
                uctResult = mvarAccessToken
            End If

            Return uctResult
        End Get
        Set(value As String)
            mvarAccessToken = value
        End Set
    End Property

    Public Property TokenRenewal As String Implements ISwCloudAuthenticationAttributes.TokenRenewal
        Get
            Dim uctResult = String.Empty

            If mvarRefreshToken Is Nothing Then
            Else
                uctResult = mvarRefreshToken
            End If

            Return uctResult
        End Get
        Set(value As String)
            mvarRefreshToken = value
        End Set
    End Property

    Public Property UserId As String Implements ISwCloudAuthenticationAttributes.UserId
        Get
            Return mvarClientId
        End Get
        Set(value As String)
            mvarClientId = value
        End Set
    End Property

    Public Property NextStreamPosition As String Implements ISwCloudAuthenticationAttributes.NextStreamPosition
        Get
            Return mvarNextStreamPosition
        End Get
        Set(value As String)
            mvarNextStreamPosition = value
        End Set
    End Property

End Class

Public Class SwBoxAuthenticationEventArgs
    Inherits EventArgs

    Public Property Tokens As SwBoxAuthenticationAttributes

    Public Sub New(objTokens As SwBoxAuthenticationAttributes)
        MyBase.New()

        Me.Tokens = objTokens

    End Sub

End Class
