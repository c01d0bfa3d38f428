''' <summary>
''' Holder for one account choice. The constructor's strUserName fills RealName, which
''' GetCloudAvailableAccountTypeList supplies from the AccountName column.
''' </summary>
Public Class SwCloudAvailableAccountType
	Public Property Id As Integer = 0
	Public Property RealName As String = String.Empty
	Public Property AccountType As SwCloudAccountType = SwCloudAccountType.Unknown

	Public Sub New(ByVal intId As Integer, ByVal strUserName As String, ByVal intAccountType As SwCloudAccountType)
		Me.Id = intId
		Me.RealName = strUserName
		Me.AccountType = intAccountType
	End Sub
End Class
