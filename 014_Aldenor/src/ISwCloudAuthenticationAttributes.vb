''' <summary>
''' Holds login credentials, access and renewal tokens, the access token's expiry time, and a stream
''' position string.
''' </summary>
Public Interface ISwCloudAuthenticationAttributes

    Property UserId As String
    Property Password As String
    Property TokenAccess As String
    Property TokenRenewal As String
    Property TokenAccessExpires As Date
    Property NextStreamPosition As String

End Interface
