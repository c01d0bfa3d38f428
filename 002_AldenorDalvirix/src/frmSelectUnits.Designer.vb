<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectUnits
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
    Me.grpFlowUnits = New System.Windows.Forms.GroupBox
    Me.grpPressureUnits = New System.Windows.Forms.GroupBox
    Me.optMetersCubed = New System.Windows.Forms.RadioButton
    Me.optLitersPerSecond = New System.Windows.Forms.RadioButton
    Me.optBar = New System.Windows.Forms.RadioButton
    Me.optKpa = New System.Windows.Forms.RadioButton
    Me.btnOK = New System.Windows.Forms.Button
    Me.btnCancel = New System.Windows.Forms.Button
    Me.grpFlowUnits.SuspendLayout()
    Me.grpPressureUnits.SuspendLayout()
    Me.SuspendLayout()
    '
    'grpFlowUnits
    '
    Me.grpFlowUnits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.grpFlowUnits.Controls.Add(Me.optLitersPerSecond)
    Me.grpFlowUnits.Controls.Add(Me.optMetersCubed)
    Me.grpFlowUnits.Location = New System.Drawing.Point(12, 12)
    Me.grpFlowUnits.Name = "grpFlowUnits"
    Me.grpFlowUnits.Size = New System.Drawing.Size(181, 74)
    Me.grpFlowUnits.TabIndex = 0
    Me.grpFlowUnits.TabStop = False
    Me.grpFlowUnits.Text = "Flow"
    '
    'grpPressureUnits
    '
    Me.grpPressureUnits.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.grpPressureUnits.Controls.Add(Me.optBar)
    Me.grpPressureUnits.Controls.Add(Me.optKpa)
    Me.grpPressureUnits.Location = New System.Drawing.Point(12, 92)
    Me.grpPressureUnits.Name = "grpPressureUnits"
    Me.grpPressureUnits.Size = New System.Drawing.Size(181, 72)
    Me.grpPressureUnits.TabIndex = 1
    Me.grpPressureUnits.TabStop = False
    Me.grpPressureUnits.Text = "Pressure"
    '
    'optMetersCubed
    '
    Me.optMetersCubed.AutoSize = True
    Me.optMetersCubed.Location = New System.Drawing.Point(6, 19)
    Me.optMetersCubed.Name = "optMetersCubed"
    Me.optMetersCubed.Size = New System.Drawing.Size(50, 17)
    Me.optMetersCubed.TabIndex = 0
    Me.optMetersCubed.TabStop = True
    Me.optMetersCubed.Text = "m3/h"
    Me.optMetersCubed.UseVisualStyleBackColor = True
    '
    'optLitersPerSecond
    '
    Me.optLitersPerSecond.AutoSize = True
    Me.optLitersPerSecond.Location = New System.Drawing.Point(6, 42)
    Me.optLitersPerSecond.Name = "optLitersPerSecond"
    Me.optLitersPerSecond.Size = New System.Drawing.Size(37, 17)
    Me.optLitersPerSecond.TabIndex = 1
    Me.optLitersPerSecond.TabStop = True
    Me.optLitersPerSecond.Text = "l/s"
    Me.optLitersPerSecond.UseVisualStyleBackColor = True
    '
    'optBar
    '
    Me.optBar.AutoSize = True
    Me.optBar.Location = New System.Drawing.Point(6, 42)
    Me.optBar.Name = "optBar"
    Me.optBar.Size = New System.Drawing.Size(40, 17)
    Me.optBar.TabIndex = 3
    Me.optBar.TabStop = True
    Me.optBar.Text = "bar"
    Me.optBar.UseVisualStyleBackColor = True
    '
    'optKpa
    '
    Me.optKpa.AutoSize = True
    Me.optKpa.Location = New System.Drawing.Point(6, 19)
    Me.optKpa.Name = "optKpa"
    Me.optKpa.Size = New System.Drawing.Size(44, 17)
    Me.optKpa.TabIndex = 2
    Me.optKpa.TabStop = True
    Me.optKpa.Text = "kPa"
    Me.optKpa.UseVisualStyleBackColor = True
    '
    'btnOK
    '
    Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnOK.Location = New System.Drawing.Point(37, 170)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(75, 23)
    Me.btnOK.TabIndex = 2
    Me.btnOK.Text = "OK"
    Me.btnOK.UseVisualStyleBackColor = True
    '
    'btnCancel
    '
    Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnCancel.Location = New System.Drawing.Point(118, 170)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(75, 23)
    Me.btnCancel.TabIndex = 3
    Me.btnCancel.Text = "Cancel"
    Me.btnCancel.UseVisualStyleBackColor = True
    '
    'frmSelectUnits
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(205, 205)
    Me.ControlBox = False
    Me.Controls.Add(Me.btnCancel)
    Me.Controls.Add(Me.btnOK)
    Me.Controls.Add(Me.grpPressureUnits)
    Me.Controls.Add(Me.grpFlowUnits)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmSelectUnits"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Select Units"
    Me.grpFlowUnits.ResumeLayout(False)
    Me.grpFlowUnits.PerformLayout()
    Me.grpPressureUnits.ResumeLayout(False)
    Me.grpPressureUnits.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents grpFlowUnits As System.Windows.Forms.GroupBox
  Friend WithEvents optLitersPerSecond As System.Windows.Forms.RadioButton
  Friend WithEvents optMetersCubed As System.Windows.Forms.RadioButton
  Friend WithEvents grpPressureUnits As System.Windows.Forms.GroupBox
  Friend WithEvents optBar As System.Windows.Forms.RadioButton
  Friend WithEvents optKpa As System.Windows.Forms.RadioButton
  Friend WithEvents btnOK As System.Windows.Forms.Button
  Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
