<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctChildDevices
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
      Me.dgvDevices = New System.Windows.Forms.DataGridView
      CType(Me.dgvDevices, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'dgvDevices
      '
      Me.dgvDevices.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
      Me.dgvDevices.Dock = System.Windows.Forms.DockStyle.Fill
      Me.dgvDevices.Location = New System.Drawing.Point(0, 0)
      Me.dgvDevices.Name = "dgvDevices"
      Me.dgvDevices.Size = New System.Drawing.Size(330, 235)
      Me.dgvDevices.TabIndex = 0
      '
      'VeltaLiaTabPageUctChildDevices
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.Controls.Add(Me.dgvDevices)
      Me.Name = "VeltaLiaTabPageUctChildDevices"
      Me.Size = New System.Drawing.Size(330, 235)
      CType(Me.dgvDevices, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)

   End Sub
   Friend WithEvents dgvDevices As System.Windows.Forms.DataGridView

End Class
