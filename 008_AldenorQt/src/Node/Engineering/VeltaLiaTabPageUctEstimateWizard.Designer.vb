Namespace Node.Engineering
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctEstimateWizard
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
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.btnOpenEstimateWizard = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblDescription
        '
        Me.lblDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescription.Location = New System.Drawing.Point(3, 54)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(388, 94)
        Me.lblDescription.TabIndex = 0
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnOpenEstimateWizard
        '
        Me.btnOpenEstimateWizard.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnOpenEstimateWizard.Location = New System.Drawing.Point(126, 12)
        Me.btnOpenEstimateWizard.Name = "btnOpenEstimateWizard"
        Me.btnOpenEstimateWizard.Size = New System.Drawing.Size(143, 23)
        Me.btnOpenEstimateWizard.TabIndex = 1
        Me.btnOpenEstimateWizard.Text = "Open Estimate Wizard"
        Me.btnOpenEstimateWizard.UseVisualStyleBackColor = True
        '
        'VeltaLiaTabPageUctEstimateWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.btnOpenEstimateWizard)
        Me.Controls.Add(Me.lblDescription)
        Me.Name = "VeltaLiaTabPageUctGcmBlocks"
        Me.Size = New System.Drawing.Size(394, 178)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents btnOpenEstimateWizard As System.Windows.Forms.Button

End Class
End Namespace
