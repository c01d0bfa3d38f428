Imports System.ComponentModel

Partial Class frmSwApplicationCheckForProgramUpdates
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected WithEvents sbStatusBar As System.Windows.Forms.StatusBar
    Protected WithEvents Label1 As System.Windows.Forms.Label
    Protected WithEvents btnDownloadAndInstall As System.Windows.Forms.Button
    Protected WithEvents lblCurrentVersion As System.Windows.Forms.Label
    Protected WithEvents lblNewVersion As System.Windows.Forms.Label
    Protected WithEvents btnRemindMeTomorrow As System.Windows.Forms.Button
    Protected WithEvents btnRemindMeInAWeek As System.Windows.Forms.Button
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.sbStatusBar = New System.Windows.Forms.StatusBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblCurrentVersion = New System.Windows.Forms.Label()
        Me.lblNewVersion = New System.Windows.Forms.Label()
        Me.btnDownloadAndInstall = New System.Windows.Forms.Button()
        Me.btnRemindMeTomorrow = New System.Windows.Forms.Button()
        Me.btnRemindMeInAWeek = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'sbStatusBar
        '
        Me.sbStatusBar.Location = New System.Drawing.Point(0, 240)
        Me.sbStatusBar.Name = "sbStatusBar"
        Me.sbStatusBar.Size = New System.Drawing.Size(536, 22)
        Me.sbStatusBar.SizingGrip = False
        Me.sbStatusBar.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(456, 23)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "There is an updated version of the Application available for download."
        '
        'lblCurrentVersion
        '
        Me.lblCurrentVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentVersion.Location = New System.Drawing.Point(56, 64)
        Me.lblCurrentVersion.Name = "lblCurrentVersion"
        Me.lblCurrentVersion.Size = New System.Drawing.Size(248, 23)
        Me.lblCurrentVersion.TabIndex = 2
        Me.lblCurrentVersion.Text = "lblCurrentVersion"
        '
        'lblNewVersion
        '
        Me.lblNewVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNewVersion.Location = New System.Drawing.Point(56, 96)
        Me.lblNewVersion.Name = "lblNewVersion"
        Me.lblNewVersion.Size = New System.Drawing.Size(248, 23)
        Me.lblNewVersion.TabIndex = 3
        Me.lblNewVersion.Text = "lblNewVersion"
        '
        'btnDownloadAndInstall
        '
        Me.btnDownloadAndInstall.Location = New System.Drawing.Point(200, 136)
        Me.btnDownloadAndInstall.Name = "btnDownloadAndInstall"
        Me.btnDownloadAndInstall.Size = New System.Drawing.Size(176, 23)
        Me.btnDownloadAndInstall.TabIndex = 4
        Me.btnDownloadAndInstall.Text = "Download and Install Now"
        '
        'btnRemindMeTomorrow
        '
        Me.btnRemindMeTomorrow.Location = New System.Drawing.Point(144, 176)
        Me.btnRemindMeTomorrow.Name = "btnRemindMeTomorrow"
        Me.btnRemindMeTomorrow.Size = New System.Drawing.Size(136, 23)
        Me.btnRemindMeTomorrow.TabIndex = 5
        Me.btnRemindMeTomorrow.Text = "Remind Me Tomorrow"
        '
        'btnRemindMeInAWeek
        '
        Me.btnRemindMeInAWeek.Location = New System.Drawing.Point(288, 176)
        Me.btnRemindMeInAWeek.Name = "btnRemindMeInAWeek"
        Me.btnRemindMeInAWeek.Size = New System.Drawing.Size(136, 23)
        Me.btnRemindMeInAWeek.TabIndex = 6
        Me.btnRemindMeInAWeek.Text = "Remind Me Next Week"
        '
        'frmSwApplicationCheckForProgramUpdates
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(536, 262)
        Me.Controls.Add(Me.btnRemindMeInAWeek)
        Me.Controls.Add(Me.btnRemindMeTomorrow)
        Me.Controls.Add(Me.btnDownloadAndInstall)
        Me.Controls.Add(Me.lblNewVersion)
        Me.Controls.Add(Me.lblCurrentVersion)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.sbStatusBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSwApplicationCheckForProgramUpdates"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Download Program Updates"
        Me.ResumeLayout(False)

    End Sub
End Class
