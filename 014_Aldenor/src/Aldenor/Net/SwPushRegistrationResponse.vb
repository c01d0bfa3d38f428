Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace Aldenor.Net
<JsonObject(), DataContract(IsReference:=True)>
Public Class SwPushRegistrationResponse

    ''' <summary>
    ''' Each field has a DataMember and a short JSON name, so both serializers read and write the
    ''' same fields.
    ''' </summary>
    <DataMember(), JsonProperty(PropertyName:="rid", Required:=Required.Always)> Public RegistrationID As String = String.Empty
    <DataMember(), JsonProperty(PropertyName:="can", Required:=Required.Always)> Public CustomerAcctNumber As Integer = 0
    <DataMember(), JsonProperty(PropertyName:="uan", Required:=Required.Always)> Public UserAcctNumber As Integer = 0

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Integer.MinValue on this instance matches any registration. The two fixed negative values
    ''' match any user of the same customer.
    ''' </summary>
    Public Function IsUser(regInfo As SwPushRegistrationResponse, Optional boolMatchSingleUser As Boolean = False) As Boolean
        'boolMatchSingleUser = true is used to purge duplicates. If it's a RegID match or an exact User match, return true
        If boolMatchSingleUser = True Then
            ' Used to purge duplicates. The wildcard user values are ignored here, so only an
            ' identical customer and user pair, or the same RegistrationID, matches.
            Return (RegistrationID = regInfo.RegistrationID OrElse (CustomerAcctNumber = regInfo.CustomerAcctNumber AndAlso UserAcctNumber = regInfo.UserAcctNumber))
        Else
            If UserAcctNumber = Integer.MinValue OrElse RegistrationID = regInfo.RegistrationID Then
                Return True
            Else
                'Standard format: For each customer, there is 1) a specific user and/or a blank user (all users)
                Return (CustomerAcctNumber = regInfo.CustomerAcctNumber AndAlso (UserAcctNumber = regInfo.UserAcctNumber OrElse UserAcctNumber = -32768 OrElse UserAcctNumber = -65536))
            End If
        End If
    End Function

    ''' <summary>
    ''' The user number comes from the argument, not regRequest.UserAccountNumber, so the caller
    ''' decides which user value is stored.
    ''' </summary>
    Public Sub UpdateFromRequest(regRequest As SwPushRegistrationRequest, intUserNumber As Integer)
        RegistrationID = regRequest.RegistrationID
        CustomerAcctNumber = regRequest.CustomerAccountNumber
        UserAcctNumber = intUserNumber
    End Sub


End Class
End Namespace
