' Exposes file, date, string, zip, FTP and mail helpers to COM clients by wrapping static helpers
' from the Aldenor.Types, IO and Net namespaces behind explicit interfaces. Most wrapper methods
' forward their arguments unchanged. Date bounds that come from COM callers first pass through
' SwDateCcw.Vb6ToNet, which swaps its own empty-date sentinel for SwDate's. The zip and FTP
' wrappers keep per-instance state such as the progress message, the abort flag and the
' credentials. They raise a parameterless Progress event, and clients answer it by reading
' properties and optionally setting Abort. Failures mostly come back as returned strings rather
' than exceptions, but the zip methods let exceptions pass to the caller.
Option Strict On
Imports System.Runtime.InteropServices
Imports System.Web
Imports System.Web.Mail
Imports Aldenor.Types
Imports Aldenor.IO
Imports Aldenor.Net


#Region "SwString"

Public Interface ISwStringCcw
  Function StrEncryptAsHexBytes(ByVal strText As String, ByVal strKey As String) As String
  Function StrDecryptFromHexBytes(ByVal strHexByteString As String, ByVal strKey As String) As String
End Interface

''' <summary>
''' With ClassInterfaceType.None no class interface is generated, so COM clients reach these methods
''' only through ISwStringCcw. A new public method must also be added to the interface to be
''' callable from COM, and the same holds for every wrapper class here.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
Public Class SwStringCcw
  Implements ISwStringCcw

  Public Function StrEncryptAsHexBytes(ByVal strText As String, ByVal strKey As String) As String Implements ISwStringCcw.StrEncryptAsHexBytes
    Return SwString.StrEncryptAsHexBytes(strText, strKey)
  End Function
  Public Function StrDecryptFromHexBytes(ByVal strHexByteString As String, ByVal strKey As String) As String Implements ISwStringCcw.StrDecryptFromHexBytes
    Return SwString.StrDecryptFromHexBytes(strHexByteString, strKey)
  End Function

End Class
#End Region

#Region "SwDate"
Public Interface ISwDateCcw
  Function EmptyDate() As DateTime
  Function Vb6ToNet(ByVal dtDate As DateTime) As DateTime
  Function AddDays(ByVal dtDate As System.DateTime, ByVal dblNumber As Double) As System.DateTime
  Function AddHours(ByVal dtDate As System.DateTime, ByVal dblNumber As Double) As System.DateTime
  Function AddMinutes(ByVal dtDate As System.DateTime, ByVal dblNumber As Double) As System.DateTime
End Interface

<ClassInterface(ClassInterfaceType.None)> _
Public Class SwDateCcw
  Implements ISwDateCcw

  <ComVisible(False)> _
  Public Function EmptyDate() As System.DateTime Implements ISwDateCcw.EmptyDate
    ' Parses a fixed date with the invariant culture, so the result does not depend on the
    ' machine's regional day/month order. Vb6ToNet compares incoming dates against this value.
    Return DateTime.Parse("1/1/1000", System.Globalization.CultureInfo.InvariantCulture)
  End Function

  Public Function Vb6ToNet(ByVal dtDate As System.DateTime) As System.DateTime Implements ISwDateCcw.Vb6ToNet
    ' A date exactly equal to this class's EmptyDate is replaced by SwDate.EmptyDate(), and any
    ' other date passes through unchanged. The comparison is exact, so a value that differs only
    ' by time of day is not translated.
    If dtDate = EmptyDate() Then Return SwDate.EmptyDate() Else Return dtDate
  End Function

  ''' <summary>
  ''' Fractional counts are honoured: AddDays(d, 0.5) moves d by 12 hours. A result outside
  ''' DateTime's range throws ArgumentOutOfRangeException.
  ''' </summary>
  Public Function AddDays(ByVal dtDate As DateTime, ByVal dblNumber As Double) As System.DateTime Implements ISwDateCcw.AddDays
    Return dtDate.AddDays(dblNumber)
  End Function
  Public Function AddHours(ByVal dtDate As DateTime, ByVal dblNumber As Double) As System.DateTime Implements ISwDateCcw.AddHours
    Return dtDate.AddHours(dblNumber)
  End Function
  Public Function AddMinutes(ByVal dtDate As DateTime, ByVal dblNumber As Double) As System.DateTime Implements ISwDateCcw.AddMinutes
    Return dtDate.AddMinutes(dblNumber)
  End Function

End Class
#End Region

#Region "SwFile"
Public Interface ISwFileCcw
  Function FileCopy(ByVal strSourceFileName As String, ByVal strDestFileName As String, ByVal boolOverwrite As Boolean) As String
  Function FileDelete(ByVal strFileName As String) As Boolean
  Function FileRename(ByVal strOldFileName As String, ByVal strNewFileName As String, ByVal boolOverwrite As Boolean) As String
  Function FileSize(ByVal strFileName As String) As Integer
  Function FileSetLastWriteTime(ByVal strFileName As String, ByVal dtLastWriteTime As DateTime) As String
  Function FileSpecFilePrefix(ByVal strFileSpec As String) As String
  Function FileSpecFileExt(ByVal strFileSpec As String) As String
  Function FileSpecFileName(ByVal strFileSpec As String) As String
  Function TempFileGetName(ByVal strTempPath As String, ByVal strFilePrefix As String) As String
  Function BinaryFileSave(ByVal strFileName As String, ByVal strContents As String) As String
  Function BinaryFileLoad(ByVal strFileName As String, ByRef strError As String) As Byte()
End Interface

<ClassInterface(ClassInterfaceType.None)> _
Public Class SwFileCcw
  Implements ISwFileCcw
  Public Function FileSize(ByVal strFileName As String) As Integer Implements ISwFileCcw.FileSize
    ' CInt narrows the size to a 32-bit Integer, so a file larger than Integer.MaxValue bytes
    ' raises OverflowException instead of returning a value.
    Return CInt(SwFile.FileSize(strFileName))
  End Function
  Public Function FileCopy(ByVal strSourceFileName As String, ByVal strDestFileName As String, ByVal boolOverwrite As Boolean) As String Implements ISwFileCcw.FileCopy
    Return SwFile.FileCopy(strSourceFileName, strDestFileName, boolOverwrite)
  End Function
  Public Function FileDelete(ByVal strFileName As String) As Boolean Implements ISwFileCcw.FileDelete
    Return SwFile.FileDelete(strFileName)
  End Function
  Public Function FileRename(ByVal strOldFileName As String, ByVal strNewFileName As String, ByVal boolOverwrite As Boolean) As String Implements ISwFileCcw.FileRename
    Return SwFile.FileRename(strOldFileName, strNewFileName, boolOverwrite)
  End Function
  Public Function FileSetLastWriteTime(ByVal strFileName As String, ByVal dtLastWriteTime As DateTime) As String Implements ISwFileCcw.FileSetLastWriteTime
    Return SwFile.FileSetLastWriteTime(strFileName, dtLastWriteTime)
  End Function
  Public Function FileSpecFilePrefix(ByVal strFileSpec As String) As String Implements ISwFileCcw.FileSpecFilePrefix
    Return SwFile.FileSpecFilePrefix(strFileSpec)
  End Function
  Public Function FileSpecFileExt(ByVal strFileSpec As String) As String Implements ISwFileCcw.FileSpecFileExt
    Return SwFile.FileSpecFileExt(strFileSpec)
  End Function
  Public Function FileSpecFileName(ByVal strFileSpec As String) As String Implements ISwFileCcw.FileSpecFileName
    Return SwFile.FileSpecFileName(strFileSpec)
  End Function
  Public Function TempFileGetName(ByVal strTempPath As String, ByVal strFilePrefix As String) As String Implements ISwFileCcw.TempFileGetName
    Return SwFile.TempFileGetName(strTempPath, strFilePrefix)
  End Function
  Public Function BinaryFileSave(ByVal strFileName As String, ByVal strContents As String) As String Implements ISwFileCcw.BinaryFileSave
    Return SwFile.BinaryFileSave(strFileName, strContents)
  End Function
  ''' <summary>
  ''' strError is ByRef and is handed straight through, so whatever SwFile.BinaryFileLoad writes
  ''' into it reaches the COM caller.
  ''' </summary>
  Public Function BinaryFileLoad(ByVal strFileName As String, ByRef strError As String) As Byte() Implements ISwFileCcw.BinaryFileLoad
    Return SwFile.BinaryFileLoad(strFileName, strError)
  End Function

End Class
#End Region


#Region "SwDirectory"
Public Interface ISwDirectoryCcw
  Function DirectoryGetFiles(ByVal strPath As String, ByVal strPattern As String, ByVal dtExcludeIfBefore As DateTime, ByVal dtExcludeIfAfter As DateTime) As String()
End Interface

<ClassInterface(ClassInterfaceType.None)> _
Public Class SwDirectoryCcw
  Implements ISwDirectoryCcw

  Public Function DirectoryGetFiles(ByVal strPath As String, ByVal strPattern As String, ByVal dtExcludeIfBefore As System.DateTime, ByVal dtExcludeIfAfter As System.DateTime) As String() Implements ISwDirectoryCcw.DirectoryGetFiles
    ' Both exclusion bounds pass through Vb6ToNet, so the COM-side empty date becomes SwDate's
    ' empty date before filtering. The True and Nothing arguments are fixed here and are not
    ' exposed to COM callers.
    Dim oSwDateCcw = New SwDateCcw
    Return SwDirectory.DirectoryGetFiles(strPath, strPattern, True, Nothing, oSwDateCcw.Vb6ToNet(dtExcludeIfBefore), oSwDateCcw.Vb6ToNet(dtExcludeIfAfter))
  End Function

End Class
#End Region


#Region "SwZipFile"

Public Delegate Sub SwZipFileCcw_ProgressEventDelegate()

''' <summary>
''' IDispatch-based source interface, so late-bound COM clients can sink the Progress event.
''' </summary>
<InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface ISwZipFileCcwEvents
  Sub Progress()
End Interface

Public Interface ISwZipFileCcw
  Function ZipSingleFile(ByVal strZipFileAbsolutePath As String, ByVal strFileAbsolutePath As String, ByVal strEntryName As String) As String
  Function ZipDirectory(ByVal strZipFileAbsolutePath As String, ByVal strRootAbsolutePath As String, ByVal strFileNamePattern As String, ByVal boolRecurse As Boolean, ByRef strWarnings As String) As String
  Function ZipFileEntryCount(ByVal strZipFileAbsolutePath As String) As Integer
  Event Progress As SwZipFileCcw_ProgressEventDelegate
  Property Abort() As Boolean
  Property ProgressFrequency() As Double
  Property ProgressMessage() As String
End Interface

Public Interface ISwZipFileCcwNotify
End Interface

''' <summary>
''' ComSourceInterfaces names the event interface by its namespace-qualified name as a string, so
''' renaming ISwZipFileCcwEvents or its namespace breaks event delivery without a compile error.
''' Each method of that interface must match an event of this class by name, here Progress.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ComSourceInterfaces("Aldenor.Interop.ISwZipFileCcwEvents")> _
Public Class SwZipFileCcw
  Implements ISwZipFileCcw, ISwZipFileCcwNotify

  Private mvarAbort As Boolean
  Private mvarProgressMessage As String
  ''' <summary>
  ''' Minimum number of seconds between forwarded Progress events. The default of 0.25 allows at
  ''' most about four per second.
  ''' </summary>
  Private mvarProgressFrequency As Double = 0.25

  ''' <summary>
  ''' WithEvents binds mvarZipFile_Progress to whichever SwZipFile is currently assigned. Every
  ''' operation assigns a fresh instance, which moves the handler onto it.
  ''' </summary>
  Private WithEvents mvarZipFile As SwZipFile
  ''' <summary>
  ''' Starts at DateTime.MinValue and is never reset per operation, so only the first notification
  ''' of an instance is guaranteed to pass the throttle.
  ''' </summary>
  Private mvarLastProgress As DateTime
  Public Property ProgressMessage() As String Implements ISwZipFileCcw.ProgressMessage
    Get
      Return mvarProgressMessage
    End Get
    Set(ByVal Value As String)
      mvarProgressMessage = Value
    End Set
  End Property

  ''' <summary>
  ''' Read during progress handling. Nothing in this class clears it, so once a client sets it to
  ''' True it stays set for later operations until the client resets it.
  ''' </summary>
  Public Property Abort() As Boolean Implements ISwZipFileCcw.Abort
    Get
      Return mvarAbort
    End Get
    Set(ByVal Value As Boolean)
      mvarAbort = Value
    End Set
  End Property

  Public Property ProgressFrequency() As Double Implements ISwZipFileCcw.ProgressFrequency
    Get
      Return mvarProgressFrequency
    End Get
    Set(ByVal Value As Double)
      mvarProgressFrequency = Value
    End Set
  End Property

  Private Sub mvarZipFile_Progress(ByVal sender As Object, ByVal e As C1.C1Zip.ZipProgressEventArgs) Handles mvarZipFile.Progress
    ' Throttle example with ProgressFrequency 0.25 and the last forwarded event at t=0.00 s. A
    ' notification at t=0.20 s is dropped because the cutoff is -0.05 s, while one at t=0.30 s is
    ' forwarded because the cutoff is 0.05 s. Dropped notifications are not queued.
    If mvarLastProgress < DateAndTime.Now.AddSeconds(-ProgressFrequency) Then
      ' The message is captured before the event is raised, so handlers can read it through
      ' ProgressMessage.
      ProgressMessage = mvarZipFile.ProgressMessage(e)
      RaiseEvent Progress()
      mvarLastProgress = DateAndTime.Now
      ' Checked after the event is raised, so a handler that sets Abort during Progress stops the
      ' underlying zip on this same notification.
      If Abort Then mvarZipFile.Abort = True
    End If
  End Sub

  Public Function ZipSingleFile(ByVal strZipFileAbsolutePath As String, ByVal strFileAbsolutePath As String, ByVal strEntryName As String) As String Implements ISwZipFileCcw.ZipSingleFile
    mvarZipFile = New SwZipFile
    Dim strError As String = mvarZipFile.ZipSingleFile(strZipFileAbsolutePath, strFileAbsolutePath, strEntryName)
    ' After the operation ends, the message is cleared and one final Progress is raised outside
    ' the throttle, so clients always see completion.
    ProgressMessage = ""
    RaiseEvent Progress()
    Return strError
  End Function

  Public Function ZipDirectory(ByVal strZipFileAbsolutePath As String, ByVal strRootAbsolutePath As String, ByVal strFileNamePattern As String, ByVal boolRecurse As Boolean, ByRef strWarnings As String) As String Implements ISwZipFileCcw.ZipDirectory
    Dim oArr As New ArrayList
    mvarZipFile = New SwZipFile

    Dim strError As String = mvarZipFile.ZipDirectory(strZipFileAbsolutePath, strRootAbsolutePath, strFileNamePattern, boolRecurse, oArr)
    ' Warnings that SwZipFile collected in the ArrayList are joined with CRLF into the ByRef
    ' string. Errors come back separately through the return value.
    strWarnings = SwArrayList.ToString(oArr, vbCrLf)
    ProgressMessage = ""
    RaiseEvent Progress()
    Return strError
  End Function

  Public Function ZipFileEntryCount(ByVal strZipFileAbsolutePath As String) As Integer Implements ISwZipFileCcw.ZipFileEntryCount
    Dim intCount As Integer
    mvarZipFile = New SwZipFile
    ' The catch rethrows with the original stack, so open or read failures reach the COM caller as
    ' an exception. Close runs only when counting succeeds.
    Try
      mvarZipFile.Open(strZipFileAbsolutePath)
      intCount = mvarZipFile.Entries.Count
      mvarZipFile.Close()
      Return intCount
    Catch ex As Exception
      Throw
    End Try
  End Function

  ''' <summary>
  ''' The event carries no arguments; handlers read ProgressMessage and may set Abort.
  ''' </summary>
  Public Event Progress As SwZipFileCcw_ProgressEventDelegate Implements ISwZipFileCcw.Progress

End Class
#End Region

#Region "SwFtp"

Public Delegate Sub SwFtpCcw_ProgressEventDelegate()

<InterfaceType(ComInterfaceType.InterfaceIsIDispatch)> _
Public Interface ISwFtpCcwEvents
  Sub Progress()
End Interface

Public Interface ISwFtpCcw
  Property Url() As String
  Property UserID() As String
  Property Password() As String
  Property Abort() As Boolean
  Property ProgressFrequency() As Double
  Property ProgressBytes() As Integer
  Sub NewFtpCcw(ByVal strUrl As String, ByVal strUserID As String, ByVal strPassword As String)
  Function GetFileList(ByVal strRemotePath As String, ByVal strPattern As String, ByVal dtExcludeIfBefore As DateTime, ByVal dtExcludeIfAfter As DateTime, ByVal boolIncludeDirectories As Boolean, ByRef strError As String) As String
  Function DownloadFile(ByVal strRemoteFileName As String, ByVal strLocalFileName As String) As String
  Function UploadFile(ByVal strLocalFileName As String, ByVal strRemoteFileName As String) As String
  Function DeleteFile(ByVal strRemoteFileName As String) As String
  Event Progress As SwFtpCcw_ProgressEventDelegate
End Interface

Public Interface ISwFtpCcwNotify
End Interface

''' <summary>
''' As with the zip wrapper, the string must match the event interface's full name, and its Progress
''' method must match the Progress event here.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
<ComSourceInterfaces("Aldenor.Interop.ISwFtpCcwEvents")> _
Public Class SwFtpCcw
  Implements ISwFtpCcw, ISwFtpCcwNotify

  Private mvarUrl As String
  Private mvarUserID As String
  Private mvarPassword As String
  Private mvarAbort As Boolean
  ''' <summary>
  ''' Byte count from the most recent upload status callback, which handlers read during Progress.
  ''' </summary>
  Private mvarProgressBytes As Integer
  Private mvarProgressFrequency As Double = 0.25
  Private mvarLastProgress As DateTime
  Public Property Url() As String Implements ISwFtpCcw.Url
    Get
      Return mvarUrl
    End Get
    Set(ByVal Value As String)
      mvarUrl = Value
    End Set
  End Property

  Public Property UserID() As String Implements ISwFtpCcw.UserID
    Get
      Return mvarUserID
    End Get
    Set(ByVal Value As String)
      mvarUserID = Value
    End Set
  End Property

  Public Property Password() As String Implements ISwFtpCcw.Password
    Get
      Return mvarPassword
    End Get
    Set(ByVal Value As String)
      mvarPassword = Value
    End Set
  End Property

  ''' <summary>
  ''' COM creates the object through the parameterless constructor, so call this method (or set the
  ''' three properties) before any operation. Each operation builds a new SwFtp from the current
  ''' Url, UserID and Password.
  ''' </summary>
  Public Sub NewFtpCcw(ByVal strUrl As String, ByVal strUserID As String, ByVal strPassword As String) Implements ISwFtpCcw.NewFtpCcw
    Url = strUrl
    UserID = strUserID
    Password = strPassword
  End Sub

  Public Property ProgressBytes() As Integer Implements ISwFtpCcw.ProgressBytes
    Get
      Return mvarProgressBytes
    End Get
    Set(ByVal Value As Integer)
      mvarProgressBytes = Value
    End Set
  End Property

  Public Property Abort() As Boolean Implements ISwFtpCcw.Abort
    Get
      Return mvarAbort
    End Get
    Set(ByVal Value As Boolean)
      mvarAbort = Value
    End Set
  End Property

  Public Property ProgressFrequency() As Double Implements ISwFtpCcw.ProgressFrequency
    Get
      Return mvarProgressFrequency
    End Get
    Set(ByVal Value As Double)
      mvarProgressFrequency = Value
    End Set
  End Property

  Public Event Progress As SwFtpCcw_ProgressEventDelegate Implements ISwFtpCcw.Progress

  Private Function StatusCallback(ByVal intBytes As Integer) As String
    ' Abort is reset to False before the event is raised, so only a handler that sets it during
    ' this very callback stops the transfer. The returned "Aborted by User" or empty string tells
    ' SwFtp whether to stop.
    Abort = False
    ProgressBytes = intBytes
    RaiseEvent Progress()
    Return SwString.IIf(Abort, "Aborted by User", String.Empty)
  End Function

  Public Function GetFileList(ByVal strRemotePath As String, ByVal strPattern As String, ByVal dtExcludeIfBefore As System.DateTime, ByVal dtExcludeIfAfter As System.DateTime, ByVal boolIncludeDirectories As Boolean, ByRef strError As String) As String Implements ISwFtpCcw.GetFileList
    Dim oSwFtp As New SwFtp(Url, UserID, Password)
    Dim oFileInfos As SwFileInfoCollection = oSwFtp.GetFileList(strRemotePath, strError)
    ' Under VB string comparison a Nothing strError equals "", so only a non-empty error returns
    ' Nothing. A missing listing returns an empty string, which keeps failure distinct from having
    ' no files.
    If strError <> "" Then Return Nothing
    If oFileInfos Is Nothing Then Return String.Empty
    Dim oSwDateCcw As New SwDateCcw
    ' Sorts and filters by name pattern, the translated date bounds and whether directories are
    ' kept.
    oFileInfos = oFileInfos.SortAndFilterArray(strPattern, oSwDateCcw.Vb6ToNet(dtExcludeIfBefore), oSwDateCcw.Vb6ToNet(dtExcludeIfAfter), boolIncludeDirectories)
    ' Each remaining entry's CSV text is joined with semicolons into one string for the COM
    ' caller.
    Return String.Join(";", oFileInfos.ToStringCsvArray)
  End Function

  Public Function DownloadFile(ByVal strRemoteFileName As String, ByVal strLocalFileName As String) As String Implements ISwFtpCcw.DownloadFile
    Dim oSwFtp As New SwFtp(Url, UserID, Password)
    Try
      ' No callback is passed, so downloads raise no Progress events. Any exception comes back as
      ' its message text rather than being thrown, and upload and delete do the same.
      Return oSwFtp.DownloadFile(strRemoteFileName, strLocalFileName, CType(Nothing, SwFile.BinaryFileSaveCallback))
    Catch ex As Exception
      Return ex.Message
    End Try
  End Function

  Public Function UploadFile(ByVal strLocalFileName As String, ByVal strRemoteFileName As String) As String Implements ISwFtpCcw.UploadFile
    Dim oSwFtp As New SwFtp(Url, UserID, Password)
    Try
      ' StatusCallback is handed to SwFtp, so uploads raise Progress and can be aborted by the
      ' client. The 250000 argument is passed as is.
      Return oSwFtp.UploadFile(strRemoteFileName, strLocalFileName, AddressOf StatusCallback, 250000)
    Catch ex As Exception
      Return ex.Message
    End Try
  End Function

  Public Function DeleteFile(ByVal strRemoteFileName As String) As String Implements ISwFtpCcw.DeleteFile
    Dim oSwFtp As New SwFtp(Url, UserID, Password)
    Try
      Return oSwFtp.DeleteFile(strRemoteFileName)
    Catch ex As Exception
      Return ex.Message
    End Try
  End Function

End Class
#End Region

#Region "SwMail"
Public Interface ISwMailCcw
  Function SendEmailLocal(ByVal strTo As String, ByVal strFrom As String, ByVal strCc As String, ByVal strSubject As String, ByVal strBody As String, ByVal strMailFormat As String, ByVal strAttachmentFileName As String) As String
End Interface

<ClassInterface(ClassInterfaceType.None)> _
Public Class SwMailCcw
  Implements ISwMailCcw
  Private Function ParseMailFormatType(ByVal strMailFormat As String) As MailFormat
    ' Only the first character counts, case-insensitively: "HTML" or "h" gives Html, while "Text"
    ' or "" gives Text. Left returns "" for Nothing, so Nothing also gives Text.
    If Left(strMailFormat, 1).ToLower = "h" Then Return MailFormat.Html Else Return MailFormat.Text
  End Function
  Public Function SendEmailLocal(ByVal strTo As String, ByVal strFrom As String, ByVal strCc As String, ByVal strSubject As String, ByVal strBody As String, ByVal strMailFormat As String, ByVal strAttachmentFileName As String) As String Implements ISwMailCcw.SendEmailLocal
    Dim oMailMessage As New MailMessage
    oMailMessage.To = strTo
    oMailMessage.From = strFrom
    oMailMessage.Subject = strSubject
    oMailMessage.Cc = strCc
    ' Bcc is always blank; callers can only set To and Cc.
    oMailMessage.Bcc = ""
    oMailMessage.Body = strBody
    oMailMessage.BodyFormat = ParseMailFormatType(strMailFormat)

    ' An attachment is added only for a non-empty file name. If adding it fails, the message text
    ' is returned and nothing is sent.
    If strAttachmentFileName <> "" Then
      Try
        oMailMessage.Attachments.Add(New MailAttachment(strAttachmentFileName))
      Catch ex As Exception
        Return "Unable to add attachment: " & ex.Message
      End Try
    End If

    Try
      ' The server name is read from the SmtpServer app setting on every call and stored in
      ' SmtpMail's shared static property, so it applies to every send in the process.
      SmtpMail.SmtpServer = SwFile.AppSetting("SmtpServer")
      SmtpMail.Send(oMailMessage)
    Catch ex As HttpException
      Return "Unable to send e-mail: " & ex.Message
    End Try
    ' Nothing signals success, while every failure path returns descriptive text.
    Return Nothing
  End Function

End Class
#End Region


#Region "SwTypeName"
Public Interface ISwTypeNameCcw
End Interface

<ClassInterface(ClassInterfaceType.None)> _
Public Class SwTypeNameCcw
  Implements ISwTypeNameCcw


End Class
#End Region
