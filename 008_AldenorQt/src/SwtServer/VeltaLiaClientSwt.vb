' Sends each server action as an XML request over HTTP and turns the answer into user, office,
' licence and account objects, numbers or text. CallServer is the single path to the server: it
' reads the address from the ini file, builds the request from name-value pairs, posts it and
' returns a response only when no error was reported. CallServerDataTable, UsersFromTable and
' LicenseFromTable are layered on top of it and pass Nothing upward, so a failed call stays
' distinct from an empty result. Errors come back through a ByRef strError, or as the returned
' string for the save and update methods, where an empty string means success.
Imports Aldenor.Types
Imports Aldenor.Qt.UI.Clapton
Imports Aldenor.Qt.Node.CustomerAccounts

Namespace SwtServer
    ''' <summary>
    ''' Client of the Aldenor (SWT) server: users, licences and customer accounts. Each call posts
    ''' &lt;Request&gt;&lt;Action/&gt;&lt;Parameters&gt;&lt;Parameter Name=""/&gt;…&lt;/Parameters&gt;&lt;/Request&gt;
    ''' to the address in the ini file ([SwtServer] Url) and reads a VeltaLiaResponseMessageSwt;
    ''' lists come back as DataTables.
    ''' </summary>
    Public Class VeltaLiaClientSwt

        Public Shared Function ServerUrl() As String
            ' With no global context there is no ini file, so the empty address makes CallServer
            ' fail with its "not set" message.
            If VeltaLiaGlobals.Current Is Nothing Then Return String.Empty
            Return VeltaLiaGlobals.Current.IniFile.ReadEntry("SwtServer", "Url", "", False)
        End Function

        ''' <summary>
        ''' Nothing, with strError set, when the server cannot be reached or answers with an error.
        ''' Parameters are given as name, value pairs.
        ''' </summary>
        Private Shared Function CallServer(ByVal action As VeltaLiaActionSwt, ByRef strError As String, ByVal ParamArray nameValues() As Object) As VeltaLiaResponseMessageSwt
            ' strError is cleared first, so a caller can test it for emptiness even when it passed
            ' in an older message.
            strError = String.Empty
            Dim strUrl As String = ServerUrl()
            If strUrl = String.Empty Then
                strError = "The Aldenor Server address is not set ([SwtServer] Url)."
                Return Nothing
            End If
            Dim xmlDoc As New System.Xml.XmlDocument
            Dim xmlRequest As System.Xml.XmlElement = xmlDoc.CreateElement("Request")
            xmlDoc.AppendChild(xmlRequest)
            xmlRequest.AppendChild(xmlDoc.CreateElement("Action")).InnerText = action.ToString
            Dim xmlParameters As System.Xml.XmlElement = CType(xmlRequest.AppendChild(xmlDoc.CreateElement("Parameters")), System.Xml.XmlElement)
            ' Pairs are read two at a time. Eight items give i = 0, 2, 4, 6. With an odd count,
            ' such as five, the loop stops at i = 2 and the trailing name is dropped. With no
            ' items the upper bound is -2 and no Parameter elements are written.
            For i As Integer = 0 To nameValues.Length - 2 Step 2
                Dim xmlParameter As System.Xml.XmlElement = CType(xmlParameters.AppendChild(xmlDoc.CreateElement("Parameter")), System.Xml.XmlElement)
                xmlParameter.SetAttribute("Name", CStr(nameValues(i)))
                ' Nothing becomes empty text. Integers and other values are sent through ToString.
                ' Setting InnerText escapes markup, so a parameter holding XML, such as NodeXml's
                ' output, is carried as text.
                xmlParameter.InnerText = If(nameValues(i + 1) Is Nothing, String.Empty, nameValues(i + 1).ToString)
            Next
            Try
                Using wc As New System.Net.WebClient
                    wc.Encoding = System.Text.Encoding.UTF8
                    wc.Headers(System.Net.HttpRequestHeader.ContentType) = "text/xml; charset=utf-8"
                    ' The proxy is applied only when the global context exists. Otherwise
                    ' WebClient keeps its default proxy.
                    If VeltaLiaGlobals.Current IsNot Nothing Then wc.Proxy = VeltaLiaGlobals.Current.GetProxy()
                    ' UploadString sends the request as a POST and blocks until the whole reply
                    ' string is read. The reply is then parsed into a response message.
                    Dim response As New VeltaLiaResponseMessageSwt(wc.UploadString(strUrl, xmlDoc.OuterXml))
                    ' A reply that arrives but reports an error is treated like a failure: the
                    ' caller gets Nothing and the server's status message.
                    If response.HasError Then
                        strError = response.StatusMessage
                        Return Nothing
                    End If
                    Return response
                End Using
            Catch ex As Exception
                strError = "Unable to reach the Aldenor Server: " & ex.Message
                Return Nothing
            End Try
        End Function

        Private Shared Function CallServerDataTable(ByVal action As VeltaLiaActionSwt, ByRef strError As String, ByVal ParamArray nameValues() As Object) As DataTable
            ' The ParamArray is passed on as the array itself, so the pairs reach CallServer
            ' unchanged and are not wrapped in another level.
            Dim response As VeltaLiaResponseMessageSwt = CallServer(action, strError, nameValues)
            ' A failed call returns Nothing, not an empty table, so callers can tell failure from
            ' "no rows".
            If response Is Nothing Then Return Nothing
            Return response.GetDataAsDataTable()
        End Function

        ''' <summary>
        ''' Wraps whatever the node writes under a Node element and returns it as one XML string,
        ''' which is sent as a single parameter value.
        ''' </summary>
        Private Shared Function NodeXml(ByVal node As Node.Base.VeltaLiaNode) As String
            Dim xmlDoc As New System.Xml.XmlDocument
            Dim xmlNode As System.Xml.XmlElement = xmlDoc.CreateElement("Node")
            xmlDoc.AppendChild(xmlNode)
            node.SaveToXml(xmlNode)
            Return xmlNode.OuterXml
        End Function

        Private Shared Function UsersFromTable(ByVal dt As DataTable) As VeltaLiaUserList
            ' Nothing is passed through so a failed call stays distinguishable from an empty list.
            If dt Is Nothing Then Return Nothing
            Dim list As New VeltaLiaUserList
            For Each dr As DataRow In dt.Rows
                Dim user As New VeltaLiaUserNode
                user.LoadFromDataRow(dr)
                list.Add(user)
            Next
            Return list
        End Function

        Private Shared Function LicenseFromTable(ByVal dt As DataTable) As VeltaLiaClaptonAccount
            ' Only the first row is read; any further rows are ignored.
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Dim acct As New VeltaLiaClaptonAccount
            acct.LoadFromDataRow(dt.Rows(0))
            Return acct
        End Function

#Region "Users"
        Public Function LoginUser(ByVal strEmail As String, ByVal strPassword As String, ByRef strError As String) As VeltaLiaUserNode
            Dim list As VeltaLiaUserList = UsersFromTable(CallServerDataTable(VeltaLiaActionSwt.LoginUser, strError, "Email", strEmail, "Password", strPassword))
            ' An empty list with no error means the server answered but matched no user, so a
            ' default message is supplied. A server or network error keeps its own text.
            If list Is Nothing OrElse list.Count = 0 Then
                If strError = String.Empty Then strError = "The email address or password is not valid."
                Return Nothing
            End If
            Return list(0)
        End Function

        Public Shared Function GetUsers(ByVal intCustomerAccountNumber As Integer, ByRef strError As String) As VeltaLiaUserList
            Return UsersFromTable(CallServerDataTable(VeltaLiaActionSwt.GetUserList, strError, "CustomerAccountNumber", intCustomerAccountNumber))
        End Function

        Public Shared Function GetUser(ByVal intCustomerUserNumber As Integer, ByVal intCustomerAccountNumber As Integer, ByRef strError As String) As VeltaLiaUserNode
            ' The whole user list of the account is fetched and searched here, so this costs one
            ' full list call per lookup.
            Dim list As VeltaLiaUserList = GetUsers(intCustomerAccountNumber, strError)
            If list Is Nothing Then Return Nothing
            Dim user As VeltaLiaUserNode = list.FindByCustomerUserNumber(intCustomerUserNumber)
            ' strError is set only when the lookup finds nothing. A failed list call has already
            ' set strError and returned above.
            If user Is Nothing Then strError = "User " & intCustomerUserNumber.ToString & " was not found."
            Return user
        End Function

        ''' <summary>
        ''' Returns the new user's customer user number; 0 on failure.
        ''' </summary>
        Public Function AddUser(ByVal intCustomerAccountNumber As Integer, ByVal qtUser As VeltaLiaUserNode, ByVal strPassword As String, ByRef strError As String) As Integer
            ' The user is sent as node XML, while the account number and password travel as
            ' separate parameters.
            Dim response As VeltaLiaResponseMessageSwt = CallServer(VeltaLiaActionSwt.AddUser, strError, "CustomerAccountNumber", intCustomerAccountNumber, "User", NodeXml(qtUser), "Password", strPassword)
            If response Is Nothing Then Return 0
            Return SwInteger.Parse(response.Data, 0, "")
        End Function

        Public Function UpdateUser(ByVal qtUser As VeltaLiaUserNode) As String
            Dim strError As String = String.Empty
            ' Only the error matters here. The response is discarded, and an empty return string
            ' means the update succeeded.
            CallServer(VeltaLiaActionSwt.UpdateUser, strError, "User", NodeXml(qtUser))
            Return strError
        End Function

        Public Function GetOffices(ByVal intCustomerAccountNumber As Integer, ByRef strError As String) As VeltaLiaOfficeList
            Dim dt As DataTable = CallServerDataTable(VeltaLiaActionSwt.GetOffices, strError, "CustomerAccountNumber", intCustomerAccountNumber)
            If dt Is Nothing Then Return Nothing
            Dim list As New VeltaLiaOfficeList
            For Each dr As DataRow In dt.Rows
                Dim office As New VeltaLiaOfficeNode
                office.LoadFromDataRow(dr)
                list.Add(office)
            Next
            Return list
        End Function

        ''' <summary>
        ''' The family of linked accounts the account belongs to; 0 when it belongs to none.
        ''' </summary>
        Public Shared Function GetAccountFamilyNumber(ByVal intCustomerAccountNumber As Integer, ByRef strError As String) As Integer
            ' Uses the same server action as GetPmCustomerAccount and reads only one column from
            ' the first row.
            Dim dt As DataTable = CallServerDataTable(VeltaLiaActionSwt.GetPmCustomerAccount, strError, "CustomerAccountNumber", intCustomerAccountNumber)
            ' A failed call, a missing row, a missing column and a DBNull all return 0, so callers
            ' check strError to tell failure from "no family".
            If dt Is Nothing OrElse dt.Rows.Count = 0 OrElse Not dt.Columns.Contains("AccountFamilyNumber") OrElse IsDBNull(dt.Rows(0)("AccountFamilyNumber")) Then Return 0
            Return CInt(dt.Rows(0)("AccountFamilyNumber"))
        End Function

        Public Shared Function LogUnhandledException(ByVal strException As String, ByRef strError As String) As Boolean
            ' True when the server answered without reporting an error. The returned data is not
            ' read.
            Return CallServer(VeltaLiaActionSwt.LogUnhandledException, strError, "Exception", strException) IsNot Nothing
        End Function
#End Region

#Region "Licences"
        ''' <summary>
        ''' Returns the licence account number the server registered; 0 on failure.
        ''' </summary>
        Public Function RegisterLicense(ByVal qtUser As VeltaLiaUserNode, ByVal strPassword As String, ByVal strPasscode As String, ByVal strMachineCode As String, ByVal strMachineName As String, ByRef strError As String) As Integer
            ' The email address comes from the user node, so qtUser must not be Nothing.
            Dim response As VeltaLiaResponseMessageSwt = CallServer(VeltaLiaActionSwt.RegisterLicense, strError,
                "Email", qtUser.EmailAddress.Value, "Password", strPassword, "Passcode", strPasscode, "MachineCode", strMachineCode, "MachineName", strMachineName)
            If response Is Nothing Then Return 0
            Return SwInteger.Parse(response.Data, 0, "")
        End Function

        Public Function GetLicenseAccount(ByVal intLicenseAccountNumber As Integer, ByRef strError As String) As VeltaLiaClaptonAccount
            Return LicenseFromTable(CallServerDataTable(VeltaLiaActionSwt.GetPmLicenseAccountEncrypted, strError, "LicenseAccountNumber", intLicenseAccountNumber))
        End Function

        Public Function RefreshLicense(ByVal objLicense As VeltaLiaClaptonAccount, ByVal strTransactionType As String, ByRef strError As String) As Boolean
            ' The licence goes up in its encrypted string form. True means the server accepted the
            ' call without an error.
            Return CallServer(VeltaLiaActionSwt.RefreshLicense, strError, "License", objLicense.ToEncryptedString(), "TransactionType", strTransactionType) IsNot Nothing
        End Function

        ''' <summary>
        ''' Returns the passcode that registers the licence again.
        ''' </summary>
        Public Function GiveBackLicense(ByVal objLicense As VeltaLiaClaptonAccount, ByRef strError As String) As String
            Dim response As VeltaLiaResponseMessageSwt = CallServer(VeltaLiaActionSwt.GiveBackLicense, strError, "License", objLicense.ToEncryptedString())
            ' On failure an empty string comes back and the reason is in strError.
            If response Is Nothing Then Return String.Empty
            Return response.Data
        End Function

        Public Function GetPmLicenseAccounts(ByVal intCustomerAccountNumber As Integer, ByRef strError As String) As VeltaLiaClaptonAccountList
            Dim dt As DataTable = CallServerDataTable(VeltaLiaActionSwt.GetPmLicenseAccounts, strError, "CustomerAccountNumber", intCustomerAccountNumber)
            ' Builds one licence account per row. Nothing signals a failed call, while an empty
            ' list means the customer has no licences.
            If dt Is Nothing Then Return Nothing
            Dim list As New VeltaLiaClaptonAccountList
            For Each dr As DataRow In dt.Rows
                Dim acct As New VeltaLiaClaptonAccount
                acct.LoadFromDataRow(dr)
                list.Add(acct)
            Next
            Return list
        End Function

        Public Function CreatePmLicenseAccount(ByVal objLicense As VeltaLiaClaptonAccount) As String
            Dim strError As String = String.Empty
            ' Like the other save methods, only the error text is returned; empty means the server
            ' accepted the licence.
            CallServer(VeltaLiaActionSwt.CreatePmLicenseAccount, strError, "License", objLicense.ToEncryptedString())
            Return strError
        End Function

        Public Function UpdatePmLicenseAccount(ByVal objLicense As VeltaLiaClaptonAccount) As String
            Dim strError As String = String.Empty
            CallServer(VeltaLiaActionSwt.UpdatePmLicenseAccount, strError, "License", objLicense.ToEncryptedString())
            Return strError
        End Function
#End Region

#Region "Customer accounts"
        Public Function SetStudioStartPath(ByVal intCustomerAccountNumber As Integer, ByVal strPath As String) As String
            Dim strError As String = String.Empty
            ' A Nothing path is sent as empty text, because CallServer turns Nothing values into
            ' empty strings.
            CallServer(VeltaLiaActionSwt.SetStudioStartPath, strError, "CustomerAccountNumber", intCustomerAccountNumber, "Path", strPath)
            Return strError
        End Function

        Public Function GetStudioStartPath(ByVal intCustomerAccountNumber As Integer, ByRef strError As String) As String
            Dim response As VeltaLiaResponseMessageSwt = CallServer(VeltaLiaActionSwt.GetStudioStartPath, strError, "CustomerAccountNumber", intCustomerAccountNumber)
            If response Is Nothing Then Return String.Empty
            Return response.Data
        End Function

        Public Function GetPmCustomerAccounts(ByRef strError As String) As DataTable
            ' No parameters are sent; the server's table is returned as is, or Nothing on failure.
            Return CallServerDataTable(VeltaLiaActionSwt.GetPmCustomerAccounts, strError)
        End Function

        Public Function GetPmCustomerAccount(ByVal intCustomerAccountNumber As Integer, ByRef strError As String) As VeltaLiaCustomerAccountNode
            Dim dt As DataTable = CallServerDataTable(VeltaLiaActionSwt.GetPmCustomerAccount, strError, "CustomerAccountNumber", intCustomerAccountNumber)
            ' Nothing covers both a failed call and an unknown account. Only strError tells them
            ' apart.
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Dim acct As New VeltaLiaCustomerAccountNode
            acct.LoadFromDataRow(dt.Rows(0))
            Return acct
        End Function

        Public Function SavePmCustomerAccount(ByVal acct As VeltaLiaCustomerAccountNode) As String
            Dim strError As String = String.Empty
            CallServer(VeltaLiaActionSwt.SavePmCustomerAccount, strError, "CustomerAccount", NodeXml(acct))
            Return strError
        End Function
#End Region

    End Class
End Namespace
