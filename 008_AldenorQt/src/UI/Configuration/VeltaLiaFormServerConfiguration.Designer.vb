Namespace UI.Configuration
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormServerConfiguration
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
        Me.btnOk = New System.Windows.Forms.Button
        Me.tcServers = New Aldenor.Qt.VeltaLiaTabControl
        Me.tpFileServer = New System.Windows.Forms.TabPage
        Me.btnUpdateEmailSizeInfo = New System.Windows.Forms.Button
        Me.chkLogFileTransfer = New System.Windows.Forms.CheckBox
        Me.btnUpdateFileInfo = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.fnbPublishUpdate = New Aldenor.IO.FileNameBrowser
        Me.btnPublishLatest = New System.Windows.Forms.Button
        Me.btnCalculateFileSize = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.btnMoveFileServer = New System.Windows.Forms.Button
        Me.txtFileServerPath = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.tpDatabaseServer = New System.Windows.Forms.TabPage
        Me.grpBackupDatabase = New System.Windows.Forms.GroupBox
        Me.lvSqlBackups = New Aldenor.Qt.UI.Application.VeltaLiaListView
        Me.btnBackup = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtDatabaseServerName = New System.Windows.Forms.TextBox
        Me.txtSqlDatabaseName = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnSqlTestConnection = New System.Windows.Forms.Button
        Me.txtAldenorUser = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lblAvailableVersion = New System.Windows.Forms.Label
        Me.lblDatabaseVersion = New System.Windows.Forms.Label
        Me.lblSqlStatus = New System.Windows.Forms.Label
        Me.pbDatabaseStatus = New System.Windows.Forms.ProgressBar
        Me.btnUpgradeDatabase = New System.Windows.Forms.Button
        Me.tcServers.SuspendLayout()
        Me.tpFileServer.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.tpDatabaseServer.SuspendLayout()
        Me.grpBackupDatabase.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(377, 540)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "Close"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'tcServers
        '
        Me.tcServers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcServers.Controls.Add(Me.tpFileServer)
        Me.tcServers.Controls.Add(Me.tpDatabaseServer)
        Me.tcServers.Location = New System.Drawing.Point(12, 12)
        Me.tcServers.Name = "tcServers"
        Me.tcServers.SelectedIndex = 0
        Me.tcServers.Size = New System.Drawing.Size(440, 522)
        Me.tcServers.TabIndex = 0
        '
        'tpFileServer
        '
        Me.tpFileServer.Controls.Add(Me.btnUpdateEmailSizeInfo)
        Me.tpFileServer.Controls.Add(Me.chkLogFileTransfer)
        Me.tpFileServer.Controls.Add(Me.btnUpdateFileInfo)
        Me.tpFileServer.Controls.Add(Me.GroupBox4)
        Me.tpFileServer.Controls.Add(Me.btnCalculateFileSize)
        Me.tpFileServer.Controls.Add(Me.GroupBox3)
        Me.tpFileServer.Location = New System.Drawing.Point(4, 22)
        Me.tpFileServer.Name = "tpFileServer"
        Me.tpFileServer.Padding = New System.Windows.Forms.Padding(3)
        Me.tpFileServer.Size = New System.Drawing.Size(432, 496)
        Me.tpFileServer.TabIndex = 1
        Me.tpFileServer.Text = "File Server"
        Me.tpFileServer.UseVisualStyleBackColor = True
        '
        'btnUpdateEmailSizeInfo
        '
        Me.btnUpdateEmailSizeInfo.Location = New System.Drawing.Point(139, 239)
        Me.btnUpdateEmailSizeInfo.Name = "btnUpdateEmailSizeInfo"
        Me.btnUpdateEmailSizeInfo.Size = New System.Drawing.Size(130, 23)
        Me.btnUpdateEmailSizeInfo.TabIndex = 25
        Me.btnUpdateEmailSizeInfo.Text = "Update Email Size Info"
        Me.btnUpdateEmailSizeInfo.UseVisualStyleBackColor = True
        '
        'chkLogFileTransfer
        '
        Me.chkLogFileTransfer.AutoSize = True
        Me.chkLogFileTransfer.Location = New System.Drawing.Point(15, 268)
        Me.chkLogFileTransfer.Name = "chkLogFileTransfer"
        Me.chkLogFileTransfer.Size = New System.Drawing.Size(110, 17)
        Me.chkLogFileTransfer.TabIndex = 24
        Me.chkLogFileTransfer.Text = "Log File Transfers"
        Me.chkLogFileTransfer.UseVisualStyleBackColor = True
        '
        'btnUpdateFileInfo
        '
        Me.btnUpdateFileInfo.Location = New System.Drawing.Point(15, 239)
        Me.btnUpdateFileInfo.Name = "btnUpdateFileInfo"
        Me.btnUpdateFileInfo.Size = New System.Drawing.Size(118, 23)
        Me.btnUpdateFileInfo.TabIndex = 23
        Me.btnUpdateFileInfo.Text = "Update File Size Info"
        Me.btnUpdateFileInfo.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.fnbPublishUpdate)
        Me.GroupBox4.Controls.Add(Me.btnPublishLatest)
        Me.GroupBox4.Location = New System.Drawing.Point(15, 128)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(411, 76)
        Me.GroupBox4.TabIndex = 22
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Application Updates"
        '
        'fnbPublishUpdate
        '
        Me.fnbPublishUpdate.AllowDirectEntry = False
        Me.fnbPublishUpdate.CheckFileExists = True
        Me.fnbPublishUpdate.FileName = ""
        Me.fnbPublishUpdate.FolderName = ""
        Me.fnbPublishUpdate.LabelText = "File Name:"
        Me.fnbPublishUpdate.Location = New System.Drawing.Point(6, 46)
        Me.fnbPublishUpdate.Name = "fnbPublishUpdate"
        Me.fnbPublishUpdate.OpenDialogFilter = "All Files (*.*)|*.*"
        Me.fnbPublishUpdate.OpenDialogTitle = "Select a File"
        Me.fnbPublishUpdate.Size = New System.Drawing.Size(399, 24)
        Me.fnbPublishUpdate.TabIndex = 1
        '
        'btnPublishLatest
        '
        Me.btnPublishLatest.Location = New System.Drawing.Point(6, 19)
        Me.btnPublishLatest.Name = "btnPublishLatest"
        Me.btnPublishLatest.Size = New System.Drawing.Size(102, 23)
        Me.btnPublishLatest.TabIndex = 0
        Me.btnPublishLatest.Text = "Publish Latest..."
        Me.btnPublishLatest.UseVisualStyleBackColor = True
        '
        'btnCalculateFileSize
        '
        Me.btnCalculateFileSize.Location = New System.Drawing.Point(15, 210)
        Me.btnCalculateFileSize.Name = "btnCalculateFileSize"
        Me.btnCalculateFileSize.Size = New System.Drawing.Size(118, 23)
        Me.btnCalculateFileSize.TabIndex = 21
        Me.btnCalculateFileSize.Text = "Calculate File Size..."
        Me.btnCalculateFileSize.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnMoveFileServer)
        Me.GroupBox3.Controls.Add(Me.txtFileServerPath)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Location = New System.Drawing.Point(15, 15)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(411, 107)
        Me.GroupBox3.TabIndex = 20
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "File Server"
        '
        'btnMoveFileServer
        '
        Me.btnMoveFileServer.Enabled = False
        Me.btnMoveFileServer.Location = New System.Drawing.Point(330, 69)
        Me.btnMoveFileServer.Name = "btnMoveFileServer"
        Me.btnMoveFileServer.Size = New System.Drawing.Size(75, 23)
        Me.btnMoveFileServer.TabIndex = 20
        Me.btnMoveFileServer.Text = "Move"
        Me.btnMoveFileServer.UseVisualStyleBackColor = True
        '
        'txtFileServerPath
        '
        Me.txtFileServerPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFileServerPath.Location = New System.Drawing.Point(19, 43)
        Me.txtFileServerPath.Name = "txtFileServerPath"
        Me.txtFileServerPath.ReadOnly = True
        Me.txtFileServerPath.Size = New System.Drawing.Size(386, 20)
        Me.txtFileServerPath.TabIndex = 19
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "File Server Path: "
        '
        'tpDatabaseServer
        '
        Me.tpDatabaseServer.Controls.Add(Me.grpBackupDatabase)
        Me.tpDatabaseServer.Controls.Add(Me.GroupBox1)
        Me.tpDatabaseServer.Controls.Add(Me.GroupBox2)
        Me.tpDatabaseServer.Location = New System.Drawing.Point(4, 22)
        Me.tpDatabaseServer.Name = "tpDatabaseServer"
        Me.tpDatabaseServer.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDatabaseServer.Size = New System.Drawing.Size(432, 496)
        Me.tpDatabaseServer.TabIndex = 2
        Me.tpDatabaseServer.Text = "Database Server"
        Me.tpDatabaseServer.UseVisualStyleBackColor = True
        '
        'grpBackupDatabase
        '
        Me.grpBackupDatabase.Controls.Add(Me.lvSqlBackups)
        Me.grpBackupDatabase.Controls.Add(Me.btnBackup)
        Me.grpBackupDatabase.Location = New System.Drawing.Point(6, 163)
        Me.grpBackupDatabase.Name = "grpBackupDatabase"
        Me.grpBackupDatabase.Size = New System.Drawing.Size(411, 174)
        Me.grpBackupDatabase.TabIndex = 20
        Me.grpBackupDatabase.TabStop = False
        Me.grpBackupDatabase.Text = "Backup Database"
        '
        'lvSqlBackups
        '
        Me.lvSqlBackups.AlwaysShowSelection = False
        Me.lvSqlBackups.ArrowDownName = ""
        Me.lvSqlBackups.ArrowUpName = ""
        Me.lvSqlBackups.ColumnSortingDisabled = False
        Me.lvSqlBackups.LastColumnClicked = -1
        Me.lvSqlBackups.Location = New System.Drawing.Point(12, 19)
        Me.lvSqlBackups.Name = "lvSqlBackups"
        Me.lvSqlBackups.Size = New System.Drawing.Size(393, 120)
        Me.lvSqlBackups.TabIndex = 1
        Me.lvSqlBackups.UseCompatibleStateImageBehavior = False
        Me.lvSqlBackups.View = System.Windows.Forms.View.Details
        '
        'btnBackup
        '
        Me.btnBackup.Location = New System.Drawing.Point(296, 145)
        Me.btnBackup.Name = "btnBackup"
        Me.btnBackup.Size = New System.Drawing.Size(109, 23)
        Me.btnBackup.TabIndex = 0
        Me.btnBackup.Text = "Backup Database"
        Me.btnBackup.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtDatabaseServerName)
        Me.GroupBox1.Controls.Add(Me.txtSqlDatabaseName)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.btnSqlTestConnection)
        Me.GroupBox1.Controls.Add(Me.txtAldenorUser)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(411, 151)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Database Server"
        '
        'txtDatabaseServerName
        '
        Me.txtDatabaseServerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDatabaseServerName.Location = New System.Drawing.Point(150, 22)
        Me.txtDatabaseServerName.Name = "txtDatabaseServerName"
        Me.txtDatabaseServerName.ReadOnly = True
        Me.txtDatabaseServerName.Size = New System.Drawing.Size(255, 20)
        Me.txtDatabaseServerName.TabIndex = 18
        '
        'txtSqlDatabaseName
        '
        Me.txtSqlDatabaseName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSqlDatabaseName.Location = New System.Drawing.Point(150, 48)
        Me.txtSqlDatabaseName.Name = "txtSqlDatabaseName"
        Me.txtSqlDatabaseName.ReadOnly = True
        Me.txtSqlDatabaseName.Size = New System.Drawing.Size(255, 20)
        Me.txtSqlDatabaseName.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 77)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(134, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Aldenor Database User:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(57, 51)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Database Name:"
        '
        'btnSqlTestConnection
        '
        Me.btnSqlTestConnection.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnSqlTestConnection.Location = New System.Drawing.Point(296, 100)
        Me.btnSqlTestConnection.Name = "btnSqlTestConnection"
        Me.btnSqlTestConnection.Size = New System.Drawing.Size(109, 23)
        Me.btnSqlTestConnection.TabIndex = 12
        Me.btnSqlTestConnection.Text = "Test Connection"
        Me.btnSqlTestConnection.UseVisualStyleBackColor = True
        '
        'txtAldenorUser
        '
        Me.txtAldenorUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAldenorUser.Location = New System.Drawing.Point(150, 74)
        Me.txtAldenorUser.Name = "txtAldenorUser"
        Me.txtAldenorUser.ReadOnly = True
        Me.txtAldenorUser.Size = New System.Drawing.Size(255, 20)
        Me.txtAldenorUser.TabIndex = 8
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(72, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Server Name:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblAvailableVersion)
        Me.GroupBox2.Controls.Add(Me.lblDatabaseVersion)
        Me.GroupBox2.Controls.Add(Me.lblSqlStatus)
        Me.GroupBox2.Controls.Add(Me.pbDatabaseStatus)
        Me.GroupBox2.Controls.Add(Me.btnUpgradeDatabase)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 343)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(411, 147)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Aldenor Studio Database Information"
        '
        'lblAvailableVersion
        '
        Me.lblAvailableVersion.AutoSize = True
        Me.lblAvailableVersion.Location = New System.Drawing.Point(7, 46)
        Me.lblAvailableVersion.Name = "lblAvailableVersion"
        Me.lblAvailableVersion.Size = New System.Drawing.Size(94, 13)
        Me.lblAvailableVersion.TabIndex = 18
        Me.lblAvailableVersion.Text = "Available Version: "
        '
        'lblDatabaseVersion
        '
        Me.lblDatabaseVersion.AutoSize = True
        Me.lblDatabaseVersion.Location = New System.Drawing.Point(16, 23)
        Me.lblDatabaseVersion.Name = "lblDatabaseVersion"
        Me.lblDatabaseVersion.Size = New System.Drawing.Size(85, 13)
        Me.lblDatabaseVersion.TabIndex = 17
        Me.lblDatabaseVersion.Text = "Current Version: "
        '
        'lblSqlStatus
        '
        Me.lblSqlStatus.AutoSize = True
        Me.lblSqlStatus.Location = New System.Drawing.Point(3, 92)
        Me.lblSqlStatus.Name = "lblSqlStatus"
        Me.lblSqlStatus.Size = New System.Drawing.Size(43, 13)
        Me.lblSqlStatus.TabIndex = 16
        Me.lblSqlStatus.Text = "Status: "
        '
        'pbDatabaseStatus
        '
        Me.pbDatabaseStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbDatabaseStatus.Location = New System.Drawing.Point(6, 111)
        Me.pbDatabaseStatus.Name = "pbDatabaseStatus"
        Me.pbDatabaseStatus.Size = New System.Drawing.Size(399, 19)
        Me.pbDatabaseStatus.TabIndex = 15
        '
        'btnUpgradeDatabase
        '
        Me.btnUpgradeDatabase.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.btnUpgradeDatabase.Enabled = False
        Me.btnUpgradeDatabase.Location = New System.Drawing.Point(296, 60)
        Me.btnUpgradeDatabase.Name = "btnUpgradeDatabase"
        Me.btnUpgradeDatabase.Size = New System.Drawing.Size(109, 23)
        Me.btnUpgradeDatabase.TabIndex = 14
        Me.btnUpgradeDatabase.Text = "Upgrade Database"
        Me.btnUpgradeDatabase.UseVisualStyleBackColor = True
        '
        'VeltaLiaFormServerConfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 575)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.tcServers)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VeltaLiaFormServerConfiguration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Server Configuration"
        Me.tcServers.ResumeLayout(False)
        Me.tpFileServer.ResumeLayout(False)
        Me.tpFileServer.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.tpDatabaseServer.ResumeLayout(False)
        Me.grpBackupDatabase.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tcServers As Aldenor.Qt.VeltaLiaTabControl
    Friend WithEvents tpFileServer As System.Windows.Forms.TabPage
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents txtSqlDatabaseName As System.Windows.Forms.TextBox
    Friend WithEvents lblSqlStatus As System.Windows.Forms.Label
    Friend WithEvents pbDatabaseStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents btnUpgradeDatabase As System.Windows.Forms.Button
    Friend WithEvents btnSqlTestConnection As System.Windows.Forms.Button
    Friend WithEvents txtAldenorUser As System.Windows.Forms.TextBox
    Friend WithEvents lblDatabaseVersion As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtDatabaseServerName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblAvailableVersion As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtFileServerPath As System.Windows.Forms.TextBox
    Friend WithEvents tpDatabaseServer As System.Windows.Forms.TabPage
    Friend WithEvents btnMoveFileServer As System.Windows.Forms.Button
    Friend WithEvents btnBackup As System.Windows.Forms.Button
    Friend WithEvents grpBackupDatabase As System.Windows.Forms.GroupBox
    Friend WithEvents lvSqlBackups As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents btnCalculateFileSize As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents btnPublishLatest As System.Windows.Forms.Button
    Friend WithEvents btnUpdateFileInfo As System.Windows.Forms.Button
    Friend WithEvents chkLogFileTransfer As System.Windows.Forms.CheckBox
    Friend WithEvents btnUpdateEmailSizeInfo As System.Windows.Forms.Button
    Friend WithEvents fnbPublishUpdate As Aldenor.IO.FileNameBrowser
End Class
End Namespace
