<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmAbout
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
		Me.lblApplicationName = New System.Windows.Forms.Label()
		Me.lblVersion = New System.Windows.Forms.Label()
		Me.lblCopyright = New System.Windows.Forms.Label()
		Me.lnkAldenor = New System.Windows.Forms.LinkLabel()
		Me.pbStudioIcon = New System.Windows.Forms.PictureBox()
		CType(Me.pbStudioIcon, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'lblApplicationName
		'
		Me.lblApplicationName.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblApplicationName.Location = New System.Drawing.Point(50, 12)
		Me.lblApplicationName.Name = "lblApplicationName"
		Me.lblApplicationName.Size = New System.Drawing.Size(250, 19)
		Me.lblApplicationName.TabIndex = 1
		Me.lblApplicationName.Text = "Aldenor Studio"
		'
		'lblVersion
		'
		Me.lblVersion.AutoSize = True
		Me.lblVersion.Location = New System.Drawing.Point(60, 46)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.Size = New System.Drawing.Size(52, 13)
		Me.lblVersion.TabIndex = 2
		Me.lblVersion.Text = "lblVersion"
		'
		'lblCopyright
		'
		Me.lblCopyright.AutoSize = True
		Me.lblCopyright.Location = New System.Drawing.Point(12, 91)
		Me.lblCopyright.Name = "lblCopyright"
		Me.lblCopyright.Size = New System.Drawing.Size(61, 13)
		Me.lblCopyright.TabIndex = 4
		Me.lblCopyright.Text = "lblCopyright"
		'
		'lnkAldenor
		'
		Me.lnkAldenor.AutoSize = True
		Me.lnkAldenor.Location = New System.Drawing.Point(174, 126)
		Me.lnkAldenor.Name = "lnkAldenor"
		Me.lnkAldenor.Size = New System.Drawing.Size(126, 13)
		Me.lnkAldenor.TabIndex = 5
		Me.lnkAldenor.TabStop = True
		Me.lnkAldenor.Text = "www.vendor.example"
		'
		'pbStudioIcon
		'
		Me.pbStudioIcon.InitialImage = CType(resources.GetObject("pbStudioIcon.InitialImage"), System.Drawing.Image)
		Me.pbStudioIcon.Location = New System.Drawing.Point(12, 12)
		Me.pbStudioIcon.Name = "pbStudioIcon"
		Me.pbStudioIcon.Size = New System.Drawing.Size(32, 32)
		Me.pbStudioIcon.TabIndex = 0
		Me.pbStudioIcon.TabStop = False
		'
		'frmAbout
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.ClientSize = New System.Drawing.Size(329, 156)
		Me.Controls.Add(Me.lnkAldenor)
		Me.Controls.Add(Me.lblCopyright)
		Me.Controls.Add(Me.lblVersion)
		Me.Controls.Add(Me.lblApplicationName)
		Me.Controls.Add(Me.pbStudioIcon)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.KeyPreview = True
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmAbout"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "About Aldenor Studio"
		CType(Me.pbStudioIcon, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Friend WithEvents pbStudioIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lblApplicationName As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lnkAldenor As System.Windows.Forms.LinkLabel
End Class
