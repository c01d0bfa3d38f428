<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRtfFileWindow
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rtfText = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'rtfText
        '
        Me.rtfText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfText.Location = New System.Drawing.Point(0, 0)
        Me.rtfText.Name = "rtfText"
        Me.rtfText.ReadOnly = True
        Me.rtfText.Size = New System.Drawing.Size(600, 450)
        Me.rtfText.TabIndex = 0
        '
        'frmRtfFileWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(600, 450)
        Me.Controls.Add(Me.rtfText)
        Me.Name = "frmRtfFileWindow"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rtfText As System.Windows.Forms.RichTextBox
End Class
