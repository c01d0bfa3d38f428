' Holds the settings and state that one process shares, with the instance reached through the
' shared Current property. A host constructs it, then calls InitializeCommon (every host) or
' Initialize (Studio start), which read the local ini beside the program, create the config
' folder, load any launch command files from the arguments, and fetch the server's user list.
' Folder paths come from two roots: the file server root, read from site.ini beside the program,
' and the user's local application data folder. Most settings are read from the ini file on every
' access rather than cached, and the setters write to it at once. Network availability goes
' through Connectivity, which SetNetworkRoot and SetSqlConnectionString reset after changing what
' it checks.
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.UI.Clapton
Imports Aldenor.Qt.Node.Projects

''' <summary>
''' The one set of settings and state a Studio process (or the service, or a drawing) shares.
''' Local settings come from "Aldenor Studio.ini" beside the program; the file server root from
''' "site.ini" beside the program; the SQL Server connection string from "site.ini" in the file
''' server root, or the company's that a service launch file names.
''' </summary>
Public Class VeltaLiaGlobals
    Inherits SwApplicationGlobals

    Public Const INI_FILE_NAME As String = "Aldenor Studio.ini"
    ''' <summary>
    ''' The same file name is used twice: the site.ini beside the program holds the file server
    ''' root, and the site.ini inside that root holds the database connection string and site
    ''' settings.
    ''' </summary>
    Public Const SITE_INI_FILE_NAME As String = "site.ini"

    ''' <summary>
    ''' The order of the values matters because NetworkAvailable compares them with &lt;=. Good and
    ''' Fast are aliases with the same value (3) as HighSpeed, so they compare equal to it.
    ''' </summary>
    Public Enum NetworkQuality
        Unknown = 0
        None = 1
        LowSpeed = 2
        HighSpeed = 3
        Good = HighSpeed
        Fast = HighSpeed
    End Enum

    ''' <summary>
    ''' Settings that belong to the machine rather than to the user (imported by the Studio).
    ''' </summary>
    Public Class VeltaLiaMachineGlobalSettings
    End Class

    ''' <summary>
    ''' Backing field for the process-wide instance. SetStatusMessage and GetStudioIcon check for
    ''' Nothing and do nothing until a host assigns Current.
    ''' </summary>
    Private Shared mvarCurrent As VeltaLiaGlobals
    Public Shared Property Current() As VeltaLiaGlobals
        Get
            Return mvarCurrent
        End Get
        Set(value As VeltaLiaGlobals)
            mvarCurrent = value
        End Set
    End Property

    ''' <summary>
    ''' Shared by every instance and only touched inside SyncLock, so WriteLine can be called from
    ''' any thread while DiagnosticMessagesSaveToFile copies the list.
    ''' </summary>
    Private Shared mvarDiagnosticMessages As New List(Of String)

    Public Sub New()
        MyBase.New(False, INI_FILE_NAME)
        Me.ApplicationTitle = "Aldenor Studio"
        Me.VersionNumber = GetType(VeltaLiaGlobals).Assembly.GetName().Version.ToString(3)
    End Sub

#Region "Initialize"
    ''' <summary>
    ''' Common part for every host (Studio, service, drawings): reads the local settings.
    ''' </summary>
    Public Sub InitializeCommon()
        ' Points the ini at the file beside the running program by full path, so settings do not
        ' depend on the current working directory.
        Me.IniFileName = SwFile.ApplicationPathWithTrailingSlash & INI_FILE_NAME
        Me.IniFile = Nothing
        ' TrapExceptions defaults to True and LocalOnly to False. With LocalOnly set,
        ' FileServerAvailable and SqlServerAvailable return False without checking anything.
        Me.TrapExceptions = Me.IniFile.ReadBoolean("Application", "TrapExceptions", True)
        Me.LocalOnly = Me.IniFile.ReadBoolean("Application", "LocalOnly", False)
        ' Creates the local Config folder under the user's application data at every start, so
        ' code that writes there can rely on the folder being present.
        SwDirectory.DirectoryCreate(ConfigPath())
    End Sub

    ''' <summary>
    ''' Studio start: a command-line argument that names a file is a launch command file
    ''' (.stcmd).
    ''' </summary>
    Public Sub Initialize(Optional ByVal args() As String = Nothing)
        InitializeCommon()
        ' Arguments that are not existing files are ignored. Every existing file is loaded into
        ' the same LaunchCommands object, in argument order.
        If args IsNot Nothing Then
            For Each strArg As String In args
                If SwFile.FileExists(strArg) Then
                    Dim strError As String = String.Empty
                    Me.LaunchCommands.LoadFromFile(strArg, strError)
                    ' A load error is only written to the diagnostic log at indent 0. The loop
                    ' goes on with the next argument and start-up continues.
                    If strError <> String.Empty Then WriteLine(strError, 0)
                End If
            Next
        End If
        ' The server's users, which the login looks the current user up in (empty when the server is unreachable).
        Me.UserList = VeltaLiaUserManager.GetUserList()
    End Sub

    Public Sub LoadIsSeBranchAndCurrencyFields()
        ' Reads only the IsSeBranch flag from the local ini. It is False when the entry is
        ' missing.
        Me.IsSeBranch = Me.IniFile.ReadBoolean("Application", "IsSeBranch", False)
    End Sub
#End Region

#Region "Diagnostic messages"
    Public Shared Sub WriteLine(ByVal strMessage As String, Optional ByVal intIndentLevel As Integer = 0)
        ' Each indent level adds two spaces after the time. For example, level 2 at 09:05:03.042
        ' gives "09:05:03.042" followed by five spaces (the separator plus four) and then the
        ' message. A negative level makes New String throw.
        Dim strLine As String = Now.ToString("HH:mm:ss.fff") & " " & New String(" "c, intIndentLevel * 2) & strMessage
        SyncLock mvarDiagnosticMessages
            mvarDiagnosticMessages.Add(strLine)
        End SyncLock
        ' Debug.WriteLine is compiled only into builds that define DEBUG. The in-memory list
        ' receives the line in every build.
        Debug.WriteLine(strLine)
    End Sub

    ''' <summary>
    ''' Nothing is accepted and logs nothing. Each message's own IndentLevel is added to the base
    ''' level, so a message at level 1 passed with level 2 is written at level 3.
    ''' </summary>
    Public Shared Sub WriteMessageList(ByVal msgList As SwMessageCollection, Optional ByVal intIndentLevel As Integer = 0)
        If msgList Is Nothing Then Return
        For Each msg As SwMessage In msgList
            WriteLine(msg.Message, intIndentLevel + msg.IndentLevel)
        Next
    End Sub

    Public Function DiagnosticMessagesSaveToFile(ByVal strFileName As String) As String
        SyncLock mvarDiagnosticMessages
            ' The lock is held while the file is written, so no line can be added between joining
            ' the list and saving it. Lines are separated by CR LF, and the result is whatever
            ' SwFile.FileWriteAll returns.
            Return SwFile.FileWriteAll(strFileName, String.Join(vbCrLf, mvarDiagnosticMessages.ToArray()))
        End SyncLock
    End Function
#End Region

#Region "Forms"
    Public Shared Function GetStudioIcon() As Icon
        ' Dialogs borrow the Studio window's icon. Without a Current instance or a Studio form the
        ' result is Nothing, and SetFormIconToStudioIcon then leaves the form's own icon in place.
        If Current IsNot Nothing AndAlso Current.StudioForm IsNot Nothing Then Return Current.StudioForm.Icon
        Return Nothing
    End Function

    Public Shared Sub SetFormIconToStudioIcon(ByVal frm As Form)
        Dim ico As Icon = GetStudioIcon()
        If ico IsNot Nothing Then frm.Icon = ico
    End Sub

    ''' <summary>
    ''' Must be called before the form is shown, because WinForms reads StartPosition when the form
    ''' is first displayed.
    ''' </summary>
    Public Shared Sub InitializeQtForm(ByVal frm As Form)
        SetFormIconToStudioIcon(frm)
        frm.StartPosition = FormStartPosition.CenterParent
    End Sub

    Private mvarStudioForm As Form
    Public Property StudioForm() As Form
        Get
            Return mvarStudioForm
        End Get
        Set(value As Form)
            mvarStudioForm = value
            ' Keeps the base class's MainForm the same as the Studio form, so code that uses
            ' either one sees the same window.
            Me.MainForm = value
        End Set
    End Property

    Public ReadOnly Property IStudioForm() As IVeltaLiaStudioForm
        Get
            ' TryCast gives Nothing when the form does not implement IVeltaLiaStudioForm, for
            ' example in a host without the Studio window. Callers such as SetShowTreeToolTips
            ' check for that.
            Return TryCast(mvarStudioForm, IVeltaLiaStudioForm)
        End Get
    End Property

    Public Property SplashScreenForm As VeltaLiaFormSplashScreen

    Public Sub ShowSplashScreen()
        ' Closing a shown form disposes it, so a form that was closed earlier is replaced with a
        ' new one instead of being shown again.
        If Me.SplashScreenForm Is Nothing OrElse Me.SplashScreenForm.IsDisposed Then Me.SplashScreenForm = New VeltaLiaFormSplashScreen
        Me.SplashScreenForm.Show()
        ' Refresh paints the window straight away, so it appears even while start-up work keeps
        ' the UI thread busy before messages are pumped.
        Me.SplashScreenForm.Refresh()
    End Sub

    Public Sub HideSplashScreen()
        ' Hiding keeps the form object, so ShowSplashScreen can show the same window again and
        ' SetStatusMessage still updates its label.
        If Me.SplashScreenForm IsNot Nothing AndAlso Not Me.SplashScreenForm.IsDisposed Then Me.SplashScreenForm.Hide()
    End Sub

    Public Sub CloseSplashScreen()
        If Me.SplashScreenForm IsNot Nothing AndAlso Not Me.SplashScreenForm.IsDisposed Then Me.SplashScreenForm.Close()
        ' Clearing the property makes SetStatusMessage return early from now on, and makes the
        ' next ShowSplashScreen build a new form.
        Me.SplashScreenForm = Nothing
    End Sub

    Public Sub SetShowTreeToolTips()
        If Me.IStudioForm Is Nothing Then Exit Sub
        ' Each of the two trees may be Nothing and is then skipped. The ini key is named as a hide
        ' flag, so its value is inverted. Missing means tooltips are shown.
        For Each tv As TreeView In {Me.IStudioForm.NetworkTreeView, Me.IStudioForm.ProjectTreeView}
            If tv IsNot Nothing Then tv.ShowNodeToolTips = Not Me.IniFile.ReadBoolean("Application", "HideTreeToolTips", False)
        Next
    End Sub

    Private mvarFileSystemImageList As FileSystemImageList
    Public ReadOnly Property FileSystemImageList() As FileSystemImageList
        Get
            ' Created on first use and then kept for the life of this instance.
            If mvarFileSystemImageList Is Nothing Then mvarFileSystemImageList = New FileSystemImageList()
            Return mvarFileSystemImageList
        End Get
    End Property
#End Region

#Region "State"
    Public Property CurrentProject As VeltaLiaProject
    Private mvarCurrentUser As VeltaLiaUserNode
    ''' <summary>The user logged in; each login loads the project permissions kept in the network configuration folder, which the project checks read.</summary>
    Public Property CurrentUser As VeltaLiaUserNode
        Get
            Return mvarCurrentUser
        End Get
        Set(value As VeltaLiaUserNode)
            mvarCurrentUser = value
            ' Setting a user reloads IdentityProjectPermissions on every login. Setting Nothing
            ' leaves the previous permissions in place.
            If value IsNot Nothing Then Me.IdentityProjectPermissions = VeltaLiaProjectPermissions.GetIdentityProjectPermissionsListFromDatabase("")
        End Set
    End Property
    Public Property UserList As VeltaLiaUserList
    Public Property GroupList As Object
    Public Property IdentityProjectPermissions As Object
    ''' <summary>
    ''' Both objects are created with the instance, so they are not Nothing unless replaced.
    ''' InitializeCommon and the path setters rely on that.
    ''' </summary>
    Public Property LaunchCommands As New VeltaLiaLaunchCommands
    Public Property Connectivity As New VeltaLiaConnectivity
    Public Property AccountFamilyNumber As Integer
    Public Property IsRemotelyLogin As Boolean
    Public Property RemoteCustomerAccountNumber As Integer
    Public Property RemoteCustomerName As String = String.Empty
    Public Property InvalidLicense As Boolean
    Public Property IsUpdater As Boolean
    Public Property IsSeBranch As Boolean
    Public Property IsUserManagementApp As Boolean
    Public Property LocalOnly As Boolean
    ''' <summary>
    ''' Stays Unknown until NetworkAvailable runs. It then becomes None, LowSpeed or HighSpeed.
    ''' </summary>
    Public Property CurrentNetworkQuality As NetworkQuality = NetworkQuality.Unknown
    Public Property CurrentNetworkSpeed As Long
    Public Property CurrentNetworkName As String = String.Empty
    Public Property ShowCustomScheduleRowsInTreeView As Boolean
    Public Property ViewFileSyncStatus As Boolean = True
    Public Property ViewFileVersionNumber As Boolean
    Public Property ViewFileDocumentState As Boolean
    Public Property ViewIdNumbers As Boolean
    Public Property ViewPropertyNames As Boolean
    Public Property ShowSystemPropertiesTab As Boolean

    ''' <summary>
    ''' The account worked in: the remote one when logged in remotely, else the current user's, else
    ''' the one the launch commands name, else the licence's; 0 when none is known.
    ''' </summary>
    Public ReadOnly Property CurrentCustomerAccountNumber As Integer
        Get
            ' The sources are tried in a fixed order. With no remote login, no user, a
            ' launch-command account of 0 and no licence on file, the result is 0. An account
            ' number of 0 in the launch commands is treated as not set.
            If Me.IsRemotelyLogin Then Return Me.RemoteCustomerAccountNumber
            If Me.CurrentUser IsNot Nothing Then Return Me.CurrentUser.CustomerAccountNumber.Value
            If Me.LaunchCommands.AccountNumber <> 0 Then Return Me.LaunchCommands.AccountNumber
            Dim acct As VeltaLiaClaptonAccount = GetLocalClaptonAccount(False)
            If acct IsNot Nothing Then Return acct.CustomerAccountNumber
            Return 0
        End Get
    End Property

    Public ReadOnly Property StudioTitle As String
        Get
            ' With IsStudio360 set in the ini, the title "Aldenor Studio" becomes "Aldenor Studio
            ' 360".
            Return If(Me.IsStudio360, Me.ApplicationTitle & " 360", Me.ApplicationTitle)
        End Get
    End Property

    Public ReadOnly Property DsModuleTitle As String
        Get
            ' Read from the ini on every access. It is "Designer" when the entry is missing.
            Return Me.IniFile.ReadEntry("Designer Suite", "ModuleTitle", "Designer", False)
        End Get
    End Property

    Private mvarEstimateModel As VeltaLiaEstimateModel
    Public ReadOnly Property EstimateModel As VeltaLiaEstimateModel
        Get
            If mvarEstimateModel Is Nothing Then
                mvarEstimateModel = New VeltaLiaEstimateModel
                ' Initialize runs once, on first access, before the model is returned. Later
                ' accesses return the same initialized object.
                mvarEstimateModel.Initialize()
            End If
            Return mvarEstimateModel
        End Get
    End Property

    Private mvarNiagaraJarModuleDatabase As VeltaLiaNiagaraJarModuleDatabase
    Public ReadOnly Property NiagaraJarModuleDatabase As VeltaLiaNiagaraJarModuleDatabase
        Get
            If mvarNiagaraJarModuleDatabase Is Nothing Then mvarNiagaraJarModuleDatabase = New VeltaLiaNiagaraJarModuleDatabase()
            Return mvarNiagaraJarModuleDatabase
        End Get
    End Property

    Public Function GetDataTransfer() As VeltaLiaNetworkDataTransfer
        ' Unlike EstimateModel, this returns a new object on every call, so callers do not share
        ' transfer state.
        Return New VeltaLiaNetworkDataTransfer()
    End Function

    ''' <summary>
    ''' The licence saved on this machine; with boolReload it is read again from the file.
    ''' </summary>
    Private mvarLocalClaptonAccount As VeltaLiaClaptonAccount
    Public Function GetLocalClaptonAccount(ByVal boolReload As Boolean) As VeltaLiaClaptonAccount
        ' Reloading clears the cache first, so a missing licence or a failed load leaves Nothing.
        ' While no licence loads, each call checks again.
        If boolReload OrElse mvarLocalClaptonAccount Is Nothing Then
            mvarLocalClaptonAccount = Nothing
            If VeltaLiaClaptonAccount.LicenseExists() Then
                Dim acct As New VeltaLiaClaptonAccount
                ' LoadLocally returns an error text. Only an empty result, meaning success, is
                ' cached.
                If acct.LoadLocally() = String.Empty Then mvarLocalClaptonAccount = acct
            End If
        End If
        Return mvarLocalClaptonAccount
    End Function

    ''' <summary>
    ''' The key that encrypts the user and password files. The id names the caller; every id gives
    ''' the same key, so a value written under one id reads back under another.
    ''' </summary>
    Public Shared Function GetSsk(ByVal intId As Integer) As String
        Return "VeltaLia.Studio.Ssk.2"
    End Function
#End Region

#Region "Modules (licence)"
    Private Function LicenseModule(ByVal strModule As String) As Boolean
        Dim acct As VeltaLiaClaptonAccount = GetLocalClaptonAccount(False)
        If acct IsNot Nothing Then
            ' Only the names listed here are looked up on the licence. Any other name, and any
            ' call made without a local licence, returns False.
            Select Case strModule
                Case "SsCore1" : Return acct.HasModuleSsCore1
                Case "SsNw8kConversion" : Return acct.HasModuleSsNw8kConversion
                Case "SsNiagaraTools" : Return acct.HasModuleSsNiagaraTools
                Case "SsPrometheus" : Return acct.HasModuleSsPrometheus
                Case "SsEstimator" : Return acct.HasModuleSsEstimator
            End Select
        End If
        Return False
    End Function

    Public ReadOnly Property HasModuleSsCore1 As Boolean
        Get
            Return LicenseModule("SsCore1")
        End Get
    End Property

    Public ReadOnly Property HasModuleSsNw8kConversion As Boolean
        Get
            Return LicenseModule("SsNw8kConversion")
        End Get
    End Property

    Public ReadOnly Property HasModuleSsNiagaraTools As Boolean
        Get
            Return LicenseModule("SsNiagaraTools")
        End Get
    End Property

    Public ReadOnly Property HasModuleSsPrometheus As Boolean
        Get
            Return LicenseModule("SsPrometheus")
        End Get
    End Property

    Public ReadOnly Property HasModuleSsEstimator As Boolean
        Get
            Return LicenseModule("SsEstimator")
        End Get
    End Property

    Public ReadOnly Property HasModuleSsManagement As Boolean
        Get
            Return LicenseModule("SsManagement")
        End Get
    End Property

    Public ReadOnly Property HasModuleDs As Boolean
        Get
            Return LicenseModule("Ds")
        End Get
    End Property

    Public ReadOnly Property HasModuleProjectBuilder As Boolean
        Get
            Return LicenseModule("ProjectBuilder")
        End Get
    End Property

    ''' <summary>
    ''' Read from the local ini on each access, so StudioTitle follows an edited file without a
    ''' restart.
    ''' </summary>
    Public ReadOnly Property IsStudio360 As Boolean
        Get
            Return Me.IniFile.ReadBoolean("Application", "IsStudio360", False)
        End Get
    End Property
#End Region

#Region "Settings in the ini file"
    ''' <summary>
    ''' The ini key is named as a negative flag and is inverted here. A missing entry means the
    ''' open-project list is shown.
    ''' </summary>
    Public ReadOnly Property ShowOpenProjectList As Boolean
        Get
            Return Not Me.IniFile.ReadBoolean("Application", "DoNotShowOpenProject", False)
        End Get
    End Property

    ''' <summary>
    ''' Nothing until DeveloperMode is assigned. While it is Nothing the getter falls through to the
    ''' ini file.
    ''' </summary>
    Private mvarDeveloperMode As Boolean?

    ''' <summary>Read from the ini file until set; a set value is held in memory only.</summary>
    Public Property DeveloperMode As Boolean
        Get
            If mvarDeveloperMode.HasValue Then Return mvarDeveloperMode.Value
            Return Me.IniFile.ReadBoolean("Application", "DeveloperMode", False)
        End Get
        Set(value As Boolean)
            mvarDeveloperMode = value
        End Set
    End Property

    Public ReadOnly Property LogFileTransfers As Boolean
        Get
            ' Unlike the settings around it, this flag comes from site.ini in the file server
            ' root, so it applies to every machine using that server. A new SwIniFile is built on
            ' each read.
            Return New SwIniFile(GetSiteIniPath(False)).ReadBoolean("Settings", "LogFileTransfers", False)
        End Get
    End Property

    Public ReadOnly Property EnableFileNotifications As Boolean
        Get
            Return Me.IniFile.ReadBoolean("Settings", "EnableFileNotifications", False)
        End Get
    End Property

    Public ReadOnly Property EnforcePermissions As Boolean
        Get
            Return Me.IniFile.ReadBoolean("Application", "EnforcePermissions", False)
        End Get
    End Property

    Public ReadOnly Property AllowDownloadDeferment As Boolean
        Get
            Return Me.IniFile.ReadBoolean("Background Updater", "AllowDownloadDeferment", True)
        End Get
    End Property

    Public ReadOnly Property UsePackages2 As Boolean
        Get
            Return Me.IniFile.ReadBoolean("Settings", "UsePackages2", False)
        End Get
    End Property

    ''' <summary>
    ''' The five Designer Suite auto-update flags all default to True when their ini entries are
    ''' missing.
    ''' </summary>
    Public ReadOnly Property DsAutoUpdatesAutoInsert As Boolean
        Get
            Return Me.IniFile.ReadBoolean("Designer Suite", "DsAutoUpdatesAutoInsert", True)
        End Get
    End Property

    Public ReadOnly Property DsAutoUpdatesBomShapes As Boolean
        Get
            Return Me.IniFile.ReadBoolean("Designer Suite", "DsAutoUpdatesBomShapes", True)
        End Get
    End Property

    Public ReadOnly Property DsAutoUpdatesPanels As Boolean
        Get
            Return Me.IniFile.ReadBoolean("Designer Suite", "DsAutoUpdatesPanels", True)
        End Get
    End Property

    Public ReadOnly Property DsAutoUpdatesScheduleShapes As Boolean
        Get
            Return Me.IniFile.ReadBoolean("Designer Suite", "DsAutoUpdatesScheduleShapes", True)
        End Get
    End Property

    Public ReadOnly Property DsAutoUpdatesUpgradeShapes As Boolean
        Get
            Return Me.IniFile.ReadBoolean("Designer Suite", "DsAutoUpdatesUpgradeShapes", True)
        End Get
    End Property

    Public Property ProxyEnabled As Boolean
        Get
            Return Me.IniFile.ReadBoolean("Proxy", "Enabled", False)
        End Get
        Set(value As Boolean)
            ' Each proxy setter writes to the ini at once. The getters read the file again on
            ' every access, so a change is seen on the next read.
            Me.IniFile.WriteEntry("Proxy", "Enabled", value.ToString)
        End Set
    End Property

    Public Property ProxyHost As String
        Get
            Return Me.IniFile.ReadEntry("Proxy", "Host", "", False)
        End Get
        Set(value As String)
            Me.IniFile.WriteEntry("Proxy", "Host", value)
        End Set
    End Property

    Public Property ProxyPort As Integer
        Get
            ' 8080 is used when no port is stored.
            Return Me.IniFile.ReadInteger("Proxy", "Port", 8080)
        End Get
        Set(value As Integer)
            Me.IniFile.WriteEntry("Proxy", "Port", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Nothing when no proxy is enabled, so web requests go direct.
    ''' </summary>
    Public Function GetProxy() As System.Net.IWebProxy
        ' A host made only of spaces counts as no proxy. Otherwise the trimmed host is used, so "
        ' proxy  " with the default port becomes proxy:8080.
        If Not Me.ProxyEnabled OrElse Me.ProxyHost.Trim = String.Empty Then Return Nothing
        Return New System.Net.WebProxy(Me.ProxyHost.Trim, Me.ProxyPort)
    End Function

    Public Property PostscriptPrinterName As String
        Get
            Return Me.IniFile.ReadEntry("Settings", "PostscriptPrinterName", "", False)
        End Get
        Set(value As String)
            Me.IniFile.WriteEntry("Settings", "PostscriptPrinterName", value)
        End Set
    End Property

    Public Property PdfFolder2 As String
        Get
            Return Me.IniFile.ReadEntry("PdfFiles", "PdfFolder2", "", False)
        End Get
        Set(value As String)
            Me.IniFile.WriteEntry("PdfFiles", "PdfFolder2", value)
        End Set
    End Property

    Public Property PdfFolder3 As String
        Get
            Return Me.IniFile.ReadEntry("PdfFiles", "PdfFolder3", "", False)
        End Get
        Set(value As String)
            Me.IniFile.WriteEntry("PdfFiles", "PdfFolder3", value)
        End Set
    End Property

    Public Property PdfFolder4 As String
        Get
            Return Me.IniFile.ReadEntry("PdfFiles", "PdfFolder4", "", False)
        End Get
        Set(value As String)
            Me.IniFile.WriteEntry("PdfFiles", "PdfFolder4", value)
        End Set
    End Property

    Public Property AutosaveTimeoutInMin As Integer
        Get
            ' Ten minutes when the entry is missing.
            Return Me.IniFile.ReadInteger("Settings", "AutosaveTimeoutInMin", 10)
        End Get
        Set(value As Integer)
            Me.IniFile.WriteEntry("Settings", "AutosaveTimeoutInMin", value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' In seconds.
    ''' </summary>
    Public ReadOnly Property AutoSaveInterval As Integer
        Get
            ' Converts the stored minutes to seconds: the default of 10 gives 600.
            Return Me.AutosaveTimeoutInMin * 60
        End Get
    End Property

    Public Property MinimumNetworkSpeedForHighInK As Long
        Get
            ' Stored in thousands. NetworkAvailable multiplies it by 1000 before comparing, so the
            ' default of 1000 means 1,000,000.
            Return Me.IniFile.ReadLong("Settings", "MinimumNetworkSpeedForHighInK", 1000)
        End Get
        Set(value As Long)
            Me.IniFile.WriteEntry("Settings", "MinimumNetworkSpeedForHighInK", value.ToString)
        End Set
    End Property

    Public ReadOnly Property LocalDriveIsFat32 As Boolean
        Get
            Try
                ' DriveFormat is "FAT32" or "FAT" on FAT volumes, and both start with "FAT". Any
                ' failure, such as a path with no root or a drive that is not ready, returns
                ' False.
                Return New System.IO.DriveInfo(System.IO.Path.GetPathRoot(Me.LocalProjectPath)).DriveFormat.ToUpper.StartsWith("FAT")
            Catch
                Return False
            End Try
        End Get
    End Property
#End Region

#Region "File server and database"
    Public Function GetLocalSiteIniPath() As String
        Return GetSiteIniPath(True)
    End Function

    ''' <summary>
    ''' The site.ini in the file server root.
    ''' </summary>
    Public Function GetSiteIniPath(Optional ByVal boolMapped As Boolean = False) As String
        Return NetworkRootPath(True) & SITE_INI_FILE_NAME
    End Function

    Private ReadOnly Property ApplicationSiteIniFile As SwIniFile
        Get
            ' A new SwIniFile is built on each access, so a root written by SetNetworkRoot is read
            ' back by the next NetworkRootPath call.
            Return New SwIniFile(SwFile.ApplicationPathWithTrailingSlash & SITE_INI_FILE_NAME)
        End Get
    End Property

    Public Function NetworkRootPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Dim strPath As String = ApplicationSiteIniFile.ReadEntry("Network", "NetworkRootPath", "", False)
        ' No root configured gives an empty string, whatever the slash flag says. NetworkSubPath
        ' and SqlServerConnectionString use that as their "no server" test.
        If strPath = String.Empty Then Return String.Empty
        Return SwFile.FileSpecWithTrailingSlash(strPath, boolWithTrailingSlash)
    End Function

    Public Sub SetNetworkRoot(ByVal strPath As String)
        ' The root is stored without a trailing slash. Connectivity is then reset so later checks
        ' are made against the new root.
        ApplicationSiteIniFile.WriteEntry("Network", "NetworkRootPath", SwFile.FileSpecWithTrailingSlash(strPath, False))
        Me.Connectivity.Reset()
    End Sub

    Private Function NetworkSubPath(ByVal strSubFolder As String, ByVal boolWithTrailingSlash As Boolean) As String
        If NetworkRootPath(False) = String.Empty Then Return String.Empty
        ' With the root "D:\Share", NetworkSubPath("Projects", True) gives "D:\Share\Projects\".
        ' Without a root it returns an empty string instead of a bare sub-folder name.
        Return SwFile.FileSpecWithTrailingSlash(NetworkRootPath(True) & strSubFolder, boolWithTrailingSlash)
    End Function

    Public Function NetworkProjectPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return NetworkSubPath("Projects", boolWithTrailingSlash)
    End Function

    Public Function MappedNetworkProjectPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        ' Returns exactly what NetworkProjectPath returns for the same flag.
        Return NetworkProjectPath(boolWithTrailingSlash)
    End Function

    Public Function NetworkSystemConfigPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return NetworkSubPath("System Config", boolWithTrailingSlash)
    End Function

    Public Function NetworkLogPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return NetworkSubPath("Logs", boolWithTrailingSlash)
    End Function

    Public Function NetworkSqlBackupPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return NetworkSubPath("Sql Backups", boolWithTrailingSlash)
    End Function

    Public ReadOnly Property ServiceSettingsXmlFilePath As String
        Get
            Return NetworkSystemConfigPath(True) & "ServiceSettings.xml"
        End Get
    End Property

    Public Function ReportsServerPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return NetworkSubPath("Distribution\Reports", boolWithTrailingSlash)
    End Function

    Public Function EstimateModelServerPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return NetworkSubPath("Distribution\Estimate Models", boolWithTrailingSlash)
    End Function

    Public Function CustomTemplatesServerPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return NetworkSubPath("Distribution\Custom Templates", boolWithTrailingSlash)
    End Function

    Public Function SystemLibraryServerPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return NetworkSubPath("Distribution\System Library", boolWithTrailingSlash)
    End Function

    Public Function DsStencilsServerPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return NetworkSubPath("Distribution\Stencils", boolWithTrailingSlash)
    End Function

    Public Function ProjectBuiderServerPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return NetworkSubPath("Distribution\Project Builder", boolWithTrailingSlash)
    End Function

    Public Function PrometheusServerPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return NetworkSubPath("Distribution\Prometheus", boolWithTrailingSlash)
    End Function

    Public ReadOnly Property SqlServerConnectionString As String
        Get
            ' A company connection named by a launch file takes precedence over the site.ini in
            ' the file server root. Without either, the result is empty.
            If Me.LaunchCommands.CompanyConnectionInfo IsNot Nothing Then Return Me.LaunchCommands.CompanyConnectionInfo.ConnectionString
            If NetworkRootPath(False) = String.Empty Then Return String.Empty
            Return New SwIniFile(GetSiteIniPath(False)).ReadEntry("Database", "ConnectionString", "", False)
        End Get
    End Property

    Public Sub SetSqlConnectionString(ByVal strConnectionString As String)
        ' The root folder is made to exist before site.ini is written into it. Connectivity is
        ' then reset so the SQL check uses the new string.
        SwDirectory.DirectoryEnsureExists(NetworkRootPath(False))
        Dim ini As New SwIniFile(GetSiteIniPath(False))
        ini.WriteEntry("Database", "ConnectionString", strConnectionString)
        Me.Connectivity.Reset()
    End Sub

    ''' <summary>
    ''' With boolRecheck False, the last result is returned when there is one.
    ''' </summary>
    Public Function FileServerAvailable(Optional ByVal boolRecheck As Boolean = False) As Boolean
        If Me.LocalOnly Then Return False
        ' With boolRecheck True, Connectivity is asked to check the server again rather than
        ' return its last result.
        Return Me.Connectivity.CheckFileServer(NetworkRootPath(False), boolRecheck)
    End Function

    Public Function SqlServerAvailable(Optional ByVal boolRecheck As Boolean = False) As Boolean
        If Me.LocalOnly Then Return False
        Return Me.Connectivity.CheckSqlServer(Me.SqlServerConnectionString, boolRecheck)
    End Function

    Public Function NetworkAvailable(Optional ByVal boolRecheck As Boolean = False) As Boolean
        ' AndAlso skips the SQL Server check when the file server is unavailable.
        Dim boolAvailable As Boolean = FileServerAvailable(boolRecheck) AndAlso SqlServerAvailable(boolRecheck)
        If Not boolAvailable Then
            Me.CurrentNetworkQuality = NetworkQuality.None
        ElseIf Me.CurrentNetworkQuality <= NetworkQuality.None Then
            ' A speed of 0 counts as HighSpeed. With the default threshold of 1000K, a speed of
            ' 500000 gives LowSpeed and 2000000 gives HighSpeed.
            Me.CurrentNetworkQuality = If(Me.CurrentNetworkSpeed = 0 OrElse Me.CurrentNetworkSpeed >= Me.MinimumNetworkSpeedForHighInK * 1000, NetworkQuality.HighSpeed, NetworkQuality.LowSpeed)
        End If
        Return boolAvailable
    End Function
#End Region

#Region "Local paths"
    Private Function LocalSubPath(ByVal strBase As String, ByVal strSubFolder As String, ByVal boolWithTrailingSlash As Boolean) As String
        ' The base is given a trailing slash before the sub-folder is appended, so "C:\X" and
        ' "C:\X\" both give "C:\X\Sub" before the final slash flag is applied.
        Return SwFile.FileSpecWithTrailingSlash(SwFile.FileSpecWithTrailingSlash(strBase, True) & strSubFolder, boolWithTrailingSlash)
    End Function

    ''' <summary>
    ''' The user's own folder: %LOCALAPPDATA%\Aldenor Studio.
    ''' </summary>
    Public Function AppDataPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        ' Environment.SpecialFolder.LocalApplicationData is the per-user, non-roaming folder.
        ' Every AppDataPath-based folder below sits under it.
        Return LocalSubPath(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Aldenor Studio", boolWithTrailingSlash)
    End Function

    Public Function ConfigPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(AppDataPath(), "Config", boolWithTrailingSlash)
    End Function

    Public Function CloudFileTempPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(TempFilePath(), "Cloud Files", boolWithTrailingSlash)
    End Function

    Public Function StudioShorcutsPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(AppDataPath(), "Studio Shortcuts", boolWithTrailingSlash)
    End Function

    Public ReadOnly Property LocalProjectPath As String
        Get
            ' An ini entry overrides the default folder, Projects under AppDataPath.
            Return Me.IniFile.ReadEntry("Settings", "LocalProjectPath", AppDataPath(True) & "Projects", False)
        End Get
    End Property

    Public Sub SetLocalProjectPath(ByVal strPath As String)
        ' Stored without a trailing slash.
        Me.IniFile.WriteEntry("Settings", "LocalProjectPath", SwFile.FileSpecWithTrailingSlash(strPath, False))
    End Sub

    ''' <summary>
    ''' The project folder's root as projects are reached (ending in a separator). Where paths have drive letters it is
    ''' the local path itself, which VeltaLiaProject maps onto a SUBST drive when it needs one; where they have none
    ''' (a Unix file system) there is no drive to map it onto, and the folder is reached through its own path.
    ''' </summary>
    Public ReadOnly Property MappedLocalProjectPath As String
        Get
            ' Only where the separator is "/" does the value get a trailing "/", with any existing
            ' one removed first so it is not doubled.
            If System.IO.Path.DirectorySeparatorChar = "/"c Then Return SwFile.FileSpecWithoutTrailingSlash(Me.LocalProjectPath) & "/"
            Return Me.LocalProjectPath
        End Get
    End Property

    Public Function ReportsPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(AppDataPath(), "Reports", boolWithTrailingSlash)
    End Function

    Public Function ReportsSubFolders() As List(Of String)
        ' A new list on each call, so a caller can change it without affecting other callers.
        Return New List(Of String)(New String() {"Admin", "Estimating", "Service Tasks", "Projects"})
    End Function

    Public Function EstimateModelPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(AppDataPath(), "Estimate Models", boolWithTrailingSlash)
    End Function

    Public Function CustomTemplatesPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(AppDataPath(), "Custom Templates", boolWithTrailingSlash)
    End Function

    Public Function SystemLibraryPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(AppDataPath(), "System Library", boolWithTrailingSlash)
    End Function

    Public Function DsStencilsPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(SwFile.GetMyDocumentsFolder(AppDataPath(True), True), "My Shapes", boolWithTrailingSlash)
    End Function

    Public Function ProjectBuilderPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(AppDataPath(), "Project Builder", boolWithTrailingSlash)
    End Function

    Public Function PrometheusLocalPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(AppDataPath(), "Prometheus", boolWithTrailingSlash)
    End Function

    Public Function PdfFilesPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(AppDataPath(), "Pdf Files", boolWithTrailingSlash)
    End Function

    Public Function PrometheusResourcePath(Optional ByVal boolWithTrailingSlash As Boolean = True) As String
        ' Unlike the other path functions, this one ends in a separator unless told otherwise.
        Return LocalSubPath(SwFile.ApplicationPathWithTrailingSlash, "Resources", boolWithTrailingSlash)
    End Function

    Public Function IconsPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(SwFile.ApplicationPathWithTrailingSlash, "Resources\Icons", boolWithTrailingSlash)
    End Function

    Public Function DatabaseFilesPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(SwFile.ApplicationPathWithTrailingSlash, "Resources\Databases", boolWithTrailingSlash)
    End Function

    Public Function ControllerDataPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(SwFile.ApplicationPathWithTrailingSlash, "Resources\Controller Data", boolWithTrailingSlash)
    End Function

    Public Function PartImagesPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(SwFile.ApplicationPathWithTrailingSlash, "Resources\Part Images", boolWithTrailingSlash)
    End Function

    Public Function UserGuidesPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(SwFile.ApplicationPathWithTrailingSlash, "User Guides", boolWithTrailingSlash)
    End Function

    Public Function UserGuidesDownloadPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(AppDataPath(), "User Guides", boolWithTrailingSlash)
    End Function

    Public Function Nw8kProjectTemplatesPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
        Return LocalSubPath(SwFile.ApplicationPathWithTrailingSlash, "Resources\Templates\Nw8k Projects", boolWithTrailingSlash)
    End Function

    Public ReadOnly Property PartsDatabasePath As String
        Get
            ' An ini entry overrides the default, Parts.mdb in the Resources\Databases folder
            ' beside the program.
            Return Me.IniFile.ReadEntry("Settings", "PartsDatabasePath", DatabaseFilesPath(True) & "Parts.mdb", False)
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Called once a minute from the Studio's timer. Drawings embedded by OLE have no Visio to
    ''' update them here, so there is nothing to do.
    ''' </summary>
    Public Sub VisioOleUpdateProcess()
    End Sub

End Class
