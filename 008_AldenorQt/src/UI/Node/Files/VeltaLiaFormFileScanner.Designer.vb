Namespace UI.Node.Files
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormFileScanner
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
        Me.pbStatus = New System.Windows.Forms.ProgressBar
        Me.chkForceRescan = New System.Windows.Forms.CheckBox
        Me.btnScan = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.chkVisioFiles = New System.Windows.Forms.CheckBox
        Me.grpScanVisoFiles = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkVisioUpdateWptDeviceProperties = New System.Windows.Forms.CheckBox
        Me.chkVisioDetermineFileType = New System.Windows.Forms.CheckBox
        Me.lblStatus = New System.Windows.Forms.Label
        Me.chkRecursive = New System.Windows.Forms.CheckBox
        Me.grpScanVisoFiles.SuspendLayout()
        Me.SuspendLayout()
        '
        'pbStatus
        '
        Me.pbStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbStatus.Location = New System.Drawing.Point(12, 244)
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(350, 17)
        Me.pbStatus.TabIndex = 1
        '
        'chkForceRescan
        '
        Me.chkForceRescan.AutoSize = True
        Me.chkForceRescan.Location = New System.Drawing.Point(21, 183)
        Me.chkForceRescan.Name = "chkForceRescan"
        Me.chkForceRescan.Size = New System.Drawing.Size(262, 17)
        Me.chkForceRescan.TabIndex = 3
        Me.chkForceRescan.Text = "Rescan All Files (regardless of Last Modified Date)"
        Me.chkForceRescan.UseVisualStyleBackColor = True
        '
        'btnScan
        '
        Me.btnScan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnScan.Location = New System.Drawing.Point(177, 267)
        Me.btnScan.Name = "btnScan"
        Me.btnScan.Size = New System.Drawing.Size(87, 23)
        Me.btnScan.TabIndex = 2
        Me.btnScan.Text = "Scan Files"
        Me.btnScan.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(275, 267)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(87, 23)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Cancel"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'chkVisioFiles
        '
        Me.chkVisioFiles.AutoSize = True
        Me.chkVisioFiles.Checked = True
        Me.chkVisioFiles.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkVisioFiles.Location = New System.Drawing.Point(6, 0)
        Me.chkVisioFiles.Name = "chkVisioFiles"
        Me.chkVisioFiles.Size = New System.Drawing.Size(100, 17)
        Me.chkVisioFiles.TabIndex = 5
        Me.chkVisioFiles.Text = "Scan Visio Files"
        Me.chkVisioFiles.UseVisualStyleBackColor = True
        '
        'grpScanVisoFiles
        '
        Me.grpScanVisoFiles.Controls.Add(Me.Label2)
        Me.grpScanVisoFiles.Controls.Add(Me.chkVisioUpdateWptDeviceProperties)
        Me.grpScanVisoFiles.Controls.Add(Me.chkVisioDetermineFileType)
        Me.grpScanVisoFiles.Controls.Add(Me.chkVisioFiles)
        Me.grpScanVisoFiles.Location = New System.Drawing.Point(15, 44)
        Me.grpScanVisoFiles.Name = "grpScanVisoFiles"
        Me.grpScanVisoFiles.Size = New System.Drawing.Size(345, 124)
        Me.grpScanVisoFiles.TabIndex = 6
        Me.grpScanVisoFiles.TabStop = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(35, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(270, 48)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "• Device Part Numbers (for those listed as Generic)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "• Lon Neuron IDs" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "• Lon Profile Info" & _
            "rmation"
        '
        'chkVisioUpdateWptDeviceProperties
        '
        Me.chkVisioUpdateWptDeviceProperties.AutoSize = True
        Me.chkVisioUpdateWptDeviceProperties.Location = New System.Drawing.Point(19, 46)
        Me.chkVisioUpdateWptDeviceProperties.Name = "chkVisioUpdateWptDeviceProperties"
        Me.chkVisioUpdateWptDeviceProperties.Size = New System.Drawing.Size(305, 17)
        Me.chkVisioUpdateWptDeviceProperties.TabIndex = 7
        Me.chkVisioUpdateWptDeviceProperties.Text = "Update Device Properties from WPT Applications, such as:"
        Me.chkVisioUpdateWptDeviceProperties.UseVisualStyleBackColor = True
        '
        'chkVisioDetermineFileType
        '
        Me.chkVisioDetermineFileType.AutoSize = True
        Me.chkVisioDetermineFileType.Checked = True
        Me.chkVisioDetermineFileType.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkVisioDetermineFileType.Location = New System.Drawing.Point(19, 23)
        Me.chkVisioDetermineFileType.Name = "chkVisioDetermineFileType"
        Me.chkVisioDetermineFileType.Size = New System.Drawing.Size(309, 17)
        Me.chkVisioDetermineFileType.TabIndex = 6
        Me.chkVisioDetermineFileType.Text = "Determine File Type (WorkPlace Tech, Designer Suite, etc.)"
        Me.chkVisioDetermineFileType.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Location = New System.Drawing.Point(12, 225)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(350, 13)
        Me.lblStatus.TabIndex = 7
        Me.lblStatus.Text = "lblStatus"
        '
        'chkRecursive
        '
        Me.chkRecursive.AutoSize = True
        Me.chkRecursive.Location = New System.Drawing.Point(21, 12)
        Me.chkRecursive.Name = "chkRecursive"
        Me.chkRecursive.Size = New System.Drawing.Size(243, 17)
        Me.chkRecursive.TabIndex = 8
        Me.chkRecursive.Text = "Also Scan Files in Sub-Folders and Child Items"
        Me.chkRecursive.UseVisualStyleBackColor = True
        '
        'VeltaLiaFormFileScanner
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(374, 302)
        Me.Controls.Add(Me.chkRecursive)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.grpScanVisoFiles)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.chkForceRescan)
        Me.Controls.Add(Me.btnScan)
        Me.Controls.Add(Me.pbStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VeltaLiaFormFileScanner"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Scan Files"
        Me.grpScanVisoFiles.ResumeLayout(False)
        Me.grpScanVisoFiles.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents chkForceRescan As System.Windows.Forms.CheckBox
    Friend WithEvents btnScan As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents chkVisioFiles As System.Windows.Forms.CheckBox
    Friend WithEvents grpScanVisoFiles As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkVisioUpdateWptDeviceProperties As System.Windows.Forms.CheckBox
    Friend WithEvents chkVisioDetermineFileType As System.Windows.Forms.CheckBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents chkRecursive As System.Windows.Forms.CheckBox
End Class
End Namespace
