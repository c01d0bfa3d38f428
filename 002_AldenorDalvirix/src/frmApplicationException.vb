' Error notice form that fills its label with a fixed shutdown and support message when loaded,
' and closes when OK is clicked.
Option Explicit On
Option Strict On

Public Class frmApplicationException

    #Region " * * * Event Handler * * * "
    Private Sub frmApplicationException_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any text put in lblMessage before the form loads is overwritten here.
        lblMessage.Text = "Dalvirix SelectPro has encountered an unexpected error and will need to shut down." & ControlChars.NewLine & ControlChars.NewLine & "Information about the error has been recorded.  If you need additional assistance please contact support at 1-800-555-0100 or 1-800-555-0101."
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
    #End Region
End Class
