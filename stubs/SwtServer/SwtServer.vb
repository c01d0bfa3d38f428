' Stand-in for the Aldenor (SWT) account server: keeps the users, offices, customer accounts and Studio start paths it is
' given (in SwtServer.xml of its data folder) and answers the Studio's <Request><Action/><Parameters/></Request> posts from
' them with <Response><Status/><Data/></Response>; every licence action is refused.
Imports System.Data
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml

Public Class SwtServer

    Public ReadOnly Property DataFile As String
    Private ReadOnly mvarData As New DataSet("SwtServer")
    Private mvarListener As HttpListener

    Private Shared ReadOnly LicenceActions As String() = {"GetPmLicenseAccountEncrypted", "RegisterLicense", "GetPmLicenseAccounts",
        "CreatePmLicenseAccount", "UpdatePmLicenseAccount", "GiveBackLicense", "RefreshLicense"}

    Public Sub New(strDataFolder As String)
        Directory.CreateDirectory(strDataFolder)
        DataFile = Path.Combine(strDataFolder, "SwtServer.xml")
        If File.Exists(DataFile) Then mvarData.ReadXml(DataFile, XmlReadMode.ReadSchema)
        For Each strTable As String In {"Users", "Offices", "CustomerAccounts", "StartPaths", "Exceptions"}
            If Not mvarData.Tables.Contains(strTable) Then mvarData.Tables.Add(strTable)
        Next
    End Sub

    Public Sub Listen(intPort As Integer)
        mvarListener = New HttpListener()
        mvarListener.Prefixes.Add("http://127.0.0.1:" & intPort & "/")
        mvarListener.Start()
        Dim t As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Private Sub Serve()
        While mvarListener.IsListening
            Dim ctx As HttpListenerContext = mvarListener.GetContext()
            Dim strResponse As String
            Try
                Using reader As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
                    SyncLock mvarData
                        strResponse = Answer(reader.ReadToEnd())
                    End SyncLock
                End Using
            Catch ex As Exception
                strResponse = Response("Error", ex.Message, "")
            End Try
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(strResponse)
            ctx.Response.ContentType = "text/xml; charset=utf-8"
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        End While
    End Sub

    ''' <summary>The response to one request.</summary>
    Public Function Answer(strRequest As String) As String
        Dim xmlDoc As New XmlDocument With {.XmlResolver = Nothing}
        xmlDoc.LoadXml(strRequest)
        Dim strAction As String = xmlDoc.SelectSingleNode("Request/Action").InnerText
        Dim p As New Dictionary(Of String, String)
        For Each xmlParameter As XmlElement In xmlDoc.SelectNodes("Request/Parameters/Parameter")
            p(xmlParameter.GetAttribute("Name")) = xmlParameter.InnerText
        Next
        If Array.IndexOf(LicenceActions, strAction) >= 0 Then Return Response("Error", "Licence actions are refused by this server.", "")

        Dim dtUsers As DataTable = mvarData.Tables("Users")
        Select Case strAction
            Case "LoginUser"
                Return Table(dtUsers, Function(dr) Value(dr, "EmailAddress") = p("Email") AndAlso Value(dr, "Password") = p("Password") AndAlso p("Password") <> "")
            Case "GetUserList"
                Return Table(dtUsers, Function(dr) Value(dr, "CustomerAccountNumber") = p("CustomerAccountNumber"))
            Case "AddUser"
                Dim dr As DataRow = Store(dtUsers, p("User"), Nothing)
                Dim intNumber As Integer = dtUsers.Rows.Cast(Of DataRow).Select(Function(r) If(Integer.TryParse(Value(r, "CustomerUserNumber"), 0), CInt(Value(r, "CustomerUserNumber")), 0)).DefaultIfEmpty(0).Max() + 1
                Column(dtUsers, "CustomerUserNumber") : dr("CustomerUserNumber") = intNumber.ToString
                Column(dtUsers, "CustomerAccountNumber") : dr("CustomerAccountNumber") = p("CustomerAccountNumber")
                Column(dtUsers, "Password") : dr("Password") = p("Password")
                Return Saved(intNumber.ToString)
            Case "UpdateUser"
                Dim dictUser As Dictionary(Of String, String) = NodeValues(p("User"))
                Dim drUser As DataRow = dtUsers.Rows.Cast(Of DataRow).FirstOrDefault(Function(r) Value(r, "CustomerUserNumber") = Field(dictUser, "CustomerUserNumber") AndAlso Value(r, "CustomerAccountNumber") = Field(dictUser, "CustomerAccountNumber"))
                If drUser Is Nothing Then Return Response("Error", "The user was not found.", "")
                Store(dtUsers, p("User"), drUser)
                Return Saved("")
            Case "GetOffices"
                Return Table(mvarData.Tables("Offices"), Function(dr) Value(dr, "CustomerAccountNumber") = p("CustomerAccountNumber"))
            Case "GetPmCustomerAccounts"
                Return Table(mvarData.Tables("CustomerAccounts"), Function(dr) True)
            Case "GetPmCustomerAccount"
                Return Table(mvarData.Tables("CustomerAccounts"), Function(dr) Value(dr, "CustomerAccountNumber") = p("CustomerAccountNumber"))
            Case "SavePmCustomerAccount"
                Dim dtAccounts As DataTable = mvarData.Tables("CustomerAccounts")
                Dim strNumber As String = Field(NodeValues(p("CustomerAccount")), "CustomerAccountNumber")
                Store(dtAccounts, p("CustomerAccount"), dtAccounts.Rows.Cast(Of DataRow).FirstOrDefault(Function(r) strNumber <> "" AndAlso Value(r, "CustomerAccountNumber") = strNumber))
                Return Saved("")
            Case "SetStudioStartPath"
                Dim dtPaths As DataTable = mvarData.Tables("StartPaths")
                Dim drPath As DataRow = dtPaths.Rows.Cast(Of DataRow).FirstOrDefault(Function(r) Value(r, "CustomerAccountNumber") = p("CustomerAccountNumber"))
                If drPath Is Nothing Then
                    Column(dtPaths, "CustomerAccountNumber") : Column(dtPaths, "Path")
                    drPath = dtPaths.Rows.Add()
                    drPath("CustomerAccountNumber") = p("CustomerAccountNumber")
                End If
                drPath("Path") = p("Path")
                Return Saved("")
            Case "GetStudioStartPath"
                Dim drPath As DataRow = mvarData.Tables("StartPaths").Rows.Cast(Of DataRow).FirstOrDefault(Function(r) Value(r, "CustomerAccountNumber") = p("CustomerAccountNumber"))
                Return Response("Success", "", If(drPath Is Nothing, "", SecurityElement(Value(drPath, "Path"))))
            Case "LogUnhandledException"
                Dim dtExceptions As DataTable = mvarData.Tables("Exceptions")
                Column(dtExceptions, "Exception") : Column(dtExceptions, "Logged")
                dtExceptions.Rows.Add(p("Exception"), DateTime.Now.ToString("s"))
                Return Saved("")
        End Select
        Return Response("Error", "Unknown action " & strAction, "")
    End Function

    Private Shared Function Response(strType As String, strMessage As String, strData As String) As String
        Return "<Response><Status><Type>" & strType & "</Type><Message>" & SecurityElement(strMessage) & "</Message></Status><Data>" & strData & "</Data></Response>"
    End Function

    Private Shared Function SecurityElement(str As String) As String
        Return Global.System.Security.SecurityElement.Escape(str)
    End Function

    Private Function Saved(strData As String) As String
        mvarData.WriteXml(DataFile, XmlWriteMode.WriteSchema)
        Return Response("Success", "", SecurityElement(strData))
    End Function

    ''' <summary>The rows that fit, written with their schema (without passwords) as the Data of the response.</summary>
    Private Shared Function Table(dt As DataTable, fnFits As Func(Of DataRow, Boolean)) As String
        Dim dtOut As DataTable = dt.Clone()
        For Each dr As DataRow In dt.Rows
            If fnFits(dr) Then dtOut.ImportRow(dr)
        Next
        If dtOut.Columns.Contains("Password") Then dtOut.Columns.Remove("Password")
        Dim sb As New StringBuilder
        Using writer As XmlWriter = XmlWriter.Create(sb, New XmlWriterSettings With {.OmitXmlDeclaration = True})
            dtOut.WriteXml(writer, XmlWriteMode.WriteSchema)
        End Using
        Return Response("Success", "", sb.ToString)
    End Function

    ''' <summary>The property values of a node's XML (Node/Properties/Name, a date by its Date text).</summary>
    Private Shared Function NodeValues(strNodeXml As String) As Dictionary(Of String, String)
        Dim dict As New Dictionary(Of String, String)
        Dim xmlDoc As New XmlDocument With {.XmlResolver = Nothing}
        xmlDoc.LoadXml(strNodeXml)
        For Each xmlProperty As XmlElement In xmlDoc.SelectNodes("Node/Properties/*")
            Dim xmlDate As XmlNode = xmlProperty.SelectSingleNode("Date")
            dict(xmlProperty.Name) = If(xmlDate Is Nothing, xmlProperty.InnerText, xmlDate.InnerText)
        Next
        Return dict
    End Function

    ''' <summary>Writes the node's values into dr (a new row when Nothing), adding the columns it needs.</summary>
    Private Shared Function Store(dt As DataTable, strNodeXml As String, dr As DataRow) As DataRow
        If dr Is Nothing Then dr = dt.Rows.Add()
        For Each kv As KeyValuePair(Of String, String) In NodeValues(strNodeXml)
            Column(dt, kv.Key)
            dr(kv.Key) = kv.Value
        Next
        Return dr
    End Function

    Private Shared Sub Column(dt As DataTable, strName As String)
        If Not dt.Columns.Contains(strName) Then dt.Columns.Add(strName, GetType(String))
    End Sub

    Private Shared Function Value(dr As DataRow, strName As String) As String
        If Not dr.Table.Columns.Contains(strName) OrElse IsDBNull(dr(strName)) Then Return ""
        Return CStr(dr(strName))
    End Function

    Private Shared Function Field(dict As Dictionary(Of String, String), strKey As String) As String
        Return If(dict.ContainsKey(strKey), dict(strKey), "")
    End Function

End Class
