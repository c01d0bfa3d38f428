' Edits the studio service's settings on a tabbed form. Initialize loads a VeltaLiaServiceSettings
' from the settings file, puts its values into the controls, and copies its lists into
' BindingLists bound to grids. Save copies everything back and serializes the whole object to the
' same path with XmlSerializer. Folders work differently: Add, Edit and Delete change
' mvarSettings.FolderList at once, while grid changes stay in the BindingLists until Save.
' Initialize must run before any grid button or Save, since both need the settings and the bound
' lists.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports Aldenor.IO
Imports Aldenor.Qt.UI.Application

''' <summary>
''' Edits the settings of the studio's Windows service (VeltaLiaServiceSettings in
''' ServiceSettings.xml): which of its parts run, the drop folders, the e-mail domain mappings, the
''' mail settings and the companies each part serves. The service reads the file when it starts.
''' </summary>
Public Class VeltaLiaFormServiceConfigurationMultiServer
    Inherits VeltaLiaFormStudioTool

#Region "Member Variables"
    Private WithEvents tcSettings As New TabControl
    Private WithEvents chkEmailMonitor As New CheckBox
    Private WithEvents chkPasswordMonitor As New CheckBox
    Private WithEvents chkCloudShareProcessor As New CheckBox
    Private WithEvents chkFileNotificationProcessor As New CheckBox
    Private WithEvents chkTaskScheduler As New CheckBox
    Private WithEvents chkMobileWebService As New CheckBox
    Private WithEvents nudMaxEmails As New NumericUpDown
    Private WithEvents nudMaxEmailSizeMb As New NumericUpDown
    Private WithEvents lvFolders As New ListView
    Private WithEvents btnAdd As New Button
    Private WithEvents btnEdit As New Button
    Private WithEvents btnDelete As New Button
    Private WithEvents dgvDomainMappings As New DataGridView
    Private WithEvents txtSmtpServer As New TextBox
    Private WithEvents nudSmtpPort As New NumericUpDown
    Private WithEvents txtFromEmail As New TextBox
    Private WithEvents txtToEmail As New TextBox
    Private WithEvents txtCloudFromAddress As New TextBox
    Private WithEvents txtCloudSubject As New TextBox
    Private WithEvents txtCloudBody As New TextBox
    Private WithEvents nudCloudPollingInterval As New NumericUpDown
    Private WithEvents txtMobileIpAddress As New TextBox
    Private WithEvents nudMobilePort As New NumericUpDown
    Private WithEvents txtMobileRoot As New TextBox
    Private WithEvents dgvTaskSchedulerServers As New DataGridView
    Private WithEvents dgvMobileWebServiceServers As New DataGridView
    Private WithEvents dgvCloudServers As New DataGridView
    Private WithEvents btnSave As New Button

    ''' <summary>
    ''' Nothing until Initialize; this is the object that Save updates and writes to the file.
    ''' </summary>
    Private mvarSettings As VeltaLiaServiceSettings
    ''' <summary>
    ''' A separate list of the domain mappings for the grid; rows added or removed here reach
    ''' mvarSettings only when Save assigns the list back.
    ''' </summary>
    Private mvarDomainMappings As BindingList(Of VeltaLiaServiceDomainMapping)
    ''' <summary>
    ''' The lists behind the three company grids, held the same way as mvarDomainMappings.
    ''' </summary>
    Private mvarTaskSchedulerServers As BindingList(Of VeltaLiaCompanyConnectionInfo)
    Private mvarMobileWebServiceServers As BindingList(Of VeltaLiaCompanyConnectionInfo)
    Private mvarCloudServers As BindingList(Of VeltaLiaCompanyConnectionInfo)
#End Region

    Public Sub New()
        Me.Text = "Windows Service"
        Me.Size = New Size(700, 520)
        btnClose.SetBounds(600, 450, 75, 23)
        btnSave.Text = "Save"
        btnSave.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSave.SetBounds(519, 450, 75, 23)
        tcSettings.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        tcSettings.SetBounds(12, 12, 663, 430)

        ' Services tab: one box for each part of the service, then the two e-mail limits.
        Dim tpServices As TabPage = AddPage("Services")
        Dim intTop As Integer = 12
        ' The six boxes are stacked 26 pixels apart starting at 12, which leaves intTop at 168 for
        ' the two numeric boxes below.
        For Each chk As CheckBox In New CheckBox() {chkEmailMonitor, chkPasswordMonitor, chkCloudShareProcessor, chkFileNotificationProcessor, chkTaskScheduler, chkMobileWebService}
            chk.SetBounds(12, intTop, 300, 24)
            tpServices.Controls.Add(chk)
            intTop += 26
        Next
        chkEmailMonitor.Text = "E-mail monitor (drop folders)"
        chkPasswordMonitor.Text = "Password monitor"
        chkCloudShareProcessor.Text = "Cloud share processor"
        chkFileNotificationProcessor.Text = "File notifications"
        chkTaskScheduler.Text = "Task scheduler"
        chkMobileWebService.Text = "Mobile web service"
        ' Maximum is raised after placing the box; NumericUpDown's range defaults to 0 to 100, and
        ' Initialize assigns the stored value, which must fall inside the range or the assignment
        ' throws.
        AddLabeled(tpServices, "Most e-mails per pass:", nudMaxEmails, intTop + 10, 100)
        nudMaxEmails.Maximum = 100000
        AddLabeled(tpServices, "Largest e-mail (MB):", nudMaxEmailSizeMb, intTop + 38, 100)
        nudMaxEmailSizeMb.Maximum = 10000
        ' One decimal place, so sizes such as 2.5 MB can be entered.
        nudMaxEmailSizeMb.DecimalPlaces = 1

        Dim tpFolders As TabPage = AddPage("Folders")
        lvFolders.View = View.List
        lvFolders.HideSelection = False
        lvFolders.MultiSelect = False
        lvFolders.SetBounds(12, 12, 540, 370)
        btnAdd.Text = "Add..."
        btnAdd.SetBounds(560, 12, 80, 23)
        btnEdit.Text = "Edit..."
        btnEdit.SetBounds(560, 41, 80, 23)
        btnDelete.Text = "Delete"
        btnDelete.SetBounds(560, 70, 80, 23)
        tpFolders.Controls.AddRange(New Control() {lvFolders, btnAdd, btnEdit, btnDelete})

        ' The domain mappings grid takes the whole page, 330 pixels tall.
        AddGrid(AddPage("Domain Mappings"), "Mail to a domain whose alias ends with the suffix goes to the account", dgvDomainMappings, 8, 330)

        Dim tpMail As TabPage = AddPage("Mail")
        AddLabeled(tpMail, "SMTP server:", txtSmtpServer, 12, 300)
        AddLabeled(tpMail, "SMTP port:", nudSmtpPort, 40, 80)
        nudSmtpPort.Maximum = 65535
        AddLabeled(tpMail, "Errors from:", txtFromEmail, 68, 300)
        AddLabeled(tpMail, "Errors to:", txtToEmail, 96, 300)
        AddLabeled(tpMail, "Invitations from:", txtCloudFromAddress, 136, 300)
        AddLabeled(tpMail, "Invitation subject:", txtCloudSubject, 164, 300)
        AddLabeled(tpMail, "Invitation text:", txtCloudBody, 192, 480)
        txtCloudBody.Multiline = True
        txtCloudBody.Height = 120
        AddLabeled(tpMail, "Cloud polling (min):", nudCloudPollingInterval, 322, 80)
        ' Polling can be set up to 1440 minutes, one day.
        nudCloudPollingInterval.Maximum = 1440

        ' Companies tab: the mobile web service address above the three company grids.
        Dim tpCompanies As TabPage = AddPage("Companies")
        AddLabeled(tpCompanies, "Mobile service address:", txtMobileIpAddress, 8, 150)
        AddLabeled(tpCompanies, "Port:", nudMobilePort, 36, 80)
        nudMobilePort.Maximum = 65535
        AddLabeled(tpCompanies, "Root:", txtMobileRoot, 64, 150)
        ' The three company grids sit 98 pixels apart, each with its own label and Add and Remove
        ' buttons.
        AddGrid(tpCompanies, "Task scheduler", dgvTaskSchedulerServers, 92, 70)
        AddGrid(tpCompanies, "Mobile web service", dgvMobileWebServiceServers, 190, 70)
        AddGrid(tpCompanies, "Cloud shares", dgvCloudServers, 288, 70)

        Me.Controls.AddRange(New Control() {tcSettings, btnSave})
    End Sub

    Private Function AddPage(strText As String) As TabPage
        Dim tp As New TabPage(strText)
        tcSettings.TabPages.Add(tp)
        Return tp
    End Function

    Private Shared Sub AddLabeled(tp As TabPage, strLabel As String, ctl As Control, intTop As Integer, intWidth As Integer)
        Dim lbl As New Label With {.Text = strLabel}
        ' The label sits 3 pixels lower than its control so the text lines up, and every control
        ' starts at x 155.
        lbl.SetBounds(12, intTop + 3, 140, 16)
        ctl.SetBounds(155, intTop, intWidth, 20)
        tp.Controls.Add(lbl)
        tp.Controls.Add(ctl)
    End Sub

    ''' <summary>A titled grid with Add and Remove buttons (each button's Tag is its grid).</summary>
    Private Sub AddGrid(tp As TabPage, strLabel As String, dgv As DataGridView, intTop As Integer, intHeight As Integer)
        Dim lbl As New Label With {.Text = strLabel}
        lbl.SetBounds(12, intTop + 4, 440, 16)
        ' Tag links each button to its grid, so the two shared handlers below serve every grid.
        Dim btnAddRow As New Button With {.Text = "Add", .Tag = dgv}
        btnAddRow.SetBounds(486, intTop, 75, 23)
        Dim btnRemoveRow As New Button With {.Text = "Remove", .Tag = dgv}
        btnRemoveRow.SetBounds(567, intTop, 75, 23)
        AddHandler btnAddRow.Click, AddressOf btnAddRow_Click
        AddHandler btnRemoveRow.Click, AddressOf btnRemoveRow_Click
        ' Rows are added only through the Add button, which adds through the bound list.
        dgv.AllowUserToAddRows = False
        dgv.SetBounds(12, intTop + 26, 630, intHeight)
        tp.Controls.AddRange(New Control() {lbl, btnAddRow, btnRemoveRow, dgv})
    End Sub

    Private Sub btnAddRow_Click(sender As Object, e As EventArgs)
        ' AddNew on the BindingList bound to the grid appends a new item, which the grid then
        ' shows as a row; the grid must already have been bound by Initialize.
        CType(CType(CType(sender, Button).Tag, DataGridView).DataSource, IBindingList).AddNew()
    End Sub

    Private Sub btnRemoveRow_Click(sender As Object, e As EventArgs)
        Dim dgv As DataGridView = CType(CType(sender, Button).Tag, DataGridView)
        If dgv.CurrentRow Is Nothing Then Exit Sub
        ' The grid is bound directly to the list, so the row index is also the item's index in the
        ' list.
        CType(dgv.DataSource, IBindingList).RemoveAt(dgv.CurrentRow.Index)
    End Sub

    Private Shared Sub BindGrid(dgv As DataGridView, source As Object)
        dgv.AutoGenerateColumns = True
        dgv.DataSource = source
        ' A SqlServerConnection property, if the item type has one, is not shown as a column; the
        ' value stays on the objects.
        If dgv.Columns.Contains("SqlServerConnection") Then dgv.Columns.Remove("SqlServerConnection")
        dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
    End Sub

    ''' <summary>The settings as loaded and, after Save, as written.</summary>
    Public ReadOnly Property Settings As VeltaLiaServiceSettings
        Get
            Return mvarSettings
        End Get
    End Property

    ''' <summary>Loads ServiceSettings.xml (written with the defaults when it is missing).</summary>
    Public Overloads Sub Initialize(images As ImageList, ByRef strError As String)
        If VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        lvFolders.SmallImageList = images
        mvarSettings = New VeltaLiaServiceSettings
        ' strError goes back to the caller; the controls below are filled from mvarSettings
        ' whether or not it is set.
        mvarSettings.LoadFromXml(VeltaLiaGlobals.Current.ServiceSettingsXmlFilePath, strError, True)

        chkEmailMonitor.Checked = mvarSettings.EmailMonitorEnabled
        chkPasswordMonitor.Checked = mvarSettings.PasswordMonitorEnabled
        chkCloudShareProcessor.Checked = mvarSettings.CloudShareProcessorEnabled
        chkFileNotificationProcessor.Checked = mvarSettings.FileNotificationProcessorEnabled
        chkTaskScheduler.Checked = mvarSettings.TaskSchedulerEnabled
        chkMobileWebService.Checked = mvarSettings.MobileWebServiceEnabled
        nudMaxEmails.Value = mvarSettings.MaxEmailsToProcess
        ' The stored Double becomes a Decimal for the box, and Save converts it back with CDbl.
        nudMaxEmailSizeMb.Value = CDec(mvarSettings.MaxEmailSizeAllowedMb)
        LoadFolderList()
        ' The settings list is copied into a new List, so the BindingList does not wrap the
        ' settings list itself.
        mvarDomainMappings = New BindingList(Of VeltaLiaServiceDomainMapping)(New List(Of VeltaLiaServiceDomainMapping)(mvarSettings.DomainMappingList))
        BindGrid(dgvDomainMappings, mvarDomainMappings)
        txtSmtpServer.Text = mvarSettings.SmtpServer.Host
        nudSmtpPort.Value = mvarSettings.SmtpServer.Port
        txtFromEmail.Text = mvarSettings.FromEmail
        txtToEmail.Text = mvarSettings.ToEmail
        txtCloudFromAddress.Text = mvarSettings.CloudInvitationFromAddress
        txtCloudSubject.Text = mvarSettings.CloudInvitationSubjectLine
        txtCloudBody.Text = mvarSettings.CloudInvitationBody
        nudCloudPollingInterval.Value = mvarSettings.CloudPollingInterval
        txtMobileIpAddress.Text = mvarSettings.MobileWebServiceIpAddress
        nudMobilePort.Value = mvarSettings.MobileWebServicePort
        txtMobileRoot.Text = mvarSettings.MobileWebServiceRoot
        mvarTaskSchedulerServers = New BindingList(Of VeltaLiaCompanyConnectionInfo)(New List(Of VeltaLiaCompanyConnectionInfo)(mvarSettings.TaskSchedulerServerList))
        mvarMobileWebServiceServers = New BindingList(Of VeltaLiaCompanyConnectionInfo)(New List(Of VeltaLiaCompanyConnectionInfo)(mvarSettings.MobileWebServiceConnectionSettingsList))
        mvarCloudServers = New BindingList(Of VeltaLiaCompanyConnectionInfo)(New List(Of VeltaLiaCompanyConnectionInfo)(mvarSettings.CloudConnectionSettingsList))
        BindGrid(dgvTaskSchedulerServers, mvarTaskSchedulerServers)
        BindGrid(dgvMobileWebServiceServers, mvarMobileWebServiceServers)
        BindGrid(dgvCloudServers, mvarCloudServers)
        ' Nothing is selected after loading, so Edit and Delete start disabled.
        EnableButtons()
    End Sub

#Region "Folders"
    Private Sub LoadFolderList()
        lvFolders.Items.Clear()
        For Each strFolder As String In mvarSettings.FolderList
            ' Each path is shown with the Container_Normal image from the ImageList passed to
            ' Initialize.
            lvFolders.Items.Add(strFolder, "Container_Normal")
        Next
    End Sub

    Private Sub EnableButtons()
        btnEdit.Enabled = lvFolders.SelectedItems.Count > 0
        btnDelete.Enabled = lvFolders.SelectedItems.Count > 0
    End Sub

    Private Sub lvFolders_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvFolders.SelectedIndexChanged
        EnableButtons()
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Dim formEditFolder As New VeltaLiaFormServiceEditFolder()
        formEditFolder.Initialize("")
        ' Cancel, or an empty path from the dialog, adds nothing.
        If formEditFolder.ShowDialog() = DialogResult.OK AndAlso formEditFolder.FolderPath <> String.Empty Then
            mvarSettings.FolderList.Add(formEditFolder.FolderPath)
            LoadFolderList()
        End If
        EnableButtons()
    End Sub

    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        ' Edit is enabled only when an item is selected, so SelectedItems(0) exists.
        Dim strOld As String = lvFolders.SelectedItems(0).Text
        Dim formEditFolder As New VeltaLiaFormServiceEditFolder()
        formEditFolder.Initialize(strOld)
        If formEditFolder.ShowDialog() = DialogResult.OK Then
            ' IndexOf finds the first equal string, so when paths are duplicated the first one is
            ' replaced.
            mvarSettings.FolderList(mvarSettings.FolderList.IndexOf(strOld)) = formEditFolder.FolderPath
            LoadFolderList()
        End If
        EnableButtons()
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' Remove takes out the first entry equal to the selected text.
        mvarSettings.FolderList.Remove(lvFolders.SelectedItems(0).Text)
        LoadFolderList()
        ' After the reload nothing is selected, so Edit and Delete are disabled again.
        EnableButtons()
    End Sub
#End Region

    ''' <summary>Takes the values of the controls into Settings and writes ServiceSettings.xml.</summary>
    Public Function Save() As String
        ' Commits the cell being edited in each grid, so its value reaches the bound item before
        ' the lists are read.
        For Each dgv As DataGridView In New DataGridView() {dgvDomainMappings, dgvTaskSchedulerServers, dgvMobileWebServiceServers, dgvCloudServers}
            dgv.EndEdit()
        Next
        mvarSettings.EmailMonitorEnabled = chkEmailMonitor.Checked
        mvarSettings.PasswordMonitorEnabled = chkPasswordMonitor.Checked
        mvarSettings.CloudShareProcessorEnabled = chkCloudShareProcessor.Checked
        mvarSettings.FileNotificationProcessorEnabled = chkFileNotificationProcessor.Checked
        mvarSettings.TaskSchedulerEnabled = chkTaskScheduler.Checked
        mvarSettings.MobileWebServiceEnabled = chkMobileWebService.Checked
        mvarSettings.MaxEmailsToProcess = CInt(nudMaxEmails.Value)
        mvarSettings.MaxEmailSizeAllowedMb = CDbl(nudMaxEmailSizeMb.Value)
        ' ToList builds a new list from the BindingList, so rows added or removed in the grid
        ' afterwards do not change mvarSettings.
        mvarSettings.DomainMappingList = mvarDomainMappings.ToList
        mvarSettings.SmtpServer.Host = txtSmtpServer.Text
        mvarSettings.SmtpServer.Port = CInt(nudSmtpPort.Value)
        mvarSettings.FromEmail = txtFromEmail.Text
        mvarSettings.ToEmail = txtToEmail.Text
        mvarSettings.CloudInvitationFromAddress = txtCloudFromAddress.Text
        mvarSettings.CloudInvitationSubjectLine = txtCloudSubject.Text
        mvarSettings.CloudInvitationBody = txtCloudBody.Text
        mvarSettings.CloudPollingInterval = CInt(nudCloudPollingInterval.Value)
        mvarSettings.MobileWebServiceIpAddress = txtMobileIpAddress.Text
        mvarSettings.MobileWebServicePort = CInt(nudMobilePort.Value)
        mvarSettings.MobileWebServiceRoot = txtMobileRoot.Text
        mvarSettings.TaskSchedulerServerList = mvarTaskSchedulerServers.ToList
        mvarSettings.MobileWebServiceConnectionSettingsList = mvarMobileWebServiceServers.ToList
        mvarSettings.CloudConnectionSettingsList = mvarCloudServers.ToList
        ' The same path that Initialize read from.
        Dim strPath As String = VeltaLiaGlobals.Current.ServiceSettingsXmlFilePath
        Try
            SwDirectory.DirectoryEnsureExists(Global.System.IO.Path.GetDirectoryName(strPath))
            ' FileMode.Create replaces the whole file; the settings object has already been
            ' updated in memory even if this write fails.
            Using stream As New Global.System.IO.FileStream(strPath, Global.System.IO.FileMode.Create)
                Call New XmlSerializer(GetType(VeltaLiaServiceSettings)).Serialize(stream, mvarSettings)
            End Using
        Catch ex As Exception
            ' A failure in creating the folder, opening the file or serializing becomes the
            ' returned message.
            Return "Unable to save the service settings: " & ex.Message
        End Try
        Return String.Empty
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim strError As String = Save()
        VeltaLiaMessageBox.ShowError(strError)
        ' After a failed save the form stays open with the values as entered.
        If strError = String.Empty Then Me.Close()
    End Sub
End Class
