' Shared helpers for a web application. They resolve configured folders and file names for order
' files, read settings that depend on the environment, write to the Windows event log, send
' template-based or plain e-mail, price order files and load the signed-in user into session.
' GetPath feeds both GetFileName and the e-mail simulator, so every folder lookup comes from the
' application settings it reads. IsAtHome switches both the setting names and the e-mail delivery:
' on that machine, messages are written to a text file and shown in Notepad instead of being sent.
' LogEvent and the e-mail methods call each other, and the boolDontEmailAdmins flag stops that
' from looping.
Imports System.Configuration

Imports Aldenor.Data


Imports System.Data
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Text.RegularExpressions

Imports Aldenor.Types
Imports Aldenor.Security
Imports Aldenor.Web
Imports Aldenor.IO
Imports Aldenor.Qt.PmToBeMoved
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks

Public Class PmUtilities
    ''' <summary>
    ''' Selects which folder or file kind GetPath and GetFileName resolve. None matches no Case in
    ''' either method, so nothing is added to the empty path or name.
    ''' </summary>
    Public Enum PathName As Integer
        None
        TempDirectory
        SourceFile
        BlockDatabase
        OutputVisioFile
        DroneFilesRoot
        OutputDs2File
        OutputZipFile
        OutputProjectDatabaseFile
        Agreements
    End Enum

    ''' <summary>
    ''' Selects the location a path is expressed from. NoPath makes most file kinds return an empty
    ''' string at once, and FtpToServer turns the result into a URL with forward slashes.
    ''' </summary>
    Public Enum GetPathRelativeTo As Integer
        NoPath
        LocalToWebServerFtp
        LocalToDrone
        FtpToServer
    End Enum

    ''' <summary>
    ''' Builds a new SwDbConnection for the SQL provider from the "GcmServices" connection string in
    ''' the configuration file; each call creates its own instance for the caller.
    ''' </summary>
    Public Shared Function GetDatabaseConnection() As SwDbConnection
        Dim dbConnection As SwDbConnection
        dbConnection = New SwDbConnection(SwDbNetProvider.Sql)
        dbConnection.ConnectionString = ConfigurationManager.ConnectionStrings("GcmServices").ConnectionString

        Return dbConnection
    End Function


    ''' <summary>
    ''' True only on one fixed computer name. Callers use it to pick "_Home" settings and to show
    ''' e-mail in Notepad instead of sending it.
    ''' </summary>
    Public Shared Function IsAtHome() As Boolean
        Return My.Computer.Name = "PHOENIX"
    End Function

    ''' <summary>
    ''' The Static local keeps the value across calls for the life of the process. Because the test
    ''' is for an empty string, an empty or missing setting is read again on every call.
    ''' </summary>
    Public Shared Function GetWorkLocale() As String
        Static s_strWorkLocale As String = String.Empty
        If s_strWorkLocale = String.Empty Then
            s_strWorkLocale = SwFile.AppSetting("WorkLocale")
        End If
        Return s_strWorkLocale
    End Function

    ''' <summary>
    ''' Builds the setting key from the environment. For "TempDirectory" it reads
    ''' "TempDirectory_Home" on the home machine; elsewhere it reads "TempDirectory_Work_L" when
    ''' WorkLocale is "L".
    ''' </summary>
    Public Shared Function GetLocalAppSetting(ByVal strAppSetting As String) As String
        If IsAtHome() Then
            Return SwFile.AppSetting(strAppSetting & "_Home")
        Else
            Return SwFile.AppSetting(strAppSetting & "_Work_" & GetWorkLocale)
        End If
    End Function

    ''' <summary>
    ''' Resolves a folder from application settings for a file kind and viewpoint. A combination
    ''' with no Case, such as BlockDatabase with FtpToServer, leaves the path empty before slash
    ''' normalization.
    ''' </summary>
    Public Shared Function GetPath(ByVal intPathName As PathName, _
                                   ByVal intRelativeTo As GetPathRelativeTo, _
                                   Optional ByVal boolIncludeTrailingBackslash As Boolean = True) As String
        Dim strPath As String = String.Empty
        Dim boolForUrl As Boolean = False

        Select Case intPathName
            Case PathName.TempDirectory
                ' Only the drone viewpoint uses the application's own Temp subfolder; every other
                ' viewpoint reads the TempDirectory setting.
                If intRelativeTo = GetPathRelativeTo.LocalToDrone Then
                    strPath = SwFile.ApplicationPathWithTrailingSlash & "Temp"
                Else
                    strPath = SwFile.AppSetting("TempDirectory")
                End If

            Case PathName.DroneFilesRoot
                strPath = SwFile.AppSetting("DroneFilesRoot")

            Case PathName.SourceFile
                Select Case intRelativeTo
                    Case GetPathRelativeTo.NoPath
                        Return String.Empty

                    Case GetPathRelativeTo.LocalToWebServerFtp
                        strPath = SwFile.AppSetting("ClientFilePath_WebServer_Local") & "\Source Files\"

                    Case GetPathRelativeTo.LocalToDrone
                        strPath = SwFile.AppSetting("DroneFilesRoot") & "\Downloaded Source Files\"

                    ' FTP locations are flagged as URLs, so the replacement after the Select also
                    ' converts any backslashes that come from the setting.
                    Case GetPathRelativeTo.FtpToServer
                        strPath = SwFile.AppSetting("FtpServerUrl") & "/Source Files"
                        boolForUrl = True
                End Select

            Case PathName.BlockDatabase
                Select Case intRelativeTo
                    Case GetPathRelativeTo.NoPath
                        Return String.Empty

                    Case GetPathRelativeTo.LocalToWebServerFtp
                        strPath = SwFile.AppSetting("ClientFilePath_WebServer_Local") & "\Block Database Files\"

                    Case GetPathRelativeTo.LocalToDrone
                        strPath = SwFile.AppSetting("DroneFilesRoot") & "\Block Database Files\"
                End Select

            Case PathName.OutputVisioFile
                Select Case intRelativeTo
                    Case GetPathRelativeTo.NoPath
                        Return String.Empty

                    Case GetPathRelativeTo.LocalToWebServerFtp
                        strPath = SwFile.AppSetting("ClientFilePath_WebServer_Local") & "\Output Visio Files\"

                    Case GetPathRelativeTo.LocalToDrone
                        strPath = SwFile.AppSetting("DroneFilesRoot") & "\Output Visio Files\"
                End Select

            Case PathName.OutputDs2File
                Select Case intRelativeTo
                    Case GetPathRelativeTo.NoPath
                        Return String.Empty

                    Case GetPathRelativeTo.LocalToWebServerFtp
                        strPath = SwFile.AppSetting("ClientFilePath_WebServer_Local") & "\Output Ds2 Files\"

                    Case GetPathRelativeTo.LocalToDrone
                        strPath = SwFile.AppSetting("DroneFilesRoot") & "\Output Ds2 Files\"
                End Select

            Case PathName.OutputProjectDatabaseFile
                Select Case intRelativeTo
                    Case GetPathRelativeTo.NoPath
                        Return String.Empty

                    Case GetPathRelativeTo.LocalToWebServerFtp
                        strPath = SwFile.AppSetting("ClientFilePath_WebServer_Local") & "\Output Project Database Files\"

                    Case GetPathRelativeTo.LocalToDrone
                        strPath = SwFile.AppSetting("DroneFilesRoot") & "\Output Project Database Files\"
                End Select

            Case PathName.OutputZipFile
                Select Case intRelativeTo
                    Case GetPathRelativeTo.NoPath
                        Return String.Empty

                    Case GetPathRelativeTo.LocalToWebServerFtp
                        ' The web server and the drone use different folder names for zip output,
                        ' so the same file name lands in "Completed Order Files" on one side and
                        ' "Output Zip Files" on the other.
                        strPath = SwFile.AppSetting("ClientFilePath_WebServer_Local") & "\Completed Order Files\"

                    Case GetPathRelativeTo.LocalToDrone
                        strPath = SwFile.AppSetting("DroneFilesRoot") & "\Output Zip Files\"

                    Case GetPathRelativeTo.FtpToServer
                        strPath = SwFile.AppSetting("FtpServerUrl") & "/Completed Order Files/"
                        boolForUrl = True
                End Select

            Case PathName.Agreements
                Select Case intRelativeTo
                    Case GetPathRelativeTo.NoPath
                        Return String.Empty

                    Case GetPathRelativeTo.LocalToWebServerFtp
                        ' Agreements have no web-server or FTP folder, so these cases leave the
                        ' path empty.
                        strPath = String.Empty

                    Case GetPathRelativeTo.LocalToDrone
                        strPath = SwFile.AppSetting("DroneFilesRoot") & "\Agreements\"

                    Case GetPathRelativeTo.FtpToServer
                        strPath = String.Empty
                        boolForUrl = True
                End Select
        End Select

        ' Normalization runs after every Case, so the hard-coded trailing backslashes above are
        ' adjusted to match the flag.
        If boolIncludeTrailingBackslash Then
            strPath = SwFile.FileSpecWithTrailingSlash(strPath)
        Else
            strPath = SwFile.FileSpecWithoutTrailingSlash(strPath)
        End If

        ' Runs after slash normalization, so a trailing backslash added there also becomes a
        ' forward slash.
        If boolForUrl Then
            strPath = strPath.Replace("\", "/")
        End If

        Return strPath
    End Function

    ''' <summary>
    ''' Joins GetPath's folder with a name built from the order file number. For example, 42 with
    ''' OutputZipFile and LocalToDrone gives the DroneFilesRoot setting, "\Output Zip Files\" and
    ''' "Order 42.zip". Agreements and None get only the folder, with no file name.
    ''' </summary>
    Public Shared Function GetFileName(ByVal intCustomerOrderFileNumber As Integer, _
                                       ByVal intPathName As PathName, _
                                       ByVal intRelativeTo As GetPathRelativeTo) As String
        Dim strFolderName As String = String.Empty
        Dim strFileName As String = String.Empty

        strFolderName = GetPath(intPathName, intRelativeTo)

        Select Case intPathName
            Case PathName.SourceFile
                strFileName = "SourceFile" & intCustomerOrderFileNumber.ToString & ".file"

            Case PathName.BlockDatabase
                strFileName = "BlockDatabase" & intCustomerOrderFileNumber.ToString & ".mdb"

            Case PathName.OutputVisioFile
                strFileName = "OutputVisio" & intCustomerOrderFileNumber.ToString & ".vsd"

            Case PathName.OutputDs2File
                strFileName = "OutputDs2" & intCustomerOrderFileNumber.ToString & ".ds2"

            Case PathName.OutputProjectDatabaseFile
                strFileName = "OutputProjectDatabase" & intCustomerOrderFileNumber.ToString & ".mdb"

            Case PathName.OutputZipFile
                strFileName = "Order " & intCustomerOrderFileNumber.ToString & ".zip"
        End Select

        Return strFolderName & strFileName
    End Function

    ''' <summary>
    ''' Writes one entry to the "Project Mercury" event log and returns the event ID it used, so
    ''' callers can quote it.
    ''' </summary>
    Public Shared Function LogEvent(ByVal strMessage As String, _
                                    ByVal entryType As EventLogEntryType, _
                                    Optional ByVal boolDontEmailAdmins As Boolean = False) As Integer

        ' Registers the source under its own log of the same name only when that log is not yet
        ' found.
        If Not EventLog.Exists("Project Mercury") Then
            EventLog.CreateEventSource("Project Mercury", "Project Mercury")
        End If

        ' Only errors are prefixed with the membership user name, as in "[name] message". When no
        ' user is signed in, the text is left unchanged.
        If entryType = EventLogEntryType.Error Then
            Dim user As System.Web.Security.MembershipUser = SwMembership.GetUser()

            If Not (user Is Nothing) Then
                strMessage = "[" & user.UserName & "] " & strMessage
            End If
        End If


        Dim log As New EventLog

        log.Source = "Project Mercury"

        Dim numSeconds As Long
        ' The ID counts seconds since a fixed reference date and wraps at 65536. For example,
        ' 70000 seconds gives 70000 Mod 65536 = 4464, so IDs repeat about every 18 hours.
        numSeconds = (Now - CDate("1/1/2006")).TotalSeconds Mod (UInt16.MaxValue + 1)
        ' Clamp the value between 0 and UInt16.MaxValue since it must be a UInt16
        Dim nID As Integer
        nID = numSeconds Mod (UInt16.MaxValue + 1)

        log.WriteEntry(strMessage, entryType, nID)
        log.Close()

        ' Errors also e-mail the administrators unless the caller opts out. SendEmailToAdmins opts
        ' out when it logs its own failure, so a failing mail server cannot cause endless logging
        ' and mailing.
        If entryType = EventLogEntryType.Error AndAlso Not boolDontEmailAdmins Then
            SendEmailToAdmins("PM Error Posted to " & My.Computer.Name, strMessage, Nothing)
        End If

        Return nID
    End Function

    ''' <summary>
    ''' Passes the message, prefixed with the page's runtime type name, through session state to
    ''' ClientPageError.aspx. Response.Redirect ends the current response, so the caller's code
    ''' after this call does not run.
    ''' </summary>
    Public Shared Sub GoToClientErrorPage(ByVal page As System.Web.UI.Page, ByVal strError As String)
        PmSessionInfo.GetCurrent(page).ErrorPageInfo.ErrorMessage = page.GetType.Name & ": " & strError
        page.Response.Redirect("ClientPageError.aspx")
    End Sub

    ''' <summary>
    ''' Replaces every "&lt;%FieldName%&gt;" tag, allowing any whitespace inside the brackets and
    ''' any letter case, such as "&lt;% name %&gt;"; the field name is used as pattern text. Each
    ''' "$" is doubled because Regex.Replace reads "$" as a substitution token, so a value of "$5"
    ''' stays "$5" instead of being read as group 5.
    ''' </summary>
    Public Shared Sub FillInMergeField(ByRef strBody As String, _
                                ByVal strFieldName As String, _
                                ByVal strFieldValue As String)
        strBody = Regex.Replace(strBody, "<%\s*" & strFieldName & "\s*%>", strFieldValue.Replace("$", "$$"), RegexOptions.IgnoreCase)
    End Sub

    ''' <summary>
    ''' Sends a message whose body comes from a template file. Returns an empty string on success,
    ''' or the error text, which is also logged.
    ''' </summary>
    Public Shared Function SendEmail(ByVal strEmailTo As String, _
                                     ByVal strEmailSubject As String, _
                                     ByVal strResourcesFullPath As String, _
                                     ByVal strBodyResourceName As String, _
                                     ByVal strAttachments As List(Of String), _
                                     ByVal dr As DataRow, _
                                     ByVal listParams As SwParameterCollection) As String

        Dim strError As String = String.Empty

        Dim strEmailBody As String

        strEmailBody = SwFile.FileReadAll(SwFile.FileSpecWithTrailingSlash(strResourcesFullPath) & strBodyResourceName, _
                                          strError)

        ' A read failure skips merging and sending and falls through to LogError with the read
        ' error text.
        If strError <> String.Empty Then
            ' We will handle this error later
        Else
            ' Row columns are merged before the parameters. Once a column has replaced a tag, a
            ' parameter with the same name finds nothing left to replace, so column values take
            ' precedence.
            If Not dr Is Nothing Then
                For Each dc As DataColumn In dr.Table.Columns
                    FillInMergeField(strEmailBody, dc.ColumnName, _
                                     SwDataRow.GetStringValue(dr, dc.ColumnName, "", ""))
                Next dc
            End If

            If Not listParams Is Nothing Then
                For Each param As SwParameter In listParams
                    FillInMergeField(strEmailBody, param.ParameterName, param.ParameterValue)
                Next param
            End If

            Dim msg As New MailMessage
            msg.From = New MailAddress("services@company.example")

            ' Recipients are separated by semicolons, and each entry is trimmed; empty entries are
            ' skipped. An invalid address throws here, outside any Try, so it reaches the caller
            ' instead of being logged.
            For Each strTo As String In strEmailTo.Split(";"c)
                If strTo.Trim <> String.Empty Then msg.To.Add(strTo.Trim)
            Next strTo

            msg.Subject = strEmailSubject
            msg.CC.Add("services@company.example")
            msg.Body = strEmailBody

            ' An attachment that cannot be opened disposes the message and jumps past sending, so
            ' no partial message goes out. The GoTo also skips the later Dispose, which has
            ' already run.
            If Not strAttachments Is Nothing Then
                For Each strAttachment As String In strAttachments
                    Try
                        msg.Attachments.Add(New Attachment(strAttachment))
                    Catch ex As Exception
                        strError = "Unable to add E-Mail Attachment '" & strAttachment & "': " & ex.Message
                        msg.Dispose()
                        GoTo LogError
                    End Try
                Next strAttachment
            End If

            ' At home the message is shown in Notepad and never sent, so the call reports success.
            If IsAtHome() Then
                ShowEmailInNotepad(msg)
            Else
                ' SmtpClient with no arguments takes its host and credentials from the
                ' application's mail configuration. A send failure is captured as text instead of
                ' being thrown.
                Using smtp As New SmtpClient()
                    Try
                        smtp.Send(msg)
                    Catch ex As Exception
                        strError = "Unable to send E-Mail: " & ex.Message
                        Exit Try
                    End Try
                End Using
            End If
            msg.Dispose()
        End If

LogError:
        ' Any error from reading, attaching or sending is logged as an event error, which also
        ' e-mails the administrators.
        If strError <> String.Empty Then
            LogEvent("Unable to send e-mail to " & strEmailTo & ": " & strError, EventLogEntryType.Error)
        End If

        Return strError
    End Function

    ''' <summary>
    ''' Follows the same flow as the template overload, but uses the body as given with no merge. An
    ''' invalid recipient address throws to the caller here too.
    ''' </summary>
    Public Shared Function SendEmail(ByVal strEmailTo As String, _
                                     ByVal strEmailSubject As String, _
                                     ByVal strEmailBody As String, _
                                     ByVal strAttachments As List(Of String)) As String

        Dim strError As String = String.Empty

        Dim msg As New MailMessage
        msg.From = New MailAddress("services@company.example")

        For Each strTo As String In strEmailTo.Split(";"c)
            If strTo.Trim <> String.Empty Then msg.To.Add(strTo.Trim)
        Next strTo

        msg.Subject = strEmailSubject
        msg.CC.Add("services@company.example")
        msg.Body = strEmailBody

        If Not strAttachments Is Nothing Then
            For Each strAttachment As String In strAttachments
                Try
                    msg.Attachments.Add(New Attachment(strAttachment))
                Catch ex As Exception
                    strError = "Unable to add E-Mail Attachment '" & strAttachment & "': " & ex.Message
                    msg.Dispose()
                    GoTo LogError
                End Try
            Next strAttachment
        End If

        If IsAtHome() Then
            ShowEmailInNotepad(msg)
        Else
            Using smtp As New SmtpClient()
                Try
                    smtp.Send(msg)
                Catch ex As Exception
                    strError = "Unable to send E-Mail: " & ex.Message
                    Exit Try
                End Try
            End Using
        End If
        msg.Dispose()


LogError:
        If strError <> String.Empty Then
            LogEvent("Unable to send e-mail to " & strEmailTo & ": " & strError, EventLogEntryType.Error)
        End If

        Return strError
    End Function

    ''' <summary>
    ''' Sends to the fixed administrator mailbox, using the same attach and simulate-or-send flow as
    ''' SendEmail.
    ''' </summary>
    Public Shared Function SendEmailToAdmins(ByVal strEmailSubject As String, _
                                             ByVal strBody As String, _
                                             ByVal strAttachments As List(Of String)) As String
        Dim strError As String = String.Empty

        Dim msg As New MailMessage("services@company.example", "services@company.example", strEmailSubject, strBody)
        msg.CC.Add("services@company.example")

        If Not strAttachments Is Nothing Then
            For Each strAttachment As String In strAttachments
                Try
                    msg.Attachments.Add(New Attachment(strAttachment))
                Catch ex As Exception
                    strError = "Unable to add E-Mail Attachment '" & strAttachment & "': " & ex.Message
                    msg.Dispose()
                    GoTo LogError
                End Try
            Next strAttachment
        End If


        If IsAtHome() Then
            ShowEmailInNotepad(msg)
        Else
            Using smtp As New SmtpClient()
                Try
                    smtp.Send(msg)
                Catch ex As Exception
                    strError = "Unable to send E-Mail: " & ex.Message
                    Exit Try
                End Try
            End Using
        End If
        msg.Dispose()


LogError:
        If strError <> String.Empty Then
            ' Passes True so that a failure to mail the administrators is only logged. Otherwise
            ' LogEvent would call this method again.
            LogEvent("Unable to send e-mail to Admins:" & strError, EventLogEntryType.Error, True)
        End If

        Return strError
    End Function

    ''' <summary>
    ''' Renders the recipients, sender, copy list, attachment names and body as plain text; the
    ''' subject is not included. The text goes to a new temp file name with the "EmailSimulate-"
    ''' prefix in the application's Temp folder, with ".txt" added, and is handed to
    ''' SwString.StrShowInNotepad.
    ''' </summary>
    Public Shared Sub ShowEmailInNotepad(ByVal msg As MailMessage)
        Dim sbEmail As New System.Text.StringBuilder

        sbEmail.Append("TO:   " & msg.To.ToString & ControlChars.CrLf)
        sbEmail.Append("FROM: " & msg.From.ToString & ControlChars.CrLf)
        sbEmail.Append("CC:   " & msg.CC.ToString & ControlChars.CrLf & ControlChars.CrLf)

        For Each attachment As Attachment In msg.Attachments
            sbEmail.Append("ATTACHMENT: " & attachment.Name & ControlChars.CrLf)
        Next attachment

        sbEmail.Append(ControlChars.CrLf & msg.Body)

        Dim strEmailFile As String
        strEmailFile = SwFile.TempFileGetName(GetPath(PathName.TempDirectory, _
                                                      GetPathRelativeTo.LocalToDrone), _
                                              "EmailSimulate-")

        SwString.StrShowInNotepad(sbEmail.ToString, strEmailFile & ".txt")
    End Sub

    ''' <summary>
    ''' Prices a file by its block format. Blk costs 2.5 and Blk2 costs 1.5 whatever the size; Ptf
    ''' and Db3 cost 0.07 per block, so 100 blocks give 7.0; any other format costs 0.
    ''' </summary>
    Public Shared Function GetOrderFileCost(ByVal intFileType As PmConstants.CustomerOrderFileType, _
                                            ByVal intBlockCount As Integer) As Double
        Select Case PmConstants.CustomerOrderFileTypeToPmBlockFormat(intFileType)
            Case VeltaLiaAsdBlockFormat.AsdBlkFormat_Blk
                Return 2.5

            Case VeltaLiaAsdBlockFormat.AsdBlkFormat_Blk2
                Return 1.5

            Case VeltaLiaAsdBlockFormat.AsdBlkFormat_Ptf
                Return intBlockCount * 0.07

            Case VeltaLiaAsdBlockFormat.AsdBlkFormat_Db3
                Return intBlockCount * 0.07

            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Loads the PmUser for the signed-in membership account into session once per login, then
    ''' redirects to the home page.
    ''' </summary>
    Public Shared Function UpdateLoginUser(ByVal page As System.Web.UI.Page) As String
        Dim strError As String = String.Empty
        Dim strCommand As String

        If SwMembership.GetUser IsNot Nothing Then
            ' Get our User information and put it into session state information
            ' This only happens when the user is first logging in
            If PmUser.GetLoggedInUser(page) Is Nothing Then

                Dim dbConn As SwDbConnection = PmUtilities.GetDatabaseConnection

                ' Looks the user up by the membership provider key, which is passed through
                ' SwString.StrSql before being joined into the SQL text.
                strCommand = "SELECT * FROM qryCustomerUsersWithAccounts " & _
                    "WHERE aspnet_UserID = " & SwString.StrSql(SwMembership.GetUser.ProviderUserKey.ToString)

                Dim dr As DataRow
                dr = dbConn.ExecuteDataRow(strCommand, "User", strError)

                ' A missing row is logged as an error, which also e-mails the administrators. The
                ' session user stays unset, so the next call tries again.
                If dr Is Nothing Then
                    ' We must have a user record
                    PmUtilities.LogEvent(SwString.StrSqlErrorMsg("Login: Unable to get our information from Membership key", strError, strCommand), EventLogEntryType.Error)
                Else
                    Dim user As PmUser = New PmUser(dr)
                    PmUtilities.LogEvent("Logged in User " & user.FullName & " from " & user.CompanyName, EventLogEntryType.Information)
                    PmUser.SetLoggedInUser(page, user)

                    ' Redirect ends the response, so the Return below is reached only when no
                    ' redirect happens.
                    page.Response.Redirect("~\HomePageMain.aspx")
                End If

            End If
        Else
            ' No membership user means the user is signed out, so any session user is cleared.
            PmUser.SetLoggedInUser(page, Nothing)
        End If

        Return strError
    End Function

End Class
