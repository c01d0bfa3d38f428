Namespace UI.Node.Screens
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctScreenImages
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.optImageShowProofSheet = New System.Windows.Forms.RadioButton
        Me.pbxImage = New System.Windows.Forms.PictureBox
        Me.optImageShowBackground = New System.Windows.Forms.RadioButton
        Me.optImageShowScreenCapture = New System.Windows.Forms.RadioButton
        CType(Me.pbxImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'optImageShowProofSheet
        '
        Me.optImageShowProofSheet.AutoSize = True
        Me.optImageShowProofSheet.Location = New System.Drawing.Point(109, 3)
        Me.optImageShowProofSheet.Name = "optImageShowProofSheet"
        Me.optImageShowProofSheet.Size = New System.Drawing.Size(81, 17)
        Me.optImageShowProofSheet.TabIndex = 0
        Me.optImageShowProofSheet.Text = "Proof Sheet"
        Me.optImageShowProofSheet.UseVisualStyleBackColor = True
        '
        'pbxImage
        '
        Me.pbxImage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbxImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbxImage.Location = New System.Drawing.Point(4, 26)
        Me.pbxImage.Name = "pbxImage"
        Me.pbxImage.Size = New System.Drawing.Size(396, 397)
        Me.pbxImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pbxImage.TabIndex = 1
        Me.pbxImage.TabStop = False
        '
        'optImageShowBackground
        '
        Me.optImageShowBackground.AutoSize = True
        Me.optImageShowBackground.Location = New System.Drawing.Point(196, 3)
        Me.optImageShowBackground.Name = "optImageShowBackground"
        Me.optImageShowBackground.Size = New System.Drawing.Size(115, 17)
        Me.optImageShowBackground.TabIndex = 2
        Me.optImageShowBackground.Text = "Background Image"
        Me.optImageShowBackground.UseVisualStyleBackColor = True
        '
        'optImageShowScreenCapture
        '
        Me.optImageShowScreenCapture.AutoSize = True
        Me.optImageShowScreenCapture.Checked = True
        Me.optImageShowScreenCapture.Location = New System.Drawing.Point(4, 3)
        Me.optImageShowScreenCapture.Name = "optImageShowScreenCapture"
        Me.optImageShowScreenCapture.Size = New System.Drawing.Size(99, 17)
        Me.optImageShowScreenCapture.TabIndex = 3
        Me.optImageShowScreenCapture.Text = "Screen Capture"
        Me.optImageShowScreenCapture.UseVisualStyleBackColor = True
        '
        'VeltaLiaTabPageUctScreenImages
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.optImageShowScreenCapture)
        Me.Controls.Add(Me.optImageShowBackground)
        Me.Controls.Add(Me.pbxImage)
        Me.Controls.Add(Me.optImageShowProofSheet)
        Me.Name = "VeltaLiaTabPageUctScreenImages"
        Me.Size = New System.Drawing.Size(403, 426)
        CType(Me.pbxImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optImageShowProofSheet As System.Windows.Forms.RadioButton
    Friend WithEvents pbxImage As System.Windows.Forms.PictureBox
    Friend WithEvents optImageShowBackground As System.Windows.Forms.RadioButton
    Friend WithEvents optImageShowScreenCapture As System.Windows.Forms.RadioButton

End Class
End Namespace
