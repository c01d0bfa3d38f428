' Example host for WorkPlacePro (013): does the host program's part, starting a utility on a file as its command line "<file>" CollectData|RunReport|RunBatch asks; station, SMTP and MailForward addresses come from App.config.
Imports System.Configuration
Imports Aldenor.Applications.WorkPlacePro

Module Program
    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: WorkPlaceProHost.exe ""<file>"" CollectData|RunReport|RunBatch")
            Return 2
        End If
        Dim settings As Specialized.NameValueCollection = ConfigurationManager.AppSettings
        Dim wpu As New WpuInterface
        Dim strError As String
        wpu.ApplicationTitle = "WorkPlace Pro"

        Select Case args(1)
            Case "CollectData"
                strError = wpu.LaunchDataCollectionUtility(settings("StationAddressList"), args(0), True, settings("MailForwardUrl"), settings("SmtpServer"), 0, "")
            Case "RunReport"
                strError = wpu.LaunchReportGeneratorUtility(args(0), True, settings("MailForwardUrl"), settings("SmtpServer"), 0, "", settings("TempDirectory"))
            Case "RunBatch"
                strError = wpu.LaunchBatchFileUtility(args(0), True, Reflection.Assembly.GetExecutingAssembly().Location)
            Case Else
                strError = "Unknown command '" & args(1) & "'."
        End Select

        If strError <> "" Then
            Console.Error.WriteLine(strError)
            Return 1
        End If
        Console.WriteLine(args(1) & " done: " & args(0))
        Return 0
    End Function
End Module
