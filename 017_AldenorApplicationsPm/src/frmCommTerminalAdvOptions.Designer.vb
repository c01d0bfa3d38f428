<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCommTerminalAdvOptions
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
        Me.grpShowPages = New System.Windows.Forms.GroupBox
        Me.chkShowTerminalLog = New System.Windows.Forms.CheckBox
        Me.chkShowHexDump = New System.Windows.Forms.CheckBox
        Me.chkShowActionLog = New System.Windows.Forms.CheckBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.grpShowPages.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpShowPages
        '
        Me.grpShowPages.Controls.Add(Me.chkShowTerminalLog)
        Me.grpShowPages.Controls.Add(Me.chkShowHexDump)
        Me.grpShowPages.Controls.Add(Me.chkShowActionLog)
        Me.grpShowPages.Location = New System.Drawing.Point(12, 12)
        Me.grpShowPages.Name = "grpShowPages"
        Me.grpShowPages.Size = New System.Drawing.Size(161, 93)
        Me.grpShowPages.TabIndex = 0
        Me.grpShowPages.TabStop = False
        Me.grpShowPages.Text = "Show the Following Pages"
        '
        'chkShowTerminalLog
        '
        Me.chkShowTerminalLog.AutoSize = True
        Me.chkShowTerminalLog.Location = New System.Drawing.Point(6, 65)
        Me.chkShowTerminalLog.Name = "chkShowTerminalLog"
        Me.chkShowTerminalLog.Size = New System.Drawing.Size(87, 17)
        Me.chkShowTerminalLog.TabIndex = 2
        Me.chkShowTerminalLog.Text = "Terminal Log"
        Me.chkShowTerminalLog.UseVisualStyleBackColor = True
        '
        'chkShowHexDump
        '
        Me.chkShowHexDump.AutoSize = True
        Me.chkShowHexDump.Location = New System.Drawing.Point(6, 42)
        Me.chkShowHexDump.Name = "chkShowHexDump"
        Me.chkShowHexDump.Size = New System.Drawing.Size(97, 17)
        Me.chkShowHexDump.TabIndex = 1
        Me.chkShowHexDump.Text = "Hex Dump Log"
        Me.chkShowHexDump.UseVisualStyleBackColor = True
        '
        'chkShowActionLog
        '
        Me.chkShowActionLog.AutoSize = True
        Me.chkShowActionLog.Location = New System.Drawing.Point(6, 19)
        Me.chkShowActionLog.Name = "chkShowActionLog"
        Me.chkShowActionLog.Size = New System.Drawing.Size(77, 17)
        Me.chkShowActionLog.TabIndex = 0
        Me.chkShowActionLog.Text = "Action Log"
        Me.chkShowActionLog.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(179, 42)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 24)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(179, 12)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 24)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmCommTerminalAdvOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(258, 118)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grpShowPages)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmCommTerminalAdvOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Advanced Options"
        Me.grpShowPages.ResumeLayout(False)
        Me.grpShowPages.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpShowPages As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowActionLog As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowTerminalLog As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowHexDump As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
