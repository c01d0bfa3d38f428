<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblAldenorServices As System.Windows.Forms.LinkLabel
    Friend WithEvents lblAldenor As System.Windows.Forms.LinkLabel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblCopyright = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.lblAldenor = New System.Windows.Forms.LinkLabel
        Me.lblAldenorServices = New System.Windows.Forms.LinkLabel
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(4, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(375, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Aldenor NW8000 Communications Utility"
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(5, 40)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(272, 16)
        Me.lblVersion.TabIndex = 2
        Me.lblVersion.Text = "lblVersion"
        '
        'lblCopyright
        '
        Me.lblCopyright.Location = New System.Drawing.Point(5, 80)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(312, 32)
        Me.lblCopyright.TabIndex = 3
        Me.lblCopyright.Text = "lblCopyright"
        '
        'PictureBox2
        '
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(8, 128)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(136, 40)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 6
        Me.PictureBox2.TabStop = False
        '
        'lblAldenor
        '
        Me.lblAldenor.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lblAldenor.Location = New System.Drawing.Point(201, 151)
        Me.lblAldenor.Name = "lblAldenor"
        Me.lblAldenor.Size = New System.Drawing.Size(157, 16)
        Me.lblAldenor.TabIndex = 7
        Me.lblAldenor.TabStop = True
        Me.lblAldenor.Text = "www.vendor-site.example"
        Me.lblAldenor.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAldenorServices
        '
        Me.lblAldenorServices.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lblAldenorServices.Location = New System.Drawing.Point(198, 128)
        Me.lblAldenorServices.Name = "lblAldenorServices"
        Me.lblAldenorServices.Size = New System.Drawing.Size(160, 16)
        Me.lblAldenorServices.TabIndex = 8
        Me.lblAldenorServices.TabStop = True
        Me.lblAldenorServices.Text = "services.vendor-site.example"
        Me.lblAldenorServices.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmAbout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(383, 176)
        Me.Controls.Add(Me.lblAldenorServices)
        Me.Controls.Add(Me.lblAldenor)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.lblCopyright)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About Aldenor NW8000 Communications Utility"
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
