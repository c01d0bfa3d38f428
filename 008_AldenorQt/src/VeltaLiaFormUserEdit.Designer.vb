<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormUserEdit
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
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblWindowsUserName = New System.Windows.Forms.Label
        Me.txtWindowsUsername = New System.Windows.Forms.TextBox
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.txtLastName = New System.Windows.Forms.TextBox
        Me.txtFirstName = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtExtension = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.chkPermissionsAdmin = New System.Windows.Forms.CheckBox
        Me.chkITAdmin = New System.Windows.Forms.CheckBox
        Me.chkAccountManager = New System.Windows.Forms.CheckBox
        Me.chkDisableUser = New System.Windows.Forms.CheckBox
        Me.chkLockedOut = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.tcPermissions = New System.Windows.Forms.TabControl
        Me.tpStudioPermissions = New System.Windows.Forms.TabPage
        Me.tpSmioPermissions = New System.Windows.Forms.TabPage
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.chkSmioViewAllHistory = New System.Windows.Forms.CheckBox
        Me.chkSmioSupportContact = New System.Windows.Forms.CheckBox
        Me.chkSmioAccountManager = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.cbxOffice = New System.Windows.Forms.ComboBox
        Me.lblOffice = New System.Windows.Forms.Label
        Me.GroupBox2.SuspendLayout()
        Me.tcPermissions.SuspendLayout()
        Me.tpStudioPermissions.SuspendLayout()
        Me.tpSmioPermissions.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(565, 268)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(646, 268)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(57, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "First Name:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(56, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Last Name:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(41, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Email Address:"
        '
        'lblWindowsUserName
        '
        Me.lblWindowsUserName.AutoSize = True
        Me.lblWindowsUserName.Location = New System.Drawing.Point(12, 124)
        Me.lblWindowsUserName.Name = "lblWindowsUserName"
        Me.lblWindowsUserName.Size = New System.Drawing.Size(105, 13)
        Me.lblWindowsUserName.TabIndex = 5
        Me.lblWindowsUserName.Text = "Windows Username:"
        '
        'txtWindowsUsername
        '
        Me.txtWindowsUsername.Location = New System.Drawing.Point(123, 121)
        Me.txtWindowsUsername.Name = "txtWindowsUsername"
        Me.txtWindowsUsername.Size = New System.Drawing.Size(170, 20)
        Me.txtWindowsUsername.TabIndex = 4
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(123, 69)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(170, 20)
        Me.txtEmail.TabIndex = 2
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(123, 43)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(170, 20)
        Me.txtLastName.TabIndex = 1
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(123, 17)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(170, 20)
        Me.txtFirstName.TabIndex = 0
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(123, 95)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(170, 20)
        Me.txtPassword.TabIndex = 3
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(61, 98)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Password:"
        '
        'txtExtension
        '
        Me.txtExtension.Location = New System.Drawing.Point(123, 147)
        Me.txtExtension.Name = "txtExtension"
        Me.txtExtension.Size = New System.Drawing.Size(86, 20)
        Me.txtExtension.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(27, 150)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(90, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Phone Extension:"
        '
        'Label9
        '
        Me.Label9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(30, 135)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(350, 47)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Can set or modify permissions to determine which users or groups of users can acc" & _
            "ess specific projects, folders or files."
        '
        'Label8
        '
        Me.Label8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(30, 79)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(350, 29)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Can install, update or configure the server elements of Aldenor Studio"
        '
        'Label7
        '
        Me.Label7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(30, 26)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(350, 38)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Can add or modify Aldenor Studio Users and Licenses"
        '
        'chkPermissionsAdmin
        '
        Me.chkPermissionsAdmin.AutoSize = True
        Me.chkPermissionsAdmin.Location = New System.Drawing.Point(4, 111)
        Me.chkPermissionsAdmin.Name = "chkPermissionsAdmin"
        Me.chkPermissionsAdmin.Size = New System.Drawing.Size(144, 17)
        Me.chkPermissionsAdmin.TabIndex = 2
        Me.chkPermissionsAdmin.Text = "Permissions Administrator"
        Me.chkPermissionsAdmin.UseVisualStyleBackColor = True
        '
        'chkITAdmin
        '
        Me.chkITAdmin.AutoSize = True
        Me.chkITAdmin.Location = New System.Drawing.Point(4, 57)
        Me.chkITAdmin.Name = "chkITAdmin"
        Me.chkITAdmin.Size = New System.Drawing.Size(135, 17)
        Me.chkITAdmin.TabIndex = 1
        Me.chkITAdmin.Text = "IT/Server Administrator"
        Me.chkITAdmin.UseVisualStyleBackColor = True
        '
        'chkAccountManager
        '
        Me.chkAccountManager.AutoSize = True
        Me.chkAccountManager.Location = New System.Drawing.Point(6, 6)
        Me.chkAccountManager.Name = "chkAccountManager"
        Me.chkAccountManager.Size = New System.Drawing.Size(197, 17)
        Me.chkAccountManager.TabIndex = 0
        Me.chkAccountManager.Text = "Aldenor Studio Account Manager"
        Me.chkAccountManager.UseVisualStyleBackColor = True
        '
        'chkDisableUser
        '
        Me.chkDisableUser.AutoSize = True
        Me.chkDisableUser.Location = New System.Drawing.Point(123, 215)
        Me.chkDisableUser.Name = "chkDisableUser"
        Me.chkDisableUser.Size = New System.Drawing.Size(86, 17)
        Me.chkDisableUser.TabIndex = 6
        Me.chkDisableUser.Text = "Disable User"
        Me.chkDisableUser.UseVisualStyleBackColor = True
        '
        'chkLockedOut
        '
        Me.chkLockedOut.AutoSize = True
        Me.chkLockedOut.Enabled = False
        Me.chkLockedOut.Location = New System.Drawing.Point(123, 238)
        Me.chkLockedOut.Name = "chkLockedOut"
        Me.chkLockedOut.Size = New System.Drawing.Size(117, 17)
        Me.chkLockedOut.TabIndex = 7
        Me.chkLockedOut.Text = "User is Locked Out"
        Me.chkLockedOut.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.tcPermissions)
        Me.GroupBox2.Location = New System.Drawing.Point(315, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(406, 238)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Roles and Permissions"
        '
        'tcPermissions
        '
        Me.tcPermissions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcPermissions.Controls.Add(Me.tpStudioPermissions)
        Me.tcPermissions.Controls.Add(Me.tpSmioPermissions)
        Me.tcPermissions.Location = New System.Drawing.Point(6, 16)
        Me.tcPermissions.Multiline = True
        Me.tcPermissions.Name = "tcPermissions"
        Me.tcPermissions.SelectedIndex = 0
        Me.tcPermissions.Size = New System.Drawing.Size(394, 216)
        Me.tcPermissions.TabIndex = 0
        '
        'tpStudioPermissions
        '
        Me.tpStudioPermissions.BackColor = System.Drawing.SystemColors.Control
        Me.tpStudioPermissions.Controls.Add(Me.Label9)
        Me.tpStudioPermissions.Controls.Add(Me.chkAccountManager)
        Me.tpStudioPermissions.Controls.Add(Me.Label8)
        Me.tpStudioPermissions.Controls.Add(Me.chkITAdmin)
        Me.tpStudioPermissions.Controls.Add(Me.Label7)
        Me.tpStudioPermissions.Controls.Add(Me.chkPermissionsAdmin)
        Me.tpStudioPermissions.Location = New System.Drawing.Point(4, 22)
        Me.tpStudioPermissions.Name = "tpStudioPermissions"
        Me.tpStudioPermissions.Padding = New System.Windows.Forms.Padding(3)
        Me.tpStudioPermissions.Size = New System.Drawing.Size(386, 190)
        Me.tpStudioPermissions.TabIndex = 0
        Me.tpStudioPermissions.Text = "Aldenor Studio"
        '
        'tpSmioPermissions
        '
        Me.tpSmioPermissions.BackColor = System.Drawing.SystemColors.Control
        Me.tpSmioPermissions.Controls.Add(Me.Label12)
        Me.tpSmioPermissions.Controls.Add(Me.Label11)
        Me.tpSmioPermissions.Controls.Add(Me.chkSmioViewAllHistory)
        Me.tpSmioPermissions.Controls.Add(Me.chkSmioSupportContact)
        Me.tpSmioPermissions.Controls.Add(Me.chkSmioAccountManager)
        Me.tpSmioPermissions.Controls.Add(Me.Label10)
        Me.tpSmioPermissions.Location = New System.Drawing.Point(4, 22)
        Me.tpSmioPermissions.Name = "tpSmioPermissions"
        Me.tpSmioPermissions.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSmioPermissions.Size = New System.Drawing.Size(386, 190)
        Me.tpSmioPermissions.TabIndex = 1
        Me.tpSmioPermissions.Text = "Sign Me In/Out"
        '
        'Label12
        '
        Me.Label12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(30, 135)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(350, 43)
        Me.Label12.TabIndex = 10
        Me.Label12.Text = "This person can see everyone else's History Log (normally users can only see their" & _
            " own)."
        '
        'Label11
        '
        Me.Label11.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(30, 71)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(350, 38)
        Me.Label11.TabIndex = 9
        Me.Label11.Text = "This person will be listed as someone in the organization to contact if one of the" & _
            " users has a problem (e.g., they don't know their password)"
        '
        'chkSmioViewAllHistory
        '
        Me.chkSmioViewAllHistory.AutoSize = True
        Me.chkSmioViewAllHistory.Location = New System.Drawing.Point(4, 112)
        Me.chkSmioViewAllHistory.Name = "chkSmioViewAllHistory"
        Me.chkSmioViewAllHistory.Size = New System.Drawing.Size(182, 17)
        Me.chkSmioViewAllHistory.TabIndex = 6
        Me.chkSmioViewAllHistory.Text = "Can View Everyone's History Log"
        Me.chkSmioViewAllHistory.UseVisualStyleBackColor = True
        '
        'chkSmioSupportContact
        '
        Me.chkSmioSupportContact.AutoSize = True
        Me.chkSmioSupportContact.Location = New System.Drawing.Point(4, 51)
        Me.chkSmioSupportContact.Name = "chkSmioSupportContact"
        Me.chkSmioSupportContact.Size = New System.Drawing.Size(103, 17)
        Me.chkSmioSupportContact.TabIndex = 7
        Me.chkSmioSupportContact.Text = "Support Contact"
        Me.chkSmioSupportContact.UseVisualStyleBackColor = True
        '
        'chkSmioAccountManager
        '
        Me.chkSmioAccountManager.AutoSize = True
        Me.chkSmioAccountManager.Location = New System.Drawing.Point(6, 6)
        Me.chkSmioAccountManager.Name = "chkSmioAccountManager"
        Me.chkSmioAccountManager.Size = New System.Drawing.Size(136, 17)
        Me.chkSmioAccountManager.TabIndex = 4
        Me.chkSmioAccountManager.Text = "User Account Manager"
        Me.chkSmioAccountManager.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(30, 26)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(350, 22)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "This person can add or modify Users and Passwords"
        '
        'cbxOffice
        '
        Me.cbxOffice.FormattingEnabled = True
        Me.cbxOffice.Location = New System.Drawing.Point(123, 173)
        Me.cbxOffice.Name = "cbxOffice"
        Me.cbxOffice.Size = New System.Drawing.Size(121, 21)
        Me.cbxOffice.TabIndex = 12
        '
        'lblOffice
        '
        Me.lblOffice.AutoSize = True
        Me.lblOffice.Location = New System.Drawing.Point(79, 176)
        Me.lblOffice.Name = "lblOffice"
        Me.lblOffice.Size = New System.Drawing.Size(38, 13)
        Me.lblOffice.TabIndex = 13
        Me.lblOffice.Text = "Office:"
        '
        'VeltaLiaFormUserEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(733, 303)
        Me.Controls.Add(Me.lblOffice)
        Me.Controls.Add(Me.cbxOffice)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.chkLockedOut)
        Me.Controls.Add(Me.chkDisableUser)
        Me.Controls.Add(Me.txtExtension)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtFirstName)
        Me.Controls.Add(Me.txtLastName)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.txtWindowsUsername)
        Me.Controls.Add(Me.lblWindowsUserName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VeltaLiaFormUserEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit User"
        Me.GroupBox2.ResumeLayout(False)
        Me.tcPermissions.ResumeLayout(False)
        Me.tpStudioPermissions.ResumeLayout(False)
        Me.tpStudioPermissions.PerformLayout()
        Me.tpSmioPermissions.ResumeLayout(False)
        Me.tpSmioPermissions.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblWindowsUserName As System.Windows.Forms.Label
    Friend WithEvents txtWindowsUsername As System.Windows.Forms.TextBox
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtExtension As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkPermissionsAdmin As System.Windows.Forms.CheckBox
    Friend WithEvents chkITAdmin As System.Windows.Forms.CheckBox
    Friend WithEvents chkAccountManager As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkDisableUser As System.Windows.Forms.CheckBox
    Friend WithEvents chkLockedOut As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents tcPermissions As System.Windows.Forms.TabControl
    Friend WithEvents tpStudioPermissions As System.Windows.Forms.TabPage
    Friend WithEvents tpSmioPermissions As System.Windows.Forms.TabPage
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents chkSmioViewAllHistory As System.Windows.Forms.CheckBox
    Friend WithEvents chkSmioSupportContact As System.Windows.Forms.CheckBox
    Friend WithEvents chkSmioAccountManager As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cbxOffice As System.Windows.Forms.ComboBox
    Friend WithEvents lblOffice As System.Windows.Forms.Label
End Class
