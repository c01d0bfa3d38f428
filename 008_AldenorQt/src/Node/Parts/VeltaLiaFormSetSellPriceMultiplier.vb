' A modal dialog whose buttons set DialogResult to OK or Cancel and hide the form, so the caller
' can still read the entered values afterward.
Namespace Node.Parts
Public Class VeltaLiaFormSetSellPriceMultiplier

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()

    End Sub

End Class
End Namespace
