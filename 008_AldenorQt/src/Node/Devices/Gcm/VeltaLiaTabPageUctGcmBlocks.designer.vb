Namespace Node.Devices.Gcm
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctGcmBlocks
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
        Me.lblDescription = New System.Windows.Forms.Label
        Me.btnOpenBlockDatabaseWizard = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.Location = New System.Drawing.Point(3, 17)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(388, 94)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.Text = "You can upload, review and manipulate a database of the GCM's programming blocks " & _
            "for advanced features."
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnOpenBlockDatabaseWizard
        '
        Me.btnOpenBlockDatabaseWizard.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnOpenBlockDatabaseWizard.Location = New System.Drawing.Point(94, 114)
        Me.btnOpenBlockDatabaseWizard.Name = "btnOpenBlockDatabaseWizard"
        Me.btnOpenBlockDatabaseWizard.Size = New System.Drawing.Size(206, 23)
        Me.btnOpenBlockDatabaseWizard.TabIndex = 1
        Me.btnOpenBlockDatabaseWizard.Text = "Open GCM Block Database Wizard"
        Me.btnOpenBlockDatabaseWizard.UseVisualStyleBackColor = True
        '
        'VeltaLiaTabPageUctGcmBlocks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.btnOpenBlockDatabaseWizard)
        Me.Controls.Add(Me.lblDescription)
        Me.Name = "VeltaLiaTabPageUctGcmBlocks"
        Me.Size = New System.Drawing.Size(394, 178)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents btnOpenBlockDatabaseWizard As System.Windows.Forms.Button

End Class
End Namespace
