''' <summary>
''' Asks the user to confirm a delete: OK and Cancel each set DialogResult, then close, so the code
''' that opened the form can read the choice.
''' </summary>
Public Class frmConfirmDelete

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmConfirmDelete_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Runs in Load, before the form is first displayed, so its controls already show
        ' translated text when it appears.
        DalvirixTextTranslations.LoadTextTranslationsForControl(Me, "")
    End Sub
End Class
