Namespace UI.Clapton
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormCustomerAccounts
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.btnDeleteAccount = New System.Windows.Forms.Button
        Me.dgvCustomerAccounts = New System.Windows.Forms.DataGridView
        Me.colCustomerAccountNumber = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colCompanyName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colCity = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colState = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPhone = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAccountStatusDisplayText = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colStudioActive = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colNumLicenses = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colSmioActive = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colCreditLimit = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnOpenAccount = New System.Windows.Forms.Button
        Me.btnNewAccount = New System.Windows.Forms.Button
        Me.mnuMain = New System.Windows.Forms.MenuStrip
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsFindUser = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuToolsAllowDeletes = New System.Windows.Forms.ToolStripMenuItem
        Me.btnSendEmails = New System.Windows.Forms.Button
        CType(Me.dgvCustomerAccounts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnDeleteAccount
        '
        Me.btnDeleteAccount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteAccount.Location = New System.Drawing.Point(781, 410)
        Me.btnDeleteAccount.Name = "btnDeleteAccount"
        Me.btnDeleteAccount.Size = New System.Drawing.Size(96, 23)
        Me.btnDeleteAccount.TabIndex = 10
        Me.btnDeleteAccount.Text = "Delete Account"
        Me.btnDeleteAccount.Visible = False
        '
        'dgvCustomerAccounts
        '
        Me.dgvCustomerAccounts.AllowUserToAddRows = False
        Me.dgvCustomerAccounts.AllowUserToDeleteRows = False
        Me.dgvCustomerAccounts.AllowUserToOrderColumns = True
        Me.dgvCustomerAccounts.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Gainsboro
        Me.dgvCustomerAccounts.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvCustomerAccounts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvCustomerAccounts.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvCustomerAccounts.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgvCustomerAccounts.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCustomerAccountNumber, Me.colCompanyName, Me.colCity, Me.colState, Me.colPhone, Me.colAccountStatusDisplayText, Me.colStudioActive, Me.colNumLicenses, Me.colSmioActive, Me.colCreditLimit})
        Me.dgvCustomerAccounts.Location = New System.Drawing.Point(12, 42)
        Me.dgvCustomerAccounts.MultiSelect = False
        Me.dgvCustomerAccounts.Name = "dgvCustomerAccounts"
        Me.dgvCustomerAccounts.ReadOnly = True
        Me.dgvCustomerAccounts.RowHeadersVisible = False
        Me.dgvCustomerAccounts.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvCustomerAccounts.Size = New System.Drawing.Size(967, 362)
        Me.dgvCustomerAccounts.TabIndex = 9
        '
        'colCustomerAccountNumber
        '
        Me.colCustomerAccountNumber.DataPropertyName = "CustomerAccountNumber"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colCustomerAccountNumber.DefaultCellStyle = DataGridViewCellStyle2
        Me.colCustomerAccountNumber.HeaderText = "Acct #"
        Me.colCustomerAccountNumber.Name = "colCustomerAccountNumber"
        Me.colCustomerAccountNumber.ReadOnly = True
        Me.colCustomerAccountNumber.Width = 64
        '
        'colCompanyName
        '
        Me.colCompanyName.DataPropertyName = "CompanyName"
        Me.colCompanyName.HeaderText = "Company Name"
        Me.colCompanyName.Name = "colCompanyName"
        Me.colCompanyName.ReadOnly = True
        Me.colCompanyName.Width = 107
        '
        'colCity
        '
        Me.colCity.DataPropertyName = "City"
        Me.colCity.HeaderText = "City"
        Me.colCity.Name = "colCity"
        Me.colCity.ReadOnly = True
        Me.colCity.Width = 49
        '
        'colState
        '
        Me.colState.DataPropertyName = "State"
        Me.colState.HeaderText = "State"
        Me.colState.Name = "colState"
        Me.colState.ReadOnly = True
        Me.colState.Width = 57
        '
        'colPhone
        '
        Me.colPhone.DataPropertyName = "Phone"
        Me.colPhone.HeaderText = "Phone"
        Me.colPhone.Name = "colPhone"
        Me.colPhone.ReadOnly = True
        Me.colPhone.Width = 63
        '
        'colAccountStatusDisplayText
        '
        Me.colAccountStatusDisplayText.DataPropertyName = "AccountStatusDisplayText"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colAccountStatusDisplayText.DefaultCellStyle = DataGridViewCellStyle3
        Me.colAccountStatusDisplayText.HeaderText = "Status"
        Me.colAccountStatusDisplayText.Name = "colAccountStatusDisplayText"
        Me.colAccountStatusDisplayText.ReadOnly = True
        Me.colAccountStatusDisplayText.Width = 62
        '
        'colStudioActive
        '
        Me.colStudioActive.DataPropertyName = "StudioActive"
        Me.colStudioActive.HeaderText = "Studio Active"
        Me.colStudioActive.Name = "colStudioActive"
        Me.colStudioActive.ReadOnly = True
        Me.colStudioActive.Width = 76
        '
        'colNumLicenses
        '
        Me.colNumLicenses.DataPropertyName = "NumberStudioLicenses"
        Me.colNumLicenses.HeaderText = "Num Studio Licenses"
        Me.colNumLicenses.Name = "colNumLicenses"
        Me.colNumLicenses.ReadOnly = True
        Me.colNumLicenses.Width = 132
        '
        'colSmioActive
        '
        Me.colSmioActive.DataPropertyName = "SmioActive"
        Me.colSmioActive.HeaderText = "Smio Active"
        Me.colSmioActive.Name = "colSmioActive"
        Me.colSmioActive.ReadOnly = True
        Me.colSmioActive.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colSmioActive.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colSmioActive.Width = 88
        '
        'colCreditLimit
        '
        Me.colCreditLimit.DataPropertyName = "CreditLimit"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "C0"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.colCreditLimit.DefaultCellStyle = DataGridViewCellStyle4
        Me.colCreditLimit.HeaderText = "Credit Limit"
        Me.colCreditLimit.Name = "colCreditLimit"
        Me.colCreditLimit.ReadOnly = True
        Me.colCreditLimit.Width = 83
        '
        'btnOpenAccount
        '
        Me.btnOpenAccount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpenAccount.Location = New System.Drawing.Point(883, 410)
        Me.btnOpenAccount.Name = "btnOpenAccount"
        Me.btnOpenAccount.Size = New System.Drawing.Size(96, 23)
        Me.btnOpenAccount.TabIndex = 8
        Me.btnOpenAccount.Text = "Open Account..."
        '
        'btnNewAccount
        '
        Me.btnNewAccount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNewAccount.Location = New System.Drawing.Point(12, 410)
        Me.btnNewAccount.Name = "btnNewAccount"
        Me.btnNewAccount.Size = New System.Drawing.Size(128, 23)
        Me.btnNewAccount.TabIndex = 7
        Me.btnNewAccount.Text = "Create New Account..."
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTools})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(991, 24)
        Me.mnuMain.TabIndex = 11
        Me.mnuMain.Text = "MenuStrip1"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsFindUser, Me.ToolStripMenuItem1, Me.mnuToolsAllowDeletes})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(44, 20)
        Me.mnuTools.Text = "&Tools"
        '
        'mnuToolsFindUser
        '
        Me.mnuToolsFindUser.Name = "mnuToolsFindUser"
        Me.mnuToolsFindUser.Size = New System.Drawing.Size(149, 22)
        Me.mnuToolsFindUser.Text = "Find User"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(146, 6)
        '
        'mnuToolsAllowDeletes
        '
        Me.mnuToolsAllowDeletes.Name = "mnuToolsAllowDeletes"
        Me.mnuToolsAllowDeletes.Size = New System.Drawing.Size(149, 22)
        Me.mnuToolsAllowDeletes.Text = "Allow Deletes"
        '
        'btnSendEmails
        '
        Me.btnSendEmails.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSendEmails.Location = New System.Drawing.Point(146, 410)
        Me.btnSendEmails.Name = "btnSendEmails"
        Me.btnSendEmails.Size = New System.Drawing.Size(128, 23)
        Me.btnSendEmails.TabIndex = 12
        Me.btnSendEmails.Text = "Send Emails"
        '
        'VeltaLiaFormCustomerAccounts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(991, 445)
        Me.Controls.Add(Me.btnSendEmails)
        Me.Controls.Add(Me.btnDeleteAccount)
        Me.Controls.Add(Me.dgvCustomerAccounts)
        Me.Controls.Add(Me.btnOpenAccount)
        Me.Controls.Add(Me.btnNewAccount)
        Me.Controls.Add(Me.mnuMain)
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "VeltaLiaFormCustomerAccounts"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Customer Accounts"
        CType(Me.dgvCustomerAccounts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnDeleteAccount As System.Windows.Forms.Button
    Friend WithEvents dgvCustomerAccounts As System.Windows.Forms.DataGridView
    Friend WithEvents btnOpenAccount As System.Windows.Forms.Button
    Friend WithEvents btnNewAccount As System.Windows.Forms.Button
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsFindUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuToolsAllowDeletes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colCustomerAccountNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCompanyName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCity As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colState As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPhone As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAccountStatusDisplayText As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStudioActive As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colNumLicenses As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSmioActive As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colCreditLimit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnSendEmails As System.Windows.Forms.Button
End Class
End Namespace
