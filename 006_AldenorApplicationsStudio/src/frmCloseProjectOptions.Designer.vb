<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmCloseProjectOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.grpCheckIn = New System.Windows.Forms.GroupBox()
        Me.lblCheckInNo = New System.Windows.Forms.Label()
        Me.lblCheckInYes = New System.Windows.Forms.Label()
        Me.optCheckInNo = New System.Windows.Forms.RadioButton()
        Me.optCheckInYes = New System.Windows.Forms.RadioButton()
        Me.grpUpload = New System.Windows.Forms.GroupBox()
        Me.btnUploadDetails = New System.Windows.Forms.Button()
        Me.lblUploadNo = New System.Windows.Forms.Label()
        Me.lblUploadYes = New System.Windows.Forms.Label()
        Me.optUploadNo = New System.Windows.Forms.RadioButton()
        Me.optUploadYes = New System.Windows.Forms.RadioButton()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.grpCheckIn.SuspendLayout()
        Me.grpUpload.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpCheckIn
        '
        Me.grpCheckIn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCheckIn.Controls.Add(Me.lblCheckInNo)
        Me.grpCheckIn.Controls.Add(Me.lblCheckInYes)
        Me.grpCheckIn.Controls.Add(Me.optCheckInNo)
        Me.grpCheckIn.Controls.Add(Me.optCheckInYes)
        Me.grpCheckIn.Location = New System.Drawing.Point(12, 184)
        Me.grpCheckIn.Name = "grpCheckIn"
        Me.grpCheckIn.Size = New System.Drawing.Size(508, 150)
        Me.grpCheckIn.TabIndex = 3
        Me.grpCheckIn.TabStop = False
        Me.grpCheckIn.Text = "Check In Project"
        '
        'lblCheckInNo
        '
        Me.lblCheckInNo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCheckInNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCheckInNo.Location = New System.Drawing.Point(23, 96)
        Me.lblCheckInNo.Name = "lblCheckInNo"
        Me.lblCheckInNo.Size = New System.Drawing.Size(471, 36)
        Me.lblCheckInNo.TabIndex = 4
        Me.lblCheckInNo.Text = "The project will remain checked out on this computer.  Other users will not see y" &
    "our changes to the folders and devices until you check it in."
        '
        'lblCheckInYes
        '
        Me.lblCheckInYes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCheckInYes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCheckInYes.Location = New System.Drawing.Point(23, 39)
        Me.lblCheckInYes.Name = "lblCheckInYes"
        Me.lblCheckInYes.Size = New System.Drawing.Size(471, 34)
        Me.lblCheckInYes.TabIndex = 3
        Me.lblCheckInYes.Text = "Your changes to the folder and devices in the project will be uploaded to the ser" &
    "ver."
        '
        'optCheckInNo
        '
        Me.optCheckInNo.AutoSize = True
        Me.optCheckInNo.Location = New System.Drawing.Point(6, 76)
        Me.optCheckInNo.Name = "optCheckInNo"
        Me.optCheckInNo.Size = New System.Drawing.Size(170, 17)
        Me.optCheckInNo.TabIndex = 2
        Me.optCheckInNo.Text = "Keep the Project Checked Out"
        Me.optCheckInNo.UseVisualStyleBackColor = True
        '
        'optCheckInYes
        '
        Me.optCheckInYes.AutoSize = True
        Me.optCheckInYes.Checked = True
        Me.optCheckInYes.Location = New System.Drawing.Point(6, 19)
        Me.optCheckInYes.Name = "optCheckInYes"
        Me.optCheckInYes.Size = New System.Drawing.Size(203, 17)
        Me.optCheckInYes.TabIndex = 1
        Me.optCheckInYes.TabStop = True
        Me.optCheckInYes.Text = "Check In the Project (Recommended)"
        Me.optCheckInYes.UseVisualStyleBackColor = True
        '
        'grpUpload
        '
        Me.grpUpload.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpUpload.Controls.Add(Me.btnUploadDetails)
        Me.grpUpload.Controls.Add(Me.lblUploadNo)
        Me.grpUpload.Controls.Add(Me.lblUploadYes)
        Me.grpUpload.Controls.Add(Me.optUploadNo)
        Me.grpUpload.Controls.Add(Me.optUploadYes)
        Me.grpUpload.Location = New System.Drawing.Point(12, 12)
        Me.grpUpload.Name = "grpUpload"
        Me.grpUpload.Size = New System.Drawing.Size(508, 154)
        Me.grpUpload.TabIndex = 2
        Me.grpUpload.TabStop = False
        Me.grpUpload.Text = "Upload Changes to the Server"
        '
        'btnUploadDetails
        '
        Me.btnUploadDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUploadDetails.Location = New System.Drawing.Point(416, 39)
        Me.btnUploadDetails.Name = "btnUploadDetails"
        Me.btnUploadDetails.Size = New System.Drawing.Size(84, 23)
        Me.btnUploadDetails.TabIndex = 5
        Me.btnUploadDetails.Text = "Details..."
        Me.btnUploadDetails.UseVisualStyleBackColor = True
        Me.btnUploadDetails.Visible = False
        '
        'lblUploadNo
        '
        Me.lblUploadNo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUploadNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUploadNo.Location = New System.Drawing.Point(23, 107)
        Me.lblUploadNo.Name = "lblUploadNo"
        Me.lblUploadNo.Size = New System.Drawing.Size(471, 36)
        Me.lblUploadNo.TabIndex = 4
        Me.lblUploadNo.Text = "Your changes to the files, e-mails and tasks in the project will not be uploaded t" &
    "o the server at this time.  You can choose to upload at a later time."
        '
        'lblUploadYes
        '
        Me.lblUploadYes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUploadYes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUploadYes.Location = New System.Drawing.Point(23, 39)
        Me.lblUploadYes.Name = "lblUploadYes"
        Me.lblUploadYes.Size = New System.Drawing.Size(387, 33)
        Me.lblUploadYes.TabIndex = 3
        Me.lblUploadYes.Text = "Your changes to the files, e-mails and tasks in the project will be uploaded to t" &
    "he server."
        '
        'optUploadNo
        '
        Me.optUploadNo.AutoSize = True
        Me.optUploadNo.Location = New System.Drawing.Point(6, 87)
        Me.optUploadNo.Name = "optUploadNo"
        Me.optUploadNo.Size = New System.Drawing.Size(141, 17)
        Me.optUploadNo.TabIndex = 2
        Me.optUploadNo.Text = "Do Not Upload Changes"
        Me.optUploadNo.UseVisualStyleBackColor = True
        '
        'optUploadYes
        '
        Me.optUploadYes.AutoSize = True
        Me.optUploadYes.Checked = True
        Me.optUploadYes.Location = New System.Drawing.Point(6, 19)
        Me.optUploadYes.Name = "optUploadYes"
        Me.optUploadYes.Size = New System.Drawing.Size(185, 17)
        Me.optUploadYes.TabIndex = 1
        Me.optUploadYes.TabStop = True
        Me.optUploadYes.Text = "Upload Changes (Recommended)"
        Me.optUploadYes.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(330, 345)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(92, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(428, 345)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(92, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmCloseProjectOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(532, 380)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grpUpload)
        Me.Controls.Add(Me.grpCheckIn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCloseProjectOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Close Project"
        Me.grpCheckIn.ResumeLayout(False)
        Me.grpCheckIn.PerformLayout()
        Me.grpUpload.ResumeLayout(False)
        Me.grpUpload.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpCheckIn As System.Windows.Forms.GroupBox
    Friend WithEvents lblCheckInNo As System.Windows.Forms.Label
    Friend WithEvents lblCheckInYes As System.Windows.Forms.Label
    Friend WithEvents optCheckInNo As System.Windows.Forms.RadioButton
    Friend WithEvents optCheckInYes As System.Windows.Forms.RadioButton
    Friend WithEvents grpUpload As System.Windows.Forms.GroupBox
    Friend WithEvents lblUploadNo As System.Windows.Forms.Label
    Friend WithEvents lblUploadYes As System.Windows.Forms.Label
    Friend WithEvents optUploadNo As System.Windows.Forms.RadioButton
    Friend WithEvents optUploadYes As System.Windows.Forms.RadioButton
    Friend WithEvents btnUploadDetails As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
