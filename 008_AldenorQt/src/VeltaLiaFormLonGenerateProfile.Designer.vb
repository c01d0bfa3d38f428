<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormLonGenerateProfile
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
    Me.Label1 = New System.Windows.Forms.Label
    Me.grpGenerateFromNiagaraStation = New System.Windows.Forms.GroupBox
    Me.btnGenerateFromNiagaraShadowObject = New System.Windows.Forms.Button
    Me.txtShadowObjectClass = New System.Windows.Forms.TextBox
    Me.Label2 = New System.Windows.Forms.Label
    Me.txtShadowObjectSwid = New System.Windows.Forms.TextBox
    Me.grpGenerateFromNiagaraStation.SuspendLayout()
    Me.SuspendLayout()
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(6, 31)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(130, 13)
    Me.Label1.TabIndex = 0
    Me.Label1.Text = "Lon Shadow Object Swid:"
    '
    'grpGenerateFromNiagaraStation
    '
    Me.grpGenerateFromNiagaraStation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.grpGenerateFromNiagaraStation.Controls.Add(Me.btnGenerateFromNiagaraShadowObject)
    Me.grpGenerateFromNiagaraStation.Controls.Add(Me.txtShadowObjectClass)
    Me.grpGenerateFromNiagaraStation.Controls.Add(Me.Label2)
    Me.grpGenerateFromNiagaraStation.Controls.Add(Me.txtShadowObjectSwid)
    Me.grpGenerateFromNiagaraStation.Controls.Add(Me.Label1)
    Me.grpGenerateFromNiagaraStation.Location = New System.Drawing.Point(12, 12)
    Me.grpGenerateFromNiagaraStation.Name = "grpGenerateFromNiagaraStation"
    Me.grpGenerateFromNiagaraStation.Size = New System.Drawing.Size(576, 123)
    Me.grpGenerateFromNiagaraStation.TabIndex = 1
    Me.grpGenerateFromNiagaraStation.TabStop = False
    Me.grpGenerateFromNiagaraStation.Text = "Generate Lon Profile from Niagara Shadow Object"
    '
    'btnGenerateFromNiagaraShadowObject
    '
    Me.btnGenerateFromNiagaraShadowObject.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnGenerateFromNiagaraShadowObject.Enabled = False
    Me.btnGenerateFromNiagaraShadowObject.Location = New System.Drawing.Point(445, 94)
    Me.btnGenerateFromNiagaraShadowObject.Name = "btnGenerateFromNiagaraShadowObject"
    Me.btnGenerateFromNiagaraShadowObject.Size = New System.Drawing.Size(125, 23)
    Me.btnGenerateFromNiagaraShadowObject.TabIndex = 4
    Me.btnGenerateFromNiagaraShadowObject.Text = "Generate Lon Profile"
    Me.btnGenerateFromNiagaraShadowObject.UseVisualStyleBackColor = True
    '
    'txtShadowObjectClass
    '
    Me.txtShadowObjectClass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtShadowObjectClass.Location = New System.Drawing.Point(142, 54)
    Me.txtShadowObjectClass.Name = "txtShadowObjectClass"
    Me.txtShadowObjectClass.ReadOnly = True
    Me.txtShadowObjectClass.Size = New System.Drawing.Size(428, 20)
    Me.txtShadowObjectClass.TabIndex = 3
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(6, 57)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(132, 13)
    Me.Label2.TabIndex = 2
    Me.Label2.Text = "Lon Shadow Object Class:"
    '
    'txtShadowObjectSwid
    '
    Me.txtShadowObjectSwid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.txtShadowObjectSwid.Location = New System.Drawing.Point(142, 28)
    Me.txtShadowObjectSwid.Name = "txtShadowObjectSwid"
    Me.txtShadowObjectSwid.ReadOnly = True
    Me.txtShadowObjectSwid.Size = New System.Drawing.Size(428, 20)
    Me.txtShadowObjectSwid.TabIndex = 1
    '
    'VeltaLiaFormLonGenerateProfile
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(600, 150)
    Me.Controls.Add(Me.grpGenerateFromNiagaraStation)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.Name = "VeltaLiaFormLonGenerateProfile"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Generate Lon Profile"
    Me.grpGenerateFromNiagaraStation.ResumeLayout(False)
    Me.grpGenerateFromNiagaraStation.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents grpGenerateFromNiagaraStation As System.Windows.Forms.GroupBox
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents txtShadowObjectSwid As System.Windows.Forms.TextBox
  Friend WithEvents txtShadowObjectClass As System.Windows.Forms.TextBox
  Friend WithEvents btnGenerateFromNiagaraShadowObject As System.Windows.Forms.Button
End Class
