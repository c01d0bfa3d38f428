' Keeps the local VeltaLiaUsers table and the shared VeltaLiaGlobals.Current.UserList in step with
' the users the account server reports through VeltaLiaClientSwt. Syncing pulls the account's
' users with GetUsers, inserts rows whose customer user number the table lacks and updates the
' rest, then reloads the whole table into the global list and persists it with SaveList.
' SynchLicensedUser does the same for the single registered user without touching the table, and
' SaveLocalUser writes the table directly, numbering new users itself. Errors travel as strings,
' and each method returns at the first non-empty one, leaving earlier steps in place.
Imports Aldenor.Qt.Util
Imports Aldenor.Qt.UI
Imports Aldenor.Qt.UI.Clapton
Imports Aldenor.Data
Imports Aldenor.Qt.Server
Imports Aldenor.Types
Imports Aldenor.Qt.SwtServer

Public Class VeltaLiaUserManager

    ''' <summary>
    ''' The server assigns the customer user number; on error the caller's qtUser keeps its old
    ''' CustomerUserNumber.
    ''' </summary>
    Public Shared Function AddNewUser(ByVal intCustomerAccountNumber As Integer, ByVal swtClient As VeltaLiaClientSwt, ByVal qtUser As VeltaLiaUserNode, ByVal strPassword As String) As String
        Dim strError As String = String.Empty
        Dim intUserNumber As Integer = swtClient.AddUser(intCustomerAccountNumber, qtUser, strPassword, strError)
        If (strError <> String.Empty) Then
            Return strError
        End If

        ' This assigns the user number to the user object that was passed to the server
        qtUser.CustomerUserNumber.Value = intUserNumber
        Return strError
    End Function

    ''' <summary>
    ''' This two-argument overload sends the change to the account server, while the private
    ''' one-argument UpdateUser writes only the local table.
    ''' </summary>
    Public Shared Function UpdateUser(ByVal swtClient As VeltaLiaClientSwt, ByVal qtUser As VeltaLiaUserNode) As String
        Dim strError As String = String.Empty
        strError = swtClient.UpdateUser(qtUser)
        If (strError <> String.Empty) Then
            Return strError
        End If
        Return strError
    End Function

    ''' <summary>
    ''' Takes the account number and registered user number from the locally stored account, fetches
    ''' all of that account's users from the server, and keeps only the registered one.
    ''' </summary>
    Public Shared Function SynchLicensedUser() As String
        Dim strError As String = String.Empty
        Dim swtClient As New VeltaLiaClientSwt
        Dim claptonAccount As New VeltaLiaClaptonAccount
        strError = claptonAccount.LoadLocally()
        If (strError <> String.Empty) Then
            Return strError
        End If
        Dim qtUserList As VeltaLiaUserList = swtClient.GetUsers(claptonAccount.CustomerAccountNumber, strError)
        If (strError <> String.Empty) Then
            Return strError
        End If
        Dim qtUser As VeltaLiaUserNode = qtUserList.FindByCustomerUserNumber(claptonAccount.RegisteredUserNumber)
        If (qtUser Is Nothing) Then
            strError = "The user with the customer user number '" & claptonAccount.RegisteredUserNumber & "' cannot be found"
            Return strError
        End If
        ' List.Remove returns False for a missing item, so when the user is not yet in the list
        ' this removes nothing and the next line simply appends; either way the user ends up last
        ' in the list.
        VeltaLiaGlobals.Current.UserList.Remove(VeltaLiaGlobals.Current.UserList.FindByCustomerUserNumber(qtUser.CustomerUserNumber.Value))
        VeltaLiaGlobals.Current.UserList.Add(qtUser)
        strError = VeltaLiaGlobals.Current.UserList.SaveList()
        ' The current user is set even if SaveList failed; that failure is still returned.
        VeltaLiaGlobals.Current.CurrentUser = qtUser
        Return strError
    End Function

    ''' <summary>
    ''' The table is read once before the loop and not refreshed, so two server entries with the
    ''' same customer user number both take the insert path. Table rows missing from swtUserList are
    ''' left untouched, and rows written before an error stay written.
    ''' </summary>
    Public Shared Function SynchUserLists(ByVal swtUserList As VeltaLiaUserList) As String
        Dim strError As String = String.Empty
        Dim qtUserList As VeltaLiaUserList = GetUserList(strError)
        If (strError <> String.Empty) Then
            Return strError
        End If
        For Each swtUser As VeltaLiaUserNode In swtUserList
            Dim qtUser As VeltaLiaUserNode = qtUserList.FindByCustomerUserNumber(swtUser.CustomerUserNumber.Value)
            If (qtUser Is Nothing) Then
                strError = AddUser(swtUser)
                If (strError <> String.Empty) Then
                    Return strError
                End If
            Else
                ' With one argument this resolves to the private UpdateUser, which writes the
                ' local table, not the server.
                strError = UpdateUser(swtUser)
                If (strError <> String.Empty) Then
                    Return strError
                End If
            End If
        Next
        Return strError
    End Function

    Public Shared Function SynchUserLists() As String
        Dim strError As String = String.Empty
        Dim swtClient As New VeltaLiaClientSwt
        ' Requires VeltaLiaGlobals.Current.CurrentUser to be set, since its account number selects
        ' which users the server returns.
        Dim swtUserList As VeltaLiaUserList = swtClient.GetUsers(VeltaLiaGlobals.Current.CurrentUser.CustomerAccountNumber.Value, strError)
        If (strError <> String.Empty) Then
            Return strError
        End If
        strError = SynchUserLists(swtUserList)
        If (strError <> String.Empty) Then
            Return strError
        End If
        ' Re-reading the table, not reusing the server list, makes the global list also contain
        ' local-only users that the server did not return.
        Dim qtDbUserList As VeltaLiaUserList = GetUserList(strError)
        If (strError <> String.Empty) Then
            Return strError
        End If
        ' The global list is replaced by a new object, so any code holding the previous list keeps
        ' the old contents.
        VeltaLiaGlobals.Current.UserList = qtDbUserList
        strError = VeltaLiaGlobals.Current.UserList.SaveList()
        Return strError
    End Function

    ''' <summary>
    ''' Builds one INSERT by string concatenation over 13 columns; each value's text comes from its
    ''' field's ToSqlParamString, except LastUpdatedSwt, which is handled separately. Password is
    ''' not among the columns, so SaveLocalUser sets it afterwards.
    ''' </summary>
    Private Shared Function AddUser(ByVal qtUser As VeltaLiaUserNode) As String
        Dim strError As String = String.Empty
        Dim db As SwDbConnection = VeltaLiaDatabase.GetConnection()

        Dim strLastUpdatedSwt As String = String.Empty
        ' An empty date is written as a SQL null literal rather than formatted as a date.
        If Not SwDate.IsEmptyDate(qtUser.LastUpdatedSwt.Value) Then
            strLastUpdatedSwt = qtUser.LastUpdatedSwt.ToSqlString
        Else
            strLastUpdatedSwt = "null"
        End If

        Dim strSql As String = "INSERT INTO VeltaLiaUsers (CustomerAccountNumber, " & _
                                                      "CustomerUserNumber, " & _
                                                      "FirstName, " & _
                                                      "LastName, " & _
                                                      "EmailAddress, " & _
                                                      "WindowsUserName, " & _
                                                      "OfficeId, " & _
                                                      "Extension, " & _
                                                      "IsActive, " & _
                                                      "IsAccountManager, " & _
                                                      "IsITAdmin, " & _
                                                      "IsPermissionsAdmin, " & _
                                                      " LastUpdatedSwt) " & _
                       "VALUES (" & qtUser.CustomerAccountNumber.ToSqlParamString(False) & _
                                qtUser.CustomerUserNumber.ToSqlParamString(False) & _
                                qtUser.FirstName.ToSqlParamString(False) & _
                                qtUser.LastName.ToSqlParamString(False) & _
                                qtUser.EmailAddress.ToSqlParamString(False) & _
                                qtUser.WindowsUserName.ToSqlParamString(False) & _
                                qtUser.CustomerOfficeId.ToSqlParamString(False) & _
                                qtUser.Extension.ToSqlParamString(False) & _
                                qtUser.IsActive.ToSqlParamString(False) & _
                                qtUser.IsAccountManager.ToSqlParamString(False) & _
                                qtUser.IsITAdmin.ToSqlParamString(False) & _
                                qtUser.IsPermissionsAdmin.ToSqlParamString(False) & _
                                strLastUpdatedSwt & _
                                ")"

        db.ExecuteNonQuery(strSql, strError)
        If (strError <> String.Empty) Then
            Return strError
        End If
        Return strError

    End Function

    ''' <summary>
    ''' Rows are matched on CustomerUserNumber alone, which is also the only field this method never
    ''' changes.
    ''' </summary>
    Private Shared Function UpdateUser(ByVal qtUpdatedUser As VeltaLiaUserNode) As String
        Dim strError As String = String.Empty
        Dim db As SwDbConnection = VeltaLiaDatabase.GetConnection()

        Dim strLastUpdatedSwt As String = String.Empty
        If Not SwDate.IsEmptyDate(qtUpdatedUser.LastUpdatedSwt.Value) Then
            strLastUpdatedSwt = qtUpdatedUser.LastUpdatedSwt.ToSqlString
        Else
            strLastUpdatedSwt = "null"
        End If

        Dim strSql As String = "UPDATE VeltaLiaUsers SET CustomerAccountNumber = " & qtUpdatedUser.CustomerAccountNumber.ToSqlParamString(False) & _
                                               " FirstName = " & qtUpdatedUser.FirstName.ToSqlParamString(False) & _
                                               " LastName = " & qtUpdatedUser.LastName.ToSqlParamString(False) & _
                                               " WindowsUserName = " & qtUpdatedUser.WindowsUserName.ToSqlParamString(False) & _
                                               " OfficeId = " & qtUpdatedUser.CustomerOfficeId.ToSqlParamString(False) & _
                                               " Extension = " & qtUpdatedUser.Extension.ToSqlParamString(False) & _
                                               " IsActive = " & qtUpdatedUser.IsActive.ToSqlParamString(False) & _
                                               " IsAccountManager = " & qtUpdatedUser.IsAccountManager.ToSqlParamString(False) & _
                                               " IsITAdmin = " & qtUpdatedUser.IsITAdmin.ToSqlParamString(False) & _
                                               " IsPermissionsAdmin = " & qtUpdatedUser.IsPermissionsAdmin.ToSqlParamString(False) & _
                                               " LastUpdatedSwt = " & strLastUpdatedSwt & _
                       " WHERE CustomerUserNumber = " & qtUpdatedUser.CustomerUserNumber.Value

        db.ExecuteNonQuery(strSql, strError)
        If (strError <> String.Empty) Then
            Return strError
        End If
        ' EmailAddress is written in a second, parameterized statement that runs only if the first
        ' update reported no error; its error string becomes the result.
        Return VeltaLiaStudioSql.ExecuteNonQuery(db, "UPDATE VeltaLiaUsers SET EmailAddress = ? WHERE CustomerUserNumber = ?", qtUpdatedUser.EmailAddress.Value, qtUpdatedUser.CustomerUserNumber.Value)

    End Function

    ''' <summary>
    ''' Writes a user of this server's VeltaLiaUsers without the account server: a new user gets the
    ''' next free customer user number of the table and its password.
    ''' </summary>
    Public Shared Function SaveLocalUser(ByVal intCustomerAccountNumber As Integer, ByVal qtUser As VeltaLiaUserNode, ByVal strPassword As String, ByVal boolNewUser As Boolean) As String
        ' An existing user is updated as it stands; intCustomerAccountNumber and strPassword are
        ' not used on this path.
        If Not boolNewUser Then Return UpdateUser(qtUser)
        Dim strError As String = String.Empty
        Dim db As SwDbConnection = VeltaLiaDatabase.GetConnection()
        qtUser.CustomerAccountNumber.Value = intCustomerAccountNumber
        ' The next number is the table maximum plus one, e.g. 41 gives 42 and an empty table gives
        ' 1; reading it and inserting are separate statements.
        qtUser.CustomerUserNumber.Value = db.ExecuteScalarInteger("SELECT COALESCE(MAX(CustomerUserNumber), 0) + 1 FROM VeltaLiaUsers", strError, 0)
        ' qtUser already carries the new account number here, so it keeps modified values when
        ' this step or a later one fails.
        If strError <> String.Empty Then Return strError
        strError = AddUser(qtUser)
        If strError <> String.Empty Then Return strError
        ' The password is set after the insert, keyed on the number just assigned.
        Return VeltaLiaStudioSql.ExecuteNonQuery(db, "UPDATE VeltaLiaUsers SET Password = ? WHERE CustomerUserNumber = ?", strPassword, qtUser.CustomerUserNumber.Value)
    End Function

    ''' <summary>
    ''' Builds one node per row of the table; the query has no ORDER BY, so the database decides the
    ''' order.
    ''' </summary>
    Public Shared Function GetUserList(Optional ByRef strError As String = "") As VeltaLiaUserList
        Dim qtUserList As New VeltaLiaUserList
        Dim db As SwDbConnection = VeltaLiaDatabase.GetConnection()
        Dim strSql As String = "SELECT * FROM VeltaLiaUsers"
        Dim userTable As DataTable = db.ExecuteDataTable(strSql, "VeltaLiaUsers", strError)
        If (strError <> String.Empty) Then
            ' On failure an empty list is returned with the message prefixed, so callers must
            ' check strError rather than the list being Nothing.
            strError = "Unable to get user list from database: " & strError
            Return qtUserList
        End If
        For Each userRow As DataRow In userTable.Rows
            Dim qtUser As New VeltaLiaUserNode
            qtUser.LoadFromDataRow(userRow)
            qtUserList.Add(qtUser)
        Next
        Return qtUserList
    End Function

End Class
