' Lists the cloud accounts of one account type and lets the user add, edit, delete, or reset the
' authorization of the selected one. A second class is the dialog that edits one account's fields.
' Initialize must run first: it stores the connection and type that every later load and every new
' account use. Each change goes through SaveAccount, DeleteAccount or ResetAuthorization, which
' write to the database and then rebuild the whole list with LoadAccounts. Errors travel back as
' strings, empty on success, and the click handlers pass them to VeltaLiaMessageBox.ShowError.
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Qt.UI.Application

''' <summary>
''' The cloud accounts of one type (VeltaLiaCloudAccounts, through SwCloudAccount): lists, adds,
''' edits and deletes them, and clears an account's stored authorization so it is asked for again.
''' </summary>
Public Class VeltaLiaFormCloudAccountList
    Inherits VeltaLiaFormStudioTool

#Region "Member Variables"
    ''' <summary>
    ''' Each item carries its SwCloudAccount in Tag; Accounts and SelectedAccount read the accounts
    ''' back from there.
    ''' </summary>
    Private WithEvents lvAccounts As New ListView
    Private WithEvents btnAdd As New Button
    Private WithEvents btnEdit As New Button
    Private WithEvents btnDelete As New Button
    Private WithEvents btnResetAuthorization As New Button

    Private mvarConnection As SwDbConnection
    ''' <summary>
    ''' Set by Initialize; LoadAccounts keeps only rows of this type, and Add creates new accounts
    ''' with it.
    ''' </summary>
    Private mvarAccountType As SwCloudAccountType
#End Region

    Public Sub New()
        Me.Text = "Cloud Accounts"
        lvAccounts.View = View.Details
        lvAccounts.FullRowSelect = True
        lvAccounts.MultiSelect = False
        lvAccounts.HideSelection = False
        lvAccounts.Columns.Add("Account Name", 160)
        lvAccounts.Columns.Add("User ID", 120)
        lvAccounts.Columns.Add("User Name", 160)
        lvAccounts.Columns.Add("Access Expires", 140)
        lvAccounts.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lvAccounts.SetBounds(12, 12, 600, 385)
        btnAdd.Text = "Add..."
        btnAdd.SetBounds(12, 410, 75, 23)
        btnEdit.Text = "Edit..."
        btnEdit.SetBounds(93, 410, 75, 23)
        btnDelete.Text = "Delete"
        btnDelete.SetBounds(174, 410, 75, 23)
        btnResetAuthorization.Text = "Reset Authorization"
        btnResetAuthorization.SetBounds(255, 410, 130, 23)
        For Each btn As Button In New Button() {btnAdd, btnEdit, btnDelete, btnResetAuthorization}
            btn.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        Next
        Me.Controls.AddRange(New Control() {lvAccounts, btnAdd, btnEdit, btnDelete, btnResetAuthorization})
    End Sub

    ''' <summary>
    ''' Returns an error string, empty on success; a missing connection is refused before any field
    ''' is set.
    ''' </summary>
    Public Overloads Function Initialize(cn As SwDbConnection, intType As SwCloudAccountType) As String
        If cn Is Nothing Then Return "No database connection."
        mvarConnection = cn
        mvarAccountType = intType
        Me.Text = intType.ToString & " Accounts"
        If VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        Return LoadAccounts()
    End Function

    ''' <summary>The accounts listed.</summary>
    Public ReadOnly Property Accounts As List(Of SwCloudAccount)
        Get
            ' Reads the accounts back from the item tags, so it holds just the accounts of
            ' mvarAccountType, in list order.
            Return lvAccounts.Items.Cast(Of ListViewItem).Select(Function(lvi) CType(lvi.Tag, SwCloudAccount)).ToList
        End Get
    End Property

    ''' <summary>
    ''' Loads every cloud account row and keeps those of mvarAccountType, so the filter runs here
    ''' rather than in the query. On a load error it returns before clearing, so the list keeps its
    ''' previous items. After a rebuild no item is selected, and EnableButtons disables the
    ''' selection buttons to match.
    ''' </summary>
    Private Function LoadAccounts() As String
        Dim strError As String = String.Empty
        Dim dt As DataTable = New SwCloudAccount(mvarConnection).LoadDatatableFromDatabase(strError)
        If strError <> String.Empty Then Return strError
        lvAccounts.Items.Clear()
        For Each dr As DataRow In dt.Rows
            Dim acct As New SwCloudAccount(dr, mvarConnection)
            If acct.AccountType <> mvarAccountType Then Continue For
            Dim lvi As New ListViewItem(acct.AccountName)
            lvi.SubItems.Add(acct.CloudAccountId)
            lvi.SubItems.Add(acct.UserName)
            ' An empty date shows as a blank cell; otherwise the "g" format gives short date then
            ' short time in the current culture.
            lvi.SubItems.Add(If(SwDate.IsEmptyDate(acct.AccessExpireDate), "", acct.AccessExpireDate.ToString("g")))
            lvi.Tag = acct
            lvAccounts.Items.Add(lvi)
        Next
        EnableButtons()
        Return String.Empty
    End Function

    ''' <summary>
    ''' MultiSelect is off, so at most one item is selected; Nothing when none is.
    ''' </summary>
    Private ReadOnly Property SelectedAccount As SwCloudAccount
        Get
            If lvAccounts.SelectedItems.Count = 0 Then Return Nothing
            Return CType(lvAccounts.SelectedItems(0).Tag, SwCloudAccount)
        End Get
    End Property

    ''' <summary>
    ''' Edit, Delete and Reset Authorization all need a selected account; Add never depends on the
    ''' selection.
    ''' </summary>
    Private Sub EnableButtons()
        btnEdit.Enabled = SelectedAccount IsNot Nothing
        btnDelete.Enabled = SelectedAccount IsNot Nothing
        btnResetAuthorization.Enabled = SelectedAccount IsNot Nothing
    End Sub

    ''' <summary>Writes the account (a new one gets its row) and lists the accounts again.</summary>
    Public Function SaveAccount(acct As SwCloudAccount) As String
        Dim strError As String = String.Empty
        ' SaveToDatabase reports failure through strError, and only a non-empty error stops the
        ' reload.
        acct.SaveToDatabase(strError)
        If strError <> String.Empty Then Return "Unable to save the account: " & strError
        Return LoadAccounts()
    End Function

    Public Function DeleteAccount(acct As SwCloudAccount) As String
        Dim strError As String = String.Empty
        ' On failure the list is left as it was, with the account still listed.
        acct.DeleteCloudAccount(strError)
        If strError <> String.Empty Then Return "Unable to delete the account: " & strError
        Return LoadAccounts()
    End Function

    ''' <summary>Clears the stored tokens of the account, so the cloud asks for its authorization again.</summary>
    Public Function ResetAuthorization(acct As SwCloudAccount) As String
        Dim strError As String = String.Empty
        ' The credentials are keyed by the account's Id as text; a read error returns before any
        ' token is cleared.
        Dim attributes As SwBoxAuthenticationAttributes = acct.GetCloudCredentials(acct.Id.ToString, strError)
        If strError <> String.Empty Then Return strError
        ' All four token fields are emptied before the single save below, and the list is reloaded
        ' only when both the read and the write succeed.
        attributes.TokenAccess = String.Empty
        attributes.TokenRenewal = String.Empty
        attributes.TokenType = String.Empty
        attributes.TokenAccessExpires = SwDate.EmptyDate
        acct.SaveCloudCredentials(acct.Id.ToString, attributes, strError)
        If strError <> String.Empty Then Return strError
        Return LoadAccounts()
    End Function

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' A new account starts with the form's account type and the stored connection; nothing is
        ' written unless the dialog closes with OK.
        Dim acct As New SwCloudAccount(mvarConnection) With {.AccountType = mvarAccountType}
        Dim frm As New VeltaLiaFormCloudAccountEdit
        frm.Initialize(acct)
        ' The dialog copies its fields into the account only when OK is pressed, so Cancel leaves
        ' the new account unsaved.
        If frm.ShowDialog(Me) = DialogResult.OK Then VeltaLiaMessageBox.ShowError(SaveAccount(acct))
    End Sub

    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        If SelectedAccount Is Nothing Then Exit Sub
        Dim frm As New VeltaLiaFormCloudAccountEdit
        ' SelectedAccount is read again after the dialog closes, before the list is rebuilt, so it
        ' still names the account just edited.
        frm.Initialize(SelectedAccount)
        If frm.ShowDialog(Me) = DialogResult.OK Then VeltaLiaMessageBox.ShowError(SaveAccount(SelectedAccount))
    End Sub

    Private Sub lvAccounts_DoubleClick(sender As Object, e As EventArgs) Handles lvAccounts.DoubleClick
        ' Double-clicking an item acts as Edit, with the same guard against no selection.
        btnEdit_Click(sender, e)
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If SelectedAccount Is Nothing Then Exit Sub
        ' Any answer but Yes cancels; the prompt names the account, for example Delete the account
        ' 'Main'?
        If VeltaLiaMessageBox.ShowConfirmMessage("Delete the account '" & SelectedAccount.AccountName & "'?") <> DialogResult.Yes Then Exit Sub
        VeltaLiaMessageBox.ShowError(DeleteAccount(SelectedAccount))
    End Sub

    Private Sub btnResetAuthorization_Click(sender As Object, e As EventArgs) Handles btnResetAuthorization.Click
        If SelectedAccount Is Nothing Then Exit Sub
        VeltaLiaMessageBox.ShowError(ResetAuthorization(SelectedAccount))
    End Sub

    Private Sub lvAccounts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvAccounts.SelectedIndexChanged
        EnableButtons()
    End Sub
End Class

''' <summary>Edits the name and sign-in of one cloud account.</summary>
Public Class VeltaLiaFormCloudAccountEdit
    Inherits Form

    Private WithEvents txtAccountName As New TextBox
    Private WithEvents txtUserId As New TextBox
    Private WithEvents txtUserName As New TextBox
    Private WithEvents txtPassword As New TextBox
    Private WithEvents btnOK As New Button
    Private WithEvents btnCancel As New Button
    ''' <summary>
    ''' The account handed to Initialize; btnOK_Click writes the four text boxes back into it.
    ''' </summary>
    Private mvarAccount As SwCloudAccount

    Public Sub New()
        Me.Text = "Cloud Account"
        Me.Size = New Size(400, 220)
        Me.StartPosition = FormStartPosition.CenterParent
        ' Rows are laid out 28 pixels apart from 12, so the boxes sit at 12, 40, 68 and 96, above
        ' the buttons at 140; each label is 3 pixels lower to line up with its box's text.
        Dim intTop As Integer = 12
        For Each pair As KeyValuePair(Of String, TextBox) In New Dictionary(Of String, TextBox) From {{"Account Name:", txtAccountName}, {"User ID:", txtUserId}, {"User Name:", txtUserName}, {"Password:", txtPassword}}
            Dim lbl As New Label With {.Text = pair.Key}
            lbl.SetBounds(12, intTop + 3, 100, 16)
            pair.Value.SetBounds(115, intTop, 255, 20)
            Me.Controls.Add(lbl)
            Me.Controls.Add(pair.Value)
            intTop += 28
        Next
        txtPassword.UseSystemPasswordChar = True
        btnOK.Text = "OK"
        btnOK.SetBounds(214, 140, 75, 23)
        btnCancel.Text = "Cancel"
        ' Cancel closes with DialogResult.Cancel without touching the account, and Escape triggers
        ' it through CancelButton.
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.SetBounds(295, 140, 75, 23)
        Me.Controls.AddRange(New Control() {btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    Public Sub Initialize(acct As SwCloudAccount)
        mvarAccount = acct
        ' An Id of 0 is taken as an account not yet saved, so the title reads Add rather than
        ' Edit.
        Me.Text = If(acct.Id = 0, "Add ", "Edit ") & acct.AccountType.ToString & " Account"
        txtAccountName.Text = acct.AccountName
        txtUserId.Text = acct.CloudAccountId
        txtUserName.Text = acct.UserName
        txtPassword.Text = acct.Password
        ' Needed besides the TextChanged handler: assigning an empty name to an already empty box
        ' raises no TextChanged, so a new account would otherwise start with OK enabled.
        btnOK.Enabled = txtAccountName.Text <> String.Empty
    End Sub

    Private Sub txtAccountName_TextChanged(sender As Object, e As EventArgs) Handles txtAccountName.TextChanged
        btnOK.Enabled = txtAccountName.Text <> String.Empty
    End Sub

    ''' <summary>
    ''' The fields are copied into the account only here; setting DialogResult to OK is what tells
    ''' the list form to save.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        mvarAccount.AccountName = txtAccountName.Text
        mvarAccount.CloudAccountId = txtUserId.Text
        mvarAccount.UserName = txtUserName.Text
        mvarAccount.Password = txtPassword.Text
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
