<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGhostscriptInstall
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
		Me.Label1 = New System.Windows.Forms.Label()
		Me.btnDownloadFromGsWebSite = New System.Windows.Forms.Button()
		Me.txtOutput = New System.Windows.Forms.TextBox()
		Me.txtStatus = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.btnDownloadFromSwWebSite = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(9, 9)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(449, 23)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "You can try to download Ghostscript from one of the following:"
		'
		'btnDownloadFromGsWebSite
		'
		Me.btnDownloadFromGsWebSite.Location = New System.Drawing.Point(12, 67)
		Me.btnDownloadFromGsWebSite.Name = "btnDownloadFromGsWebSite"
		Me.btnDownloadFromGsWebSite.Size = New System.Drawing.Size(212, 23)
		Me.btnDownloadFromGsWebSite.TabIndex = 1
		Me.btnDownloadFromGsWebSite.Text = "Download from Sourceforge Web Site"
		Me.btnDownloadFromGsWebSite.UseVisualStyleBackColor = True
		'
		'txtOutput
		'
		Me.txtOutput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
		Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtOutput.Location = New System.Drawing.Point(12, 113)
		Me.txtOutput.Multiline = True
		Me.txtOutput.Name = "txtOutput"
		Me.txtOutput.ReadOnly = True
		Me.txtOutput.Size = New System.Drawing.Size(549, 139)
		Me.txtOutput.TabIndex = 2
		'
		'txtStatus
		'
		Me.txtStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
		Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtStatus.Location = New System.Drawing.Point(12, 258)
		Me.txtStatus.Name = "txtStatus"
		Me.txtStatus.ReadOnly = True
		Me.txtStatus.Size = New System.Drawing.Size(549, 20)
		Me.txtStatus.TabIndex = 3
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(230, 72)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(305, 18)
		Me.Label2.TabIndex = 4
		Me.Label2.Text = "If the server is unavailable, please try again."
		'
		'btnCancel
		'
		Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnCancel.Location = New System.Drawing.Point(486, 284)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(75, 23)
		Me.btnCancel.TabIndex = 5
		Me.btnCancel.Text = "Cancel"
		Me.btnCancel.UseVisualStyleBackColor = True
		'
		'btnDownloadFromSwWebSite
		'
		Me.btnDownloadFromSwWebSite.Location = New System.Drawing.Point(12, 35)
		Me.btnDownloadFromSwWebSite.Name = "btnDownloadFromSwWebSite"
		Me.btnDownloadFromSwWebSite.Size = New System.Drawing.Size(212, 23)
		Me.btnDownloadFromSwWebSite.TabIndex = 6
		Me.btnDownloadFromSwWebSite.Text = "Download from Aldenor Web Site"
		Me.btnDownloadFromSwWebSite.UseVisualStyleBackColor = True
		'
		'frmGhostscriptInstall
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(573, 319)
		Me.ControlBox = False
		Me.Controls.Add(Me.btnDownloadFromSwWebSite)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.txtStatus)
		Me.Controls.Add(Me.txtOutput)
		Me.Controls.Add(Me.btnDownloadFromGsWebSite)
		Me.Controls.Add(Me.Label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmGhostscriptInstall"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Install Ghostscript"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents btnDownloadFromGsWebSite As System.Windows.Forms.Button
	Friend WithEvents txtOutput As System.Windows.Forms.TextBox
	Friend WithEvents txtStatus As System.Windows.Forms.TextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents btnDownloadFromSwWebSite As System.Windows.Forms.Button
End Class
