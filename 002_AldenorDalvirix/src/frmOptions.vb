' Lets the user edit the web proxy settings held in DalvirixGlobals.Current. Initialize has to run
' before the form is shown, because it builds the whole dialog in code, copies the enabled flag,
' host and port into the controls, and then applies text translations. Only btnOk_Click writes the
' three values back, and it closes the form with DialogResult.OK. Cancel returns
' DialogResult.Cancel through the button's own DialogResult, with no handler involved.
Imports Aldenor.Windows.Forms

''' <summary>
''' Options dialog: the web proxy used for the update and PDF downloads ([WebProxy] in the ini
''' file). OK stores the values; Cancel leaves them unchanged.
''' </summary>
Public Class frmOptions
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkProxyEnabled As New CheckBox
    Friend WithEvents lblProxyHost As New Label
    Friend WithEvents txtProxyHost As New TextBox
    Friend WithEvents lblProxyPort As New Label
    Friend WithEvents txtProxyPort As New TextBox
    Friend WithEvents btnOk As New Button
    Friend WithEvents btnCancel As New Button

    Public Sub Initialize()
        Me.Text = "Options"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(300, 130)
        SetControl(chkProxyEnabled, "chkProxyEnabled", "Use a proxy server", 12, 12, 200)
        SetControl(lblProxyHost, "lblProxyHost", "Host:", 12, 43, 50)
        SetControl(txtProxyHost, "txtProxyHost", "", 70, 40, 218)
        SetControl(lblProxyPort, "lblProxyPort", "Port:", 12, 69, 50)
        SetControl(txtProxyPort, "txtProxyPort", "", 70, 66, 60)
        SetControl(btnOk, "btnOk", "OK", 132, 97, 75)
        SetControl(btnCancel, "btnCancel", "Cancel", 213, 97, 75)
        ' Enter clicks btnOk, so its handler saves the values. Escape clicks btnCancel, whose
        ' DialogResult closes the modal dialog without running any code.
        Me.AcceptButton = btnOk
        Me.CancelButton = btnCancel
        btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel

        chkProxyEnabled.Checked = DalvirixGlobals.Current.ProxyEnabled
        txtProxyHost.Text = DalvirixGlobals.Current.ProxyHost
        txtProxyPort.Text = DalvirixGlobals.Current.ProxyPort.ToString
        ' The wrapper is created only for its effect on txtProxyPort; the local variable is not
        ' used again.
        Dim twPort As New SwTextboxWrapper(txtProxyPort, SwTextboxWrapper.SwTextboxValidationType.ValidatePositiveInteger, 5)
        DalvirixTextTranslations.LoadTextTranslationsForControl(Me, "")
    End Sub

    ''' <summary>
    ''' Sets name, text, position and width but leaves the control's default height, then adds the
    ''' control to the form.
    ''' </summary>
    Private Sub SetControl(ByVal ctl As Control, ByVal strName As String, ByVal strText As String, ByVal intLeft As Integer, ByVal intTop As Integer, ByVal intWidth As Integer)
        ctl.Name = strName
        ctl.Text = strText
        ctl.Location = New Point(intLeft, intTop)
        ctl.Width = intWidth
        Me.Controls.Add(ctl)
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOk.Click
        DalvirixGlobals.Current.ProxyEnabled = chkProxyEnabled.Checked
        DalvirixGlobals.Current.ProxyHost = txtProxyHost.Text.Trim
        ' Val reads only the leading number, so "8080x" is saved as 8080 and an empty box as 0.
        ' CInt then rounds any fraction.
        DalvirixGlobals.Current.ProxyPort = CInt(Val(txtProxyPort.Text))
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
