<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOpenProjectOptions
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
        Me.grpConnection = New System.Windows.Forms.GroupBox()
        Me.cbxConnection = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkActionsFiles = New System.Windows.Forms.CheckBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOpenProject = New System.Windows.Forms.Button()
        Me.chkActionsFolders = New System.Windows.Forms.CheckBox()
        Me.grpActions = New System.Windows.Forms.GroupBox()
        Me.chkActionsProjectProperties = New System.Windows.Forms.CheckBox()
        Me.chkActionEstimate = New System.Windows.Forms.CheckBox()
        Me.lblActionStatus = New System.Windows.Forms.Label()
        Me.chkActionNetworkTree = New System.Windows.Forms.CheckBox()
        Me.grpConnection.SuspendLayout()
        Me.grpActions.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpConnection
        '
        Me.grpConnection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpConnection.Controls.Add(Me.cbxConnection)
        Me.grpConnection.Controls.Add(Me.Label1)
        Me.grpConnection.Location = New System.Drawing.Point(12, 229)
        Me.grpConnection.Name = "grpConnection"
        Me.grpConnection.Size = New System.Drawing.Size(432, 52)
        Me.grpConnection.TabIndex = 1
        Me.grpConnection.TabStop = False
        Me.grpConnection.Text = "Connection"
        '
        'cbxConnection
        '
        Me.cbxConnection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxConnection.FormattingEnabled = True
        Me.cbxConnection.Location = New System.Drawing.Point(83, 19)
        Me.cbxConnection.Name = "cbxConnection"
        Me.cbxConnection.Size = New System.Drawing.Size(327, 21)
        Me.cbxConnection.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Connection:"
        '
        'chkActionsFiles
        '
        Me.chkActionsFiles.AutoSize = True
        Me.chkActionsFiles.Checked = True
        Me.chkActionsFiles.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkActionsFiles.Location = New System.Drawing.Point(12, 19)
        Me.chkActionsFiles.Name = "chkActionsFiles"
        Me.chkActionsFiles.Size = New System.Drawing.Size(387, 17)
        Me.chkActionsFiles.TabIndex = 5
        Me.chkActionsFiles.Text = "Files, E-Mails and Tasks (including opening, modifying and adding new ones)"
        Me.chkActionsFiles.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(352, 301)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(92, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOpenProject
        '
        Me.btnOpenProject.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpenProject.Location = New System.Drawing.Point(254, 301)
        Me.btnOpenProject.Name = "btnOpenProject"
        Me.btnOpenProject.Size = New System.Drawing.Size(92, 23)
        Me.btnOpenProject.TabIndex = 2
        Me.btnOpenProject.Text = "&Open Project"
        Me.btnOpenProject.UseVisualStyleBackColor = True
        '
        'chkActionsFolders
        '
        Me.chkActionsFolders.AutoSize = True
        Me.chkActionsFolders.Location = New System.Drawing.Point(12, 42)
        Me.chkActionsFolders.Name = "chkActionsFolders"
        Me.chkActionsFolders.Size = New System.Drawing.Size(242, 17)
        Me.chkActionsFolders.TabIndex = 6
        Me.chkActionsFolders.Text = "Folders (adding, moving, renaming or deleting)"
        Me.chkActionsFolders.UseVisualStyleBackColor = True
        '
        'grpActions
        '
        Me.grpActions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpActions.Controls.Add(Me.chkActionsProjectProperties)
        Me.grpActions.Controls.Add(Me.chkActionEstimate)
        Me.grpActions.Controls.Add(Me.lblActionStatus)
        Me.grpActions.Controls.Add(Me.chkActionNetworkTree)
        Me.grpActions.Controls.Add(Me.chkActionsFolders)
        Me.grpActions.Controls.Add(Me.chkActionsFiles)
        Me.grpActions.Location = New System.Drawing.Point(12, 12)
        Me.grpActions.Name = "grpActions"
        Me.grpActions.Size = New System.Drawing.Size(432, 211)
        Me.grpActions.TabIndex = 0
        Me.grpActions.TabStop = False
        Me.grpActions.Text = "What will you be working with in the Project"
        '
        'chkActionsProjectProperties
        '
        Me.chkActionsProjectProperties.AutoSize = True
        Me.chkActionsProjectProperties.Location = New System.Drawing.Point(12, 65)
        Me.chkActionsProjectProperties.Name = "chkActionsProjectProperties"
        Me.chkActionsProjectProperties.Size = New System.Drawing.Size(149, 17)
        Me.chkActionsProjectProperties.TabIndex = 10
        Me.chkActionsProjectProperties.Text = "Project Properties (editing)"
        Me.chkActionsProjectProperties.UseVisualStyleBackColor = True
        '
        'chkActionEstimate
        '
        Me.chkActionEstimate.AutoSize = True
        Me.chkActionEstimate.Location = New System.Drawing.Point(12, 111)
        Me.chkActionEstimate.Name = "chkActionEstimate"
        Me.chkActionEstimate.Size = New System.Drawing.Size(173, 17)
        Me.chkActionEstimate.TabIndex = 9
        Me.chkActionEstimate.Text = "Estimate (making any changes)"
        Me.chkActionEstimate.UseVisualStyleBackColor = True
        '
        'lblActionStatus
        '
        Me.lblActionStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblActionStatus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblActionStatus.Location = New System.Drawing.Point(6, 150)
        Me.lblActionStatus.Name = "lblActionStatus"
        Me.lblActionStatus.Size = New System.Drawing.Size(420, 45)
        Me.lblActionStatus.TabIndex = 8
        Me.lblActionStatus.Text = "lblActionStatus"
        '
        'chkActionNetworkTree
        '
        Me.chkActionNetworkTree.AutoSize = True
        Me.chkActionNetworkTree.Location = New System.Drawing.Point(12, 88)
        Me.chkActionNetworkTree.Name = "chkActionNetworkTree"
        Me.chkActionNetworkTree.Size = New System.Drawing.Size(351, 17)
        Me.chkActionNetworkTree.TabIndex = 7
        Me.chkActionNetworkTree.Text = "Network Tree (adding, moving or editing devices and their properties)"
        Me.chkActionNetworkTree.UseVisualStyleBackColor = True
        '
        'frmOpenProjectOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(456, 336)
        Me.Controls.Add(Me.grpActions)
        Me.Controls.Add(Me.btnOpenProject)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grpConnection)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOpenProjectOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Open Project"
        Me.grpConnection.ResumeLayout(False)
        Me.grpConnection.PerformLayout()
        Me.grpActions.ResumeLayout(False)
        Me.grpActions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents grpConnection As GroupBox
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnOpenProject As Button
    Friend WithEvents chkActionsFiles As CheckBox
    Friend WithEvents chkActionsFolders As CheckBox
    Friend WithEvents grpActions As GroupBox
    Friend WithEvents chkActionNetworkTree As CheckBox
    Friend WithEvents lblActionStatus As Label
    Friend WithEvents cbxConnection As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents chkActionEstimate As CheckBox
    Friend WithEvents chkActionsProjectProperties As CheckBox
End Class
