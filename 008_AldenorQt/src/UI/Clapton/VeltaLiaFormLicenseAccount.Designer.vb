Namespace UI.Clapton
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormLicenseAccount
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
        Me.txtMachineCode = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkLicenseIsActive = New System.Windows.Forms.CheckBox()
        Me.txtPasscode = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.dtpHardExpirationDate = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.nudPeriodDays = New System.Windows.Forms.NumericUpDown()
        Me.txtSwComments = New System.Windows.Forms.TextBox()
        Me.lblAldenorComments = New System.Windows.Forms.Label()
        Me.txtUserComments = New System.Windows.Forms.TextBox()
        Me.lblUserComment = New System.Windows.Forms.Label()
        Me.dtpLastUpdated = New System.Windows.Forms.DateTimePicker()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtSynchGuid = New System.Windows.Forms.TextBox()
        Me.lblSynchGuid = New System.Windows.Forms.Label()
        Me.txtRegisteredUserNumber = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.dtpNextExpirationDate = New System.Windows.Forms.DateTimePicker()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpCreatedDate = New System.Windows.Forms.DateTimePicker()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.grpAccountSettings = New System.Windows.Forms.GroupBox()
        Me.grpCurrentRegistration = New System.Windows.Forms.GroupBox()
        Me.cbxRegisteredUser = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtMachineName = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnUpdate = New System.Windows.Forms.Button()
        Me.grpModules = New System.Windows.Forms.GroupBox()
        Me.chkModuleNiagaraTools = New System.Windows.Forms.CheckBox()
        Me.chkModuleDeveloperMode = New System.Windows.Forms.CheckBox()
        Me.chkModuleCore3 = New System.Windows.Forms.CheckBox()
        Me.chkModuleCore2 = New System.Windows.Forms.CheckBox()
        Me.chkModuleNw8k = New System.Windows.Forms.CheckBox()
        Me.chkModuleCore1 = New System.Windows.Forms.CheckBox()
        Me.btnNewPasscode = New System.Windows.Forms.Button()
        Me.chkModulePrometheus = New System.Windows.Forms.CheckBox()
        Me.chkModuleEstimator = New System.Windows.Forms.CheckBox()
        CType(Me.nudPeriodDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAccountSettings.SuspendLayout()
        Me.grpCurrentRegistration.SuspendLayout()
        Me.grpModules.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtMachineCode
        '
        Me.txtMachineCode.Location = New System.Drawing.Point(142, 29)
        Me.txtMachineCode.Name = "txtMachineCode"
        Me.txtMachineCode.Size = New System.Drawing.Size(107, 20)
        Me.txtMachineCode.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(57, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Machine Code:"
        '
        'chkLicenseIsActive
        '
        Me.chkLicenseIsActive.AutoSize = True
        Me.chkLicenseIsActive.Checked = True
        Me.chkLicenseIsActive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLicenseIsActive.Location = New System.Drawing.Point(120, 32)
        Me.chkLicenseIsActive.Name = "chkLicenseIsActive"
        Me.chkLicenseIsActive.Size = New System.Drawing.Size(62, 17)
        Me.chkLicenseIsActive.TabIndex = 0
        Me.chkLicenseIsActive.Text = "Active?"
        Me.chkLicenseIsActive.UseVisualStyleBackColor = True
        '
        'txtPasscode
        '
        Me.txtPasscode.Location = New System.Drawing.Point(120, 59)
        Me.txtPasscode.Name = "txtPasscode"
        Me.txtPasscode.Size = New System.Drawing.Size(107, 20)
        Me.txtPasscode.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(57, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Passcode:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 89)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(108, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Hard Expiration Date:"
        '
        'dtpHardExpirationDate
        '
        Me.dtpHardExpirationDate.CustomFormat = "mm/dd/yyyy"
        Me.dtpHardExpirationDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpHardExpirationDate.Location = New System.Drawing.Point(120, 85)
        Me.dtpHardExpirationDate.Name = "dtpHardExpirationDate"
        Me.dtpHardExpirationDate.Size = New System.Drawing.Size(107, 20)
        Me.dtpHardExpirationDate.TabIndex = 2
        Me.dtpHardExpirationDate.Value = New Date(2008, 5, 8, 0, 0, 0, 0)
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(47, 113)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(67, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Period Days:"
        '
        'nudPeriodDays
        '
        Me.nudPeriodDays.Location = New System.Drawing.Point(120, 111)
        Me.nudPeriodDays.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.nudPeriodDays.Name = "nudPeriodDays"
        Me.nudPeriodDays.Size = New System.Drawing.Size(62, 20)
        Me.nudPeriodDays.TabIndex = 3
        Me.nudPeriodDays.Value = New Decimal(New Integer() {90, 0, 0, 0})
        '
        'txtSwComments
        '
        Me.txtSwComments.Location = New System.Drawing.Point(299, 383)
        Me.txtSwComments.Multiline = True
        Me.txtSwComments.Name = "txtSwComments"
        Me.txtSwComments.Size = New System.Drawing.Size(361, 79)
        Me.txtSwComments.TabIndex = 0
        '
        'lblAldenorComments
        '
        Me.lblAldenorComments.AutoSize = True
        Me.lblAldenorComments.Location = New System.Drawing.Point(296, 365)
        Me.lblAldenorComments.Name = "lblAldenorComments"
        Me.lblAldenorComments.Size = New System.Drawing.Size(112, 13)
        Me.lblAldenorComments.TabIndex = 13
        Me.lblAldenorComments.Text = "Aldenor Comments:"
        '
        'txtUserComments
        '
        Me.txtUserComments.Location = New System.Drawing.Point(299, 271)
        Me.txtUserComments.Multiline = True
        Me.txtUserComments.Name = "txtUserComments"
        Me.txtUserComments.Size = New System.Drawing.Size(361, 79)
        Me.txtUserComments.TabIndex = 1
        '
        'lblUserComment
        '
        Me.lblUserComment.AutoSize = True
        Me.lblUserComment.Location = New System.Drawing.Point(296, 253)
        Me.lblUserComment.Name = "lblUserComment"
        Me.lblUserComment.Size = New System.Drawing.Size(84, 13)
        Me.lblUserComment.TabIndex = 15
        Me.lblUserComment.Text = "User Comments:"
        '
        'dtpLastUpdated
        '
        Me.dtpLastUpdated.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpLastUpdated.Location = New System.Drawing.Point(142, 81)
        Me.dtpLastUpdated.Name = "dtpLastUpdated"
        Me.dtpLastUpdated.Size = New System.Drawing.Size(107, 20)
        Me.dtpLastUpdated.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(62, 85)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(74, 13)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Last Updated:"
        '
        'txtSynchGuid
        '
        Me.txtSynchGuid.Location = New System.Drawing.Point(142, 186)
        Me.txtSynchGuid.Name = "txtSynchGuid"
        Me.txtSynchGuid.Size = New System.Drawing.Size(222, 20)
        Me.txtSynchGuid.TabIndex = 5
        '
        'lblSynchGuid
        '
        Me.lblSynchGuid.AutoSize = True
        Me.lblSynchGuid.Location = New System.Drawing.Point(74, 189)
        Me.lblSynchGuid.Name = "lblSynchGuid"
        Me.lblSynchGuid.Size = New System.Drawing.Size(62, 13)
        Me.lblSynchGuid.TabIndex = 18
        Me.lblSynchGuid.Text = "Synch Guid"
        '
        'txtRegisteredUserNumber
        '
        Me.txtRegisteredUserNumber.Location = New System.Drawing.Point(142, 133)
        Me.txtRegisteredUserNumber.Name = "txtRegisteredUserNumber"
        Me.txtRegisteredUserNumber.Size = New System.Drawing.Size(107, 20)
        Me.txtRegisteredUserNumber.TabIndex = 3
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(10, 136)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(126, 13)
        Me.Label10.TabIndex = 20
        Me.Label10.Text = "Registered User Number:"
        '
        'dtpNextExpirationDate
        '
        Me.dtpNextExpirationDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpNextExpirationDate.Location = New System.Drawing.Point(142, 107)
        Me.dtpNextExpirationDate.Name = "dtpNextExpirationDate"
        Me.dtpNextExpirationDate.Size = New System.Drawing.Size(107, 20)
        Me.dtpNextExpirationDate.TabIndex = 2
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(29, 111)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(107, 13)
        Me.Label11.TabIndex = 22
        Me.Label11.Text = "Next Expiration Date:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(50, 162)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "Registered User:"
        '
        'dtpCreatedDate
        '
        Me.dtpCreatedDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpCreatedDate.Location = New System.Drawing.Point(120, 137)
        Me.dtpCreatedDate.Name = "dtpCreatedDate"
        Me.dtpCreatedDate.Size = New System.Drawing.Size(107, 20)
        Me.dtpCreatedDate.TabIndex = 4
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(41, 141)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(73, 13)
        Me.Label12.TabIndex = 26
        Me.Label12.Text = "Created Date:"
        '
        'grpAccountSettings
        '
        Me.grpAccountSettings.Controls.Add(Me.Label12)
        Me.grpAccountSettings.Controls.Add(Me.txtPasscode)
        Me.grpAccountSettings.Controls.Add(Me.chkLicenseIsActive)
        Me.grpAccountSettings.Controls.Add(Me.dtpCreatedDate)
        Me.grpAccountSettings.Controls.Add(Me.Label3)
        Me.grpAccountSettings.Controls.Add(Me.Label4)
        Me.grpAccountSettings.Controls.Add(Me.dtpHardExpirationDate)
        Me.grpAccountSettings.Controls.Add(Me.Label5)
        Me.grpAccountSettings.Controls.Add(Me.nudPeriodDays)
        Me.grpAccountSettings.Location = New System.Drawing.Point(12, 19)
        Me.grpAccountSettings.Name = "grpAccountSettings"
        Me.grpAccountSettings.Size = New System.Drawing.Size(257, 220)
        Me.grpAccountSettings.TabIndex = 28
        Me.grpAccountSettings.TabStop = False
        Me.grpAccountSettings.Text = "License Account Settings"
        '
        'grpCurrentRegistration
        '
        Me.grpCurrentRegistration.Controls.Add(Me.cbxRegisteredUser)
        Me.grpCurrentRegistration.Controls.Add(Me.Label13)
        Me.grpCurrentRegistration.Controls.Add(Me.txtMachineName)
        Me.grpCurrentRegistration.Controls.Add(Me.Label2)
        Me.grpCurrentRegistration.Controls.Add(Me.txtMachineCode)
        Me.grpCurrentRegistration.Controls.Add(Me.Label8)
        Me.grpCurrentRegistration.Controls.Add(Me.dtpLastUpdated)
        Me.grpCurrentRegistration.Controls.Add(Me.Label1)
        Me.grpCurrentRegistration.Controls.Add(Me.lblSynchGuid)
        Me.grpCurrentRegistration.Controls.Add(Me.dtpNextExpirationDate)
        Me.grpCurrentRegistration.Controls.Add(Me.txtSynchGuid)
        Me.grpCurrentRegistration.Controls.Add(Me.Label11)
        Me.grpCurrentRegistration.Controls.Add(Me.Label10)
        Me.grpCurrentRegistration.Controls.Add(Me.txtRegisteredUserNumber)
        Me.grpCurrentRegistration.Location = New System.Drawing.Point(275, 19)
        Me.grpCurrentRegistration.Name = "grpCurrentRegistration"
        Me.grpCurrentRegistration.Size = New System.Drawing.Size(385, 220)
        Me.grpCurrentRegistration.TabIndex = 29
        Me.grpCurrentRegistration.TabStop = False
        Me.grpCurrentRegistration.Text = "Current License Registration"
        '
        'cbxRegisteredUser
        '
        Me.cbxRegisteredUser.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxRegisteredUser.FormattingEnabled = True
        Me.cbxRegisteredUser.Location = New System.Drawing.Point(142, 159)
        Me.cbxRegisteredUser.Name = "cbxRegisteredUser"
        Me.cbxRegisteredUser.Size = New System.Drawing.Size(171, 21)
        Me.cbxRegisteredUser.TabIndex = 27
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(54, 58)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(82, 13)
        Me.Label13.TabIndex = 26
        Me.Label13.Text = "Machine Name:"
        '
        'txtMachineName
        '
        Me.txtMachineName.Location = New System.Drawing.Point(142, 55)
        Me.txtMachineName.Name = "txtMachineName"
        Me.txtMachineName.Size = New System.Drawing.Size(107, 20)
        Me.txtMachineName.TabIndex = 25
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(585, 496)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdate.Location = New System.Drawing.Point(504, 496)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(75, 23)
        Me.btnUpdate.TabIndex = 3
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'grpModules
        '
        Me.grpModules.Controls.Add(Me.chkModuleEstimator)
        Me.grpModules.Controls.Add(Me.chkModulePrometheus)
        Me.grpModules.Controls.Add(Me.chkModuleNiagaraTools)
        Me.grpModules.Controls.Add(Me.chkModuleDeveloperMode)
        Me.grpModules.Controls.Add(Me.chkModuleCore3)
        Me.grpModules.Controls.Add(Me.chkModuleCore2)
        Me.grpModules.Controls.Add(Me.chkModuleNw8k)
        Me.grpModules.Controls.Add(Me.chkModuleCore1)
        Me.grpModules.Location = New System.Drawing.Point(12, 264)
        Me.grpModules.Name = "grpModules"
        Me.grpModules.Size = New System.Drawing.Size(281, 213)
        Me.grpModules.TabIndex = 32
        Me.grpModules.TabStop = False
        Me.grpModules.Text = "Modules and Features"
        '
        'chkModuleNiagaraTools
        '
        Me.chkModuleNiagaraTools.AutoSize = True
        Me.chkModuleNiagaraTools.Location = New System.Drawing.Point(13, 161)
        Me.chkModuleNiagaraTools.Name = "chkModuleNiagaraTools"
        Me.chkModuleNiagaraTools.Size = New System.Drawing.Size(181, 17)
        Me.chkModuleNiagaraTools.TabIndex = 5
        Me.chkModuleNiagaraTools.Text = "Aldenor Studio: Niagara Tools"
        Me.chkModuleNiagaraTools.UseVisualStyleBackColor = True
        '
        'chkModuleDeveloperMode
        '
        Me.chkModuleDeveloperMode.AutoSize = True
        Me.chkModuleDeveloperMode.Location = New System.Drawing.Point(13, 184)
        Me.chkModuleDeveloperMode.Name = "chkModuleDeveloperMode"
        Me.chkModuleDeveloperMode.Size = New System.Drawing.Size(194, 17)
        Me.chkModuleDeveloperMode.TabIndex = 4
        Me.chkModuleDeveloperMode.Text = "Aldenor Studio: Developer Mode"
        Me.chkModuleDeveloperMode.UseVisualStyleBackColor = True
        '
        'chkModuleCore3
        '
        Me.chkModuleCore3.AutoSize = True
        Me.chkModuleCore3.Checked = True
        Me.chkModuleCore3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkModuleCore3.Location = New System.Drawing.Point(13, 69)
        Me.chkModuleCore3.Name = "chkModuleCore3"
        Me.chkModuleCore3.Size = New System.Drawing.Size(219, 17)
        Me.chkModuleCore3.TabIndex = 3
        Me.chkModuleCore3.Text = "Aldenor Studio: Core Module - Level 3"
        Me.chkModuleCore3.UseVisualStyleBackColor = True
        '
        'chkModuleCore2
        '
        Me.chkModuleCore2.AutoSize = True
        Me.chkModuleCore2.Checked = True
        Me.chkModuleCore2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkModuleCore2.Location = New System.Drawing.Point(13, 46)
        Me.chkModuleCore2.Name = "chkModuleCore2"
        Me.chkModuleCore2.Size = New System.Drawing.Size(219, 17)
        Me.chkModuleCore2.TabIndex = 2
        Me.chkModuleCore2.Text = "Aldenor Studio: Core Module - Level 2"
        Me.chkModuleCore2.UseVisualStyleBackColor = True
        '
        'chkModuleNw8k
        '
        Me.chkModuleNw8k.AutoSize = True
        Me.chkModuleNw8k.Location = New System.Drawing.Point(13, 92)
        Me.chkModuleNw8k.Name = "chkModuleNw8k"
        Me.chkModuleNw8k.Size = New System.Drawing.Size(238, 17)
        Me.chkModuleNw8k.TabIndex = 1
        Me.chkModuleNw8k.Text = "Aldenor Studio: Network 8000 Conversion"
        Me.chkModuleNw8k.UseVisualStyleBackColor = True
        '
        'chkModuleCore1
        '
        Me.chkModuleCore1.AutoSize = True
        Me.chkModuleCore1.Checked = True
        Me.chkModuleCore1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkModuleCore1.Location = New System.Drawing.Point(13, 23)
        Me.chkModuleCore1.Name = "chkModuleCore1"
        Me.chkModuleCore1.Size = New System.Drawing.Size(219, 17)
        Me.chkModuleCore1.TabIndex = 0
        Me.chkModuleCore1.Text = "Aldenor Studio: Core Module - Level 1"
        Me.chkModuleCore1.UseVisualStyleBackColor = True
        '
        'btnNewPasscode
        '
        Me.btnNewPasscode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNewPasscode.Location = New System.Drawing.Point(12, 496)
        Me.btnNewPasscode.Name = "btnNewPasscode"
        Me.btnNewPasscode.Size = New System.Drawing.Size(145, 23)
        Me.btnNewPasscode.TabIndex = 2
        Me.btnNewPasscode.Text = "Generate New Passcode"
        Me.btnNewPasscode.UseVisualStyleBackColor = True
        '
        'chkModulePrometheus
        '
        Me.chkModulePrometheus.AutoSize = True
        Me.chkModulePrometheus.Location = New System.Drawing.Point(13, 115)
        Me.chkModulePrometheus.Name = "chkModulePrometheus"
        Me.chkModulePrometheus.Size = New System.Drawing.Size(171, 17)
        Me.chkModulePrometheus.TabIndex = 6
        Me.chkModulePrometheus.Text = "Aldenor Studio: Prometheus"
        Me.chkModulePrometheus.UseVisualStyleBackColor = True
        '
        'chkModuleEstimator
        '
        Me.chkModuleEstimator.AutoSize = True
        Me.chkModuleEstimator.Location = New System.Drawing.Point(13, 138)
        Me.chkModuleEstimator.Name = "chkModuleEstimator"
        Me.chkModuleEstimator.Size = New System.Drawing.Size(158, 17)
        Me.chkModuleEstimator.TabIndex = 7
        Me.chkModuleEstimator.Text = "Aldenor Studio: Estimator"
        Me.chkModuleEstimator.UseVisualStyleBackColor = True
        '
        'VeltaLiaFormLicenseAccount
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(672, 531)
        Me.Controls.Add(Me.btnNewPasscode)
        Me.Controls.Add(Me.grpModules)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grpCurrentRegistration)
        Me.Controls.Add(Me.grpAccountSettings)
        Me.Controls.Add(Me.lblUserComment)
        Me.Controls.Add(Me.txtUserComments)
        Me.Controls.Add(Me.lblAldenorComments)
        Me.Controls.Add(Me.txtSwComments)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VeltaLiaFormLicenseAccount"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "License Account"
        CType(Me.nudPeriodDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAccountSettings.ResumeLayout(False)
        Me.grpAccountSettings.PerformLayout()
        Me.grpCurrentRegistration.ResumeLayout(False)
        Me.grpCurrentRegistration.PerformLayout()
        Me.grpModules.ResumeLayout(False)
        Me.grpModules.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtMachineCode As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkLicenseIsActive As System.Windows.Forms.CheckBox
    Friend WithEvents txtPasscode As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents dtpHardExpirationDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents nudPeriodDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtSwComments As System.Windows.Forms.TextBox
    Friend WithEvents lblAldenorComments As System.Windows.Forms.Label
    Friend WithEvents txtUserComments As System.Windows.Forms.TextBox
    Friend WithEvents lblUserComment As System.Windows.Forms.Label
    Friend WithEvents dtpLastUpdated As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtSynchGuid As System.Windows.Forms.TextBox
    Friend WithEvents lblSynchGuid As System.Windows.Forms.Label
    Friend WithEvents txtRegisteredUserNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents dtpNextExpirationDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtpCreatedDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents grpAccountSettings As System.Windows.Forms.GroupBox
    Friend WithEvents grpCurrentRegistration As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents grpModules As System.Windows.Forms.GroupBox
    Friend WithEvents chkModuleCore1 As System.Windows.Forms.CheckBox
    Friend WithEvents btnNewPasscode As System.Windows.Forms.Button
    Friend WithEvents chkModuleCore3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkModuleCore2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtMachineName As System.Windows.Forms.TextBox
    Friend WithEvents chkModuleDeveloperMode As System.Windows.Forms.CheckBox
    Friend WithEvents cbxRegisteredUser As System.Windows.Forms.ComboBox
    Friend WithEvents chkModuleNiagaraTools As System.Windows.Forms.CheckBox
    Friend WithEvents chkModuleNw8k As System.Windows.Forms.CheckBox
    Friend WithEvents chkModuleEstimator As System.Windows.Forms.CheckBox
    Friend WithEvents chkModulePrometheus As System.Windows.Forms.CheckBox
End Class
End Namespace
