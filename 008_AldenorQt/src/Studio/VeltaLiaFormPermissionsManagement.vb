' Edits the per-user, per-project denied actions and each user's permissions-administrator flag in
' one form. Initialize decides whether the current user may edit, then loads the denial list, the
' users and the projects, and selects the first of each. Selecting a user or a project calls
' ShowSelection, which redraws the checkboxes from the in-memory list. The checkbox and admin-flag
' events change only that list and the user objects. Nothing is persisted until Save writes the
' list to the encrypted network file and each user's flag to the database.
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.UI.Application

''' <summary>
''' The actions each user is denied on each project (VeltaLiaProjectPermissions, kept in the
''' network System Config folder) and which users are permissions administrators. Only a
''' permissions administrator or an IT administrator may change them.
''' </summary>
Public Class VeltaLiaFormPermissionsManagement
    Inherits VeltaLiaFormStudioTool

#Region "Member Variables"
    Private WithEvents lstUsers As New ListBox
    Private WithEvents lstProjects As New ListBox
    Private WithEvents clbActions As New CheckedListBox
    Private WithEvents chkPermissionsAdmin As New CheckBox
    Private WithEvents btnSave As New Button
    Private WithEvents lblInfo As New Label

    ''' <summary>
    ''' Holds one entry per denied user/project/action; an absent entry means the action is allowed.
    ''' </summary>
    Private mvarPermissions As VeltaLiaProjectPermissions
    ''' <summary>
    ''' Decided once in Initialize from the logged-in user; it only enables or disables the editing
    ''' controls.
    ''' </summary>
    Private mvarCanEdit As Boolean
    ''' <summary>
    ''' True while ShowSelection sets the checks, so that ItemCheck and CheckedChanged ignore the
    ''' changes it makes and do not treat them as user edits.
    ''' </summary>
    Private mvarLoading As Boolean
#End Region

    Public Sub New()
        Me.Text = "Permissions"
        Dim lblUsers As New Label With {.Text = "Users"}
        lblUsers.SetBounds(12, 8, 180, 16)
        lstUsers.SetBounds(12, 26, 180, 340)
        Dim lblProjects As New Label With {.Text = "Projects"}
        lblProjects.SetBounds(200, 8, 220, 16)
        lstProjects.SetBounds(200, 26, 220, 340)
        Dim lblActions As New Label With {.Text = "Allowed actions (unchecked = denied)"}
        lblActions.SetBounds(428, 8, 190, 30)
        clbActions.CheckOnClick = True
        clbActions.SetBounds(428, 40, 190, 120)
        ' One checkbox per enum value. Each item is the enum value itself, which ItemCheck and
        ' ShowSelection cast back.
        For Each intAction As VeltaLiaProjectPermissionAction In [Enum].GetValues(GetType(VeltaLiaProjectPermissionAction))
            clbActions.Items.Add(intAction)
        Next
        chkPermissionsAdmin.Text = "Permissions Administrator"
        chkPermissionsAdmin.SetBounds(428, 170, 190, 24)
        lblInfo.SetBounds(12, 375, 600, 30)
        btnSave.Text = "Save"
        btnSave.SetBounds(455, 410, 75, 23)
        btnSave.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.Controls.AddRange(New Control() {lblUsers, lstUsers, lblProjects, lstProjects, lblActions, clbActions, chkPermissionsAdmin, lblInfo, btnSave})
    End Sub

    ''' <summary>The permissions as edited (saved by Save).</summary>
    Public ReadOnly Property Permissions As VeltaLiaProjectPermissions
        Get
            Return mvarPermissions
        End Get
    End Property

    Public Overrides Function Initialize() As String
        Dim strError As String = String.Empty
        Dim user As VeltaLiaUserNode = VeltaLiaGlobals.Current.CurrentUser
        ' A missing user, or one without either admin flag, gets a read-only view; the lists are
        ' still loaded below.
        mvarCanEdit = user IsNot Nothing AndAlso (user.IsPermissionsAdmin.Value OrElse user.IsITAdmin.Value)
        If Not mvarCanEdit Then lblInfo.Text = "Only a permissions administrator can change the permissions."
        clbActions.Enabled = mvarCanEdit
        chkPermissionsAdmin.Enabled = mvarCanEdit
        btnSave.Enabled = mvarCanEdit

        ' Loaded before the lists are filled, because selecting the first user and project below
        ' raises ShowSelection, which reads this list.
        mvarPermissions = VeltaLiaProjectPermissions.GetIdentityProjectPermissionsListFromDatabase(strError)
        If strError <> String.Empty Then Return strError

        lstUsers.DisplayMember = "Text"
        For Each u As VeltaLiaUserNode In VeltaLiaUserManager.GetUserList(strError)
            ' ListItemTag pairs the display name with the user object, which SelectedUser and Save
            ' read back from Tag.
            lstUsers.Items.Add(New ListItemTag(u.GetDisplayName, u))
        Next
        If strError <> String.Empty Then Return strError

        ' A Nothing table means the query failed, and strError then carries the reason.
        Dim dt As DataTable = VeltaLiaStudioSql.ExecuteDataTable(VeltaLiaDatabase.GetConnection(), "SELECT ProjectId, ProjectName FROM VeltaLiaProjects ORDER BY ProjectName", strError)
        If dt Is Nothing Then Return strError
        lstProjects.DisplayMember = "Text"
        For Each dr As DataRow In dt.Rows
            lstProjects.Items.Add(New ListItemTag(SwDataRow.GetStringValue(dr, "ProjectName", "", ""), SwDataRow.GetIntegerValue(dr, "ProjectId", 0, 0)))
        Next
        ' Setting the selections raises SelectedIndexChanged, which fills the checkboxes. While no
        ' user is selected, ShowSelection shows every action as checked.
        If lstUsers.Items.Count > 0 Then lstUsers.SelectedIndex = 0
        If lstProjects.Items.Count > 0 Then lstProjects.SelectedIndex = 0
        Return String.Empty
    End Function

    ''' <summary>
    ''' Wraps a display text and an arbitrary object, so the ListBoxes show the text through
    ''' DisplayMember "Text" while the code keeps the user object or the project id.
    ''' </summary>
    Private Class ListItemTag
        Public Property Text As String
        Public Property Tag As Object

        Public Sub New(strText As String, objTag As Object)
            Text = strText
            Tag = objTag
        End Sub
    End Class

    Private ReadOnly Property SelectedUser As VeltaLiaUserNode
        Get
            If lstUsers.SelectedItem Is Nothing Then Return Nothing
            Return CType(CType(lstUsers.SelectedItem, ListItemTag).Tag, VeltaLiaUserNode)
        End Get
    End Property

    ''' <summary>
    ''' 0 stands for no selection, and ItemCheck treats it as nothing to edit.
    ''' </summary>
    Private ReadOnly Property SelectedProjectId As Integer
        Get
            If lstProjects.SelectedItem Is Nothing Then Return 0
            Return CInt(CType(lstProjects.SelectedItem, ListItemTag).Tag)
        End Get
    End Property

    ''' <summary>Shows the actions the selected user is allowed on the selected project.</summary>
    Private Sub ShowSelection()
        Dim user As VeltaLiaUserNode = SelectedUser
        mvarLoading = True
        ' The flag is read from the user object, which CheckedChanged may already have changed, so
        ' unsaved edits reappear when the user is selected again.
        chkPermissionsAdmin.Checked = user IsNot Nothing AndAlso user.IsPermissionsAdmin.Value
        For intI As Integer = 0 To clbActions.Items.Count - 1
            Dim intAction As VeltaLiaProjectPermissionAction = CType(clbActions.Items(intI), VeltaLiaProjectPermissionAction)
            ' An action is checked unless a matching denial exists, and with no user selected
            ' every action is checked. E.g. a denial {user 7, project 3, action A} leaves A
            ' unchecked only for user 7 on project 3.
            clbActions.SetItemChecked(intI, user Is Nothing OrElse Not mvarPermissions.Exists(Function(p) p.UserNumber = user.CustomerUserNumber.Value AndAlso p.ProjectId = SelectedProjectId AndAlso p.Action = intAction))
        Next
        mvarLoading = False
    End Sub

    Private Sub lstUsers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstUsers.SelectedIndexChanged
        ShowSelection()
    End Sub

    Private Sub lstProjects_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstProjects.SelectedIndexChanged
        ShowSelection()
    End Sub

    ''' <summary>A cleared action is a denied one; checking it again takes the denial away.</summary>
    Private Sub clbActions_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles clbActions.ItemCheck
        ' ItemCheck fires before the checked state changes, which is why e.NewValue is used below
        ' instead of the item's current state.
        If mvarLoading OrElse SelectedUser Is Nothing OrElse SelectedProjectId = 0 Then Exit Sub
        Dim intUserNumber As Integer = SelectedUser.CustomerUserNumber.Value
        Dim intProjectId As Integer = SelectedProjectId
        Dim intAction As VeltaLiaProjectPermissionAction = CType(clbActions.Items(e.Index), VeltaLiaProjectPermissionAction)
        ' Any existing entry is removed first, which keeps at most one denial per user, project
        ' and action, so repeated unchecking never duplicates it. A new entry is then added only
        ' when the box is being cleared.
        mvarPermissions.RemoveAll(Function(p) p.UserNumber = intUserNumber AndAlso p.ProjectId = intProjectId AndAlso p.Action = intAction)
        If e.NewValue = CheckState.Unchecked Then mvarPermissions.Add(New VeltaLiaProjectPermission With {.UserNumber = intUserNumber, .ProjectId = intProjectId, .Action = intAction})
    End Sub

    Private Sub chkPermissionsAdmin_CheckedChanged(sender As Object, e As EventArgs) Handles chkPermissionsAdmin.CheckedChanged
        If mvarLoading OrElse SelectedUser Is Nothing Then Exit Sub
        ' Changes the user object held by the list item; the database is updated only in Save.
        SelectedUser.IsPermissionsAdmin.Value = chkPermissionsAdmin.Checked
    End Sub

    ''' <summary>Writes the denied actions to the network file and the administrator flags to VeltaLiaUsers.</summary>
    Public Function Save() As String
        ' The folder is created first so the encrypted file can be written into it.
        SwDirectory.DirectoryEnsureExists(VeltaLiaGlobals.Current.NetworkSystemConfigPath(False))
        ' If the file write fails, nothing reaches the database and the global list is not
        ' replaced.
        Dim strError As String = mvarPermissions.SaveToEncryptedXml(True)
        If strError <> String.Empty Then Return strError
        ' Replaced right after the file write, so later reads of IdentityProjectPermissions see
        ' the new denials.
        VeltaLiaGlobals.Current.IdentityProjectPermissions = mvarPermissions
        Dim cn As SwDbConnection = VeltaLiaDatabase.GetConnection()
        ' Every user's flag is written, changed or not. A database error stops at that user, which
        ' leaves the file already saved and earlier users already updated.
        For Each item As ListItemTag In lstUsers.Items
            Dim u As VeltaLiaUserNode = CType(item.Tag, VeltaLiaUserNode)
            strError = VeltaLiaStudioSql.ExecuteNonQuery(cn, "UPDATE VeltaLiaUsers SET IsPermissionsAdmin = ? WHERE UserId = ?", u.IsPermissionsAdmin.Value, u.UserId.Value)
            If strError <> String.Empty Then Return strError
        Next
        Return String.Empty
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim strError As String = Save()
        If strError = String.Empty Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
        VeltaLiaMessageBox.ShowError(strError)
    End Sub
End Class
