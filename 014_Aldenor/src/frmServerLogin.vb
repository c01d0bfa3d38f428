' Modal login dialog for a SwServer object. The caller sets Server and UrlServer before showing
' it. OK copies the URL and the typed credentials onto Server and calls Login. The dialog closes
' with OK only when Server reports it is logged in; otherwise it shows the error and stays open
' for another try. LoggedIn mirrors Server.IsLoggedIn after each attempt and is False after
' Cancel.
Imports Aldenor.Data

''' <summary>
''' Asks for a user ID and password and logs Server in at UrlServer; LoggedIn tells the result.
''' </summary>
Public Class frmServerLogin
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtUserID As New TextBox
    Friend WithEvents txtPassword As New TextBox
    Friend WithEvents btnOK As New Button
    Friend WithEvents btnCancel As New Button

    Public Server As SwServer
    Public UrlServer As String
    Public LoggedIn As Boolean

    Public Sub New()
        Dim lblUserID As New Label With {.Text = "User ID", .Location = New Point(12, 15), .AutoSize = True}
        Dim lblPassword As New Label With {.Text = "Password", .Location = New Point(12, 45), .AutoSize = True}
        txtUserID.SetBounds(90, 12, 180, 20)
        txtPassword.SetBounds(90, 42, 180, 20)
        txtPassword.UseSystemPasswordChar = True
        btnOK.Text = "OK"
        btnOK.SetBounds(114, 78, 75, 23)
        btnCancel.Text = "Cancel"
        btnCancel.SetBounds(195, 78, 75, 23)
        Me.Text = "Server Login"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(284, 113)
        ' Enter runs btnOK_Click, so pressing Enter attempts the login.
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {lblUserID, lblPassword, txtUserID, txtPassword, btnOK, btnCancel})
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim strError As String = String.Empty

        ' Server must be assigned before OK is clicked; each attempt overwrites its URL, user ID
        ' and password.
        Server.Url = UrlServer
        Server.UserID = txtUserID.Text
        Server.Password = txtPassword.Text
        Server.Login(strError)
        LoggedIn = Server.IsLoggedIn
        If Not LoggedIn Then
            MessageBox.Show("Unable to log in: " & strError, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' Setting DialogResult on a modal form closes it; the failure path above returns without
        ' setting it, so the dialog stays up.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        LoggedIn = False
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
