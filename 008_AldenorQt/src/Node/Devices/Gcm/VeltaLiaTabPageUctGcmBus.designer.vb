Namespace Node.Devices.Gcm
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctGcmBus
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
        Me.chkShowLcmBus = New System.Windows.Forms.CheckBox
        Me.chkShowAsdBus = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'chkShowLcmBus
        '
        Me.chkShowLcmBus.AutoSize = True
        Me.chkShowLcmBus.Checked = True
        Me.chkShowLcmBus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowLcmBus.Location = New System.Drawing.Point(22, 21)
        Me.chkShowLcmBus.Name = "chkShowLcmBus"
        Me.chkShowLcmBus.Size = New System.Drawing.Size(99, 17)
        Me.chkShowLcmBus.TabIndex = 0
        Me.chkShowLcmBus.Text = "Show LCM Bus"
        Me.chkShowLcmBus.UseVisualStyleBackColor = True
        '
        'chkShowAsdBus
        '
        Me.chkShowAsdBus.AutoSize = True
        Me.chkShowAsdBus.Checked = True
        Me.chkShowAsdBus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowAsdBus.Location = New System.Drawing.Point(22, 44)
        Me.chkShowAsdBus.Name = "chkShowAsdBus"
        Me.chkShowAsdBus.Size = New System.Drawing.Size(99, 17)
        Me.chkShowAsdBus.TabIndex = 1
        Me.chkShowAsdBus.Text = "Show ASD Bus"
        Me.chkShowAsdBus.UseVisualStyleBackColor = True
        '
        'VeltaLiaPropertyPageGcmBus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.chkShowAsdBus)
        Me.Controls.Add(Me.chkShowLcmBus)
        Me.Name = "VeltaLiaPropertyPageGcmBus"
        Me.Size = New System.Drawing.Size(308, 147)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkShowLcmBus As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowAsdBus As System.Windows.Forms.CheckBox

End Class
End Namespace
