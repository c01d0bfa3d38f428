' Shows the project-level permissions dialog modally, then reloads the current identity's project
' permissions from the database and, for local logins only, saves them to encrypted XML; also
' defines shortcut folder kinds.
Imports Aldenor.Qt

Partial Public Class frmOpenProjectList
    Inherits System.Windows.Forms.Form

    Private Sub btnEditPermissions_Click(sender As Object, e As EventArgs)
        Me.DisableHover = True
        Dim frm = New Aldenor.Qt.VeltaLiaFormPermissionsProjectLevel
        frm.Icon = Me.Icon
        frm.InitializeForProjectType()
        frm.ShowDialog()
        frm.Dispose()

        ' Runs only after ShowDialog returns, so the global list holds the database state as it is
        ' once the dialog closes.
        VeltaLiaGlobals.Current.IdentityProjectPermissions = VeltaLiaProjectPermissions.GetIdentityProjectPermissionsListFromDatabase("")
        If Not VeltaLiaGlobals.Current.IsRemotelyLogin Then
            VeltaLiaGlobals.Current.IdentityProjectPermissions.SaveToEncryptedXml(False)
        End If

        Me.DisableHover = False
    End Sub

    Enum ShortcutFolder
        Unknown = 0
        Custom = 1
        Recent = 2
        Favorites = 3
    End Enum

End Class
