' Wraps one user's DataRow and exposes its columns as read-only properties. Each property reads
' the row at the moment it is asked for, rather than copying the values at construction. The
' shared GetLoggedInUser and SetLoggedInUser methods fetch and store the signed-in user in the
' session under "LoggedInUser"; passing Nothing clears it.
Imports Aldenor.Data

Public Class PmUser

#Region " Constructors "

#Region " Request "

 ''' <summary>
 ''' The row is stored exactly as given, with no check for Nothing or for which columns it contains.
 ''' </summary>
 Public Sub New(ByVal dr As DataRow)
  MyBase.New()
  DataRow = dr
 End Sub

#End Region

#End Region

#Region " Properties "

 '------------------------------------------------------------------------------------------------
 Public Property DataRow() As DataRow

 '------------------------------------------------------------------------------------------------
#Region " Data column mappings "

 ''' <summary>
 ''' Each getter reads Me.DataRow again, so edits to the row, or assigning a different row, show up
 ''' in later reads.
 ''' </summary>
 Public ReadOnly Property aspnet_UserID() As Guid
  Get
   Return SwDataRow.GetGuidValue(Me.DataRow, "aspnet_UserID")
  End Get
 End Property

 Public ReadOnly Property CustomerAccountNumber() As Integer
  Get
   Return SwDataRow.GetIntegerValue(Me.DataRow, "CustomerAccountNumber", 0, 0)
  End Get
 End Property

 Public ReadOnly Property CustomerUserNumber() As Integer
  Get
   Return SwDataRow.GetIntegerValue(Me.DataRow, "CustomerUserNumber", 0, 0)
  End Get
 End Property

 Public ReadOnly Property FirstName() As String
  Get
   Return SwDataRow.GetStringValue(Me.DataRow, "FirstName", "", "")
  End Get
 End Property

 Public ReadOnly Property LastName() As String
  Get
   Return SwDataRow.GetStringValue(Me.DataRow, "LastName", "", "")
  End Get
 End Property

 Public ReadOnly Property FullName() As String
  Get
   ' The space is always inserted. An empty first or last name therefore leaves a leading or
   ' trailing space, and two empty names give a single space.
   Return Me.FirstName & " " & Me.LastName
  End Get
 End Property

 Public ReadOnly Property IsAccountManager() As Boolean
  Get
   Return (SwDataRow.GetBooleanValue(Me.DataRow, "IsAccountManager"))
  End Get
 End Property

 Public ReadOnly Property IsAllowedToOrder() As Boolean
  Get
   Return (SwDataRow.GetBooleanValue(Me.DataRow, "IsAllowedToOrder"))
  End Get
 End Property

 Public ReadOnly Property IsTacAdmin() As Boolean
  Get
   Return SwDataRow.GetBooleanValue(Me.DataRow, "IsTacAdmin")
  End Get
 End Property

 Public ReadOnly Property CompanyName() As String
  Get
   Return SwDataRow.GetStringValue(Me.DataRow, "CompanyName", "", "")
  End Get
 End Property

 Public ReadOnly Property UserName() As String
  Get
   Return SwDataRow.GetStringValue(Me.DataRow, "UserName", "", "")
  End Get
 End Property

#End Region

#End Region

#Region " Request "

 Public Shared Function GetLoggedInUser(ByVal page As System.Web.UI.MasterPage) As PmUser
  ' Returns Nothing when no user has been stored for this session; a stored object of another type
  ' would fail the implicit conversion to PmUser.
  Return page.Session("LoggedInUser")
 End Function

 Public Shared Function GetLoggedInUser(ByVal page As System.Web.UI.Page) As PmUser
  Return page.Session("LoggedInUser")
 End Function

#End Region

#Region " Request "

 Public Shared Sub SetLoggedInUser(ByVal page As System.Web.UI.MasterPage, ByVal usr As PmUser)
  If usr Is Nothing Then
   page.Session.Remove("LoggedInUser")
  Else
   ' Session.Add overwrites any user already stored under the same key, so storing a new user
   ' needs no removal first.
   page.Session.Add("LoggedInUser", usr)
  End If
 End Sub

 Public Shared Sub SetLoggedInUser(ByVal page As System.Web.UI.Page, ByVal usr As PmUser)
  If usr Is Nothing Then
   page.Session.Remove("LoggedInUser")
  Else
   ' Same behaviour as the MasterPage overload, reached through a content page's Session instead.
   page.Session.Add("LoggedInUser", usr)
  End If
 End Sub

#End Region

End Class
