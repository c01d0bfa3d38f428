Namespace Aldenor.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSwProgressForm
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
    Me.pbSubProgress = New System.Windows.Forms.ProgressBar()
    Me.lblSubMessage = New System.Windows.Forms.Label()
    Me.btnCancel = New System.Windows.Forms.Button()
    Me.pbMainProgress = New System.Windows.Forms.ProgressBar()
    Me.lblMainMessage = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'pbSubProgress
    '
    Me.pbSubProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.pbSubProgress.Location = New System.Drawing.Point(20, 93)
    Me.pbSubProgress.Name = "pbSubProgress"
    Me.pbSubProgress.Size = New System.Drawing.Size(397, 17)
    Me.pbSubProgress.TabIndex = 9
    '
    'lblSubMessage
    '
    Me.lblSubMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblSubMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.lblSubMessage.Location = New System.Drawing.Point(17, 65)
    Me.lblSubMessage.Name = "lblSubMessage"
    Me.lblSubMessage.Size = New System.Drawing.Size(400, 25)
    Me.lblSubMessage.TabIndex = 8
    Me.lblSubMessage.Text = "Message2"
    Me.lblSubMessage.TextAlign = System.Drawing.ContentAlignment.BottomLeft
    '
    'btnCancel
    '
    Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnCancel.Location = New System.Drawing.Point(342, 129)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(75, 23)
    Me.btnCancel.TabIndex = 7
    Me.btnCancel.Text = "Cancel"
    Me.btnCancel.UseVisualStyleBackColor = True
    '
    'pbMainProgress
    '
    Me.pbMainProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.pbMainProgress.Location = New System.Drawing.Point(20, 41)
    Me.pbMainProgress.Name = "pbMainProgress"
    Me.pbMainProgress.Size = New System.Drawing.Size(397, 17)
    Me.pbMainProgress.TabIndex = 6
    '
    'lblMainMessage
    '
    Me.lblMainMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblMainMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
    Me.lblMainMessage.Location = New System.Drawing.Point(17, 9)
    Me.lblMainMessage.Name = "lblMainMessage"
    Me.lblMainMessage.Size = New System.Drawing.Size(400, 29)
    Me.lblMainMessage.TabIndex = 5
    Me.lblMainMessage.Text = "Message"
    Me.lblMainMessage.TextAlign = System.Drawing.ContentAlignment.BottomLeft
    '
    'frmSwProgressForm
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(434, 160)
    Me.ControlBox = False
    Me.Controls.Add(Me.pbSubProgress)
    Me.Controls.Add(Me.lblSubMessage)
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.pbMainProgress)
    Me.Controls.Add(Me.lblMainMessage)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmSwProgressForm"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "frmSwProgressForm"
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents pbSubProgress As System.Windows.Forms.ProgressBar
  Friend WithEvents lblSubMessage As System.Windows.Forms.Label
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents pbMainProgress As System.Windows.Forms.ProgressBar
  Friend WithEvents lblMainMessage As System.Windows.Forms.Label
End Class
End Namespace
