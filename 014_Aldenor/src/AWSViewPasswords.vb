''' <summary>
''' Lists a host's current password and its earlier ones, newest first.
''' </summary>
Public Class AWSViewPasswords
    Inherits System.Windows.Forms.Form

    Private lvPasswords As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}
    Private WithEvents btnClose As New Button With {.Text = "Close", .Dock = DockStyle.Bottom}

    Public Sub New()
        lvPasswords.Columns.Add("Password", 200)
        lvPasswords.Columns.Add("Last Changed", 140)
        lvPasswords.Columns.Add("Current", 60)
        Me.Text = "Passwords"
        Me.ClientSize = New Size(420, 260)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.CancelButton = btnClose
        Me.Controls.Add(lvPasswords)
        Me.Controls.Add(btnClose)
    End Sub

    Public Sub Initialize(host As SwAwsClientHost)
        Me.Text = "Passwords - " & host.Hostname
        Dim list As New List(Of AWSHostPassword)
        If host.Passwords.CurrentPassword IsNot Nothing Then list.Add(host.Passwords.CurrentPassword)
        list.AddRange(host.Passwords.PasswordHistory.Where(Function(p) p IsNot host.Passwords.CurrentPassword).OrderByDescending(Function(p) p.LastChangedOn))
        For Each pwd As AWSHostPassword In list
            lvPasswords.Items.Add(New ListViewItem(New String() {pwd.Password, pwd.LastChangedOn.ToString, If(pwd.IsCurrent, "Yes", "")}))
        Next
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
