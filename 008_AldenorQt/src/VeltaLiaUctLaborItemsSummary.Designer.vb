<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaUctLaborItemsSummary
    Inherits System.Windows.Forms.UserControl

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
    Me.dgvLaborItemsSummary = New System.Windows.Forms.DataGridView()
    CType(Me.dgvLaborItemsSummary, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'dgvLaborItemsSummary
    '
    Me.dgvLaborItemsSummary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dgvLaborItemsSummary.Dock = System.Windows.Forms.DockStyle.Fill
    Me.dgvLaborItemsSummary.Location = New System.Drawing.Point(0, 0)
    Me.dgvLaborItemsSummary.Name = "dgvLaborItemsSummary"
    Me.dgvLaborItemsSummary.Size = New System.Drawing.Size(312, 359)
    Me.dgvLaborItemsSummary.TabIndex = 0
    '
    'VeltaLiaUctLaborItemsSummary
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.dgvLaborItemsSummary)
    Me.Name = "VeltaLiaUctLaborItemsSummary"
    Me.Size = New System.Drawing.Size(312, 359)
    CType(Me.dgvLaborItemsSummary, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents dgvLaborItemsSummary As System.Windows.Forms.DataGridView

End Class
