' Runs as a Windows service that loads settings from XML, starts whichever background workers,
' task scheduler and mobile web service those settings enable, and passes pause, continue and stop
' requests on to them. Control enters through Main and ServiceBase.Run, then OnStart sets up
' VeltaLiaGlobals.Current, reads the command line and calls Start, which loads ServiceSettings and
' builds each component with this instance as its host. ServiceSettings and the component
' properties are shared state: the lifecycle handlers only touch components that were created.
' Errors are appended to a log file and, unless debugging, emailed.
Imports System.IO

Imports System.ServiceProcess
Imports System.Configuration.Install
Imports System.ComponentModel

Imports Aldenor
Imports Aldenor.Types
Imports Aldenor.Io
Imports Aldenor.Qt
Imports Aldenor.Qt.Pz
Imports Aldenor.Qt.TzSchema

''' <summary>
''' Implements both host interfaces so the task scheduler and the customer web service can call back
''' here for server lists and error handling.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class AldenorWindowsService
    Inherits ServiceBase
    Implements IVeltaLiaCustomerWebServiceHost, IVeltaLiaTaskSchedulerHost

    ''' <summary>
    ''' Semicolon-separated folder list taken from the -p argument; when empty, the FolderList
    ''' loaded from settings is kept.
    ''' </summary>
    Private Property DirectoryOverride As String = String.Empty


    ''' <summary>
    ''' Each worker property stays Nothing unless Start created it, which is why every lifecycle
    ''' handler tests for Nothing first.
    ''' </summary>
    Public Property EmailMonitor As SwEmailMonitor

    Public Property PasswordMonitor As SwPasswordMonitor

    Public Property CloudShareProcessor As SwCloudShareProcessor

    Public Property FileNotificationProcessor As SwFileNotificationProcessor

    Public Property ServiceSettings As VeltaLiaServiceSettings

    Public Property StatusReporter As SwStatusReporter

    ''' <summary>
    ''' Set only by StartTaskScheduler, so it is Nothing whenever the settings keep the scheduler
    ''' from running.
    ''' </summary>
    Private Property mvarTaskScheduler As VeltaLiaTaskScheduler

    Public Property DebugStudio As Boolean = False

    ''' <summary>
    ''' True after -ds or a successful debugger launch; while true, ProcessError logs but sends no
    ''' email.
    ''' </summary>
    Public Property Debugging As Boolean = False

#Region "Implement IVeltaLiaCustomerWebServiceHost interface"
    ''' <summary>
    ''' Returns read-only wrappers so host callers cannot change the settings lists; ServiceSettings
    ''' must already be loaded.
    ''' </summary>
    Private ReadOnly Property MobileWebServiceServers As IEnumerable(Of VeltaLiaCompanyConnectionInfo) Implements IVeltaLiaCustomerWebServiceHost.MobileWebServiceServers
        Get
            Return ServiceSettings.MobileWebServiceConnectionSettingsList.AsReadOnly
        End Get
    End Property

    Private ReadOnly Property TaskSchedulerServers As IEnumerable(Of VeltaLiaCompanyConnectionInfo) Implements IVeltaLiaCustomerWebServiceHost.TaskSchedulerServers
        Get
            Return ServiceSettings.TaskSchedulerServerList.AsReadOnly
        End Get
    End Property

    Private ReadOnly Property TaskScheduler As VeltaLiaTaskScheduler Implements IVeltaLiaCustomerWebServiceHost.TaskScheduler
        Get
            Return mvarTaskScheduler
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Serializes appends from the worker threads so log lines do not interleave or collide on the
    ''' file.
    ''' </summary>
    Private ReadOnly LogLock As New Object

    ''' <summary>
    ''' Opens the file in append mode on each call, creating it if absent; any failure is swallowed
    ''' so logging never throws into the caller.
    ''' </summary>
    Public Sub WriteToLog(strMessage As String)
        SyncLock LogLock
            Try
                Dim strLog = VeltaLiaGlobals.Current.ConfigPath(True) & "Service Log.txt"
                Using stream As New FileStream(strLog, FileMode.Append)
                    Using writer As New StreamWriter(stream)
                        writer.WriteLine($"{Date.Now.ToString(SwDate.DateTimeFormatLocalized(True))}:{vbTab}{strMessage}")
                    End Using
                End Using
            Catch ex As Exception

            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Shared handler for both interfaces' HandleError; it always returns True after logging and,
    ''' outside debugging, emailing the message.
    ''' </summary>
    Public Function ProcessError(strError As String) As Boolean Implements IVeltaLiaCustomerWebServiceHost.HandleError, IVeltaLiaTaskSchedulerHost.HandleError
        WriteToLog("ERROR: " & strError)
        If Not Debugging Then
            SendEmail($"{VeltaLiaGlobals.Current.ApplicationTitle} Service Error",
                      $"An error has ocurred in the {VeltaLiaGlobals.Current.ApplicationTitle} service: {vbNewLine}{vbNewLine}{strError}")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Searches only TaskSchedulerServerList and returns Nothing when no entry has that account
    ''' number.
    ''' </summary>
    Public Function GetCompanyConnectionInfo(intCustomerAccountNumber As Integer) As VeltaLiaCompanyConnectionInfo
        Return ServiceSettings.TaskSchedulerServerList.FirstOrDefault(Function(cci) cci.CustomerAccountNumber = intCustomerAccountNumber)
    End Function


    ''' <summary>
    ''' Checks the settings in order, and the first missing piece becomes the error; any error,
    ''' including one from SendMail, is only logged, so a mail failure cannot loop back into another
    ''' email.
    ''' </summary>
    Public Sub SendEmail(strSubject As String, strBody As String, Optional strCc As String = "", Optional boolAsHtml As Boolean = False)
        Dim strError As String = String.Empty

        If ServiceSettings Is Nothing Then
            strError = "Service Settings object not created"
        ElseIf ServiceSettings.SmtpServer Is Nothing Then
            strError = "SmtpServer object not created"
        ElseIf ServiceSettings.FromEmail = String.Empty Then
            strError = "Email ""From"" address has not been set up in the service configuration screen"
        ElseIf ServiceSettings.ToEmail = String.Empty Then
            strError = "Email ""To"" address list has not been set up in the service configuration screen"
        Else
            ' Locks the shared SMTP object because several threads may report errors at once.
            SyncLock ServiceSettings.SmtpServer
                ServiceSettings.SmtpServer.SendMail(ServiceSettings.FromEmail, ServiceSettings.ToEmail, strCc, strSubject, strBody, boolAsHtml, New String() {}, strError)
            End SyncLock
        End If

        If strError <> String.Empty Then
            WriteToLog(strError)
        End If
    End Sub

    ''' <summary>
    ''' Starts components in a fixed order, with the task scheduler first and the status reporter
    ''' last; an exception part way leaves earlier components running until Me.Stop shuts them down.
    ''' </summary>
    Private Sub Start()
        Dim strError As String = String.Empty
        Try
            WriteToLog("Initializing...")
            WriteToLog($"Network Root Path: {VeltaLiaGlobals.Current.NetworkRootPath(False)}")
            WriteToLog("Loading Service Settings")
            ServiceSettings = New VeltaLiaServiceSettings
            ServiceSettings.LoadFromXml(VeltaLiaGlobals.Current.ServiceSettingsXmlFilePath, strError, True)

            ' Exit Sub inside the Try still runs the Finally block, which reports the load error
            ' and stops the service.
            If strError <> String.Empty Then Exit Sub

            ' Example: "C:\A;;D:\Missing;C:\B" skips the blank entry and drops the folder that
            ' does not exist, so FolderList becomes C:\A and C:\B. If none exist, FolderList stays
            ' as loaded.
            If Me.DirectoryOverride <> String.Empty Then
                Dim foldersList As New List(Of String)
                Dim folders() As String = Me.DirectoryOverride.Split(";"c)
                For Each strFolder As String In folders
                    If String.IsNullOrWhiteSpace(strFolder) Then Continue For
                    If SwDirectory.DirectoryExists(strFolder) Then
                        foldersList.Add(strFolder)
                    End If
                Next

                If foldersList.Count > 0 Then
                    ServiceSettings.FolderList.Clear()
                    For Each strFolder As String In foldersList
                        ServiceSettings.FolderList.Add(strFolder)
                    Next
                End If
            End If

            If ServiceSettings.ShouldTaskSchedulerRun() Then
                StartTaskScheduler()
            End If

            If ServiceSettings.ShouldEmailMonitorRun() Then
                EmailMonitor = New SwEmailMonitor(Me)
                EmailMonitor.Start()
            End If

            If ServiceSettings.ShouldPasswordMonitorRun() Then
                PasswordMonitor = New SwPasswordMonitor(Me)
                PasswordMonitor.Start()
            End If

            If ServiceSettings.ShouldCloudShareProcessorRun() Then
                CloudShareProcessor = New SwCloudShareProcessor(Me)
                CloudShareProcessor.Start()
            End If

            If ServiceSettings.ShouldFileNotificationProcessorRun() Then
                FileNotificationProcessor = New SwFileNotificationProcessor(Me)
                FileNotificationProcessor.Start()
            End If

            WriteToLog("Starting Studio Client Web Service")
            ' Called every time, but it starts nothing unless the settings enable the web service.
            StartMobileWebService()

            ' The status reporter is created regardless of settings.
            StatusReporter = New SwStatusReporter(Me)
            StatusReporter.Start()

            WriteToLog("Initialiization Complete")

        Catch ex As Exception
            strError = ex.Message
        Finally
            ' Covers both a settings-load error and an exception. Me.Stop leads to OnStop, which
            ' stops only the components already created.
            If strError <> String.Empty Then
                ProcessError($"Error occurred while starting service: {strError}")
                Me.Stop()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Registers one supplier per configured server. A failure for one server is reported and the
    ''' loop goes on, so the scheduler still starts with the rest.
    ''' </summary>
    Private Sub StartTaskScheduler()
        Dim strError As String = String.Empty
        mvarTaskScheduler = New VeltaLiaTaskScheduler(Me)
        For Each cci As VeltaLiaCompanyConnectionInfo In ServiceSettings.TaskSchedulerServerList
            Dim strRegisterError As String = String.Empty
            Try
                Dim supplier As New VeltaLiaSchedulableTaskSupplier(cci)
                mvarTaskScheduler.RegisterTaskSupplier(supplier, strRegisterError)
            Catch ex As Exception
                strRegisterError = ex.Message
            Finally
                If strRegisterError <> String.Empty Then
                    ProcessError($"{NameOf(AldenorWindowsService)}.{NameOf(StartTaskScheduler)}: {strRegisterError}")
                End If
            End Try

        Next

        ' Start runs after every registration attempt, even if all of them failed.
        mvarTaskScheduler.Start(strError)
        If strError <> String.Empty Then
            ProcessError(strError)
        End If
    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)
        MyBase.OnStart(args)

        ' The application path is set from the assembly's folder, since a service's working
        ' directory need not be the install folder.
        SwFile.ApplicationPathSet(Path.GetDirectoryName(GetType(AldenorWindowsService).Assembly.Location))
        ' VeltaLiaGlobals.Current must exist and be initialized before the first WriteToLog, because
        ' the log path comes from it. Without it the log write fails and WriteToLog swallows the
        ' error.
        VeltaLiaGlobals.Current = New VeltaLiaGlobals
        VeltaLiaGlobals.Current.IsRemotelyLogin = False
        VeltaLiaGlobals.Current.LaunchCommands.LaunchedByService = True
        VeltaLiaGlobals.Current.Initialize()
        ' Sets the default connection and caching before any worker can query data.
        VeltaLiaPzCacheData.SetDefaultConnection(VeltaLiaPz.PzConnection(PzLocale.Lagniappe))
        VeltaLiaTzSchema.Cache.NeverCache = True
        WriteToLog("Service Starting")
        If args.Length > 0 Then
            WriteToLog("Parsing service parameters")
        End If
        Dim i As Integer = 0

        'register any command line arguments
        Dim enableDebugging = VeltaLiaGlobals.Current.IniFile.ReadBoolean("WindowsServiceDeveloperSettings", "EnableDebugging", False)

        While i < args.Count
            ' If a debugger is already attached, -d falls through, matches nothing else and is
            ' skipped by the i += 1 at the end of the loop.
            If args(i).ToLower = "-d" OrElse args(i).ToLower = "-debug" Then
                If Not Diagnostics.Debugger.IsAttached Then
                    enableDebugging = True
                    i += 1
                    Continue While
                End If
            End If

            If args(i).ToLower = "-ds" OrElse args(i).ToLower = "-debugstudio" Then
                Me.DebugStudio = True
                Me.Debugging = True
                WriteToLog("Service started with studio debugging enabled")
            ElseIf args(i).ToLower = "-p" OrElse args(i).ToLower = "-paths" Then
                ' Example: {"-p", "C:\A;C:\B", "-ds"} stores the path and moves i past it, then
                ' -ds turns on studio debugging. A trailing -p with no value is ignored.
                If (i + 1) < args.Length Then
                    i += 1
                    Me.DirectoryOverride = args(i)
                    WriteToLog("Service started with scan directories overriden")
                End If
            End If

            i += 1
        End While

        If args.Length > 0 Then
            WriteToLog("Finished parsing parameters")
        End If

        ' AndAlso means Debugger.Launch is only tried when debugging was requested; Debugging is
        ' set only if the launch succeeds.
        If enableDebugging AndAlso Diagnostics.Debugger.Launch Then
            Me.Debugging = True
            WriteToLog("Service started in debug mode")
        End If

        Me.Start()
    End Sub

    ''' <summary>
    ''' Resumes only the workers that exist, then starts the web service again, since OnPause
    ''' stopped it.
    ''' </summary>
    Protected Overrides Sub OnContinue()
        MyBase.OnContinue()

        WriteToLog("Service continuing after pause")
        If EmailMonitor IsNot Nothing Then EmailMonitor.DoContinue()
        If PasswordMonitor IsNot Nothing Then PasswordMonitor.DoContinue()
        If CloudShareProcessor IsNot Nothing Then CloudShareProcessor.DoContinue()
        If FileNotificationProcessor IsNot Nothing Then FileNotificationProcessor.DoContinue()
        If StatusReporter IsNot Nothing Then StatusReporter.DoContinue()

        StartMobileWebService()
    End Sub

    ''' <summary>
    ''' CanPauseAndContinue, set in the constructor, is what lets Windows call this.
    ''' </summary>
    Protected Overrides Sub OnPause()
        MyBase.OnPause()

        WriteToLog("Service paused")
        If EmailMonitor IsNot Nothing Then EmailMonitor.DoPause()
        If PasswordMonitor IsNot Nothing Then PasswordMonitor.DoPause()
        If CloudShareProcessor IsNot Nothing Then CloudShareProcessor.DoPause()
        If FileNotificationProcessor IsNot Nothing Then FileNotificationProcessor.DoPause()
        If StatusReporter IsNot Nothing Then StatusReporter.DoPause()

        StopMobileWebService()
    End Sub

    ''' <summary>
    ''' Signals every worker to stop before waiting on any, so they wind down in parallel; each wait
    ''' is capped at 5000 ms. Finally makes sure the base OnStop runs even if a worker throws.
    ''' </summary>
    Protected Overrides Sub OnStop()
        Try
            WriteToLog("Stop requested by windows")
            If EmailMonitor IsNot Nothing Then EmailMonitor.DoStop()
            If PasswordMonitor IsNot Nothing Then PasswordMonitor.DoStop()
            If CloudShareProcessor IsNot Nothing Then CloudShareProcessor.DoStop()
            If FileNotificationProcessor IsNot Nothing Then FileNotificationProcessor.DoStop()
            If StatusReporter IsNot Nothing Then StatusReporter.DoStop()

            WriteToLog("Waiting for threads to terminate")
            If EmailMonitor IsNot Nothing Then EmailMonitor.WaitForCompletion(5000)
            If PasswordMonitor IsNot Nothing Then PasswordMonitor.WaitForCompletion(5000)
            If CloudShareProcessor IsNot Nothing Then CloudShareProcessor.WaitForCompletion(5000)
            If FileNotificationProcessor IsNot Nothing Then FileNotificationProcessor.WaitForCompletion(5000)
            If StatusReporter IsNot Nothing Then StatusReporter.WaitForCompletion(5000)

            StopMobileWebService()
            ' The null-conditional call covers the case where the scheduler was never created.
            TaskScheduler?.RequestQuit(String.Empty, 5000)

        Finally
            WriteToLog("All threads finished.  Stopping service.")
            MyBase.OnStop()
        End Try

    End Sub

    ''' <summary>
    ''' The IsRunning check lets pause and stop both call this without stopping an already stopped
    ''' service.
    ''' </summary>
    Private Sub StopMobileWebService()
        If VeltaLiaStudioCustomerWebSevice.IsRunning() Then
            VeltaLiaStudioCustomerWebSevice.Stop()
        End If
    End Sub

    ''' <summary>
    ''' Address, port and root must be set before Start; this instance is passed to Start as the web
    ''' service host.
    ''' </summary>
    Private Sub StartMobileWebService()
        If ServiceSettings.ShouldMobileWebServiceStart() Then
            VeltaLiaStudioCustomerWebSevice.ServiceAddress = ServiceSettings.MobileWebServiceIpAddress
            VeltaLiaStudioCustomerWebSevice.Port = ServiceSettings.MobileWebServicePort
            VeltaLiaStudioCustomerWebSevice.ServiceRoot = ServiceSettings.MobileWebServiceRoot
            VeltaLiaStudioCustomerWebSevice.Start(Me)
        End If
    End Sub

    ''' <summary>
    ''' ServiceName is set after InitializeComponent, so it replaces the designer's "Service1".
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.CanPauseAndContinue = True
        Me.ServiceName = "Aldenor Studio Service"
    End Sub

    'UserService overrides dispose to clean up the component list.
    <DebuggerNonUserCode>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block ensures the base class disposes even if disposing components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ' The main entry point for the process
    <MTAThread>
    <DebuggerNonUserCode>
    Shared Sub Main()
        Dim servicesToRun() As ServiceBase

        servicesToRun = New ServiceBase() {New AldenorWindowsService()}

        ' Blocks until the service stops, dispatching Windows control requests to the On*
        ' overrides.
        ServiceBase.Run(servicesToRun)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following method is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <DebuggerStepThrough>
    Private Sub InitializeComponent()
        '
        'AldenorWindowsService
        '
        Me.ServiceName = "Service1"

    End Sub

End Class
