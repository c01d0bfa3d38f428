' Manages one Windows service, named by ServiceName, from the configuration UI, along with two
' settings stores it relies on: a list of folder paths kept as XML and email settings kept in an
' INI file, both under the network system configuration path. Constructing VeltaLiaStudioService
' probes the service once and loads the folder list. After that, the installed and running flags
' change only through this class's own start, stop, install and uninstall methods and are not read
' again from the system. Service control goes through ServiceController, while installing,
' uninstalling and account changes run command lines through SwShell. Methods report failure
' through a message string, either returned or passed back ByRef, and that string is empty on
' success.
Imports Aldenor.IO
Imports Aldenor.Windows
Imports System.ServiceProcess
Imports System.Xml
Imports Aldenor.Xml

Namespace UI.Configuration
Public Class VeltaLiaStudioService

    Public Const ServiceName As String = "AldenorStudioService"

    Private mvarInstallUtilPath As String
    ''' <summary>
    ''' These cached flags are set in the constructor and afterwards only by the methods below, so
    ''' they reflect only changes made through this object and not a service started or stopped
    ''' elsewhere.
    ''' </summary>
    Private mvarServiceInstalled As Boolean
    Private mvarServiceRunning As Boolean
    Private mvarServiceExe As String
    Private mvarServicePath As String

    Private mvarFolderList As VeltaLiaStudioServiceFolderList

    Public Property FolderList() As VeltaLiaStudioServiceFolderList
        Get
            Return mvarFolderList
        End Get
        Set(ByVal listValue As VeltaLiaStudioServiceFolderList)
            mvarFolderList = listValue
        End Set
    End Property

    Public Property InstallUtilPath() As String
        Get
            Return mvarInstallUtilPath
        End Get
        Set(ByVal strValue As String)
            mvarInstallUtilPath = strValue
        End Set
    End Property

    Public Property ServiceExe() As String
        Get
            Return mvarServiceExe
        End Get
        Set(ByVal strValue As String)
            mvarServiceExe = strValue
        End Set
    End Property

    Public Property ServicePath() As String
        Get
            Return mvarServicePath
        End Get
        Set(ByVal strValue As String)
            mvarServicePath = strValue
        End Set
    End Property

    Public ReadOnly Property ServiceExePath() As String
        Get
            ' Quoted because ServicePath contains "Folder Monitor", e.g.
            ' "C:\App\Resources\Services\Folder Monitor\AldenorStudioService.exe" with the quotes
            ' included.
            Return Chr(34) & ServicePath & ServiceExe & Chr(34)
        End Get
    End Property

    Public Property ServiceInstalled() As Boolean
        Get
            Return mvarServiceInstalled
        End Get
        Set(ByVal boolValue As Boolean)
            mvarServiceInstalled = boolValue
        End Set
    End Property

    Public Property ServiceRunning() As Boolean
        Get
            Return mvarServiceRunning
        End Get
        Set(ByVal boolValue As Boolean)
            mvarServiceRunning = boolValue
        End Set
    End Property

    Public Property FolderListError() As String = String.Empty

    Public Sub New()
        InstallUtilPath = SwFile.WindowsDirectory & "\Microsoft.NET\Framework\v2.0.50727\InstallUtil"
        ' The folder path keeps its trailing slash so that ServiceExe can be appended to it
        ' directly in ServiceExePath.
        ServicePath = SwFile.ApplicationPathWithTrailingSlash & "Resources\Services\Folder Monitor\"
        ServiceExe = "AldenorStudioService.exe"

        Try
            ' Creating a ServiceController does not check the name, but reading Status for a
            ' service that is not installed throws. ServiceInstalled is therefore set true first,
            ' and the catch resets it to false. ServiceRunning stays false for every state other
            ' than Running, such as Paused or StartPending.
            Dim sc As New ServiceController(ServiceName)
            ServiceInstalled = True
            If sc.Status = ServiceControllerStatus.Running Then
                ServiceRunning = True
            End If
        Catch ex As Exception
            ServiceInstalled = False
        End Try

        FolderList = New VeltaLiaStudioServiceFolderList
        ' A missing folder list file leaves the list empty. A file that does not load leaves its
        ' error in FolderListError, and the list is then not saved over it.
        FolderListError = FolderList.LoadFromXmlFile()
    End Sub

    Public Function StartService() As String
        Dim strError As String
        Dim sc As ServiceController

        strError = String.Empty

        Try
            sc = New ServiceController(ServiceName)
            sc.Start()
            ' This waits at most five seconds for Running. A timeout or any other failure returns
            ' a message and leaves ServiceRunning unchanged.
            sc.WaitForStatus(ServiceControllerStatus.Running, New TimeSpan(0, 0, 5))
            If sc.Status <> ServiceControllerStatus.Running Then
                strError = "The service took too long to start. Check the log file or Event viewer for details."
                Return strError
            End If

        Catch ex As Exception
            strError = ex.Message
            Return strError
        End Try
        ServiceRunning = True

        Return strError
    End Function

    Public Function StopService() As String
        Dim strError As String
        Dim sc As ServiceController

        strError = String.Empty

        Try
            sc = New ServiceController(ServiceName)
            ' Stop is sent only from Running. From any other state the method just waits for
            ' Stopped, which returns at once when the service is already stopped.
            If sc.Status = ServiceControllerStatus.Running Then
                sc.Stop()
            End If
            sc.WaitForStatus(ServiceControllerStatus.Stopped, New TimeSpan(0, 0, 5))
            If sc.Status <> ServiceControllerStatus.Stopped Then
                strError = "The service took too long to stop. Check the log file or Event viewer for details."
                Return strError
            End If

        Catch ex As Exception
            strError = ex.Message
            Return strError
        End Try
        ServiceRunning = False

        Return strError
    End Function

    Public Function RestartService() As String
        Dim strError As String

        strError = String.Empty

        ' This relies on the cached flag: when it is false, Stop is skipped and StartService is
        ' called directly. A stop failure returns before any start is attempted.
        If ServiceRunning Then
            strError = StopService()
            If strError <> String.Empty Then
                Return strError
            End If
        End If

        strError = StartService()

        Return strError
    End Function

    Public Function InstallService() As String
        Dim intRet As Integer
        Dim strError, strCommand, strOutput As String
        Dim swtClient As SwtServer.VeltaLiaClientSwt
        Dim strStudioStartPath As String

        strError = String.Empty
        swtClient = New SwtServer.VeltaLiaClientSwt
        ' Asks the server for the start path of the current user's customer account. An error from
        ' that call ends the install before anything is copied or run.
        strStudioStartPath = swtClient.GetStudioStartPath(VeltaLiaGlobals.Current.CurrentUser.CustomerAccountNumber.Value, strError)
        If strError <> String.Empty Then
            Return strError
        Else
            ' An empty path with no error is treated as the file server not yet being installed.
            If strStudioStartPath = String.Empty Then
                strError = "The File Server has not been installed yet."
                Return strError
            End If
            ' The network root is set from the returned path, and site.ini is copied from the
            ' application folder next to the service executable before InstallUtil runs. A copy
            ' failure stops the install after the root has already been changed.
            VeltaLiaGlobals.Current.SetNetworkRoot(strStudioStartPath)
            strError = SwFile.FileCopy(SwFile.ApplicationPathWithTrailingSlash & "site.ini", ServicePath & "site.ini", True)
            If strError <> String.Empty Then Return strError

            ' The command is the InstallUtil path, a space, and the quoted executable path.
            ' Success needs both an empty error from SwShell and an exit code of 0, and only then
            ' is ServiceInstalled set.
            strCommand = InstallUtilPath & " " & ServiceExePath
            strOutput = String.Empty
            intRet = SwShell.RunCommandLineCommand(strCommand, 10, strOutput, strError)
            If strError <> String.Empty Then
                Return strError
            End If
            If intRet <> 0 Then
                strError = "Install failed."
                Return strError
            End If
            ServiceInstalled = True
        End If

        Return strError
    End Function

    Public Function UninstallService() As String
        Dim intRet As Integer
        Dim strError, strCommand As String

        strError = String.Empty

        ' This is the same command with /u between the two paths. Unlike installing, it needs no
        ' server lookup or site.ini copy, and ServiceInstalled is cleared only after an exit code
        ' of 0.
        strCommand = InstallUtilPath & " /u " & ServiceExePath
        Dim strOutput As String = String.Empty
        intRet = SwShell.RunCommandLineCommand(strCommand, 10, strOutput, strError)
        If strError <> String.Empty Then
            Return strError
        End If
        If intRet <> 0 Then
            strError = "Uninstall failed."
            Return strError
        End If
        ServiceInstalled = False

        Return strError
    End Function

    Public Function QueryServiceConfiguration(ByRef strError As String) As SwParameterCollection
        Dim intRet As Integer
        Dim strData(), strRow As String
        ' The service name is written out here and matches ServiceName.
        Dim strCommand As String = "sc qc AldenorStudioService"
        Dim colStatus As New SwParameterCollection
        Dim strInfo(), strOutput As String

        strOutput = String.Empty

        intRet = SwShell.RunCommandLineCommand(strCommand, 10, strOutput, strError)
        ' On a non-zero exit, the command output becomes the error when SwShell gave none, and the
        ' returned collection stays empty.
        If intRet <> 0 Then
            If strError = String.Empty Then
                strError = strOutput
            End If
        Else
            ' Output is split on line feeds and each row on colons, and only rows with exactly one
            ' colon are kept, as a trimmed name and value. For example, "SERVICE_START_NAME :
            ' LocalSystem" adds SERVICE_START_NAME = LocalSystem, while a row whose value holds a
            ' drive path has two colons and is not added.
            strData = strOutput.Split(Chr(10))
            For Each strRow In strData
                strInfo = strRow.Split(":"c)
                If strInfo.Length = 2 Then
                    colStatus.Add(strInfo(0).Trim, strInfo(1).Trim)
                End If
            Next
        End If

        Return colStatus
    End Function

    Public Function GetAccountType(ByRef strUserName As String, _
      ByRef strError As String) As ServiceProcess.ServiceAccount
        Dim colStatus As SwParameterCollection
        Dim strLogOnAs As String
        Dim intAccountType As ServiceProcess.ServiceAccount

        ' These are the values returned when the query fails or the start name is missing: the
        ' User account type with the user name "Unknown".
        intAccountType = ServiceProcess.ServiceAccount.User
        strUserName = "Unknown"
        colStatus = QueryServiceConfiguration(strError)
        If strError <> String.Empty Then
            'Just return an error.
        Else
            If colStatus.ParameterExists("SERVICE_START_NAME") = False Then
                strError = "The account type has not been set."
                Return intAccountType
            End If

            strLogOnAs = colStatus.Item("SERVICE_START_NAME").ParameterValue
            ' Lower-casing makes the match case-insensitive, and both the spaced and unspaced
            ' built-in names are accepted. For example, "NT AUTHORITY\LocalService" becomes "nt
            ' authority\localservice" and maps to LocalService. strUserName stays "Unknown" for
            ' every built-in account.
            Select Case strLogOnAs.ToLower
                Case Is = "nt authority\network service", "nt authority\networkservice"
                    intAccountType = ServiceProcess.ServiceAccount.NetworkService
                Case Is = "nt authority\local service", "nt authority\localservice"
                    intAccountType = ServiceProcess.ServiceAccount.LocalService
                Case Is = "localsystem"
                    intAccountType = ServiceProcess.ServiceAccount.LocalSystem
                ' Any other start name, such as ".\svcuser", is taken as a user account and passed
                ' back unchanged as strUserName.
                Case Else
                    intAccountType = ServiceProcess.ServiceAccount.User
                    strUserName = strLogOnAs
            End Select
        End If

        Return intAccountType
    End Function

    Public Function UpdateLogOnAs(ByVal intAccountType As ServiceProcess.ServiceAccount, _
      ByVal strUsername As String, ByVal strPassword As String) As String
        Dim intRet As Integer
        Dim strError As String = String.Empty
        Dim strCommand As String
        Dim strOutput As String

        ' Built-in account types replace the caller's user name with the name sc expects and blank
        ' the password. The User type keeps both values as passed.
        Select Case intAccountType
            Case Is = ServiceProcess.ServiceAccount.NetworkService
                strUsername = "NT AUTHORITY\NETWORK SERVICE"
                strPassword = ""
            Case Is = ServiceProcess.ServiceAccount.LocalService
                strUsername = "NT AUTHORITY\LOCAL SERVICE"
                strPassword = ""
            Case Is = ServiceProcess.ServiceAccount.LocalSystem
                strUsername = "LocalSystem"
                strPassword = ""
        End Select
        ' Quotes are refused because both values are wrapped in quotation marks on the command
        ' line built next.
        If InStr(strUsername, Chr(34)) > 0 OrElse InStr(strPassword, Chr(34)) > 0 Then
            strError = "The user name and password may not contain quotation marks."
            Return strError
        End If
        ' sc needs a space after "obj=" and "password=", for example: sc config
        ' AldenorStudioService obj= "LocalSystem" password= "".
        strCommand = "sc config AldenorStudioService obj= " & Chr(34) & strUsername & Chr(34) & _
          " password= " & Chr(34) & strPassword & Chr(34)
        strOutput = String.Empty
        intRet = SwShell.RunCommandLineCommand(strCommand, 10, strOutput, strError)
        If intRet <> 0 Then
            If strError = String.Empty Then
                strError = strOutput
            End If
        End If

        Return strError
    End Function

    Public Function SaveFolderList() As String
        If FolderListError <> String.Empty Then Return FolderListError
        Return FolderList.SaveToXmlFile()
    End Function

End Class

''' <summary>
''' Holds the three email settings in memory. LoadSettings and SaveSettings each open
''' EmailSettings.ini, section Settings, fresh on every call, so the file location follows
''' NetworkSystemConfigPath as it is at that moment.
''' </summary>
Public Class VeltaLiaStudioServiceConfig

    Public Property EmailDomain() As String = String.Empty
    Public Property SmtpServer() As String = String.Empty
    Public Property ErrorEmailAddress() As String = String.Empty

    Public ReadOnly Property EmailSettingsFP() As String
        Get
            Return SwFile.FileSpecWithTrailingSlash(VeltaLiaGlobals.Current.NetworkSystemConfigPath) & "EmailSettings.ini"
        End Get
    End Property

    Public Sub LoadSettings()
        Dim objIniFile As SwIniFile
        objIniFile = New SwIniFile(Me.EmailSettingsFP)
        ' A missing entry comes back as an empty string, which is the default passed to ReadEntry.
        Me.EmailDomain = objIniFile.ReadEntry("Settings", "EmailDomain", String.Empty, False)
        Me.SmtpServer = objIniFile.ReadEntry("Settings", "SmtpServer", String.Empty, False)
        Me.ErrorEmailAddress = objIniFile.ReadEntry("Settings", "ErrorEmailAddress", String.Empty, False)
    End Sub

    Public Sub SaveSettings()
        Dim objIniFile As SwIniFile
        objIniFile = New SwIniFile(Me.EmailSettingsFP)
        objIniFile.WriteEntry("Settings", "EmailDomain", Me.EmailDomain)
        objIniFile.WriteEntry("Settings", "SmtpServer", Me.SmtpServer)
        objIniFile.WriteEntry("Settings", "ErrorEmailAddress", Me.ErrorEmailAddress)
    End Sub

End Class

''' <summary>
''' A plain list of folder path strings, persisted as FolderList.xml with one Folder element per
''' entry in list order.
''' </summary>
Public Class VeltaLiaStudioServiceFolderList : Inherits List(Of String)

    Public ReadOnly Property FolderListXmlFP() As String
        Get
            Return SwFile.FileSpecWithTrailingSlash(VeltaLiaGlobals.Current.NetworkSystemConfigPath) & "FolderList.xml"
        End Get
    End Property

    Public Function LoadFromXmlFile() As String
        Dim strError As String
        Dim xmlDoc As XmlDocument
        Dim xmlFolderList As XmlNodeList
        Dim xmlFolder As XmlElement

        strError = String.Empty
        ' Clearing first means a reload replaces the list instead of appending to it, and a load
        ' that fails leaves the list empty.
        Me.Clear()

        If Not SwFile.FileExists(Me.FolderListXmlFP) Then
            'If the folder list has not been saved yet, then just create a new empty collection.
            Return strError
        End If

        xmlDoc = SwXml.Load(Me.FolderListXmlFP, strError)
        If strError <> String.Empty Then
            Return strError
        End If

        ' Only Folder children of a root FolderList element are read. Each element's text is added
        ' as it is, including empty text and duplicates.
        xmlFolderList = xmlDoc.SelectNodes("FolderList/Folder")
        For Each xmlFolder In xmlFolderList
            Me.Add(xmlFolder.InnerText)
        Next

        Return strError
    End Function

    Public Function SaveToXmlFile() As String
        Dim strError, strFolder As String
        Dim xmlDoc As New XmlDocument
        Dim xmlFolderList As XmlElement
        Dim xmlFolder As XmlElement

        strError = String.Empty

        ' A new document is built from the current list on every save, so nothing from the
        ' previously loaded file is carried over beyond what the list holds. An empty list
        ' produces just the FolderList root.
        xmlFolderList = SwXml.CreateElementNode(xmlDoc, "FolderList")
        xmlDoc.AppendChild(xmlFolderList)

        For Each strFolder In Me
            xmlFolder = SwXml.CreateChildElementNode(xmlFolderList, "Folder")
            xmlFolder.InnerText = strFolder
        Next

        strError = SwXml.Save(xmlDoc, Me.FolderListXmlFP)
        If strError <> String.Empty Then
            Return strError
        End If

        Return strError
    End Function

End Class
End Namespace
