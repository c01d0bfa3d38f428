''' <summary>
''' Aws を操作する
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SwAwsUctClientInfoPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl は、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SwAwsUctClientInfoPanel))
        Me.grpInstanceInfo = New System.Windows.Forms.GroupBox()
        Me.lblAllowStop = New System.Windows.Forms.Label()
        Me.chkOverrideDomainCredentials = New System.Windows.Forms.CheckBox()
        Me.lblOverrideDomainCredentials = New System.Windows.Forms.Label()
        Me.chkIsOnDomain = New System.Windows.Forms.CheckBox()
        Me.lblIsOnDomain = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblInstanceType = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblInstancePrivateIP = New System.Windows.Forms.Label()
        Me.lblInstancePublicIP = New System.Windows.Forms.Label()
        Me.lblInstanceHostname = New System.Windows.Forms.Label()
        Me.label7 = New System.Windows.Forms.Label()
        Me.label6 = New System.Windows.Forms.Label()
        Me.label5 = New System.Windows.Forms.Label()
        Me.lblInstanceStorageSize = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.lblSecurityGroups = New System.Windows.Forms.Label()
        Me.txtHostname = New System.Windows.Forms.TextBox()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.chkAllowStop = New System.Windows.Forms.CheckBox()
        Me.lblInstanceState = New System.Windows.Forms.Label()
        Me.ctxEditMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditInfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnPasswords = New System.Windows.Forms.Button()
        Me.txtInstanceID = New System.Windows.Forms.TextBox()
        Me.grpInstanceInfo.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ctxEditMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpInstanceInfo
        '
        Me.grpInstanceInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpInstanceInfo.Controls.Add(Me.lblAllowStop)
        Me.grpInstanceInfo.Controls.Add(Me.chkOverrideDomainCredentials)
        Me.grpInstanceInfo.Controls.Add(Me.lblOverrideDomainCredentials)
        Me.grpInstanceInfo.Controls.Add(Me.chkIsOnDomain)
        Me.grpInstanceInfo.Controls.Add(Me.lblIsOnDomain)
        Me.grpInstanceInfo.Controls.Add(Me.Label11)
        Me.grpInstanceInfo.Controls.Add(Me.Label8)
        Me.grpInstanceInfo.Controls.Add(Me.lblInstanceType)
        Me.grpInstanceInfo.Controls.Add(Me.Label10)
        Me.grpInstanceInfo.Controls.Add(Me.PictureBox1)
        Me.grpInstanceInfo.Controls.Add(Me.txtPassword)
        Me.grpInstanceInfo.Controls.Add(Me.lblInstancePrivateIP)
        Me.grpInstanceInfo.Controls.Add(Me.lblInstancePublicIP)
        Me.grpInstanceInfo.Controls.Add(Me.lblInstanceHostname)
        Me.grpInstanceInfo.Controls.Add(Me.label7)
        Me.grpInstanceInfo.Controls.Add(Me.label6)
        Me.grpInstanceInfo.Controls.Add(Me.label5)
        Me.grpInstanceInfo.Controls.Add(Me.lblInstanceStorageSize)
        Me.grpInstanceInfo.Controls.Add(Me.label4)
        Me.grpInstanceInfo.Controls.Add(Me.label3)
        Me.grpInstanceInfo.Controls.Add(Me.label2)
        Me.grpInstanceInfo.Controls.Add(Me.label1)
        Me.grpInstanceInfo.Controls.Add(Me.lblSecurityGroups)
        Me.grpInstanceInfo.Controls.Add(Me.txtHostname)
        Me.grpInstanceInfo.Controls.Add(Me.txtUsername)
        Me.grpInstanceInfo.Controls.Add(Me.chkAllowStop)
        Me.grpInstanceInfo.Controls.Add(Me.lblInstanceState)
        Me.grpInstanceInfo.Controls.Add(Me.btnPasswords)
        Me.grpInstanceInfo.Controls.Add(Me.lblPassword)
        Me.grpInstanceInfo.Controls.Add(Me.txtInstanceID)
        Me.grpInstanceInfo.Location = New System.Drawing.Point(3, 3)
        Me.grpInstanceInfo.Name = "grpInstanceInfo"
        Me.grpInstanceInfo.Size = New System.Drawing.Size(425, 423)
        Me.grpInstanceInfo.TabIndex = 8
        Me.grpInstanceInfo.TabStop = False
        Me.grpInstanceInfo.Text = "Instance Information"
        '
        'lblAllowStop
        '
        Me.lblAllowStop.AutoSize = True
        Me.lblAllowStop.Location = New System.Drawing.Point(49, 52)
        Me.lblAllowStop.Name = "lblAllowStop"
        Me.lblAllowStop.Size = New System.Drawing.Size(60, 13)
        Me.lblAllowStop.TabIndex = 32
        Me.lblAllowStop.Text = "Allow Stop:"
        Me.lblAllowStop.Visible = False
        '
        'chkOverrideDomainCredentials
        '
        Me.chkOverrideDomainCredentials.AutoSize = True
        Me.chkOverrideDomainCredentials.Location = New System.Drawing.Point(319, 149)
        Me.chkOverrideDomainCredentials.Name = "chkOverrideDomainCredentials"
        Me.chkOverrideDomainCredentials.Size = New System.Drawing.Size(15, 14)
        Me.chkOverrideDomainCredentials.TabIndex = 31
        Me.chkOverrideDomainCredentials.UseVisualStyleBackColor = True
        Me.chkOverrideDomainCredentials.Visible = False
        '
        'lblOverrideDomainCredentials
        '
        Me.lblOverrideDomainCredentials.AutoSize = True
        Me.lblOverrideDomainCredentials.Location = New System.Drawing.Point(168, 148)
        Me.lblOverrideDomainCredentials.Name = "lblOverrideDomainCredentials"
        Me.lblOverrideDomainCredentials.Size = New System.Drawing.Size(144, 13)
        Me.lblOverrideDomainCredentials.TabIndex = 30
        Me.lblOverrideDomainCredentials.Text = "Override Domain Credentials:"
        Me.lblOverrideDomainCredentials.Visible = False
        '
        'chkIsOnDomain
        '
        Me.chkIsOnDomain.AutoSize = True
        Me.chkIsOnDomain.Location = New System.Drawing.Point(118, 149)
        Me.chkIsOnDomain.Name = "chkIsOnDomain"
        Me.chkIsOnDomain.Size = New System.Drawing.Size(15, 14)
        Me.chkIsOnDomain.TabIndex = 28
        Me.chkIsOnDomain.UseVisualStyleBackColor = True
        Me.chkIsOnDomain.Visible = False
        '
        'lblIsOnDomain
        '
        Me.lblIsOnDomain.AutoSize = True
        Me.lblIsOnDomain.Location = New System.Drawing.Point(115, 148)
        Me.lblIsOnDomain.Name = "lblIsOnDomain"
        Me.lblIsOnDomain.Size = New System.Drawing.Size(21, 13)
        Me.lblIsOnDomain.TabIndex = 26
        Me.lblIsOnDomain.Text = "ID:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(51, 172)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(58, 13)
        Me.Label11.TabIndex = 25
        Me.Label11.Text = "Username:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(35, 148)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(74, 13)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "Is On Domain:"
        '
        'lblInstanceType
        '
        Me.lblInstanceType.AutoSize = True
        Me.lblInstanceType.Location = New System.Drawing.Point(115, 220)
        Me.lblInstanceType.Name = "lblInstanceType"
        Me.lblInstanceType.Size = New System.Drawing.Size(21, 13)
        Me.lblInstanceType.TabIndex = 23
        Me.lblInstanceType.Text = "ID:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(31, 220)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(78, 13)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "Instance Type:"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(408, 9)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 17)
        Me.PictureBox1.TabIndex = 20
        Me.PictureBox1.TabStop = False
        '
        'txtPassword
        '
        Me.txtPassword.BackColor = System.Drawing.SystemColors.Control
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPassword.Location = New System.Drawing.Point(118, 196)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.ReadOnly = True
        Me.txtPassword.Size = New System.Drawing.Size(298, 13)
        Me.txtPassword.TabIndex = 19
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(53, 196)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(56, 13)
        Me.lblPassword.TabIndex = 17
        Me.lblPassword.Text = "Password:"
        '
        'lblInstancePrivateIP
        '
        Me.lblInstancePrivateIP.AutoSize = True
        Me.lblInstancePrivateIP.Location = New System.Drawing.Point(115, 124)
        Me.lblInstancePrivateIP.Name = "lblInstancePrivateIP"
        Me.lblInstancePrivateIP.Size = New System.Drawing.Size(21, 13)
        Me.lblInstancePrivateIP.TabIndex = 15
        Me.lblInstancePrivateIP.Text = "ID:"
        '
        'lblInstancePublicIP
        '
        Me.lblInstancePublicIP.AutoSize = True
        Me.lblInstancePublicIP.Location = New System.Drawing.Point(115, 100)
        Me.lblInstancePublicIP.Name = "lblInstancePublicIP"
        Me.lblInstancePublicIP.Size = New System.Drawing.Size(21, 13)
        Me.lblInstancePublicIP.TabIndex = 14
        Me.lblInstancePublicIP.Text = "ID:"
        '
        'lblInstanceHostname
        '
        Me.lblInstanceHostname.AutoSize = True
        Me.lblInstanceHostname.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblInstanceHostname.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstanceHostname.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblInstanceHostname.Location = New System.Drawing.Point(115, 76)
        Me.lblInstanceHostname.Name = "lblInstanceHostname"
        Me.lblInstanceHostname.Size = New System.Drawing.Size(21, 13)
        Me.lblInstanceHostname.TabIndex = 13
        Me.lblInstanceHostname.Text = "ID:"
        '
        'label7
        '
        Me.label7.AutoSize = True
        Me.label7.Location = New System.Drawing.Point(51, 76)
        Me.label7.Name = "label7"
        Me.label7.Size = New System.Drawing.Size(58, 13)
        Me.label7.TabIndex = 12
        Me.label7.Text = "Hostname:"
        '
        'label6
        '
        Me.label6.AutoSize = True
        Me.label6.Location = New System.Drawing.Point(57, 100)
        Me.label6.Name = "label6"
        Me.label6.Size = New System.Drawing.Size(52, 13)
        Me.label6.TabIndex = 11
        Me.label6.Text = "Public IP:"
        '
        'label5
        '
        Me.label5.AutoSize = True
        Me.label5.Location = New System.Drawing.Point(53, 124)
        Me.label5.Name = "label5"
        Me.label5.Size = New System.Drawing.Size(56, 13)
        Me.label5.TabIndex = 10
        Me.label5.Text = "Private IP:"
        '
        'lblInstanceStorageSize
        '
        Me.lblInstanceStorageSize.Location = New System.Drawing.Point(115, 332)
        Me.lblInstanceStorageSize.Name = "lblInstanceStorageSize"
        Me.lblInstanceStorageSize.Size = New System.Drawing.Size(298, 80)
        Me.lblInstanceStorageSize.TabIndex = 9
        Me.lblInstanceStorageSize.Text = "ID:"
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(41, 332)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(68, 13)
        Me.label4.TabIndex = 5
        Me.label4.Text = "Storage Info:"
        '
        'label3
        '
        Me.label3.AutoSize = True
        Me.label3.Location = New System.Drawing.Point(24, 248)
        Me.label3.Name = "label3"
        Me.label3.Size = New System.Drawing.Size(85, 13)
        Me.label3.TabIndex = 4
        Me.label3.Text = "Security Groups:"
        '
        'label2
        '
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(74, 52)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(35, 13)
        Me.label2.TabIndex = 3
        Me.label2.Text = "State:"
        '
        'label1
        '
        Me.label1.AutoSize = True
        Me.label1.Location = New System.Drawing.Point(88, 28)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(21, 13)
        Me.label1.TabIndex = 2
        Me.label1.Text = "ID:"
        '
        'lblSecurityGroups
        '
        Me.lblSecurityGroups.Location = New System.Drawing.Point(115, 248)
        Me.lblSecurityGroups.Name = "lblSecurityGroups"
        Me.lblSecurityGroups.Size = New System.Drawing.Size(298, 74)
        Me.lblSecurityGroups.TabIndex = 16
        Me.lblSecurityGroups.Text = "ID:"
        '
        'txtHostname
        '
        Me.txtHostname.BackColor = System.Drawing.SystemColors.Window
        Me.txtHostname.Location = New System.Drawing.Point(118, 73)
        Me.txtHostname.Name = "txtHostname"
        Me.txtHostname.Size = New System.Drawing.Size(298, 20)
        Me.txtHostname.TabIndex = 21
        Me.txtHostname.Visible = False
        '
        'txtUsername
        '
        Me.txtUsername.BackColor = System.Drawing.SystemColors.Control
        Me.txtUsername.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtUsername.Location = New System.Drawing.Point(118, 172)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.ReadOnly = True
        Me.txtUsername.Size = New System.Drawing.Size(298, 13)
        Me.txtUsername.TabIndex = 29
        '
        'chkAllowStop
        '
        Me.chkAllowStop.AutoSize = True
        Me.chkAllowStop.Location = New System.Drawing.Point(118, 52)
        Me.chkAllowStop.Name = "chkAllowStop"
        Me.chkAllowStop.Size = New System.Drawing.Size(15, 14)
        Me.chkAllowStop.TabIndex = 33
        Me.chkAllowStop.UseVisualStyleBackColor = True
        Me.chkAllowStop.Visible = False
        '
        'lblInstanceState
        '
        Me.lblInstanceState.AutoSize = True
        Me.lblInstanceState.Location = New System.Drawing.Point(115, 52)
        Me.lblInstanceState.Name = "lblInstanceState"
        Me.lblInstanceState.Size = New System.Drawing.Size(21, 13)
        Me.lblInstanceState.TabIndex = 7
        Me.lblInstanceState.Text = "ID:"
        '
        'ctxEditMenu
        '
        Me.ctxEditMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditInfoToolStripMenuItem})
        Me.ctxEditMenu.Name = "ctxEditMenu"
        Me.ctxEditMenu.Size = New System.Drawing.Size(160, 26)
        '
        'EditInfoToolStripMenuItem
        '
        Me.EditInfoToolStripMenuItem.Name = "EditInfoToolStripMenuItem"
        Me.EditInfoToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.EditInfoToolStripMenuItem.Text = "Edit Properties..."
        '
        'btnPasswords
        '
        Me.btnPasswords.Location = New System.Drawing.Point(10, 193)
        Me.btnPasswords.Name = "btnPasswords"
        Me.btnPasswords.Size = New System.Drawing.Size(103, 21)
        Me.btnPasswords.TabIndex = 34
        Me.btnPasswords.Text = "Passwords:"
        Me.btnPasswords.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.btnPasswords.UseVisualStyleBackColor = True
        Me.btnPasswords.Visible = False
        '
        'txtInstanceID
        '
        Me.txtInstanceID.BackColor = System.Drawing.SystemColors.Window
        Me.txtInstanceID.Location = New System.Drawing.Point(118, 25)
        Me.txtInstanceID.Name = "txtInstanceID"
        Me.txtInstanceID.Size = New System.Drawing.Size(169, 20)
        Me.txtInstanceID.TabIndex = 35
        Me.txtInstanceID.Visible = False
        '
        'SwAwsUctClientInfoPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpInstanceInfo)
        Me.Name = "SwAwsUctClientInfoPanel"
        Me.Size = New System.Drawing.Size(432, 429)
        Me.grpInstanceInfo.ResumeLayout(False)
        Me.grpInstanceInfo.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ctxEditMenu.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents grpInstanceInfo As System.Windows.Forms.GroupBox
    Private WithEvents txtPassword As System.Windows.Forms.TextBox
    Private WithEvents lblPassword As System.Windows.Forms.Label
    Private WithEvents lblInstancePrivateIP As System.Windows.Forms.Label
    Private WithEvents lblInstancePublicIP As System.Windows.Forms.Label
    Private WithEvents lblInstanceHostname As System.Windows.Forms.Label
    Private WithEvents label7 As System.Windows.Forms.Label
    Private WithEvents label6 As System.Windows.Forms.Label
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents lblInstanceStorageSize As System.Windows.Forms.Label
    Private WithEvents lblInstanceState As System.Windows.Forms.Label
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents lblSecurityGroups As System.Windows.Forms.Label
    Friend WithEvents ctxEditMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EditInfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Private WithEvents txtHostname As System.Windows.Forms.TextBox
    Private WithEvents lblInstanceType As System.Windows.Forms.Label
    Private WithEvents Label10 As System.Windows.Forms.Label
    Private WithEvents lblIsOnDomain As System.Windows.Forms.Label
    Private WithEvents Label11 As System.Windows.Forms.Label
    Private WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkIsOnDomain As System.Windows.Forms.CheckBox
    Private WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents chkAllowStop As CheckBox
    Private WithEvents lblAllowStop As Label
    Friend WithEvents chkOverrideDomainCredentials As CheckBox
    Private WithEvents lblOverrideDomainCredentials As Label
    Friend WithEvents btnPasswords As Button
    Private WithEvents txtInstanceID As TextBox
End Class
