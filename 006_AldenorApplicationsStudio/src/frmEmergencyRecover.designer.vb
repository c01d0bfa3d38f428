<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEmergencyRecover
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
        Me.fnbRecoveryFolder = New Aldenor.IO.FolderNameBrowser()
        Me.pbProjects = New System.Windows.Forms.ProgressBar()
        Me.pbFiles = New System.Windows.Forms.ProgressBar()
        Me.lblProjects = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnGenerateReport = New System.Windows.Forms.Button()
        Me.chkStartFromBeginning = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'fnbRecoveryFolder
        '
        Me.fnbRecoveryFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbRecoveryFolder.BrowseButtonText = "Browse..."
        Me.fnbRecoveryFolder.DefaultRootFolderName = ""
        Me.fnbRecoveryFolder.EnableFolderNameEdit = False
        Me.fnbRecoveryFolder.FolderName = ""
        Me.fnbRecoveryFolder.LabelText = "Recovery Folder:"
        Me.fnbRecoveryFolder.Location = New System.Drawing.Point(12, 12)
        Me.fnbRecoveryFolder.Name = "fnbRecoveryFolder"
        Me.fnbRecoveryFolder.OpenDialogTitle = "Select a Folder"
        Me.fnbRecoveryFolder.ShowClearButton = False
        Me.fnbRecoveryFolder.Size = New System.Drawing.Size(443, 24)
        Me.fnbRecoveryFolder.TabIndex = 0
        '
        'pbProjects
        '
        Me.pbProjects.Location = New System.Drawing.Point(12, 78)
        Me.pbProjects.Name = "pbProjects"
        Me.pbProjects.Size = New System.Drawing.Size(443, 20)
        Me.pbProjects.TabIndex = 1
        '
        'pbFiles
        '
        Me.pbFiles.Location = New System.Drawing.Point(12, 120)
        Me.pbFiles.Name = "pbFiles"
        Me.pbFiles.Size = New System.Drawing.Size(443, 19)
        Me.pbFiles.TabIndex = 2
        '
        'lblProjects
        '
        Me.lblProjects.AutoSize = True
        Me.lblProjects.Location = New System.Drawing.Point(12, 60)
        Me.lblProjects.Name = "lblProjects"
        Me.lblProjects.Size = New System.Drawing.Size(45, 13)
        Me.lblProjects.TabIndex = 3
        Me.lblProjects.Text = "Projects"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 102)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(28, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Files"
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(380, 42)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(75, 23)
        Me.btnStart.TabIndex = 5
        Me.btnStart.Text = "Start"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(12, 162)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnGenerateReport
        '
        Me.btnGenerateReport.Location = New System.Drawing.Point(331, 162)
        Me.btnGenerateReport.Name = "btnGenerateReport"
        Me.btnGenerateReport.Size = New System.Drawing.Size(124, 23)
        Me.btnGenerateReport.TabIndex = 7
        Me.btnGenerateReport.Text = "Generate Report"
        Me.btnGenerateReport.UseVisualStyleBackColor = True
        '
        'chkStartFromBeginning
        '
        Me.chkStartFromBeginning.AutoSize = True
        Me.chkStartFromBeginning.Location = New System.Drawing.Point(250, 46)
        Me.chkStartFromBeginning.Name = "chkStartFromBeginning"
        Me.chkStartFromBeginning.Size = New System.Drawing.Size(124, 17)
        Me.chkStartFromBeginning.TabIndex = 8
        Me.chkStartFromBeginning.Text = "Start From Beginning"
        Me.chkStartFromBeginning.UseVisualStyleBackColor = True
        '
        'frmEmergencyRecover
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(467, 197)
        Me.Controls.Add(Me.chkStartFromBeginning)
        Me.Controls.Add(Me.btnGenerateReport)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblProjects)
        Me.Controls.Add(Me.pbFiles)
        Me.Controls.Add(Me.pbProjects)
        Me.Controls.Add(Me.fnbRecoveryFolder)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmEmergencyRecover"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Emergency Recover"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fnbRecoveryFolder As Aldenor.IO.FolderNameBrowser
    Friend WithEvents pbProjects As System.Windows.Forms.ProgressBar
    Friend WithEvents pbFiles As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProjects As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnGenerateReport As System.Windows.Forms.Button
    Friend WithEvents chkStartFromBeginning As System.Windows.Forms.CheckBox
End Class
