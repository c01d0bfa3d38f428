Namespace Node.Parts
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormLaborTotals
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
        Me.dgvLaborTotals = New System.Windows.Forms.DataGridView()
        CType(Me.dgvLaborTotals, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvLaborTotals
        '
        Me.dgvLaborTotals.AllowUserToAddRows = False
        Me.dgvLaborTotals.AllowUserToDeleteRows = False
        Me.dgvLaborTotals.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvLaborTotals.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLaborTotals.Location = New System.Drawing.Point(12, 12)
        Me.dgvLaborTotals.Name = "dgvLaborTotals"
        Me.dgvLaborTotals.ReadOnly = True
        Me.dgvLaborTotals.Size = New System.Drawing.Size(491, 345)
        Me.dgvLaborTotals.TabIndex = 0
        '
        'VeltaLiaFormLaborTotals
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(515, 369)
        Me.Controls.Add(Me.dgvLaborTotals)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VeltaLiaFormLaborTotals"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Labor Totals"
        CType(Me.dgvLaborTotals, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvLaborTotals As System.Windows.Forms.DataGridView
End Class
End Namespace
