<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormUserManagement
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
        Me.components = New System.ComponentModel.Container
        Me.btnClose = New System.Windows.Forms.Button
        Me.tpUsers = New System.Windows.Forms.TabPage
        Me.btnViewLicenses = New System.Windows.Forms.Button
        Me.btnSynchLists = New System.Windows.Forms.Button
        Me.btnAddUser = New System.Windows.Forms.Button
        Me.btnEditUser = New System.Windows.Forms.Button
        Me.tcUsers = New System.Windows.Forms.TabControl
        Me.chkHideInactiveUsers = New System.Windows.Forms.CheckBox
        Me.lvUsers = New Aldenor.Qt.UI.Application.VeltaLiaListView
        Me.tpUsers.SuspendLayout()
        Me.tcUsers.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(734, 451)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'tpUsers
        '
        Me.tpUsers.Controls.Add(Me.btnViewLicenses)
        Me.tpUsers.Controls.Add(Me.btnSynchLists)
        Me.tpUsers.Controls.Add(Me.lvUsers)
        Me.tpUsers.Controls.Add(Me.btnAddUser)
        Me.tpUsers.Controls.Add(Me.btnEditUser)
        Me.tpUsers.Location = New System.Drawing.Point(4, 22)
        Me.tpUsers.Name = "tpUsers"
        Me.tpUsers.Padding = New System.Windows.Forms.Padding(3)
        Me.tpUsers.Size = New System.Drawing.Size(789, 407)
        Me.tpUsers.TabIndex = 0
        Me.tpUsers.Text = "Users"
        Me.tpUsers.UseVisualStyleBackColor = True
        '
        'btnViewLicenses
        '
        Me.btnViewLicenses.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnViewLicenses.Location = New System.Drawing.Point(688, 378)
        Me.btnViewLicenses.Name = "btnViewLicenses"
        Me.btnViewLicenses.Size = New System.Drawing.Size(95, 23)
        Me.btnViewLicenses.TabIndex = 10
        Me.btnViewLicenses.Text = "View Licenses..."
        Me.btnViewLicenses.UseVisualStyleBackColor = True
        '
        'btnSynchLists
        '
        Me.btnSynchLists.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSynchLists.Location = New System.Drawing.Point(168, 378)
        Me.btnSynchLists.Name = "btnSynchLists"
        Me.btnSynchLists.Size = New System.Drawing.Size(75, 23)
        Me.btnSynchLists.TabIndex = 9
        Me.btnSynchLists.Text = "Synch Lists"
        Me.btnSynchLists.UseVisualStyleBackColor = True
        '
        'btnAddUser
        '
        Me.btnAddUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddUser.Location = New System.Drawing.Point(6, 378)
        Me.btnAddUser.Name = "btnAddUser"
        Me.btnAddUser.Size = New System.Drawing.Size(75, 23)
        Me.btnAddUser.TabIndex = 6
        Me.btnAddUser.Text = "Add User..."
        Me.btnAddUser.UseVisualStyleBackColor = True
        '
        'btnEditUser
        '
        Me.btnEditUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEditUser.Location = New System.Drawing.Point(87, 378)
        Me.btnEditUser.Name = "btnEditUser"
        Me.btnEditUser.Size = New System.Drawing.Size(75, 23)
        Me.btnEditUser.TabIndex = 7
        Me.btnEditUser.Text = "Edit User..."
        Me.btnEditUser.UseVisualStyleBackColor = True
        '
        'tcUsers
        '
        Me.tcUsers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcUsers.Controls.Add(Me.tpUsers)
        Me.tcUsers.Location = New System.Drawing.Point(12, 12)
        Me.tcUsers.Name = "tcUsers"
        Me.tcUsers.SelectedIndex = 0
        Me.tcUsers.Size = New System.Drawing.Size(797, 433)
        Me.tcUsers.TabIndex = 1
        '
        'chkHideInactiveUsers
        '
        Me.chkHideInactiveUsers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkHideInactiveUsers.AutoSize = True
        Me.chkHideInactiveUsers.Checked = True
        Me.chkHideInactiveUsers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHideInactiveUsers.Location = New System.Drawing.Point(22, 451)
        Me.chkHideInactiveUsers.Name = "chkHideInactiveUsers"
        Me.chkHideInactiveUsers.Size = New System.Drawing.Size(119, 17)
        Me.chkHideInactiveUsers.TabIndex = 3
        Me.chkHideInactiveUsers.Text = "Hide Inactive Users"
        Me.chkHideInactiveUsers.UseVisualStyleBackColor = True
        '
        'lvUsers
        '
        Me.lvUsers.AlwaysShowSelection = True
        Me.lvUsers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvUsers.ArrowDownName = ""
        Me.lvUsers.ArrowUpName = ""
        Me.lvUsers.ColumnSortingDisabled = False
        Me.lvUsers.FullRowSelect = True
        Me.lvUsers.LastColumnClicked = -1
        Me.lvUsers.Location = New System.Drawing.Point(6, 6)
        Me.lvUsers.Name = "lvUsers"
        Me.lvUsers.Size = New System.Drawing.Size(777, 366)
        Me.lvUsers.TabIndex = 8
        Me.lvUsers.UseCompatibleStateImageBehavior = False
        Me.lvUsers.View = System.Windows.Forms.View.Details
        '
        'VeltaLiaFormUserManagement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(821, 486)
        Me.Controls.Add(Me.chkHideInactiveUsers)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.tcUsers)
        Me.MinimumSize = New System.Drawing.Size(600, 300)
        Me.Name = "VeltaLiaFormUserManagement"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "User Management"
        Me.tpUsers.ResumeLayout(False)
        Me.tcUsers.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents tpUsers As System.Windows.Forms.TabPage
    Friend WithEvents tcUsers As System.Windows.Forms.TabControl
    Friend WithEvents btnSynchLists As System.Windows.Forms.Button
    Friend WithEvents lvUsers As UI.Application.VeltaLiaListView
    Friend WithEvents btnAddUser As System.Windows.Forms.Button
    Friend WithEvents btnEditUser As System.Windows.Forms.Button
    Friend WithEvents btnViewLicenses As System.Windows.Forms.Button
    Friend WithEvents chkHideInactiveUsers As System.Windows.Forms.CheckBox
End Class
