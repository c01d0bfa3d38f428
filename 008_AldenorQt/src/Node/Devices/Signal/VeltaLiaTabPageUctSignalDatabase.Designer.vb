Namespace Node.Devices.Signal
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctSignalDatabase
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnOpenSignalWizard = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(3, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(388, 94)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "You can upload and import the Signal Backup to make the Project Database and Scre" & _
            "ens available for review, manipulation and advanced features"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnOpenSignalWizard
        '
        Me.btnOpenSignalWizard.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnOpenSignalWizard.Location = New System.Drawing.Point(102, 114)
        Me.btnOpenSignalWizard.Name = "btnOpenSignalWizard"
        Me.btnOpenSignalWizard.Size = New System.Drawing.Size(190, 23)
        Me.btnOpenSignalWizard.TabIndex = 1
        Me.btnOpenSignalWizard.Text = "Open Signal Database Wizard"
        Me.btnOpenSignalWizard.UseVisualStyleBackColor = True
        '
        'VeltaLiaTabPageUctSignalDatabase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.btnOpenSignalWizard)
        Me.Controls.Add(Me.Label1)
        Me.Name = "VeltaLiaTabPageUctSignalDatabase"
        Me.Size = New System.Drawing.Size(394, 178)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnOpenSignalWizard As System.Windows.Forms.Button

End Class
End Namespace
