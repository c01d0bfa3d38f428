Namespace Node.Parts
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class VeltaLiaFormSetEstimateMultiplier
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
            Me.btnCancel = New System.Windows.Forms.Button
            Me.btnOK = New System.Windows.Forms.Button
            Me.nudMultiplier = New System.Windows.Forms.NumericUpDown
            Me.Label1 = New System.Windows.Forms.Label
            Me.chkApplyToChildSystems = New System.Windows.Forms.CheckBox
            CType(Me.nudMultiplier, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'btnCancel
            '
            Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnCancel.Location = New System.Drawing.Point(176, 68)
            Me.btnCancel.Name = "btnCancel"
            Me.btnCancel.Size = New System.Drawing.Size(75, 23)
            Me.btnCancel.TabIndex = 0
            Me.btnCancel.Text = "Cancel"
            Me.btnCancel.UseVisualStyleBackColor = True
            '
            'btnOK
            '
            Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnOK.Location = New System.Drawing.Point(95, 68)
            Me.btnOK.Name = "btnOK"
            Me.btnOK.Size = New System.Drawing.Size(75, 23)
            Me.btnOK.TabIndex = 1
            Me.btnOK.Text = "OK"
            Me.btnOK.UseVisualStyleBackColor = True
            '
            'nudMultiplier
            '
            Me.nudMultiplier.DecimalPlaces = 3
            Me.nudMultiplier.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
            Me.nudMultiplier.Location = New System.Drawing.Point(112, 7)
            Me.nudMultiplier.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
            Me.nudMultiplier.Name = "nudMultiplier"
            Me.nudMultiplier.Size = New System.Drawing.Size(87, 20)
            Me.nudMultiplier.TabIndex = 2
            Me.nudMultiplier.Value = New Decimal(New Integer() {5, 0, 0, 65536})
            '
            'Label1
            '
            Me.Label1.AutoSize = True
            Me.Label1.Location = New System.Drawing.Point(12, 9)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(94, 13)
            Me.Label1.TabIndex = 3
            Me.Label1.Text = "Estimate Multiplier:"
            '
            'chkApplyToChildSystems
            '
            Me.chkApplyToChildSystems.AutoSize = True
            Me.chkApplyToChildSystems.Location = New System.Drawing.Point(15, 33)
            Me.chkApplyToChildSystems.Name = "chkApplyToChildSystems"
            Me.chkApplyToChildSystems.Size = New System.Drawing.Size(132, 17)
            Me.chkApplyToChildSystems.TabIndex = 4
            Me.chkApplyToChildSystems.Text = "Apply to Child Systems"
            Me.chkApplyToChildSystems.UseVisualStyleBackColor = True
            '
            'VeltaLiaFormSetEstimateMultiplier
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(263, 103)
            Me.ControlBox = False
            Me.Controls.Add(Me.chkApplyToChildSystems)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.nudMultiplier)
            Me.Controls.Add(Me.btnOK)
            Me.Controls.Add(Me.btnCancel)
            Me.Name = "VeltaLiaFormSetEstimateMultiplier"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Set Estimate Multiplier"
            CType(Me.nudMultiplier, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents btnCancel As System.Windows.Forms.Button
        Friend WithEvents btnOK As System.Windows.Forms.Button
        Friend WithEvents nudMultiplier As System.Windows.Forms.NumericUpDown
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents chkApplyToChildSystems As System.Windows.Forms.CheckBox
    End Class
End Namespace
