Namespace UI.Clapton
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormClapton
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
        Me.grpAldenor = New System.Windows.Forms.GroupBox()
        Me.lblAldenorWebSite = New System.Windows.Forms.LinkLabel()
        Me.lblSWT = New System.Windows.Forms.Label()
        Me.fraStatus = New System.Windows.Forms.GroupBox()
        Me.lblStatus3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtNextExpires = New System.Windows.Forms.TextBox()
        Me.txtLicenseAcctNumber = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtMachineID = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblStatus2 = New System.Windows.Forms.Label()
        Me.lblStatus1 = New System.Windows.Forms.Label()
        Me.fraOnline = New System.Windows.Forms.GroupBox()
        Me.btnGiveBackLicense = New System.Windows.Forms.Button()
        Me.btnUpdateLicense = New System.Windows.Forms.Button()
        Me.btnRegisterLicense = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtFeatures = New System.Windows.Forms.TextBox()
        Me.grpAldenor.SuspendLayout()
        Me.fraStatus.SuspendLayout()
        Me.fraOnline.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpAldenor
        '
        Me.grpAldenor.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpAldenor.BackColor = System.Drawing.SystemColors.Control
        Me.grpAldenor.Controls.Add(Me.lblAldenorWebSite)
        Me.grpAldenor.Controls.Add(Me.lblSWT)
        Me.grpAldenor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpAldenor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpAldenor.Location = New System.Drawing.Point(12, 338)
        Me.grpAldenor.Name = "grpAldenor"
        Me.grpAldenor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.grpAldenor.Size = New System.Drawing.Size(216, 113)
        Me.grpAldenor.TabIndex = 23
        Me.grpAldenor.TabStop = False
        Me.grpAldenor.Text = "Contact Aldenor Technologies at:"
        '
        'lblAldenorWebSite
        '
        Me.lblAldenorWebSite.Location = New System.Drawing.Point(16, 88)
        Me.lblAldenorWebSite.Name = "lblAldenorWebSite"
        Me.lblAldenorWebSite.Size = New System.Drawing.Size(176, 16)
        Me.lblAldenorWebSite.TabIndex = 23
        Me.lblAldenorWebSite.TabStop = True
        Me.lblAldenorWebSite.Text = "http://www.vendor.example"
        Me.lblAldenorWebSite.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSWT
        '
        Me.lblSWT.BackColor = System.Drawing.SystemColors.Control
        Me.lblSWT.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSWT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblSWT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSWT.Location = New System.Drawing.Point(8, 24)
        Me.lblSWT.Name = "lblSWT"
        Me.lblSWT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSWT.Size = New System.Drawing.Size(200, 65)
        Me.lblSWT.TabIndex = 23
        Me.lblSWT.Text = "Aldenor Technologies, Inc."
        Me.lblSWT.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fraStatus
        '
        Me.fraStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraStatus.BackColor = System.Drawing.SystemColors.Control
        Me.fraStatus.Controls.Add(Me.txtFeatures)
        Me.fraStatus.Controls.Add(Me.Label7)
        Me.fraStatus.Controls.Add(Me.lblStatus3)
        Me.fraStatus.Controls.Add(Me.Label6)
        Me.fraStatus.Controls.Add(Me.txtNextExpires)
        Me.fraStatus.Controls.Add(Me.txtLicenseAcctNumber)
        Me.fraStatus.Controls.Add(Me.Label2)
        Me.fraStatus.Controls.Add(Me.txtMachineID)
        Me.fraStatus.Controls.Add(Me.Label1)
        Me.fraStatus.Controls.Add(Me.lblStatus2)
        Me.fraStatus.Controls.Add(Me.lblStatus1)
        Me.fraStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraStatus.Location = New System.Drawing.Point(12, 12)
        Me.fraStatus.Name = "fraStatus"
        Me.fraStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraStatus.Size = New System.Drawing.Size(510, 170)
        Me.fraStatus.TabIndex = 24
        Me.fraStatus.TabStop = False
        Me.fraStatus.Text = "License Status"
        '
        'lblStatus3
        '
        Me.lblStatus3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus3.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatus3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStatus3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblStatus3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatus3.Location = New System.Drawing.Point(16, 57)
        Me.lblStatus3.Name = "lblStatus3"
        Me.lblStatus3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatus3.Size = New System.Drawing.Size(488, 17)
        Me.lblStatus3.TabIndex = 11
        Me.lblStatus3.Text = "lblStatus3"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(19, 141)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Next Expires:"
        '
        'txtNextExpires
        '
        Me.txtNextExpires.Location = New System.Drawing.Point(97, 138)
        Me.txtNextExpires.Name = "txtNextExpires"
        Me.txtNextExpires.ReadOnly = True
        Me.txtNextExpires.Size = New System.Drawing.Size(98, 20)
        Me.txtNextExpires.TabIndex = 9
        '
        'txtLicenseAcctNumber
        '
        Me.txtLicenseAcctNumber.Location = New System.Drawing.Point(97, 112)
        Me.txtLicenseAcctNumber.Name = "txtLicenseAcctNumber"
        Me.txtLicenseAcctNumber.ReadOnly = True
        Me.txtLicenseAcctNumber.Size = New System.Drawing.Size(98, 20)
        Me.txtLicenseAcctNumber.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 115)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "License Acct #:"
        '
        'txtMachineID
        '
        Me.txtMachineID.Location = New System.Drawing.Point(97, 86)
        Me.txtMachineID.Name = "txtMachineID"
        Me.txtMachineID.ReadOnly = True
        Me.txtMachineID.Size = New System.Drawing.Size(98, 20)
        Me.txtMachineID.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 89)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Machine ID:"
        '
        'lblStatus2
        '
        Me.lblStatus2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus2.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatus2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStatus2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblStatus2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatus2.Location = New System.Drawing.Point(16, 40)
        Me.lblStatus2.Name = "lblStatus2"
        Me.lblStatus2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatus2.Size = New System.Drawing.Size(488, 17)
        Me.lblStatus2.TabIndex = 4
        Me.lblStatus2.Text = "lblStatus2"
        '
        'lblStatus1
        '
        Me.lblStatus1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus1.BackColor = System.Drawing.SystemColors.Control
        Me.lblStatus1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStatus1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.lblStatus1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStatus1.Location = New System.Drawing.Point(16, 24)
        Me.lblStatus1.Name = "lblStatus1"
        Me.lblStatus1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatus1.Size = New System.Drawing.Size(488, 17)
        Me.lblStatus1.TabIndex = 3
        Me.lblStatus1.Text = "lblStatus1"
        '
        'fraOnline
        '
        Me.fraOnline.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fraOnline.BackColor = System.Drawing.SystemColors.Control
        Me.fraOnline.Controls.Add(Me.btnGiveBackLicense)
        Me.fraOnline.Controls.Add(Me.btnUpdateLicense)
        Me.fraOnline.Controls.Add(Me.btnRegisterLicense)
        Me.fraOnline.Controls.Add(Me.Label5)
        Me.fraOnline.Controls.Add(Me.Label4)
        Me.fraOnline.Controls.Add(Me.Label3)
        Me.fraOnline.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraOnline.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraOnline.Location = New System.Drawing.Point(12, 202)
        Me.fraOnline.Name = "fraOnline"
        Me.fraOnline.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraOnline.Size = New System.Drawing.Size(510, 130)
        Me.fraOnline.TabIndex = 25
        Me.fraOnline.TabStop = False
        '
        'btnGiveBackLicense
        '
        Me.btnGiveBackLicense.Enabled = False
        Me.btnGiveBackLicense.Location = New System.Drawing.Point(8, 87)
        Me.btnGiveBackLicense.Name = "btnGiveBackLicense"
        Me.btnGiveBackLicense.Size = New System.Drawing.Size(114, 23)
        Me.btnGiveBackLicense.TabIndex = 28
        Me.btnGiveBackLicense.Text = "Give Back License"
        Me.btnGiveBackLicense.UseVisualStyleBackColor = True
        '
        'btnUpdateLicense
        '
        Me.btnUpdateLicense.Enabled = False
        Me.btnUpdateLicense.Location = New System.Drawing.Point(8, 55)
        Me.btnUpdateLicense.Name = "btnUpdateLicense"
        Me.btnUpdateLicense.Size = New System.Drawing.Size(114, 23)
        Me.btnUpdateLicense.TabIndex = 27
        Me.btnUpdateLicense.Text = "Update License"
        Me.btnUpdateLicense.UseVisualStyleBackColor = True
        '
        'btnRegisterLicense
        '
        Me.btnRegisterLicense.Enabled = False
        Me.btnRegisterLicense.Location = New System.Drawing.Point(8, 22)
        Me.btnRegisterLicense.Name = "btnRegisterLicense"
        Me.btnRegisterLicense.Size = New System.Drawing.Size(114, 23)
        Me.btnRegisterLicense.TabIndex = 26
        Me.btnRegisterLicense.Text = "Register License"
        Me.btnRegisterLicense.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(128, 92)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(300, 17)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Gives back the license on this computer for use on another"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(128, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(378, 23)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Updates a license that will or has expired or when features have changed"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(128, 28)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(296, 17)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Licenses this computer when it is not currently licensed"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(447, 428)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 26
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(222, 86)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Licensed Modules:"
        '
        'txtFeatures
        '
        Me.txtFeatures.Location = New System.Drawing.Point(225, 102)
        Me.txtFeatures.Multiline = True
        Me.txtFeatures.Name = "txtFeatures"
        Me.txtFeatures.ReadOnly = True
        Me.txtFeatures.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFeatures.Size = New System.Drawing.Size(267, 56)
        Me.txtFeatures.TabIndex = 13
        '
        'VeltaLiaFormClapton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(534, 463)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.fraOnline)
        Me.Controls.Add(Me.fraStatus)
        Me.Controls.Add(Me.grpAldenor)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "VeltaLiaFormClapton"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Product License Registration"
        Me.grpAldenor.ResumeLayout(False)
        Me.fraStatus.ResumeLayout(False)
        Me.fraStatus.PerformLayout()
        Me.fraOnline.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents grpAldenor As System.Windows.Forms.GroupBox
    Friend WithEvents lblAldenorWebSite As System.Windows.Forms.LinkLabel
    Public WithEvents lblSWT As System.Windows.Forms.Label
    Public WithEvents fraStatus As System.Windows.Forms.GroupBox
    Public WithEvents lblStatus2 As System.Windows.Forms.Label
    Public WithEvents lblStatus1 As System.Windows.Forms.Label
    Public WithEvents fraOnline As System.Windows.Forms.GroupBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtLicenseAcctNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtMachineID As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNextExpires As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnGiveBackLicense As System.Windows.Forms.Button
    Friend WithEvents btnUpdateLicense As System.Windows.Forms.Button
    Friend WithEvents btnRegisterLicense As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Public WithEvents lblStatus3 As System.Windows.Forms.Label
    Friend WithEvents txtFeatures As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label

End Class
End Namespace
