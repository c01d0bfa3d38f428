' Holds the service settings as public properties with defaults, for XmlSerializer to read and
' write, and decides from them which parts of the service start. It also carries two small
' helpers: one sends mail through an SMTP relay, and one recognizes the error text for a
' mismatched e-mail alias. The three-argument LoadFromXml first writes the current instance to a
' missing file and then calls the two-argument LoadFromXml. The Should checks combine each part's
' enabled flag with, for the four parts that need one, a non-empty list.
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Imports Aldenor.Net
Imports Aldenor.Qt.Server

' What the studio's Windows service reads from ServiceSettingsXmlFilePath: which of its parts run,
' the drop folders, the companies it serves and the mail settings.

Partial Public Class VeltaLiaServiceSettings
    ''' <summary>
    ''' Only the e-mail monitor defaults to enabled; the other five flags default to False. A
    ''' freshly written file therefore switches on just that part, and it still needs FolderList
    ''' entries before ShouldEmailMonitorRun returns True.
    ''' </summary>
    Public Property EmailMonitorEnabled As Boolean = True
    Public Property PasswordMonitorEnabled As Boolean
    Public Property CloudShareProcessorEnabled As Boolean
    Public Property FileNotificationProcessorEnabled As Boolean
    Public Property TaskSchedulerEnabled As Boolean
    Public Property MobileWebServiceEnabled As Boolean

    ''' <summary>
    ''' The lists are created with the instance, so the Count checks below never meet Nothing unless
    ''' a caller assigns it.
    ''' </summary>
    Public Property FolderList As New List(Of String)
    Public Property DomainMappingList As New List(Of VeltaLiaServiceDomainMapping)
    Public Property MaxEmailsToProcess As Integer = 1000
    Public Property MaxEmailSizeAllowedMb As Double = 25

    Public Property SmtpServer As New VeltaLiaServiceSmtpServer
    Public Property FromEmail As String = String.Empty
    Public Property ToEmail As String = String.Empty

    ''' <summary>
    ''' The task scheduler, the mobile web service and the cloud processor each keep their own list
    ''' of companies. The same company has to appear in every list whose part should serve it.
    ''' </summary>
    Public Property TaskSchedulerServerList As New List(Of VeltaLiaCompanyConnectionInfo)
    Public Property MobileWebServiceConnectionSettingsList As New List(Of VeltaLiaCompanyConnectionInfo)
    Public Property MobileWebServiceRoot As String = "AldenorStudio"

    Public Property CloudConnectionSettingsList As New List(Of VeltaLiaCompanyConnectionInfo)
    Public Property CloudPollingInterval As Integer = 5
    Public Property CloudInvitationFromAddress As String = String.Empty
    Public Property CloudInvitationSubjectLine As String = String.Empty
    Public Property CloudInvitationBody As String = String.Empty

    ''' <summary>
    ''' With boolCreateIfMissing, a missing file is first written with the default settings.
    ''' </summary>
    Public Sub LoadFromXml(strPath As String, ByRef strError As String, boolCreateIfMissing As Boolean)
        ' The file is written only when it is requested and absent; this method never overwrites
        ' an existing file.
        If boolCreateIfMissing AndAlso Not Global.System.IO.File.Exists(strPath) Then
            Try
                ' CreateDirectory makes the whole parent path and does nothing when it already
                ' exists, so the file stream below always has a folder to open in.
                Global.System.IO.Directory.CreateDirectory(Global.System.IO.Path.GetDirectoryName(strPath))
                Using stream As New Global.System.IO.FileStream(strPath, Global.System.IO.FileMode.Create)
                    ' Serializes Me, so the file gets the values this instance holds at that
                    ' moment; on a freshly constructed instance those are the property defaults.
                    Call New XmlSerializer(GetType(VeltaLiaServiceSettings)).Serialize(stream, Me)
                End Using
            Catch ex As Exception
                strError = "Unable to write the service settings: " & ex.Message
                ' Leaves without loading, so the instance keeps its current values and strError
                ' holds the reason.
                Exit Sub
            End Try
        End If
        ' Reached when the file already existed, when it was just written, or when creation was
        ' not requested.
        LoadFromXml(strPath, strError)
    End Sub

    Public Function ShouldEmailMonitorRun() As Boolean
        ' The monitor needs at least one folder to watch, whatever the flag says.
        Return EmailMonitorEnabled AndAlso FolderList.Count > 0
    End Function

    Public Function ShouldPasswordMonitorRun() As Boolean
        Return PasswordMonitorEnabled
    End Function

    ''' <summary>
    ''' For example, CloudShareProcessorEnabled True with an empty CloudConnectionSettingsList gives
    ''' False here.
    ''' </summary>
    Public Function ShouldCloudShareProcessorRun() As Boolean
        Return CloudShareProcessorEnabled AndAlso CloudConnectionSettingsList.Count > 0
    End Function

    Public Function ShouldFileNotificationProcessorRun() As Boolean
        Return FileNotificationProcessorEnabled
    End Function

    Public Function ShouldTaskSchedulerRun() As Boolean
        Return TaskSchedulerEnabled AndAlso TaskSchedulerServerList.Count > 0
    End Function

    Public Function ShouldMobileWebServiceStart() As Boolean
        Return MobileWebServiceEnabled AndAlso MobileWebServiceConnectionSettingsList.Count > 0
    End Function
End Class

''' <summary>Mail to the e-mail domain Domain, whose alias ends with AliasSuffix, goes to the account AccountNumber.</summary>
Public Class VeltaLiaServiceDomainMapping
    Public Property Domain As String = String.Empty
    Public Property AliasSuffix As String = String.Empty
    Public Property AccountNumber As Integer
End Class

''' <summary>The SMTP relay the service sends its mail through.</summary>
Public Class VeltaLiaServiceSmtpServer
    Public Property Host As String = String.Empty
    Public Property Port As Integer = 25

    ''' <summary>
    ''' strError is cleared first, so an empty string afterwards means the message was built and
    ''' Send returned without an exception. When CreateMailMessage returns Nothing, the method
    ''' leaves with whatever error text that call put in strError.
    ''' </summary>
    Public Sub SendMail(strFrom As String, strTo As String, strCc As String, strSubject As String, strBody As String, boolIsBodyHtml As Boolean, strAttachmentFiles As String(), ByRef strError As String)
        strError = String.Empty
        Using msg As Global.System.Net.Mail.MailMessage = SwMail.CreateMailMessage(strFrom, strTo, strCc, strSubject, strBody, boolIsBodyHtml, strAttachmentFiles, strError)
            If msg Is Nothing Then Exit Sub
            Try
                ' A new client is made for each message, and no credentials or SSL settings are
                ' applied to it; only Host and Port are set.
                Using smtp As New Global.System.Net.Mail.SmtpClient(Host, Port)
                    smtp.Send(msg)
                End Using
            Catch ex As Exception
                strError = ex.Message
            End Try
        End Using
    End Sub
End Class

Partial Public Class VeltaLiaServiceError
    Public Property EmailAlias As String = String.Empty

    ''' <summary>
    ''' The error a studio run reports when no node has the e-mail's alias (the text of
    ''' BuildServiceErrorStringForMismatchedAlias); Nothing for any other error.
    ''' </summary>
    Public Shared Function BuildFromServiceErrorString(strError As String) As VeltaLiaServiceError
        ' The lazy group, followed by a literal quote and dot, captures the alias. For example,
        ' "No folder in the project has the alias 'bids'." gives EmailAlias bids. A Nothing
        ' strError is matched as an empty string and yields Nothing.
        Dim m As Match = Regex.Match(If(strError, String.Empty), "No folder in the project has the alias '(.*?)'\.")
        If Not m.Success Then Return Nothing
        Return New VeltaLiaServiceError With {.EmailAlias = m.Groups(1).Value}
    End Function
End Class
