''' <summary>
''' A dialog for entering one folder path. Initialize must run before the dialog is shown: an empty
''' path puts it in Add mode, and any other path fills fnbFolder for editing. Both buttons set
''' DialogResult and hide the form rather than close it, so the caller can read FolderPath
''' afterwards.
''' </summary>
Public Class VeltaLiaFormServiceEditFolder

    Public Sub Initialize(ByVal strFolderPath As String)
        fnbFolder.EnableFolderNameEdit = True
        If strFolderPath = String.Empty Then
            Me.Text = "Add Folder"
            btnSave.Text = "Add"
        Else
            Me.Text = "Edit Folder"
            btnSave.Text = "Update"
            fnbFolder.FolderName = strFolderPath
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Public ReadOnly Property FolderPath() As String
        Get
            Return fnbFolder.FolderName
        End Get
    End Property

End Class
