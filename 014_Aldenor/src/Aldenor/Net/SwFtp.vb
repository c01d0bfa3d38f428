' Wraps FtpWebRequest to list, download, upload and delete files under one base FTP URL with fixed
' credentials. Each operation builds a URL from Url plus a remote path, with backslashes turned
' into forward slashes, and reports failure as text instead of throwing. GetFileList fills a ByRef
' error and returns Nothing on failure. The other operations return the error text, or an empty
' string on success. Listings go through ParseFileList, which picks a DOS or UNIX column layout
' from the first line. Uploads send one request per chunk.
Imports System
Imports System.IO
Imports System.Net

Imports Aldenor.IO
Imports Aldenor.Types

Namespace Aldenor.Net
Public Class SwFtp

    Private mvarUrl As String
    Private mvarUserID As String
    Private mvarPassword As String
    Private Shared boolIsRegistered As Boolean

    Public Property Url As String
        Get
            Return mvarUrl
        End Get
        Set(value As String)
            If Not value.ToLower().StartsWith("ftp://") Then value = "ftp://" & value
            mvarUrl = value
        End Set
    End Property

    Public Property UserID As String
        Get
            Return mvarUserID
        End Get
        Set(value As String)
            mvarUserID = value
        End Set
    End Property

    Public Property Password As String
        Get
            Return mvarPassword
        End Get
        Set(value As String)
            mvarPassword = value
        End Set
    End Property

    Public Sub New(strUrl As String, strUserID As String, strPassword As String)
        Url = strUrl
        UserID = strUserID
        Password = strPassword
    End Sub

    ''' <summary>
    ''' Returns the parsed listing of strRemotePath, or Nothing with the message in strError.
    ''' Callers must pass strError in empty, because a non-empty incoming value also leads to a
    ''' Nothing return.
    ''' </summary>
    Public Function GetFileList(strRemotePath As String, ByRef strError As String) As SwFileInfoCollection
        Dim msg As String = Url.Replace("\", "/")
        ' Backslashes in both the base and the path become forward slashes, so a Windows-style
        ' path such as "in\sub" addresses the remote directory in/sub.
        msg = SwString.StrEnsureSuffix(msg, "/", False) & strRemotePath.Replace("\", "/")
        msg = SwString.StrEnsureSuffix(msg, "/", False)

        Dim request As FtpWebRequest = DirectCast(WebRequest.Create(msg), FtpWebRequest)
        request.Credentials = New NetworkCredential(UserID, Password)
        ' Passive mode, no proxy and no keep-alive mean each listing opens its own connection.
        ' Timeout is in milliseconds, so the request gives up after 15 seconds.
        request.Method = WebRequestMethods.Ftp.ListDirectoryDetails
        request.UsePassive = True
        request.Proxy = Nothing
        request.KeepAlive = False
        request.Timeout = 15000
        Dim response As FtpWebResponse = Nothing
        Dim strFileList As String

        Try
            response = CType(request.GetResponse(), FtpWebResponse)
        Catch ex As Exception
            strError = ex.Message
        End Try

        ' AndAlso skips the StatusCode read whenever strError already holds an exception message,
        ' so response is only touched when GetResponse returned.
        If strError = "" AndAlso response.StatusCode >= 400 Then
            strError = response.StatusDescription
        End If
        If strError <> "" Then Return Nothing

        Try
            ' The listing text is decoded as ASCII. The Finally closes the response whether or not
            ' reading succeeded.
            Dim objStream As New StreamReader(response.GetResponseStream, System.Text.Encoding.ASCII)
            strFileList = objStream.ReadToEnd
        Catch ex As Exception
            strError = ex.Message
            Return Nothing
        Finally
            response.Close()
        End Try

        If strError = "" AndAlso response.StatusCode >= 400 Then
            strError = response.StatusDescription
        End If
        If strError <> "" Then Return Nothing

        Return ParseFileList(strFileList)
    End Function

    ''' <summary>
    ''' Joins folder and file with forward slashes and delegates to the single-path overload.
    ''' </summary>
    Public Function DownloadFile(strRemoteFolderName As String, strRemoteFileName As String, strLocalFileName As String, Optional callback As SwFile.BinaryFileSaveCallback = Nothing) As String
        strRemoteFolderName = strRemoteFolderName.Replace("\", "/")
        strRemoteFolderName = SwString.StrEnsureSuffix(strRemoteFolderName, "/", False)

        Return DownloadFile(strRemoteFolderName & strRemoteFileName, strLocalFileName, callback)
    End Function

    ''' <summary>
    ''' Downloads one remote file to strLocalFileName and returns an empty string on success or the
    ''' error text. Unlike the listing and upload paths, it uses active mode and keeps the default
    ''' timeout, proxy and keep-alive settings.
    ''' </summary>
    Public Function DownloadFile(strRemoteFileName As String, strLocalFileName As String, Optional callback As SwFile.BinaryFileSaveCallback = Nothing) As String
        Dim strError As String = String.Empty

        Dim msg As String = Url.Replace("\", "/")
        msg = SwString.StrEnsureSuffix(msg, "/", False) & strRemoteFileName.Replace("\", "/")
        Dim request As FtpWebRequest = DirectCast(WebRequest.Create(msg), FtpWebRequest)
        request.Credentials = New NetworkCredential(UserID, Password)
        request.Method = WebRequestMethods.Ftp.DownloadFile
        request.UsePassive = False
        Dim response As FtpWebResponse = Nothing

        Try
            response = CType(request.GetResponse(), FtpWebResponse)
        Catch ex As Exception
            strError = ex.Message
        End Try

        If strError = "" AndAlso response.StatusCode >= 400 Then
            strError = response.StatusDescription
        End If
        If strError <> "" Then Return strError

        Try
            Dim objStream As Stream = response.GetResponseStream
            ' BinaryFileSave gets the response stream, 65536 and the optional callback. Its
            ' returned text becomes this method's result, so an empty string from it means
            ' success.
            strError = SwFile.BinaryFileSave(strLocalFileName, response.GetResponseStream, 65536, callback)
        Catch ex As Exception
            strError = ex.Message
            Return strError
        Finally
            response.Close()
        End Try

        If strError = "" AndAlso response.StatusCode >= 400 Then
            strError = response.StatusDescription
        End If
        If strError <> "" Then Return strError

        Return strError
    End Function
    ''' <summary>
    ''' Folder form with no progress callback. The CType gives Nothing the delegate type, so the
    ''' call binds to the four-argument overload instead of matching this String overload again.
    ''' </summary>
    Public Function UploadFile(strRemoteFolderName As String, strRemoteFileName As String, strLocalFileName As String, Optional intBufferSize As Integer = 250 * 1000) As String
        strRemoteFolderName = strRemoteFolderName.Replace("\", "/")
        strRemoteFolderName = SwString.StrEnsureSuffix(strRemoteFolderName, "/", False)

        Return UploadFile(strRemoteFolderName & strRemoteFileName, strLocalFileName, CType(Nothing, SwFile.BinaryFileSaveCallback), intBufferSize)
    End Function

    ''' <summary>
    ''' Reads the whole file into memory, then sends slices of intBufferSize bytes, each on its own
    ''' request. The first slice uses UploadFile, which creates or replaces the remote file, and
    ''' later slices use AppendFile. A 600,000-byte file with the default 250,000 goes as 250,000,
    ''' 250,000 and 100,000 bytes, and callback receives 250000, 500000 and 600000. An empty file
    ''' sends nothing and returns an empty string. The loop stops at the first failed slice and
    ''' returns its error.
    ''' </summary>
    Public Function UploadFile(strRemoteFileName As String, strLocalFileName As String, Optional callback As SwFile.BinaryFileSaveCallback = Nothing, Optional intBufferSize As Integer = 250 * 1000) As String
        Dim strError As String = String.Empty

        Dim intPosition As Integer = 0
        Dim bytContents As Byte() = Nothing
        Dim intBytesToRead As Integer = ReadFileIntoMemory(strLocalFileName, bytContents, strError)
        If strError <> String.Empty Then Return strError

        Dim msg As String = Url.Replace("\", "/")
        msg = SwString.StrEnsureSuffix(msg, "/", False) & strRemoteFileName.Replace("\", "/")
        ' WebRequest.Create would take a raw # as the start of a URI fragment and drop the rest of
        ' the file name.
        msg = msg.Replace("#", "%23") ' invalid url char
        Dim cred As New NetworkCredential(UserID, Password)

        Dim request As FtpWebRequest

        While intPosition < intBytesToRead
            ' Shrinks the last slice to the bytes remaining so Write never reads past
            ' intBytesToRead.
            If intPosition + intBufferSize > intBytesToRead Then
                intBufferSize = intBytesToRead - intPosition
            End If

            request = CreateFtpRequest(msg)
            request.Credentials = cred
            request.Method = WebRequestMethods.Ftp.AppendFile
            If intPosition = 0 Then
                request.Method = WebRequestMethods.Ftp.UploadFile
            End If

            strError = WriteBytesToFtp(request, bytContents, intPosition, intBufferSize)
            If strError <> String.Empty Then
                Exit While
            Else
                intPosition += intBufferSize
                If callback IsNot Nothing Then
                    callback(intPosition)
                End If
            End If
        End While

        Return strError
    End Function

    ''' <summary>
    ''' Returns the file length and fills contents. On failure it sets a prefixed strError and
    ''' returns 0, and the caller checks strError rather than the count. CInt throws for files of 2
    ''' GiB or more, which lands in the same error path.
    ''' </summary>
    Private Function ReadFileIntoMemory(strFileFP As String, ByRef contents As Byte(), ByRef strError As String) As Integer
        Try
            Using stream As New FileStream(strFileFP, FileMode.Open, FileAccess.Read)
                Dim intLen As Integer = CInt(stream.Length)
                ReDim contents(intLen)
                stream.Read(contents, 0, intLen)
                stream.Close()
                Return intLen
            End Using

        Catch ex As Exception
            strError = "Error loading file to upload to FTP: " & ex.Message
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Writes the slice starting at intPosition over one request. The request stream is closed
    ''' before GetResponse, which then waits for the server's reply to the transfer. Returns an
    ''' empty string on success or "Error Uploading: " plus the reason otherwise.
    ''' </summary>
    Private Function WriteBytesToFtp(request As FtpWebRequest, bytContents As Byte(), intPosition As Integer, intBufferSize As Integer) As String
        Dim stream As Stream = Nothing
        Dim response As FtpWebResponse = Nothing

        Try
            stream = request.GetRequestStream()
            stream.Write(bytContents, intPosition, intBufferSize)
            stream.Close()
            response = CType(request.GetResponse(), FtpWebResponse)
            response.Close()

            If response.StatusCode >= 400 Then
                Return "Error Uploading: " & response.StatusDescription
            End If

        Catch ex As Exception
            Return "Error Uploading: " & ex.Message

        Finally
            If stream IsNot Nothing Then
                stream.Close()
            End If
            If response IsNot Nothing Then
                response.Close()
            End If
        End Try

        Return String.Empty
    End Function

    ''' <summary>
    ''' Upload slices get a 200,000 ms (200 second) timeout, passive mode, no proxy and no
    ''' keep-alive, so each slice opens and closes its own connection.
    ''' </summary>
    Private Function CreateFtpRequest(strRemoteUri As String) As FtpWebRequest
        Dim request As FtpWebRequest = DirectCast(WebRequest.Create(strRemoteUri), FtpWebRequest)
        request.KeepAlive = False
        request.Timeout = 200000
        request.UsePassive = True
        request.Proxy = Nothing

        Return request
    End Function

    Public Function DeleteFile(strRemoteFolderName As String, strRemoteFileName As String) As String
        strRemoteFolderName = strRemoteFolderName.Replace("\", "/")
        strRemoteFolderName = SwString.StrEnsureSuffix(strRemoteFolderName, "/", False)

        Return DeleteFile(strRemoteFolderName & strRemoteFileName)
    End Function

    ''' <summary>
    ''' Deletes one remote file in active mode. Returns an empty string on success, or the exception
    ''' message or status description.
    ''' </summary>
    Public Function DeleteFile(strRemoteFileName As String) As String
        Dim strError As String = String.Empty

        Dim msg As String = Url.Replace("\", "/")
        msg = SwString.StrEnsureSuffix(msg, "/", False) & strRemoteFileName.Replace("\", "/")

        Dim request As FtpWebRequest = DirectCast(WebRequest.Create(msg), FtpWebRequest)
        request.Credentials = New NetworkCredential(UserID, Password)
        request.Method = WebRequestMethods.Ftp.DeleteFile
        request.UsePassive = False

        Dim response As FtpWebResponse = Nothing

        Try
            response = CType(request.GetResponse(), FtpWebResponse)
        Catch ex As Exception
            strError = ex.Message
        End Try

        If strError = "" AndAlso response.StatusCode >= 400 Then
            strError = response.StatusDescription
        End If
        If strError <> "" Then Return strError
        response.Close()

        If strError = "" AndAlso response.StatusCode >= 400 Then
            strError = response.StatusDescription
        End If
        If strError <> "" Then Return strError

        Return strError
    End Function

    ''' <summary>
    ''' Splits listing text into SwFileInfo entries by fixed 1-based Mid columns. The format is
    ''' chosen once from the first line and applied to every line, and an empty listing gives an
    ''' empty collection.
    ''' </summary>
    Private Function ParseFileList(strResponse As String) As SwFileInfoCollection
        Dim col As New SwFileInfoCollection
        Dim fi As New SwFileInfo

        Dim strLines() As String = SwString.SplitLines(strResponse, True)
        If strLines.Length > 0 Then
            Dim strFormat As String = ParseFileListDetermineFormat(strLines(0))

            For Each Line As String In SwString.SplitLines(strResponse, True)
                Select Case strFormat
                    ' DOS layout: characters 1-17 hold the date and time, 25-29 read "<DIR>" for
                    ' directories, 30-38 hold the size and 40 onward the name.
                    Case "DOS"
                        fi = New SwFileInfo
                        fi.LastModifiedDate = SwDate.Parse(Mid(Line, 1, 17), False)
                        fi.IsDirectory = (Mid(Line, 25, 5) = "<DIR>")
                        fi.FileSize = SwInteger.Parse(Trim(Mid(Line, 30, 9)), 0, "")
                        fi.FileName = Trim(Mid(Line, 40))
                        col.Add(fi)

                    ' UNIX ls layout: a leading "d" marks a directory, characters 36-45 hold the
                    ' size, 47-58 the date and 60 onward the name.
                    Case "UNIX"
                        fi = New SwFileInfo
                        fi.IsDirectory = (Mid(Line, 1, 1) = "d")
                        fi.FileSize = SwInteger.Parse(Trim(Mid(Line, 36, 10)), 0, "")
                        fi.LastModifiedDate = SwDate.Parse(Mid(Line, 47, 12), False)
                        fi.FileName = Trim(Mid(Line, 60))
                        col.Add(fi)
                End Select
            Next
        End If

        Return col
    End Function

    ''' <summary>
    ''' The two strings returned here must match the Case labels in ParseFileList; any other value
    ''' would make it add no entries.
    ''' </summary>
    Private Function ParseFileListDetermineFormat(strSampleLine As String) As String
        ' A DOS-style line starts with an 8-character date. Anything else is treated as UNIX ls
        ' output. The date is checked with the invariant culture.
        Dim dtSample As DateTime
        If Not DateTime.TryParse(Mid(strSampleLine, 1, 8), System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, dtSample) Then Return "UNIX"

        Return "DOS"
    End Function

End Class
End Namespace
