''' <summary>
''' Closes the open-options dialog with Yes when optOpenWpt is checked, No otherwise, and Cancel
''' from the cancel button, so the caller chooses an action from DialogResult.
''' </summary>
Public Class VeltaLiaFormWptFileOpenOptions

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        If optOpenWpt.Checked = True Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.No
        End If
    End Sub
End Class
