' Handlers for the studio window's Admin and Developer menus. Each one builds a separate tool
' form, initializes it (often with a connection from VeltaLiaDatabase.GetConnection), and then
' shows it either modal or modeless. Initialize calls report failure as a message string, either
' returned or filled in through a msg argument; a non-empty message stops the form from opening
' and goes to VeltaLiaMessageBox.ShowError. Handlers that change server or permission settings
' first close the open project through CloseProject. Users, groups, flags and the ini file are
' shared through VeltaLiaGlobals.Current, which several handlers read and update.
#Region " Imports "

Imports System.Xml

Imports Aldenor.FileDragDrop
Imports Aldenor.Communication
Imports Aldenor.Communication.Browser
Imports Aldenor.Security
Imports Aldenor.Diagnostics
Imports Aldenor.Collections.Primitives
Imports Aldenor.Data
Imports Aldenor.Windows.Forms
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Communication.Email
Imports Aldenor.Applications
Imports Aldenor.Communication.Tcp
Imports Aldenor.Web.Java
Imports Aldenor.Qt
Imports Aldenor.Qt.GlobalStuff
Imports Aldenor.Qt.Pz
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.Node.Connections
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Emails
Imports Aldenor.Qt.Node.Tasks
Imports Aldenor.Qt.Node.Stencils
Imports Aldenor.Qt.Cache
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.Clapton
Imports Aldenor.Qt.UI.Configuration
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.UI.File_System_Sync

#End Region

Partial Public Class frmStudio
  Inherits System.Windows.Forms.Form
  Implements IVeltaLiaStudioForm


#Region " Fields "

#End Region


#Region " Properties "

#End Region


#Region " Public Methods "

  Public Sub mnuDeveloperTzWorkbench_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperTzWorkbench.Click

    Dim msg As String = String.Empty

    ' The workbench opens the Tz manager with the database locale for both locale arguments and
    ' the flag True; the Management Module handler below uses Local and False on the same class.
    Dim form As New VeltaLiaTzFormTzManager
    form.Initialize(PzLocale.Database, PzLocale.Database, True, msg)

    ' Initialize reports problems through msg; if it is non-empty, the form is never shown.
    If Not msg = "" Then

      VeltaLiaMessageBox.ShowError(msg)

      Return

    End If

    ' The form is shown modeless before an item is selected, so the selection is made on a
    ' visible, loaded form.
    form.Show()

    ' The ini entry defaults to blank, and the check below then skips the selection, so nothing is
    ' preselected unless the Developer section names a form.
    Dim tzName As String = VeltaLiaGlobals.Current.IniFile.ReadEntry("Developer", "TzSelectFormNameOnWorkbenchLaunch", "")

    If Not tzName = "" Then

      form.SelectFormItem(tzName)

    End If

    VeltaLiaMessageBox.ShowError(msg)

  End Sub

#End Region


#Region " Event Handlers "

#Region " Admin Menu "

  Private Sub mnuAdminUserManagement_Click(sender As System.Object, e As System.EventArgs) Handles mnuAdminUserManagement.Click

    ' The user must log in again in a dialog prefilled with the current user's email before user
    ' management opens; closing it without OK does nothing.
    Dim loginForm As New VeltaLiaFormSwtLogin
    loginForm.Initialize(False, VeltaLiaGlobals.Current.CurrentUser.EmailAddress.Value, "~~~")
    Dim result As DialogResult = loginForm.ShowDialog()

    If result = DialogResult.OK Then

      Dim user As VeltaLiaUserNode = loginForm.User

      ' Only a user flagged as account manager gets past this point; everyone else sees a message.
      If Not user.IsAccountManager.Value Then

        VeltaLiaMessageBox.ShowMessage("You do not have sufficient privileges to access User Management")

      Else

        SwForm.HourglassOn(Me)
        ' The Everyone group is resynchronized before the editor opens and again after it closes,
        ' so edits made in the dialog are picked up.
        VeltaLiaUserManager.ResynchEveryoneGroup()
        Dim customerAccount As Integer = user.CustomerAccountNumber.Value
        If VeltaLiaGlobals.Current.IsRemotelyLogin Then
          customerAccount = VeltaLiaGlobals.Current.RemoteCustomerAccountNumber
        End If

        ' The same connection object is passed as both the connection and the transaction
        ' argument.
        Dim connection As SwDbConnection = VeltaLiaDatabase.GetConnection()
        Dim transaction As SwDbConnection = connection
        Dim accountManager As New VeltaLiaFormAccountManager
        accountManager.Initialize(connection, transaction, VeltaLiaGlobals.Current.CurrentCustomerAccountNumber, VeltaLiaFormAccountManager.AccountEditMode.Local)
        ' The hourglass is turned off before the modal dialog, so the user edits with a normal
        ' cursor.
        SwForm.HourglassOff(Me)
        accountManager.ShowDialog()

        VeltaLiaUserManager.ResynchEveryoneGroup()
        ' After editing, the global user list is reloaded from the database and written to
        ' encrypted XML, so the cached copy matches the database.
        VeltaLiaGlobals.Current.UserList = VeltaLiaUserManager.GetUserList()

        VeltaLiaGlobals.Current.UserList.SaveToEncryptedXml(False)

        Dim msg As String = String.Empty
        ' GetGroupsFromDatabase reports failure through msg. The global group list is replaced
        ' either way, but it is saved to encrypted XML only on success and only when the session
        ' is not a remote login.
        VeltaLiaGlobals.Current.GroupList = VeltaLiaUserManager.GetGroupsFromDatabase(msg)

        If Not msg = String.Empty Then
          VeltaLiaMessageBox.ShowError("Error updating groups: " & msg)

        Else
          If Not VeltaLiaGlobals.Current.IsRemotelyLogin Then
            VeltaLiaGlobals.Current.GroupList.SaveToEncryptedXml(False)
          End If

        End If

      End If

    End If

  End Sub

  Private Sub mnuAdminPermissionsManagement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdminPermissionsManagement.Click

    Dim dr As DialogResult

    ' Permissions cannot be edited while a project is open. Answering No, or a CloseProject that
    ' returns False, leaves the handler without opening the editor.
    If Not Project Is Nothing Then

      dr = VeltaLiaMessageBox.ShowConfirmMessage("Editing the Permissions Settings requires that the Current Project " &
                                            "be closed. Do you want to close the project and edit the Permissions Settings?",
                                            MessageBoxButtons.YesNo, MessageBoxIcon.Question)

      If dr = DialogResult.Yes Then

        If Not CloseProject() Then Exit Sub

      Else

        Exit Sub

      End If

    End If

    Dim form As New VeltaLiaFormPermissionsManagement
    form.Icon = Icon
    form.Initialize()
    form.ShowDialog()

    ' After the permissions dialog closes, the account is reloaded from local storage and the Tz
    ' menus are rebuilt from it with a fresh connection, so the menus reflect the new settings.
    Dim ca As New VeltaLiaClaptonAccount
    ca.LoadLocally()

    Dim connection As SwDbConnection = VeltaLiaDatabase.GetConnection()

    Dim tzConnections As New VeltaLiaTzConnections(connection, connection)
    CreateTzMenus(tzConnections, ca)

  End Sub

  Private Sub mnuAdminPartsDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdminPartsDatabase.Click

    ' The Shift key held during the click sets offline: the bitwise And with Keys.Shift is
    ' non-zero only when Shift is down.
    Dim offline As Boolean = (ModifierKeys And Keys.Shift) > 0

    Dim adminMode As Boolean
    ' Developer mode always forces admin mode. Otherwise the "AldenorMenu" entry in the Parts
    ' Database Manager ini section decides, and it defaults to False.
    If VeltaLiaGlobals.Current.DeveloperMode = False Then
      adminMode = VeltaLiaGlobals.Current.IniFile.ReadBoolean("Parts Database Manager", "AldenorMenu", False)
    Else

      adminMode = True

    End If

    Dim f As New VeltaLiaFormPzMgrMain
    ' Initialize returns its error text; an empty string lets the form open.
    Dim msg As String = f.Initialize(adminMode)
    If Not msg = String.Empty Then
      VeltaLiaMessageBox.ShowError(msg)
      Exit Sub

    End If

    ' The form is shown first and the database reminder appears over it; OnFormShown runs only
    ' after that reminder is dismissed.
    f.Show()

    If adminMode Then

      VeltaLiaMessageBox.ShowMessage("Remember to select the correct Database")

    ElseIf Not offline Then

    End If

    f.OnFormShown()

    VeltaLiaMessageBox.ShowError(msg)

  End Sub

  Private Sub mnuAdminLibraries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdminLibraries.Click

    Dim form As New VeltaLiaFormServerManageWorkstations()
    form.Initialize()
    form.ShowDialog()

  End Sub

  Private Sub mnuAdminServerConfiguration_Click(sender As System.Object, e As System.EventArgs) Handles mnuAdminServerConfiguration.Click


    ' The same rule as for permissions: the open project must be closed first, and declining or a
    ' failed close aborts.
    If Not Project Is Nothing Then

      Dim result As DialogResult = VeltaLiaMessageBox.ShowConfirmMessage("Editing the Server Configuration Settings requires that the Current Project " &
                                                                     "be closed. Do you want to close the project and edit the Server Configuration Settings?",
                                                                     MessageBoxButtons.YesNo, MessageBoxIcon.Question)

      If result = DialogResult.Yes Then

        If Not CloseProject() Then Exit Sub

      Else

        Exit Sub

      End If

    End If

    ' A local-only installation gets the server wizard for the current user; otherwise the full
    ' configuration form opens.
    If VeltaLiaGlobals.Current.LocalOnly Then

      Dim form As New VeltaLiaFormServerWizard
      form.Initialize(VeltaLiaGlobals.Current.CurrentUser)
      form.ShowDialog()

    Else

      Dim form As New VeltaLiaFormServerConfiguration
      form.Initialize(False)
      form.ShowDialog()

    End If

  End Sub

  Private Sub mnuAdminEnterpriseServerManagement_Click(sender As System.Object, e As System.EventArgs) Handles mnuAdminEnterpriseServerManagement.Click

    Dim msg As String = String.Empty
    Dim form As New VeltaLiaFormEnterpriseManager
    ' The hourglass covers only Initialize, which receives a Tz connections object built from one
    ' connection used for both arguments.
    SwForm.HourglassOn(Me)

    Dim connection As SwDbConnection = VeltaLiaDatabase.GetConnection()
    Dim transaction As SwDbConnection = connection

    msg = form.Initialize(New VeltaLiaTzConnections(connection, transaction))
    SwForm.HourglassOff(Me)

    ' The message goes to ShowError before the check, so both the error path and the success path
    ' pass through this call. The dialog opens only when msg is empty.
    VeltaLiaMessageBox.ShowError(msg)

    If msg = String.Empty Then

      form.ShowDialog()

    End If

    ' Dispose runs whether or not the dialog was shown; forms opened with ShowDialog are not
    ' disposed automatically when they close.
    form.Dispose()


  End Sub

  Private Sub mnuAdminManagementModule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdminManagementModule.Click

    Dim msg As String = String.Empty

    Dim form As New VeltaLiaTzFormTzManager
    ' Same manager class as the workbench, but with the Local locale as the second argument and
    ' False, and retitled for this menu. The form is shown only when Initialize leaves msg empty.
    form.Initialize(PzLocale.Database, PzLocale.Local, False, msg)
    form.Text = "Management Module Administration"

    If Not msg = "" Then
    Else
      form.Show()
    End If

    VeltaLiaMessageBox.ShowError(msg)

  End Sub

  Private Sub mnuAdminCloudAccounts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdminCloudAccounts.Click

    Dim msg As String = String.Empty

    Dim dbConnection As SwDbConnection = VeltaLiaDatabase.GetConnection()

    Dim editor As New VeltaLiaFormCloudAccountList()
    ' The cloud account list is opened for the Box account type only, and the dialog appears only
    ' if Initialize returns an empty message.
    msg = editor.Initialize(dbConnection, SwCloudAccountType.Box)

    If Not msg = "" Then
    Else
      editor.ShowDialog()
    End If

    VeltaLiaMessageBox.ShowError(msg)

  End Sub

  Private Sub mnuAdminWindowsService_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdminWindowsService.Click

    Dim msg As String = String.Empty
    Dim form As New VeltaLiaFormServiceConfigurationMultiServer()

    ' HourglassOn returns a value that is handed back to HourglassOff in the Finally block, so the
    ' cursor is restored even if Initialize throws.
    Dim hourglassActive As Boolean = SwForm.HourglassOn(Me)

    Try

      form.Initialize(tnilImages, msg)
    Finally

      SwForm.HourglassOff(Me, hourglassActive)

    End Try


    form.ShowDialog()

    VeltaLiaMessageBox.ShowError(msg)

  End Sub

  Private Sub mnuAdminTaskScheduler_Click(sender As System.Object, e As System.EventArgs) Handles mnuAdminTaskScheduler.Click

    OpenTaskScheduler()

  End Sub


  ''' <summary>
  ''' Service settings are loaded from XML, and the mobile web service address and port are used to
  ''' open the task scheduler watcher modeless.
  ''' </summary>
  Private Sub OpenTaskScheduler()

    Dim errorMessage As String = String.Empty
    ' Each early Exit Sub still runs the Finally block, so the single ShowError call there reports
    ' whichever step set errorMessage.
    Try

      Dim serviceSettings As New VeltaLiaServiceSettings()
      serviceSettings.LoadFromXml(VeltaLiaGlobals.Current.ServiceSettingsXmlFilePath, errorMessage)

      If Not errorMessage = String.Empty Then

        Exit Sub

      End If

      Dim form As New VeltaLiaFormTaskSchedulerWatcher()
      ' Initialize uses the same errorMessage variable; a failure here stops the watcher from
      ' being shown.
      form.Initialize(serviceSettings.MobileWebServiceIpAddress, serviceSettings.MobileWebServicePort, errorMessage)

      If Not errorMessage = String.Empty Then

        Exit Sub

      End If

      form.Show()

    Finally
      VeltaLiaMessageBox.ShowError(errorMessage)

    End Try

  End Sub


  Private Sub mnuAdminEmergencyRecover_Click(sender As System.Object, e As System.EventArgs) Handles mnuAdminEmergencyRecover.Click

    Dim form As New frmEmergencyRecover()
    form.Initialize()
    form.ShowDialog()

  End Sub

  Private Sub mnuAdminEditChecklist_Click(sender As Object, e As EventArgs)

    ' With an empty project tree there is no root node to open, so nothing happens.
    If tvProjectView.Nodes.Count = 0 Then Exit Sub

    Dim projectNode As VeltaLiaTreeNode = DirectCast(tvProjectView.Nodes(0), VeltaLiaTreeNode)
    ' ActiveTab is set before SetCurrentNode so that the project root opens on the checklist tab.
    projectNode.DataNode.ActiveTab = "Device Checklist Tasks"
    TabManager.SetCurrentNode(projectNode.DataNode,, Nothing)

  End Sub

#End Region

#Region " Developer Menu "

  Private Sub mnuDeveloperViewFileSyncStatus_CheckStateChanged(sender As Object, e As EventArgs) Handles mnuDeveloperViewFileSyncStatus.CheckStateChanged

    ' The checked state is copied to the global flag and saved under Settings as the text of the
    ' Boolean ("True" or "False").
    VeltaLiaGlobals.Current.ViewFileSyncStatus = mnuDeveloperViewFileSyncStatus.Checked
    VeltaLiaGlobals.Current.IniFile.WriteEntry("Settings", "ViewFileSyncStatus", mnuDeveloperViewFileSyncStatus.Checked.ToString)

  End Sub

  Private Sub mnuDeveloperChangeServer_Click(sender As Object, e As EventArgs) Handles mnuDeveloperChangeServer.Click

    Dim f As New frmAdminChangeServerConfig
    f.ShowDialog()

  End Sub

  Private Sub mnuDeveloperWorkPlaceTechUtilities_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeveloperWorkPlaceTechUtilities.Click

    Dim f As New frmWptUtilities
    f.Show()

  End Sub

  Private Sub mnuDeveloperBuildTools_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeveloperBuildTools.Click

    Dim f As New frmDevBuildUtilities
    f.Initialize()
    f.Show()

  End Sub

  Private Sub mnuDevTaskReports_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDevTaskReports.Click

    Dim f As New frmDevTaskTrackingReport
    f.Initialize()
    f.Show()

  End Sub

  Private Sub mnuDeveloperViewExceptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeveloperViewExceptions.Click

    Dim f As New VeltaLiaFormExceptions
    f.Initialize()
    f.ShowDialog()

  End Sub

  Private Sub mnuDeveloperSteveTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeveloperSteveTest.Click

    Dim f As New frmSteve3
    MsgBox("Hello, World!  AAA")
    f.Show()

  End Sub

  Private Sub mnuDeveloperEldefen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeveloperEldefen.Click

    Dim form As New frmDevEldefen
    form.ShowDialog()

  End Sub

  Private Sub mnuDeveloperAccessDbTimeTests_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeveloperAccessDbTimeTests.Click

    Dim form As New VeltaLiaFormAccessDatabaseTests
    form.Show()

  End Sub

  Private Sub mnuDeveloperSqlDocumenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeveloperSqlDocumenter.Click

    Dim form As New frmSqlServerUtilities
    ' The utilities form is given one connection string built from a fixed server and catalog, and
    ' it is disposed after its modal session ends.
    form.AddConnectionString(New SwDbConnection("dbserver.example", "Pz", True).ConnectionString)
    form.ShowDialog()
    form.Dispose()

  End Sub

  Private Sub mnuDeveloperDisconnectProject_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperDisconnectProject.Click

    Dim errorMessage As String
    Dim directories As String()

    ' Only a loaded project that is remote and not checked out can be disconnected; every other
    ' case shows an error and changes nothing.
    If Not Project Is Nothing Then

      If Me.Project.ProjectLocale = VeltaLiaProjectLocale.Remote Then

        If Me.Project.CheckoutStatus = VeltaLiaProjectCheckoutStatus.CheckedOut Then

          VeltaLiaMessageBox.ShowError("This project is currently checked out and cannot be disconnected until it has been checked in.")
          Exit Sub

        End If

        SwForm.HourglassOn(Me)
        ' Setting the ID to 0 and the locale to Local turns the open project into a local one
        ' before its contents are renumbered.
        Me.Project.ProjectID = 0
        Me.Project.ProjectLocale = VeltaLiaProjectLocale.Local

        ' Every email and task on each graph node is given a negative id through its node's
        ' manager, and each non-empty list is saved back.
        For Each graphNode As VeltaLiaGraphNode In Me.Project.ProjectGraph.Nodes.Values

          Dim emailList As VeltaLiaEmailList = graphNode.GetEmailList

          If Not emailList.Count = 0 Then

            For Each emailNode As VeltaLiaEmailNode In emailList

              graphNode.EmailManager.AssigneNegativeEmailId(emailNode)

            Next

            graphNode.EmailManager.SaveEmailList()

          End If

          Dim taskList As VeltaLiaTaskList = graphNode.GetTaskList

          If Not taskList.Count = 0 Then

            For Each task As VeltaLiaTaskNode In taskList

              graphNode.TaskManager.AssignerNegativeTaskId(task)

            Next

            graphNode.TaskManager.SaveTaskList()

          End If

        Next

        ' CheckForRenamedProject receives the project folder name; a non-empty result aborts with
        ' the hourglass cleared.
        errorMessage = Me.Project.FileManager.CheckForRenamedProject(Me.Project.GetProjectFolderName(True))

        If Not errorMessage = String.Empty Then

          VeltaLiaMessageBox.ShowError(errorMessage)
          SwForm.HourglassOff(Me)
          Exit Sub

        End If

        ' The subfolder list is read while the project and its FileManager are still open, because
        ' the cleanup loop below runs after CloseProject.
        directories = SwDirectory.DirectoryGetDirectories(Me.Project.FileManager.ProjectFileSystemRoot)

        ' If closing fails, the handler stops before deleting anything.
        If Not CloseProject() Then
          SwForm.HourglassOff(Me)
          Exit Sub
        End If

        If Not directories Is Nothing Then

          For Each folder As String In directories

            ' Each subfolder's "_~Files.xml" file is deleted if it exists; a Nothing directory
            ' list skips the loop.
            Dim filesFilePath As String = SwFile.FileSpecWithTrailingSlash(folder) & "_~Files.xml"

            If SwFile.FileExists(filesFilePath) Then

              SwFile.FileDelete(filesFilePath)

            End If

          Next

        End If

        SwForm.HourglassOff(Me)
        VeltaLiaMessageBox.ShowMessage("The project has been disconnected")

      Else

        VeltaLiaMessageBox.ShowError("The current project is already in local mode.")

      End If

    Else

      VeltaLiaMessageBox.ShowError("There is no project currently loaded.")

    End If

  End Sub

  Private Sub mnuDeveloperCustomerAccounts_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperCustomerAccounts.Click

    Dim form As New VeltaLiaFormCustomerAccounts()
    Dim connection As SwDbConnection = VeltaLiaDatabase.GetConnection()
    Dim transaction As SwDbConnection = connection
    form.Initialize(connection, transaction)
    form.ShowDialog()

  End Sub

  Private Sub mnuDeveloperStencilErrors_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperStencilErrors.Click

    Dim form As New VeltaLiaMessageCollectionViewer
    ' The viewer lists the error messages collected by the stencil master list while stencils were
    ' loading, under a fixed title.
    form.Initialize(VeltaLiaStencilMasterList.GetStencilMasterList.ErrorMessages, "Stencil Loading Errors")
    form.Show()

  End Sub

  Private Sub mnuDeveloperQtClassBrowser_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperQtClassBrowser.Click

    Dim form As New VeltaLiaFormReflectionClassViewer
    form.Show()

  End Sub

  Private Sub mnuDeveloperPrometheusTester_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperPrometheusTester.Click
    Dim msg As String = String.Empty
    If VeltaLiaGlobals.Current.IniFile.ReadInteger("Application", "PrometheusVersion", 0) = 2 Then
      Stop
    Else
      ' For any PrometheusVersion other than 2, the system editor is initialized; a non-empty
      ' result jumps to ExitOnError without showing the form.
      Dim form As New VeltaLiaFormPrometheusSystemEditor()
      msg = form.Initialize()
      If msg <> String.Empty Then
        GoTo ExitOnError
      End If
      ' The hourglass is cleared on the studio form taken from the globals before the editor is
      ' shown.
      SwForm.HourglassOff(VeltaLiaGlobals.Current.StudioForm)
      form.Show()
    End If
ExitOnError:
    VeltaLiaMessageBox.ShowError(msg)
  End Sub

  Private Sub mnuDeveloperExpressionTester_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperExpressionTester.Click

    Dim form As New VeltaLiaFormPrometheusExpressionTester
    form.Show()

  End Sub

  Private Sub mnuDeveloperDsUcTestBench_Click(sender As Object, e As EventArgs) Handles mnuDeveloperDsUcTestBench.Click

    Dim form As New DsUcFormTestbench
    form.Show()

  End Sub

  Private Sub mnuDeveloperDsControllerCompiler_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperDsControllerCompiler.Click

    Dim form As New DsUcCompilerForm()
    form.Show()

  End Sub

  Private Sub mnuDeveloperDsStencilUtilities_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperDsStencilUtilities.Click
    Dim form As New VeltaLiaFormDsStencilUtilities()
    form.Show()
  End Sub

  Private Sub mnuDeveloperTurnOffDeveloperFlag_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperToggleDeveloperFlag.Click

    ' Each click flips the global developer flag, and the message shows the resulting value.
    VeltaLiaGlobals.Current.DeveloperMode = Not VeltaLiaGlobals.Current.DeveloperMode

    VeltaLiaMessageBox.Show("DeveloperMode set to " & VeltaLiaGlobals.Current.DeveloperMode.ToString)

  End Sub

  Private Sub mnuDeveloperToggleSeBranchFlag_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperToggleSeBranchFlag.Click

    VeltaLiaGlobals.Current.IsSeBranch = Not VeltaLiaGlobals.Current.IsSeBranch

    VeltaLiaMessageBox.ShowMessage("IsSeBranch set to " & VeltaLiaGlobals.Current.IsSeBranch.ToString)

  End Sub

  Private Sub mnuDeveloperHideDeveloperMenu_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperHideDeveloperMenu.Click

    mnuDeveloper.Visible = False

  End Sub

  Private Sub mnuDeveloperToggleShowSystemPropertiesTab_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperToggleShowSystemPropertiesTab.Click

    ' The global flag is flipped, and the menu check mark is then set from it so the two always
    ' agree.
    VeltaLiaGlobals.Current.ShowSystemPropertiesTab = Not VeltaLiaGlobals.Current.ShowSystemPropertiesTab
    mnuDeveloperToggleShowSystemPropertiesTab.Checked = VeltaLiaGlobals.Current.ShowSystemPropertiesTab

  End Sub

  Private Sub mnuDeveloperStencilReports_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperStencilReports.Click

    VeltaLiaStencilMasterList.GetStencilMasterList.GenerateDeviceReports()

  End Sub

  Private Sub mnuDeveloperPzExtProps_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperPzExtProps.Click

    Dim form As New VeltaLiaFormPzExtPropsTest
    ' The test form is initialized from a fixed absolute file path, not from a path taken from
    ' settings.
    Dim fullPath As String = "C:\Aldenor\TfsSource\Aldenor Studio\Aldenor Studio\Application Data\Databases\VeltaLiaPzExtProps.xml"

    form.Initialize(fullPath)
    form.Show()

  End Sub

  Private Sub mnuDeveloperBobTest_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperBobTest.Click

    Dim form As New frmBob
    form.Initialize()
    form.Show()

  End Sub

  Private Sub mnuDeveloperBobPromethiusTestbench_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperBobPromethiusTestbench.Click

    Dim form As New frmBobTestbench
    form.Initialize()
    form.Show()

  End Sub

  Private Sub mnuDeveloperBobSmartEdge_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperBobSmartEdge.Click

    Dim connection As SwDbConnection = VeltaLiaDatabase.GetConnection()
    Dim transaction As SwDbConnection = connection

    Dim form As New VeltaLiaFormAccountManager
    ' The account manager opens in Network edit mode for a literal account number, unlike user
    ' management, which uses the current customer account in Local mode.
    Dim msg As String = form.Initialize(connection, transaction, 10536, VeltaLiaFormAccountManager.AccountEditMode.Network)
    If msg <> String.Empty Then GoTo ExitOnError

    form.ShowDialog()

ExitOnError:
    VeltaLiaMessageBox.ShowError(msg)

  End Sub

  Private Sub mnuDeveloperBobBbTester_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperBobBbTester.Click

    frmQuoteLog.ShowForm()

  End Sub

  Private Sub mnuDeveloperBobCms_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperBobCms.Click
    Dim msg As String = String.Empty
    ' The shared globals are initialized first; their cached user table is passed to the CMS form
    ' below, and a failure skips straight to the error report.
    gBbGlobals.Initialize(msg)
    If msg <> String.Empty Then
      GoTo ExitOnError
    End If

    'Now open the form
    Dim showEditorsSecurity As Boolean = False
    Dim showAddressBook As Boolean = True
    Dim showMarketingModule As Boolean = True
    ' CMS export is allowed only when the ini flag BbCanExportCms is set; it defaults to False.
    Dim bbCanExportCms As Boolean = VeltaLiaGlobals.Current.IniFile.ReadBoolean("Application", "BbCanExportCms", False)

    Dim cmsForm As New SwCmsFormMain
    ' The connection comes from the "BbSystem" catalog entry, not from VeltaLiaDatabase.
    Dim connection As SwDbConnection = SwDbCatalog.GetConnection("BbSystem")

    ' The CMS form gets the connection from the "BbSystem" catalog, the shared ini file, and the
    ' security, address book and marketing flags set above; it is shown only when Initialize
    ' returns an empty string.
    msg = cmsForm.Initialize(connection, VeltaLiaGlobals.Current.IniFile, gBbGlobals.CacheTables.UserTable, showEditorsSecurity, showAddressBook, showMarketingModule, bbCanExportCms)
    If msg = String.Empty Then
      cmsForm.Show()
    End If

ExitOnError:
    ' Unlike the other handlers, this one reports failure with a plain MessageBox and a prefix
    ' describing what could not start.
    If msg <> String.Empty Then MessageBox.Show("Unable to start Contact Management System: " & msg)
  End Sub

  Private Sub mnuDeveloperBobLaborForcastReport_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperBobLaborForcastReport.Click

    frmLaborForecastReport.ShowForm()

  End Sub

  Private Sub mnuDeveloperBobRevenueForcastReport_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperBobRevenueForcastReport.Click

    frmRevenueForecastReport.ShowForm()

  End Sub

  Private Sub mnuDeveloperBobSalesForcastReport_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperBobSalesForcastReport.Click

    frmSalesForecastReport.ShowForm()

  End Sub

  Private Sub mnuDeveloperConstellationTestbench_Click(sender As Object, e As EventArgs) Handles mnuDeveloperConstellationTestbench.Click

    Dim f As New VeltaLiaFormConstellationTestBench
    ' The test bench takes the studio window's icon before it is initialized and shown modeless.
    f.Icon = Icon
    f.Initialize()
    f.Show()

  End Sub

  Private Sub mnuDeveloperExtPropShapeUtilities_Click(sender As System.Object, e As System.EventArgs) Handles mnuDeveloperExtPropShapeUtilities.Click

    Dim form As New VeltaLiaDsExtPropShapeUtilities
    form.Initialize()
    form.Show()

  End Sub


#End Region

#End Region


End Class
