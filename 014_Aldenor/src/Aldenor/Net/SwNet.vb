' Downloads HTTP resources either to a file or into a string, with an optional callback that sees
' running byte totals and can cancel by returning a message, an optional proxy, and an optional
' timeout that runs GetResponse on a background thread while the caller polls.
' SwHttpDownloadServer builds on these helpers: GetServerFileList fetches a comma-separated
' listing from FileList.aspx and stores it in ServerFileList, and the version lookups and the
' zip-aware download fetch that listing only while ServerFileList is Nothing. Files are addressed
' as Url/FolderName/name. SwIpAddress converts between dotted-quad text and an 8-character hex
' form. The last three classes only hold request settings or per-request buffers and status.
Imports System.Net
Imports System.Text
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms

Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.IO.SwFile
Imports Aldenor.Types.SwString
Imports Aldenor.Types.SwDate

Namespace Aldenor.Net
Public Class SwNet
    ''' <summary>
    ''' Reads the response in 65536-byte chunks through BinaryFileSave and returns that call's
    ''' result; any exception from creating the request, getting the response or saving replaces it
    ''' with the exception message.
    ''' </summary>
    Public Shared Function DownloadBinaryFile(strUrlFileName As String, strSaveAsFileName As String, Optional callback As BinaryFileSaveCallback = Nothing, Optional proxy As IWebProxy = Nothing) As String
        Dim strError As String
        Try
            Dim Request As HttpWebRequest = CType(WebRequest.Create(strUrlFileName), HttpWebRequest)
            Request.Proxy = proxy
            Dim URLResponse As WebResponse = Request.GetResponse()
            Dim ResponseBinaryReader As BinaryReader = New BinaryReader(URLResponse.GetResponseStream())

            Try
                strError = BinaryFileSave(strSaveAsFileName, ResponseBinaryReader.BaseStream, 65536, callback)
            Finally
                ' The Finally closes the reader even when BinaryFileSave throws, before the outer
                ' Catch turns the exception into the returned message.
                ResponseBinaryReader.Close()
            End Try

            If strError <> "" Then
                Return strError
            End If
        Catch exError As Exception
            strError = exError.Message
        End Try

        Return strError
    End Function

    ''' <summary>
    ''' Retrieves a file via HTTP, given the URL to the file.  The returns its contents as a string.
    ''' </summary>
    ''' <returns>The file contents as a string.  If an error occurs, sets strError to the error message.</returns>
    Public Shared Function DownloadFileAsString(strUrlFileName As String, ByRef strError As String, Optional callback As BinaryFileSaveCallback = Nothing, Optional proxy As IWebProxy = Nothing, Optional intTimeout As Integer = Integer.MinValue) As String
        Dim strContent As String = String.Empty
        Dim intAccumulatedSize As Integer
        Dim boolDone As Boolean
        Dim ResponseBinaryReader As BinaryReader = Nothing

        Try
            Dim Request As HttpWebRequest = CType(WebRequest.Create(strUrlFileName), HttpWebRequest)
            ' Integer.MinValue means no timeout was given, so the request keeps its default
            ' Timeout.
            If intTimeout <> Integer.MinValue Then
                Request.Timeout = intTimeout
            End If
            Request.Proxy = proxy
            Dim URLResponse As WebResponse
            ' Any negative value, including the MinValue default, blocks on GetResponse. Zero or
            ' more goes through the polling helper, so intTimeout = 5000 both sets Request.Timeout
            ' and gives up polling after about 5 seconds.
            If intTimeout < 0 Then
                URLResponse = Request.GetResponse()
            Else
                Dim objGetResponseWithTimeout As New GetResponseWithTimeout
                URLResponse = objGetResponseWithTimeout.GetResponseWithTimeout(Request, intTimeout)
                If URLResponse Is Nothing Then
                    ' A Nothing response means the polled wait ran out or the background call
                    ' failed; the worker's error message is preferred when it has one.
                    Throw New Exception(If(objGetResponseWithTimeout.ErrorMessage <> "", objGetResponseWithTimeout.ErrorMessage, "The request timed out"))
                End If
            End If
            ResponseBinaryReader = New BinaryReader(URLResponse.GetResponseStream())

            Dim strm As New MemoryStream
            ' VB array bounds are inclusive, so this holds 65537 bytes, but each read asks for at
            ' most 65536.
            Dim buffer(65536) As Byte
            While Not boolDone
                Dim intNumRead As Integer = ResponseBinaryReader.Read(buffer, 0, 65536)
                If intNumRead > 0 Then
                    strm.Write(buffer, 0, intNumRead)
                    If callback IsNot Nothing Then
                        intAccumulatedSize += intNumRead
                        ' The callback gets the running total, not the chunk size: reads of 65536
                        ' and 1000 bytes report 65536 and then 66536. A non-empty return stops the
                        ' download.
                        strError = callback(intAccumulatedSize)
                        If strError <> "" Then
                            ' Leaving the Try skips decoding, so the function returns an empty
                            ' string with strError holding the callback's message. The Finally
                            ' still closes the reader. strError is only written here or in the
                            ' Catch, so callers should pass it in empty.
                            Exit Try
                        End If
                    End If
                Else
                    boolDone = True
                End If
            End While
            ResponseBinaryReader.Close()
            strm.Seek(0, SeekOrigin.Begin)
            ' The StreamReader decodes with its default encoding, detecting a byte order mark if
            ' one is present.
            Dim sr As New StreamReader(strm)
            strContent = sr.ReadToEnd
            sr.Close()
            strm.Close()
        Catch exError As Exception
            strError = exError.Message
        Finally
            ' Runs on every path, including after the close at the end of the normal path, so the
            ' reader is closed even after an early exit or an exception.
            If ResponseBinaryReader IsNot Nothing Then ResponseBinaryReader.Close()
        End Try

        Return strContent
    End Function

    ''' <summary>
    ''' Runs one request's GetResponse on a background thread and waits for it up to a deadline,
    ''' checking every 200 ms. The worker leaves its result in mvarResponse or mvarErrorMessage for
    ''' the caller to read. Each instance keeps a single request, so it suits one call at a time.
    ''' </summary>
    Public Class GetResponseWithTimeout
        Private mvarRequest As HttpWebRequest
        Private mvarResponse As WebResponse = Nothing
        Private mvarErrorMessage As String = String.Empty

        Public ReadOnly Property ErrorMessage() As String
            Get
                Return Me.mvarErrorMessage
            End Get
        End Property

        Public Function GetResponseWithTimeout(request As HttpWebRequest, intTimeoutMilliseconds As Integer) As WebResponse
            ' assign the mvar
            mvarRequest = request

            ' create the thread - alternatively you could
            ' use an IAsyncResult approach here 
            Dim objThread As New Thread(AddressOf GetResponseWithTimeout_Call)
            ' As a background thread, a request that never returns does not keep the process
            ' alive.
            objThread.IsBackground = True
            objThread.Start()

            ' Update the UI, otherwise to the user it looks frozen
            Application.DoEvents()
            ' Despite its name, boolTimeout becomes True when the worker thread has finished,
            ' which ends the loop before the deadline.
            Dim boolTimeout = False

            ' determine the time that we should give up
            Dim dtmTimeOut As DateTime = Now.AddMilliseconds(intTimeoutMilliseconds)

            ' loop until the thread has terminated or
            ' we've tried for the given number of seconds 
            While Now < dtmTimeOut AndAlso boolTimeout = False
                ' check the status of the thread
                If Not objThread.IsAlive Then
                    ' thread has terminated - connection completed
                    boolTimeout = True
                    Exit While
                End If
                ' sleep a little, keeps the machine responsive
                Thread.Sleep(200)
            End While

            ' Reached with boolTimeout False only once the deadline has passed. With a 1000 ms
            ' timeout, the thread is checked about five times before a still-running request is
            ' aborted, which makes its pending GetResponse throw and leaves mvarResponse as
            ' Nothing.
            If Not boolTimeout Then
                If objThread.IsAlive Then
                    mvarRequest.Abort()
                End If
            End If

            ' should be set, or not
            Return mvarResponse
        End Function

        ''' <summary>
        ''' Worker thread body: stores the response on success or the exception message on failure,
        ''' for GetResponseWithTimeout to read.
        ''' </summary>
        Private Sub GetResponseWithTimeout_Call()
            Try
                ' Make the call to the web site
                mvarResponse = mvarRequest.GetResponse
            Catch exError As Exception
                mvarErrorMessage = exError.Message
                ' save any error message
            End Try
        End Sub
    End Class

End Class

''' <summary>
''' Represents one folder on a download server. Url and FolderName build both the listing request
''' and each file's address, and ServerFileList is filled by GetServerFileList.
''' </summary>
Public Class SwHttpDownloadServer
    Public Overridable Property Url As String
    Public Overridable Property FolderName As String
    Public Property ServerFileList As SwFileInfoCollection
    Public Property Proxy As IWebProxy

    Public Sub New(strUrl As String, strFolderName As String, Optional proxy As IWebProxy = Nothing)
        Me.Url = strUrl
        Me.FolderName = strFolderName
        Me.Proxy = proxy
    End Sub

    ''' <summary>
    ''' Each non-blank line of the listing is read as name, size and date by position, and extra
    ''' fields are ignored. ServerFileList is replaced even on failure with an empty collection.
    ''' Because that collection is not Nothing, later version lookups will not fetch the listing
    ''' again.
    ''' </summary>
    Public Function GetServerFileList(ByRef strError As String, Optional intTimeout As Integer = Integer.MinValue) As SwFileInfoCollection
        Dim colFiles As New SwFileInfoCollection()
        Dim strFileList As String = SwNet.DownloadFileAsString(Me.Url & "/FileList.aspx?folder=" & Me.FolderName, strError, Nothing, Me.Proxy, intTimeout)
        If strError = "" Then
            ' Splitting on both CR and LF turns CRLF endings into blank entries, which the
            ' empty-line check below skips.
            Dim strLines() As String = strFileList.Split(New Char() {CChar(vbCr), CChar(vbLf)})
            For Each strLine In strLines
                strLine = StrTrimWhitespace(strLine).Replace(vbCr, "").Replace(vbLf, "")
                If strLine <> "" Then
                    Dim strDetails() As String = strLine.Split(New Char() {","c})
                    ' Lines with fewer than three fields, or with an empty first field, are
                    ' dropped without reporting an error.
                    If strDetails.Length >= 3 Then
                        Dim strFileName As String = strDetails(0)
                        If strFileName <> "" Then
                            Dim objFile As New SwFileInfo()
                            objFile.FileName = FileSpecFileName(strFileName)
                            ' Val reads only the leading number, so a size field with no digits
                            ' becomes 0.
                            objFile.FileSize = CInt(Val(strDetails(1).Replace(",", "")))
                            objFile.LastModifiedDate = SwDate.Parse(strDetails(2), False)
                            colFiles.Add(objFile)
                        End If
                    End If
                End If
            Next
        End If
        Me.ServerFileList = colFiles
        Return colFiles
    End Function

    ''' <summary>
    ''' Only versions strictly later than strOldVersionNumber count. For example, if
    ''' FileSpecVersionNumber yields 1.1.0 and 1.3.0 for two matching names and the old version is
    ''' 1.2.0, the 1.3.0 entry is returned and strNewVersionNumber becomes "1.3.0". When nothing is
    ''' newer, the result is Nothing and strNewVersionNumber is empty.
    ''' </summary>
    Public Function CheckForUpdatedFileVersion(strFileNamePrefix As String, strFileNameExt As String, strOldVersionNumber As String, ByRef strNewVersionNumber As String, ByRef strError As String, Optional intTimeout As Integer = Integer.MinValue) As SwFileInfo
        If Me.ServerFileList Is Nothing Then
            Call GetServerFileList(strError, intTimeout)
            If strError <> "" Then
                strNewVersionNumber = String.Empty
                Return Nothing
            End If
        End If
        ' Prefix and extension are compared in lower case, so matching ignores case.
        strFileNamePrefix = strFileNamePrefix.ToLower

        Dim objLatestFileInfo As SwFileInfo = Nothing
        strNewVersionNumber = strOldVersionNumber
        For Each objFileInfo As SwFileInfo In Me.ServerFileList
            If objFileInfo.FileName.ToLower.StartsWith(strFileNamePrefix) AndAlso
                FileSpecFileExt(objFileInfo.FileName).ToLower = strFileNameExt.ToLower Then
                Dim strFileVersion As String = FileSpecVersionNumber(objFileInfo.FileName, "_v")
                ' The comparison is strict, so of two entries with the same version the first one
                ' listed is kept.
                If StrVersionNumberBIsLaterThanA(strNewVersionNumber, strFileVersion) Then
                    objLatestFileInfo = objFileInfo
                    strNewVersionNumber = strFileVersion
                End If
            End If
        Next

        If objLatestFileInfo Is Nothing Then strNewVersionNumber = String.Empty
        Return objLatestFileInfo
    End Function

    ''' <summary>
    ''' Searches for the latest version of a given file and returns the version info, if the file is found.
    ''' </summary>
    ''' <param name="strFileNamePrefix">The file root name to look for.  E.g. SWEagleUpdate_</param>
    ''' <param name="strFileNameExt">The file extension.  E.g. zip</param>
    Public Function GetLatestFileVersion(strFileNamePrefix As String, strFileNameExt As String, ByRef strError As String, Optional intTimeout As Integer = Integer.MinValue) As SwFileInfo
        Dim objFileInfo As SwFileInfo = Nothing
        If Me.ServerFileList Is Nothing Then
            Call GetServerFileList(strError, intTimeout)
            If strError <> "" Then Return Nothing
        End If
        Dim strNewVersionNumber As String = "0.0.0"
        strFileNamePrefix = strFileNamePrefix.ToLower
        For Each objFileInfoLoop As SwFileInfo In ServerFileList
            If objFileInfoLoop.FileName.ToLower.StartsWith(strFileNamePrefix) AndAlso
                FileSpecFileExt(objFileInfoLoop.FileName).ToLower = strFileNameExt.ToLower Then
                Dim strFileNameVersion As String = FileSpecVersionNumber(objFileInfoLoop.FileName, "_v")
                If StrVersionNumberBIsLaterThanA(strNewVersionNumber, strFileNameVersion) Then
                    objFileInfo = objFileInfoLoop
                    strNewVersionNumber = strFileNameVersion
                End If
            End If
        Next
        Return objFileInfo
    End Function

    ''' <summary>
    ''' Retrieves a file via HTTP, given the URL to the file.  Save to file.
    ''' </summary>
    ''' <returns>An empty string on success; otherwise the error message.</returns>
    Public Function DownloadBinaryFile(strServerFileName As String, strSaveAsFileName As String, Optional callback As BinaryFileSaveCallback = Nothing, Optional boolCheckForZippedVersion As Boolean = False) As String
        Dim strError As String
        If boolCheckForZippedVersion Then
            Dim strUrlFileName As String = (strServerFileName & ".zip").ToLower
            ' Any listing error is not checked. A failed fetch leaves an empty list, so the loop
            ' finds no zip and control falls through to the plain download.
            If Me.ServerFileList Is Nothing Then Call GetServerFileList(strError)
            For Each objFileInfo As SwFileInfo In Me.ServerFileList
                If objFileInfo.FileName.ToLower = strUrlFileName Then
                    ' Raised before the zip download starts. The callback's totals then count
                    ' compressed bytes, and the event supplies the compressed size those totals
                    ' run toward.
                    RaiseEvent DownloadingZipFile(New DownloadingZipFileEventArgs(objFileInfo.FileSize))
                    Dim strZippedUrlFileName As String = Me.Url & "/" & Me.FolderName & "/" & strServerFileName & ".zip"
                    strError = SwNet.DownloadBinaryFile(strZippedUrlFileName, strSaveAsFileName & ".zip", callback, Me.Proxy)
                    ' A failed zip download jumps straight to the plain download, overwriting
                    ' strError with its result.
                    If strError <> "" Then GoTo DownloadNotAZippedFile

                    Dim objZip As New SwZipFile()
                    objZip.Open(strSaveAsFileName & ".zip")

                    ' Entry names are compared without case. If no entry matches, the loop ends
                    ' without deleting the archive and the plain download follows.
                    For Each objZipEntry As C1.C1Zip.C1ZipEntry In objZip.Entries
                        If objZipEntry.FileName.ToLower = strServerFileName.ToLower Then
                            Dim strm As System.IO.Stream = objZipEntry.OpenReader()
                            strError = BinaryFileSave(strSaveAsFileName, strm, 65536, Nothing)
                            strm.Close()
                            ' The archive is deleted only after its entry has been saved, and the
                            ' extraction result is returned without trying the plain file.
                            FileDelete(strSaveAsFileName & ".zip", False, "")
                            Return strError
                        End If
                    Next
                End If
            Next
        End If
DownloadNotAZippedFile:
        Dim strUrlFileName1 As String = Me.Url & "/" & Me.FolderName & "/" & strServerFileName
        strError = SwNet.DownloadBinaryFile(strUrlFileName1, strSaveAsFileName, callback, Me.Proxy)
        Return strError
    End Function

    ''' <summary>
    ''' Handlers receive the compressed size of the zip about to be downloaded.
    ''' </summary>
    Public Event DownloadingZipFile(e As DownloadingZipFileEventArgs)
    Public Class DownloadingZipFileEventArgs
        Inherits EventArgs
        Public ZipFileCompressedSize As Integer
        Public Sub New(intZipFileCompressedSize As Integer)
            Me.ZipFileCompressedSize = intZipFileCompressedSize
        End Sub
    End Class

End Class

Public Class SwIpAddress
    ''' <summary>
    ''' The returned array has five elements because the bound 4 is inclusive, and only the first
    ''' four are filled. Parts that are missing or outside 0 to 255 stay 0. For example, three parts
    ''' leave the fourth at 0, and a part parsed as 300 becomes 0.
    ''' </summary>
    Public Shared Function Split(strIpDottedQuad As String) As Integer()
        Dim intBytes(4) As Integer
        Dim strParts() As String = strIpDottedQuad.Split(New Char() {"."c})
        For intPart As Integer = 0 To Math.Min(3, strParts.Length - 1)
            Dim intByte As Integer = SwInteger.Parse(strParts(intPart), 0, "")
            If intByte < 0 OrElse intByte > 255 Then intByte = 0
            intBytes(intPart) = intByte
        Next
        Return intBytes
    End Function

    Public Shared Function FromHexByteString(strHexByteString As String) As String
        Dim strResult As New System.Text.StringBuilder()
        For intBlock = 0 To 3
            Dim strHex As String = Mid(strHexByteString, intBlock * 2 + 1, 2)
            Dim intWord = StrFromHex(strHex, 0)
            If strResult.Length > 0 Then strResult.Append(".")
            strResult.Append(intWord.ToString)
        Next
        Return strResult.ToString
    End Function

    ''' <summary>
    ''' Converts the specified dotted-quad IP address to an 8-character hex byte string.
    ''' </summary>
    ''' <param name="strIpDottedQuad">The IP address.</param>
    ''' <returns>The 8-character hex byte string. E.g., "192.168.2.22" would equal "C0A80216".</returns>
    Public Shared Function ToHexByteString(strIpDottedQuad As String) As String
        Dim intParts() As Integer
        intParts = Split(strIpDottedQuad)
        ' Each of the first four parts is written as two hex digits, so the result is always four
        ' pairs in a fixed order.
        Return StrHex(intParts(0), 2) & StrHex(intParts(1), 2) & StrHex(intParts(2), 2) & StrHex(intParts(3), 2)
    End Function

End Class

''' <summary>
''' Holds the settings for one web request; each field takes the matching constructor argument.
''' </summary>
Public Class SwWebRequestParameters
    Public Url As String = String.Empty
    Public UserID As String = String.Empty
    Public Password As String = String.Empty
    Public Timeout As Integer
    Public FileName As String = String.Empty
    Public Callback As SwWebRequestCallback
    Public Proxy As IWebProxy = Nothing
    Public ForceAuthorizationHeader As Boolean = False

    Public Sub New(strUrl As String, strUserID As String, strPassword As String, intTimeout As Integer, strFileName As String, callback As SwWebRequestCallback, Optional proxy As IWebProxy = Nothing, Optional boolForceAuthorizationHeader As Boolean = False)
        Me.Url = strUrl
        Me.UserID = strUserID
        Me.Password = strPassword
        Me.Timeout = intTimeout
        Me.FileName = strFileName
        Me.Callback = callback
        Me.Proxy = proxy
        Me.ForceAuthorizationHeader = boolForceAuthorizationHeader
    End Sub

End Class

''' <summary>
''' Per-request state for reading a response in chunks. Because ReDim bounds are inclusive,
''' BufferRead holds BUFFER_SIZE + 1 = 1025 bytes. Text collects in RequestData, and IsDone and
''' ErrorMessage report how the read ended.
''' </summary>
Public Class SwWebRequestState
    Shared BUFFER_SIZE As Integer = 1024
    Public RequestData As StringBuilder
    Public BufferRead() As Byte
    Public Request As WebRequest
    Public Response As WebResponse
    Public ResponseStream As Stream
    Public IsDone As Boolean
    Public ErrorMessage As String
    Public Sub New()
        ReDim BufferRead(BUFFER_SIZE)
        RequestData = New StringBuilder("")
        Request = Nothing
        ResponseStream = Nothing
    End Sub
End Class

''' <summary>
''' Same layout as SwWebRequestState, but typed to HttpWebRequest and HttpWebResponse so
''' HTTP-specific members are reachable without casts.
''' </summary>
Public Class SwHttpWebRequestState
    Shared BUFFER_SIZE As Integer = 1024
    Public RequestData As StringBuilder
    Public BufferRead() As Byte
    Public Request As HttpWebRequest
    Public Response As HttpWebResponse
    Public ResponseStream As Stream
    Public IsDone As Boolean
    Public ErrorMessage As String
    Public Sub New()
        ReDim BufferRead(BUFFER_SIZE)
        RequestData = New StringBuilder("")
        Request = Nothing
        ResponseStream = Nothing
    End Sub
End Class

End Namespace
