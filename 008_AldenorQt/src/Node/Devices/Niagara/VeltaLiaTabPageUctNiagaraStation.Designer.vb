Namespace Node.Devices.Niagara
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctNiagaraStation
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
        Me.btnOpenNiagaraWizard = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnOpenNiagaraWizard
        '
        Me.btnOpenNiagaraWizard.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnOpenNiagaraWizard.Location = New System.Drawing.Point(78, 236)
        Me.btnOpenNiagaraWizard.Name = "btnOpenNiagaraWizard"
        Me.btnOpenNiagaraWizard.Size = New System.Drawing.Size(177, 23)
        Me.btnOpenNiagaraWizard.TabIndex = 3
        Me.btnOpenNiagaraWizard.Text = "Open Niagara Station Wizard"
        Me.btnOpenNiagaraWizard.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(3, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(326, 94)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "You can import the Station's config.xml File to import the Devices and other advan" & _
            "ced features"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'VeltaLiaTabPageUctNiagaraStation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnOpenNiagaraWizard)
        Me.Controls.Add(Me.Label1)
        Me.Name = "VeltaLiaTabPageUctNiagaraStation"
        Me.Size = New System.Drawing.Size(332, 398)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOpenNiagaraWizard As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
End Namespace
