' Walks an installer through setting up the shared file server and SQL Server database as a tabbed
' wizard. The steps are: choose a writable network folder, name a SQL Server by LAN name or
' address, choose how to authenticate, test the connection, name the database and Aldenor user,
' then install. Pages change only through Next and Previous, and Next moves on only when that
' page's ValidateStepN returns True. The shared flags DatabaseTested and DatabaseInstalled gate
' the last steps, and editing any server or installer-credential field clears DatabaseTested.
' Initialize must run before install because the install step reads User's customer account
' number.
Imports System.IO
Imports Microsoft.Win32
Imports Aldenor.Types.SwTypeConversion
Imports Aldenor.Types.SwMessageCollection
Imports Aldenor.IO
Imports Aldenor.IO.SwFile
Imports Aldenor.IO.SwImage
Imports Aldenor.IO.SwText
Imports Aldenor.Windows.Forms.SwForm
Imports Aldenor.Windows.Forms.SwMessageBox
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.Application.VeltaLiaMessageBox
Imports Aldenor.Data.Database
Imports Aldenor.Data.SwTable
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.SwtServer
Imports Aldenor.Qt.Server.VeltaLiaDatabase

Partial Public Class VeltaLiaFormServerWizard

#Region "Construction, Deletion and Initialization"

    ''' <summary>
    ''' Only builds the designer controls; Initialize must still be called to set User and fill the
    ''' proposed path label.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Stores the user whose account receives the network root after install, lets the folder
    ''' picker accept typed names, loads the mixed-mode screenshot from the application's Resources
    ''' folder, and shows a proposed path built from the current, possibly empty, inputs.
    ''' </summary>
    Public Sub Initialize(ByVal qtUser As VeltaLiaUserNode)
        User = qtUser
        fnbFileServer.EnableFolderNameEdit = True

        pbSqlMixedMode.ImageLocation = ApplicationPathWithTrailingSlash() + "Resources\Dialog Images\SQL Server Properties - Mixed Mode.bmp"
        UpdatedProposedPath()
    End Sub

    Private mvarUser As VeltaLiaUserNode
    Public Property User() As VeltaLiaUserNode
        Get
            Return mvarUser
        End Get
        Set(ByVal value As VeltaLiaUserNode)
            mvarUser = value
        End Set
    End Property

    ''' <summary>
    ''' Created with the form; after a warning-free install it records the network root path against
    ''' the user's customer account.
    ''' </summary>
    Private mvarSwtClient As New VeltaLiaClientSwt
    Public Property SwtClient() As VeltaLiaClientSwt
        Get
            Return mvarSwtClient
        End Get
        Set(ByVal value As VeltaLiaClientSwt)
            mvarSwtClient = value
        End Set
    End Property

    ''' <summary>
    ''' True only while Next or Previous sets SelectedIndex, so tcSqlWizard_Deselecting lets that
    ''' change through. At all other times a click on a tab header is cancelled, so pages cannot be
    ''' skipped.
    ''' </summary>
    Private mvarIgnoreTabDeselect As Boolean = False
    Public Property IgnoreTabDeselect() As Boolean
        Get
            Return mvarIgnoreTabDeselect
        End Get
        Set(ByVal value As Boolean)
            mvarIgnoreTabDeselect = value
        End Set
    End Property

    ''' <summary>
    ''' Runs after every tab change, so Previous stays disabled on the first page whichever code
    ''' moved the selection.
    ''' </summary>
    Private Sub tcSqlWizard_Selected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles tcSqlWizard.Selected
        If e.TabPageIndex = 0 Then
            btnPrevious.Enabled = False
        Else
            btnPrevious.Enabled = True
        End If
    End Sub

    Private Sub VeltaLiaDatabaseServerWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Skips the globals lookup at design time. At run time the upgrade checkbox appears only
        ' in developer mode, and btnInstallDb_Click runs the upgrade only when it is checked.
        If Me.DesignMode Then
            Exit Sub
        Else
            chkPerformUpgrades.Visible = VeltaLiaGlobals.Current.DeveloperMode
        End If
    End Sub

    ''' <summary>
    ''' Hide does not dispose the form, so the entered values and flags remain if the form is shown
    ''' again.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

#End Region

    ''' <summary>
    ''' Set True only by a successful Test Connection and reset by every change to server or
    ''' installer-credential inputs, so ValidateStep4 forces a retest after any edit.
    ''' </summary>
    Private mvarDatabaseTested As Boolean = False
    Public Property DatabaseTested() As Boolean
        Get
            Return mvarDatabaseTested
        End Get
        Set(ByVal value As Boolean)
            mvarDatabaseTested = value
        End Set
    End Property

    ''' <summary>
    ''' Set once InstallDb succeeds; it blocks a second install and is the only condition
    ''' ValidateStep6 checks.
    ''' </summary>
    Private mvarDatabaseInstalled As Boolean = False
    Public Property DatabaseInstalled() As Boolean
        Get
            Return mvarDatabaseInstalled
        End Get
        Set(ByVal value As Boolean)
            mvarDatabaseInstalled = value
        End Set
    End Property

    ''' <summary>
    ''' Filled by ValidateStep1 from the proposed path label and handed to SetNetworkRoot when the
    ''' install starts.
    ''' </summary>
    Private mvarFileServerPath As String
    Public Property FileServerPath() As String
        Get
            Return mvarFileServerPath
        End Get
        Set(ByVal value As String)
            mvarFileServerPath = value
        End Set
    End Property

#Region "Navigation"

    ''' <summary>
    ''' Checks the current page first; intPreviousTabIndex holds the target index, one past the
    ''' current page. Example: with 7 pages, a passing check on index 5 moves to index 6, and
    ''' because 6 + 1 equals TabCount, Next is disabled.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        Dim intTabIndex As Integer = tcSqlWizard.SelectedIndex
        Dim intPreviousTabIndex As Integer

        If ValidateCurrentStep(intTabIndex) Then

            intPreviousTabIndex = intTabIndex + 1
            ' The flag must bracket the assignment, or the Deselecting handler would cancel this
            ' programmatic move.
            IgnoreTabDeselect = True
            tcSqlWizard.SelectedIndex = intPreviousTabIndex
            IgnoreTabDeselect = False
            btnPrevious.Enabled = True
            If intPreviousTabIndex + 1 = tcSqlWizard.TabCount Then
                btnNext.Enabled = False
            Else
                If intPreviousTabIndex = tcSqlWizard.TabCount Then
                    Me.Close()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Page index maps to its validator; any index above 5 passes without checks.
    ''' </summary>
    Private Function ValidateCurrentStep(ByVal intPageIndex As Integer) As Boolean
        Select Case intPageIndex
            Case 0 : Return ValidateStep1()
            Case 1 : Return ValidateStep2()
            Case 2 : Return ValidateStep3()
            Case 3 : Return ValidateStep4()
            Case 4 : Return ValidateStep5()
            Case 5 : Return ValidateStep6()
            Case Else : Return True
        End Select
    End Function

    ''' <summary>
    ''' Example: from index 1 it moves to 0 and disables Previous. From index 0 the target is -1, so
    ''' it does not move and Previous stays disabled. Next is always re-enabled because the page is
    ''' no longer the last.
    ''' </summary>
    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click

        Dim intTabIndex As Integer = tcSqlWizard.SelectedIndex
        Dim intPreviousTabIndex As Integer = intTabIndex - 1
        If intPreviousTabIndex >= 0 Then
            IgnoreTabDeselect = True
            tcSqlWizard.SelectedIndex = intPreviousTabIndex
            IgnoreTabDeselect = False
        End If
        If intPreviousTabIndex <= 0 Then
            btnPrevious.Enabled = False
        End If
        btnNext.Enabled = True
    End Sub

    ''' <summary>
    ''' Cancelling keeps the current page, so the tab headers act only as progress markers.
    ''' </summary>
    Private Sub tcSqlWizard_Deselecting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tcSqlWizard.Deselecting
        If Not IgnoreTabDeselect Then
            e.Cancel = True
        End If
    End Sub

#End Region

#Region "File Server Properties"

    Private Sub fnbFileServer_FolderChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fnbFileServer.FolderNameChanged
        UpdatedProposedPath()
    End Sub
    Private Sub txtAldenorStudioFolder_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAldenorStudioFolder.TextChanged
        UpdatedProposedPath()
    End Sub
    ''' <summary>
    ''' Example: with no folder chosen and folder name "Studio" the label reads "&lt;Network
    ''' Path&gt;\Studio"; with a folder chosen, the folder gets a trailing slash and the name is
    ''' appended.
    ''' </summary>
    Private Sub UpdatedProposedPath()
        If fnbFileServer.FolderName = String.Empty Then
            lblProposedPath.Text = "<Network Path>\" + txtAldenorStudioFolder.Text
        Else
            lblProposedPath.Text = FileSpecWithTrailingSlash(fnbFileServer.FolderName) + txtAldenorStudioFolder.Text
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order: folder chosen, folder exists, name given, then a write test. The write
    ''' test targets the chosen network folder itself; the proposed subfolder is not created here.
    ''' </summary>
    Private Function ValidateStep1() As Boolean

        If fnbFileServer.FolderName = String.Empty Then
            VeltaLiaMessageBox.ShowError("Please select the network path for the File Server.")
            Return False
        End If

        If Not SwDirectory.DirectoryExists(fnbFileServer.FolderName) Then
            VeltaLiaMessageBox.ShowError("The network path does not exist.  Please specify a network path that exists.")
            Return False
        End If

        If txtAldenorStudioFolder.Text = String.Empty Then
            VeltaLiaMessageBox.ShowError("Please select the folder name for the File Server.")
            Return False
        End If

        'Test to see that we can write to the data path
        Dim strTestFileSpec As String = FileSpecWithTrailingSlash(fnbFileServer.FolderName) + "testwrite.txt"
        ' FileWriteAll returns error text, and empty means success; the test file is deleted on
        ' both paths so none is left behind.
        Dim strErrorMessage As String = FileWriteAll(strTestFileSpec, "Test Write")
        If strErrorMessage <> String.Empty Then
            VeltaLiaMessageBox.ShowError("You do not have sufficient privileges to write to this directory")
            If FileExists(strTestFileSpec) Then FileDelete(strTestFileSpec, False)
            Return False
        Else
            If FileExists(strTestFileSpec) Then FileDelete(strTestFileSpec, False)
        End If

        ' Stored only after every check passes, so FileServerPath never holds an unvalidated path.
        FileServerPath = lblProposedPath.Text
        Return True
    End Function

#End Region

#Region "SQL Server Properties"

    ''' <summary>
    ''' Only requires non-empty text for whichever server mode is selected; whether the server is
    ''' reachable is checked later by Test Connection.
    ''' </summary>
    Private Function ValidateStep2() As Boolean

        If rbtLanServer.Checked Then
            If cmbServer.Text <> String.Empty Then Return True
            VeltaLiaMessageBox.ShowMessage("Please specify the name of the SQL Server.")
            Return False
        Else
            If txtServerAddress.Text <> String.Empty Then Return True
            VeltaLiaMessageBox.ShowMessage("Please specify either the IP address or the URL of the SQL Server.")
            Return False
        End If
    End Function

    ''' <summary>
    ''' Fills the list only on the first drop-down; the refresh button clears it and queries again.
    ''' </summary>
    Private Sub cmbServer_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbServer.DropDown
        If cmbServer.Items.Count = 0 Then
            PopulateServerList()
        End If
    End Sub

    Private Sub btnRefreshServerList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefreshServerList.Click
        cmbServer.Items.Clear()
        PopulateServerList()
    End Sub

    ''' <summary>
    ''' Any error text from SqlServerList.Servers stays in strError. A Nothing result leaves the
    ''' list empty, and the user can still type a server name.
    ''' </summary>
    Private Sub PopulateServerList()

        HourglassOn(Me)
        Dim strError As String = String.Empty

        Dim lstServers As List(Of String) = SqlServerList.Servers(strError)
        If Not lstServers Is Nothing Then
            cmbServer.Items.AddRange(lstServers.ToArray)
        End If

        HourglassOff(Me)

    End Sub

    ''' <summary>
    ''' Enables only the input that matches the chosen mode; GetInstallerConnectionString reads the
    ''' same radio button to pick which text to use.
    ''' </summary>
    Private Sub rbtLanServer_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtLanServer.CheckedChanged
        cmbServer.Enabled = rbtLanServer.Checked
        btnRefreshServerList.Enabled = rbtLanServer.Checked
        txtServerAddress.Enabled = Not rbtLanServer.Checked
        DatabaseTested = False
    End Sub

    ''' <summary>
    ''' Handles both list selection and typed text, so any change to the server name needs a new
    ''' test.
    ''' </summary>
    Private Sub cmbServer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbServer.SelectedIndexChanged, cmbServer.TextChanged
        DatabaseTested = False
    End Sub

    Private Sub txtServerAddress_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtServerAddress.TextChanged
        DatabaseTested = False
    End Sub

#End Region

#Region "SQL Server Authentication Properties"

    ''' <summary>
    ''' SQL authentication passes only when both username and password are non-empty.
    ''' </summary>
    Private Function ValidateStep3() As Boolean
        If rbtWindowsAuthentication.Checked Then Return True
        If txtInstallerUsername.Text <> String.Empty AndAlso txtInstallerPassword.Text <> String.Empty Then Return True
        VeltaLiaMessageBox.ShowMessage("Please specify the Username and Password for logging into the SQL Server to install the database.")
        Return False
    End Function

    Private Sub rbtWindowsAuthentication_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbtWindowsAuthentication.CheckedChanged
        txtInstallerPassword.Enabled = Not rbtWindowsAuthentication.Checked
        txtInstallerUsername.Enabled = Not rbtWindowsAuthentication.Checked
        DatabaseTested = False
    End Sub

    Private Sub txtInstallerUsername_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInstallerUsername.TextChanged
        DatabaseTested = False
    End Sub

    Private Sub txtInstallerPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInstallerPassword.TextChanged
        DatabaseTested = False
    End Sub

#End Region

#Region "Test Connection"

    Private Sub btnTestConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTestConnection.Click
        'Test that the SQL Server Connection info is correct.  In particular,
        'test that both SQL and Windows Authentication are enabled if we are using
        'Windows Authentication.

        Dim c As SwDbConnection
        Dim strConnection As String = GetInstallerConnectionString()
        Dim strError As String

        HourglassOn(Me)

        'Try at least twice to get a connection
        strError = String.Empty
        c = Nothing

        ' Tries twice and leaves the loop on the first success, so strError holds only the last
        ' attempt's error.
        For intCount As Integer = 1 To 2
            c = GetConnection(strConnection)
            c.ExecuteScalarDate("SELECT GetDate()", strError, Nothing)
            If strError = String.Empty Then Exit For
        Next

        HourglassOff(Me)

        'If we are using Windows Authentication in the connection and
        'we can't connect, then give a hint that the SQL Server
        'should allow both SQL and Windows Authentication
        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to connect to the SQL Server: " + strError)
        Else
            If rbtWindowsAuthentication.Checked Then

                ' A second probe uses SQL credentials without Integrated Security. If that error
                ' says the user is not associated with a trusted connection, the server accepts
                ' Windows logins only. Any other error from this probe is ignored and success is
                ' reported.
                strConnection = "Data Source="
                If rbtLanServer.Checked Then
                    strConnection += cmbServer.Text
                Else
                    strConnection += txtServerAddress.Text
                End If
                strConnection += ";Initial Catalog=master;"

                'For testing purposes only, bogus credentials are used.
                strConnection += "User Id=TestUser;Password=TestPassword;"

                HourglassOn(Me)

                c = GetConnection(strConnection)
                strError = String.Empty
                c.ExecuteScalarDate("SELECT GetDate()", strError, Nothing)

                HourglassOff(Me)

                If strError.Contains("The user is not associated with a trusted SQL Server connection") Then
                    VeltaLiaMessageBox.ShowError("The SQL Server needs to be configured to allow both SQL Authentication and Windows Authentication.  Refer to the instructions and screen image on this form for more details.")
                    Exit Sub
                End If

            End If
            ' Reached after a successful SQL-authentication test, or when the
            ' Windows-authentication probe did not show Windows-only mode.
            VeltaLiaMessageBox.ShowMessage("Connected to SQL Server Successfully")
            DatabaseTested = True
        End If
    End Sub

    Private Function ValidateStep4() As Boolean
        If Not DatabaseTested Then
            VeltaLiaMessageBox.ShowMessage("Please perform the 'Test Connection' to verify the connection to the database")
            Return False
        End If
        Return True
    End Function

#End Region

#Region "Aldenor User Properties"

    Private Sub chkUseDefaultAldenorUser_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUseDefaultAldenorUser.CheckedChanged
        If chkUseDefaultAldenorUser.Checked Then
            txtAldenorUsername.Text = "AldenorStudioUser"
            txtAldenorPassword.Text = "<DefaultUserPassword>"
            txtAldenorPassword.Enabled = False
            txtAldenorUsername.Enabled = False
        Else
            txtAldenorPassword.Clear()
            txtAldenorUsername.Clear()
            txtAldenorPassword.Enabled = True
            txtAldenorUsername.Enabled = True
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Only the database name is required here; the Aldenor username and password are not checked.
    ''' </summary>
    Private Function ValidateStep5() As Boolean
        If txtDatabaseName.Text <> String.Empty Then Return True
        VeltaLiaMessageBox.ShowMessage("Please specify the name of the database to be created.")
        Return False
    End Function

    ''' <summary>
    ''' Example: LAN server "SRV1" with Windows authentication gives "Data Source=SRV1;Initial
    ''' Catalog=master;Integrated Security=True;Connect Timeout=6;". It targets master because the
    ''' new database does not exist yet.
    ''' </summary>
    Private Function GetInstallerConnectionString() As String
        Dim strConnection As String = "Data Source="
        If rbtLanServer.Checked Then
            strConnection += cmbServer.Text
        Else
            strConnection += txtServerAddress.Text
        End If
        strConnection += ";Initial Catalog=master;"
        If rbtWindowsAuthentication.Checked Then
            strConnection += "Integrated Security=True;"
        Else
            strConnection += "User Id=" + txtInstallerUsername.Text + ";Password=" + txtInstallerPassword.Text + ";"
        End If
        strConnection += "Connect Timeout=6;"

        Return strConnection

    End Function

    ''' <summary>
    ''' Each installer event advances the bar by one, which is why the maximum is set to
    ''' GetNumberInstallSteps. DoEvents lets the label repaint while the install runs on the UI
    ''' thread.
    ''' </summary>
    Private Sub DbInstaller_IncrementProgress(ByVal sender As Object, ByVal e As VeltaLiaDbInstallerEventArgs)
        lblSqlStatus.Text = "Status: " + e.Status
        Application.DoEvents()

        pbDatabaseStatus.Increment(1)

    End Sub

    ''' <summary>
    ''' Sequence: set the network root, install through master, store the runtime connection string,
    ''' optionally upgrade, show and log messages, then on zero warnings register the root path,
    ''' sync users and restart.
    ''' </summary>
    Private Sub btnInstallDb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInstall.Click
        If DatabaseInstalled Then
            VeltaLiaMessageBox.ShowError("The database has already been installed.")
            Exit Sub
        End If

        ' The network root is set before install, so the NetworkLogPath read later is based on
        ' FileServerPath.
        VeltaLiaGlobals.Current.SetNetworkRoot(FileServerPath)

        HourglassOn(Me)

        Dim Installer As New VeltaLiaDatabaseInstaller

        'Create a connection string for the installer
        Dim strConnectionString As String = GetInstallerConnectionString()

        'Get the database name
        Dim strDatabaseName As String = txtDatabaseName.Text
        ' Also guards a direct click; the cursor is restored before leaving.
        If strDatabaseName = String.Empty Then
            HourglassOff(Me)
            Exit Sub
        End If
        pbDatabaseStatus.Maximum = Installer.GetNumberInstallSteps
        pbDatabaseStatus.Value = 0

        Dim strUser As String = txtAldenorUsername.Text
        Dim strPassword As String = txtAldenorPassword.Text

        AddHandler Installer.IncrementProgress, AddressOf DbInstaller_IncrementProgress

        Dim Messages As New SwMessageCollection

        ' Returns error text, and empty means success. On failure the handler is removed and the
        ' cursor restored, and DatabaseInstalled stays False so the user can retry.
        Dim strErrorMsg As String = Installer.InstallDb(strConnectionString, strDatabaseName, strUser, strPassword, Messages)
        If strErrorMsg <> String.Empty Then
            strErrorMsg = "Unable to complete the database installation: " + strErrorMsg
            VeltaLiaMessageBox.ShowError(strErrorMsg)
            RemoveHandler Installer.IncrementProgress, AddressOf DbInstaller_IncrementProgress
            HourglassOff(Me)
            Exit Sub
        End If

        ' Builds the runtime connection string against the new database with the Aldenor user,
        ' replacing "(local)" with "localhost". Example: "(local)", database "Studio", user "u"
        ' gives "Data Source=localhost;Initial Catalog=Studio;User Id=u;Password=...". Unlike the
        ' installer string it has no timeout.
        strConnectionString = "Data Source="
        If Not rbtLanServer.Checked Then
            strConnectionString += txtServerAddress.Text
        ElseIf cmbServer.Text = "(local)" Then
            strConnectionString += "localhost"
        Else
            strConnectionString += cmbServer.Text
        End If
        strConnectionString += ";Initial Catalog=" + txtDatabaseName.Text + ";User Id=" + strUser + ";Password=" + strPassword
        VeltaLiaGlobals.Current.SetSqlConnectionString(strConnectionString)

        If chkPerformUpgrades.Checked Then
            ' Uses the new runtime connection string and adds its results to the same message
            ' collection, so they appear in the viewer and the log.
            Installer.UpgradeDatabase(strConnectionString, "1.0.15", Messages)
        End If

        ' Set before the warning check, so even an install with warnings cannot be run again from
        ' this form.
        DatabaseInstalled = True

        RemoveHandler Installer.IncrementProgress, AddressOf DbInstaller_IncrementProgress


        ' The viewer is modal, so the log file is written only after the user closes it.
        Dim v As New VeltaLiaMessageCollectionViewer
        v.Initialize(Messages, "Database Installation", Nothing, False, False)
        v.ShowDialog()

        Dim strLog As String = Messages.GetMessageLog(False, vbCrLf)

        ' The folder is created if missing, and DbInstall.log records every collected message.
        Dim strLogFolder As String = FileSpecWithTrailingSlash(VeltaLiaGlobals.Current.NetworkLogPath)
        SwDirectory.DirectoryEnsureExists(strLogFolder)
        FileWriteAll(strLogFolder + "DbInstall.log", strLog)

        ' Only a warning-free install finishes setup; otherwise the cursor is restored and the
        ' form stays open. strConnectionString is reused for the error text from
        ' SetStudioStartPath and SynchUserLists, and empty means success.
        If Messages.WarningCount() = 0 Then

            strConnectionString = SwtClient.SetStudioStartPath(User.CustomerAccountNumber.Value, VeltaLiaGlobals.Current.NetworkRootPath)
            If strConnectionString <> String.Empty Then
                VeltaLiaMessageBox.ShowError("Unable to set the File System root path on the Aldenor Database: " + strConnectionString)
                HourglassOff(Me)
                Exit Sub
            End If

            strConnectionString = VeltaLiaUserManager.SynchUserLists()
            If strConnectionString <> String.Empty Then
                VeltaLiaMessageBox.ShowError("Unable to synchronize the user lists: " + strConnectionString)
                HourglassOff(Me)
                Exit Sub
            End If

            VeltaLiaMessageBox.ShowMessage("Your Server Setup was completed successfully.  Aldenor Studio will now restart to allow these changes to take effect.")
            ' Restart reloads the application with the connection string and network root set
            ' above.
            Application.Restart()
        End If

        HourglassOff(Me)

    End Sub

    ''' <summary>
    ''' True only after an install got past the InstallDb error check.
    ''' </summary>
    Private Function ValidateStep6() As Boolean
        Return DatabaseInstalled
    End Function

End Class
