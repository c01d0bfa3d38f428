' Starts the desktop application, decides between a full interactive startup and several one-shot
' command-line modes, and tears the process down again. Main builds the shared
' VeltaLiaGlobals.Current object from the command-line arguments, and the other routines here read
' their settings, paths, ini file, splash screen and current user from that object, so it has to
' exist before they run. The one-shot modes do their work and jump straight to Shutdown: SQL
' backup, email filing, cloud commands, and an updater instance with no recorded install. The
' interactive path checks the license, logs the user in, validates database and parts-cache
' versions, starts a thread that preloads parts tables, and then runs the Windows Forms message
' loop. Caught failures go to HandleException, which writes a crash dump unless the exception is a
' VeltaLiaStudioServiceException, and then calls Shutdown. Shutdown either rethrows to a service
' caller or ends the process with End.
Imports System.Text
Imports System.Threading
Imports System.Security.Principal
Imports Aldenor.Data
Imports Aldenor.Enumerations
Imports Aldenor.Types
Imports Aldenor.Email
Imports Aldenor.IO
Imports Aldenor.Windows.Forms
Imports Aldenor.Math
Imports Aldenor.Applications.Security
Imports Aldenor.Qt
Imports Aldenor.Qt.UI
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.Clapton
Imports Aldenor.Qt.UI.Configuration
Imports Aldenor.Qt.UI.Pz
Imports Aldenor.Qt.UI.Pz.PdfFiles
Imports Aldenor.Qt.UI.Tz
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Pz
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.Tz
Imports System.IO
Imports Aldenor.Qt.SwtServer
Imports Aldenor.Office

''' <summary>
''' Holds routines and a single constant only; no state is kept in the module, and all shared state
''' lives in VeltaLiaGlobals.Current.
''' </summary>
Friend Module modMain
    Const SWT_URL As String = "http://mailforward.example"

    ''' <summary>
    ''' STAThread is needed because Main shows Windows Forms dialogs and runs the message loop on
    ''' this thread. Every early exit jumps to the ExitMain label, whose Shutdown(Nothing) ends the
    ''' process with End.
    ''' </summary>
    <STAThread()>
    Public Sub Main(ByVal args() As String)
        ' Declared outside the Try because the loader thread is only created after the whole
        ' startup block has succeeded; early-exit paths never create it.
        Dim threadLoadPzCache As System.Threading.Thread

        Try
            Dim strError As String = String.Empty
            SwFile.ApplicationPathSet(SwFile.ApplicationPath(1))
            ' Visual styles and the text rendering default must be set before the first window is
            ' created, otherwise SetCompatibleTextRenderingDefault throws, so these calls come
            ' before the splash screen and any dialog.
            System.Windows.Forms.Application.EnableVisualStyles()
            System.Windows.Forms.Application.SetCompatibleTextRenderingDefault(False)
            ' Current is assigned before Initialize runs, so code reached from Initialize can
            ' already see the instance.
            VeltaLiaGlobals.Current = New VeltaLiaGlobals()
            VeltaLiaGlobals.Current.Initialize(args)
            VeltaLiaGlobals.WriteLine("VeltaLiaGlobals Initialized", 0)
            ' Set once here so that later message boxes carry the application title.
            SwMessageBox.Title = VeltaLiaGlobals.Current.ApplicationTitle

            'HACK: ProcessEmail and the Cloud Function Calls are made after the Initialize() call because that method processes Command Line arguments and
            '      without processing them both these methods will immediately call Shutdown() and exit.
            If VeltaLiaGlobals.Current.IniFile.ReadEntry("Background Updater", "InstalledVersion", "", False) = String.Empty AndAlso VeltaLiaGlobals.Current.IsUpdater Then
                ' An updater instance exits immediately while the ini has no InstalledVersion.
                ' DoNewVersionOperations writes that key during a normal interactive launch, so
                ' the updater only gets further after one such launch has happened.
                GoTo ExitMain
            ElseIf VeltaLiaGlobals.Current.LaunchCommands.LaunchSqlBackup Then
                ' In SQL backup mode the configuration form is used without being shown, only for
                ' its BackupDatabase call; the returned text is passed to ShowError before
                ' exiting.
                Dim form As VeltaLiaFormServerConfiguration = New VeltaLiaFormServerConfiguration()
                form.Initialize(False)
                strError = form.BackupDatabase()
                VeltaLiaMessageBox.ShowError(strError, "", False, "")
                GoTo ExitMain
            ElseIf VeltaLiaGlobals.Current.LaunchCommands.EmailFilePath <> String.Empty Then
                ' ProcessEmail reports failure by throwing VeltaLiaStudioServiceException. The outer
                ' Catch passes it to HandleException, which skips the crash dump for that type.
                ' Shutdown then rethrows it when the launch came from the service.
                ProcessEmail()
                ' Reached only when every matching alias accepted the email, because ProcessEmail
                ' throws instead of returning on failure.
                GoTo ExitMain
            ElseIf VeltaLiaGlobals.Current.LaunchCommands.CloudFunction <> VeltaLiaLaunchCommands.CloudFunctionType.None Then
                ' Cloud mode hands the parsed launch commands to the automation helper and exits
                ' without any login or main window.
                Dim helper As VeltaLiaStudioAutomationHelper = New VeltaLiaStudioAutomationHelper(VeltaLiaGlobals.Current.LaunchCommands)
                helper.ProcessCloudCommand()
                GoTo ExitMain
            Else
                ' The temp folder is created first if it is missing, so the clean call that
                ' follows has a directory to work on.
                SwDirectory.DirectoryEnsureExists(VeltaLiaGlobals.Current.TempFilePath(False))
                SwFile.TempFileCleanDirectory(VeltaLiaGlobals.Current.TempFilePath(False), 5)
                VeltaLiaGlobals.WriteLine("Cleaned Up Temp Folder", 0)

                ' This is a developer-only delay. A missing key yields 0 and skips the sleep; a
                ' value of 3 blocks this thread for 3 * 1000 = 3000 ms while the splash status
                ' says so.
                Dim intStartupDelaySeconds As Integer = VeltaLiaGlobals.Current.IniFile.ReadInteger("Developer", "SimulateStartupDelaySeconds", 0)

                If intStartupDelaySeconds > 0 Then
                    VeltaLiaFormSplashScreen.SetStatusMessage("Simulating Startup Delay for " & intStartupDelaySeconds & " seconds...")
                    Thread.Sleep(intStartupDelaySeconds * 1000)
                End If

                VeltaLiaGlobals.WriteLine("Main() - Validate License", 0)
                VeltaLiaFormSplashScreen.SetStatusMessage("Checking License...")
                ' A failed license check does not stop startup. It only sets InvalidLicense, which
                ' in this code suppresses the network-path warning below.
                If Not ValidateLicense() Then VeltaLiaGlobals.Current.InvalidLicense = True
                VeltaLiaGlobals.WriteLine("License Checked", 0)

                'Check to see if the path to the Network exists - but only if we are Network connected. If
                'we are not Network connected, we don't want to get a Network Problem message when we're on Disconnected mode
                If Not VeltaLiaGlobals.Current.InvalidLicense AndAlso Not VeltaLiaGlobals.Current.LocalOnly AndAlso
                    VeltaLiaGlobals.Current.NetworkRootPath(False) <> String.Empty AndAlso Not SwFile.FileExists(VeltaLiaGlobals.Current.GetLocalSiteIniPath()) Then
                    ' The warning needs all four conditions: a valid license, an install that is
                    ' not LocalOnly, a configured network root path, and a missing local site ini
                    ' file. The splash is hidden so it cannot cover the modal warning.
                    VeltaLiaGlobals.Current.HideSplashScreen()

                    VeltaLiaMessageBox.ShowWarning("It appears as if your network has not been properly initialized." & Chr(13) & Chr(10) &
                                               "Studio needs to get to this path:" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & vbTab & VeltaLiaGlobals.Current.NetworkRootPath(False) & Chr(13) & Chr(10) & Chr(13) & Chr(10) &
                                               "Studio will now try to open this path in Windows Explorer." & Chr(13) & Chr(10) & Chr(13) & Chr(10) &
                                               "If the problem persists, please contact your Network Administrator.", False, "")

                    Try
                        ' Passing a folder path to Process.Start opens it in the shell. Any
                        ' failure is shown to the user and startup continues.
                        Process.Start(VeltaLiaGlobals.Current.NetworkRootPath(False))
                    Catch exc As Exception
                        VeltaLiaMessageBox.ShowError(exc.Message, "", False, "")
                    End Try

                    VeltaLiaGlobals.Current.ShowSplashScreen()
                End If

                VeltaLiaGlobals.Current.LoadIsSeBranchAndCurrencyFields()
                VeltaLiaGlobals.WriteLine("SE Branch Flag Loaded", 0)

                VeltaLiaFormSplashScreen.SetStatusMessage("Logging In User...")

                ' Exactly one login route runs: remote login, presenter mode (skipped for updater
                ' instances), or the normal Windows-identity check. Each reported failure jumps to
                ' ExitMain, so the later steps only run after a route has reported success.
                If VeltaLiaGlobals.Current.IsRemotelyLogin Then
                    If Not ValidateUserForRemoteLogIn(strError) Then
                        VeltaLiaMessageBox.ShowError("Unable to remotely login, there was an error setting up your remote user: " & strError, "", False, "")
                        GoTo ExitMain
                    End If
                ElseIf VeltaLiaGlobals.Current.IniFile.ReadBoolean("Application", "PresenterMode", False) AndAlso Not VeltaLiaGlobals.Current.IsUpdater Then
                    If Not LogInPresenter() Then GoTo ExitMain
                Else
                    If Not ValidateUser() Then GoTo ExitMain
                End If

                VeltaLiaGlobals.WriteLine("User Logged In", 0)
                ' -1 is the default for a missing key and marks the number as not yet cached.
                VeltaLiaGlobals.Current.AccountFamilyNumber = VeltaLiaGlobals.Current.IniFile.ReadInteger("Application", "AccountFamilyNumber", -1)

                If VeltaLiaGlobals.Current.AccountFamilyNumber = -1 Then
                    ' Example: with no key in the ini, ReadInteger returns -1, so the number is
                    ' fetched from the service for the current customer account. On success it is
                    ' written back, and the next launch reads it from the ini and skips the call.
                    ' On failure nothing is cached, so the fetch is tried again next launch.
                    VeltaLiaGlobals.Current.AccountFamilyNumber = VeltaLiaClientSwt.GetAccountFamilyNumber(VeltaLiaGlobals.Current.CurrentCustomerAccountNumber, strError)

                    If strError = String.Empty Then VeltaLiaGlobals.Current.IniFile.WriteEntry("Application", "AccountFamilyNumber", VeltaLiaGlobals.Current.AccountFamilyNumber.ToString())

                    ' strError is shared across the whole of Main. Clearing it here keeps this
                    ' optional failure out of the schema sync call below, which also writes into
                    ' it.
                    strError = String.Empty
                End If

                VeltaLiaGlobals.WriteLine("Account Family stuff done", 0)
                ' IPC is registered before the background updater starts; Shutdown later
                ' unregisters it through SwIpc.UnregisterIpc.
                VeltaLiaIpc.RegisterIpc()
                VeltaLiaGlobals.WriteLine("IPC registered", 0)
                VeltaLiaFormBackgroundUpdater.StartUpdater()

                ' An updater instance stops here, after starting the updater but before the
                ' version, cache and UI work.
                If VeltaLiaGlobals.Current.IsUpdater Then GoTo ExitMain

                VeltaLiaGlobals.WriteLine("Updater Started", 0)

                ' This call records the InstalledVersion key that the updater check at the top of
                ' Main depends on.
                Dim blnNewVersion As Boolean = DoNewVersionOperations()
                VeltaLiaGlobals.WriteLine("New Version Operations done", 0)

                'SE Permissions
                VeltaLiaGlobals.Current.GetLocalClaptonAccount(True)
                VeltaLiaGlobals.WriteLine("Permissions loaded", 0)

                'Checking VeltaLiaGlobals.SqlServerAvailable() will update the status of everything in VeltaLiaGlobals.Current.Connectivity
                VeltaLiaGlobals.WriteLine("Checking Network availability and database versions", 0)
                VeltaLiaFormSplashScreen.SetStatusMessage("Checking Network Availibility...")
                ' A BadSchema status still leads to ValidateVersions, so the version and upgrade
                ' checks run even when the server answered with a mismatched schema.
                If VeltaLiaGlobals.Current.SqlServerAvailable(False) OrElse VeltaLiaGlobals.Current.Connectivity.SqlServerStatus = VeltaLiaConnectivity.ConnectionStatus.BadSchema Then
                    ValidateVersions()
                End If

                VeltaLiaGlobals.WriteLine("Checking Network availablity and database versions - Done", 0)

                VeltaLiaGlobals.WriteLine("Validate version checks done", 0)

                ' A zero size for the local parts cache file triggers a download check from the
                ' company server before the cache connection is set up.
                If SwFile.FileSize(VeltaLiaPz.PzCache.PzCacheLocalFullPath()) = 0 Then
                    VeltaLiaGlobals.WriteLine("Checking for Updates to the Parts Database", 0)
                    VeltaLiaFormSplashScreen.SetStatusMessage("Checking for Updates to the Parts Database...")
                    Dim boolShowUpdateIsReadyMessage As Boolean = False
                    VeltaLiaPz.PzCache.CheckForUpdatesFromCompanyServer(boolShowUpdateIsReadyMessage)
                End If

                ' Sets the default connection used by cache calls that do not pass their own; the
                ' loader thread below passes the same local connection explicitly.
                VeltaLiaPzCacheData.SetDefaultConnection(VeltaLiaPz.PzConnection(PzLocale.PzLocalPartsCache))
                VeltaLiaGlobals.WriteLine("PzCache Initialized", 0)
                ' LocalOnly installs skip the out-of-date warning. The PzUser version check that
                ' follows has no such condition.
                If Not VeltaLiaGlobals.Current.LocalOnly Then VeltaLiaPz.PzCache.WarnIfPzCacheVersionIsOutOfDate()
                VeltaLiaGlobals.WriteLine("PzCache Version Checked", 0)
                VeltaLiaGlobals.WriteLine("Checking for Updates to the Parts Database - Done", 0)

                VeltaLiaFormSplashScreen.SetStatusMessage("Checking PzUser database version compatibility...")
                VeltaLiaPzUser.EnsureLatestDatabaseVersion()
                VeltaLiaGlobals.WriteLine("PzUser Database Version checked", 0)

                ' This transfers schema info from the xml file to the database
                Dim cnSc As SwDbConnection = Server.VeltaLiaDatabase.GetConnection()
                Dim cnLo As SwDbConnection = Server.VeltaLiaDatabase.GetConnection()

                VeltaLiaFormSplashScreen.SetStatusMessage("Checking Management Module Schema...")
                ' Schema sync is skipped for service launches, and whenever the SQL status is
                ' anything other than FullyFunctional. Its messages go to the log, and any error
                ' lands in strError without stopping startup.
                If Not VeltaLiaGlobals.Current.LaunchCommands.LaunchedByService Then
                    If VeltaLiaGlobals.Current.Connectivity.SqlServerStatus = VeltaLiaConnectivity.ConnectionStatus.FullyFunctional Then
                        Dim msgResults As SwMessageCollection = VeltaLiaTzSync.SyncSchemaWithXmlForBuild(cnLo, cnSc, False, False, strError)
                        VeltaLiaGlobals.WriteMessageList(msgResults, 1)
                    End If
                End If

                VeltaLiaGlobals.WriteLine("VeltaLiaTz.Initialize: Check/Create Predefind Groups", 0)
                Dim cnTz As SwDbConnection = Server.VeltaLiaDatabase.GetConnection()
                ' The same connection is passed for both roles of VeltaLiaTzConnections.
                Dim connections As VeltaLiaTzConnections = New VeltaLiaTzConnections(cnTz, cnTz)
                VeltaLiaTz.PredefineCompanyGroupHeaders(connections, "")
                VeltaLiaGlobals.WriteLine("VeltaLiaTz.Initialize: Check/Create Predefind Groups - Done", 0)

                VeltaLiaGlobals.WriteLine("Resources Loaded", 0)
                ' Adjusts stencil paths for this session; AdjustVisioStencilPathsOnExit, called
                ' from Shutdown, is its counterpart.
                AdjustVisioStencilPathsOnLaunch()

                VeltaLiaGlobals.Current.CloseSplashScreen()
            End If
        Catch excpException As Exception
            ' Current is Nothing when the failure happened before VeltaLiaGlobals was created.
            If VeltaLiaGlobals.Current IsNot Nothing Then VeltaLiaGlobals.Current.CloseSplashScreen()
            HandleException(excpException)
            GoTo ExitMain
        End Try

        VeltaLiaGlobals.WriteLine("All done", 0)
        VeltaLiaGlobals.Current.CloseSplashScreen()

        ' The thread waits, then loads the Companies, Parts and PartsEng tables in turn through
        ' InitializeInThread. Later cache calls then find the tables already loaded instead of
        ' loading them on the GUI thread.
        threadLoadPzCache = New System.Threading.Thread(New System.Threading.ThreadStart(
                                             Sub()
                                                 'Moved data loading out of the GUI thread and into a background thread
                                                 Dim intPzCacheLoadDelaySeconds As Integer
                                                 ' Example: a missing key gives 1, and a configured 0
                                                 ' or negative value is raised to 1 by Math.Max, so
                                                 ' the wait is at least 1000 ms; a value of 4 waits
                                                 ' 4000 ms.
                                                 intPzCacheLoadDelaySeconds = VeltaLiaGlobals.Current.IniFile.ReadInteger("Settings", "PzCacheLoadDelaySeconds", 1)
                                                 intPzCacheLoadDelaySeconds = System.Math.Max(intPzCacheLoadDelaySeconds, 1)

                                                 ' Block the thread before trying to connect to the database. We want this thread to yield to other work
                                                 ' happening in the GUI thread.
                                                 Thread.Sleep(intPzCacheLoadDelaySeconds * 1000)

                                                 'Make sure the Data Table Set is set to load from this background thread. If we don't,
                                                 'all subsequent calls to the PzCache that don't request otherwise will block the
                                                 'GUI thread waiting for the table to be loaded.
                                                 VeltaLiaPzCacheData.Companies.InitializeInThread(VeltaLiaPz.PzConnection(PzLocale.PzLocalPartsCache), True, 0)
                                                 VeltaLiaPzCacheData.Parts.InitializeInThread(VeltaLiaPz.PzConnection(PzLocale.PzLocalPartsCache), True, 0)
                                                 VeltaLiaPzCacheData.PartsEng.InitializeInThread(VeltaLiaPz.PzConnection(PzLocale.PzLocalPartsCache), True, 0)

                                                 ' The globals or the main form may be absent when
                                                 ' loading finishes, so the status label is only
                                                 ' touched when both exist. The message stays for
                                                 ' 3000 ms and is then cleared.
                                                 If VeltaLiaGlobals.Current IsNot Nothing AndAlso VeltaLiaGlobals.Current.IStudioForm IsNot Nothing Then
                                                     VeltaLiaGlobals.Current.IStudioForm.SetStatusBackgroundLabel("Loading of Parts Database Cache Complete")
                                                     Thread.Sleep(3000)
                                                     VeltaLiaGlobals.Current.IStudioForm.SetStatusBackgroundLabel(String.Empty)
                                                 End If
                                             End Sub))

        ' A named thread can be told apart in debuggers and thread listings.
        threadLoadPzCache.Name = "Loading Pz Cache"

        ' Allow main form to configure and show the splash screen
        If VeltaLiaGlobals.Current.TrapExceptions Then
            Try
                threadLoadPzCache.Start()
                VeltaLiaGlobals.WriteLine("About to start", 0)
                frmMain.Start()
                ' The handler is attached after frmMain.Start, so an exception raised inside Start
                ' is handled by the surrounding Catch instead.
                AddHandler System.Windows.Forms.Application.ThreadException, AddressOf UnhandledThreadException
                VeltaLiaGlobals.WriteLine("About to run", 0)
                ' Run without a form keeps the message loop alive until Application.Exit or
                ' ExitThread is called, not until a particular window closes; control then falls
                ' through to ExitMain.
                System.Windows.Forms.Application.Run()
            Catch excpException As Exception
                HandleException(excpException)
            End Try
        Else
            threadLoadPzCache.Start()
            frmMain.Start()
            System.Windows.Forms.Application.Run()
        End If

ExitMain:
        ' Every path through Main that does not end inside HandleException ends here. Passing
        ' Nothing means Shutdown does not rethrow and the process ends.
        Shutdown(Nothing)
    End Sub

    ''' <summary>
    ''' Cleanup failures are swallowed so that they cannot block termination. With a non-null
    ''' exception and a service launch, the exception is rethrown to the caller; in every other case
    ''' End terminates the process at once, so callers such as CheckForApplicationUpdates do not
    ''' continue past this call.
    ''' </summary>
    Private Sub Shutdown(exceptionToThrow As Exception)
        Try
            SwIpc.UnregisterIpc()
            ' These three steps share one Try, so an exception in the stencil restore also skips
            ' RemoveDriveMappings.
            AdjustVisioStencilPathsOnExit()
            RemoveDriveMappings()
        Catch
        End Try

        ' Current may be Nothing when startup failed early, and the check keeps LaunchCommands
        ' from being read off it.
        If exceptionToThrow IsNot Nothing AndAlso VeltaLiaGlobals.Current IsNot Nothing AndAlso VeltaLiaGlobals.Current.LaunchCommands.LaunchedByService Then Throw exceptionToThrow
        End
    End Sub

    ''' <summary>
    ''' Gathers the letters mapped in this session and the letters that other running Studio
    ''' instances report through IPC, then removes the subst drives belonging to this process.
    ''' </summary>
    Private Sub RemoveDriveMappings()
        Dim strError As String = String.Empty

        Dim listMappedLetters As List(Of String) = SwDriveMappings.MappedDriveLetters
        Dim listOtherStudioMappings As List(Of String) = VeltaLiaIpc.GetOtherStudioDriveMappings(strError)

        ' A Nothing result from the IPC query skips the filtering loop.
        If listOtherStudioMappings IsNot Nothing Then
            For Each strLetter In listOtherStudioMappings
                If listMappedLetters.Contains(strLetter) Then
                    listMappedLetters.Remove(strLetter)
                End If
            Next

        End If

        SwDriveMappings.RemoveAllSubstDrivesFromThisProcess()
    End Sub

    ''' <summary>
    ''' Only VeltaLiaClaptonStatus.NonExistent counts as a passing result. Example: if the first
    ''' check returns any other status, the license dialog is shown modally and the check is
    ''' repeated with False; NonExistent then gives True and anything else gives False.
    ''' </summary>
    Public Function ValidateLicense() As Boolean
        Dim formClapton As VeltaLiaFormClapton = New VeltaLiaFormClapton()
        formClapton.Initialize()
        ' TestUpdater defaults to True, so the first check passes False unless the ini sets the
        ' key to False.
        Dim testUpdater As Boolean = VeltaLiaGlobals.Current.IniFile.ReadBoolean("Application", "TestUpdater", True)

        If formClapton.CheckLicense(Not testUpdater, "") <> VeltaLiaClaptonStatus.NonExistent Then
            VeltaLiaGlobals.Current.HideSplashScreen()
            formClapton.ShowDialog()
            VeltaLiaGlobals.Current.ShowSplashScreen()
        Else
            Return True
        End If

        'Better check again because the dialog may have updated the registry
        If formClapton.CheckLicense(False, "") <> VeltaLiaClaptonStatus.NonExistent Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' If the updater reports that a shutdown is needed, Shutdown ends the process and this method
    ''' does not return.
    ''' </summary>
    Public Sub CheckForApplicationUpdates(boolAllowDeferment As Boolean)
        Dim updater As VeltaLiaApplicationUpdates = New VeltaLiaApplicationUpdates()
        Dim boolNeedToShutdown As Boolean = False

        updater.CheckForUpdatesAndShowDialogs(boolAllowDeferment, boolNeedToShutdown)

        If boolNeedToShutdown Then Shutdown(Nothing)
    End Sub

    ''' <summary>
    ''' Compares the version recorded in the ini with the running version. Any difference counts as
    ''' a new version, including a first run with no recorded value; the new value is written back
    ''' at once and True is returned. Release notes open only when an earlier version was recorded,
    ''' so a fresh install does not show them.
    ''' </summary>
    Private Function DoNewVersionOperations() As Boolean
        Const SECTION_BACKGROUND_UPDATER As String = "Background Updater"
        Const KEY_INSTALLED_VERSION As String = "InstalledVersion"

        Dim boolNewVersion As Boolean = False
        Dim strLastVersion As String = VeltaLiaGlobals.Current.IniFile.ReadEntry(SECTION_BACKGROUND_UPDATER, KEY_INSTALLED_VERSION, "", False)

        If strLastVersion <> VeltaLiaGlobals.Current.VersionNumber Then
            boolNewVersion = True
            VeltaLiaGlobals.Current.IniFile.WriteEntry(SECTION_BACKGROUND_UPDATER, KEY_INSTALLED_VERSION, VeltaLiaGlobals.Current.VersionNumber)

            If strLastVersion <> String.Empty Then
                SwFile.ShowPdfFile(VeltaLiaGlobals.Current.UserGuidesPath(True) & "Aldenor Studio - Release Notes.pdf")
            End If

            ' On a version change the predefined company groups are also checked; strError
            ' receives any error but is not examined afterwards.
            VeltaLiaGlobals.WriteLine("VeltaLiaTz.Initialize: Check/Create Predefind Groups", 0)
            Dim cnTz As SwDbConnection = Server.VeltaLiaDatabase.GetConnection()
            Dim connections As VeltaLiaTzConnections = New VeltaLiaTzConnections(cnTz, cnTz)
            Dim strError As String = ""
            VeltaLiaTz.PredefineCompanyGroupHeaders(connections, strError)
            VeltaLiaGlobals.WriteLine("VeltaLiaTz.Initialize: Check/Create Predefind Groups. Done", 0)
        End If

        Return boolNewVersion
    End Function

    ''' <summary>
    ''' Reads the database version and the last compatible server version, then follows one of three
    ''' paths: report the lookup error, accept the known version silently, or try an automatic
    ''' upgrade and fall back to warnings. The paths that do not exit early end with the final
    ''' ShowError of strMessage and then reshow the splash.
    ''' </summary>
    Public Sub ValidateVersions()
        Dim verDatabase As Version = Nothing
        Dim verXmlLastCompatibleServerVersion As Version = Nothing
        Dim strMessage As String = String.Empty

        strMessage = Server.VeltaLiaDatabase.GetDatabaseVersionInfo(verDatabase, verXmlLastCompatibleServerVersion)

        ' A non-empty message from the version lookup skips every version test and goes straight
        ' to the ShowError at the end, which displays it.
        If strMessage <> String.Empty Then
        ElseIf "1.1.22" = verDatabase.ToString(3) Then
            Exit Sub
        Else
            Dim boolUpgraded As Boolean
            ' An automatic upgrade is tried first; when it reports success, the method returns
            ' without showing any dialog.
            Dim msgList As SwMessageCollection = Server.VeltaLiaDatabase.UpgradeServerToLatestIfPossible(VeltaLiaGlobals.Current.SqlServerConnectionString, VeltaLiaGlobals.Current.NetworkLogPath(), boolUpgraded)

            VeltaLiaGlobals.WriteMessageList(msgList, 0)

            If boolUpgraded Then Exit Sub

            ' Version comparison goes component by component. For example 4.0.500 compared with
            ' 4.0.499 is greater and shows the incompatibility message, while 4.0.499 itself does
            ' not.
            If verXmlLastCompatibleServerVersion.CompareTo(New Version("4.0.499")) > 0 Then
                VeltaLiaGlobals.Current.HideSplashScreen()

                VeltaLiaMessageBox.ShowError("That database has been upgraded and is no longer compatible with the current version of Aldenor Studio." & Chr(13) & Chr(10) & Chr(13) & Chr(10) &
                                         "To continue working with projects from the network, " & VeltaLiaGlobals.Current.ApplicationTitle & " has to be upgraded to at least version " &
                                         verXmlLastCompatibleServerVersion.ToString() & ". Until then, " & VeltaLiaGlobals.Current.ApplicationTitle & " will operate in Disconnected Mode.", "", False, "")
            End If

            ' Example: a database at 1.0.9 compares below 1.1.1. IT admins are then offered the
            ' server configuration dialog, and other users are told to contact an administrator.
            If verDatabase.CompareTo(New Version("1.1.1")) < 0 Then
                If VeltaLiaGlobals.Current.CurrentUser.IsITAdmin.Value() Then
                    VeltaLiaGlobals.Current.HideSplashScreen()

                    Dim msgResult As DialogResult = VeltaLiaMessageBox.ShowConfirmMessage(VeltaLiaGlobals.Current.ApplicationTitle & " has been upgraded to a new version, " & _
                                                        "but the Database is no longer compatible with this version and needs to be upgraded. Until the Database " & _
                                                        "has been upgraded Aldenor Studio will operate in Disconnected Mode." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                                                        "As an Administrator, you have the rights to upgrade the Database. Do you want to do so now?",
                                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, False, "")

                    If msgResult = System.Windows.Forms.DialogResult.Yes Then
                        Dim dialog As VeltaLiaFormServerConfiguration = New VeltaLiaFormServerConfiguration()
                        dialog.Initialize(True)
                        dialog.ShowDialog()
                        ' Re-evaluates availability after the dialog closes, so the connectivity
                        ' state reflects whatever the dialog changed.
                        VeltaLiaGlobals.Current.SqlServerAvailable(True)
                    End If
                Else
                    VeltaLiaGlobals.Current.HideSplashScreen()

                    VeltaLiaMessageBox.ShowError(VeltaLiaGlobals.Current.ApplicationTitle & " has been upgraded to a new version, " & _
                                                             "but the Database is no longer compatible with the current version and needs to be upgraded." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                                                             "Please contact your administrator to perform the Database upgrade." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                                                             "Until the Database has been upgraded " & VeltaLiaGlobals.Current.ApplicationTitle & " will operate in Disconnected mode.", "", False, "")
                End If
            End If
        End If

        VeltaLiaMessageBox.ShowError(strMessage, "", False, "")
        VeltaLiaGlobals.Current.ShowSplashScreen()
    End Sub

    ''' <summary>
    ''' Tries in order: an already set CurrentUser, the Windows account name in the user list, the
    ''' locally registered user number, and finally an interactive login form. Returns False when
    ''' the local account fails to load or when the login form is cancelled.
    ''' </summary>
    Public Function ValidateUser() As Boolean
        If VeltaLiaGlobals.Current.CurrentUser IsNot Nothing Then Return True

        Dim objIdentity As WindowsIdentity = WindowsIdentity.GetCurrent()
        ' The lookup key is the part of the Windows identity name that FileSpecFileName returns,
        ' lowercased.
        Dim strUserName As String = SwFile.FileSpecFileName(objIdentity.Name).ToLower()
        Dim userInList As VeltaLiaUserNode = VeltaLiaGlobals.Current.UserList.FindByUserName(strUserName)

        If userInList IsNot Nothing Then
            VeltaLiaGlobals.Current.CurrentUser = userInList
            Return True
        End If

        VeltaLiaGlobals.Current.CurrentUser = Nothing
        Dim account As VeltaLiaClaptonAccount = New VeltaLiaClaptonAccount()
        Dim strError As String = account.LoadLocally()

        ' Besides an empty result, the code R38CE is also accepted as a successful local load. Any
        ' other error fails the login without showing a form.
        If strError <> String.Empty AndAlso strError <> "R38CE" Then Return False

        'If locally the account is registered then match it to the user information
        'that we have in the local User List.
        Dim user As VeltaLiaUserNode = VeltaLiaGlobals.Current.UserList.FindByCustomerUserNumber(account.RegisteredUserNumber)

        If user Is Nothing Then
            VeltaLiaGlobals.Current.HideSplashScreen()

            'NOTE: we show a login form so that the user details are updated.
            Dim form As VeltaLiaFormSwtLogin = New VeltaLiaFormSwtLogin()
            form.Initialize(False, "~~~", "~~~")

            If form.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                user = form.User
                VeltaLiaGlobals.Current.CurrentUser = user
                ' The user returned by the form is made current first, then replaced by the
                ' matching list node when one exists, so the current user ends up as the node held
                ' in the list.
                userInList = VeltaLiaGlobals.Current.UserList.FindByCustomerUserNumber(user.CustomerUserNumber.Value)

                If userInList Is Nothing Then
                    'This must be a new user, add it to the list.
                    VeltaLiaGlobals.Current.UserList.Add(user)

                    'Since List is a IList we need to save it manually, the change will not trigger
                    'the save automatically.
                    VeltaLiaGlobals.Current.UserList.SaveToEncryptedXml(False)
                Else
                    VeltaLiaGlobals.Current.CurrentUser = userInList
                End If

                Return True
            End If

            ' Reached only when the login form is cancelled; the splash is restored before False
            ' is returned.
            VeltaLiaGlobals.Current.ShowSplashScreen()
        Else
            VeltaLiaGlobals.Current.CurrentUser = user
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Given a remote login this method will ensure that a user node that matches with the customer number and account
    ''' is added to the userlist and marked as the current user.
    ''' </summary>
    ''' <param name="strError"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidateUserForRemoteLogIn(ByRef strError As String) As Boolean
        ' Uses the same local account load and the same R38CE acceptance as ValidateUser.
        ' LocalOnly installs fetch the user from the service. Networked installs look the user up
        ' in the list and, when it is absent, create it through the user manager and reload the
        ' whole list.
        Dim account As VeltaLiaClaptonAccount = New VeltaLiaClaptonAccount()
        strError = account.LoadLocally()

        If strError = String.Empty OrElse strError = "R38CE" Then
            'Search for the user in the remote account
            Dim user As VeltaLiaUserNode = Nothing

            If VeltaLiaGlobals.Current.LocalOnly Then
                user = VeltaLiaClientSwt.GetUser(account.RegisteredUserNumber, account.CustomerAccountNumber, strError)

                If strError <> String.Empty Then Return False
            Else
                'If the account is not a local one and the user belongs to the customer account make sure
                'that the Id matches.
                user = VeltaLiaGlobals.Current.UserList.FindByCustomerUserNumber(account.RegisteredUserNumber)

                'If the user is not there then add the user to the customer account users with the user number.
                If user Is Nothing Then
                    ' AddRemoteUser returns 0 on failure. Any other value is the new user id,
                    ' which is looked up after the full user list has been reloaded.
                    Dim intNewUserId As Integer = VeltaLiaUserManager.AddRemoteUser(account.RegisteredUserNumber, account.CustomerAccountNumber, strError)

                    If intNewUserId = 0 Then
                        strError = "Unable to add user: " & strError
                        Return False
                    Else
                        VeltaLiaGlobals.Current.UserList = VeltaLiaUserManager.GetUserList("", Nothing)
                        user = VeltaLiaGlobals.Current.UserList.FindByUserId(intNewUserId)
                    End If
                End If
            End If

            VeltaLiaGlobals.Current.CurrentUser = user
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Presenter mode always shows the login form, and the chosen user must already exist in the
    ''' local list by customer user number. On cancel the splash stays hidden and False is returned,
    ''' which makes Main exit.
    ''' </summary>
    Private Function LogInPresenter() As Boolean
        Dim form As VeltaLiaFormSwtLogin = New VeltaLiaFormSwtLogin()
        form.Initialize(False, "~~~", "~~~")
        VeltaLiaGlobals.Current.HideSplashScreen()

        If form.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            VeltaLiaGlobals.Current.ShowSplashScreen()
            Dim userInList As VeltaLiaUserNode = VeltaLiaGlobals.Current.UserList.FindByCustomerUserNumber(form.User.CustomerUserNumber.Value)

            'This should never happen
            If userInList Is Nothing Then
                VeltaLiaMessageBox.ShowError("User number " & form.User.CustomerUserNumber.Value & " was not found in the userlist.", "", False, "")
                Return False
            Else
                VeltaLiaGlobals.Current.CurrentUser = userInList
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Windows Forms raises ThreadException for unhandled exceptions on the UI thread; this sends
    ''' them down the same path as startup failures.
    ''' </summary>
    Public Sub UnhandledThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        HandleException(e.Exception)
    End Sub

    ''' <summary>
    ''' A VeltaLiaStudioServiceException skips the dump, the error report and the error form. Any
    ''' other exception is written to CoreDump.txt in the config path and sent through
    ''' LogUnhandledException; the error form is shown unless the launch came from the service.
    ''' These steps need VeltaLiaGlobals.Current, so failures that happen before it exists go
    ''' straight to Shutdown.
    ''' </summary>
    Public Sub HandleException(ByVal ex As Exception)
        Dim strErrorEmailingException As String = String.Empty

        ' IsSameClassOrSubclass lets subclasses of the service exception skip the dump as well.
        If Not SwType.IsSameClassOrSubclass(ex, GetType(VeltaLiaStudioServiceException)) Then
            Dim errorSb As StringBuilder = New StringBuilder()

            errorSb.AppendLine("Core Dumped on " & Now.ToString())
            errorSb.AppendLine()
            errorSb.AppendLine(ex.Message)
            errorSb.AppendLine()
            errorSb.AppendLine(ex.StackTrace)
            errorSb.AppendLine()

            If VeltaLiaGlobals.Current IsNot Nothing Then
                SwFile.FileWriteAll(VeltaLiaGlobals.Current.ConfigPath(True) & "CoreDump.txt", errorSb.ToString)
                VeltaLiaClientSwt.LogUnhandledException(errorSb.ToString, strErrorEmailingException)

                If Not VeltaLiaGlobals.Current.LaunchCommands.LaunchedByService Then frmApplicationException.ShowForm()
            End If
        End If


        ' Shutdown either rethrows ex to a service caller or ends the process.
        Shutdown(ex)

        Try
            System.Windows.Forms.Application.Exit()
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Begins with a chain of early exits: the opt-out key, a remote login, no network, a network
    ''' slower than Fast, or an empty PDF path each return without doing anything. After that it may
    ''' force a folder migration, clears two ini keys, honours the check-after date, and shows the
    ''' sync dialog when the sync object reports that a download should be offered.
    ''' </summary>
    Private Sub CheckForPdfUpdates()
        Dim strErrorMessage As String = String.Empty

        Const SECTION_PDF_FILES As String = "PdfFiles"
        Const KEY_DONT_EVER_CHECK As String = "DontEverCheck"
        Const KEY_AUTO_UPDATE_CHECK_FREQUENCY As String = "AutoUpdateCheckFrequency"
        Const KEY_AUTO_UPDATE_LAST_CHECK As String = "AutoUpdateLastCheck"
        Const KEY_AUTO_UPDATE_CHECK_AFTER As String = "AutoUpdateCheckAfter"
        Dim dteCheckAfter As Date
        Dim synch As VeltaLiaFormPzPdfFileSychToCompanyServer

        ' Don't check for PDF Updates if either our user or the Customer doesn't want them
        If VeltaLiaGlobals.Current.IniFile.ReadBoolean(SECTION_PDF_FILES, KEY_DONT_EVER_CHECK, False) Then Exit Sub

        ' Don't try to check for PDF updates if we are not connected to the company server
        If VeltaLiaGlobals.Current.IsRemotelyLogin Then Exit Sub
        If Not VeltaLiaGlobals.Current.NetworkAvailable(False) Then Exit Sub
        If VeltaLiaGlobals.Current.CurrentNetworkQuality <> VeltaLiaGlobals.NetworkQuality.Fast Then Exit Sub

        ' If the getters return null it could mean that we are on Beta and the keys should be
        ' turned off.
        If VeltaLiaGlobals.Current.PdfFilesPath(True) = String.Empty Then Exit Sub

        ' Force a migration if we are on an old version of the PDF Drawing Folder
        If VeltaLiaFormPzPdfFileMigrateFolderV322.IsMigrationNeeded() Then
            Dim form As VeltaLiaFormPzPdfFileMigrateFolderV322 = New VeltaLiaFormPzPdfFileMigrateFolderV322()

            ' The migration dialog is shown only when Initialize succeeds. The form is disposed
            ' afterwards, because a form shown with ShowDialog is not disposed when it closes.
            If form.Initialize(strErrorMessage) Then
                VeltaLiaGlobals.Current.HideSplashScreen()
                form.ShowDialog()
                VeltaLiaGlobals.Current.ShowSplashScreen()
                form.Dispose()
            End If
        End If

        ' Clear out the AutoUpdate settings fields if they are present for some reason
        VeltaLiaGlobals.Current.IniFile.WriteEntry(SECTION_PDF_FILES, KEY_AUTO_UPDATE_CHECK_FREQUENCY, String.Empty)
        VeltaLiaGlobals.Current.IniFile.WriteEntry(SECTION_PDF_FILES, KEY_AUTO_UPDATE_LAST_CHECK, String.Empty)

        ' Check if it is too soon since the last check to automatically Offer Download
        dteCheckAfter = VeltaLiaGlobals.Current.IniFile.ReadDate(SECTION_PDF_FILES, KEY_AUTO_UPDATE_CHECK_AFTER, SwDate.EmptyDate()).Date
        ' ReadDate(...).Date drops the time part. Example: a stored check-after date of tomorrow
        ' compares greater than Now and skips the sync. A stored date of today means midnight,
        ' which is already before Now, so the sync proceeds.
        If Not SwDate.IsEmptyDate(dteCheckAfter) AndAlso System.DateTime.Compare(dteCheckAfter, Now) > 0 Then GoTo ShowMessageAndExit

        ' Kick off the update process
        synch = New VeltaLiaFormPzPdfFileSychToCompanyServer()
        ' A non-empty result from Initialize stops the sync and jumps to the message block.
        strErrorMessage = synch.Initialize(VeltaLiaGlobals.Current.PdfFilesPath(True), VeltaLiaGlobals.Current.LocalOnly, True)
        If strErrorMessage <> String.Empty Then GoTo ShowMessageAndExit

        ' But don't try again for a shortenned frequency, regardless of the outcome
        VeltaLiaGlobals.Current.IniFile.WriteEntry(SECTION_PDF_FILES, KEY_AUTO_UPDATE_CHECK_AFTER, String.Empty)

        If synch.NeedToOfferDownload Then
            VeltaLiaGlobals.Current.HideSplashScreen()
            synch.ShowDialog()
            VeltaLiaGlobals.Current.ShowSplashScreen()
        End If

' Reached after a sync as well as on errors; strErrorMessage holds whatever the last step left in
' it.
ShowMessageAndExit:
        VeltaLiaGlobals.Current.HideSplashScreen()
        VeltaLiaMessageBox.ShowError(strErrorMessage, "", False, "")
        VeltaLiaGlobals.Current.ShowSplashScreen()
    End Sub

    ''' <summary>
    ''' Copies each resource category from its server path to its local path through
    ''' CopyUpdatedDistributionFiles. The categories are reports, estimate models, custom templates,
    ''' the system library, stencils, Project Builder resources when HasModuleProjectBuilder is set,
    ''' and Prometheus files. Each call overwrites strError, so a failure in one category does not
    ''' stop the next one.
    ''' </summary>
    Private Sub CheckForUpdatesFromDistributionFolder()
        ' Copy any static files out of the distribution directory to the local folders
        Dim strError As String = String.Empty
        Dim tStart As Date
        Dim tEnd As Date

        ' Never try to sync from the later structure if remotely connected
        If VeltaLiaGlobals.Current.IsRemotelyLogin Then Exit Sub
        ' The start time is taken before the network checks; the elapsed time logged at the end
        ' covers all the copies.
        tStart = Now

        If VeltaLiaGlobals.Current.NetworkAvailable(False) = False Then Exit Sub
        If VeltaLiaGlobals.Current.CurrentNetworkQuality <> VeltaLiaGlobals.NetworkQuality.Fast Then Exit Sub

        ' Reports
        Dim strPathSource As String = VeltaLiaGlobals.Current.ReportsServerPath(True)
        Dim strPathDest As String = VeltaLiaGlobals.Current.ReportsPath(False)
        Dim subfolder As String

        strError = CopyUpdatedDistributionFiles(strPathSource, strPathDest, True, "Report")

        ' Make sure that all the subfolders exist
        For Each subfolder In VeltaLiaGlobals.Current.ReportsSubFolders()
            SwDirectory.DirectoryEnsureExists(strPathSource & subfolder)
        Next

        ' Estimate Models
        strPathSource = VeltaLiaGlobals.Current.EstimateModelServerPath(True)
        strPathDest = VeltaLiaGlobals.Current.EstimateModelPath(True)
        strError = CopyUpdatedDistributionFiles(strPathSource, strPathDest, True, "Estimate Template")

        ' Custom Templates
        strPathSource = VeltaLiaGlobals.Current.CustomTemplatesServerPath(True)
        strPathDest = VeltaLiaGlobals.Current.CustomTemplatesPath(True)
        strError = CopyUpdatedDistributionFiles(strPathSource, strPathDest, True, "Custom Template")

        ' System Library
        strPathSource = VeltaLiaGlobals.Current.SystemLibraryServerPath(True)
        strPathDest = VeltaLiaGlobals.Current.SystemLibraryPath(True)
        strError = CopyUpdatedDistributionFiles(strPathSource, strPathDest, True, "System Library")

        ' Stencils
        Dim strMyDocumentsFolder As String = SwFile.GetMyDocumentsFolder(String.Empty, True)

        ' Stencils go into the My Shapes folder under My Documents, and are skipped when that
        ' folder cannot be found.
        If strMyDocumentsFolder <> String.Empty Then
            strPathSource = VeltaLiaGlobals.Current.DsStencilsServerPath(True)
            strPathDest = strMyDocumentsFolder & "My Shapes"
            strError = CopyUpdatedDistributionFiles(strPathSource, strPathDest, True, VeltaLiaGlobals.Current.DsModuleTitle & " Stencils")
        End If

        ' Project Builder Resources
        If VeltaLiaGlobals.Current.HasModuleProjectBuilder Then
            strPathSource = VeltaLiaGlobals.Current.ProjectBuiderServerPath(True)
            strPathDest = VeltaLiaGlobals.Current.ProjectBuilderPath(True)
            strError = CopyUpdatedDistributionFiles(strPathSource, strPathDest, True, "PB Resource")
        End If

        ' Prometheus stuff
        strPathSource = VeltaLiaGlobals.Current.PrometheusServerPath(True)
        strPathDest = VeltaLiaGlobals.Current.PrometheusLocalPath(True)
        strError = CopyUpdatedDistributionFiles(strPathSource, strPathDest, True, "Prometheus")

        tEnd = Now
        VeltaLiaGlobals.WriteLine("Time to update Distribution folder: " & (tEnd - tStart).TotalSeconds.ToString("F2") & " seconds", 0)
    End Sub

    ''' <summary>
    ''' Copies newer files from source to destination, optionally through every subfolder, and
    ''' returns the first error or an empty string. Before copying, a Recall.txt in the source
    ''' folder deletes the listed files from the destination, so recalled files are removed even
    ''' when no newer copy exists.
    ''' </summary>
    Private Function CopyUpdatedDistributionFiles(strPathSource As String, strPathDest As String, boolRecurse As Boolean, strFileType As String) As String
        Dim strError As String = String.Empty
        Dim strFullPathSource As String
        Dim strFullPathDest As String
        Dim col As List(Of String)

        ' Both folders are created if missing; a failure on the destination jumps straight to the
        ' error block with its message.
        strError = SwDirectory.DirectoryEnsureExists(strPathDest)

        If strError <> String.Empty Then GoTo ShowErrorAndExit
        If SwDirectory.DirectoryEnsureExists(strPathSource) <> String.Empty Then GoTo ShowErrorAndExit

        ' Each recursion level checks its own source folder for Recall.txt, so a recall list
        ' applies only to the destination folder that matches that level.
        Dim strRecall As String = SwFile.FileSpecWithTrailingSlash(strPathSource) & "Recall.txt"

        If SwFile.FileExists(strRecall) Then DeleteRecalledFiles(strPathDest, strRecall)

        col = SwDirectory.DirectoryGetFilesAsList(strPathSource, "", "")

        For Each strFullPathSource In col
            strFullPathDest = SwFile.FileSpecWithTrailingSlash(strPathDest) & SwFile.FileSpecFileName(strFullPathSource)

            ' Copies only when the destination is older than the source. Example: a source written
            ' at 10:00 and a destination written at 09:00 compare below zero and the file is
            ' copied; destinations with the same or a newer time are left alone.
            If SwFile.FileCompareLastWriteTime(strFullPathDest, strFullPathSource) < 0 Then

                ' The status text is set only while a splash screen form exists.
                If VeltaLiaGlobals.Current.SplashScreenForm IsNot Nothing Then
                    VeltaLiaFormSplashScreen.SetStatusMessage("Downloading updated " & strFileType & " '" & SwFile.FileSpecFileName(strFullPathSource) & "'...")
                End If

                strError = SwFile.FileCopy(strFullPathSource, strFullPathDest, True)

                ' The first failed copy stops the whole call, leaving the remaining files and
                ' subfolders for a later run.
                If strError <> "" Then
                    strError = "Unable to copy file '" & strFullPathSource & "': " & strError
                    GoTo ShowErrorAndExit
                End If
            End If

        Next

        ' If we need to Recurse, get the list of directories within the file and recurse with them
        If boolRecurse Then

            Dim listSourceDirectories As String()
            listSourceDirectories = SwDirectory.DirectoryGetDirectories(strPathSource)

            If listSourceDirectories IsNot Nothing Then
                For Each strPathSourceNext As String In listSourceDirectories
                    ' Each source subfolder maps to a destination folder of the same name and
                    ' keeps the same file-type label. The loop stops at the first subfolder that
                    ' returns an error.
                    strError = CopyUpdatedDistributionFiles(strPathSourceNext, strPathDest & "\" & SwFile.FileSpecFileName(strPathSourceNext), boolRecurse, strFileType)
                    If strError <> "" Then Exit For
                Next
            End If
        End If

' Also reached on success. The message box is shown only in developer mode, and the error text is
' returned either way.
ShowErrorAndExit:
        If VeltaLiaGlobals.Current.DeveloperMode Then VeltaLiaMessageBox.ShowError(strError, "Error Copying Updated Resource Files", False, "")
        Return strError
    End Function

    ''' <summary>
    ''' Reads the recall list and deletes each named file from the destination folder. Only an error
    ''' from reading the list is returned; delete results are not reported.
    ''' </summary>
    Private Function DeleteRecalledFiles(ByVal strPathDest As String, ByVal strRecallListFullPath As String) As String
        'Never recall personal files
        Dim strError As String = String.Empty
        Dim strList As String = SwFile.FileReadAll(strRecallListFullPath, strError)

        If strError <> String.Empty Then
            Return strError
        End If

        ' Names may be separated by CRLF, semicolons or commas, and empty entries are dropped.
        ' Example: 'a.rpt;b.rpt' on one line and 'sub\c.rpt' on the next yield three names, and
        ' the third is skipped below because it contains a slash.
        Dim strFileNames As List(Of String) = SwString.StrSplitToList(strList, {vbCrLf, ";", ","}, Nothing, StringSplitOptions.RemoveEmptyEntries, True)
        Dim strFullPath As String

        For Each strFileName In strFileNames
            ' Quicly check for full paths and don't recognize
            If strFileName.Contains("\") OrElse strFileName.Contains("/") Then
                Continue For
            End If

            ' Only bare file names get this far, so deletions stay inside strPathDest itself.
            strFullPath = SwFile.FileSpecWithTrailingSlash(strPathDest) & strFileName

            If SwFile.FileExists(strFullPath) Then
                ' Read-only is cleared first, because a delete fails on a read-only file.
                SwFile.FileSetReadOnly(strFullPath, False)
                SwFile.FileDelete(strFullPath, False, "")
            End If
        Next

        Return strError
    End Function

    ''' <summary>
    ''' Runs on every interactive launch and pairs with AdjustVisioStencilPathsOnExit, which
    ''' Shutdown calls. Both read the DontHideStencils key on their own, so WPT stencil paths are
    ''' extracted here and restored on exit only while that key is False.
    ''' </summary>
    Public Sub AdjustVisioStencilPathsOnLaunch()
        Dim boolDontHideStencils As Boolean = VeltaLiaGlobals.Current.IniFile.ReadBoolean("WorkPlace Tech", "DontHideStencils", False)

        VeltaLiaFormSplashScreen.SetStatusMessage("Updating Visio Stencil Paths...")

        ' Update the path to the latest Stencils
        If VeltaLiaGlobals.Current.HasModuleDs Then VeltaLiaDsVisioDrawing.UpdateVisioStencilPathForDs()

        ' Remove the Stencil path for now. If WPT really is launched for this drawing, this path will be put back
        ' when the drawing is opened.
        SwVisioApplication.RemoveStencilPathFromList(VeltaLiaGlobals.Current.ProjectBuilderPath(True))

        ' Remove the stencil paths for WorkPlace Tech
        If Not boolDontHideStencils Then VeltaLiaWorkPlaceTechController.ExtractWptStencilPathsFromVisio()
    End Sub

    Public Sub AdjustVisioStencilPathsOnExit()
        Dim boolDontHideStencils As Boolean = VeltaLiaGlobals.Current.IniFile.ReadBoolean("WorkPlace Tech", "DontHideStencils", False)

        ' Restore the stencil paths for WorkPlace Tech
        If Not boolDontHideStencils Then VeltaLiaWorkPlaceTechController.RestoreWptStencilPathsToVisio()
    End Sub

    ''' <summary>
    ''' Copies every .vss file in the stencil root into the Visio 2010 subfolder when the Page Add
    ''' Ins stencil there is under 100000 bytes. Example: a 40000-byte copy triggers a full recopy
    ''' with overwrite, while a 250000-byte copy leaves the subfolder untouched. Only the error from
    ''' listing the root is returned; the results of the individual copies are ignored.
    ''' </summary>
    Public Function CopyDsStencilsToSecondaryFolder() As String
        'SE drawings do not render properly when they are open and printing. It all has to do with how
        'they are named in the stencils folder. If they are in the root of the folder, they work fine.
        'If the size of the Page Add Ins stencil in the subfolder is too small, we copy the files again.
        Const SUBFOLDER As String = "Visio 2010\"
        Dim strError As String = String.Empty
        Dim strList As List(Of String)

        Dim strStartPath As String = VeltaLiaGlobals.Current.DsStencilsPath(True)
        Dim strStartPageInsPath As String = VeltaLiaGlobals.Current.DsStencilsPath(True) & SUBFOLDER
        SwDirectory.DirectoryEnsureExists(strStartPageInsPath)

        Dim strPageAddInsPath As String = strStartPageInsPath & "Page Add Ins.vss"

        If SwFile.FileSize(strPageAddInsPath) < 100000 Then
            strList = SwDirectory.DirectoryGetFilesAsList(strStartPath, "*.vss", strError)

            For Each strSourcePath In strList
                Dim strDestPath As String = strStartPageInsPath & SwFile.FileSpecFileName(strSourcePath)
                SwFile.FileCopy(strSourcePath, strDestPath, True)
            Next

        End If

        Return strError
    End Function

    ''' <summary>
    ''' Deletes one stencil file by name from the stencil path; the result of FileDelete is not
    ''' checked.
    ''' </summary>
    Private Sub RemoveOldRenamedStencils()
        'Part Of the Renaming of the Stencil files - a number of Stencils, some of which we
        '   don't even use were deleted. However, the users computers have a number of these
        '   files in their My Shapes Directory. We want to remove them as they confuse the
        '   Bom Wizard.
        'SE Struxureware.vss - part of a re-name in V2.3.0 of the SE Stencils.

        'Get The Existing Directory From the Registry
        Dim strStencilPath As String = VeltaLiaGlobals.Current.DsStencilsPath(True)
        Dim strFullPath As String = strStencilPath & "SE Struxureware.vss"

        SwFile.FileDelete(strFullPath, False, "")
    End Sub

    ''' <summary>
    ''' Files the launched email against every graph node whose alias list contains the requested
    ''' alias exactly. Errors are collected in strError and thrown once, at the end.
    ''' </summary>
    Private Sub ProcessEmail()
        Dim strError As String = String.Empty

        ' Read incoming data if any.
        Dim dtAliases As DataTable = GetAliasTable(strError)

        If strError <> String.Empty Then
            strError = "Error while obtaining the alias table: " & strError
            GoTo Shutdown
        End If

        Dim boolFoundNode As Boolean = False
        ' One email can be filed to several nodes. Each matching row gets its own upload, and the
        ' first failure stops the remaining rows.
        Dim recs As List(Of DataRow) = GetMatchingAliasRecords(VeltaLiaGlobals.Current.LaunchCommands.NodeAlias, dtAliases)

        For Each row As DataRow In recs
            boolFoundNode = True
            Dim intNodeId As Integer = SwDataRow.GetIntegerValue(row, "NodeId", 0, 0)
            Dim intProjectId As Integer = SwDataRow.GetIntegerValue(row, "ProjectId", 0, 0)

            ' Add the email to the project
            AddEmailToProject(intNodeId, intProjectId, strError)

            If strError <> String.Empty Then
                strError = "Could not add email to project, the following error has occurred: " & strError
                GoTo Shutdown
            End If
        Next

        ' No matching rows means the alias was not found; the service error string for a
        ' mismatched alias becomes the thrown message.
        If Not boolFoundNode Then
            strError = VeltaLiaServiceError.BuildServiceErrorStringForMismatchedAlias(VeltaLiaGlobals.Current.LaunchCommands.NodeAlias)
            GoTo Shutdown
        End If

        ' If dxSolution doesn't intercept the errors then display/log them here
Shutdown:

        ' Shutdown here is a local label, not the module's Shutdown method; reaching it only
        ' decides whether to throw.
        If strError <> String.Empty Then Throw New VeltaLiaStudioServiceException(strError)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Loads the email file named in the launch commands and uploads it to the given node and
    ''' project. Exceptions are turned into strError, so ProcessEmail handles them like upload
    ''' errors. The file is loaded again for every matching row.
    ''' </summary>
    Private Sub AddEmailToProject(ByVal intNodeId As Integer, ByVal intProjectId As Integer, ByRef strError As String)
        Dim msg As SwEmailMessage
        Dim client As VeltaLiaNetworkDataTransfer

        Try
            Dim strFullPath As String = VeltaLiaGlobals.Current.LaunchCommands.EmailFilePath
            msg = SwEmailMessage.LoadEmail(strFullPath, String.Empty)
            client = New VeltaLiaNetworkDataTransfer
            strError = client.UploadEmail(msg, intNodeId, intProjectId)
        Catch exc As Exception
            strError = exc.Message
        End Try
    End Sub

    ''' <summary>
    ''' Loads every alias row plus an extra lowercase AliasLower column, which
    ''' GetMatchingAliasRecords filters on. Returns Nothing and sets strError when the query fails.
    ''' </summary>
    Private Function GetAliasTable(ByRef strError As String) As DataTable
        Dim dtAliases As DataTable
        Dim cn As SwDbConnection = Server.VeltaLiaDatabase.GetConnection()
        Dim strSql As String = "SELECT *, Lower(Alias) as AliasLower FROM VeltaLiaGraphNodeAliases"

        dtAliases = cn.ExecuteDataTable(strSql, "VeltaLiaEmailAliases", strError)

        If strError <> String.Empty Then
            Return Nothing
        End If

        Return dtAliases
    End Function

    ''' <summary>
    ''' Matches in two stages. A DataView LIKE filter keeps rows whose lowercase alias text contains
    ''' the alias anywhere; then each row's list is split on ';' and ',', trimmed and compared
    ''' exactly. Example: for alias 'Ops', a row 'sales; ops,support' matches through ' ops' after
    ''' trimming, while a row 'opsx' passes the LIKE filter but is dropped. A row is added at most
    ''' once because of the Exit For.
    ''' </summary>
    Private Function GetMatchingAliasRecords(ByVal strAlias As String, ByVal dtAliases As DataTable) As List(Of DataRow)
        'If the alias has multiple aliases in it, separate it into the multiple possibilites
        Dim listMatchingRecords As List(Of DataRow) = New List(Of DataRow)
        Dim strLowerCaseAlias As String = strAlias.ToLower()
        Dim view1 As DataView = New DataView(dtAliases)

        view1.RowFilter = "AliasLower LIKE " & SwString.StrSql("%" & strLowerCaseAlias & "%")

        For Each rowView As DataRowView In view1
            Dim row As DataRow = rowView.Row
            Dim strAliases As String = SwDataRow.GetStringValue(row, "AliasLower", "", "")
            Dim astrPossibles As String() = strAliases.Split(New Char() {";"c, ","c})

            For Each strCompare As String In astrPossibles
                If strCompare.Trim() = strLowerCaseAlias Then
                    listMatchingRecords.Add(row)
                    Exit For
                End If
            Next
        Next

        Return listMatchingRecords
    End Function
End Module
