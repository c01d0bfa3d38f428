' Hosts a WCF service for the mobile app inside this process. Start opens one shared instance
' behind an HTTPS endpoint, and each Begin/End pair of the contract runs its work on a task that
' doubles as the IAsyncResult. Most requests find the company by customer account number among the
' host's MobileWebServiceServers and query that company's database through a wrapper that turns
' error text into exceptions. The rows are then mapped into contract objects or dynamic-object
' collections. Most calls catch failures and return them inside the result object; those wrapped
' in RunForResult also report them to the host. Start, Stop and IsRunning share one static
' ServiceHost.
Imports System.ServiceModel
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Qt.Server
Imports EvdaVia.DynamicObjects
Imports EvdaVia.MobileWebService

''' <summary>What the mobile web service needs from the program that hosts it.</summary>
Public Interface IVeltaLiaCustomerWebServiceHost
    ''' <summary>
    ''' This list is searched on every request rather than copied when the service starts.
    ''' </summary>
    ReadOnly Property MobileWebServiceServers As IEnumerable(Of VeltaLiaCompanyConnectionInfo)
    ReadOnly Property TaskSchedulerServers As IEnumerable(Of VeltaLiaCompanyConnectionInfo)
    ReadOnly Property TaskScheduler As VeltaLiaTaskScheduler
    ''' <summary>
    ''' Receives every error the service reports, including the error logs sent by the mobile app
    ''' itself.
    ''' </summary>
    Function HandleError(strError As String) As Boolean
End Interface

''' <summary>
''' The studio's web service for the mobile app (the IStudioMobileWebService contract), served at
''' https://ServiceAddress:Port/ServiceRoot/MobileWebService for the companies the host serves.
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple)>
Public Class VeltaLiaStudioCustomerWebSevice
    Implements IStudioMobileWebService

    ''' <summary>
    ''' These are read when Start builds the endpoint and again on each global login reply. A change
    ''' moves the endpoint only on the next Start, but it shows in login replies at once.
    ''' </summary>
    Public Shared Property ServiceAddress As String = "127.0.0.1"
    Public Shared Property Port As Integer = 8080
    Public Shared Property ServiceRoot As String = "AldenorStudio"

    ''' <summary>
    ''' The one host for the whole process. It is Nothing before the first Start, after Stop, and
    ''' after a failed Start.
    ''' </summary>
    Private Shared mvarServiceHost As ServiceHost
    Private ReadOnly mvarHost As IVeltaLiaCustomerWebServiceHost

    ''' <summary>
    ''' Private, so instances exist only through Start, which hands this object to ServiceHost as
    ''' its singleton, as InstanceContextMode.Single requires. ConcurrencyMode.Multiple lets calls
    ''' run on it at the same time, and the only instance state it holds is the read-only host
    ''' reference.
    ''' </summary>
    Private Sub New(host As IVeltaLiaCustomerWebServiceHost)
        mvarHost = host
    End Sub

    Public Shared Function IsRunning() As Boolean
        ' A host that is still opening, faulted or closed counts as not running, so Start builds a
        ' new one in its place.
        Return mvarServiceHost IsNot Nothing AndAlso mvarServiceHost.State = CommunicationState.Opened
    End Function

    Public Shared Sub Start(host As IVeltaLiaCustomerWebServiceHost)
        If IsRunning() Then Exit Sub
        Try
            ' Transport mode makes the endpoint HTTPS only. Both size limits are raised to the
            ' same maximum, as buffered transfer requires them to match, so large tables and file
            ' contents fit in one message.
            Dim binding As New BasicHttpBinding(BasicHttpSecurityMode.Transport) With {.MaxReceivedMessageSize = Integer.MaxValue, .MaxBufferSize = Integer.MaxValue}
            mvarServiceHost = New ServiceHost(New VeltaLiaStudioCustomerWebSevice(host))
            ' For example, with the defaults and ServiceRoot AldenorStudio, the path ends in
            ' /AldenorStudio/MobileWebService on port 8080.
            mvarServiceHost.AddServiceEndpoint(GetType(IStudioMobileWebService), binding, "https://" & ServiceAddress & ":" & Port.ToString & "/" & ServiceRoot & "/MobileWebService")
            mvarServiceHost.Open()
        Catch ex As Exception
            ' Clearing the field after a failed Open lets IsRunning report False, so a later Start
            ' tries again from scratch.
            mvarServiceHost = Nothing
            host.HandleError("Unable to start the mobile web service: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The name is bracketed because Stop is a Visual Basic keyword.
    ''' </summary>
    Public Shared Sub [Stop]()
        If mvarServiceHost Is Nothing Then Exit Sub
        mvarServiceHost.Close()
        mvarServiceHost = Nothing
    End Sub

#Region "Helpers"
    ''' <summary>
    ''' Adapts a synchronous function to the Begin half of the asynchronous pattern WCF expects. The
    ''' Task serves as the IAsyncResult and carries asyncState as its AsyncState. The callback runs
    ''' in a continuation once work ends, whether it succeeded or threw.
    ''' </summary>
    Private Shared Function BeginCall(Of T)(work As Func(Of T), callback As AsyncCallback, asyncState As Object) As IAsyncResult
        Dim task As Task(Of T) = Task.Factory.StartNew(Function(s) work(), asyncState)
        If callback IsNot Nothing Then task.ContinueWith(Sub(done) callback(done))
        Return task
    End Function

    Private Shared Function EndCall(Of T)(asyncResult As IAsyncResult) As T
        ' Result blocks until the task is done and rethrows a failure from work wrapped in an
        ' AggregateException. The cast succeeds only for an IAsyncResult made by BeginCall with
        ' the same T.
        Return DirectCast(asyncResult, Task(Of T)).Result
    End Function

    ''' <summary>
    ''' Throws for an account that is not in the host's list. Callers turn that exception into an
    ''' error in their result through their own Try block or RunForResult.
    ''' </summary>
    Private Function GetConnection(intCustomerAccountNumber As Integer) As SwDbConnection
        Dim cci As VeltaLiaCompanyConnectionInfo = mvarHost.MobileWebServiceServers.FirstOrDefault(Function(c) c.CustomerAccountNumber = intCustomerAccountNumber)
        If cci Is Nothing Then Throw New ApplicationException("The account " & intCustomerAccountNumber.ToString & " is not served here.")
        ' The connection is created lazily and kept by the company object, so later requests for
        ' the same account reuse it.
        Return cci.SqlServerConnection
    End Function

    ''' <summary>
    ''' Converts the error-text style of VeltaLiaStudioSql into an exception, so any query problem
    ''' lands in the caller's Catch block. values are passed on as the query's parameter values.
    ''' </summary>
    Private Shared Function ExecuteDataTable(conn As SwDbConnection, strSql As String, ParamArray values() As Object) As DataTable
        Dim strError As String = String.Empty
        Dim dt As DataTable = VeltaLiaStudioSql.ExecuteDataTable(conn, strSql, strError, values)
        If strError <> String.Empty Then Throw New ApplicationException(strError)
        Return dt
    End Function

    ''' <summary>
    ''' Builds a dynamic class with one property per column, typed String where VeltaLiaDynamicClass
    ''' cannot hold the column's type, then one object per row. DBNull cells are left unset. Cells
    ''' of unsupported types are stored as their ToString text, so every value matches its declared
    ''' property type.
    ''' </summary>
    Private Shared Function ToCollection(dt As DataTable) As VeltaLiaDynamicObjectCollection
        Dim cls As New VeltaLiaDynamicClass
        For Each col As DataColumn In dt.Columns
            cls.AddProperty(New VeltaLiaDynamicPropertyDescription With {.Name = col.ColumnName, .TypeName = If(VeltaLiaDynamicClass.IsSupportedType(col.DataType), col.DataType, GetType(String)).AssemblyQualifiedName})
        Next
        ' The collection takes the table's name, so the client sees which table or view the rows
        ' came from.
        Dim result As New VeltaLiaDynamicObjectCollection With {.Name = dt.TableName, .SwClass = cls}
        For Each dr As DataRow In dt.Rows
            Dim obj As VeltaLiaDynamicObject = cls.CreateInstance()
            For Each col As DataColumn In dt.Columns
                If Not IsDBNull(dr(col)) Then obj(col.ColumnName) = If(VeltaLiaDynamicClass.IsSupportedType(col.DataType), dr(col), dr(col).ToString)
            Next
            result.Data.Add(obj)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Any exception from work becomes a result whose ResultError holds the message for the user
    ''' and the full exception text, after the message is also passed to the host's HandleError.
    ''' </summary>
    Private Function RunForResult(work As Func(Of VeltaLiaMobileServiceResult)) As VeltaLiaMobileServiceResult
        Try
            Return work()
        Catch ex As Exception
            mvarHost.HandleError("Mobile web service: " & ex.Message)
            Dim result As New VeltaLiaMobileServiceResult
            result.ResultError = New VeltaLiaMobileServiceError With {.ErrorType = ErrorType.Failure, .UserFriendlyMessage = ex.Message, .DetailedErrorMessage = ex.ToString}
            Return result
        End Try
    End Function

    Private Function FindUser(conn As SwDbConnection, strEmailAddress As String, strPassword As String) As DataRow
        ' Returns every column of VeltaLiaUsers, including Password; LocalLogin removes that
        ' column before replying.
        Dim dt As DataTable = ExecuteDataTable(conn, "SELECT * FROM VeltaLiaUsers WHERE EmailAddress = ? AND Password = ?", strEmailAddress, strPassword)
        ' Returns the first matching row, or Nothing when no user has this address and password.
        Return dt.Rows.Cast(Of DataRow).FirstOrDefault
    End Function
#End Region

#Region "IStudioMobileWebService"
    Public Function BeginGetDataTableFromSql(authKey As String, userId As Integer, sql As String, customerAccountNumber As Integer, callback As AsyncCallback, asyncState As Object) As IAsyncResult Implements IStudioMobileWebService.BeginGetDataTableFromSql
        ' Runs the SQL text exactly as the caller sent it against the account's database and
        ' returns the whole table as one dynamic collection.
        Return BeginCall(Function() RunForResult(Function()
                                                      Dim result As New VeltaLiaMobileServiceResult
                                                      result.DataCollections.Add(ToCollection(ExecuteDataTable(GetConnection(customerAccountNumber), sql)))
                                                      Return result
                                                  End Function), callback, asyncState)
    End Function

    Public Function EndGetDataTableFromSql(asyncResult As IAsyncResult) As VeltaLiaMobileServiceResult Implements IStudioMobileWebService.EndGetDataTableFromSql
        Return EndCall(Of VeltaLiaMobileServiceResult)(asyncResult)
    End Function

    Public Function BeginGlobalLogin(strEmailAddress As String, strPassword As String, deviceId As String, devicePushId As String, callback As AsyncCallback, asyncState As Object) As IAsyncResult Implements IStudioMobileWebService.BeginGlobalLogin
        ' Tries the credentials against every company served, not just one. Each match sets
        ' IsAuthorized and adds that account number to RemoteLoginDBs. UserID ends up as the id
        ' from the last company that matched.
        Return BeginCall(Function()
                             Dim response As New VeltaLiaMobileGlobalLoginResponse With {.WebServiceAddress = ServiceAddress & ":" & Port.ToString}
                             For Each cci As VeltaLiaCompanyConnectionInfo In mvarHost.MobileWebServiceServers
                                 Try
                                     Dim dr As DataRow = FindUser(cci.SqlServerConnection, strEmailAddress, strPassword)
                                     If dr Is Nothing Then Continue For
                                     response.IsAuthorized = True
                                     response.UserID = SwDataRow.GetIntegerValue(dr, "UserId", 0, 0)
                                     response.RemoteLoginDBs.Add(cci.CustomerAccountNumber.ToString)
                                 Catch ex As Exception
                                     ' An error in one company does not stop the loop; it is
                                     ' stored, and a later error overwrites an earlier one.
                                     response.ErrorMessage = ex.Message
                                 End Try
                             Next
                             ' The generic message is set only when no company matched and none
                             ' failed. For example, if the first company throws a connection error
                             ' and the second has no such user, IsAuthorized stays False and
                             ' ErrorMessage keeps the connection error.
                             If Not response.IsAuthorized AndAlso response.ErrorMessage = String.Empty Then response.ErrorMessage = "Invalid email address or password"
                             Return response
                         End Function, callback, asyncState)
    End Function

    Public Function EndGlobalLogin(asyncResult As IAsyncResult) As VeltaLiaMobileGlobalLoginResponse Implements IStudioMobileWebService.EndGlobalLogin
        Return EndCall(Of VeltaLiaMobileGlobalLoginResponse)(asyncResult)
    End Function

    Public Function BeginLocalLogin(customerAccountNumber As Integer, emailAddress As String, password As String, deviceId As String, devicePushId As String, callback As AsyncCallback, asyncState As Object) As IAsyncResult Implements IStudioMobileWebService.BeginLocalLogin
        Return BeginCall(Function() RunForResult(Function()
                                                      Dim result As New VeltaLiaMobileServiceResult
                                                      Dim dr As DataRow = FindUser(GetConnection(customerAccountNumber), emailAddress, password)
                                                      ' A wrong login is returned as a Failure in
                                                      ' ResultError, without an exception, so it is not
                                                      ' passed to the host's HandleError.
                                                      If dr Is Nothing Then
                                                          result.ResultError = New VeltaLiaMobileServiceError With {.ErrorType = ErrorType.Failure, .UserFriendlyMessage = "Invalid email address or password"}
                                                      Else
                                                          ' Clone copies only the schema, so the Password
                                                          ' column can be removed before the row is copied in;
                                                          ' the reply then carries every user column except
                                                          ' the password.
                                                          Dim dt As DataTable = dr.Table.Clone
                                                          dt.Columns.Remove("Password")
                                                          ' The values are fetched by column name from the
                                                          ' original row, so they line up with the reduced
                                                          ' column order.
                                                          dt.Rows.Add(dt.Columns.Cast(Of DataColumn).Select(Function(c) dr(c.ColumnName)).ToArray)
                                                          result.DataCollections.Add(ToCollection(dt))
                                                      End If
                                                      Return result
                                                  End Function), callback, asyncState)
    End Function

    Public Function EndLocalLogin(asyncResult As IAsyncResult) As VeltaLiaMobileServiceResult Implements IStudioMobileWebService.EndLocalLogin
        Return EndCall(Of VeltaLiaMobileServiceResult)(asyncResult)
    End Function

    Public Function BeginGetEmployeeGroups(customerAccountNumber As Integer, userId As Integer, callback As AsyncCallback, asyncState As Object) As IAsyncResult Implements IStudioMobileWebService.BeginGetEmployeeGroups
        Return BeginCall(Function()
                             Dim result As New VeltaLiaEmployeeGroupListContract
                             Try
                                 Dim conn As SwDbConnection = GetConnection(customerAccountNumber)
                                 ' All memberships are read in one query, already ordered by last
                                 ' name and then first name. Each group below then filters that
                                 ' array in memory, so a group without members gets an empty list.
                                 Dim members As DataRow() = ExecuteDataTable(conn, "SELECT m.GroupId, u.UserId, u.FirstName, u.LastName FROM VeltaLiaUserGroupMembers m INNER JOIN VeltaLiaUsers u ON u.UserId = m.UserId ORDER BY u.LastName, u.FirstName").Select()
                                 ' Groups come back ordered by name, and each keeps the member
                                 ' order of the first query.
                                 result.EmployeeGroups = ExecuteDataTable(conn, "SELECT GroupId, GroupName FROM VeltaLiaUserGroups ORDER BY GroupName").Rows.Cast(Of DataRow).Select(
                                     Function(g) New VeltaLiaEmployeeGroupContract With {.GroupId = SwDataRow.GetIntegerValue(g, "GroupId", 0, 0), .GroupName = SwDataRow.GetStringValue(g, "GroupName", "", ""),
                                         .EmployeeList = members.Where(Function(dr) SwDataRow.GetIntegerValue(dr, "GroupId", 0, 0) = SwDataRow.GetIntegerValue(g, "GroupId", 0, 0)).Select(
                                             Function(dr) New VeltaLiaEmployeeContract With {.EmployeeId = SwDataRow.GetIntegerValue(dr, "UserId", 0, 0), .FirstName = SwDataRow.GetStringValue(dr, "FirstName", "", ""), .LastName = SwDataRow.GetStringValue(dr, "LastName", "", "")}).ToList}).ToList
                             Catch ex As Exception
                                 result.ErrorMessage = ex.Message
                             End Try
                             Return result
                         End Function, callback, asyncState)
    End Function

    Public Function EndGetEmployeeGroups(asyncResult As IAsyncResult) As VeltaLiaEmployeeGroupListContract Implements IStudioMobileWebService.EndGetEmployeeGroups
        Return EndCall(Of VeltaLiaEmployeeGroupListContract)(asyncResult)
    End Function

    Public Function BeginLogMobileError(strErrorId As String, dt As Date, strDeviceInfo As String, strErrorMessage As String, strDebugLog As String, strExtraData As String, strParseMethod As String, callback As AsyncCallback, asyncState As Object) As IAsyncResult Implements IStudioMobileWebService.BeginLogMobileError
        ' This call only forwards the app's report to the host and returns an empty string. It has
        ' no Try block, so an exception from HandleError reaches the client through
        ' EndLogMobileError.
        Return BeginCall(Function()
                             mvarHost.HandleError("Mobile app error " & strErrorId & " at " & dt.ToString & " on " & strDeviceInfo & " (" & strParseMethod & "): " & strErrorMessage & vbCrLf & strExtraData & vbCrLf & strDebugLog)
                             Return String.Empty
                         End Function, callback, asyncState)
    End Function

    Public Function EndLogMobileError(asyncResult As IAsyncResult) As String Implements IStudioMobileWebService.EndLogMobileError
        Return EndCall(Of String)(asyncResult)
    End Function

    Public Function BeginGetFile(customerAccountNumber As Integer, intFileId As Integer, callback As AsyncCallback, asyncState As Object) As IAsyncResult Implements IStudioMobileWebService.BeginGetFile
        Return BeginCall(Function()
                             Dim result As New VeltaLiaFileData
                             Try
                                 Dim dr As DataRow = ExecuteDataTable(GetConnection(customerAccountNumber), "SELECT * FROM VeltaLiaFiles WHERE FileId = ?", intFileId).Rows.Cast(Of DataRow).FirstOrDefault
                                 If dr Is Nothing Then Throw New ApplicationException("The file " & intFileId.ToString & " does not exist.")
                                 result.FileName = SwDataRow.GetStringValue(dr, "FileName", "", "")
                                 ' The whole file is read into memory. GetNodeFolder's result is
                                 ' joined directly to FileName, so that folder string has to end
                                 ' with a path separator.
                                 result.Data = Global.System.IO.File.ReadAllBytes(VeltaLiaServerSynch.GetNodeFolder(SwDataRow.GetIntegerValue(dr, "NodeId", 0, 0), SwDataRow.GetIntegerValue(dr, "ProjectId", 0, 0)) & result.FileName)
                                 ' The MIME type is chosen from the file name's extension alone.
                                 result.MimeType = Global.System.Web.MimeMapping.GetMimeMapping(result.FileName)
                             Catch ex As Exception
                                 result.ErrorMessage = ex.Message
                             End Try
                             Return result
                         End Function, callback, asyncState)
    End Function

    Public Function EndGetFile(asyncResult As IAsyncResult) As VeltaLiaFileData Implements IStudioMobileWebService.EndGetFile
        Return EndCall(Of VeltaLiaFileData)(asyncResult)
    End Function

    Public Function BeginGetProjectList(customerAccountNumber As Integer, userId As Integer, callback As AsyncCallback, asyncState As Object) As IAsyncResult Implements IStudioMobileWebService.BeginGetProjectList
        Return BeginCall(Function()
                             Dim result As New VeltaLiaProjectListContract
                             Try
                                 ' Only projects with a NULL Status are listed. JobQuote takes
                                 ' JobNumber, or QuoteNumber when JobNumber is NULL or empty; for
                                 ' example, JobNumber '' and QuoteNumber Q12 give Q12.
                                 result.ProjectList = ExecuteDataTable(GetConnection(customerAccountNumber), "SELECT *, COALESCE(NULLIF(JobNumber, ''), QuoteNumber) AS JobQuote FROM VeltaLiaProjects WHERE Status IS NULL ORDER BY ProjectName").Rows.Cast(Of DataRow).Select(
                                     Function(dr) New VeltaLiaProjectItem With {.Id = SwDataRow.GetIntegerValue(dr, "ProjectId", 0, 0), .Name = SwDataRow.GetStringValue(dr, "ProjectName", "", ""),
                                                                                  .Type = SwDataRow.GetStringValue(dr, "ProjectType", "", ""), .JobQuote = SwDataRow.GetStringValue(dr, "JobQuote", "", ""),
                                                                                  .ImageName = VeltaLiaProjectItem.GetImageName(SwDataRow.GetStringValue(dr, "ProjectType", "", ""), VeltaLiaGlobals.Current.IsStudio360)}).ToList
                             Catch ex As Exception
                                 result.ErrorMessage = ex.Message
                             End Try
                             Return result
                         End Function, callback, asyncState)
    End Function

    Public Function EndGetProjectList(asyncResult As IAsyncResult) As VeltaLiaProjectListContract Implements IStudioMobileWebService.EndGetProjectList
        Return EndCall(Of VeltaLiaProjectListContract)(asyncResult)
    End Function

    Public Function BeginGetProjectGraph(customerAccountNumber As Integer, userId As Integer, projectId As Integer, callback As AsyncCallback, asyncState As Object) As IAsyncResult Implements IStudioMobileWebService.BeginGetProjectGraph
        Return BeginCall(Function()
                             Dim result As New VeltaLiaProjectGraphContract
                             Try
                                 Dim conn As SwDbConnection = GetConnection(customerAccountNumber)
                                 Dim drProject As DataRow = ExecuteDataTable(conn, "SELECT * FROM VeltaLiaProjects WHERE ProjectId = ?", projectId).Rows.Cast(Of DataRow).FirstOrDefault
                                 ' An unknown project id becomes the ErrorMessage through the
                                 ' Catch block below.
                                 If drProject Is Nothing Then Throw New ApplicationException("The project " & projectId.ToString & " does not exist.")
                                 ' One query returns each node of the project with the count of
                                 ' its Normal files and of its e-mails. The <> test also leaves
                                 ' out nodes whose Status is NULL.
                                 Dim nodes As List(Of VeltaLiaProjectGraphNodeContract) = ExecuteDataTable(conn, "SELECT QTNID, Name, (SELECT COUNT(*) FROM VeltaLiaFiles f WHERE f.NodeId = n.QTNID AND f.ProjectId = n.ProjectId AND f.Status = 'Normal') AS FileCount, (SELECT COUNT(*) FROM VeltaLiaEmails e WHERE e.NodeId = n.QTNID AND e.ProjectId = n.ProjectId) AS EmailCount FROM VeltaLiaGraphNodes n WHERE n.ProjectId = ? AND n.Status <> 'Deleted'", projectId).Rows.Cast(Of DataRow).Select(
                                     Function(dr) New VeltaLiaProjectGraphNodeContract With {.Qtnid = SwDataRow.GetIntegerValue(dr, "QTNID", 0, 0), .Name = SwDataRow.GetStringValue(dr, "Name", "", ""), .ProjectId = projectId,
                                                                                              .FileCount = SwDataRow.GetIntegerValue(dr, "FileCount", 0, 0), .EmailCount = SwDataRow.GetIntegerValue(dr, "EmailCount", 0, 0)}).ToList
                                 ' The project's root node is the graph's first node (VeltaLiaProjectGraph.CreateDefaultGraph); the others are its children.
                                 result.ProjectTreeRoot = If(nodes.FirstOrDefault(Function(n) n.Qtnid = 1), New VeltaLiaProjectGraphNodeContract With {.Name = SwDataRow.GetStringValue(drProject, "ProjectName", "", ""), .ProjectId = projectId})
                                 ' The tree has only two levels: every other node becomes a direct
                                 ' child of the root, whatever its place in the project graph.
                                 ' When no node has QTNID 1, a placeholder root named after the
                                 ' project is made, and all the nodes hang under it.
                                 For Each node As VeltaLiaProjectGraphNodeContract In nodes.Where(Function(n) n IsNot result.ProjectTreeRoot)
                                     node.Parent = result.ProjectTreeRoot
                                     result.ProjectTreeRoot.Children.Add(node)
                                 Next
                             Catch ex As Exception
                                 result.ErrorMessage = ex.Message
                             End Try
                             Return result
                         End Function, callback, asyncState)
    End Function

    Public Function EndGetProjectGraph(asyncResult As IAsyncResult) As VeltaLiaProjectGraphContract Implements IStudioMobileWebService.EndGetProjectGraph
        Return EndCall(Of VeltaLiaProjectGraphContract)(asyncResult)
    End Function

    Public Function BeginGetFileList(customerAccountNumber As Integer, userId As Integer, projectId As Integer, nodeId As Integer, callback As AsyncCallback, asyncState As Object) As IAsyncResult Implements IStudioMobileWebService.BeginGetFileList
        Return BeginCall(Function()
                             Dim result As New VeltaLiaFileListContract
                             Try
                                 ' Only Normal files of the given project and node are listed,
                                 ' ordered by name. FileProperties is always sent as an empty
                                 ' list.
                                 result.FileList = ExecuteDataTable(GetConnection(customerAccountNumber), "SELECT * FROM VeltaLiaFiles WHERE ProjectId = ? AND NodeId = ? AND Status = 'Normal' ORDER BY FileName", projectId, nodeId).Rows.Cast(Of DataRow).Select(
                                     Function(dr) New VeltaLiaFileItem With {.FileId = SwDataRow.GetIntegerValue(dr, "FileId", 0, 0), .FileName = SwDataRow.GetStringValue(dr, "FileName", "", ""),
                                                                               .FileSize = CLng(SwDataRow.GetDoubleValue(dr, "FileSize", 0, 0)), .FileSizeFormatted = Math.Ceiling(SwDataRow.GetDoubleValue(dr, "FileSize", 0, 0) / 1024).ToString("#,0") & " KB",
                                                                               .FileProperties = New List(Of VeltaLiaProperties)}).ToList
                             Catch ex As Exception
                                 result.ErrorMessage = ex.Message
                             End Try
                             Return result
                         End Function, callback, asyncState)
    End Function

    Public Function EndGetFileList(asyncResult As IAsyncResult) As VeltaLiaFileListContract Implements IStudioMobileWebService.EndGetFileList
        Return EndCall(Of VeltaLiaFileListContract)(asyncResult)
    End Function

    ''' <summary>Runs the Tz view viewName, filtered on each field that viewParams gives.</summary>
    Public Function BeginExecuteTzView(customerAccountNumber As Integer, userId As Integer, viewName As String, viewParams As VeltaLiaDynamicDataVariable, callback As AsyncCallback, asyncState As Object) As IAsyncResult Implements IStudioMobileWebService.BeginExecuteTzView
        Return BeginCall(Function() RunForResult(Function()
                                                      ' A Nothing viewParams means no filter. Otherwise
                                                      ' each property of its dynamic class becomes one
                                                      ' equality test.
                                                      Dim fields As List(Of String) = If(viewParams Is Nothing, New List(Of String), viewParams.SwClass.Properties.Select(Function(p) p.Name).ToList)
                                                      ' The view name and each field name are bracketed
                                                      ' with any ] doubled, so a]b becomes [a]]b]. Only
                                                      ' the values go in as parameters, and with no fields
                                                      ' the WHERE clause is left out.
                                                      Dim strSql As String = "SELECT * FROM [" & viewName.Replace("]", "]]") & "]" & If(fields.Count = 0, "", " WHERE " & String.Join(" AND ", fields.Select(Function(f) "[" & f.Replace("]", "]]") & "] = ?")))
                                                      Dim result As New VeltaLiaMobileServiceResult
                                                      ' The values are taken in the same order as the
                                                      ' fields, so each ? gets the value of its own field.
                                                      result.DataCollections.Add(ToCollection(ExecuteDataTable(GetConnection(customerAccountNumber), strSql, fields.Select(Function(f) viewParams(f)).ToArray)))
                                                      Return result
                                                  End Function), callback, asyncState)
    End Function

    Public Function EndExecuteTzView(asyncResult As IAsyncResult) As VeltaLiaMobileServiceResult Implements IStudioMobileWebService.EndExecuteTzView
        Return EndCall(Of VeltaLiaMobileServiceResult)(asyncResult)
    End Function
#End Region
End Class
