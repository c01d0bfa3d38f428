Namespace UI.Application
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormApplicationUpdater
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
        Me.btnDownloadAndInstall = New System.Windows.Forms.Button
        Me.btnRemindMeLater = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblCurrentVersion = New System.Windows.Forms.Label
        Me.lblNewVersion = New System.Windows.Forms.Label
        Me.pictureIcon = New System.Windows.Forms.PictureBox
        CType(Me.pictureIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnDownloadAndInstall
        '
        Me.btnDownloadAndInstall.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnDownloadAndInstall.Location = New System.Drawing.Point(145, 85)
        Me.btnDownloadAndInstall.Name = "btnDownloadAndInstall"
        Me.btnDownloadAndInstall.Size = New System.Drawing.Size(122, 23)
        Me.btnDownloadAndInstall.TabIndex = 0
        Me.btnDownloadAndInstall.Text = "Download and Install"
        Me.btnDownloadAndInstall.UseVisualStyleBackColor = True
        '
        'btnRemindMeLater
        '
        Me.btnRemindMeLater.Location = New System.Drawing.Point(279, 85)
        Me.btnRemindMeLater.Name = "btnRemindMeLater"
        Me.btnRemindMeLater.Size = New System.Drawing.Size(122, 23)
        Me.btnRemindMeLater.TabIndex = 1
        Me.btnRemindMeLater.Text = "Remind Me Later"
        Me.btnRemindMeLater.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(49, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(346, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "There is an updated version of Aldenor Studio available for download"
        '
        'lblCurrentVersion
        '
        Me.lblCurrentVersion.AutoSize = True
        Me.lblCurrentVersion.Location = New System.Drawing.Point(58, 40)
        Me.lblCurrentVersion.Name = "lblCurrentVersion"
        Me.lblCurrentVersion.Size = New System.Drawing.Size(86, 13)
        Me.lblCurrentVersion.TabIndex = 3
        Me.lblCurrentVersion.Text = "lblCurrentVersion"
        '
        'lblNewVersion
        '
        Me.lblNewVersion.AutoSize = True
        Me.lblNewVersion.Location = New System.Drawing.Point(58, 58)
        Me.lblNewVersion.Name = "lblNewVersion"
        Me.lblNewVersion.Size = New System.Drawing.Size(74, 13)
        Me.lblNewVersion.TabIndex = 4
        Me.lblNewVersion.Text = "lblNewVersion"
        '
        'pictureIcon
        '
        Me.pictureIcon.Location = New System.Drawing.Point(12, 12)
        Me.pictureIcon.Name = "pictureIcon"
        Me.pictureIcon.Size = New System.Drawing.Size(32, 32)
        Me.pictureIcon.TabIndex = 5
        Me.pictureIcon.TabStop = False
        '
        'VeltaLiaFormApplicationUpdater
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(413, 120)
        Me.ControlBox = False
        Me.Controls.Add(Me.pictureIcon)
        Me.Controls.Add(Me.lblNewVersion)
        Me.Controls.Add(Me.lblCurrentVersion)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnRemindMeLater)
        Me.Controls.Add(Me.btnDownloadAndInstall)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "VeltaLiaFormApplicationUpdater"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "An Update to Aldenor Studio is Available"
        CType(Me.pictureIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnDownloadAndInstall As System.Windows.Forms.Button
    Friend WithEvents btnRemindMeLater As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblCurrentVersion As System.Windows.Forms.Label
    Friend WithEvents lblNewVersion As System.Windows.Forms.Label
    Friend WithEvents pictureIcon As System.Windows.Forms.PictureBox
End Class
End Namespace
