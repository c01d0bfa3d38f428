' Advanced options dialog whose OK and Cancel buttons both just hide it.
Imports System.Windows.Forms

Public Class frmCommTerminalAdvOptions

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Hide keeps the form instance alive, so its state survives a later Show.
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Hide()
    End Sub
End Class
