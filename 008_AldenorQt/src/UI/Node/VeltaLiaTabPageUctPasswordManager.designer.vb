Namespace UI.Node
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctPasswordManager
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.lvPasswords = New Aldenor.Qt.UI.Application.VeltaLiaListView
        Me.colUserName = New System.Windows.Forms.ColumnHeader
        Me.colDescription = New System.Windows.Forms.ColumnHeader
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnView = New System.Windows.Forms.Button
        Me.grpNew = New System.Windows.Forms.GroupBox
        Me.btnCancelNew = New System.Windows.Forms.Button
        Me.btnCreate = New System.Windows.Forms.Button
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtUsername = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnChangePassword = New System.Windows.Forms.Button
        Me.btnChangeDescription = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.grpView = New System.Windows.Forms.GroupBox
        Me.btnClosePassword = New System.Windows.Forms.Button
        Me.lblPassword = New System.Windows.Forms.Label
        Me.grpChangePassword = New System.Windows.Forms.GroupBox
        Me.btnCancelPassword = New System.Windows.Forms.Button
        Me.btnUpdatePassword = New System.Windows.Forms.Button
        Me.txtChangePassword = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.grpChangeDescription = New System.Windows.Forms.GroupBox
        Me.btnCancelDescription = New System.Windows.Forms.Button
        Me.btnUpdateDescription = New System.Windows.Forms.Button
        Me.txtChangeDescription = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.chkInactive = New System.Windows.Forms.CheckBox
        Me.grpNew.SuspendLayout()
        Me.grpView.SuspendLayout()
        Me.grpChangePassword.SuspendLayout()
        Me.grpChangeDescription.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvPasswords
        '
        Me.lvPasswords.AlwaysShowSelection = True
        Me.lvPasswords.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvPasswords.ArrowDownName = ""
        Me.lvPasswords.ArrowUpName = ""
        Me.lvPasswords.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colUserName, Me.colDescription})
        Me.lvPasswords.LastColumnClicked = -1
        Me.lvPasswords.Location = New System.Drawing.Point(26, 38)
        Me.lvPasswords.Name = "lvPasswords"
        Me.lvPasswords.Size = New System.Drawing.Size(397, 110)
        Me.lvPasswords.TabIndex = 0
        Me.lvPasswords.UseCompatibleStateImageBehavior = False
        Me.lvPasswords.View = System.Windows.Forms.View.Details
        '
        'colUserName
        '
        Me.colUserName.Text = "User Name"
        Me.colUserName.Width = 101
        '
        'colDescription
        '
        Me.colDescription.Text = "Description"
        Me.colDescription.Width = 191
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(26, 177)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(122, 23)
        Me.btnAdd.TabIndex = 2
        Me.btnAdd.Text = "New User Name"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnView
        '
        Me.btnView.Enabled = False
        Me.btnView.Location = New System.Drawing.Point(25, 206)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(122, 23)
        Me.btnView.TabIndex = 3
        Me.btnView.Text = "View Password"
        Me.btnView.UseVisualStyleBackColor = True
        '
        'grpNew
        '
        Me.grpNew.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpNew.Controls.Add(Me.btnCancelNew)
        Me.grpNew.Controls.Add(Me.btnCreate)
        Me.grpNew.Controls.Add(Me.txtDescription)
        Me.grpNew.Controls.Add(Me.txtPassword)
        Me.grpNew.Controls.Add(Me.txtUsername)
        Me.grpNew.Controls.Add(Me.Label3)
        Me.grpNew.Controls.Add(Me.Label2)
        Me.grpNew.Controls.Add(Me.Label1)
        Me.grpNew.Location = New System.Drawing.Point(26, 248)
        Me.grpNew.Name = "grpNew"
        Me.grpNew.Size = New System.Drawing.Size(397, 140)
        Me.grpNew.TabIndex = 4
        Me.grpNew.TabStop = False
        Me.grpNew.Text = "New User Name"
        Me.grpNew.Visible = False
        '
        'btnCancelNew
        '
        Me.btnCancelNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelNew.Location = New System.Drawing.Point(315, 98)
        Me.btnCancelNew.Name = "btnCancelNew"
        Me.btnCancelNew.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelNew.TabIndex = 7
        Me.btnCancelNew.Text = "Cancel"
        Me.btnCancelNew.UseVisualStyleBackColor = True
        '
        'btnCreate
        '
        Me.btnCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCreate.Location = New System.Drawing.Point(234, 98)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(75, 23)
        Me.btnCreate.TabIndex = 6
        Me.btnCreate.Text = "Create"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Location = New System.Drawing.Point(71, 72)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(319, 20)
        Me.txtDescription.TabIndex = 5
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPassword.Location = New System.Drawing.Point(71, 46)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(319, 20)
        Me.txtPassword.TabIndex = 4
        '
        'txtUsername
        '
        Me.txtUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUsername.Location = New System.Drawing.Point(71, 20)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(319, 20)
        Me.txtUsername.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(2, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Description:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Password:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(2, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "User Name:"
        '
        'btnChangePassword
        '
        Me.btnChangePassword.Location = New System.Drawing.Point(153, 206)
        Me.btnChangePassword.Name = "btnChangePassword"
        Me.btnChangePassword.Size = New System.Drawing.Size(122, 23)
        Me.btnChangePassword.TabIndex = 5
        Me.btnChangePassword.Text = "Change Password"
        Me.btnChangePassword.UseVisualStyleBackColor = True
        '
        'btnChangeDescription
        '
        Me.btnChangeDescription.Location = New System.Drawing.Point(281, 207)
        Me.btnChangeDescription.Name = "btnChangeDescription"
        Me.btnChangeDescription.Size = New System.Drawing.Size(122, 23)
        Me.btnChangeDescription.TabIndex = 6
        Me.btnChangeDescription.Text = "Change Description"
        Me.btnChangeDescription.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(154, 177)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(122, 23)
        Me.btnDelete.TabIndex = 7
        Me.btnDelete.Text = "Delete User Name"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'grpView
        '
        Me.grpView.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpView.Controls.Add(Me.btnClosePassword)
        Me.grpView.Controls.Add(Me.lblPassword)
        Me.grpView.Location = New System.Drawing.Point(25, 399)
        Me.grpView.Name = "grpView"
        Me.grpView.Size = New System.Drawing.Size(398, 71)
        Me.grpView.TabIndex = 8
        Me.grpView.TabStop = False
        Me.grpView.Text = "View Password"
        Me.grpView.Visible = False
        '
        'btnClosePassword
        '
        Me.btnClosePassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClosePassword.Location = New System.Drawing.Point(316, 42)
        Me.btnClosePassword.Name = "btnClosePassword"
        Me.btnClosePassword.Size = New System.Drawing.Size(75, 23)
        Me.btnClosePassword.TabIndex = 1
        Me.btnClosePassword.Text = "Close"
        Me.btnClosePassword.UseVisualStyleBackColor = True
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.Location = New System.Drawing.Point(9, 25)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(68, 18)
        Me.lblPassword.TabIndex = 0
        Me.lblPassword.Text = "Label4"
        '
        'grpChangePassword
        '
        Me.grpChangePassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpChangePassword.Controls.Add(Me.btnCancelPassword)
        Me.grpChangePassword.Controls.Add(Me.btnUpdatePassword)
        Me.grpChangePassword.Controls.Add(Me.txtChangePassword)
        Me.grpChangePassword.Controls.Add(Me.Label4)
        Me.grpChangePassword.Location = New System.Drawing.Point(26, 476)
        Me.grpChangePassword.Name = "grpChangePassword"
        Me.grpChangePassword.Size = New System.Drawing.Size(397, 81)
        Me.grpChangePassword.TabIndex = 9
        Me.grpChangePassword.TabStop = False
        Me.grpChangePassword.Text = "Change Password"
        Me.grpChangePassword.Visible = False
        '
        'btnCancelPassword
        '
        Me.btnCancelPassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelPassword.Location = New System.Drawing.Point(316, 52)
        Me.btnCancelPassword.Name = "btnCancelPassword"
        Me.btnCancelPassword.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelPassword.TabIndex = 9
        Me.btnCancelPassword.Text = "Cancel"
        Me.btnCancelPassword.UseVisualStyleBackColor = True
        '
        'btnUpdatePassword
        '
        Me.btnUpdatePassword.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdatePassword.Location = New System.Drawing.Point(235, 52)
        Me.btnUpdatePassword.Name = "btnUpdatePassword"
        Me.btnUpdatePassword.Size = New System.Drawing.Size(75, 23)
        Me.btnUpdatePassword.TabIndex = 8
        Me.btnUpdatePassword.Text = "Update"
        Me.btnUpdatePassword.UseVisualStyleBackColor = True
        '
        'txtChangePassword
        '
        Me.txtChangePassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtChangePassword.Location = New System.Drawing.Point(95, 24)
        Me.txtChangePassword.Name = "txtChangePassword"
        Me.txtChangePassword.Size = New System.Drawing.Size(295, 20)
        Me.txtChangePassword.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(81, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "New Password:"
        '
        'grpChangeDescription
        '
        Me.grpChangeDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpChangeDescription.Controls.Add(Me.btnCancelDescription)
        Me.grpChangeDescription.Controls.Add(Me.btnUpdateDescription)
        Me.grpChangeDescription.Controls.Add(Me.txtChangeDescription)
        Me.grpChangeDescription.Controls.Add(Me.Label5)
        Me.grpChangeDescription.Location = New System.Drawing.Point(26, 563)
        Me.grpChangeDescription.Name = "grpChangeDescription"
        Me.grpChangeDescription.Size = New System.Drawing.Size(397, 75)
        Me.grpChangeDescription.TabIndex = 10
        Me.grpChangeDescription.TabStop = False
        Me.grpChangeDescription.Text = "Change Description"
        Me.grpChangeDescription.Visible = False
        '
        'btnCancelDescription
        '
        Me.btnCancelDescription.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelDescription.Location = New System.Drawing.Point(316, 46)
        Me.btnCancelDescription.Name = "btnCancelDescription"
        Me.btnCancelDescription.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelDescription.TabIndex = 11
        Me.btnCancelDescription.Text = "Cancel"
        Me.btnCancelDescription.UseVisualStyleBackColor = True
        '
        'btnUpdateDescription
        '
        Me.btnUpdateDescription.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdateDescription.Location = New System.Drawing.Point(235, 46)
        Me.btnUpdateDescription.Name = "btnUpdateDescription"
        Me.btnUpdateDescription.Size = New System.Drawing.Size(75, 23)
        Me.btnUpdateDescription.TabIndex = 10
        Me.btnUpdateDescription.Text = "Update"
        Me.btnUpdateDescription.UseVisualStyleBackColor = True
        '
        'txtChangeDescription
        '
        Me.txtChangeDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtChangeDescription.Location = New System.Drawing.Point(96, 19)
        Me.txtChangeDescription.Name = "txtChangeDescription"
        Me.txtChangeDescription.Size = New System.Drawing.Size(295, 20)
        Me.txtChangeDescription.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(2, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "New Description:"
        '
        'chkInactive
        '
        Me.chkInactive.AutoSize = True
        Me.chkInactive.Location = New System.Drawing.Point(26, 154)
        Me.chkInactive.Name = "chkInactive"
        Me.chkInactive.Size = New System.Drawing.Size(162, 17)
        Me.chkInactive.TabIndex = 11
        Me.chkInactive.Text = "Include Deleted User Names"
        Me.chkInactive.UseVisualStyleBackColor = True
        '
        'VeltaLiaTabPageUctPasswordManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.chkInactive)
        Me.Controls.Add(Me.grpChangeDescription)
        Me.Controls.Add(Me.grpChangePassword)
        Me.Controls.Add(Me.grpView)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnChangeDescription)
        Me.Controls.Add(Me.btnChangePassword)
        Me.Controls.Add(Me.grpNew)
        Me.Controls.Add(Me.btnView)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lvPasswords)
        Me.Name = "VeltaLiaTabPageUctPasswordManager"
        Me.Size = New System.Drawing.Size(446, 641)
        Me.grpNew.ResumeLayout(False)
        Me.grpNew.PerformLayout()
        Me.grpView.ResumeLayout(False)
        Me.grpView.PerformLayout()
        Me.grpChangePassword.ResumeLayout(False)
        Me.grpChangePassword.PerformLayout()
        Me.grpChangeDescription.ResumeLayout(False)
        Me.grpChangeDescription.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvPasswords As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents colUserName As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents grpNew As System.Windows.Forms.GroupBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCancelNew As System.Windows.Forms.Button
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents btnChangePassword As System.Windows.Forms.Button
    Friend WithEvents colDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnChangeDescription As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents grpView As System.Windows.Forms.GroupBox
    Friend WithEvents btnClosePassword As System.Windows.Forms.Button
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents grpChangePassword As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancelPassword As System.Windows.Forms.Button
    Friend WithEvents btnUpdatePassword As System.Windows.Forms.Button
    Friend WithEvents txtChangePassword As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents grpChangeDescription As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancelDescription As System.Windows.Forms.Button
    Friend WithEvents btnUpdateDescription As System.Windows.Forms.Button
    Friend WithEvents txtChangeDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents chkInactive As System.Windows.Forms.CheckBox

End Class
End Namespace
