<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SwDseProgressForm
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
		Me.btnCancel = New System.Windows.Forms.Button()
		Me.pbReports = New System.Windows.Forms.ProgressBar()
		Me.lblReportName = New System.Windows.Forms.Label()
		Me.pbReport = New System.Windows.Forms.ProgressBar()
		Me.SuspendLayout()
		'
		'btnCancel
		'
		Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
		Me.btnCancel.Location = New System.Drawing.Point(147, 95)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(75, 23)
		Me.btnCancel.TabIndex = 0
		Me.btnCancel.Text = "Cancel"
		Me.btnCancel.UseVisualStyleBackColor = True
		'
		'pbReports
		'
		Me.pbReports.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pbReports.Location = New System.Drawing.Point(12, 35)
		Me.pbReports.Name = "pbReports"
		Me.pbReports.Size = New System.Drawing.Size(345, 16)
		Me.pbReports.TabIndex = 1
		Me.pbReports.Visible = False
		'
		'lblReportName
		'
		Me.lblReportName.AutoSize = True
		Me.lblReportName.Location = New System.Drawing.Point(12, 9)
		Me.lblReportName.Name = "lblReportName"
		Me.lblReportName.Size = New System.Drawing.Size(103, 13)
		Me.lblReportName.TabIndex = 2
		Me.lblReportName.Text = "Generating Report..."
		'
		'pbReport
		'
		Me.pbReport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.pbReport.Location = New System.Drawing.Point(12, 61)
		Me.pbReport.Name = "pbReport"
		Me.pbReport.Size = New System.Drawing.Size(345, 16)
		Me.pbReport.TabIndex = 3
		'
		'SwDseProgressForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(369, 130)
		Me.ControlBox = False
		Me.Controls.Add(Me.pbReport)
		Me.Controls.Add(Me.lblReportName)
		Me.Controls.Add(Me.pbReports)
		Me.Controls.Add(Me.btnCancel)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Name = "SwDseProgressForm"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Creating Reports..."
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents btnCancel As System.Windows.Forms.Button
	Friend WithEvents pbReports As System.Windows.Forms.ProgressBar
	Friend WithEvents lblReportName As System.Windows.Forms.Label
	Friend WithEvents pbReport As System.Windows.Forms.ProgressBar
End Class
