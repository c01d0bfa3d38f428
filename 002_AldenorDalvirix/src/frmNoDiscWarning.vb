''' <summary>
''' Each button sets the form's DialogResult to OK or Cancel and then closes the form, so the caller
''' can tell which one was chosen.
''' </summary>
Public Class frmNoDiscWarning

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
