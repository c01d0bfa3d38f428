Namespace UI.Clapton
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormCustomerAccount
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
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnUpdateBasicInfo = New System.Windows.Forms.Button
        Me.btnLicenseAccounts = New System.Windows.Forms.Button
        Me.btnUserAccounts = New System.Windows.Forms.Button
        Me.btnRejectAsDuplicate = New System.Windows.Forms.Button
        Me.btnApprove = New System.Windows.Forms.Button
        Me.lblCreatedDate = New System.Windows.Forms.Label
        Me.txtCreatedDate = New System.Windows.Forms.TextBox
        Me.txtCompanyName = New System.Windows.Forms.TextBox
        Me.lblCompanyName = New System.Windows.Forms.Label
        Me.lblAddress1 = New System.Windows.Forms.Label
        Me.lblAccountStatus = New System.Windows.Forms.Label
        Me.txtAddress1 = New System.Windows.Forms.TextBox
        Me.cbxAccountStatus = New System.Windows.Forms.ComboBox
        Me.lblAddress2 = New System.Windows.Forms.Label
        Me.txtNotes = New System.Windows.Forms.TextBox
        Me.txtAddress2 = New System.Windows.Forms.TextBox
        Me.lblNotes = New System.Windows.Forms.Label
        Me.lblCity = New System.Windows.Forms.Label
        Me.txtCity = New System.Windows.Forms.TextBox
        Me.lblPhone = New System.Windows.Forms.Label
        Me.txtZip = New System.Windows.Forms.TextBox
        Me.txtPhone = New System.Windows.Forms.TextBox
        Me.txtState = New System.Windows.Forms.TextBox
        Me.lblFax = New System.Windows.Forms.Label
        Me.txtCreditLimit = New System.Windows.Forms.TextBox
        Me.txtFax = New System.Windows.Forms.TextBox
        Me.lblCreditLimit = New System.Windows.Forms.Label
        Me.btnImportUsers = New System.Windows.Forms.Button
        Me.btnSendEmails = New System.Windows.Forms.Button
        Me.chkSmioActive = New System.Windows.Forms.CheckBox
        Me.grpSmio = New System.Windows.Forms.GroupBox
        Me.chkSmioAllowChangePasswords = New System.Windows.Forms.CheckBox
        Me.lblLogo = New System.Windows.Forms.Label
        Me.txtLogoFileName = New System.Windows.Forms.TextBox
        Me.lblWebsite = New System.Windows.Forms.Label
        Me.txtSmioHomeUrl = New System.Windows.Forms.TextBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.chkStudioActive = New System.Windows.Forms.CheckBox
        Me.txtStudioStartingPath = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.grpSmio.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(556, 518)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(73, 23)
        Me.btnClose.TabIndex = 26
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnUpdateBasicInfo
        '
        Me.btnUpdateBasicInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdateBasicInfo.Location = New System.Drawing.Point(477, 518)
        Me.btnUpdateBasicInfo.Name = "btnUpdateBasicInfo"
        Me.btnUpdateBasicInfo.Size = New System.Drawing.Size(73, 23)
        Me.btnUpdateBasicInfo.TabIndex = 25
        Me.btnUpdateBasicInfo.Text = "Update"
        Me.btnUpdateBasicInfo.UseVisualStyleBackColor = True
        '
        'btnLicenseAccounts
        '
        Me.btnLicenseAccounts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLicenseAccounts.Location = New System.Drawing.Point(519, 12)
        Me.btnLicenseAccounts.Name = "btnLicenseAccounts"
        Me.btnLicenseAccounts.Size = New System.Drawing.Size(110, 23)
        Me.btnLicenseAccounts.TabIndex = 55
        Me.btnLicenseAccounts.Text = "License Accounts..."
        Me.btnLicenseAccounts.UseVisualStyleBackColor = True
        '
        'btnUserAccounts
        '
        Me.btnUserAccounts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUserAccounts.Location = New System.Drawing.Point(519, 41)
        Me.btnUserAccounts.Name = "btnUserAccounts"
        Me.btnUserAccounts.Size = New System.Drawing.Size(110, 23)
        Me.btnUserAccounts.TabIndex = 54
        Me.btnUserAccounts.Text = "User Accounts..."
        Me.btnUserAccounts.UseVisualStyleBackColor = True
        '
        'btnRejectAsDuplicate
        '
        Me.btnRejectAsDuplicate.Location = New System.Drawing.Point(248, 518)
        Me.btnRejectAsDuplicate.Name = "btnRejectAsDuplicate"
        Me.btnRejectAsDuplicate.Size = New System.Drawing.Size(113, 23)
        Me.btnRejectAsDuplicate.TabIndex = 53
        Me.btnRejectAsDuplicate.Text = "Reject As Duplicate"
        Me.btnRejectAsDuplicate.UseVisualStyleBackColor = True
        '
        'btnApprove
        '
        Me.btnApprove.Location = New System.Drawing.Point(129, 518)
        Me.btnApprove.Name = "btnApprove"
        Me.btnApprove.Size = New System.Drawing.Size(113, 23)
        Me.btnApprove.TabIndex = 52
        Me.btnApprove.Text = "Approve"
        Me.btnApprove.UseVisualStyleBackColor = True
        '
        'lblCreatedDate
        '
        Me.lblCreatedDate.Location = New System.Drawing.Point(279, 168)
        Me.lblCreatedDate.Name = "lblCreatedDate"
        Me.lblCreatedDate.Size = New System.Drawing.Size(65, 20)
        Me.lblCreatedDate.TabIndex = 50
        Me.lblCreatedDate.Text = "Created:"
        Me.lblCreatedDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCreatedDate
        '
        Me.txtCreatedDate.Location = New System.Drawing.Point(349, 169)
        Me.txtCreatedDate.Name = "txtCreatedDate"
        Me.txtCreatedDate.Size = New System.Drawing.Size(84, 20)
        Me.txtCreatedDate.TabIndex = 51
        '
        'txtCompanyName
        '
        Me.txtCompanyName.Location = New System.Drawing.Point(129, 23)
        Me.txtCompanyName.Name = "txtCompanyName"
        Me.txtCompanyName.Size = New System.Drawing.Size(304, 20)
        Me.txtCompanyName.TabIndex = 31
        '
        'lblCompanyName
        '
        Me.lblCompanyName.Location = New System.Drawing.Point(23, 24)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Size = New System.Drawing.Size(100, 16)
        Me.lblCompanyName.TabIndex = 30
        Me.lblCompanyName.Text = "Company Name:"
        Me.lblCompanyName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAddress1
        '
        Me.lblAddress1.Location = New System.Drawing.Point(23, 56)
        Me.lblAddress1.Name = "lblAddress1"
        Me.lblAddress1.Size = New System.Drawing.Size(100, 16)
        Me.lblAddress1.TabIndex = 32
        Me.lblAddress1.Text = "Address:"
        Me.lblAddress1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAccountStatus
        '
        Me.lblAccountStatus.Location = New System.Drawing.Point(27, 168)
        Me.lblAccountStatus.Name = "lblAccountStatus"
        Me.lblAccountStatus.Size = New System.Drawing.Size(96, 16)
        Me.lblAccountStatus.TabIndex = 49
        Me.lblAccountStatus.Text = "Account Status:"
        Me.lblAccountStatus.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtAddress1
        '
        Me.txtAddress1.Location = New System.Drawing.Point(129, 53)
        Me.txtAddress1.Name = "txtAddress1"
        Me.txtAddress1.Size = New System.Drawing.Size(304, 20)
        Me.txtAddress1.TabIndex = 33
        '
        'cbxAccountStatus
        '
        Me.cbxAccountStatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxAccountStatus.Location = New System.Drawing.Point(129, 167)
        Me.cbxAccountStatus.Name = "cbxAccountStatus"
        Me.cbxAccountStatus.Size = New System.Drawing.Size(144, 21)
        Me.cbxAccountStatus.TabIndex = 48
        '
        'lblAddress2
        '
        Me.lblAddress2.Location = New System.Drawing.Point(23, 80)
        Me.lblAddress2.Name = "lblAddress2"
        Me.lblAddress2.Size = New System.Drawing.Size(100, 16)
        Me.lblAddress2.TabIndex = 34
        Me.lblAddress2.Text = "Address 2:"
        Me.lblAddress2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtNotes
        '
        Me.txtNotes.Location = New System.Drawing.Point(129, 231)
        Me.txtNotes.Multiline = True
        Me.txtNotes.Name = "txtNotes"
        Me.txtNotes.Size = New System.Drawing.Size(304, 64)
        Me.txtNotes.TabIndex = 47
        '
        'txtAddress2
        '
        Me.txtAddress2.Location = New System.Drawing.Point(129, 79)
        Me.txtAddress2.Name = "txtAddress2"
        Me.txtAddress2.Size = New System.Drawing.Size(304, 20)
        Me.txtAddress2.TabIndex = 35
        '
        'lblNotes
        '
        Me.lblNotes.Location = New System.Drawing.Point(43, 231)
        Me.lblNotes.Name = "lblNotes"
        Me.lblNotes.Size = New System.Drawing.Size(80, 16)
        Me.lblNotes.TabIndex = 46
        Me.lblNotes.Text = "Notes:"
        Me.lblNotes.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCity
        '
        Me.lblCity.Location = New System.Drawing.Point(23, 104)
        Me.lblCity.Name = "lblCity"
        Me.lblCity.Size = New System.Drawing.Size(100, 16)
        Me.lblCity.TabIndex = 36
        Me.lblCity.Text = "City/State/Zip:"
        Me.lblCity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCity
        '
        Me.txtCity.Location = New System.Drawing.Point(129, 103)
        Me.txtCity.Name = "txtCity"
        Me.txtCity.Size = New System.Drawing.Size(144, 20)
        Me.txtCity.TabIndex = 37
        '
        'lblPhone
        '
        Me.lblPhone.Location = New System.Drawing.Point(23, 136)
        Me.lblPhone.Name = "lblPhone"
        Me.lblPhone.Size = New System.Drawing.Size(100, 16)
        Me.lblPhone.TabIndex = 40
        Me.lblPhone.Text = "Phone:"
        Me.lblPhone.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtZip
        '
        Me.txtZip.Location = New System.Drawing.Point(337, 103)
        Me.txtZip.Name = "txtZip"
        Me.txtZip.Size = New System.Drawing.Size(96, 20)
        Me.txtZip.TabIndex = 39
        '
        'txtPhone
        '
        Me.txtPhone.Location = New System.Drawing.Point(129, 135)
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.Size = New System.Drawing.Size(129, 20)
        Me.txtPhone.TabIndex = 41
        '
        'txtState
        '
        Me.txtState.Location = New System.Drawing.Point(281, 103)
        Me.txtState.Name = "txtState"
        Me.txtState.Size = New System.Drawing.Size(48, 20)
        Me.txtState.TabIndex = 38
        '
        'lblFax
        '
        Me.lblFax.Location = New System.Drawing.Point(264, 135)
        Me.lblFax.Name = "lblFax"
        Me.lblFax.Size = New System.Drawing.Size(48, 16)
        Me.lblFax.TabIndex = 42
        Me.lblFax.Text = "Fax:"
        Me.lblFax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCreditLimit
        '
        Me.txtCreditLimit.Location = New System.Drawing.Point(129, 194)
        Me.txtCreditLimit.Name = "txtCreditLimit"
        Me.txtCreditLimit.Size = New System.Drawing.Size(104, 20)
        Me.txtCreditLimit.TabIndex = 45
        '
        'txtFax
        '
        Me.txtFax.Location = New System.Drawing.Point(318, 135)
        Me.txtFax.Name = "txtFax"
        Me.txtFax.Size = New System.Drawing.Size(115, 20)
        Me.txtFax.TabIndex = 43
        '
        'lblCreditLimit
        '
        Me.lblCreditLimit.Location = New System.Drawing.Point(51, 195)
        Me.lblCreditLimit.Name = "lblCreditLimit"
        Me.lblCreditLimit.Size = New System.Drawing.Size(72, 16)
        Me.lblCreditLimit.TabIndex = 44
        Me.lblCreditLimit.Text = "Credit Limit:"
        Me.lblCreditLimit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnImportUsers
        '
        Me.btnImportUsers.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportUsers.Location = New System.Drawing.Point(519, 70)
        Me.btnImportUsers.Name = "btnImportUsers"
        Me.btnImportUsers.Size = New System.Drawing.Size(110, 23)
        Me.btnImportUsers.TabIndex = 56
        Me.btnImportUsers.Text = "Import Users..."
        Me.btnImportUsers.UseVisualStyleBackColor = True
        '
        'btnSendEmails
        '
        Me.btnSendEmails.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSendEmails.Location = New System.Drawing.Point(519, 99)
        Me.btnSendEmails.Name = "btnSendEmails"
        Me.btnSendEmails.Size = New System.Drawing.Size(110, 23)
        Me.btnSendEmails.TabIndex = 57
        Me.btnSendEmails.Text = "Send E-mails..."
        Me.btnSendEmails.UseVisualStyleBackColor = True
        '
        'chkSmioActive
        '
        Me.chkSmioActive.AutoSize = True
        Me.chkSmioActive.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSmioActive.Location = New System.Drawing.Point(6, 15)
        Me.chkSmioActive.Name = "chkSmioActive"
        Me.chkSmioActive.Size = New System.Drawing.Size(82, 17)
        Me.chkSmioActive.TabIndex = 58
        Me.chkSmioActive.Text = "Smio Active"
        Me.chkSmioActive.UseVisualStyleBackColor = True
        '
        'grpSmio
        '
        Me.grpSmio.Controls.Add(Me.chkSmioAllowChangePasswords)
        Me.grpSmio.Controls.Add(Me.lblLogo)
        Me.grpSmio.Controls.Add(Me.txtLogoFileName)
        Me.grpSmio.Controls.Add(Me.lblWebsite)
        Me.grpSmio.Controls.Add(Me.txtSmioHomeUrl)
        Me.grpSmio.Location = New System.Drawing.Point(6, 53)
        Me.grpSmio.Name = "grpSmio"
        Me.grpSmio.Size = New System.Drawing.Size(366, 110)
        Me.grpSmio.TabIndex = 59
        Me.grpSmio.TabStop = False
        Me.grpSmio.Text = "Sign Me In Out Settings"
        '
        'chkSmioAllowChangePasswords
        '
        Me.chkSmioAllowChangePasswords.AutoSize = True
        Me.chkSmioAllowChangePasswords.Location = New System.Drawing.Point(91, 71)
        Me.chkSmioAllowChangePasswords.Name = "chkSmioAllowChangePasswords"
        Me.chkSmioAllowChangePasswords.Size = New System.Drawing.Size(140, 17)
        Me.chkSmioAllowChangePasswords.TabIndex = 59
        Me.chkSmioAllowChangePasswords.Text = "Allow Change Password"
        Me.chkSmioAllowChangePasswords.UseVisualStyleBackColor = True
        '
        'lblLogo
        '
        Me.lblLogo.AutoSize = True
        Me.lblLogo.Location = New System.Drawing.Point(6, 48)
        Me.lblLogo.Name = "lblLogo"
        Me.lblLogo.Size = New System.Drawing.Size(79, 13)
        Me.lblLogo.TabIndex = 44
        Me.lblLogo.Text = "Logo Filename:"
        Me.lblLogo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLogoFileName
        '
        Me.txtLogoFileName.Location = New System.Drawing.Point(91, 45)
        Me.txtLogoFileName.Name = "txtLogoFileName"
        Me.txtLogoFileName.Size = New System.Drawing.Size(130, 20)
        Me.txtLogoFileName.TabIndex = 45
        '
        'lblWebsite
        '
        Me.lblWebsite.AutoSize = True
        Me.lblWebsite.Location = New System.Drawing.Point(6, 22)
        Me.lblWebsite.Name = "lblWebsite"
        Me.lblWebsite.Size = New System.Drawing.Size(49, 13)
        Me.lblWebsite.TabIndex = 42
        Me.lblWebsite.Text = "Website:"
        Me.lblWebsite.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSmioHomeUrl
        '
        Me.txtSmioHomeUrl.Location = New System.Drawing.Point(91, 19)
        Me.txtSmioHomeUrl.Name = "txtSmioHomeUrl"
        Me.txtSmioHomeUrl.Size = New System.Drawing.Size(207, 20)
        Me.txtSmioHomeUrl.TabIndex = 43
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(129, 301)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(386, 199)
        Me.TabControl1.TabIndex = 60
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.chkSmioActive)
        Me.TabPage1.Controls.Add(Me.grpSmio)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(378, 173)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Smio"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.txtStudioStartingPath)
        Me.TabPage2.Controls.Add(Me.chkStudioActive)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(378, 173)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Studio"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'chkStudioActive
        '
        Me.chkStudioActive.AutoSize = True
        Me.chkStudioActive.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkStudioActive.Location = New System.Drawing.Point(6, 15)
        Me.chkStudioActive.Name = "chkStudioActive"
        Me.chkStudioActive.Size = New System.Drawing.Size(89, 17)
        Me.chkStudioActive.TabIndex = 59
        Me.chkStudioActive.Text = "Studio Active"
        Me.chkStudioActive.UseVisualStyleBackColor = True
        '
        'txtStudioStartingPath
        '
        Me.txtStudioStartingPath.Location = New System.Drawing.Point(83, 43)
        Me.txtStudioStartingPath.Name = "txtStudioStartingPath"
        Me.txtStudioStartingPath.Size = New System.Drawing.Size(282, 20)
        Me.txtStudioStartingPath.TabIndex = 60
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 13)
        Me.Label1.TabIndex = 61
        Me.Label1.Text = "Starting Path:"
        '
        'VeltaLiaFormCustomerAccount
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(641, 553)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnSendEmails)
        Me.Controls.Add(Me.btnImportUsers)
        Me.Controls.Add(Me.btnLicenseAccounts)
        Me.Controls.Add(Me.btnUserAccounts)
        Me.Controls.Add(Me.btnRejectAsDuplicate)
        Me.Controls.Add(Me.btnApprove)
        Me.Controls.Add(Me.lblCreatedDate)
        Me.Controls.Add(Me.txtCreatedDate)
        Me.Controls.Add(Me.txtCompanyName)
        Me.Controls.Add(Me.lblCompanyName)
        Me.Controls.Add(Me.lblAddress1)
        Me.Controls.Add(Me.lblAccountStatus)
        Me.Controls.Add(Me.txtAddress1)
        Me.Controls.Add(Me.cbxAccountStatus)
        Me.Controls.Add(Me.lblAddress2)
        Me.Controls.Add(Me.txtNotes)
        Me.Controls.Add(Me.txtAddress2)
        Me.Controls.Add(Me.lblNotes)
        Me.Controls.Add(Me.lblCity)
        Me.Controls.Add(Me.txtCity)
        Me.Controls.Add(Me.lblPhone)
        Me.Controls.Add(Me.txtZip)
        Me.Controls.Add(Me.txtPhone)
        Me.Controls.Add(Me.txtState)
        Me.Controls.Add(Me.lblFax)
        Me.Controls.Add(Me.txtCreditLimit)
        Me.Controls.Add(Me.txtFax)
        Me.Controls.Add(Me.lblCreditLimit)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnUpdateBasicInfo)
        Me.Name = "VeltaLiaFormCustomerAccount"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Customer Account"
        Me.grpSmio.ResumeLayout(False)
        Me.grpSmio.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnUpdateBasicInfo As System.Windows.Forms.Button
    Friend WithEvents btnLicenseAccounts As System.Windows.Forms.Button
    Friend WithEvents btnUserAccounts As System.Windows.Forms.Button
    Friend WithEvents btnRejectAsDuplicate As System.Windows.Forms.Button
    Friend WithEvents btnApprove As System.Windows.Forms.Button
    Friend WithEvents lblCreatedDate As System.Windows.Forms.Label
    Friend WithEvents txtCreatedDate As System.Windows.Forms.TextBox
    Friend WithEvents txtCompanyName As System.Windows.Forms.TextBox
    Friend WithEvents lblCompanyName As System.Windows.Forms.Label
    Friend WithEvents lblAddress1 As System.Windows.Forms.Label
    Friend WithEvents lblAccountStatus As System.Windows.Forms.Label
    Friend WithEvents txtAddress1 As System.Windows.Forms.TextBox
    Friend WithEvents cbxAccountStatus As System.Windows.Forms.ComboBox
    Friend WithEvents lblAddress2 As System.Windows.Forms.Label
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox
    Friend WithEvents txtAddress2 As System.Windows.Forms.TextBox
    Friend WithEvents lblNotes As System.Windows.Forms.Label
    Friend WithEvents lblCity As System.Windows.Forms.Label
    Friend WithEvents txtCity As System.Windows.Forms.TextBox
    Friend WithEvents lblPhone As System.Windows.Forms.Label
    Friend WithEvents txtZip As System.Windows.Forms.TextBox
    Friend WithEvents txtPhone As System.Windows.Forms.TextBox
    Friend WithEvents txtState As System.Windows.Forms.TextBox
    Friend WithEvents lblFax As System.Windows.Forms.Label
    Friend WithEvents txtCreditLimit As System.Windows.Forms.TextBox
    Friend WithEvents txtFax As System.Windows.Forms.TextBox
    Friend WithEvents lblCreditLimit As System.Windows.Forms.Label
    Friend WithEvents btnImportUsers As System.Windows.Forms.Button
    Friend WithEvents btnSendEmails As System.Windows.Forms.Button
    Friend WithEvents chkSmioActive As System.Windows.Forms.CheckBox
    Friend WithEvents grpSmio As System.Windows.Forms.GroupBox
    Friend WithEvents lblWebsite As System.Windows.Forms.Label
    Friend WithEvents txtSmioHomeUrl As System.Windows.Forms.TextBox
    Friend WithEvents chkSmioAllowChangePasswords As System.Windows.Forms.CheckBox
    Friend WithEvents lblLogo As System.Windows.Forms.Label
    Friend WithEvents txtLogoFileName As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents chkStudioActive As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtStudioStartingPath As System.Windows.Forms.TextBox
End Class
End Namespace
