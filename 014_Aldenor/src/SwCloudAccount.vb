' Maps rows of VeltaLiaCloudAccounts to properties and back, building SQL text and sending it
' through the connection given to the constructor. Every load path goes through LoadFromDataRow.
' SaveToDatabase inserts a row when Id is 0 and then rewrites every column. GetCloudCredentials
' loads a row by id and copies its token fields into a SwBoxAuthenticationAttributes.
' SaveCloudCredentials reloads the row, overlays the token fields from such an object and saves
' it. The list and account type lookups read the table without touching this instance's
' properties.
Imports Aldenor.Data
Imports Aldenor.Types

''' <summary>
''' One row of VeltaLiaCloudAccounts. Methods with a ByRef strError report failure through it and stop
''' when it is not empty, so callers must pass it in empty.
''' </summary>
Public Class SwCloudAccount

	''' <summary>
	''' Set only by the constructors. Every database method checks it for Nothing first and reports
	''' an internal error instead of running SQL.
	''' </summary>
	Private DbConnection As SwDbConnection = Nothing
	''' <summary>
	''' Holds the CloudAccountID column. A value of 0 means no row has been inserted yet, so
	''' SaveToDatabase inserts and DeleteCloudAccount does nothing.
	''' </summary>
	Public Property Id As Integer = 0
	Public Property AccountType As SwCloudAccountType = SwCloudAccountType.Unknown
	''' <summary>
	''' Filled from the AccountUserID column, not CloudAccountID, and handed out as UserId by
	''' GetCloudCredentials.
	''' </summary>
	Public Property CloudAccountId As String = String.Empty
	Public Property UserName As String = String.Empty
	Public Property Password As String = String.Empty
	Public Property AccountName As String = String.Empty
	Public Property UnknownUserId As Integer = 0
	Public Property TokenAccess As String = String.Empty
	Public Property TokenRenewal As String = String.Empty
	Public Property AccessExpireDate As Date = SwDate.EmptyDate
	Public Property TokenType As String = String.Empty
	Public Property NextStreamPosition As String = String.Empty


	'------------------------------------------------------------------------------------------------------------
	Public Sub New(ByVal conn As SwDbConnection)
		DbConnection = conn
	End Sub

	'------------------------------------------------------------------------------------------------------------
	Public Sub New(drRow As DataRow, ByVal conn As SwDbConnection)
		DbConnection = conn
		' A Nothing row leaves every property at its default.
		LoadFromDataRow(drRow)
	End Sub

	'------------------------------------------------------------------------------------------------------------
	Public Sub LoadFromDatabase(ByVal intCloudAccountId As Integer, ByRef strError As String)

		' An id of 0 or less drops the WHERE clause, so the first row of the whole table is
		' loaded. When no row exists, strError stays empty and the properties stay unchanged, so
		' strError alone cannot tell a miss from a hit.
		Dim dt As DataTable = Me.LoadDatatableFromDatabase(strError, intCloudAccountId)
		If strError <> String.Empty Then Exit Sub
		If dt.Rows.Count = 0 Then Exit Sub
		Me.LoadFromDataRow(dt.Rows(0))

	End Sub

	'------------------------------------------------------------------------------------------------------------
	Public Function LoadDatatableFromDatabase(ByRef strError As String, Optional ByVal intCloudAccountId As Integer = 0) As DataTable
		Dim retVal As DataTable = Nothing
		If DbConnection Is Nothing Then
			strError = "Internal Error. SwCloudAccount.LoadDatatableFromDatabase. Database connection cannot be nothing."
		Else
			Dim strSQL As String = "SELECT * FROM VeltaLiaCloudAccounts "
			' Only positive ids filter; otherwise the full table comes back.
			If intCloudAccountId > 0 Then
				strSQL = strSQL & String.Format("WHERE CloudAccountID = {0}", SwString.StrSqlWhereParam(intCloudAccountId))
			End If
			retVal = Me.DbConnection.ExecuteDataTable(strSQL, strError)
			If (strError <> String.Empty) Then
				' already set the error!
			End If
		End If
		Return retVal
	End Function

	'------------------------------------------------------------------------------------------------------------
	Public Sub LoadFromCloudAccountType(ByVal strAccountType As String, ByRef strError As String)
		If DbConnection Is Nothing Then
			strError = "Internal Error. SwCloudAccount.LoadFromCloudAccountType. Database connection cannot be nothing."
			Exit Sub
		End If


		If strAccountType = String.Empty Then
			strError = "Cloud Account Type cannot be empty."
			Exit Sub
		End If


		' Single quotes are doubled so the text stays inside the SQL literal; for example, O'x
		' becomes O''x.
		Dim strSQL As String = String.Format("SELECT * FROM VeltaLiaCloudAccounts WHERE AccountType = '{0}'", strAccountType.Replace("'", "''"))
		If strError <> String.Empty Then Exit Sub

		Dim dr As DataRow = Me.DbConnection.ExecuteDataRow(strSQL, strError)
		If strError <> String.Empty Then Exit Sub
		' A Nothing row leaves the properties as they were, with no error set.
		Me.LoadFromDataRow(dr)
	End Sub

	'------------------------------------------------------------------------------------------------------------
	Public Sub SaveToDatabase(ByRef strError As String)

		Dim strSQL As String = String.Empty
		If DbConnection Is Nothing Then
			strError = "Internal Error. SwCloudAccount.SaveToDatabase. Database connection cannot be nothing."
			Exit Sub
		End If

		' Id 0 marks a new record. A row is inserted with only AccountType, and its identity is
		' read back in the same batch and stored in Id. This lets the UPDATE below target that row
		' and lets later saves skip the insert.
		If Me.Id = 0 Then
			strSQL = "INSERT INTO VeltaLiaCloudAccounts (AccountType) "
			strSQL = strSQL & String.Format("VALUES ('{0}'); SELECT @@IDENTITY", SwEnum.GetEnumDescription(AccountType, SwEnum.EnumDescriptionDefaultOptions.ToString))
			Me.Id = Me.DbConnection.ExecuteScalarInteger(strSQL, strError, 0)
			' If the insert fails, the UPDATE is skipped.
			If (strError <> String.Empty) Then Exit Sub
		End If

		' Every column is rewritten from the properties. A caller who changes only some fields
		' must therefore load the row first, as SaveCloudCredentials does.
		strSQL = "UPDATE VeltaLiaCloudAccounts SET"
		strSQL = strSQL & " AccountType = " & SwString.StrSqlParam(SwEnum.GetEnumDescription(AccountType, SwEnum.EnumDescriptionDefaultOptions.ToString), False)
		strSQL = strSQL & " AccountUserID =" & SwString.StrSqlParam(CloudAccountId, False)
		strSQL = strSQL & " AccountUserName = " & SwString.StrSqlParam(UserName, False)
		strSQL = strSQL & " AccountPassword = " & SwString.StrSqlParam(Password, False)
		strSQL = strSQL & " AccountName = " & SwString.StrSqlParam(AccountName, False)
		strSQL = strSQL & " UnknownUserId = " & SwString.StrSqlParam(UnknownUserId, False)
		strSQL = strSQL & " TokenAccess = " & SwString.StrSqlParam(TokenAccess, False)
		strSQL = strSQL & " TokenRenewal = " & SwString.StrSqlParam(TokenRenewal, False)
		' The separator after this column is appended by hand. Every other assignment passes False
		' to StrSqlParam except TokenType, the last one before WHERE, which passes True.
		strSQL = strSQL & " AccessExpireDate = " & SwString.StrSqlDate(AccessExpireDate, False) & ", "
		' When NextStreamPosition is Nothing, the whole assignment is dropped and the stored value
		' is kept. SafeCast turns the Object result of IIf back into a string.
		strSQL = strSQL & SwString.SafeCast(IIf(NextStreamPosition IsNot Nothing, " NextStreamPosition = " & SwString.StrSqlParam(NextStreamPosition, False), String.Empty), "")
		strSQL = strSQL & " TokenType = " & SwString.StrSqlParam(TokenType, True)
		strSQL = strSQL & " WHERE CloudAccountId = " & SwString.StrSqlWhereParam(Id)
		Me.DbConnection.ExecuteNonQuery(strSQL, strError)
		If (strError <> String.Empty) Then
			' already set the error!
		End If
	End Sub

	'------------------------------------------------------------------------------------------------------------
	Public Sub DeleteCloudAccount(ByRef strError As String)
		If DbConnection Is Nothing Then
			strError = "Internal Error. SwCloudAccount.DeleteCloudAccount. Database connection cannot be nothing."
			Exit Sub
		End If

		' A record that was never saved has no row, so nothing is deleted and no error is
		' reported.
		If Me.Id = 0 Then Exit Sub
		Dim strSQL As String = String.Format("DELETE FROM VeltaLiaCloudAccounts WHERE CloudAccountID = {0}", SwString.StrSqlWhereParam(Me.Id))
		Me.DbConnection.ExecuteNonQuery(strSQL, strError)
		If (strError <> String.Empty) Then
			' already set the error!
		End If
	End Sub

	'------------------------------------------------------------------------------------------------------------
	Public Function GetCloudAvailableAccountTypeList(ByRef strError As String) As SwCloudAvailableAccountTypeList
		Dim retList As SwCloudAvailableAccountTypeList = Nothing

		If DbConnection Is Nothing Then
			strError = "Internal Error. SwCloudAccount.GetCloudAvailableAccountTypeList. Database connection cannot be nothing."
			Return retList
		End If

		' Reads all accounts; this instance's own properties are not changed.
		Dim strSQL As String = "SELECT * FROM VeltaLiaCloudAccounts"
		Dim dt As DataTable = Me.DbConnection.ExecuteDataTable(strSQL, strError)
		If (strError <> String.Empty) Then Return retList

		' The list is created only after the query succeeds, so a Nothing result always comes with
		' a non-empty strError.
		retList = New SwCloudAvailableAccountTypeList
		For Each dr As DataRow In dt.Rows
			Dim intId As Integer = SwDataRow.GetIntegerValue(dr, "CloudAccountID", 0, 0)
			Dim strName As String = SwDataRow.GetStringValue(dr, "AccountName", "", "")
			' Unknown is passed as the fallback for AccountType text that cannot be parsed.
			Dim accountType As SwCloudAccountType = SwEnum.Parse(Of SwCloudAccountType)(SwDataRow.GetStringValue(dr, "AccountType", "", ""), SwCloudAccountType.Unknown, False)
			Dim item As New SwCloudAvailableAccountType(intId, strName, accountType)
			retList.Add(item)
		Next

		Return retList
	End Function

	'------------------------------------------------------------------------------------------------------------
	Public Function GetCloudCredentials(ByVal strCloudAccountId As String, ByRef strError As String) As SwBoxAuthenticationAttributes
		Dim retval As SwBoxAuthenticationAttributes = Nothing
		If DbConnection Is Nothing Then
			strError = "Internal Error VeltaLiaCloudAccount.GetCloudCredentials: Database Connection is nothing."
		Else
			' The id arrives as text, with 0 as the parse fallback. For example, "abc" gives 0 and
			' the invalid id error, while "17" loads row 17.
			Dim intCloudAccountId As Integer = SwInteger.Parse(strCloudAccountId, 0, "")
			If (intCloudAccountId = 0) Then
				strError = "Invalide Cloud Account Id."
			Else
				' If row 17 does not exist, no error is set and the attributes below are built
				' from whatever this instance already held.
				Me.LoadFromDatabase(intCloudAccountId, strError)
				If strError <> String.Empty Then Return retval
				retval = New SwBoxAuthenticationAttributes()
				retval.Password = Me.Password
				' UserId takes the AccountUserID value, not the row id.
				retval.UserId = Me.CloudAccountId
				retval.TokenAccess = Me.TokenAccess
				retval.TokenRenewal = Me.TokenRenewal
				retval.TokenType = Me.TokenType
				retval.TokenAccessExpires = Me.AccessExpireDate
				retval.NextStreamPosition = Me.NextStreamPosition
			End If
		End If
		Return retval
	End Function

	'------------------------------------------------------------------------------------------------------------
	''' <summary>
	''' Guarda las credenciales de acceso para un usuario
	''' </summary>
	Public Sub SaveCloudCredentials(ByVal strCloudAccountId As String, ByVal attributes As SwBoxAuthenticationAttributes, ByRef strError As String)
		If DbConnection Is Nothing Then
			strError = "Internal Error VeltaLiaCloudAccount.GetAccountType: Database Connection is nothing."
			Exit Sub
		End If

		' Unlike in GetCloudCredentials, a zero id is not rejected here. It is queried as
		' CloudAccountID = 0, and the not-found check below handles the result.
		Dim intCloudAccountId As Integer = SwInteger.Parse(strCloudAccountId, 0, "")
		Dim strSQL As String = String.Format("SELECT * FROM VeltaLiaCloudAccounts WHERE CloudAccountID = {0}", intCloudAccountId)
		Dim dr As DataRow = Me.DbConnection.ExecuteDataRow(strSQL, strError)
		If strError <> String.Empty Then Exit Sub
		If dr Is Nothing Then
			strError = "Cloud Account not found."
			Exit Sub
		End If

		' Loading first sets Id from the row, so SaveToDatabase updates rather than inserts.
		' Because that UPDATE rewrites every column, loading also keeps the other columns at their
		' stored values. Only the token fields and the stream position come from attributes.
		Me.LoadFromDataRow(dr)
		Me.TokenAccess = attributes.TokenAccess
		Me.TokenRenewal = attributes.TokenRenewal
		Me.AccessExpireDate = attributes.TokenAccessExpires
		Me.TokenType = attributes.TokenType
		Me.NextStreamPosition = attributes.NextStreamPosition
		Me.SaveToDatabase(strError)
		If strError <> String.Empty Then
			' already set the error.
		End If
	End Sub


	'------------------------------------------------------------------------------------------------------------
	Public Function GetAccountType(ByVal strCloudId As String, ByRef strError As String) As SwCloudAccountType
		Dim retval As SwCloudAccountType = SwCloudAccountType.Unknown
		' This check runs before the connection check, so an empty id reports its own error even
		' when there is no connection.
		If strCloudId = String.Empty Then
			strError = "Cloud Account ID cannot be empty"
			Return retval
		End If

		If DbConnection Is Nothing Then
			strError = "Internal Error VeltaLiaCloudAccount.GetAccountType: Database Connection is nothing."
			Return retval
		End If

		' Non-numeric text falls back to 0 and is queried as is.
		Dim intCloudId As Integer = SwInteger.Parse(strCloudId, 0, "")
		Dim strSQL As String = String.Format("SELECT * FROM VeltaLiaCloudAccounts WHERE CloudAccountID = {0}", intCloudId)
		Dim dr As DataRow = Me.DbConnection.ExecuteDataRow(strSQL, strError)
		If (strError <> String.Empty) Then Return retval
		' With Unknown as the fallback, an unreadable type yields Unknown rather than an error.
		retval = SwEnum.Parse(Of SwCloudAccountType)(SwDataRow.GetStringValue(dr, "AccountType", "", ""), SwCloudAccountType.Unknown, False)
		Return retval
	End Function

	'------------------------------------------------------------------------------------------------------------
	private Sub LoadFromDataRow(ByVal drRow As DataRow)
		' Shared by the row constructor and every load path; a Nothing row changes nothing.
		If drRow Is Nothing Then Exit Sub

		' The CloudAccountID column becomes Id, while AccountUserID becomes the CloudAccountId
		' property.
		Me.Id = SwDataRow.GetIntegerValue(drRow, "CloudAccountID", 0, 0)
		Me.AccountType = SwEnum.Parse(Of SwCloudAccountType)(SwDataRow.GetStringValue(drRow, "AccountType", "", ""), SwCloudAccountType.Unknown, False)
		Me.CloudAccountId = SwDataRow.GetStringValue(drRow, "AccountUserID", "", "")
		Me.UserName = SwDataRow.GetStringValue(drRow, "AccountUserName", "", "")
		Me.Password = SwDataRow.GetStringValue(drRow, "AccountPassword", "", "")
		Me.AccountName = SwDataRow.GetStringValue(drRow, "AccountName", "", "")
		Me.UnknownUserId = SwDataRow.GetIntegerValue(drRow, "UnknownUserId", 0, 0)
		Me.TokenAccess = SwDataRow.GetStringValue(drRow, "TokenAccess", "", "")
		Me.TokenRenewal = SwDataRow.GetStringValue(drRow, "TokenRenewal", "", "")
		Me.AccessExpireDate = SwDataRow.GetDateValue(drRow, "AccessExpireDate")
		Me.TokenType = SwDataRow.GetStringValue(drRow, "TokenType", "", "")
		Me.NextStreamPosition = SwDataRow.GetStringValue(drRow, "NextStreamPosition", "", "")
	End Sub

End Class
