' Shows one project's denials as a grid of users by actions and saves them back into the shared
' permissions list. InitializeForProject must run before a save. It records the project and builds
' one text column plus one checkbox column per action, with the action kept in the column Tag. It
' then adds a row per user, with the user in the row Tag. Save reloads the full list, drops this
' project's entries and re-adds one entry per checked cell. It then writes the encrypted file and
' replaces the global copy.
Imports Aldenor.Qt.Node.Projects

''' <summary>
''' The denied permission actions of one project, per user: a row for each user, a column for each action, a check
''' where the action is denied. Save writes them into the network's System Config\Project Permissions.xml (the
''' VeltaLiaProjectPermissions list), keeping the entries of the other projects.
''' </summary>
Public Class VeltaLiaFormPermissionsProjectLevel
    Inherits VeltaLiaFormStudioTool

    ''' <summary>
    ''' Set only by InitializeForProject; while it is Nothing, Save does nothing.
    ''' </summary>
    Private mvarProject As VeltaLiaProject

    Friend WithEvents dgvPermissions As New DataGridView
    Friend WithEvents btnSave As New Button

    Public Sub New()
        Me.Text = "Project Permissions"
        dgvPermissions.SetBounds(12, 12, 600, 385)
        dgvPermissions.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        dgvPermissions.AllowUserToAddRows = False
        dgvPermissions.AllowUserToDeleteRows = False
        dgvPermissions.RowHeadersVisible = False
        btnSave.Text = "Save"
        btnSave.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        btnSave.SetBounds(459, 410, 75, 23)
        Me.Controls.AddRange(New Control() {dgvPermissions, btnSave})
    End Sub

    Public Sub InitializeForProject(qtProject As VeltaLiaProject)
        If qtProject Is Nothing Then Exit Sub
        mvarProject = qtProject
        Me.Text = "Project Permissions - " & qtProject.ProjectName

        Dim strError As String = String.Empty
        Dim listDenied As VeltaLiaProjectPermissions = VeltaLiaProjectPermissions.GetIdentityProjectPermissionsListFromDatabase(strError)
        dgvPermissions.Columns.Clear()
        dgvPermissions.Columns.Add(New DataGridViewTextBoxColumn With {.Name = "User", .HeaderText = "User (checked: denied)", .ReadOnly = True, .Width = 160})
        For Each intAction As VeltaLiaProjectPermissionAction In [Enum].GetValues(GetType(VeltaLiaProjectPermissionAction))
            ' The enum value is stored in Tag, so both loading and saving map a column back to its
            ' action without parsing the header.
            dgvPermissions.Columns.Add(New DataGridViewCheckBoxColumn With {.Name = intAction.ToString, .HeaderText = intAction.ToString, .Tag = intAction, .Width = 85})
        Next
        For Each user As VeltaLiaUserNode In VeltaLiaGlobals.Current.UserList
            Dim intRow As Integer = dgvPermissions.Rows.Add()
            Dim row As DataGridViewRow = dgvPermissions.Rows(intRow)
            row.Tag = user
            row.Cells(0).Value = user.GetDisplayName()
            ' Column 0 holds the user name, so action columns start at 1.
            For intCol As Integer = 1 To dgvPermissions.Columns.Count - 1
                Dim intAction As VeltaLiaProjectPermissionAction = CType(dgvPermissions.Columns(intCol).Tag, VeltaLiaProjectPermissionAction)
                ' A cell is checked when a denial exists for this user, this project and the
                ' column's action.
                row.Cells(intCol).Value = listDenied.Exists(Function(p) p.UserNumber = user.CustomerUserNumber.Value AndAlso p.ProjectId = qtProject.ProjectID AndAlso p.Action = intAction)
            Next
        Next
        UI.Application.VeltaLiaMessageBox.ShowError(strError, "", False, "")
    End Sub

    Public Sub InitializeForProjectType()
        Me.Text = "Project Type Permissions"
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If mvarProject Is Nothing Then Exit Sub
        ' EndEdit commits a checkbox still in edit mode; otherwise the last click may not be in
        ' the cell's Value yet.
        dgvPermissions.EndEdit()
        Dim strError As String = String.Empty
        ' The list is reloaded here instead of reusing the one read at open, so the saved entries
        ' of other projects are the current ones.
        Dim listDenied As VeltaLiaProjectPermissions = VeltaLiaProjectPermissions.GetIdentityProjectPermissionsListFromDatabase(strError)
        If strError = String.Empty Then
            ' All of this project's entries are dropped first, so cleared cells lose their denials
            ' and checked cells are added exactly once.
            listDenied.RemoveAll(Function(p) p.ProjectId = mvarProject.ProjectID)
            For Each row As DataGridViewRow In dgvPermissions.Rows
                Dim user As VeltaLiaUserNode = CType(row.Tag, VeltaLiaUserNode)
                For intCol As Integer = 1 To dgvPermissions.Columns.Count - 1
                    ' Every cell was given a Boolean at load, so CBool reads each one as True or
                    ' False.
                    If Not CBool(row.Cells(intCol).Value) Then Continue For
                    listDenied.Add(New VeltaLiaProjectPermission With {.UserNumber = user.CustomerUserNumber.Value, .ProjectId = mvarProject.ProjectID, .Action = CType(dgvPermissions.Columns(intCol).Tag, VeltaLiaProjectPermissionAction)})
                Next
            Next
            Aldenor.IO.SwDirectory.DirectoryEnsureExists(VeltaLiaGlobals.Current.NetworkSystemConfigPath(True))
            strError = listDenied.SaveToEncryptedXml(True)
        End If
        If strError <> String.Empty Then
            UI.Application.VeltaLiaMessageBox.ShowError(strError, "", False, "")
            Exit Sub
        End If
        ' The global copy is replaced only after the write succeeds.
        VeltaLiaGlobals.Current.IdentityProjectPermissions = listDenied
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
