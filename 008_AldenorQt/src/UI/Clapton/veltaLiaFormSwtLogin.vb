' Runs a login dialog that collects an email, a password and, when requested, a passcode, then
' signs the user in through a new server client when OK is pressed. Initialize must run first: it
' decides whether the passcode is shown, prefills the boxes, fills in any display texts not
' already set, and sets the OK state. Every text change re-checks the OK button and copies the
' email and passcode into shared fields, so the next dialog starts from them. On success User
' holds the logged-in node and DialogResult is OK; on Cancel User is Nothing.
Imports Aldenor.Qt.SwtServer
Imports Aldenor.Qt.UI.Application
Imports System.Text.RegularExpressions

Namespace UI.Clapton
Partial Public Class VeltaLiaFormSwtLogin


    ''' <summary>
    ''' Shared, so these values outlive each dialog and prefill the next one opened in the same
    ''' process. The password is not kept and stays empty.
    ''' </summary>
    Private Shared StoredEmail As String = String.Empty
    Private Shared StoredPassword As String = String.Empty
    Private Shared StoredPasscode As String = String.Empty

    ''' <summary>
    ''' Allows you to change the "Log to Aldenor Technoligies" text to something like "Login to Sign Me In/Out"
    ''' </summary>
    Public Property LogIntoText() As String
        Get
            Return mvarLogIntoText
        End Get
        Set(ByVal value As String)
            mvarLogIntoText = value
        End Set
    End Property

    ''' <summary>
    ''' Allows you to set the e-mail address in case the user doesn't have an account.
    ''' </summary>
    Public Property SupportEmailAddress() As String
        Get
            Return mvarSupportEmailAddress
        End Get
        Set(ByVal value As String)
            mvarSupportEmailAddress = value
        End Set
    End Property

    ''' <summary>
    ''' Allows you to set the forgot password link.
    ''' </summary>
    Public Property ForgotPasswordLink() As String
        Get
            Return mvarForgotPasswordLink
        End Get
        Set(ByVal value As String)
            mvarForgotPasswordLink = value
        End Set
    End Property

    ''' <summary>
    ''' Specifies the login form should request the passcode.
    ''' </summary>
    Public Property RequestPasscode() As Boolean
        Get
            Return mvarRequestPasscode
        End Get
        Set(ByVal value As Boolean)
            mvarRequestPasscode = value
        End Set
    End Property

    ''' <summary>
    ''' Trimmed, so the emptiness check and the format check both ignore surrounding spaces.
    ''' </summary>
    Public ReadOnly Property PassCode() As String
        Get
            Return Me.txtPasscode.Text.Trim
        End Get
    End Property


    ''' <summary>
    ''' Unlike the email and passcode, the password is returned and sent untrimmed.
    ''' </summary>
    Public ReadOnly Property Password() As String
        Get
            Return txtPassword.Text
        End Get
    End Property

    ''' <summary>
    ''' Holds the login result. Pressing Cancel sets it to Nothing, and so does a failed login.
    ''' </summary>
    Public Property User() As VeltaLiaUserNode
        Get
            Return mvarUser
        End Get
        Set(ByVal value As VeltaLiaUserNode)
            mvarUser = value
        End Set
    End Property

    ''' <summary>
    ''' RequestPasscode is set first so that the TextChanged handlers fired by the assignments below
    ''' already apply the passcode rule. "~~~" marks an argument as not passed. For example,
    ''' Initialize(False) prefills StoredEmail, while Initialize(False, "") clears the email box.
    ''' </summary>
    Public Sub Initialize(ByVal boolRequestPasscode As Boolean, Optional ByVal strEmail As String = "~~~", Optional ByVal strPassword As String = "~~~")

        Me.RequestPasscode = boolRequestPasscode
        If Not Me.RequestPasscode Then
            'Hide the passcode fields and stuff...
            Me.lblPasscodeDescription.Visible = False
            Me.lblPasscode.Visible = False
            Me.txtPasscode.Visible = False
            Me.Height = 242
        End If


        If strEmail <> "~~~" Then
            Me.txtEmail.Text = strEmail
        Else
            Me.txtEmail.Text = StoredEmail
        End If

        If strPassword <> "~~~" Then
            txtPassword.Text = strPassword
        Else
            txtPassword.Text = StoredPassword
        End If

        ' No argument exists for the passcode, so it always comes from the shared copy.
        Me.txtPasscode.Text = StoredPasscode
        ' ConfigureApp fills in LogIntoText, SupportEmailAddress and ForgotPasswordLink only where
        ' no value was set on the properties before Initialize.
        ConfigureApp()
        ' Needed even though the text assignments fire TextChanged, because an assignment that
        ' leaves the text unchanged raises no event.
        Me.EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Chooses one of two sets of defaults by the global app flag. It fills only the properties
    ''' left Nothing or empty, then pushes them into the title, the prompt label and the support
    ''' link.
    ''' </summary>
    Private Sub ConfigureApp()

        If Not VeltaLiaGlobals.Current.IsUserManagementApp Then
            If String.IsNullOrEmpty(ForgotPasswordLink) Then ForgotPasswordLink = "http://services.vendor.example/HomePageForgotPassword.aspx"
            If String.IsNullOrEmpty(SupportEmailAddress) Then SupportEmailAddress = "services@vendor.example"
            If String.IsNullOrEmpty(LogIntoText) Then LogIntoText = "Aldenor Technologies"
        Else
            If String.IsNullOrEmpty(ForgotPasswordLink) Then ForgotPasswordLink = "http://www.attendance.example/ForgotPassword.aspx"
            If String.IsNullOrEmpty(SupportEmailAddress) Then SupportEmailAddress = "techsupport@attendance.example"
            If String.IsNullOrEmpty(LogIntoText) Then LogIntoText = "Sign Me In/Out"
        End If

        ' For example, LogIntoText "Sign Me In/Out" gives the title "Login to Sign Me In/Out".
        Me.Text = "Login to " & LogIntoText
        Me.lblLogIntoText.Text = String.Format("Please log into the {0} server.", LogIntoText)
        Me.lnkAldenor.Text = SupportEmailAddress

    End Sub

    ''' <summary>
    ''' All three text boxes route to the same check, so OK tracks every edit.
    ''' </summary>
    Private Sub txtEmail_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtEmail.TextChanged
        Me.EnableDisableControls()
    End Sub

    Private Sub txtPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPassword.TextChanged
        Me.EnableDisableControls()
    End Sub

    Private Sub txtPasscode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPasscode.TextChanged
        Me.EnableDisableControls()
    End Sub

    Private Sub EnableDisableControls()

        ' The email is trimmed but the password is not. An email of only spaces disables OK, while
        ' a password of only spaces enables it.
        Dim boolEnableOk = (Me.txtEmail.Text.Trim <> String.Empty AndAlso txtPassword.Text <> String.Empty)

        ' This checks only that a passcode is present; its format is checked when OK is pressed.
        If RequestPasscode Then
            boolEnableOk = boolEnableOk AndAlso (Me.PassCode <> String.Empty)
        End If

        btnOk.Enabled = boolEnableOk

        ' Every keystroke updates the shared email and passcode copies, including on Cancel; the
        ' password is not kept.
        StoredEmail = Me.txtEmail.Text.Trim
        StoredPassword = String.Empty
        StoredPasscode = txtPasscode.Text.Trim
    End Sub

    ''' <summary>
    ''' Clearing User means a caller sees no user after Cancel, even if an earlier attempt had set
    ''' one.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Me.User = Nothing
        Me.DialogResult = Global.System.Windows.Forms.DialogResult.Cancel
        Me.Hide()

    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click

        Dim strError = String.Empty
        Dim mvarLoginClient As VeltaLiaClientSwt

        If RequestPasscode Then
            ' The pattern is unanchored, so it succeeds if any part of the passcode has the 3-3-3
            ' digit shape. For example, "123-456-789" and "a123-456-7890" pass, but "123456789"
            ' fails and the dialog stays open.
            If Not Regex.Match(Me.PassCode, "\d{3}-\d{3}-\d{3}").Success Then
                VeltaLiaMessageBox.ShowError("Please enter a valid 9-digit passcode in the format '123-456-789'.")
                Exit Sub
            End If
        End If

        ' A fresh client is created for each attempt.
        mvarLoginClient = New VeltaLiaClientSwt

        ' The result is Nothing on failure, and strError is then shown in the message below.
        Me.User = mvarLoginClient.LoginUser(txtEmail.Text.Trim, txtPassword.Text, strError)
        ' On failure the dialog stays open with User Nothing, so the user can correct the entries
        ' and retry.
        If (User Is Nothing) Then
            VeltaLiaMessageBox.ShowError("Unable to login to Aldenor Server: " & strError)
        Else
            ' Stores the untrimmed typed password on the returned user node.
            Me.User.Password.Value = txtPassword.Text

            'Successfully logged in!
            Me.DialogResult = Global.System.Windows.Forms.DialogResult.OK
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Opens the system mail handler for the support address. Any failure to start it is ignored.
    ''' </summary>
    Private Sub lnkAldenor_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkAldenor.LinkClicked
        Try
            Process.Start("mailto:" & SupportEmailAddress)
        Catch
            'Do nothing...
        End Try

    End Sub

    ''' <summary>
    ''' Hands the link to the shell. Any failure to open it is ignored.
    ''' </summary>
    Private Sub lnkForgotPassword_LinkClicked_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkForgotPassword.LinkClicked
        Try
            Process.Start(ForgotPasswordLink)
        Catch
            'Do nothing...
        End Try
    End Sub

    ''' <summary>
    ''' Enter acts as OK only while OK is enabled, so the same checks apply. The email box has no
    ''' such handler.
    ''' </summary>
    Private Sub txtPassword_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPassword.KeyDown
        If e.KeyCode = Keys.Enter AndAlso btnOk.Enabled Then btnOk_Click(Me, New EventArgs)
    End Sub

    Private Sub txtPasscode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPasscode.KeyDown
        If e.KeyCode = Keys.Enter AndAlso btnOk.Enabled Then btnOk_Click(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' The string fields start as Nothing, which ConfigureApp treats the same as unset.
    ''' </summary>
    Private mvarUser As VeltaLiaUserNode
    Private mvarRequestPasscode As Boolean
    Private mvarForgotPasswordLink As String
    Private mvarSupportEmailAddress As String
    Private mvarLogIntoText As String
End Class
End Namespace
