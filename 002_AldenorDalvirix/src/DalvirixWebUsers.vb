' Account operations on a Users table through the users connection of the current globals:
' registration, login, password recovery by e-mail, and per-user custom column settings. Errors
' come back through the ByRef strError string, where empty means success, and each method stops at
' the first non-empty error. LoginUser fills the current globals with the account number, row,
' language, region and units. GetCustomColumns and SaveCustomScheduleColumns then read or write
' through those globals. SQL statements are built as text, with values formatted by SwString
' helpers.
Imports Aldenor.Types
Imports Aldenor.Data

Public Class DalvirixWebUsers

    ''' <summary>
    ''' Returns the new UserAcctNumber, or 0 when the address is already registered (with a
    ''' translated message) or a query fails.
    ''' </summary>
    Public Shared Function CreateNewUser(ByVal strEmail As String, ByVal strPassword As String, _
                                            ByVal strFirstName As String, ByVal strLastName As String, _
                                            ByVal intRegion As DalvirixRegion, _
                                            ByVal intLanguage As DalvirixLanguage, _
                                            ByRef strError As String) As Integer
        Dim strSql As String = String.Empty

        strSql = "SELECT UserAcctNumber FROM Users WHERE CustomerEmail = " & SwString.StrSql(strEmail)
        Dim intUserAcctNumber As Integer = DalvirixGlobals.Current.DalvirixUsersConnection.ExecuteScalarInteger(strSql, strError, 0)
        If strError <> String.Empty Then Return 0

        ' Any positive number means the e-mail is already taken; 0 is the default passed for the
        ' case of no matching row.
        If intUserAcctNumber > 0 Then
            strError = DalvirixTextTranslations.GetText("errEmailAddressExists")
            Return 0
        End If

        ' LoginCount starts at 1 and LastLoggedIn at the current time, so a new account counts as
        ' logged in once. CustomerContact is "First Last". The trailing SELECT @@IDENTITY makes
        ' the scalar result the identity of the inserted row.
        strSql = "INSERT INTO Users (CustomerEmail, Password, FirstName, LastName, CustomerContact, Region, Language, LoginCount, LastLoggedIn) " & _
                           "VALUES (" & _
                              SwString.StrSqlParam(strEmail) & _
                              SwString.StrSqlParam(strPassword) & _
                              SwString.StrSqlParam(strFirstName) & _
                              SwString.StrSqlParam(strLastName) & _
                              SwString.StrSqlParam(strFirstName & " " & strLastName) & _
                              SwString.StrSqlParam(intRegion.ToString) & _
                              SwString.StrSqlParam(intLanguage.ToString) & _
                              SwString.StrSqlParam(1) & _
                              SwString.StrSqlParam(Date.Now, False, True) & _
                           "); SELECT @@IDENTITY"

        ' If the insert fails, strError is set and the default 0 is returned.
        intUserAcctNumber = DalvirixGlobals.Current.DalvirixUsersConnection.ExecuteScalarInteger(strSql, strError, 0)

        Return intUserAcctNumber

    End Function

    ''' <summary>
    ''' Returns True only when the e-mail exists, the password matches and the login counter update
    ''' succeeds; on success the current globals hold this user's settings.
    ''' </summary>
    Public Shared Function LoginUser(ByVal strEmail As String, ByVal strPassword As String, ByRef strError As String) As Boolean
        Dim strSql As String = String.Empty
        strSql = "SELECT * FROM Users WHERE CustomerEmail = " & SwString.StrSql(strEmail)
        Dim dr As DataRow = DalvirixGlobals.Current.DalvirixUsersConnection.ExecuteDataRow(strSql, "Users", strError)
        If strError <> String.Empty Then Return False
        If dr Is Nothing Then
            strError = DalvirixTextTranslations.GetText("errIncorrectEmailAddress")
            Return False
        End If

        ' The supplied password is compared directly with the stored Password column.
        If dr.GetStringValue("Password", "") <> strPassword Then
            strError = DalvirixTextTranslations.GetText("errIncorrectPassword")
            Return False
        End If

        With DalvirixGlobals.Current
            .UserAcctNumber = dr.GetIntegerValue("UserAcctNumber", 0)
            .UserDataRow = dr
            ' An unparseable language falls back to EN, while a stored Unknown leaves the current
            ' language unchanged.
            Dim intLanguagePreference As DalvirixLanguage = SwEnum.Parse(Of DalvirixLanguage)(dr.GetStringValue("Language", ""), DalvirixLanguage.EN)
            If intLanguagePreference <> DalvirixLanguage.Unknown Then
                .Language = intLanguagePreference
            End If
            ' Region defaults to AM. AM always uses GPM and psi; other regions take their stored
            ' units, defaulting to m3h and kPa.
            .Region = SwEnum.Parse(Of DalvirixRegion)(.CustomerInformationField("Region"), DalvirixRegion.AM)
            If .Region = DalvirixRegion.AM Then
                .FlowUnits = DalvirixFlowUnit.GPM
                .PressureUnits = DalvirixPressureUnit.psi
            Else
                .FlowUnits = SwEnum.Parse(Of DalvirixFlowUnit)(.CustomerInformationField("FlowUnits"), DalvirixFlowUnit.m3h)
                .PressureUnits = SwEnum.Parse(Of DalvirixPressureUnit)(.CustomerInformationField("PressureUnits"), DalvirixPressureUnit.kPa)
            End If
        End With

        ' The counter is incremented in SQL rather than from the row read above. If this update
        ' fails, the method returns False even though the globals were already changed.
        strSql = "UPDATE Users SET LoginCount = " & _
                    "LoginCount + 1, LastLoggedIn = GetDate() WHERE UserAcctNumber =  " & _
                    DalvirixGlobals.Current.UserAcctNumber
        DalvirixGlobals.Current.DalvirixUsersConnection.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then Return False
        Return True

    End Function

    ''' <summary>
    ''' Sends the stored password in a body read from
    ''' Resources\EmailBody-PasswordRecoveryText-&lt;language&gt;.txt. The path is mapped through
    ''' the current HTTP context, so the method needs a running web request.
    ''' </summary>
    Public Shared Function EmailPasswordToUser(ByVal strEmail As String, ByVal strAdminContact As String, ByVal strEmailFrom As String, ByRef strError As String) As Boolean

        Dim strSql As String = String.Empty
        strSql = "SELECT * FROM Users WHERE CustomerEmail = " & SwString.StrSql(strEmail)
        Dim dr As DataRow = DalvirixGlobals.Current.DalvirixUsersConnection.ExecuteDataRow(strSql, "Users", strError)
        If strError <> String.Empty Then Return False
        If dr Is Nothing Then
            strError = "Unable to find user with e-mail address '" & strEmail & "'"
            Return False
        End If

        Dim strFileName As String = System.Web.HttpContext.Current.Server.MapPath("Resources\EmailBody-PasswordRecoveryText-" & DalvirixGlobals.Current.Language.ToString & ".txt")
        Dim strBody As String = IO.SwFile.FileReadAll(strFileName, strError)
        ' An empty body ends here, and this message replaces any error text the file read set.
        If strBody.Length = 0 Then
            strError = "Unable to find e-mail message body."
            Return False
        End If
        ' Fills the [EmailAddress], [Password] and [AdminContact] placeholders in the template.
        strBody = strBody.Replace("[EmailAddress]", strEmail)
        strBody = strBody.Replace("[Password]", dr.GetStringValue("Password", ""))
        strBody = strBody.Replace("[AdminContact]", strAdminContact)
        Dim mail As System.Net.Mail.MailMessage = New System.Net.Mail.MailMessage(strEmailFrom, strEmail, _
             "Your Dalvirix Password", strBody)

        ' SendMail returns the error text itself; empty means the message was sent.
        strError = Net.SwMail.SendMail(mail)
        If strError <> String.Empty Then Return False
        Return True

    End Function

    ''' <summary>
    ''' Writes only through the CustomerInformationField setter of the current globals; no SQL runs
    ''' here.
    ''' </summary>
    Public Shared Sub SaveCustomScheduleColumns(ByVal strCustomScheduleColumns As String)
        DalvirixGlobals.Current.CustomerInformationField("CustomScheduleColumns") = strCustomScheduleColumns
    End Sub

    ''' <summary>
    ''' The column name comes from the enum name, so a value named X reads CustomXColumns for the
    ''' logged-in account. An error or a NULL gives an empty array. An empty string is not NULL, so
    ''' it still splits into one empty element.
    ''' </summary>
    Public Shared Function GetCustomColumns(ByVal intScheduleTableName As ScheduleTableName) As String()
        Dim strFieldName As String = "Custom" & intScheduleTableName.ToString & "Columns"
        Dim strSql As String = "SELECT " & strFieldName & " FROM Users Where UserAcctNumber = " & DalvirixGlobals.Current.UserAcctNumber
        Dim strError As String = String.Empty
        Dim strCustomColumns As String = DalvirixGlobals.Current.DalvirixUsersConnection.ExecuteScalarString(strSql, strError)
        If strError <> String.Empty OrElse strCustomColumns Is Nothing Then Return New String() {}
        Return strCustomColumns.Split(","c)
    End Function

End Class
