' Example COM-style client of 016 Interop: through the wrappers' interfaces it zips a folder, sends a mail with the zip attached and lists an FTP folder; servers come from App.config.
Imports System.Configuration
Imports Aldenor.Interop

Module Program
    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: InteropClient.exe <folder to zip> <zip file> [ftp folder]")
            Return 2
        End If
        Dim settings As Specialized.NameValueCollection = ConfigurationManager.AppSettings
        Dim strError As String
        Dim strWarnings As String = ""

        Dim zip As ISwZipFileCcw = New SwZipFileCcw
        AddHandler zip.Progress, Sub() If zip.ProgressMessage <> "" Then Console.WriteLine("  " & zip.ProgressMessage)
        ' ZipDirectory takes the zip file path first and the folder second, the reverse of the
        ' command line's order; the Progress handler above prints each non-empty ProgressMessage
        ' while this runs.
        strError = zip.ZipDirectory(args(1), args(0), "*.*", True, strWarnings)
        ' Fail prints the step name with the error and returns 1, so Main ends there with exit
        ' code 1 and the later steps do not run.
        If strError <> "" Then Return Fail("zip", strError)
        Console.WriteLine("zipped " & zip.ZipFileEntryCount(args(1)) & " files into " & args(1))

        Dim mail As ISwMailCcw = New SwMailCcw
        ' The zip just written is the attachment; MailTo and MailFrom are read from App.config's
        ' appSettings, and a key that is absent there gives Nothing.
        strError = mail.SendEmailLocal(settings("MailTo"), settings("MailFrom"), "", "Zipped folder", "The zip of " & args(0) & " is attached.", "text", args(1))
        If strError <> "" Then Return Fail("mail", strError)
        Console.WriteLine("mailed " & args(1) & " to " & settings("MailTo") & " through " & settings("SmtpServer"))

        Dim ftp As ISwFtpCcw = New SwFtpCcw
        ' Server, user and password from App.config are handed to the wrapper before the listing
        ' is asked for.
        ftp.NewFtpCcw(settings("FtpUrl"), settings("FtpUser"), settings("FtpPassword"))
        ' #1/1/1000# is the COM callers' "no date" for both bounds.
        Dim strList As String = ftp.GetFileList(If(args.Length > 2, args(2), ""), "*", #1/1/1000#, #1/1/1000#, True, strError)
        ' GetFileList reports failure through its ByRef strError rather than through its return
        ' value, so the error is checked before the list is used.
        If strError <> "" Then Return Fail("ftp", strError)
        Console.WriteLine("ftp list of " & settings("FtpUrl") & ":")
        ' The list comes back as one semicolon-separated string; an empty list gives Split a
        ' single empty string, so one blank indented line is printed.
        For Each strEntry As String In strList.Split(";"c)
            Console.WriteLine("  " & strEntry)
        Next
        Return 0
    End Function

    Private Function Fail(ByVal strStep As String, ByVal strError As String) As Integer
        Console.Error.WriteLine(strStep & ": " & strError)
        Return 1
    End Function
End Module
