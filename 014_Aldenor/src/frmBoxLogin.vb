' Runs a browser-based authorization-code sign-in for Box. Initialize builds the authorize URL and
' starts an HttpListener on the localhost redirect address. When the form is shown, it opens that
' URL in the default browser and awaits one request, taking its code query value into
' ReturnedToken and then closing itself. Closing the form by any route closes the listener.
' Callers must call Initialize before showing the form, and a listener failure comes back through
' strError.
Imports System.Net

''' <summary>
''' Box sign-in: opens the Box authorization page in the browser and waits on http://localhost:port/
''' for the code Box sends back; ReturnedToken holds that code, or is empty when cancelled.
''' </summary>
Public Class frmBoxLogin
    Inherits System.Windows.Forms.Form

    Const AUTHORIZE_URL As String = "https://account.box.com/api/oauth2/authorize"

    Friend WithEvents lblMessage As New Label
    Friend WithEvents btnCancel As New Button

    Public Property ReturnedToken As String = String.Empty

    Private mListener As HttpListener
    Private mstrAuthorizeUrl As String

    Public Sub New()
        lblMessage.SetBounds(12, 12, 360, 40)
        lblMessage.Text = "Sign in to Box in the browser window, then allow access."
        btnCancel.Text = "Cancel"
        btnCancel.SetBounds(297, 60, 75, 23)
        Me.Text = "Box Login"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(384, 95)
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {lblMessage, btnCancel})
    End Sub

    Public Sub Initialize(icoIcon As Icon, strClientId As String, intPort As Integer, ByRef strError As String)
        If icoIcon IsNot Nothing Then Me.Icon = icoIcon
        ' The same string serves as the listener prefix and as redirect_uri, so the browser's
        ' redirect lands on this listener; the trailing slash is required by HttpListener
        ' prefixes.
        Dim strRedirect As String = "http://localhost:" & intPort & "/"
        ' Escaping keeps the redirect's colon and slashes inside one query value instead of
        ' splitting the query.
        mstrAuthorizeUrl = AUTHORIZE_URL & "?response_type=code&client_id=" & Uri.EscapeDataString(strClientId) & "&redirect_uri=" & Uri.EscapeDataString(strRedirect)
        Try
            mListener = New HttpListener
            mListener.Prefixes.Add(strRedirect)
            mListener.Start()
        Catch ex As Exception
            ' strError is only written on failure; on success it keeps whatever the caller passed
            ' in.
            strError = "Unable to listen for the Box login on port " & intPort & ": " & ex.Message
        End Try
    End Sub

    Private Async Sub frmBoxLogin_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Without a running listener the browser is not opened, and the form waits for Cancel.
        If mListener Is Nothing OrElse Not mListener.IsListening Then Exit Sub
        Process.Start(mstrAuthorizeUrl)
        Try
            Dim context As HttpListenerContext = Await mListener.GetContextAsync()
            ' A request without a code query value leaves ReturnedToken empty, the same as a
            ' cancel.
            ReturnedToken = If(context.Request.QueryString("code"), String.Empty)
            Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes("<html><body>You can close this window.</body></html>")
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Catch ex As Exception
            ' Closing the listener while GetContextAsync is pending makes it throw, so a Cancel
            ' ends here without a second Close.
            Exit Sub
        End Try
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmBoxLogin_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If mListener IsNot Nothing Then mListener.Close()
    End Sub
End Class
