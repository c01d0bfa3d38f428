' Example host for WorkPlacePro (013): does the host program's part for each command of WpuInterface, as its command line asks:
' "<file>" CollectData|RunReport|RunBatch|RunBackup, "<url>" StationInfo, or - TaskScheduler; station, SMTP and MailForward addresses come from App.config.
' A .wpb (the host's backup job) is <wputilities><moduledata module="backup"><station url="host:port" format="XML|SNS" filename="<save to>" /></moduledata></wputilities>;
' its credentials are those of the StationAddressList line for that url.
Imports System.Configuration
Imports Aldenor.Applications.WorkPlacePro

Module Program
    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: WorkPlaceProHost.exe ""<file>"" CollectData|RunReport|RunBatch|RunBackup, ""<url>"" StationInfo, - TaskScheduler")
            Return 2
        End If
        Dim settings As Specialized.NameValueCollection = ConfigurationManager.AppSettings
        Dim wpu As New WpuInterface
        Dim strError As String = ""
        wpu.ApplicationTitle = "WorkPlace Pro"

        Select Case args(1)
            Case "CollectData"
                strError = wpu.LaunchDataCollectionUtility(settings("StationAddressList"), args(0), True, settings("MailForwardUrl"), settings("SmtpServer"), 0, "")
            Case "RunReport"
                strError = wpu.LaunchReportGeneratorUtility(args(0), True, settings("MailForwardUrl"), settings("SmtpServer"), 0, "", settings("TempDirectory"))
            Case "RunBatch"
                strError = wpu.LaunchBatchFileUtility(args(0), True, Reflection.Assembly.GetExecutingAssembly().Location)
            Case "RunBackup"
                Dim doc As New Xml.XmlDocument
                doc.Load(args(0))
                Dim station As Xml.XmlElement = CType(doc.SelectSingleNode("//station"), Xml.XmlElement)
                Dim address() As String = StationAddress(settings("StationAddressList"), station.GetAttribute("url"))
                strError = wpu.BackupStation(address(0), address(1), address(2), CInt(address(5)), station.GetAttribute("format"), station.GetAttribute("filename"))
            Case "StationInfo"
                Dim address() As String = StationAddress(settings("StationAddressList"), args(0))
                Dim info As StationInfo = wpu.GetStationInfo(address(0), address(1), address(2), CInt(address(5)), strError)
                If info.StationIsUp Then Console.WriteLine("Station '" & info.StationName & "' (" & info.StationType & ") is up.")
            Case "TaskScheduler"
                strError = wpu.LaunchTaskSchedulerUtility(Reflection.Assembly.GetExecutingAssembly().Location)
                If strError = "" Then Windows.Forms.Application.Run(Windows.Forms.Application.OpenForms(0))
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

    ' The StationAddressList line (url`user`password`name`type`timeout) of the station at strUrl.
    Private Function StationAddress(ByVal strAddressList As String, ByVal strUrl As String) As String()
        For Each strLine As String In strAddressList.Split(New Char() {CChar(vbLf), CChar(vbCr)}, StringSplitOptions.RemoveEmptyEntries)
            Dim address() As String = strLine.Trim().Split("`"c)
            If address(0) = strUrl Then Return address
        Next
        Throw New ArgumentException("No station " & strUrl & " in StationAddressList.")
    End Function
End Module
