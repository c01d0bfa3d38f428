' Admin options dialog whose button opens the block utilities window.
Imports System.Windows.Forms

Public Class frmCommTerminalAdminOptions

    Private Sub btnProBlockUtilities_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProBlockUtilities.Click
        Dim frm As New frmCommProBlockUtilities

        ' Show is modeless, so each click opens another independent window.
        frm.Show()
    End Sub
End Class
