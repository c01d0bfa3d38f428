Namespace UI.Clapton
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormSwtLogin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblEmail = New System.Windows.Forms.Label
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblLogIntoText = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lnkAldenor = New System.Windows.Forms.LinkLabel
        Me.txtPasscode = New System.Windows.Forms.TextBox
        Me.lblPasscode = New System.Windows.Forms.Label
        Me.lblPasscodeDescription = New System.Windows.Forms.Label
        Me.lnkForgotPassword = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'lblEmail
        '
        Me.lblEmail.AutoSize = True
        Me.lblEmail.Location = New System.Drawing.Point(10, 39)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(76, 13)
        Me.lblEmail.TabIndex = 0
        Me.lblEmail.Text = "Email Address:"
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(30, 65)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(56, 13)
        Me.lblPassword.TabIndex = 1
        Me.lblPassword.Text = "Password:"
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(92, 36)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(208, 20)
        Me.txtEmail.TabIndex = 0
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(92, 62)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(208, 20)
        Me.txtPassword.TabIndex = 1
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(154, 274)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 3
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(235, 274)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblLogIntoText
        '
        Me.lblLogIntoText.AutoSize = True
        Me.lblLogIntoText.Location = New System.Drawing.Point(10, 9)
        Me.lblLogIntoText.Name = "lblLogIntoText"
        Me.lblLogIntoText.Size = New System.Drawing.Size(249, 13)
        Me.lblLogIntoText.TabIndex = 6
        Me.lblLogIntoText.Text = "Please log into the Aldenor Technologies server:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 123)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(302, 22)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "If you don't have an account please e-mail us at:"
        '
        'lnkAldenor
        '
        Me.lnkAldenor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lnkAldenor.AutoSize = True
        Me.lnkAldenor.Location = New System.Drawing.Point(95, 145)
        Me.lnkAldenor.Name = "lnkAldenor"
        Me.lnkAldenor.Size = New System.Drawing.Size(149, 13)
        Me.lnkAldenor.TabIndex = 8
        Me.lnkAldenor.TabStop = True
        Me.lnkAldenor.Text = "services@vendor.example"
        '
        'txtPasscode
        '
        Me.txtPasscode.Location = New System.Drawing.Point(92, 228)
        Me.txtPasscode.Name = "txtPasscode"
        Me.txtPasscode.Size = New System.Drawing.Size(103, 20)
        Me.txtPasscode.TabIndex = 2
        '
        'lblPasscode
        '
        Me.lblPasscode.AutoSize = True
        Me.lblPasscode.Location = New System.Drawing.Point(29, 231)
        Me.lblPasscode.Name = "lblPasscode"
        Me.lblPasscode.Size = New System.Drawing.Size(57, 13)
        Me.lblPasscode.TabIndex = 9
        Me.lblPasscode.Text = "Passcode:"
        '
        'lblPasscodeDescription
        '
        Me.lblPasscodeDescription.Location = New System.Drawing.Point(8, 190)
        Me.lblPasscodeDescription.Name = "lblPasscodeDescription"
        Me.lblPasscodeDescription.Size = New System.Drawing.Size(302, 35)
        Me.lblPasscodeDescription.TabIndex = 11
        Me.lblPasscodeDescription.Text = "Please enter the 9-digit license passcode supplied by Aldenor Technologies or y" & _
            "our Account Administrator:"
        '
        'lnkForgotPassword
        '
        Me.lnkForgotPassword.AutoSize = True
        Me.lnkForgotPassword.Location = New System.Drawing.Point(89, 94)
        Me.lnkForgotPassword.Name = "lnkForgotPassword"
        Me.lnkForgotPassword.Size = New System.Drawing.Size(117, 13)
        Me.lnkForgotPassword.TabIndex = 12
        Me.lnkForgotPassword.TabStop = True
        Me.lnkForgotPassword.Text = "Forgot Your Password?"
        '
        'VeltaLiaFormSwtLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(322, 309)
        Me.ControlBox = False
        Me.Controls.Add(Me.lnkForgotPassword)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lblPasscodeDescription)
        Me.Controls.Add(Me.txtPasscode)
        Me.Controls.Add(Me.lblPasscode)
        Me.Controls.Add(Me.lnkAldenor)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblLogIntoText)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.lblEmail)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "VeltaLiaFormSwtLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Login to Aldenor Technologies"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblLogIntoText As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lnkAldenor As System.Windows.Forms.LinkLabel
    Friend WithEvents txtPasscode As System.Windows.Forms.TextBox
    Friend WithEvents lblPasscode As System.Windows.Forms.Label
    Friend WithEvents lblPasscodeDescription As System.Windows.Forms.Label
    Friend WithEvents lnkForgotPassword As System.Windows.Forms.LinkLabel
End Class
End Namespace
