<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSaveProject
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
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.btnSaveLocal = New System.Windows.Forms.Button()
        Me.btnSaveNetwork = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnNoSave = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(22, 13)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(57, 13)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "Message"
        '
        'btnSaveLocal
        '
        Me.btnSaveLocal.Location = New System.Drawing.Point(12, 52)
        Me.btnSaveLocal.Name = "btnSaveLocal"
        Me.btnSaveLocal.Size = New System.Drawing.Size(94, 23)
        Me.btnSaveLocal.TabIndex = 1
        Me.btnSaveLocal.Text = "Save Local Only"
        Me.btnSaveLocal.UseVisualStyleBackColor = True
        '
        'btnSaveNetwork
        '
        Me.btnSaveNetwork.Location = New System.Drawing.Point(12, 86)
        Me.btnSaveNetwork.Name = "btnSaveNetwork"
        Me.btnSaveNetwork.Size = New System.Drawing.Size(102, 23)
        Me.btnSaveNetwork.TabIndex = 2
        Me.btnSaveNetwork.Text = "Save To Network"
        Me.btnSaveNetwork.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(149, 86)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnNoSave
        '
        Me.btnNoSave.Location = New System.Drawing.Point(149, 52)
        Me.btnNoSave.Name = "btnNoSave"
        Me.btnNoSave.Size = New System.Drawing.Size(81, 23)
        Me.btnNoSave.TabIndex = 4
        Me.btnNoSave.Text = "Do Not Save"
        Me.btnNoSave.UseVisualStyleBackColor = True
        '
        'frmSaveProject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(304, 123)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnNoSave)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSaveNetwork)
        Me.Controls.Add(Me.btnSaveLocal)
        Me.Controls.Add(Me.lblMessage)
        Me.Name = "frmSaveProject"
        Me.Text = "Save Project"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents btnSaveLocal As System.Windows.Forms.Button
    Friend WithEvents btnSaveNetwork As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnNoSave As System.Windows.Forms.Button
End Class
