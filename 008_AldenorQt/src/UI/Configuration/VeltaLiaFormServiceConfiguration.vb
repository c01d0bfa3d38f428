' Drives a dialog for managing a background Windows service: installing, removing, starting,
' stopping and restarting it, choosing the account it logs on as, editing its folder list and
' editing its e-mail settings. Initialize must run before anything else, because it creates the
' service object that every other method reads. Edits only raise one of three dirty flags.
' EnableButtons turns those flags and the service state into the Apply button's state, and
' ApplyChanges saves each dirty area in a fixed order. A separate button queries the database for
' node aliases and writes them to a CSV file of e-mail addresses, which it then opens.
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Qt.Server
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.UI.Application
Imports System.ServiceProcess
Imports System.Text

Namespace UI.Configuration
Public Class VeltaLiaFormServiceConfiguration
    Private mvarStudioService As VeltaLiaStudioService
    Private mvarFolderListHasChanged As Boolean
    Private mvarUserAccountHasChanged As Boolean
    ''' <summary>
    ''' While True, the UserAccountHasChanged setter discards every write. This lets code fill the
    ''' account controls without their change events marking the account as edited.
    ''' </summary>
    Private mvarIgnoreAccountChanges As Boolean
    Private mvarSettingsHaveChanged As Boolean
    Private mvarServiceConfig As VeltaLiaStudioServiceConfig

    Public Property StudioService() As VeltaLiaStudioService
        Get
            Return mvarStudioService
        End Get
        Set(value As VeltaLiaStudioService)
            mvarStudioService = value
        End Set
    End Property

    Public Property ServiceConfig() As VeltaLiaStudioServiceConfig
        Get
            Return mvarServiceConfig
        End Get
        Set(value As VeltaLiaStudioServiceConfig)
            mvarServiceConfig = value
        End Set
    End Property

    Public Property FolderListHasChanged() As Boolean
        Get
            Return mvarFolderListHasChanged
        End Get
        Set(value As Boolean)
            mvarFolderListHasChanged = value
        End Set
    End Property

    Public Property SettingsHaveChanged() As Boolean
        Get
            Return mvarSettingsHaveChanged
        End Get
        Set(value As Boolean)
            mvarSettingsHaveChanged = value
        End Set
    End Property

    ''' <summary>
    ''' The setter drops assignments of both True and False while IgnoreAccountChanges is set. Code
    ''' that clears this flag must therefore do so outside an ignore block.
    ''' </summary>
    Public Property UserAccountHasChanged() As Boolean
        Get
            Return mvarUserAccountHasChanged
        End Get
        Set(value As Boolean)
            If Not IgnoreAccountChanges Then
                mvarUserAccountHasChanged = value
            End If
        End Set
    End Property

    Public Property IgnoreAccountChanges() As Boolean
        Get
            Return mvarIgnoreAccountChanges
        End Get
        Set(value As Boolean)
            mvarIgnoreAccountChanges = value
        End Set
    End Property

    ''' <summary>
    ''' The order matters: StudioService is Nothing until this line, and the folder list and account
    ''' controls are filled before EnableButtons reads them. The error text from
    ''' LoadAccountInformation is not used here.
    ''' </summary>
    Public Sub Initialize(ByVal images As ImageList)

        Me.StudioService = New VeltaLiaStudioService()
        VeltaLiaMessageBox.ShowError(Me.StudioService.FolderListError)
        Me.lvFolders.SmallImageList = images
        Me.LoadFolderList()
        Me.LoadAccountInformation()
        LoadEmailSettings()
        Me.EnableButtons()

    End Sub


#Region "Handle Service"

    ''' <summary>
    ''' After installing, the account information is reloaded, because LoadAccountInformation only
    ''' fills the account controls when the service is installed.
    ''' </summary>
    Private Sub btnInstall_Click(sender As System.Object, e As System.EventArgs) Handles btnInstall.Click
        Dim errorMessage As String

        Call SwForm.HourglassOn(Me)
        errorMessage = Me.StudioService.InstallService()
        Call SwForm.HourGlassOff(Me)
        If errorMessage <> String.Empty Then
            Call VeltaLiaMessageBox.ShowError("Unable to install service: " & errorMessage)
        Else
            Call VeltaLiaMessageBox.ShowMessage("Service Installed")
        End If
        Call Me.LoadAccountInformation()
        Call Me.EnableButtons()

    End Sub
    Private Sub btnUninstall_Click(sender As System.Object, e As System.EventArgs) Handles btnUninstall.Click
        Dim errorMessage As String

        Call SwForm.HourglassOn(Me)
        errorMessage = Me.StudioService.UninstallService()
        Call SwForm.HourGlassOff(Me)
        If errorMessage <> String.Empty Then
            Call VeltaLiaMessageBox.ShowError("Unable to uninstall service: " & errorMessage)
        Else
            Call VeltaLiaMessageBox.ShowMessage("Service Uninstalled")
        End If
        Call Me.EnableButtons()

    End Sub
    Private Sub btnStart_Click(sender As System.Object, e As System.EventArgs) Handles btnStart.Click
        Dim errorMessage As String

        Call SwForm.HourglassOn(Me)
        errorMessage = Me.StudioService.StartService()
        Call SwForm.HourGlassOff(Me)
        If errorMessage <> String.Empty Then
            Call VeltaLiaMessageBox.ShowError("Unable to start service: " & errorMessage)
        Else
            Call VeltaLiaMessageBox.ShowMessage("Service Started")
        End If
        Call Me.EnableButtons()

    End Sub
    Private Sub btnStop_Click(sender As System.Object, e As System.EventArgs) Handles btnStop.Click
        Dim errorMessage As String

        Call SwForm.HourglassOn(Me)
        errorMessage = Me.StudioService.StopService()
        Call SwForm.HourGlassOff(Me)
        If errorMessage <> String.Empty Then
            Call VeltaLiaMessageBox.ShowError("Unable to stop service: " & errorMessage)
        Else
            Call VeltaLiaMessageBox.ShowMessage("Service Stopped")
        End If
        Call Me.EnableButtons()

    End Sub
    Private Sub btnRestart_Click(sender As System.Object, e As System.EventArgs) Handles btnRestart.Click
        Dim errorMessage As String

        Call SwForm.HourglassOn(Me)
        errorMessage = Me.StudioService.RestartService()
        Call SwForm.HourGlassOff(Me)
        If errorMessage <> String.Empty Then
            Call VeltaLiaMessageBox.ShowError("Unable to restart service: " & errorMessage)
        Else
            Call VeltaLiaMessageBox.ShowMessage("Service Restarted")
        End If
        Call Me.EnableButtons()

    End Sub

#End Region

#Region "Update User Name/Password"

    ''' <summary>
    ''' Returns an error text, or an empty string on success. It maps the service's account type to
    ''' the combo index: User is 0, NetworkService 1, LocalService 2 and LocalSystem 3.
    ''' GetSelectedServiceAccountType relies on the same mapping.
    ''' </summary>
    Private Function LoadAccountInformation() As String
        Dim errorMessage As String
        Dim accountType As ServiceAccount

        errorMessage = String.Empty
        ' Setting SelectedIndex and Text below fires the change handlers. Suppressing the flag
        ' keeps those programmatic changes from enabling Apply, although EnableButtons is still
        ' called.
        Me.IgnoreAccountChanges = True

        If Me.StudioService.ServiceInstalled Then
            Dim username As String

            username = String.Empty
            ' The code reads username and errorMessage after this call, so it expects
            ' GetAccountType to fill both. Only the User case copies the username into the text
            ' box.
            accountType = Me.StudioService.GetAccountType(username, errorMessage)
            If errorMessage = String.Empty Then
                Select Case accountType
                    Case ServiceAccount.NetworkService
                        Me.cmbAccountType.SelectedIndex = 1

                    Case ServiceAccount.LocalService
                        Me.cmbAccountType.SelectedIndex = 2

                    Case ServiceAccount.LocalSystem
                        Me.cmbAccountType.SelectedIndex = 3

                    Case ServiceAccount.User
                        Me.txtAccountUsername.Text = username
                        Me.cmbAccountType.SelectedIndex = 0

                End Select
            End If
        End If

        ' Suppression ends here on every path, including when the service is not installed or
        ' GetAccountType reports an error.
        Me.IgnoreAccountChanges = False
        Return errorMessage

    End Function

    Private Sub cmbAccountType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbAccountType.SelectedIndexChanged

        Call Me.AccountInformationChanged()

    End Sub

    Private Sub txtAccountUsername_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtAccountUsername.TextChanged

        Call Me.AccountInformationChanged()

    End Sub

    Private Sub txtAccountPassword_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtAccountPassword.TextChanged

        Call Me.AccountInformationChanged()

    End Sub

    Private Sub txtAccountConfirmPassword_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtAccountConfirmPassword.TextChanged

        Call Me.AccountInformationChanged()

    End Sub

    ''' <summary>
    ''' Shared by all four account controls. Any keystroke or selection counts as an edit, even one
    ''' that restores the original value.
    ''' </summary>
    Private Sub AccountInformationChanged()

        Me.UserAccountHasChanged = True
        Call Me.EnableButtons()

    End Sub

    ''' <summary>
    ''' Inverse of the mapping in LoadAccountInformation. An index of -1 or above 3 matches no case,
    ''' so the function returns the enum's default value, which for
    ''' System.ServiceProcess.ServiceAccount is LocalService.
    ''' </summary>
    Private Function GetSelectedServiceAccountType() As ServiceAccount
        Select Case Me.cmbAccountType.SelectedIndex
            Case 0
                Return ServiceAccount.User

            Case 1
                Return ServiceAccount.NetworkService

            Case 2
                Return ServiceAccount.LocalService

            Case 3
                Return ServiceAccount.LocalSystem

        End Select

    End Function

    ''' <summary>
    ''' The password and its confirmation are compared only for the User account type. For every
    ''' type, the username and password text are still passed to the service.
    ''' </summary>
    Private Function UpdateLogOnAs() As String
        Dim errorMessage As String
        Dim accountType As ServiceAccount

        errorMessage = String.Empty
        accountType = Me.GetSelectedServiceAccountType()

        If accountType = ServiceAccount.User Then
            If Me.txtAccountPassword.Text <> Me.txtAccountConfirmPassword.Text Then
                errorMessage = "The passwords do not match"
            End If
        End If
        If errorMessage = String.Empty Then
            errorMessage = Me.StudioService.UpdateLogOnAs(accountType, Me.txtAccountUsername.Text, Me.txtAccountPassword.Text)
        End If
        Return errorMessage

    End Function

#End Region

#Region "List Of Folders"

    ''' <summary>
    ''' Rebuilds the list view from the service's FolderList. Every item uses the "Container_Normal"
    ''' key from the ImageList passed to Initialize.
    ''' </summary>
    Private Sub LoadFolderList()
        Dim thisFolder As String

        Me.lvFolders.Items.Clear()
        For Each thisFolder In Me.StudioService.FolderList
            Me.lvFolders.Items.Add(thisFolder, "Container_Normal")
        Next thisFolder

    End Sub
    Private Sub lvFolders_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles lvFolders.SelectedIndexChanged

        Call Me.EnableButtons()

    End Sub
    ''' <summary>
    ''' The new path goes only into the service's in-memory list. Nothing is saved until
    ''' ApplyChanges calls SaveFolderList.
    ''' </summary>
    Private Sub btnAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnAdd.Click
        Dim formEditFolder As VeltaLiaFormServiceEditFolder

        formEditFolder = New VeltaLiaFormServiceEditFolder()
        Call formEditFolder.Initialize("")
        If formEditFolder.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Me.StudioService.FolderList.Add(formEditFolder.FolderPath)
            Call Me.FolderListChanged()
        End If

    End Sub
    Private Sub btnEdit_Click(sender As System.Object, e As System.EventArgs) Handles btnEdit.Click
        Dim selectedItem As System.Windows.Forms.ListViewItem
        Dim formEditFolder As VeltaLiaFormServiceEditFolder

        ' Reading SelectedItems(0) assumes a selection exists. EnableButtons enables Edit only
        ' when at least one item is selected.
        selectedItem = Me.lvFolders.SelectedItems(0)
        formEditFolder = New VeltaLiaFormServiceEditFolder()
        Call formEditFolder.Initialize(selectedItem.Text)
        If formEditFolder.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' The old path is removed and the new one added. FolderListChanged then rebuilds the
            ' list view, so the text set on selectedItem is replaced by the reloaded items.
            Me.StudioService.FolderList.Remove(selectedItem.Text)
            selectedItem.Text = formEditFolder.FolderPath
            Me.StudioService.FolderList.Add(formEditFolder.FolderPath)
            Call Me.FolderListChanged()
        End If

    End Sub
    Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) Handles btnDelete.Click

        ' Like Edit, this relies on EnableButtons disabling Delete when nothing is selected.
        Me.StudioService.FolderList.Remove(Me.lvFolders.SelectedItems(0).Text)
        Call Me.FolderListChanged()

    End Sub
    Private Sub FolderListChanged()

        Me.FolderListHasChanged = True
        Call Me.LoadFolderList()
        Call Me.EnableButtons()

    End Sub
    ''' <summary>
    ''' For example, if the service is installed but not running, Install and Stop are off while
    ''' Uninstall, Start and Restart are on. The user name and password boxes are enabled only for
    ''' the User account type, at index 0.
    ''' </summary>
    Private Sub EnableButtons()

        Me.btnInstall.Enabled = (Not Me.StudioService.ServiceInstalled)
        Me.btnUninstall.Enabled = Me.StudioService.ServiceInstalled
        Me.btnStart.Enabled = ((Not Me.StudioService.ServiceRunning) AndAlso Me.StudioService.ServiceInstalled)
        Me.btnStop.Enabled = Me.StudioService.ServiceRunning
        Me.btnRestart.Enabled = Me.StudioService.ServiceInstalled
        Me.btnEdit.Enabled = (Me.lvFolders.SelectedItems.Count > 0)
        Me.btnDelete.Enabled = (Me.lvFolders.SelectedItems.Count > 0)

        Me.grpLogOnAs.Enabled = Me.StudioService.ServiceInstalled
        Dim canChangePassword As Boolean = (Me.cmbAccountType.SelectedIndex = 0)
        Me.txtAccountUsername.Enabled = canChangePassword
        Me.txtAccountPassword.Enabled = canChangePassword
        Me.txtAccountConfirmPassword.Enabled = canChangePassword

        ' Apply requires the service to be installed. Edits made while it is not installed leave
        ' Apply disabled, so OK closes the dialog without saving them.
        Me.btnApply.Enabled = ((Me.FolderListHasChanged OrElse Me.UserAccountHasChanged OrElse Me.SettingsHaveChanged) AndAlso _
                               (Me.StudioService.ServiceInstalled))
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Changes are applied only when Apply is enabled. If saving fails, Exit Sub keeps the dialog
    ''' open so the user can correct the error.
    ''' </summary>
    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click

        If Me.btnApply.Enabled Then
            If Not Me.ApplyChanges() Then
                Exit Sub
            End If
        End If
        Me.Close()

    End Sub

    Private Sub btnApply_Click(sender As System.Object, e As System.EventArgs) Handles btnApply.Click

        ' The Boolean result is ignored, because ApplyChanges has already shown any error.
        Me.ApplyChanges()

    End Sub

    ''' <summary>
    ''' Saves the dirty areas in this order: folders, then log-on account, then e-mail. Each flag is
    ''' cleared only after its own save succeeds. The first failure jumps to CleanExit and skips the
    ''' later areas. For example, if the folder save fails, all three flags stay set and Apply stays
    ''' enabled.
    ''' </summary>
    Private Function ApplyChanges() As Boolean
        Dim errorMessage As String

        errorMessage = String.Empty
        Call SwForm.HourglassOn(Me)

        If Me.FolderListHasChanged Then
            errorMessage = Me.StudioService.SaveFolderList()
            If errorMessage <> String.Empty Then
                errorMessage = "Unable to save the folder list: " & errorMessage
                GoTo CleanExit
            End If
            Me.FolderListHasChanged = False
        End If
        If Me.UserAccountHasChanged Then
            ' If this step fails after the folders were saved, FolderListHasChanged is already
            ' False and only the account change remains pending.
            errorMessage = UpdateLogOnAs()
            If errorMessage <> String.Empty Then
                errorMessage = "Unable to update the log on information: " & errorMessage
                GoTo CleanExit
            Else
                Me.UserAccountHasChanged = False
            End If
        End If
        If Me.SettingsHaveChanged Then
            ' UpdateEmailSettings returns no error text, so this step never sets errorMessage.
            Call UpdateEmailSettings()
        End If

' Every path ends here. The hourglass is cleared and the buttons are refreshed before any error is
' shown. The function returns False only when an error message was produced.
CleanExit:
        Call SwForm.HourGlassOff(Me)
        Call EnableButtons()
        If errorMessage <> String.Empty Then
            Call VeltaLiaMessageBox.ShowError(errorMessage)
            Return False
        Else
            Return True
        End If

    End Function

#End Region

#Region "Settings"

    ''' <summary>
    ''' Any text change marks the settings as edited, including the changes fired while
    ''' LoadEmailSettings fills the boxes.
    ''' </summary>
    Private Sub txtEmailDomain_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtEmailDomain.TextChanged
        Me.SettingsHaveChanged = True
        EnableButtons()
    End Sub

    Private Sub txtSmtpServer_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtSmtpServer.TextChanged
        Me.SettingsHaveChanged = True
        EnableButtons()
    End Sub

    Private Sub txtErrorEmailAddress_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtErrorEmailAddress.TextChanged
        Me.SettingsHaveChanged = True
        EnableButtons()
    End Sub

    ''' <summary>
    ''' Copies the three boxes into the shared config object before saving. It relies on
    ''' LoadEmailSettings having created ServiceConfig during Initialize.
    ''' </summary>
    Private Sub UpdateEmailSettings()
        Me.ServiceConfig.EmailDomain = Me.txtEmailDomain.Text
        Me.ServiceConfig.SmtpServer = Me.txtSmtpServer.Text
        Me.ServiceConfig.ErrorEmailAddress = Me.txtErrorEmailAddress.Text
        ServiceConfig.SaveSettings()
        Me.SettingsHaveChanged = False
    End Sub

    Private Sub LoadEmailSettings()
        ' A new config object replaces any existing one, so unsaved values set on the previous
        ' object are lost.
        Me.ServiceConfig = New VeltaLiaStudioServiceConfig()
        Me.ServiceConfig.LoadSettings()
        Me.txtEmailDomain.Text = Me.ServiceConfig.EmailDomain
        Me.txtSmtpServer.Text = Me.ServiceConfig.SmtpServer
        Me.txtErrorEmailAddress.Text = Me.ServiceConfig.ErrorEmailAddress
        ' Filling the text boxes above fires their TextChanged handlers, which set this flag.
        ' Resetting it last keeps loaded values from counting as edits.
        Me.SettingsHaveChanged = False
    End Sub

    Private Sub btnGenerateEmails_Click(sender As System.Object, e As System.EventArgs) Handles btnGenerateEmails.Click

        GenerateEmailList()
    End Sub

    Private Sub GenerateEmailList()
        Dim connection As SwDbConnection
        Dim emailData As DataTable
        Dim sql As String
        Dim errorText As String
        Dim fileText As StringBuilder
        Dim filename As String

        Call SwForm.HourglassOn(Me)
        connection = VeltaLiaDatabase.GetConnection()
        ' Joins each alias row to its node by NodeId equal to QTNID within the same project, and
        ' then to its project. Rows are ordered by project name and then by node name.
        sql = "SELECT * FROM VeltaLiaGraphNodeAliases As Aliases" & " " & _
              "INNER JOIN VeltaLiaGraphNodes as Nodes ON Aliases.NodeId = Nodes.QTNID AND Aliases.ProjectId = Nodes.ProjectId" & " " & _
              "INNER JOIN VeltaLiaProjects as Projects ON Projects.ProjectId = Nodes.ProjectId" & " " & _
              "ORDER BY Projects.ProjectName, Nodes.Name"
        errorText = String.Empty
        ' Failures come back through errorText. The hourglass is cleared before the error is
        ' shown, and no file is written.
        emailData = connection.ExecuteDataTable(sql, "Aliases", errorText)
        If errorText <> String.Empty Then
            Call SwForm.HourglassOff(Me)
            Call VeltaLiaMessageBox.ShowError("Unable to create list: " & errorText)
            Exit Sub
        End If

        fileText = New StringBuilder
        fileText.Append("First Name,E-mail Display Name,E-mail Address" & vbNewLine)
        For Each thisRow As DataRow In emailData.Rows
            Dim aliasList As String
            Dim aliases() As String

            ' The Alias column holds a semicolon-separated list, and each entry produces one CSV
            ' row. For example, "sales; info" with domain D yields two rows ending in sales@D and
            ' info@D. An empty value splits into one empty entry, which produces a row whose
            ' address is just "@" followed by the domain.
            aliasList = SwDataRow.GetStringValue(thisRow, "Alias", "", "")
            aliases = aliasList.Split(";"c)
            For Each singleAlias As String In aliases
                ' The project name is written under the "First Name" header and the node
                ' description under "E-mail Display Name". Both go through StrCsv, but the address
                ' column is appended without it.
                fileText.Append(SwString.StrCsv(SwDataRow.GetStringValue(thisRow, "ProjectName", "", "")) & ",")
                fileText.Append(SwString.StrCsv(SwDataRow.GetStringValue(thisRow, "Description", "", "")) & ",")
                ' The domain comes from the text box's current contents, so it may not match the
                ' saved settings.
                fileText.Append(singleAlias.Trim() & "@" & Me.txtEmailDomain.Text & vbNewLine)
            Next
        Next

        ' The file has a fixed name in the application's folder, so each run writes to the same
        ' path.
        filename = SwFile.ApplicationPathWithTrailingSlash() & "EmailAliases.csv"
        Call SwFile.FileWriteAll(filename, fileText.ToString())
        Try
            ' Process.Start with a file path opens the file in the application associated with it
            ' by the shell. The hourglass is cleared whether or not the file opens.
            Process.Start(filename)
            Call SwForm.HourGlassOff(Me)
        Catch ex As Exception
            Call SwForm.HourGlassOff(Me)
            Call VeltaLiaMessageBox.ShowError("Unable to open file: " & ex.Message)
        End Try

    End Sub

#End Region

End Class
End Namespace
