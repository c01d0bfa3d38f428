' Exposes station queries and backups over HTTP, email sending, the utility forms and byte
' patching of files to COM clients. Station calls build an SwWebRequestParameters for the
' station's /prism address and pass it to SwWebRequest. Backups also pass BackupStationCallback,
' so download progress raises the Progress event and the shared Abort flag goes back to the
' request helper. Abort, ProgressBytes and ProgressFrequency are state shared between that
' callback and COM callers. Email goes straight to an SMTP server or through a mail-forwarding web
' service, depending on whether EmailInfo.WebServiceUrl is empty. Most public methods report
' failure by returning a message string instead of throwing.
Option Strict On
Option Explicit On 

Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Net
Imports Aldenor.Types
Imports System.Convert
Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Carries every input SendEmail needs; an empty WebServiceUrl selects direct SMTP delivery,
''' otherwise the account number and machine code are sent at the web-service login.
''' </summary>
Public Class EmailInfo
   Public [To], From As String
   Public Cc, Subject, Body, MailFormat As String
   Public AttachmentFileName As String
   Public SmtpServer As String = "smtp.mailrelay.example"
   Public WebServiceUrl As String
   Public ClaptonAccountNumber As Integer
   Public ClaptonMachineCode As String
End Class


<ClassInterface(ClassInterfaceType.None), ComSourceInterfaces("Aldenor.Applications.WorkPlacePro.IWpuInterfaceEvents")> _
Public Class WpuInterface
Implements IWpuInterface
Implements IWpuInterfaceNotify

   Private mvarAbort As Boolean
   Private mvarProgressBytes As Integer
   ''' <summary>
   ''' Minimum number of seconds between Progress events raised from BackupStationCallback.
   ''' </summary>
   Private mvarProgressFrequency As Double = 0.25
   ''' <summary>
   ''' Time of the last raised Progress event; it starts at DateTime.MinValue, so the first callback
   ''' always raises one.
   ''' </summary>
   Private mvarLastProgress As DateTime
   Private mvarApplicationTitle As String

   Public Event Progress As WpuInterface_ProgressEventDelegate Implements IWpuInterface.Progress, IWpuInterfaceNotify.Progress

#Region " COM Properties "

   Public Property ApplicationTitle() As String Implements IWpuInterface.ApplicationTitle
   Get
      Return mvarApplicationTitle
   End Get
   Set(ByVal Value As String)
      mvarApplicationTitle = Value
   End Set
   End Property

   Public Property Abort() As Boolean Implements IWpuInterface.Abort
   Get
      Return mvarAbort
   End Get
   Set(ByVal Value As [Boolean])
      mvarAbort = Value
   End Set
   End Property

   Public Property ProgressBytes() As Integer Implements IWpuInterface.ProgressBytes
   Get
      Return mvarProgressBytes
   End Get
   Set(ByVal Value As Integer)
      mvarProgressBytes = Value
   End Set
   End Property
   Public Function ProgressBytesString() As String Implements IWpuInterface.ProgressBytesString
      ' The Integer count is widened to Long for the SwString byte-count formatter.
      Return SwString.StrFormatByteCount(CLng(mvarProgressBytes))
   End Function

   Public Property ProgressFrequency() As Double Implements IWpuInterface.ProgressFrequency
   Get
      Return mvarProgressFrequency
   End Get
   Set(ByVal Value As [Double])
      mvarProgressFrequency = Value
   End Set
   End Property

#End Region

#Region " Station Controls "

   ''' <summary>
   ''' Fetches the station's /prism page as text and parses it; strError is passed ByRef to the
   ''' request helper, and an empty response leaves StationIsUp False and the other fields Nothing.
   ''' </summary>
   Public Function GetStationInfo(ByVal strUrl As String, ByVal strUserID As String, ByVal strPassword As String, ByVal intTimeout As Integer, ByRef strError As String) As StationInfo Implements IWpuInterface.GetStationInfo
   Dim objStationInfo As New StationInfo
   Dim objRegex As Text.RegularExpressions.Regex, strText As String, strRequestInfo As SwWebRequestParameters
   Dim strHostId As String

      strRequestInfo = New SwWebRequestParameters("http://" & strUrl & "/prism", strUserID, strPassword, intTimeout, "", Nothing)
      strText = SwWebRequest.MakeWebRequestToString(strRequestInfo, strError)
      If strText = "" Then
      Else
         objStationInfo.StationIsUp = True
         objStationInfo.PrismInfo = strText

         ' HostId is the J3B or SB number on a Sun Station
         objRegex = New Text.RegularExpressions.Regex("hostId:(.)*\n")
         ' Because . does not match a newline, the match runs from hostId: to the end of that
         ' line, newline included; a final line without a trailing newline does not match, and
         ' StationType stays Nothing.
         strHostId = objRegex.Match(strText).ToString
         If strHostId <> "" Then
            ' Mid from 8 drops the seven-character hostId: label; e.g. "hostId: j5a\n" is trimmed
            ' and upper-cased to "J5A", which then maps to UNC.
            strHostId = Mid(strHostId, 8).Trim.ToUpper
            ' All four listed prefixes give UNC; any other non-empty host id gives ES.
            If strHostId.StartsWith("J5") Then  ' New NextDNV station type
               objStationInfo.StationType = "UNC"
            ElseIf strHostId.StartsWith("J4") Then  ' New Sun Station type (?)
               objStationInfo.StationType = "UNC"
            ElseIf strHostId.StartsWith("NP") Then  ' Nokia (ESMR) Station type
               objStationInfo.StationType = "UNC"
            ElseIf strHostId.StartsWith("NX") Then  ' Nokia Motorola (CDMA) Station type (??)
               objStationInfo.StationType = "UNC"
            Else
               objStationInfo.StationType = "ES"
            End If
         End If

         ' StationName is from Sun configuration
         objRegex = New Text.RegularExpressions.Regex("stationName=(.)*\n")
         ' stationName= is twelve characters, so Mid from 13 keeps only the value, and Trim
         ' removes the newline.
         strHostId = objRegex.Match(strText).ToString
         If strHostId <> "" Then
            objStationInfo.StationName = Mid(strHostId, 13).Trim
         End If
      End If

      Return objStationInfo
   End Function

   ''' <summary>
   ''' Called by the request helper with the running byte count. It raises Progress at most once per
   ''' ProgressFrequency seconds; e.g. with 0.25 and calls every 0.1 s, about every third call
   ''' raises it. It always returns the current Abort flag.
   ''' </summary>
   Private Function BackupStationCallback(ByVal intBytesRead As Integer) As Boolean
      If mvarLastProgress < Now.AddSeconds(-ProgressFrequency) Then
         ProgressBytes = intBytesRead
         RaiseEvent Progress()
         mvarLastProgress = Now
      End If
      Return Abort
   End Function

   Public Function BackupStation(ByVal strUrl As String, ByVal strUserID As String, ByVal strPassword As String, ByVal intTimeout As Integer, ByVal strBackupFormat As String, ByVal strSaveToFileName As String) As String Implements IWpuInterface.BackupStation
   Dim strError As String, strRequestInfo As SwWebRequestParameters

      ' Clears any earlier abort, so the callback does not report one left over from a previous
      ' call.
      Me.Abort = False
      ' The format is matched case-insensitively and sent lower-case in the query; XML is saved
      ' through the text-file helper and SNS through the binary-file helper, while any other value
      ' makes no request.
      Select Case strBackupFormat.ToUpper
         Case "XML"
            strRequestInfo = New SwWebRequestParameters("http://" & strUrl & "/prism/backup?format=" & strBackupFormat.ToLower, strUserID, strPassword, intTimeout, strSaveToFileName, AddressOf Me.BackupStationCallback)
            If Not SwWebRequest.MakeWebRequestToTextFile(strRequestInfo, strError) Then
            End If
         Case "SNS"
            strRequestInfo = New SwWebRequestParameters("http://" & strUrl & "/prism/backup?format=" & strBackupFormat.ToLower, strUserID, strPassword, intTimeout, strSaveToFileName, AddressOf Me.BackupStationCallback)
            If Not SwWebRequest.MakeWebRequestToBinaryFile(strRequestInfo, strError) Then
            End If
      End Select
      Return strError
   End Function

#End Region

#Region " Email "

   ''' <summary>
   ''' Any value starting with h or H selects Html; everything else, an empty string included,
   ''' selects Text.
   ''' </summary>
   Private Function ParseMailFormatType(ByVal strMailFormat As String) As System.Web.Mail.MailFormat
      If Left(strMailFormat, 1).ToLower = "h" Then
         Return System.Web.Mail.MailFormat.Html
      Else
         Return System.Web.Mail.MailFormat.Text
      End If
   End Function

   ''' <summary>
   ''' Sends one message and returns an error description; the SMTP path assigns no return value on
   ''' success, while the web-service path returns whatever its last step left in SendEmail.
   ''' </summary>
   Public Function SendEmail(ByVal eInfo As EmailInfo) As String Implements IWpuInterface.SendEmail
   Dim objMailMessage As System.Web.Mail.MailMessage, objEx As Exception
   Dim objIni As SwIniFile, strFileName As String, intAuth As Integer, strUserName As String, strPassword As String
   Dim objEx2 As System.Web.HttpException
   Dim objWs As MailForwardRef.SwMailForwardService, strWsUrl As String, strMfr As MailForwardRef.SwMailForwardLoginResults
   Dim ex As Exception, intAttachmentSize As Long, objSwFtp As SwFtp
   Dim objMfa As MailForwardRef.SwMailForwardMailMessage
   If eInfo.WebServiceUrl = "" Then
      ' Use Smtp server to send email

      ' Create a message
      objMailMessage = New System.Web.Mail.MailMessage
      objMailMessage.To = eInfo.To
      objMailMessage.From = eInfo.From
      objMailMessage.Subject = eInfo.Subject
      objMailMessage.Cc = eInfo.Cc
      objMailMessage.Bcc = ""
      objMailMessage.Body = eInfo.Body
      objMailMessage.BodyFormat = ParseMailFormatType(eInfo.MailFormat)
      ' A failure to attach the file returns before anything is sent.
      If eInfo.AttachmentFileName <> "" Then
         ' Add attachment if it exists
         Try
            objMailMessage.Attachments.Add(New System.Web.Mail.MailAttachment(eInfo.AttachmentFileName))
         Catch objEx
            Return "Unable to add attachment: " & objEx.Message
         End Try
      End If

      ' Send the message
      Try
         ' SmtpServer is a shared setting of SmtpMail, so it is set just before each send.
         System.Web.Mail.SmtpMail.SmtpServer = eInfo.SmtpServer

         ' Check for authentication information
         strFileName = "C:\Program Files\WorkPlace Pro Utilities\Smtp.ini"
         ' Authentication settings come from a fixed ini path; Mode 0, or a missing key, adds no
         ' credentials.
         objIni = New SwIniFile(strFileName)
         ' Mode value:  0=none;  1=basic;  2=NTLM
         intAuth = objIni.ReadInteger("Authentication", "Mode", 0)
         If intAuth > 0 Then
            ' Mode 1 or 2 is stored as the CDO smtpauthenticate value, with the user name and
            ' password read from the same section.
            objMailMessage.Fields("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = intAuth
            strUserName = objIni.ReadEntry("Authentication", "UserName", "", False)
            objMailMessage.Fields("http://schemas.microsoft.com/cdo/configuration/sendusername") = strUserName
            strPassword = objIni.ReadEntry("Authentication", "Password", "", False)
            objMailMessage.Fields("http://schemas.microsoft.com/cdo/configuration/sendpassword") = strPassword
         End If

         System.Web.Mail.SmtpMail.Send(objMailMessage)
      Catch objEx2
         Return "Unable to send e-mail: " & objEx2.Message
      End Try

   Else
      ' Use web service to send email

      objWs = New MailForwardRef.SwMailForwardService
      Try
         strWsUrl = ""
         If Not eInfo.WebServiceUrl.ToLower.StartsWith("http://") Then strWsUrl = "http://"
         objWs.Url = strWsUrl & eInfo.WebServiceUrl & "/MailForward.asmx"

         ' Login to web service and obtain results
         strMfr = objWs.Login("WPU", "<mailforward-password>", eInfo.ClaptonAccountNumber, eInfo.ClaptonMachineCode)
      Catch ex
         ' A failure to reach or log in to the service jumps straight to disposal, returning the
         ' exception text.
         SendEmail = ex.Message
         GoTo DisposeService
      End Try

      ' Check to see if the login succeeded
      If Not strMfr.LoginSucceeded Then
         SendEmail = "Login Failed: " & strMfr.LoginErrorMessage
      Else

         ' Add attachment if it exists
         If eInfo.AttachmentFileName <> "" Then
            ' The file size is checked against the limit the login result reports, before any
            ' upload starts.
            intAttachmentSize = SwFile.FileSize(eInfo.AttachmentFileName)
            If intAttachmentSize > strMfr.MaxAttachmentSize Then
               SendEmail = "Attachment exceeds maximum size of " & SwString.StrFormatByteCount(strMfr.MaxAttachmentSize)
               GoTo DisposeService
            End If
            ' Upload the file to the Ftp service
            objSwFtp = New SwFtp(strMfr.FtpUrl, strMfr.FtpUserId, strMfr.FtpPassword)
            Try
               ' The attachment is sent by FTP under the upload name the login result assigns; an
               ' empty result means success, and anything else is prefixed below and ends the
               ' send.
               SendEmail = objSwFtp.UploadFile(strMfr.UploadFileName, eInfo.AttachmentFileName, CType(Nothing, SwFile.BinaryFileSaveCallback), 250000)
            Catch ex
               SendEmail = ex.Message()
            End Try
            If SendEmail <> "" Then
               SendEmail = "Unable to send attachment: " & SendEmail
               GoTo DisposeService
            End If
         End If

         ' Create a message
         objMfa = New MailForwardRef.SwMailForwardMailMessage
         objMfa.To = eInfo.To
         ' A blank sender is replaced by the service's default sender.
         objMfa.From = SwString.IIf(eInfo.From = "", "MailForward@mailforward.example", eInfo.From)
         objMfa.Body = eInfo.Body
         ' Maps the System.Web.Mail format onto the service's own MailFormat enum.
         Select Case ParseMailFormatType(eInfo.MailFormat)
         Case System.Web.Mail.MailFormat.Text
            objMfa.BodyFormat = MailForwardRef.MailFormat.Text
         Case System.Web.Mail.MailFormat.Html
            objMfa.BodyFormat = MailForwardRef.MailFormat.Html
         End Select
         objMfa.Subject = eInfo.Subject
         objMfa.AttachmentFileName = eInfo.AttachmentFileName

         ' Send the message
         Try
            ' The service returns an error string, and empty means the message was accepted.
            SendEmail = objWs.SendMailForward(strMfr, objMfa)
            If SendEmail <> "" Then
               GoTo DisposeService
            End If
         Catch ex
            SendEmail = ex.Message
         End Try
      End If

' Every web-service path, whether it succeeds or fails, ends here, so the service proxy is
' disposed.
DisposeService:
      objWs.Dispose()
   End If
End Function

#End Region

#Region " Launch Utilities "

   ''' <summary>
   ''' Splits the address list into lines and passes it, with the mail settings, to the data
   ''' collection form. In auto-run mode Initialize does the work and the form is then disposed;
   ''' otherwise the form is shown. Returns Initialize's result.
   ''' </summary>
   Public Function LaunchDataCollectionUtility(ByVal strAddressList As String, ByVal strWpcFileName As String, ByVal boolAutoRun As Boolean, ByVal strEmailWebServiceUrl As String, ByVal strSmtpServer As String, ByVal intClaptonAccountNumber As Integer, ByVal strClaptonMachineCode As String) As String Implements IWpuInterface.LaunchDataCollectionUtility
   Dim frmDcu As New frmDataCollectionUtility
   Dim arAddressList As String()

      arAddressList = SwString.SplitLines(strAddressList, True)
      LaunchDataCollectionUtility = frmDcu.Initialize(arAddressList, strWpcFileName, boolAutoRun, strEmailWebServiceUrl, strSmtpServer, intClaptonAccountNumber, strClaptonMachineCode, Me.ApplicationTitle)
      If boolAutoRun Then
         frmDcu.Dispose()
      Else
         frmDcu.Show()
      End If
   End Function

   ''' <summary>
   ''' Follows the same auto-run-or-show pattern for a report file, adding a temporary directory.
   ''' </summary>
   Public Function LaunchReportGeneratorUtility(ByVal strWprFileName As String, ByVal boolAutoRun As Boolean, ByVal strEmailWebServiceUrl As String, ByVal strSmtpServer As String, ByVal intClaptonAccountNumber As Integer, ByVal strClaptonMachineCode As String, ByVal strTempDirectory As String) As String Implements IWpuInterface.LaunchReportGeneratorUtility
   Dim frmRgu As New frmReportGeneratorUtility
      LaunchReportGeneratorUtility = frmRgu.Initialize(strWprFileName, boolAutoRun, strEmailWebServiceUrl, strSmtpServer, intClaptonAccountNumber, strClaptonMachineCode, strTempDirectory, Me.ApplicationTitle)
      If boolAutoRun Then
         frmRgu.Dispose()
      Else
         frmRgu.Show()
      End If
   End Function

   ''' <summary>
   ''' Unlike the other launchers, this one shows the form before Initialize runs and always returns
   ''' an empty string.
   ''' </summary>
   Public Function LaunchTaskSchedulerUtility(ByVal strApplicationExeFileName As String) As String Implements IWpuInterface.LaunchTaskSchedulerUtility
   Dim frmTsu As New frmTaskSchedulerUtility
      frmTsu.Show()
      frmTsu.Initialize(strApplicationExeFileName, Me.ApplicationTitle)
      Return String.Empty
   End Function

   ''' <summary>
   ''' Follows the same auto-run-or-show pattern, returning Initialize's result.
   ''' </summary>
   Public Function LaunchBatchFileUtility(ByVal strWphFileName As String, ByVal boolAutoRun As Boolean, ByVal strApplicationExeFileName As String) As String Implements IWpuInterface.LaunchBatchFileUtility
   Dim frmBfu As New frmBatchFileUtility
      LaunchBatchFileUtility = frmBfu.Initialize(strWphFileName, boolAutoRun, strApplicationExeFileName, Me.ApplicationTitle)
      If boolAutoRun Then
         frmBfu.Dispose()
      Else
         frmBfu.Show()
      End If
   End Function

#End Region

#Region " Licensing Utilities "

   ''' <summary>
   ''' Looks for strFind starting within the first bytes of the source file, overwrites the first
   ''' match with spaces and writes the result to the destination. With no match nothing is written,
   ''' and any load error is returned.
   ''' </summary>
   Public Function StripSubstringFromBinaryFile(ByVal strFileNameSrc As String, ByVal strFileNameDest As String, ByVal strFind As String) As String Implements IWpuInterface.StripSubstringFromBinaryFile
   Dim strError As String, arBinary As Byte(), intPos As Integer, bIsMatch As Boolean
   Dim bFirstChar As Byte, intPosTest As Integer, intLen As Integer, intPosMin As Integer, intPosMax As Integer
   Dim intPosTwo As Integer

      arBinary = SwFile.BinaryFileLoad(strFileNameSrc, strError)
      If strError <> "" Then GoTo Errors

      bFirstChar = CByte(Asc(SwString.StrLeft(strFind, 1)))

      intPosMin = 0
      ' Only start positions 0 to 1000 are tried, or fewer for shorter files.
      intPosMax = System.Math.Min(1000, arBinary.Length - 1)
      For intPos = intPosMin To intPosMax

         If arBinary(intPos) = bFirstChar Then
            bIsMatch = True
            intLen = Len(strFind)
            ' Compares the remaining characters byte by byte and fails when the match would run
            ' past the end of the array.
            For intPosTwo = 2 To intLen
               If intPos + intPosTwo - 1 >= arBinary.Length OrElse arBinary(intPos + intPosTwo - 1) <> CByte(Asc(Mid(strFind, intPosTwo, 1))) Then
                  bIsMatch = False
                  Exit For
               End If
            Next

            If bIsMatch Then

               ' E.g. a three-character strFind found at 5 sets bytes 5, 6 and 7 to 32, so the
               ' file length is unchanged.
               For intPosTest = intPos To (intPos + strFind.Length - 1)
                  arBinary.SetValue(CByte(32), intPosTest)
               Next

               ' Only the first match is replaced before the scan stops.
               strError = SwFile.BinaryFileSave(strFileNameDest, arBinary)
               Exit For

            End If
         End If

      Next

Errors:
      Return strError

   End Function

   ''' <summary>
   ''' Writes each character of strSubString, as one byte from its Asc code, into the loaded bytes
   ''' starting at intPositionZeroBased, then saves the result to the destination file.
   ''' </summary>
   Public Function ReplaceSubstringInBinaryFile(ByVal strFileNameSrc As String, ByVal strFileNameDest As String, ByVal strSubString As String, ByVal intPositionZeroBased As Integer, ByVal boolReplace As Boolean) As String Implements IWpuInterface.ReplaceSubstringInBinaryFile
   Dim strError As String, arBinary As Byte()
   Dim intPos As Integer

      arBinary = SwFile.BinaryFileLoad(strFileNameSrc, strError)
      If strError <> "" Then GoTo Errors
      ' E.g. position 10 with a two-character string needs at least 12 bytes; a shorter file
      ' returns without writing anything.
      If arBinary.Length < (intPositionZeroBased + strSubString.Length) Then
         ' Not enough information in file (file could be truncated)
         GoTo Errors
      End If

      For intPos = 0 To (strSubString.Length - 1)
         arBinary.SetValue(CByte(Asc(Mid(strSubString, intPos + 1, 1))), (intPositionZeroBased + intPos))
      Next

      strError = SwFile.BinaryFileSave(strFileNameDest, arBinary)
      If strError <> "" Then GoTo Errors

Errors:
      Return strError
   End Function

#End Region

End Class
