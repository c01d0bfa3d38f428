' Fetches a URL through WebRequest or HttpWebRequest and returns the response as a stream, a
' string, a text file, a binary file or an XmlDocument, and also sends form-encoded POSTs. The
' string, file and XML methods all start from one of two dispatchers, which run the blocking
' variant when the parameters carry no callback and the polling variant otherwise. The polling
' variants start BeginGetResponse with a SwWebRequestState; MakeWebRequestAsyncCallback fills that
' state when the response arrives, while the calling thread pumps Windows messages and asks the
' callback whether to cancel. Failures caught inside the methods come back through ByRef strError,
' paired with Nothing, an empty string or False.
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.IO
Imports System.Xml
Imports System.Net
Imports System.Windows.Forms
Imports System.Text

Namespace Aldenor.Net
''' <summary>
''' Has only shared methods and no fields, so each call's state lives in locals or in its own
''' SwWebRequestState.
''' </summary>
Public Class SwWebRequest
    ''' <summary>
    ''' With no callback the call blocks and does not report progress. With a callback the UI thread
    ''' keeps pumping messages and the callback can cancel the request. The blocking path writes
    ''' strError only on failure, so callers should clear it first.
    ''' </summary>
    Public Shared Function MakeWebRequestToStream(wrParams As SwWebRequestParameters, ByRef strError As String) As Stream
        If wrParams.Callback Is Nothing Then
            Return MakeWebRequestToStreamSync(wrParams.Url, wrParams.UserID, wrParams.Password, wrParams.Timeout, wrParams.Proxy, strError, wrParams.ForceAuthorizationHeader)
        Else
            Return MakeWebRequestToStreamAsynch(wrParams.Url, wrParams.UserID, wrParams.Password, wrParams.Timeout, wrParams.Callback, wrParams.Proxy, strError, wrParams.ForceAuthorizationHeader)
        End If
    End Function
    ''' <summary>
    ''' Builds the request, chooses a proxy, attaches credentials and blocks in GetResponse. The
    ''' caller owns the returned stream, and closing it releases the response.
    ''' </summary>
    Public Shared Function MakeWebRequestToStreamSync(strUrl As String, strUserID As String, strPassword As String, intTimeout As Integer, proxy As System.Net.IWebProxy, ByRef strError As String, Optional boolForceAuthorizationHeader As Boolean = False) As Stream
        Dim reqPost As WebRequest
        Dim s As Stream = Nothing
        Try
            reqPost = WebRequest.Create(strUrl)
            If proxy Is Nothing Then
                Dim myproxy As New System.Net.WebProxy("myproxy", 80)
                myproxy.BypassProxyOnLocal = True
                ' With no proxy passed, the system default proxy is used with the logged-on user's
                ' credentials. The default can be Nothing, which is why Credentials is set only
                ' after the check.
                reqPost.Proxy = System.Net.WebRequest.DefaultWebProxy
                If Not reqPost.Proxy Is Nothing Then reqPost.Proxy.Credentials = System.Net.CredentialCache.DefaultCredentials
            Else
                reqPost.Proxy = proxy
            End If
        Catch ex As Exception
            ' Create throws for a malformed URL or an unregistered scheme, and the method stops
            ' here with the message prefixed.
            strError = "Unable to create request: " & ex.Message
            Return Nothing
        End Try
        ' Credentials are attached when either part is non-empty, for example user "u" with an
        ' empty password.
        If Not strUserID = "" Or Not strPassword = "" Then
            ' A NetworkCredential with PreAuthenticate answers the server's challenge. The forced
            ' header sends Basic credentials on the first request instead: "u" and "p" become
            ' "u:p", which encodes to "Basic dTpw". ASCII encoding turns non-ASCII characters into
            ' '?'.
            If Not boolForceAuthorizationHeader Then
                reqPost.PreAuthenticate = True
                Dim cred As NetworkCredential
                cred = New System.Net.NetworkCredential(strUserID, strPassword)
                reqPost.Credentials = cred
            Else
                Dim userAuth As String = "Basic " & Convert.ToBase64String(System.Text.ASCIIEncoding.ASCII.GetBytes(strUserID & ":" & strPassword))
                reqPost.Headers.Add(HttpRequestHeader.Authorization, userAuth)
            End If
        End If
        Try
            ' Zero or negative keeps the framework's default timeout. The value is in milliseconds
            ' here.
            If intTimeout > 0 Then
                reqPost.Timeout = intTimeout
            End If
            ' For HTTP, GetResponse throws a WebException on error statuses such as 404, so those
            ' statuses arrive as strError with a Nothing result.
            Dim resp As WebResponse = reqPost.GetResponse()
            s = resp.GetResponseStream
        Catch ex As Exception
            strError = "Unable to get response stream: " & ex.Message
            s = Nothing
        End Try
        Return s
    End Function

#Region "Async GUI-Wrappers"
    ''' <summary>
    ''' Runs when BeginGetResponse completes, normally on a thread-pool thread. IsDone is set last,
    ''' after Response and ResponseStream, so the polling loop never sees IsDone with the stream
    ''' still unset. Failures, including the one caused by Abort after a cancel, are stored in
    ''' ErrorMessage and still set IsDone so the loop ends.
    ''' </summary>
    Private Shared Sub MakeWebRequestAsyncCallback(ByVal asynchResult As IAsyncResult)
        Dim state As SwWebRequestState = Nothing
        Dim responseStream As Stream
        Try
            state = CType(asynchResult.AsyncState, SwWebRequestState)
            Dim internalRequest As WebRequest = state.Request
            state.Response = internalRequest.EndGetResponse(asynchResult)
            responseStream = state.Response.GetResponseStream()
            state.ResponseStream = responseStream
            state.IsDone = True
        Catch e As Exception
            state.ErrorMessage = e.Message
            state.IsDone = True
        End Try
    End Sub
    ''' <summary>
    ''' Works like MakeWebRequestToStream but forces an HttpWebRequest so that a user agent can be
    ''' sent.
    ''' </summary>
    Public Shared Function MakeHttpWebRequestToStream(wrParams As SwWebRequestParameters, strUserAgent As String, ByRef strError As String) As Stream
        If wrParams.Callback Is Nothing Then
            Return MakeHttpWebRequestToStreamSync(wrParams.Url, wrParams.UserID, wrParams.Password, wrParams.Timeout, wrParams.Proxy, strUserAgent, strError, wrParams.ForceAuthorizationHeader)
        Else
            Return MakeHttpWebRequestToStreamAsynch(wrParams.Url, wrParams.UserID, wrParams.Password, wrParams.Timeout, wrParams.Callback, wrParams.Proxy, strUserAgent, strError, wrParams.ForceAuthorizationHeader)
        End If
    End Function
    ''' <summary>
    ''' CreateHttp accepts only http and https URLs and throws for anything else, so other schemes
    ''' end up in the first catch.
    ''' </summary>
    Public Shared Function MakeHttpWebRequestToStreamSync(strUrl As String, strUserID As String, strPassword As String, intTimeout As Integer, proxy As System.Net.IWebProxy, strUserAgent As String, ByRef strError As String, Optional boolForceAuthorizationHeader As Boolean = False) As Stream
        Dim oReq As HttpWebRequest
        Dim s As Stream = Nothing
        Try
            oReq = WebRequest.CreateHttp(strUrl)
            ' VB compares Nothing as equal to an empty string, so both Nothing and "" leave the
            ' user agent unset.
            If strUserAgent <> String.Empty Then oReq.UserAgent = strUserAgent
            If proxy Is Nothing Then
                Dim myproxy As New System.Net.WebProxy("myproxy", 80)
                myproxy.BypassProxyOnLocal = True
                oReq.Proxy = System.Net.WebRequest.DefaultWebProxy
                If Not oReq.Proxy Is Nothing Then oReq.Proxy.Credentials = System.Net.CredentialCache.DefaultCredentials
            Else
                oReq.Proxy = proxy
            End If
        Catch ex As Exception
            strError = "Unable to create request: " & ex.Message
            Return Nothing
        End Try
        If Not strUserID = "" Or Not strPassword = "" Then
            If Not boolForceAuthorizationHeader Then
                oReq.PreAuthenticate = True
                Dim cred As NetworkCredential
                cred = New System.Net.NetworkCredential(strUserID, strPassword)
                oReq.Credentials = cred
            Else
                Dim userAuth As String = "Basic " & Convert.ToBase64String(System.Text.ASCIIEncoding.ASCII.GetBytes(strUserID & ":" & strPassword))
                oReq.Headers.Add(HttpRequestHeader.Authorization, userAuth)
            End If
        End If
        Try
            If intTimeout > 0 Then
                oReq.Timeout = intTimeout
            End If
            Dim resp As WebResponse = oReq.GetResponse()
            s = resp.GetResponseStream
        Catch ex As Exception
            strError = "Unable to get response stream: " & ex.Message
            s = Nothing
        End Try
        Return s
    End Function
    ''' <summary>
    ''' Unlike the blocking variant, a Nothing proxy leaves the request's own proxy setting in place
    ''' and adds no default credentials. The wait loop keeps the UI responsive while the response is
    ''' pending.
    ''' </summary>
    Public Shared Function MakeHttpWebRequestToStreamAsynch(strUrl As String, strUserID As String, strPassword As String, intTimeout As Integer, callback As SwWebRequestCallback, proxy As System.Net.IWebProxy, strUserAgent As String, ByRef strError As String, Optional boolForceAuthorizationHeader As Boolean = False) As Stream
        Dim oReq As HttpWebRequest
        Dim s As Stream = Nothing
        Dim boolCanceled As Boolean
        Try
            oReq = WebRequest.CreateHttp(strUrl)
            If strUserAgent <> String.Empty Then oReq.UserAgent = strUserAgent
            If proxy Is Nothing Then
                Dim myproxy As New System.Net.WebProxy("myproxy", 80)
                myproxy.BypassProxyOnLocal = True
            Else
                oReq.Proxy = proxy
            End If
        Catch ex As Exception
            ' Failures here carry the bare exception message, without the prefix the blocking
            ' variants add.
            strError = ex.Message
            Return Nothing
        End Try
        If Not strUserID = "" Or Not strPassword = "" Then
            If Not boolForceAuthorizationHeader Then
                oReq.PreAuthenticate = True
                Dim cred As NetworkCredential
                cred = New System.Net.NetworkCredential(strUserID, strPassword)
                oReq.Credentials = cred
            Else
                Dim userAuth As String = "Basic " & Convert.ToBase64String(System.Text.ASCIIEncoding.ASCII.GetBytes(strUserID & ":" & strPassword))
                oReq.Headers.Add(HttpRequestHeader.Authorization, userAuth)
            End If
        End If
        Try
            If intTimeout > 0 Then
                oReq.Timeout = intTimeout
            End If
            Dim state As New SwWebRequestState
            state.Request = oReq
            Dim asynchResult As IAsyncResult = oReq.BeginGetResponse(AddressOf Aldenor.Net.SwWebRequest.MakeWebRequestAsyncCallback, state)
            ' DoEvents lets the form repaint and handle input during the wait, so other event
            ' handlers can run while this method is still on the stack. The callback always
            ' receives 0 because no bytes have been read yet.
            While Not state.IsDone And Not boolCanceled
                Application.DoEvents()
                If Not callback Is Nothing Then
                    boolCanceled = callback.Invoke(0)
                    ' Abort makes the pending EndGetResponse throw inside
                    ' MakeWebRequestAsyncCallback. The message it stores is never read because
                    ' this method has already returned.
                    If boolCanceled Then
                        strError = "Operation Canceled"
                        s = Nothing
                        state.Request.Abort()
                        Return s
                    End If
                End If
            End While
            ' strError is overwritten with ErrorMessage even on success, and the callback sets
            ' ErrorMessage only when it fails.
            strError = state.ErrorMessage
            s = state.ResponseStream
        Catch ex As Exception
            strError = ex.Message
            s = Nothing
        End Try
        Return s
    End Function
    ''' <summary>
    ''' Same polling flow as MakeHttpWebRequestToStreamAsynch, but it uses WebRequest.Create so that
    ''' non-HTTP schemes registered with WebRequest also work.
    ''' </summary>
    Public Shared Function MakeWebRequestToStreamAsynch(strUrl As String, strUserID As String, strPassword As String, intTimeout As Integer, callback As SwWebRequestCallback, proxy As System.Net.IWebProxy, ByRef strError As String, Optional boolForceAuthorizationHeader As Boolean = False) As Stream
        Dim reqPost As WebRequest
        Dim s As Stream = Nothing
        Dim boolCanceled As Boolean
        Try
            reqPost = WebRequest.Create(strUrl)
            If proxy Is Nothing Then
                Dim myproxy As New System.Net.WebProxy("myproxy", 80)
                myproxy.BypassProxyOnLocal = True
            Else
                reqPost.Proxy = proxy
            End If
        Catch ex As Exception
            strError = ex.Message
            Return Nothing
        End Try
        If Not strUserID = "" Or Not strPassword = "" Then
            If Not boolForceAuthorizationHeader Then
                reqPost.PreAuthenticate = True
                Dim cred As NetworkCredential
                cred = New System.Net.NetworkCredential(strUserID, strPassword)
                reqPost.Credentials = cred
            Else
                Dim userAuth As String = "Basic " & Convert.ToBase64String(System.Text.ASCIIEncoding.ASCII.GetBytes(strUserID & ":" & strPassword))
                reqPost.Headers.Add(HttpRequestHeader.Authorization, userAuth)
            End If
        End If
        Try
            If intTimeout > 0 Then
                reqPost.Timeout = intTimeout
            End If

            Dim state As New SwWebRequestState
            state.Request = reqPost
            Dim asynchResult As IAsyncResult = reqPost.BeginGetResponse(AddressOf Aldenor.Net.SwWebRequest.MakeWebRequestAsyncCallback, state)

            While Not state.IsDone And Not boolCanceled
                Application.DoEvents()
                If Not callback Is Nothing Then
                    boolCanceled = callback.Invoke(0)
                    If boolCanceled Then
                        strError = "Operation Canceled"
                        s = Nothing
                        state.Request.Abort()
                        Return s
                    End If
                End If
            End While
            strError = state.ErrorMessage
            s = state.ResponseStream
        Catch ex As Exception
            strError = ex.Message
            s = Nothing
        End Try
        Return s
    End Function
#End Region


    ''' <summary>
    ''' Reads the whole response into memory. StreamReader assumes UTF-8 unless a byte-order mark
    ''' says otherwise, and closing the reader also closes the response stream.
    ''' </summary>
    Public Shared Function MakeWebRequestToString(wrParams As SwWebRequestParameters, ByRef strError As String) As String
        Try
            Dim s As Stream = MakeWebRequestToStream(wrParams, strError)
            If s Is Nothing Then
                Return String.Empty
            End If
            Dim objReader As New StreamReader(s)
            Dim strsource As String
            s.Flush()
            strsource = objReader.ReadToEnd()
            objReader.Close()
            Return strsource
        Catch ex As Exception
            strError = "Unable to make web request: " & ex.Message
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Reads in chunks of up to 1,048,576 characters. After each pass the callback gets the running
    ''' character count, and returning True discards everything. For a 2,500,000-character body the
    ''' callback would see 1048576, 2097152, 2500000 and then 2500000 again on the final zero-length
    ''' read.
    ''' </summary>
    Public Shared Function MakeWebRequestToStringInBlocks(wrParams As SwWebRequestParameters, ByRef strError As String) As String
        Dim content As Stream = MakeWebRequestToStream(wrParams, strError)
        If content Is Nothing Then
            Return String.Empty
        End If
        Dim streamReader As New StreamReader(content)
        Dim sb As New StringBuilder()
        ' A VB array bound is the upper index, so this holds 1,048,577 characters; each read asks
        ' for at most 1,048,576.
        Dim data(1048576) As Char
        Dim boolComplete, boolAborted As Boolean
        Dim TotalLengthRead As Integer = 0
        Do Until boolComplete OrElse boolAborted
            Try
                Dim LengthRead As Integer = streamReader.Read(data, 0, 1048576)
                If LengthRead = 0 Then
                    boolComplete = True
                Else
                    sb.Append(data, 0, LengthRead)
                    TotalLengthRead = TotalLengthRead + LengthRead
                End If
            Catch ex As Exception
                boolComplete = True
            End Try
            If Not wrParams.Callback Is Nothing Then
                boolAborted = wrParams.Callback.Invoke(TotalLengthRead)
            End If
        Loop
        If boolAborted Then
            strError = "Operation aborted by user"
            Return String.Empty
        Else
            Return sb.ToString
        End If
    End Function
    ''' <summary>
    ''' Streams the response into a file as text, overwriting any existing file. It returns True
    ''' when the read loop ends without the callback aborting, including when a read exception cut
    ''' it short.
    ''' </summary>
    Public Shared Function MakeWebRequestToTextFile(wrParams As SwWebRequestParameters, ByRef strError As String) As Boolean
        Dim content As Stream = MakeWebRequestToStream(wrParams, strError)
        If content Is Nothing Then
            Return False
        End If
        Dim streamReader As StreamReader
        Dim fileWriter As StreamWriter
        Try
            streamReader = New StreamReader(content)
            ' StreamWriter writes UTF-8 without a byte-order mark, so the file is re-encoded
            ' whatever charset the server sent.
            fileWriter = New StreamWriter(wrParams.FileName)
        Catch ex As Exception
            strError = ex.Message
            Return False
        End Try
        Dim data(1048576) As Char
        Dim boolComplete, boolAborted As Boolean
        Do Until boolComplete Or boolAborted
            Try
                Dim LengthRead As Integer = streamReader.Read(data, 0, 1048576)
                If LengthRead = 0 Then
                    boolComplete = True
                Else
                    fileWriter.Write(data, 0, LengthRead)
                End If
            Catch ex As Exception
                boolComplete = True
            End Try
            If Not wrParams.Callback Is Nothing Then
                ' The callback gets the file's byte length. StreamWriter buffers, so this counts
                ' only what has reached the file and can trail the characters read.
                boolAborted = wrParams.Callback.Invoke(fileWriter.BaseStream.Length)
            End If
        Loop
        fileWriter.Flush()
        fileWriter.Close()
        streamReader.Close()
        ' After an abort the partly written file is closed and stays on disk.
        If boolAborted Then
            strError = "Operation aborted by user"
        End If
        Return Not (boolAborted)
    End Function
    ''' <summary>
    ''' Copies raw bytes so nothing is decoded or re-encoded. The StreamWriter is used only to open
    ''' the file stream, which the BinaryWriter writes to, and closing the BinaryWriter closes that
    ''' file stream.
    ''' </summary>
    Public Shared Function MakeWebRequestToBinaryFile(wrParams As SwWebRequestParameters, ByRef strError As String) As Boolean
        Dim content As Stream = MakeWebRequestToStream(wrParams, strError)
        If content Is Nothing Then
            Return False
        End If
        Dim boolComplete, boolAborted As Boolean
        Try
            Dim streamReader As New BinaryReader(content)
            Dim fileWriter As New StreamWriter(wrParams.FileName)
            Dim binaryWriter As New BinaryWriter(fileWriter.BaseStream)
            Dim data(1048576) As Byte
            Do Until boolComplete Or boolAborted
                Try
                    Dim LengthRead As Integer = streamReader.Read(data, 0, 1048576)
                    If LengthRead = 0 Then
                        boolComplete = True
                    Else
                        binaryWriter.Write(data, 0, LengthRead)
                    End If
                Catch ex As Exception
                    boolComplete = True
                End Try
                If Not wrParams.Callback Is Nothing Then
                    ' Returning True from the callback stops the copy after the current chunk, and
                    ' the file keeps the bytes written so far.
                    boolAborted = wrParams.Callback.Invoke(fileWriter.BaseStream.Length)
                End If
            Loop
            binaryWriter.Flush()
            binaryWriter.Close()
            streamReader.Close()
        Catch ex As Exception
            strError = ex.Message
            Return False
        End Try
        If boolAborted Then
            strError = "Operation aborted by user"
        End If
        Return Not (boolAborted)
    End Function
    ''' <summary>
    ''' Parses the response directly from the stream, so the XML declaration or byte-order mark
    ''' decides the encoding. The Finally closes the stream whether parsing succeeds or fails.
    ''' </summary>
    Public Shared Function MakeWebRequestToXml(wrParams As SwWebRequestParameters, ByRef strError As String) As XmlDocument
        Dim content As Stream = Aldenor.Net.SwWebRequest.MakeWebRequestToStream(wrParams, strError)
        If content Is Nothing Then
            Return Nothing
        Else
            Try
                Dim docXml As New XmlDocument
                ' With no resolver, external DTDs and entities referenced by the document are not
                ' fetched.
                docXml.XmlResolver = Nothing
                docXml.Load(content)
                Return docXml
            Catch ex As Exception
                strError = ex.Message
                Return Nothing
            Finally
                content.Close()
            End Try
        End If
    End Function
    ''' <summary>
    ''' Works like MakeWebRequestToXml but goes through the HTTP path so that a user agent can be
    ''' sent.
    ''' </summary>
    Public Shared Function MakeHttpWebRequestToXml(wrParams As SwWebRequestParameters, strUserAgent As String, ByRef strError As String) As XmlDocument
        Dim content As Stream = Aldenor.Net.SwWebRequest.MakeHttpWebRequestToStream(wrParams, strUserAgent, strError)
        If content Is Nothing Then
            Return Nothing
        Else
            Try
                Dim docXml As New XmlDocument
                docXml.XmlResolver = Nothing
                docXml.Load(content)
                Return docXml
            Catch ex As Exception
                strError = ex.Message
                Return Nothing
            Finally
                content.Close()
            End Try
        End If
    End Function
    ''' <summary>
    ''' Sends strContent as a form-encoded POST and returns the body of a 200 response. Unlike the
    ''' other methods the timeout is in seconds, so 30 becomes 30000 milliseconds, and zero or less
    ''' keeps the default.
    ''' </summary>
    Public Shared Function MakeWebServiceCallAsPost(strUrl As String, strContent As String, ByRef strError As String, Optional intTimeoutSeconds As Integer = -1, Optional credentials As System.Net.ICredentials = Nothing, Optional proxy As System.Net.IWebProxy = Nothing) As String
        Dim strResults As String = String.Empty
        Dim byteContent() As Byte
        ' ContentLength must be the UTF-8 byte count, not the character count: "a=é" has 3
        ' characters but 4 bytes.
        byteContent = Encoding.UTF8.GetBytes(strContent)

        Dim objClientSide As HttpWebRequest
        objClientSide = WebRequest.Create(strUrl)
        objClientSide.Method = "POST"
        objClientSide.ContentType = "application/x-www-form-urlencoded"
        objClientSide.ContentLength = byteContent.Length

        Try
            ' Assigning Nothing here sends the request directly instead of through the system
            ' default proxy.
            objClientSide.Proxy = proxy
        Catch ex As Exception
        End Try
        If Not credentials Is Nothing Then
            objClientSide.Credentials = credentials
        End If
        If intTimeoutSeconds > 0 Then
            objClientSide.Timeout = intTimeoutSeconds * 1000
        End If
        Try
            ' The body must be written and its stream closed before GetResponse, because the
            ' request is sent with the ContentLength declared above.
            Dim stPost As Stream = objClientSide.GetRequestStream
            stPost.Write(byteContent, 0, byteContent.Length)
            stPost.Close()
            Dim objResponse As HttpWebResponse = objClientSide.GetResponse
            ' Only 200 reads the body. Another success code such as 201 returns an empty string
            ' with StatusDescription in strError, while error statuses make GetResponse throw and
            ' land in the catch.
            Select Case objResponse.StatusCode
                Case (HttpStatusCode.OK)
                    Exit Select
                Case Else
                    strError = objResponse.StatusDescription
                    Return strResults
            End Select
            Dim objStream As New StreamReader(objResponse.GetResponseStream)
            strResults = objStream.ReadToEnd()
        Catch ex As Exception
            strError = ex.Message
        End Try
        Return strResults
    End Function
End Class
End Namespace
