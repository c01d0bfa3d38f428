' Thin wrappers over ASP.NET System.Web.Security.Membership for looking up, locking out and
' authenticating users. The GetUser overloads turn any provider exception into Nothing, so callers
' cannot tell a missing user from a failure. LockOutUser updates the aspnet_Membership table
' directly through an Aldenor.Data.SwDbConnection rather than through the provider.
' AuthenticaUserByEmailAddress resolves a user name from the email, validates the password, then
' refuses accounts that are not approved.
Imports System.Web.Security
Imports System.Web.Security.Membership
Imports System.Web.Profile
Imports System.Web.Configuration
Imports System.Security.Cryptography
Imports System.Web
Imports Aldenor.Security

Namespace Aldenor.Security
  Public Class SwMembership
    Public Shared Function GetUser() As MembershipUser
      Try
        Return System.Web.Security.Membership.GetUser()
      Catch
      End Try
      Return Nothing
    End Function
    Public Shared Function GetUser(ByVal providerUserKey As Object) As MembershipUser
      Try
        Return System.Web.Security.Membership.GetUser(providerUserKey)
      Catch
      End Try
      Return Nothing
    End Function
    Public Shared Function GetUser(ByVal strUserName As String) As MembershipUser
      Try
        Return System.Web.Security.Membership.GetUser(strUserName)
      Catch
      End Try
      Return Nothing
    End Function
    Public Shared Function GetUserByEmail(ByVal strEmail As String) As MembershipUser
      Try
        Dim strUserName As String = System.Web.Security.Membership.GetUserNameByEmail(strEmail)
        ' VB's = treats Nothing as equal to String.Empty, so both an empty and a Nothing user name
        ' return Nothing here.
        If strUserName = String.Empty Then Return Nothing
        Return GetUser(strUserName)
      Catch
      End Try
      Return Nothing
    End Function
    Public Shared Function LockOutUser(ByVal usr As MembershipUser, ByVal swConn As Aldenor.Data.SwDbConnection) As Boolean
      Dim strError As String = String.Empty
      ' ProviderUserKey is cast to Guid, so usr must come from a provider whose keys are Guids.
      Dim strSQL As String = "UPDATE aspnet_Membership SET IsLockedOut = 1, LastLockoutDate = " & Types.SwString.StrSqlDate(Now, False) & " WHERE UserID = " & Types.SwString.StrSql(CType(usr.ProviderUserKey, System.Guid).ToString)
      swConn.ExecuteNonQuery(strSQL, strError)
      ' Returns True when ExecuteNonQuery reported an error and False when the update ran without
      ' one.
      Return strError <> String.Empty
    End Function
    Public Shared Function AuthenticaUserByEmailAddress(ByVal strEmailAddress As String, ByVal strPassword As String, ByRef strError As String) As MembershipUser
      Dim strUserName As String = System.Web.Security.Membership.GetUserNameByEmail(strEmailAddress)
      If strUserName = String.Empty Then
        strError = "Unable to find the user"
        Return Nothing
      End If
      If Not System.Web.Security.Membership.ValidateUser(strUserName, strPassword) Then
        strError = "Unable to validate user."
        Return Nothing
      End If
      Dim usr As MembershipUser = System.Web.Security.Membership.GetUser(strUserName)
      ' Approval is checked only after the password validates, so an unapproved account with a
      ' correct password gets its own message.
      If Not usr.IsApproved Then
        strError = "This user is no longer active."
        Return Nothing
      End If
      Return usr
    End Function
  End Class
End Namespace
