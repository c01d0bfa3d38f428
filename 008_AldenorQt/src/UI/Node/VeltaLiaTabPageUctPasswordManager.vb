' A tab page that lists the graph node's password entries in a list view and lets the user add,
' view, delete or restore, re-password or re-describe them through group boxes shown one at a time
' at ptFormLocation. mvarActiveGroup records which box is open, and IsPageDirty, ValidatePage and
' SavePageToNode read it so that a save from the host runs the same button handler the user would.
' SetSubformInactive enables or disables the action buttons and swaps the list's
' SelectedIndexChanged handler, so a selection change while a box is open closes that box. After
' each successful add, delete, restore or description change, LoadPageFromNode resets the state
' and reloads the list.
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.UI.Application

Namespace UI.Node
Public Class VeltaLiaTabPageUctPasswordManager

    ''' <summary>
    ''' Which group box is open. None means nothing is being edited or viewed.
    ''' </summary>
    Private Enum ActiveGroup
        None
        NewPassword
        ViewPassword
        ChangePassword
        ChangeDescription
    End Enum

    Private ptFormLocation As Point
    ''' <summary>
    ''' True while lvPasswords_SelectedIndexChanged is the attached selection handler. It starts
    ''' False, so no selection handler is attached until the first SetSubformInactive(True) call.
    ''' </summary>
    Private mvarHandleExists As Boolean

    Private mvarActiveGroup As ActiveGroup
    Private mvarNewPassword As Boolean
    ''' <summary>
    ''' The entry captured when the change-password or change-description box opens; the update
    ''' handlers write to this entry rather than re-reading the selection.
    ''' </summary>
    Private mvarEditingPassword As VeltaLiaPasswordNode

    Private Sub VeltaLiaTabPageUctPasswordManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Narrows the base node to VeltaLiaGraphNode. CType throws InvalidCastException if the base
    ''' holds a node of another type.
    ''' </summary>
    Public Shadows Property QtNode() As VeltaLiaGraphNode
        Get
            Return CType(MyBase.QtNode, VeltaLiaGraphNode)
        End Get
        Set(ByVal value As VeltaLiaGraphNode)
            MyBase.QtNode = value
        End Set
    End Property

    ''' <summary>
    ''' The Tag of the first selected item, or Nothing when nothing is selected. Handlers that
    ''' dereference it rely on ChangeItemSelectedButtons disabling their buttons when nothing is
    ''' selected.
    ''' </summary>
    Private ReadOnly Property SelectedPassword() As VeltaLiaPasswordNode
        Get
            If lvPasswords.SelectedItems.Count > 0 Then
                Return CType(lvPasswords.SelectedItems(0).Tag, VeltaLiaPasswordNode)
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string on every path. SetSubformInactive(True) sets the group back to None,
    ''' attaches the normal selection handler and refreshes the buttons before the list reloads, and
    ''' then every group box is hidden.
    ''' </summary>
    Public Overrides Function LoadPageFromNode() As String
        Dim func As String = String.Empty

        lvPasswords.Items.Clear()
        mvarActiveGroup = ActiveGroup.None

        SetSubformInactive(True)
        LoadPasswordList()

        grpChangeDescription.Visible = False
        grpChangePassword.Visible = False
        grpNew.Visible = False
        grpView.Visible = False

        Return func
    End Function

    Private Sub LoadPasswordList()
        Dim err As String = String.Empty
        ' The checkbox value is passed through, so inactive entries are listed only when it is
        ' checked. On error the method exits after the message, leaving the list empty because
        ' LoadPageFromNode has already cleared it.
        Dim plist As VeltaLiaPasswordList = QtNode.PasswordManager.GetPasswordList(chkInactive.Checked, err)
        If err <> String.Empty Then
            err = "Unable to load password list: " & err
            VeltaLiaMessageBox.ShowMessage(err)
            Exit Sub
        End If
        lvPasswords.Items.Clear()
        For Each p As VeltaLiaPasswordNode In plist
            Dim li As New ListViewItem(p.Username.Value)
            ' The icon marks inactive, deleted-but-restorable entries apart from active ones.
            If p.ActiveUser.Value = True Then
                li.ImageKey = "User"
            Else
                li.ImageKey = "UserInactive"
            End If
            li.SubItems.Add(p.Description.Value)
            ' SelectedPassword reads the node back from the Tag.
            li.Tag = p
            lvPasswords.Items.Add(li)
        Next
    End Sub

    ''' <summary>
    ''' Viewing a password does not count as a pending change; only the three editing boxes do.
    ''' </summary>
    Public Overrides Function IsPageDirty() As Boolean
        If ((mvarActiveGroup = ActiveGroup.ChangeDescription) OrElse _
            (mvarActiveGroup = ActiveGroup.ChangePassword) OrElse _
            (mvarActiveGroup = ActiveGroup.NewPassword)) Then
            Return True
        End If
        Return False
    End Function

    Public Overrides Function ConfirmSave() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The change-description box has no check, so any text, including an empty one, passes.
    ''' </summary>
    Public Overrides Function ValidatePage() As Boolean
        If mvarActiveGroup = ActiveGroup.NewPassword Then
            Return ValidateNew()
        ElseIf mvarActiveGroup = ActiveGroup.ChangePassword Then
            Return ValidateChangePassword()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Replays the open box's button handler with Nothing event args. The return value is always
    ''' empty, so a failure shows up only as the message box raised inside that handler.
    ''' </summary>
    Public Overrides Function SavePageToNode() As String
        Dim func As String = String.Empty
        Select Case mvarActiveGroup
            Case ActiveGroup.ChangeDescription
                btnUpdateDescription_Click(Me, Nothing)
            Case ActiveGroup.ChangePassword
                btnUpdatePassword_Click(Me, Nothing)
            Case ActiveGroup.NewPassword
                btnSave_Click(Me, Nothing)
            Case Else
                'Do nothing
        End Select
        Return func
    End Function

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        SetSubformInactive(False)
        txtUsername.Clear()
        txtPassword.Clear()
        txtDescription.Clear()
        ' Every group box is moved to the same spot, which is why only one is shown at a time.
        grpNew.Location = ptFormLocation
        grpNew.Visible = True
        txtUsername.Select()
        mvarActiveGroup = ActiveGroup.NewPassword
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        If ValidateNew() Then
            Dim err As String = String.Empty
            err = QtNode.PasswordManager.AddNewPassword(txtUsername.Text, txtPassword.Text, txtDescription.Text)
            If err <> String.Empty Then
                VeltaLiaMessageBox.ShowMessage("Unable to create new password: " & err)
            Else
                ' Reloading hides grpNew and resets the group to None, closing the form.
                LoadPageFromNode()
            End If
        End If
    End Sub

    Private Function ValidateNew() As Boolean
        ' Username and password are both required; the description may be empty.
        If (txtUsername.Text <> String.Empty AndAlso txtPassword.Text <> String.Empty) Then
            ' The duplicate check uses the list fetched with True, so deleted entries are
            ' included as well.
            Dim err As String = String.Empty
            Dim pList As VeltaLiaPasswordList = QtNode.PasswordManager.GetPasswordList(True, err)
            If err <> String.Empty Then
                VeltaLiaMessageBox.ShowMessage("Unable to load password list: " & err)
                Return False
            End If
            ' Any match, active or deleted, blocks the new name. For example, a deleted entry
            ' "bob" still makes "bob" unavailable.
            If pList.FindByUserName(txtUsername.Text) IsNot Nothing Then
                'Found duplicate user name
                VeltaLiaMessageBox.ShowMessage("Unable to create User Name. The User Name is already in use.")
                Return False
            End If
        Else
            'One of the text boxes is empty
            VeltaLiaMessageBox.ShowMessage("Please enter in both the User Name and the Password.")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Cancel closes the box without reloading the list.
    ''' </summary>
    Private Sub btnCancelNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelNew.Click
        SetSubformInactive(True)
        grpNew.Visible = False
    End Sub

    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        SetSubformInactive(False)
        ' The stored password is shown in plain text in the label.
        lblPassword.Text = SelectedPassword.Password
        grpView.Location = ptFormLocation
        grpView.Visible = True
        mvarActiveGroup = ActiveGroup.ViewPassword
    End Sub

    Private Sub btnClosePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClosePassword.Click
        SetSubformInactive(True)
        grpView.Visible = False
    End Sub

    ''' <summary>
    ''' The same button deletes active entries and restores inactive ones; ChangeItemSelectedButtons
    ''' sets its caption to match. Only deletion asks for confirmation.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If SelectedPassword.ActiveUser.Value = True Then
            Dim objResult As DialogResult = VeltaLiaMessageBox.ShowConfirmMessage("Are sure you want to delete the User Name " & SelectedPassword.Username.Value & "?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If objResult = Global.System.Windows.Forms.DialogResult.Yes Then
                Dim func As String = String.Empty
                func = QtNode.PasswordManager.DeletePassword(SelectedPassword)
                If func <> String.Empty Then
                    VeltaLiaMessageBox.ShowMessage("Unable to delete password: " & func)
                Else
                    LoadPageFromNode()
                End If
            End If
        Else
            Dim func As String = String.Empty
            func = QtNode.PasswordManager.UndoDeletePassword(SelectedPassword)
            If func <> String.Empty Then
                VeltaLiaMessageBox.ShowMessage("Unable to delete password: " & func)
            Else
                LoadPageFromNode()
            End If
        End If
    End Sub

    Private Sub btnChangePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangePassword.Click
        SetSubformInactive(False)
        mvarEditingPassword = SelectedPassword
        txtChangePassword.Clear()
        grpChangePassword.Location = ptFormLocation
        grpChangePassword.Visible = True
        txtChangePassword.Select()
        mvarActiveGroup = ActiveGroup.ChangePassword
    End Sub

    ''' <summary>
    ''' On success the list is not reloaded; the box is hidden and the buttons are reset, since a
    ''' password change does not alter the listed columns.
    ''' </summary>
    Private Sub btnUpdatePassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdatePassword.Click
        If ValidateChangePassword() Then
            Dim err As String = QtNode.PasswordManager.UpdatePassword(mvarEditingPassword, txtChangePassword.Text)
            If err <> String.Empty Then
                VeltaLiaMessageBox.ShowError("Unable to update Password: " & err)
            Else
                VeltaLiaMessageBox.ShowMessage("The Password has been updated.")
                SetSubformInactive(True)
                grpChangePassword.Visible = False
            End If
        End If
    End Sub

    Private Function ValidateChangePassword() As Boolean
        If txtChangePassword.Text = String.Empty Then
            VeltaLiaMessageBox.ShowMessage("Please enter in a New Password.")
            Return False
        End If
        Return True
    End Function

    Private Sub btnCancelPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelPassword.Click
        SetSubformInactive(True)
        grpChangePassword.Visible = False
    End Sub

    Private Sub btnChangeDescription_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeDescription.Click
        SetSubformInactive(False)
        mvarEditingPassword = SelectedPassword
        txtChangeDescription.Clear()
        grpChangeDescription.Location = ptFormLocation
        grpChangeDescription.Visible = True
        txtChangeDescription.Select()
        mvarActiveGroup = ActiveGroup.ChangeDescription

    End Sub

    ''' <summary>
    ''' No validation runs, and reloading hides every box, so the new description appears in the
    ''' list straight away.
    ''' </summary>
    Private Sub btnUpdateDescription_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdateDescription.Click
        Dim err As String = QtNode.PasswordManager.UpdateDescription(mvarEditingPassword, txtChangeDescription.Text)
        If err <> String.Empty Then
            VeltaLiaMessageBox.ShowMessage("Unable to update description: " & err)
        Else
            grpChangeDescription.Visible = False
            LoadPageFromNode()
        End If
    End Sub

    Private Sub btnCancelDescription_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelDescription.Click
        SetSubformInactive(True)
        grpChangeDescription.Visible = False
    End Sub

    ''' <summary>
    ''' True means no box is open: all five buttons are enabled, then ChangeItemSelectedButtons
    ''' narrows them to fit the selection. False disables all of them while a box is open. The
    ''' mvarHandleExists guard keeps each selection handler attached at most once, since AddHandler
    ''' on an already attached handler would attach a duplicate.
    ''' </summary>
    Private Sub SetSubformInactive(ByVal boolNotActive As Boolean)
        btnAdd.Enabled = boolNotActive
        btnView.Enabled = boolNotActive
        btnDelete.Enabled = boolNotActive
        btnChangePassword.Enabled = boolNotActive
        btnChangeDescription.Enabled = boolNotActive
        If boolNotActive = True Then
            mvarActiveGroup = ActiveGroup.None
            If Not mvarHandleExists Then
                mvarHandleExists = True
                AddHandler lvPasswords.SelectedIndexChanged, AddressOf lvPasswords_SelectedIndexChanged
                RemoveHandler lvPasswords.SelectedIndexChanged, AddressOf lvPasswords_SelectedIndexChanged_SubFormActive
            End If
            ChangeItemSelectedButtons()
        Else
            If mvarHandleExists Then
                RemoveHandler lvPasswords.SelectedIndexChanged, AddressOf lvPasswords_SelectedIndexChanged
                AddHandler lvPasswords.SelectedIndexChanged, AddressOf lvPasswords_SelectedIndexChanged_SubFormActive
                mvarHandleExists = False
            End If
        End If
    End Sub

    Private Sub lvPasswords_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ChangeItemSelectedButtons()
    End Sub

    ''' <summary>
    ''' Active while a box is open. A selection change closes the view, password and description
    ''' boxes because mvarEditingPassword and the shown password belong to the previous row.
    ''' NewPassword has no case, so the new-entry form stays open.
    ''' </summary>
    Private Sub lvPasswords_SelectedIndexChanged_SubFormActive(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case mvarActiveGroup
            Case ActiveGroup.ChangeDescription
                grpChangeDescription.Visible = False
                SetSubformInactive(True)
            Case ActiveGroup.ChangePassword
                grpChangePassword.Visible = False
                SetSubformInactive(True)
            Case ActiveGroup.ViewPassword
                grpView.Visible = False
                SetSubformInactive(True)
        End Select
    End Sub

    ''' <summary>
    ''' Reloading discards any open box and applies the new inactive filter.
    ''' </summary>
    Private Sub chkInactive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkInactive.CheckedChanged
        LoadPageFromNode()
    End Sub

    ''' <summary>
    ''' Sets the buttons from the selection. With nothing selected, View, Description, Delete and
    ''' Change Password are disabled. An active entry enables all four, with the caption "Delete
    ''' User Name". An inactive entry enables only View and Delete, captioned "Undo Delete". btnAdd
    ''' is left as SetSubformInactive set it.
    ''' </summary>
    Private Sub ChangeItemSelectedButtons()
        Dim boolItemSelected As Boolean
        boolItemSelected = lvPasswords.SelectedItems.Count > 0

        btnView.Enabled = boolItemSelected
        btnChangeDescription.Enabled = boolItemSelected
        btnDelete.Enabled = boolItemSelected

        'First test if a password is selected and if that password is an active user.
        If boolItemSelected AndAlso SelectedPassword.ActiveUser.Value = True Then
            btnDelete.Enabled = boolItemSelected
            btnChangePassword.Enabled = boolItemSelected
        Else
            btnChangePassword.Enabled = False
            btnChangeDescription.Enabled = False
        End If
        'Second test if a password is selected and if that password is inactive.
        If boolItemSelected AndAlso SelectedPassword.ActiveUser.Value = False Then
            btnDelete.Text = "Undo Delete"
        Else
            btnDelete.Text = "Delete User Name"
        End If
    End Sub

End Class
End Namespace
