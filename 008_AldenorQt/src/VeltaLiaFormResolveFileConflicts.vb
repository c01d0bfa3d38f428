''' <summary>
''' Explains one file conflict to the user and reports whether they accept or cancel. The caller
''' calls Initialize with a conflict status and an action message, then shows the form. Initialize
''' sets the conflict type and description text for the delete and modified conflicts. Each button
''' stores its DialogResult and hides the form rather than disposing it, so the caller can read the
''' result and the form's controls afterwards.
''' </summary>
Public Class VeltaLiaFormResolveFileConflicts
    ''' <summary>
    ''' Fills the labels for one conflict status; LocalChanged, Error and NoConflict keep the designer's
    ''' placeholder type and description.
    ''' </summary>
    Public Sub Initialize(ByVal intConflictStatus As Aldenor.Qt.Node.Files.VeltaLiaFileConflictStatus, ByVal strActionMessage As String)

        Select Case intConflictStatus
            Case Node.Files.VeltaLiaFileConflictStatus.DeleteConflict
                Me.lblConflictType.Text = "Deleted and Changed File"
                Me.lblConflictDescription.Text = "This version of the file was deleted, but someone else saved a modified version after this one was deleted.  You may want to review the file to determine if it should be deleted, and if so, delete it again from the file list."
                ' Only a delete conflict hides optMakeCurrent, and no case here makes it visible
                ' again.
                optMakeCurrent.Visible = False

            Case Node.Files.VeltaLiaFileConflictStatus.ModifiedConflict
                Me.lblConflictType.Text = "Multiple Changes to the Same File"
                Me.lblConflictDescription.Text = "Two people changed the same file separately.  Both of the modified versions of the file, as well as the original they were both derived from, have been saved.  This version was uploaded first, and has been superseded by the next version.  You should review this version and the next one to see if there are changes in both that should be merged."

            Case Node.Files.VeltaLiaFileConflictStatus.LocalChanged
            Case Node.Files.VeltaLiaFileConflictStatus.Error
            Case Node.Files.VeltaLiaFileConflictStatus.NoConflict

        End Select

        ' The action message is set for every status, including those whose case branch is empty.
        Me.lblConflictDetails.Text = strActionMessage

    End Sub

    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        ' Setting DialogResult to OK on a modally shown form ends ShowDialog with that value. Hide
        ' keeps the instance alive.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' This mirrors btnAccept_Click: ShowDialog ends with Cancel and the form stays undisposed.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()

    End Sub

End Class
