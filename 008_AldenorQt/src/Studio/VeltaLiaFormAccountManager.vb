' Lists the users of one customer account in a list view and opens the user and licence dialogs
' for them. Initialize stores the connection, account and mode, loads offices in Network mode and
' then calls LoadUsers. Each successful edit reloads the list the same way. Button state follows
' the list selection through EnableButtons.
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Qt.SwtServer
Imports Aldenor.Qt.UI.Application

''' <summary>
''' Users and licences of one customer account. Local mode lists and edits the VeltaLiaUsers rows of
''' this server (the connection given); Network mode the account server's users (GetUsers, AddUser,
''' UpdateUser, GetOffices). Users are edited in VeltaLiaFormUserEdit, licences shown in
''' VeltaLiaFormLicenseAccounts.
''' </summary>
Public Class VeltaLiaFormAccountManager
    Inherits VeltaLiaFormStudioTool

    ''' <summary>
    ''' Local reads VeltaLiaUsers through the stored connection; Network reads through the account
    ''' server client.
    ''' </summary>
    Public Enum AccountEditMode
        Local = 1
        Network = 2
    End Enum

#Region "Member Variables"
    Private WithEvents lvUsers As New ListView
    Private WithEvents btnAddUser As New Button
    Private WithEvents btnEditUser As New Button
    Private WithEvents btnViewLicenses As New Button

    Private mvarConnection As SwDbConnection
    Private mvarCustomerAccountNumber As Integer
    Private mvarMode As AccountEditMode
    ''' <summary>
    ''' Created only in Network mode, so it stays Nothing in Local mode and the user dialog receives
    ''' Nothing.
    ''' </summary>
    Private mvarSwtClient As VeltaLiaClientSwt
    ''' <summary>
    ''' Offices of the account, loaded only in Network mode.
    ''' </summary>
    Private mvarOffices As VeltaLiaOfficeList
#End Region

    Public Sub New()
        Me.Text = "Users and Licenses"
        lvUsers.View = View.Details
        lvUsers.FullRowSelect = True
        lvUsers.MultiSelect = False
        lvUsers.HideSelection = False
        lvUsers.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lvUsers.SetBounds(12, 12, 600, 385)
        ' The column order here must match the order in which LoadUsers adds sub-items.
        For Each strColumn As String In New String() {"Last Name", "First Name", "Email", "Windows User", "Active", "Account Manager", "IT Admin", "Permissions Admin"}
            lvUsers.Columns.Add(strColumn, 75)
        Next
        btnAddUser.Text = "Add User..."
        btnAddUser.SetBounds(12, 410, 90, 23)
        btnEditUser.Text = "Edit User..."
        btnEditUser.SetBounds(108, 410, 90, 23)
        btnViewLicenses.Text = "Licenses..."
        btnViewLicenses.SetBounds(204, 410, 90, 23)
        For Each btn As Button In New Button() {btnAddUser, btnEditUser, btnViewLicenses}
            btn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Next
        Me.Controls.AddRange(New Control() {lvUsers, btnAddUser, btnEditUser, btnViewLicenses})
    End Sub

    ''' <summary>
    ''' cnTransaction is the caller's transaction connection; every write goes through cn.
    ''' Returns the first load error, or an empty string.
    ''' </summary>
    Public Overloads Function Initialize(cn As SwDbConnection, cnTransaction As SwDbConnection, intCustomerAccountNumber As Integer, intMode As AccountEditMode) As String
        ' Fails before any field is set.
        If cn Is Nothing Then Return "No database connection."
        Dim strError As String = String.Empty
        mvarConnection = cn
        mvarCustomerAccountNumber = intCustomerAccountNumber
        mvarMode = intMode
        If VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon

        If intMode = AccountEditMode.Network Then
            Me.Text = "Users and Licenses - Account " & intCustomerAccountNumber.ToString
            mvarSwtClient = New VeltaLiaClientSwt
            mvarOffices = mvarSwtClient.GetOffices(intCustomerAccountNumber, strError)
            ' An office load failure returns before the users are loaded, leaving the list empty.
            If strError <> String.Empty Then Return strError
        End If

        ' The load error is returned after the buttons are set, so the form is usable even when
        ' loading failed.
        strError = LoadUsers()
        EnableButtons()
        Return strError
    End Function

    ''' <summary>The users listed, in list order.</summary>
    Public ReadOnly Property Users As List(Of VeltaLiaUserNode)
        Get
            ' Each item's Tag is the user LoadUsers put there. The list follows the view's current
            ' item order.
            Return lvUsers.Items.Cast(Of ListViewItem).Select(Function(lvi) CType(lvi.Tag, VeltaLiaUserNode)).ToList
        End Get
    End Property

    Private Function LoadUsers() As String
        Dim strError As String = String.Empty
        Dim list As New VeltaLiaUserList

        If mvarMode = AccountEditMode.Network Then
            list = VeltaLiaClientSwt.GetUsers(mvarCustomerAccountNumber, strError)
            ' A Nothing list means the account server call failed, and its error is returned as
            ' is.
            If list Is Nothing Then Return strError
        Else
            Dim dt As DataTable = VeltaLiaStudioSql.ExecuteDataTable(mvarConnection, "SELECT * FROM VeltaLiaUsers WHERE CustomerAccountNumber = ? ORDER BY LastName, FirstName", strError, mvarCustomerAccountNumber)
            ' A failed query returns with the reason. Rows come sorted by last name, then first
            ' name.
            If dt Is Nothing Then Return "Unable to get the users: " & strError
            For Each dr As DataRow In dt.Rows
                Dim user As New VeltaLiaUserNode
                user.LoadFromDataRow(dr)
                list.Add(user)
            Next
        End If

        ' The list is rebuilt from scratch, so any selection is lost.
        lvUsers.Items.Clear()
        For Each user As VeltaLiaUserNode In list
            Dim lvi As New ListViewItem(user.LastName.Value)
            lvi.SubItems.Add(user.FirstName.Value)
            lvi.SubItems.Add(user.EmailAddress.Value)
            lvi.SubItems.Add(user.WindowsUserName.Value)
            ' Flag columns show X for True and stay blank for False.
            lvi.SubItems.Add(SwString.IIf(user.IsActive.Value, "X", ""))
            lvi.SubItems.Add(SwString.IIf(user.IsAccountManager.Value, "X", ""))
            lvi.SubItems.Add(SwString.IIf(user.IsITAdmin.Value, "X", ""))
            lvi.SubItems.Add(SwString.IIf(user.IsPermissionsAdmin.Value, "X", ""))
            lvi.Tag = user
            lvUsers.Items.Add(lvi)
        Next
        Return strError
    End Function

    Private Sub EnableButtons()
        ' Edit needs a selected user; Add and Licenses stay enabled.
        btnEditUser.Enabled = lvUsers.SelectedItems.Count > 0
    End Sub

    ''' <summary>
    ''' Opens the user dialog for qtUser (Nothing adds a user); in Local mode the dialog gets no
    ''' account server client and saves the row of this server. Returns whether it was saved.
    ''' </summary>
    Public Function EditUser(qtUser As VeltaLiaUserNode) As Boolean
        Dim frm As New VeltaLiaFormUserEdit
        frm.Initialize(mvarCustomerAccountNumber, qtUser, mvarSwtClient, mvarOffices)
        If frm.ShowDialog(Me) <> DialogResult.OK Then Return False
        ' Reloading drops the selection, so EnableButtons disables Edit until a user is picked
        ' again.
        VeltaLiaMessageBox.ShowError(LoadUsers())
        EnableButtons()
        Return True
    End Function

    Private Sub btnAddUser_Click(sender As Object, e As EventArgs) Handles btnAddUser.Click
        EditUser(Nothing)
    End Sub

    Private Sub btnEditUser_Click(sender As Object, e As EventArgs) Handles btnEditUser.Click
        ' Guards both the button and the double-click path against an empty selection.
        If lvUsers.SelectedItems.Count = 0 Then Exit Sub
        EditUser(CType(lvUsers.SelectedItems(0).Tag, VeltaLiaUserNode))
    End Sub

    Private Sub lvUsers_DoubleClick(sender As Object, e As EventArgs) Handles lvUsers.DoubleClick
        btnEditUser_Click(sender, e)
    End Sub

    Private Sub lvUsers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvUsers.SelectedIndexChanged
        EnableButtons()
    End Sub

    Private Sub btnViewLicenses_Click(sender As Object, e As EventArgs) Handles btnViewLicenses.Click
        Dim frm As New VeltaLiaFormLicenseAccounts
        Dim strError As String = frm.Initialize(mvarCustomerAccountNumber, False)
        ' A licence load error is shown and the dialog is not opened.
        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to get the licenses: " & strError)
            Exit Sub
        End If
        frm.ShowDialog(Me)
    End Sub
End Class
