' A modal dialog for adding or editing one user of a customer account, as chosen by whether
' Initialize gets an existing user node. Initialize must run before the form is used: it sets the
' mode, fills the controls, binds the office list and stores the server client that SaveForm later
' uses. Text changes re-run EnableButtons, so OK is enabled only once the required fields are
' filled. Clicking OK runs ValidateForm and then SaveForm, which copies the controls back into
' User and saves it either locally or through the client, closing with DialogResult.OK only when
' both succeed.
Imports Aldenor.Qt.SwtServer
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Types

Public Class VeltaLiaFormUserEdit

#Region "Member Variables"
    Public Enum EditMode
        NewUser = 1
        EditUser = 2
    End Enum

    Private mvarUserEditMode As EditMode
    Private mvarUser As VeltaLiaUserNode
    Private mvarSwtClient As VeltaLiaClientSwt
    ''' <summary>
    ''' Passed to the save calls for new users and for local saves; an update through the client
    ''' sends only the user node.
    ''' </summary>
    Private mvarCustomerAccountNumber As Integer
#End Region 'Member Variables

#Region "Properties"
    Public Property User() As VeltaLiaUserNode
        Get
            Return MyClass.mvarUser
        End Get
        Set(ByVal value As VeltaLiaUserNode)
            MyClass.mvarUser = value
        End Set
    End Property

    Public Property UserEditMode() As EditMode
        Get
            Return MyClass.mvarUserEditMode
        End Get
        Set(ByVal value As EditMode)
            MyClass.mvarUserEditMode = value
        End Set
    End Property

    Protected Property SwtClient() As VeltaLiaClientSwt
        Get
            Return MyClass.mvarSwtClient
        End Get
        Set(ByVal value As VeltaLiaClientSwt)
            MyClass.mvarSwtClient = value
        End Set
    End Property

    'Return the password
    Public ReadOnly Property Password() As String
        Get
            Return MyClass.txtPassword.Text
        End Get
    End Property

    Public Property CustomerAccountNumber() As Integer
        Get
            Return MyClass.mvarCustomerAccountNumber
        End Get
        Set(ByVal value As Integer)
            MyClass.mvarCustomerAccountNumber = value
        End Set
    End Property
#End Region 'Properties

#Region "Methods"
    ''' <summary>
    ''' Add-mode entry point: passing Nothing as the user makes the full overload build a fresh node
    ''' and title the form "Add User".
    ''' </summary>
    Public Overloads Sub Initialize(ByVal intCustomerAccountNumber As Integer, ByVal swtClient As VeltaLiaClientSwt, offices As VeltaLiaOfficeList)
        Initialize(intCustomerAccountNumber, Nothing, swtClient, offices)
    End Sub

    Public Overloads Sub Initialize(ByVal intCustomerAccountNumber As Integer, ByVal qtUser As VeltaLiaUserNode, ByVal swtClient As VeltaLiaClientSwt, offices As VeltaLiaOfficeList)
        Dim office As VeltaLiaOfficeNode

        CustomerAccountNumber = intCustomerAccountNumber

        'adjust form for type of edit
        If offices Is Nothing OrElse offices.Count = 0 Then
            lblOffice.Visible = False
            cbxOffice.Visible = False
        Else
            cbxOffice.DisplayMember = "OfficeName"
            ' SelectedValue therefore yields the office id, which SaveForm parses back into
            ' User.CustomerOfficeId.
            cbxOffice.ValueMember = "CustomerOfficeId"
            cbxOffice.DataSource = offices
        End If

        If qtUser Is Nothing Then
            Me.Text = "Add User"
            UserEditMode = EditMode.NewUser
            User = New VeltaLiaUserNode
            'newly added users must be enabled to start
            chkDisableUser.Enabled = False
        Else
            Me.Text = "Edit User"
            UserEditMode = EditMode.EditUser
            ' The caller's node itself is kept and modified in place by SaveForm, so its fields
            ' change even if the save call then reports an error.
            User = qtUser
            txtFirstName.Text = qtUser.FirstName.Value
            txtLastName.Text = qtUser.LastName.Value
            txtEmail.Text = qtUser.EmailAddress.Value
            txtWindowsUsername.Text = qtUser.WindowsUserName.Value
            ' Passwords can't be changed here; EnableButtons and ValidateForm check the password
            ' only in NewUser mode.
            txtPassword.ReadOnly = True
            txtExtension.Text = qtUser.Extension.Value
            chkITAdmin.Checked = qtUser.IsITAdmin.Value
            chkAccountManager.Checked = qtUser.IsAccountManager.Value
            chkPermissionsAdmin.Checked = qtUser.IsPermissionsAdmin.Value
            ' "Active" is logically opposite of "Disable"
            chkDisableUser.Checked = Not qtUser.IsActive.Value
            chkSmioSupportContact.Checked = qtUser.SmioAccountAdmin.Value
            chkSmioViewAllHistory.Checked = qtUser.SmioHistoryViewer.Value

            If qtUser.IsLockedOut.Value Then
                ' Enabling the box lets an editor clear an existing lock; SaveForm writes
                ' IsLockedOut only while this box is enabled, so a user who wasn't locked keeps
                ' the stored value.
                chkLockedOut.Enabled = True
                chkLockedOut.Checked = True
            End If

            ' An office id of 0 means no office, so no item is selected. The loop doesn't exit
            ' early, so if several items match, the last one stays selected.
            If qtUser.CustomerOfficeId.Value <> 0 AndAlso offices IsNot Nothing Then
                For Each office In offices
                    If office.CustomerOfficeId.Equals(qtUser.CustomerOfficeId) Then
                        cbxOffice.SelectedItem = office
                    End If
                Next
            End If

        End If

        mvarSwtClient = swtClient
        ' Runs after UserEditMode is set, because the password requirement depends on the mode.
        Me.EnableButtons()

        If VeltaLiaGlobals.Current.IsUserManagementApp Then
            ' The Windows user name box is only hidden, so SaveForm still writes its text: the
            ' loaded value when editing, an empty string for a new user.
            Me.tcPermissions.TabPages.Remove(Me.tpStudioPermissions)
            Me.lblWindowsUserName.Visible = False
            Me.txtWindowsUsername.Visible = False
        End If
    End Sub

    Private Sub EnableButtons()
        Dim blnEnable As Boolean
        ' Example: a new user with first name, last name and email but no password leaves OK
        ' disabled. In EditUser mode the same fields enable it.
        blnEnable = (txtFirstName.Text <> String.Empty) AndAlso _
                    (txtLastName.Text <> String.Empty) AndAlso _
                    (txtEmail.Text <> String.Empty)
        If mvarUserEditMode = EditMode.NewUser Then
            blnEnable = blnEnable AndAlso (txtPassword.Text <> String.Empty)
        End If
        btnOK.Enabled = blnEnable

    End Sub

    ''' <summary>
    ''' Blank required fields can't reach this point because OK stays disabled, so only the email
    ''' format and, for new users, password strength are checked. On failure the offending box gets
    ''' focus.
    ''' </summary>
    Private Function ValidateForm() As Boolean

        If Not SwString.ValidateEmail(txtEmail.Text) Then
            VeltaLiaMessageBox.ShowMessage("Invalid email format")
            txtEmail.Focus()
            Return False
        End If

        If UserEditMode = EditMode.NewUser Then
            If Not VeltaLiaUserNode.ValidPassword(txtPassword.Text) Then
                VeltaLiaMessageBox.ShowError("The password must be at least 6 characters long with one lower case letter, one upper case letter and one digit.")
                txtPassword.Focus()
                Return False
            End If
        End If

        Return True

    End Function


    Private Function ValidateTextBox(ByVal txt As TextBox, ByVal strFieldName As String) As Boolean
        Dim blnRet As Boolean
        If txt.Text = String.Empty Then
            VeltaLiaMessageBox.ShowError("The " & strFieldName & " cannot be blank.")
            txt.Select()
            blnRet = False
        Else

        End If
        Return blnRet
    End Function

    Private Function SaveForm() As Boolean
        Dim strError As String
        User.FirstName.Value = txtFirstName.Text
        User.LastName.Value = txtLastName.Text
        User.EmailAddress.Value = txtEmail.Text
        User.WindowsUserName.Value = txtWindowsUsername.Text
        User.Extension.Value = txtExtension.Text
        User.IsITAdmin.Value = chkITAdmin.Checked
        User.IsPermissionsAdmin.Value = chkPermissionsAdmin.Checked
        User.IsAccountManager.Value = chkAccountManager.Checked
        ' "Active" is logically opposite of "Disabled"
        User.IsActive.Value = Not chkDisableUser.Checked
        User.SmioAccountAdmin.Value = chkSmioSupportContact.Checked
        User.SmioHistoryViewer.Value = chkSmioViewAllHistory.Checked
        If Not cbxOffice.SelectedValue Is Nothing Then
            ' If the selected value doesn't parse, TryParse writes 0 into the office id.
            Integer.TryParse(cbxOffice.SelectedValue.ToString(), User.CustomerOfficeId.Value)
        End If


        If chkLockedOut.Enabled Then User.IsLockedOut.Value = chkLockedOut.Checked

        strError = String.Empty
        If SwtClient Is Nothing Then
            ' No account server client (the account manager's Local mode): the row of this server is written.
            strError = VeltaLiaUserManager.SaveLocalUser(CustomerAccountNumber, User, txtPassword.Text, UserEditMode = EditMode.NewUser)
        ElseIf UserEditMode = EditMode.NewUser Then
            ' Here strError is handed to the call as an argument rather than assigned from a
            ' return value, as UpdateUser's is below.
            SwtClient.AddUser(CustomerAccountNumber, User, txtPassword.Text, strError)
        Else
            strError = SwtClient.UpdateUser(User)
        End If

        ' Any non-empty text counts as a failure; the method then returns False and the dialog
        ' stays open for correction.
        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to save the user information: " & strError)
            Return False
        End If

        Return True

    End Function

#End Region 'Methods

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Validation comes first so nothing is copied into User or sent for saving while the input
        ' is invalid.
        If ValidateForm() Then
            If SaveForm() Then
                DialogResult = Global.System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Nothing is saved here; in add mode the fresh node is dropped, and in edit mode the
        ' caller's node is untouched because only SaveForm writes to it.
        DialogResult = Global.System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub txtFirstName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFirstName.TextChanged
        EnableButtons()
    End Sub

    Private Sub txtLastName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLastName.TextChanged
        EnableButtons()
    End Sub

    Private Sub txtEmail_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmail.TextChanged
        EnableButtons()
    End Sub

    ''' <summary>
    ''' The Windows user name isn't one of the fields EnableButtons checks, so this handler never
    ''' changes the result.
    ''' </summary>
    Private Sub txtWindowsUsername_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWindowsUsername.TextChanged
        EnableButtons()
    End Sub

    Private Sub txtPassword_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
        EnableButtons()
    End Sub

#Region "Checkbox handler methods"
    Private Sub chkSmioAccountManager_CheckedChanged(sender As Object, e As EventArgs) Handles chkSmioAccountManager.CheckedChanged
        ' The two account-manager boxes mirror each other. A WinForms CheckBox raises
        ' CheckedChanged only when its value actually changes, so the mutual updates stop after
        ' one round.
        chkAccountManager.Checked = chkSmioAccountManager.Checked
    End Sub

    Private Sub chkAccountManager_CheckedChanged(sender As Object, e As EventArgs) Handles chkAccountManager.CheckedChanged
        ' Only chkAccountManager is read and written by Initialize and SaveForm; the other box
        ' just follows it.
        chkSmioAccountManager.Checked = chkAccountManager.Checked
    End Sub
#End Region

End Class
