<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCommTerminalAdminOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.chkCollectOnlyLabelBlocks = New System.Windows.Forms.CheckBox
        Me.btnProBlockUtilities = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(205, 39)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(205, 10)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'chkCollectOnlyLabelBlocks
        '
        Me.chkCollectOnlyLabelBlocks.AutoSize = True
        Me.chkCollectOnlyLabelBlocks.Location = New System.Drawing.Point(12, 10)
        Me.chkCollectOnlyLabelBlocks.Name = "chkCollectOnlyLabelBlocks"
        Me.chkCollectOnlyLabelBlocks.Size = New System.Drawing.Size(153, 17)
        Me.chkCollectOnlyLabelBlocks.TabIndex = 2
        Me.chkCollectOnlyLabelBlocks.Text = "Collect Only LABEL Blocks"
        Me.chkCollectOnlyLabelBlocks.UseVisualStyleBackColor = True
        '
        'btnProBlockUtilities
        '
        Me.btnProBlockUtilities.Location = New System.Drawing.Point(12, 39)
        Me.btnProBlockUtilities.Name = "btnProBlockUtilities"
        Me.btnProBlockUtilities.Size = New System.Drawing.Size(106, 23)
        Me.btnProBlockUtilities.TabIndex = 3
        Me.btnProBlockUtilities.Text = "ProBlock Utilities"
        Me.btnProBlockUtilities.UseVisualStyleBackColor = True
        '
        'frmCommTerminalAdminOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 73)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnProBlockUtilities)
        Me.Controls.Add(Me.chkCollectOnlyLabelBlocks)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmCommTerminalAdminOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Administrative Options"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents chkCollectOnlyLabelBlocks As System.Windows.Forms.CheckBox
    Friend WithEvents btnProBlockUtilities As System.Windows.Forms.Button
End Class
