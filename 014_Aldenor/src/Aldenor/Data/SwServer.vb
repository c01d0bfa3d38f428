' Holds one session with a remote SOAP web service: login settings, FTP settings and the user info
' that a successful Login returns, which each later remote query sends back. Every DatabaseQuery
' method either opens a local .mdb file under DatabasePath when ImTheServer is set, or forwards
' the DSN and SQL to the service at Url & "/SWWebService.asmx". FTP transfers use WinInet handles
' kept in fields: FtpInit opens them, FtpClose releases them, and FtpDownload and FtpUpload open
' and close a connection themselves when none is open. Messages go into an application-wide queue
' in server mode or are relayed to the service otherwise, and status bar panels are updated only
' when a StatusBar is assigned.
Imports System.Windows.Forms
Imports Aldenor.Data.SwWebServerRef
Imports Aldenor.Types
Imports Aldenor.IO

Namespace Aldenor.Data
Public Class SwServer

    ''' <summary>
    ''' Each value is a separate bit, so several rights can be combined with Or into one AccessFlags
    ''' value, e.g. Accounting Or UserReports gives 10.
    ''' </summary>
    Public Enum AccessFlagsEnum
        Administrator = 1
        Accounting = 2
        UserFull = 4
        UserReports = 8
        OverrideApproval = 16
    End Enum

    Private mboolIsLoggedIn As Boolean
    Private mvarUrl As String
    Private mvarUserID As String
    Private mvarPassword As String
    Private mvarLoginStationID As String
    Private mvarFtpUrl As String
    Private mvarFtpUserID As String
    Private mvarFtpPassword As String
    Private mvarFtpDirRoot As String
    Private mvarFtpDirTemp As String
    Private mvarFtpLocalDirRoot As String
    Private mvarFtpLocalDirTemp As String
    Private mvarFtpServerDirRoot As String
    Private mvarFtpServerDirTemp As String
    Private mvarLoginEmployeeID As Integer
    Private mvarLoginFullName As String
    Private mvarLoginManagerID As Integer
    Private mvarAccessFlags As AccessFlagsEnum
    Private mboolIsNetVersion As Boolean
    Private mboolImTheServer As Boolean
    Private mvarDatabasePath As String
    Private mvarUserTable As SwUserTable
    ''' <summary>
    ''' Filled by a successful Login and passed to every remote DatabaseQuery call, so Login must
    ''' succeed before those calls; LogOut sets it back to Nothing.
    ''' </summary>
    Private mvarUserInfo As SwWebServerRef.SwWebServiceUserInfo
    ''' <summary>
    ''' Stored from the login result and cleared by LogOut, together with the user info.
    ''' </summary>
    Private mvarFTPInfo As SwWebServerRef.SwWebServiceFtpInfo
    ''' <summary>
    ''' Searched by GetDownloadFileInfo; stays Nothing until a caller assigns DownloadFileList.
    ''' </summary>
    Private mvarDownloadFileList() As SwWebServerRef.SwWebServiceFileInfo
    Private mlblStatusBar As Label
    Private mStatusBar As StatusBar

    Private mboolFTPActiveSession As Boolean
    ''' <summary>
    ''' WinInet session and connection handles; zero means not open, which FtpClose, FtpDownload and
    ''' FtpUpload rely on.
    ''' </summary>
    Private mhFtpOpen As Integer
    Private mhFtpConnection As Integer
    ''' <summary>
    ''' Set by FtpInit and passed as the transfer type to FtpGetFile.
    ''' </summary>
    Private mdwFtpType As Integer

    ''' <summary>
    ''' Values run from 0 to 5 and are used as panel indexes, so a StatusBar given to this class
    ''' needs at least six panels; Message is 0, the same panel StatusMsg writes.
    ''' </summary>
    Enum StatusBarPanelsEnum
        Message
        Progress
        Icon
        Reserved
        ServerURL
        LoginUserID
    End Enum

    Public Property IsLoggedIn() As Boolean
        Get
            IsLoggedIn = mboolIsLoggedIn
        End Get
        Set(ByVal Value As Boolean)
            mboolIsLoggedIn = Value
        End Set
    End Property

    Public Property IsNetVersion() As Boolean
        Get
            IsNetVersion = mboolIsNetVersion
        End Get
        Set(ByVal Value As Boolean)
            mboolIsNetVersion = Value
        End Set
    End Property

    Public Property ImTheServer() As Boolean
        Get
            ImTheServer = mboolImTheServer
        End Get
        Set(ByVal Value As Boolean)
            mboolImTheServer = Value
        End Set
    End Property

    Public Property Url() As String
        Get
            Url = mvarUrl
        End Get
        Set(ByVal Value As String)
            mvarUrl = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Password = mvarPassword
        End Get
        Set(ByVal Value As String)
            mvarPassword = Value
        End Set
    End Property

    Public Property UserID() As String
        Get
            UserID = mvarUserID
        End Get
        Set(ByVal Value As String)
            mvarUserID = Value
        End Set
    End Property

    Public Property AccessFlags() As AccessFlagsEnum
        Get
            AccessFlags = mvarAccessFlags
        End Get
        Set(ByVal Value As AccessFlagsEnum)
            mvarAccessFlags = Value
        End Set
    End Property

    Public Property DatabasePath() As String
        Get
            DatabasePath = mvarDatabasePath
        End Get
        Set(ByVal Value As String)
            mvarDatabasePath = Value
        End Set
    End Property

    Public Property FtpUrl() As String
        Get
            FtpUrl = mvarFtpUrl
        End Get
        Set(ByVal Value As String)
            mvarFtpUrl = Value
        End Set
    End Property

    Public Property FtpPassword() As String
        Get
            FtpPassword = mvarFtpPassword
        End Get
        Set(ByVal Value As String)
            mvarFtpPassword = Value
        End Set
    End Property

    Public Property FtpUserID() As String
        Get
            FtpUserID = mvarFtpUserID
        End Get
        Set(ByVal Value As String)
            mvarFtpUserID = Value
        End Set
    End Property

    Public Property FtpLocalDirTemp() As String
        Get
            FtpLocalDirTemp = mvarFtpLocalDirTemp
        End Get
        Set(ByVal Value As String)
            mvarFtpLocalDirTemp = Value
        End Set
    End Property

    Public Property FtpLocalDirRoot() As String
        Get
            FtpLocalDirRoot = mvarFtpLocalDirRoot
        End Get
        Set(ByVal Value As String)
            mvarFtpLocalDirRoot = Value
        End Set
    End Property

    Public Property FtpDirTemp() As String
        Get
            FtpDirTemp = mvarFtpDirTemp
        End Get
        Set(ByVal Value As String)
            mvarFtpDirTemp = Value
        End Set
    End Property

    Public Property FtpDirRoot() As String
        Get
            FtpDirRoot = mvarFtpDirRoot
        End Get
        Set(ByVal Value As String)
            mvarFtpDirRoot = Value
        End Set
    End Property

    Public Property FtpServerDirTemp() As String
        Get
            FtpServerDirTemp = mvarFtpServerDirTemp
        End Get
        Set(ByVal Value As String)
            mvarFtpServerDirTemp = Value
        End Set
    End Property

    Public Property FtpServerDirRoot() As String
        Get
            FtpServerDirRoot = mvarFtpServerDirRoot
        End Get
        Set(ByVal Value As String)
            mvarFtpServerDirRoot = Value
        End Set
    End Property

    Public Property LoginManagerID() As Integer
        Get
            LoginManagerID = mvarLoginManagerID
        End Get
        Set(ByVal Value As Integer)
            mvarLoginManagerID = Value
        End Set
    End Property

    Public Property LoginFullName() As String
        Get
            LoginFullName = mvarLoginFullName
        End Get
        Set(ByVal Value As String)
            mvarLoginFullName = Value
        End Set
    End Property

    Public Property LoginEmployeeID() As Integer
        Get
            LoginEmployeeID = mvarLoginEmployeeID
        End Get
        Set(ByVal Value As Integer)
            mvarLoginEmployeeID = Value
        End Set
    End Property

    Public Property LoginStationID() As String
        Get
            LoginStationID = mvarLoginStationID
        End Get
        Set(ByVal Value As String)
            mvarLoginStationID = Value
        End Set
    End Property

    Public Property DownloadFileList() As SwWebServerRef.SwWebServiceFileInfo()
        Get
            DownloadFileList = mvarDownloadFileList
        End Get
        Set(ByVal Value As SwWebServerRef.SwWebServiceFileInfo())
            mvarDownloadFileList = Value
        End Set
    End Property

    Public Property StatusBar() As StatusBar
        Get
            StatusBar = mStatusBar
        End Get
        Set(ByVal Value As StatusBar)
            mStatusBar = Value
        End Set
    End Property

    Public WriteOnly Property StatusMsg() As String
        Set(ByVal Value As String)
            ' Without a StatusBar the message is dropped; DoEvents lets the form repaint so the
            ' text shows before a following blocking call starts.
            If Not mStatusBar Is Nothing Then
                mStatusBar.Panels(0).Text = Value
                Application.DoEvents()
            End If
        End Set
    End Property

    Public Property UserTable() As SwUserTable
        Get
            UserTable = mvarUserTable
        End Get
        Set(ByVal Value As SwUserTable)
            mvarUserTable = Value
        End Set
    End Property

    ''' <summary>
    ''' The ByRef defaults carry back whatever the user typed, so a caller can offer the same values
    ''' next time; the result is the form's LoggedIn flag.
    ''' </summary>
    Public Function LoginDialog(Optional ByRef strDefUserID As String = "", Optional ByRef strDefPassword As String = "") As Boolean
        Dim frm As New frmServerLogin

        StatusMsg = "Logging In..."

        ' The form receives this instance, so it can work with this session's settings and
        ' methods.
        frm.Server = Me
        frm.UrlServer = Url
        frm.txtUserID.Text = strDefUserID
        frm.txtPassword.Text = strDefPassword

        frm.ShowDialog()
        LoginDialog = frm.LoggedIn
        ' The text boxes are read before Close and Dispose, because the form's controls are
        ' released after that.
        strDefUserID = frm.txtUserID.Text
        strDefPassword = frm.txtPassword.Text
        frm.Close()
        frm.Dispose()
        StatusMsg = ""
    End Function

    ''' <summary>
    ''' Sends the UserID and Password properties, so they must be set first; on success it stores
    ''' the returned user and FTP info and marks the session logged in.
    ''' </summary>
    Public Function Login(ByRef strError As String) As SwWebServerRef.SwWebServiceLoginResults
        Dim obj As New SwWebServerRef.SwWebServer
        Dim Result As New SwWebServerRef.SwWebServiceLoginResults

        If Not StatusBar Is Nothing Then
            ' The ServerURL panel is index 4 in StatusBarPanelsEnum.
            StatusBar.Panels(StatusBarPanelsEnum.ServerURL).Text = Url
        End If
        obj.Url = Url & "/SWWebService.asmx"
        Try
            Result = obj.Login(UserID, Password)
        Catch ex As Exception
            strError = ex.Message
            Result.IsValid = False
        End Try
        If Result.IsValid Then
            mvarUserInfo = Result.UserInfo
            mvarFTPInfo = Result.FtpInfo
            IsLoggedIn = True
            If Not StatusBar Is Nothing Then
                StatusBar.Panels(StatusBarPanelsEnum.LoginUserID).Text = UserID
            End If
        Else
            ' An exception message takes priority; the server's ErrorMsg is used only when
            ' strError is still empty, so a caller who passes in non-empty text keeps that text.
            If strError = "" Then strError = Result.ErrorMsg
        End If

        obj.Dispose()

        Login = Result
    End Function

    ''' <summary>
    ''' Always returns an empty string; remote queries made after this send Nothing as the user
    ''' info.
    ''' </summary>
    Public Function LogOut() As String
        mvarUserInfo = Nothing
        mvarFTPInfo = Nothing

        mboolIsLoggedIn = False

        If Not StatusBar Is Nothing Then
            StatusBar.Panels(StatusBarPanelsEnum.LoginUserID).Text = "LOGGED OUT"
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Needs no prior Login, since no user info is sent; on an exception it returns 0 with the
    ''' message in strError.
    ''' </summary>
    Public Function LoginGetEmployeeID(ByVal strUserID As String, ByRef strError As String) As Integer
        Dim obj As New SwWebServerRef.SwWebServer

        obj.Url = Url & "/SWWebService.asmx"
        Try
            LoginGetEmployeeID = obj.LoginGetEmployeeID(strUserID, strError)
        Catch ex As Exception
            strError = ex.Message
            LoginGetEmployeeID = 0
        End Try
    End Function

    ''' <summary>
    ''' In server mode the file name is DatabasePath, a backslash, strDSN and ".mdb", so DSN "Sales"
    ''' opens Sales.mdb in that folder; otherwise the service runs the query with the stored user
    ''' info.
    ''' </summary>
    Public Function DatabaseQueryDataSet(ByRef strDSN As String, _
                                     ByRef strSQL As String, _
                                     ByRef lngTimeoutSecs As Integer, _
                                     ByRef strError As String, _
                                     Optional ByRef boolLoginFailed As Boolean = False _
                                     ) As DataSet
        If ImTheServer Then
            Dim cnDb As New SwDbConnection(DatabasePath & "\" & strDSN & ".mdb")
            Dim dc As OleDb.OleDbCommand
            dc = cnDb.OleDbOpen(strError)
            ' Any text in strError after OleDbOpen counts as failure, so callers should pass an
            ' empty string in.
            If strError <> "" Then
                Return Nothing
            End If
            DatabaseQueryDataSet = SwOleDb.ExecuteDataSet(dc, strSQL, "QueryDataRow", strError)
            cnDb.OleDbClose()
        Else
            Dim obj As New SwWebServerRef.SwWebServer

            obj.Url = Url & "/SWWebService.asmx"
            DatabaseQueryDataSet = obj.DatabaseQueryDataset(mvarUserInfo, strDSN, strSQL, strError)
            obj.Dispose()
        End If
    End Function

    ''' <summary>
    ''' Returns the first table of the result; in client mode the service sends a DataSet and this
    ''' method takes its first table.
    ''' </summary>
    Public Function DatabaseQueryDataTable(ByRef strDSN As String, _
                                     ByRef strSQL As String, _
                                     ByRef lngTimeoutSecs As Integer, _
                                     ByRef strError As String, _
                                     Optional ByRef boolLoginFailed As Boolean = False _
                                     ) As DataTable
        Dim ds As DataSet = Nothing
        Dim dt As DataTable = Nothing
        If ImTheServer Then
            Dim cnDb As New SwDbConnection(DatabasePath & "\" & strDSN & ".mdb")
            Dim dc As OleDb.OleDbCommand
            dc = cnDb.OleDbOpen(strError)
            If strError <> "" Then
                Return Nothing
            End If
            dt = SwOleDb.ExecuteDataTable(dc, strSQL, "QueryDataRow", strError)
            cnDb.OleDbClose()
        Else
            Dim obj As New SwWebServerRef.SwWebServer

            obj.Url = Url & "/SWWebService.asmx"
            If Not StatusBar Is Nothing Then
                StatusBar.Panels(StatusBarPanelsEnum.Message).Text = "Downloading dataset from server..."
            End If
            ds = obj.DatabaseQueryDataset(mvarUserInfo, strDSN, strSQL, strError)
            ' A DataSet with no tables gives Nothing with a message in strError, while a Nothing
            ' DataSet leaves strError as the service set it.
            If Not ds Is Nothing And strError = "" Then
                If ds.Tables.Count = 0 Then
                    strError = "No tables returned in DataSet"
                Else
                    If Not StatusBar Is Nothing Then
                        StatusBar.Panels(StatusBarPanelsEnum.Message).Text = "Copying dataset..."
                    End If
                    ' Copy produces a table that no longer belongs to the DataSet, which is
                    ' disposed a few lines below.
                    dt = ds.Tables(0).Copy
                End If
            End If
            obj.Dispose()
            If Not (ds Is Nothing) Then ds.Dispose()
            ' The progress text shown during the download is cleared whether or not the query
            ' worked.
            If Not StatusBar Is Nothing Then
                StatusBar.Panels(StatusBarPanelsEnum.Message).Text = ""
            End If
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Returns the first row, or Nothing when the query yields no rows; that case leaves strError
    ''' empty, so callers must check for Nothing as well as for an error.
    ''' </summary>
    Public Function DatabaseQueryDataRow(ByRef strDSN As String, _
                                ByRef strSQL As String, _
                                ByRef lngTimeoutSecs As Integer, _
                                ByRef strError As String, _
                                Optional ByRef boolLoginFailed As Boolean = False _
                                ) As DataRow

        Dim dt As DataTable = Nothing
        Dim dr As DataRow = Nothing

        If ImTheServer Then
            Dim cnDb As New SwDbConnection(DatabasePath & "\" & strDSN & ".mdb")
            Dim dc As OleDb.OleDbCommand
            dc = cnDb.OleDbOpen(strError)
            If strError <> "" Then
                Return Nothing
            End If
            dr = SwOleDb.ExecuteDataRow(dc, strSQL, "QueryDataRow", strError)
            cnDb.OleDbClose()
        Else
            Dim obj As New SwWebServerRef.SwWebServer

            obj.Url = Url & "/SWWebService.asmx"
            ' The remote path reuses DatabaseQueryDataTable, so it shares that method's status
            ' messages and its empty DataSet handling.
            dt = DatabaseQueryDataTable(strDSN, strSQL, lngTimeoutSecs, strError, boolLoginFailed)
            If Not dt Is Nothing Then
                If dt.Rows.Count = 0 Then
                    dr = Nothing
                Else
                    dr = dt.Rows(0)
                End If
            End If
            obj.Dispose()
            If Not (dt Is Nothing) Then dt.Dispose()
        End If
        Return dr
    End Function

    ''' <summary>
    ''' The single result comes back as a String in both modes; a failed open returns an empty
    ''' string with the error in strError.
    ''' </summary>
    Public Function DatabaseQueryScalar(ByRef strDSN As String, _
                            ByRef strSQL As String, _
                            ByRef lngTimeoutSecs As Integer, _
                            ByRef strError As String, _
                            Optional ByRef boolLoginFailed As Boolean = False _
                            ) As String
        Dim strResult As String

        If ImTheServer Then
            Dim cnDb As New SwDbConnection(DatabasePath & "\" & strDSN & ".mdb")
            Dim dc As OleDb.OleDbCommand
            dc = cnDb.OleDbOpen(strError)
            If strError <> "" Then
                Return String.Empty
            Else
                strResult = SwOleDb.ExecuteScalar(dc, strSQL, strError)
                cnDb.OleDbClose()
                Return strResult
            End If
        Else
            Dim obj As New SwWebServerRef.SwWebServer

            obj.Url = Url & "/SWWebService.asmx"
            strResult = obj.DatabaseQueryScalar(mvarUserInfo, strDSN, strSQL, strError)
            obj.Dispose()
            Return strResult
        End If


    End Function


    ''' <summary>
    ''' Returns the count produced by ExecuteNonQuery locally or by the service remotely, and 0 when
    ''' the local database cannot be opened.
    ''' </summary>
    Public Function DatabaseQueryExecute(ByRef strDSN As String, _
                                 ByRef strSQL As String, _
                                 ByRef lngTimeoutSecs As Integer, _
                                 ByRef strError As String, _
                                 Optional ByRef boolLoginFailed As Boolean = False _
                                 ) As Integer

        Dim intResult As Integer

        If ImTheServer Then
            Dim cnDb As New SwDbConnection(DatabasePath & "\" & strDSN & ".mdb")
            Dim dc As OleDb.OleDbCommand
            dc = cnDb.OleDbOpen(strError)
            If strError <> "" Then
                Return 0
            End If
            intResult = SwOleDb.ExecuteNonQuery(dc, strSQL, strError)
            cnDb.OleDbClose()
        Else
            Dim obj As New SwWebServerRef.SwWebServer

            obj.Url = Url & "/SWWebService.asmx"
            intResult = obj.DatabaseQueryExecute(mvarUserInfo, strDSN, strSQL, strError)
            obj.Dispose()
        End If
        Return intResult
    End Function

    ''' <summary>
    ''' Uses the FtpUrl, FtpUserID and FtpPassword properties, which must be set before any FTP
    ''' transfer.
    ''' </summary>
    Public Function FtpInit() As String
        Return FtpInit(FtpUrl, FtpUserID, FtpPassword)
    End Function


    ''' <summary>
    ''' Returns an empty string on success and error text otherwise; the handles are reset to zero
    ''' first, so a zero handle after the call means that step failed.
    ''' </summary>
    Public Function FtpInit(ByRef strUrlFtp As String,
                            ByRef strUserID As String,
                            ByRef strPassword As String) As String
        Dim strResult As String = String.Empty

        mboolFTPActiveSession = False
        mhFtpOpen = 0
        mhFtpConnection = 0
        mdwFtpType = 2

        mhFtpOpen = modWinInet.InternetOpen("vb wininet", 1, Nothing, Nothing, 0)
        If mhFtpOpen = 0 Then
            ' Err.LastDllError holds the Windows error code left by the last declared DLL call,
            ' here InternetOpen.
            strResult = "Unable to Open Internet Connection for FTP.  Error #" & Err.LastDllError
        Else
            mhFtpConnection = modWinInet.InternetConnect(mhFtpOpen, strUrlFtp, 0, strUserID, strPassword, 1, 0, 0)
            If mhFtpConnection = 0 Then
                strResult = "Unable to Connect to Internet for FTP.  Error #" & Err.LastDllError & ": " & modWinInet.WinInetGetErr(Err.LastDllError)
                ' Releases the session handle already opened, so a failed connect leaves both
                ' handles at zero.
                FtpClose()
            Else

            End If
        End If

        Return strResult
    End Function

    ''' <summary>
    ''' Closes the connection before the session it was made on and zeroes each handle, so calling
    ''' this twice does nothing the second time.
    ''' </summary>
    Public Sub FtpClose()
        If Not mhFtpConnection = 0 Then
            modWinInet.InternetCloseHandle(mhFtpConnection)
            mhFtpConnection = 0
        End If
        If Not mhFtpOpen = 0 Then
            modWinInet.InternetCloseHandle(mhFtpOpen)
            mhFtpOpen = 0
        End If
    End Sub

    ''' <summary>
    ''' When no connection is open it opens one and closes it again afterwards; after an explicit
    ''' FtpInit the connection stays open, so several transfers can share it until FtpClose.
    ''' </summary>
    Public Function FtpDownload(ByRef strSrcFileName As String, _
                                ByRef strDestFileName As String, _
                                Optional ByRef strError As String = "" _
                                ) As Boolean
        Dim boolSuccess As Boolean
        Dim boolClose As Boolean

        If mhFtpConnection = 0 Then
            strError = FtpInit()
            ' The FtpInit error text is returned in strError and nothing is downloaded.
            If strError <> "" Then Return False
            boolClose = True
        End If

        If Not mhFtpConnection = 0 Then
            'Get remote file...
            boolSuccess = modWinInet.FtpGetFile(mhFtpConnection, strSrcFileName, strDestFileName, False, &H80000000, mdwFtpType, 0)
            ' The DLL result is compared with "True" to turn it into a Boolean success flag.
            boolSuccess = (boolSuccess = "True")
            If Not boolSuccess Then
                strError = "FtpFileGet() failed"
            End If
        Else
            strError = "FTP Connection is not in session"
            boolSuccess = False
        End If
        If boolClose Then FtpClose()
        Return boolSuccess
    End Function

    ''' <summary>
    ''' Same connection handling as FtpDownload, but a failed transfer returns False without setting
    ''' strError; strError only receives FtpInit errors.
    ''' </summary>
    Public Function FtpUpload(ByRef strSrcFileName As String, _
                              ByRef strDestFileName As String, _
                              Optional ByRef strError As String = "" _
                              ) As Boolean
        Dim boolSuccess As Boolean
        Dim boolClose As Boolean

        If mhFtpConnection = 0 Then
            strError = FtpInit()
            If strError <> "" Then Return False
            boolClose = True
        End If
        If Not mhFtpConnection = 0 Then
            boolSuccess = modWinInet.FtpPutFile(mhFtpConnection, strSrcFileName, strDestFileName, 2, 0)
        Else
            boolSuccess = False
        End If
        If boolClose Then FtpClose()
        Return boolSuccess = "True"
    End Function

    ''' <summary>
    ''' In server mode the message is added to a queue in ASP.NET application state and an empty
    ''' string is returned; otherwise the service's reply string is returned.
    ''' </summary>
    Public Function PostMessage(ByVal msg As SwWebServerRef.SwServerApplicationMessage) As String
        Dim strResult As String
        Dim lngMsgID As Integer

        If ImTheServer Then
            Dim cMessages As Collection

            ' The lock keeps the read, increment and store of the message ID atomic across
            ' requests, so no two messages get the same ID.
            System.Web.HttpContext.Current.Application.Lock()
            cMessages = CType(System.Web.HttpContext.Current.Application("SwWebServiceApplicationMessageQueue"), Collection)
            If cMessages Is Nothing Then
                cMessages = New Collection
                System.Web.HttpContext.Current.Application("SwWebServiceApplicationMessageQueue") = cMessages
                ' The queue is created on the first post, which gets ID 20001; each later post
                ' takes the stored ID plus one, so the second gets 20002.
                lngMsgID = 20001
            Else
                lngMsgID = CInt(System.Web.HttpContext.Current.Application("SwWebServiceApplicationMessageID")) + 1
            End If
            System.Web.HttpContext.Current.Application("SwWebServiceApplicationMessageID") = lngMsgID

            ' Time and ID are stamped here, overwriting any values the caller set.
            msg.TimeStamp = Now
            msg.ID = lngMsgID
            cMessages.Add(msg)
            System.Web.HttpContext.Current.Application.UnLock()
        Else
            Dim obj As New SwWebServerRef.SwWebServer
            obj.Url = Url & "/SwWebService.asmx"
            strResult = obj.PostMessage(msg)
            obj.Dispose()
            Return strResult
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Gives back the first queued message whose To and Subject match, ignoring case, and removes
    ''' it, so each message is delivered once.
    ''' </summary>
    Public Function GetMessage(ByVal strTo As String, ByVal strSubject As String) As SwWebServerRef.SwServerApplicationMessage
        If ImTheServer Then
            Dim cMessages As Collection

            cMessages = CType(System.Web.HttpContext.Current.Application("SwWebServiceApplicationMessageQueue"), Collection)
            If cMessages Is Nothing Then
                Return Nothing
            End If
            ' Collection indexes start at 1; messages are appended by PostMessage, so the scan
            ' finds the oldest match first.
            For lngMsg As Integer = 1 To cMessages.Count
                Dim msg As SwWebServerRef.SwServerApplicationMessage

                msg = cMessages(lngMsg)
                If msg.To.ToLower = strTo.ToLower AndAlso msg.Subject.ToLower = strSubject.ToLower Then
                    cMessages.Remove(lngMsg)
                    Return msg
                End If
            Next
            Return Nothing
        Else
            Dim msg As SwWebServerRef.SwServerApplicationMessage
            Dim obj As New SwWebServerRef.SwWebServer
            obj.Url = Url & "/SwWebService.asmx"
            ' Any failure of the remote call returns Nothing, the same as when no message matches.
            Try
                msg = obj.GetMessage(strTo, strSubject)
            Catch ex As Exception
                msg = Nothing
            End Try
            obj.Dispose()
            Return msg
        End If

    End Function


    ''' <summary>
    ''' In server mode the setting is read locally with an empty default; otherwise the service is
    ''' asked for it.
    ''' </summary>
    Public Function GetServerAppSetting(ByVal strAppSetting As String) As String
        If ImTheServer Then
            Return SwFile.AppSetting(strAppSetting, "")
        Else
            Dim obj As New SwWebServerRef.SwWebServer
            obj.Url = Url & "/SwWebService.asmx"
            Dim strSetting As String = obj.GetServerAppSetting(strAppSetting)
            obj.Dispose()
            Return strSetting
        End If
    End Function

    ''' <summary>
    ''' Only the file name part of each entry is compared, ignoring case, so a bare name matches an
    ''' entry stored with a folder path; the first match wins.
    ''' </summary>
    Public Function GetDownloadFileInfo(ByVal strFileName As String) As SwWebServerRef.SwWebServiceFileInfo
        If DownloadFileList Is Nothing Then Return Nothing
        For Each fi As SwWebServerRef.SwWebServiceFileInfo In DownloadFileList
            If System.IO.Path.GetFileName(fi.FileName).ToLower = strFileName.ToLower Then
                Return fi
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Both local FTP folders come from SwFile.ApplicationPath, the temporary one being that folder
    ''' plus "\Temp".
    ''' </summary>
    Public Sub New()
        FtpLocalDirRoot = SwFile.ApplicationPath(2)
        FtpLocalDirTemp = SwFile.ApplicationPath(2) & "\Temp"
    End Sub
End Class
End Namespace
