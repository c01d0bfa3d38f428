<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaProgressForm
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
        Me.lblMainMessage = New System.Windows.Forms.Label
        Me.pbMainProgress = New System.Windows.Forms.ProgressBar
        Me.btnCancel = New System.Windows.Forms.Button
        Me.pbSubProgress = New System.Windows.Forms.ProgressBar
        Me.lblSubMessage = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblMainMessage
        '
        Me.lblMainMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMainMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblMainMessage.Location = New System.Drawing.Point(12, 9)
        Me.lblMainMessage.Name = "lblMessage"
        Me.lblMainMessage.Size = New System.Drawing.Size(400, 29)
        Me.lblMainMessage.TabIndex = 0
        Me.lblMainMessage.Text = "Message"
        Me.lblMainMessage.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'pbMainProgress
        '
        Me.pbMainProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbMainProgress.Location = New System.Drawing.Point(15, 41)
        Me.pbMainProgress.Name = "pbProgress"
        Me.pbMainProgress.Size = New System.Drawing.Size(397, 17)
        Me.pbMainProgress.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(337, 129)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'pbSubProgress
        '
        Me.pbSubProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbSubProgress.Location = New System.Drawing.Point(15, 93)
        Me.pbSubProgress.Name = "pbSecondProgress"
        Me.pbSubProgress.Size = New System.Drawing.Size(397, 17)
        Me.pbSubProgress.TabIndex = 4
        '
        'lblSubMessage
        '
        Me.lblSubMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSubMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.lblSubMessage.Location = New System.Drawing.Point(12, 65)
        Me.lblSubMessage.Name = "lblMessage2"
        Me.lblSubMessage.Size = New System.Drawing.Size(400, 25)
        Me.lblSubMessage.TabIndex = 3
        Me.lblSubMessage.Text = "Message2"
        Me.lblSubMessage.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'VeltaLiaProgressForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 163)
        Me.ControlBox = False
        Me.Controls.Add(Me.pbSubProgress)
        Me.Controls.Add(Me.lblSubMessage)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.pbMainProgress)
        Me.Controls.Add(Me.lblMainMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "VeltaLiaProgressForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmProgress"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblMainMessage As System.Windows.Forms.Label
    Friend WithEvents pbMainProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pbSubProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lblSubMessage As System.Windows.Forms.Label
End Class
