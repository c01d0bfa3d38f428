' Dialog whose OK and Cancel buttons set DialogResult and hide the form instead of closing it, so
' the caller reads the result and can reuse the same instance.
Imports Aldenor.Qt.UI

Namespace Node.Parts
    Public Class VeltaLiaFormSetEstimateMultiplier

        Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
            Me.DialogResult = Global.System.Windows.Forms.DialogResult.Cancel
            Me.Hide()
        End Sub

        Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
            Me.DialogResult = Global.System.Windows.Forms.DialogResult.OK
            Me.Hide()
        End Sub
    End Class
End Namespace
