<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaUctPointsSummary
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
        Me.dgvPointsSummary = New System.Windows.Forms.DataGridView
        CType(Me.dgvPointsSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvPointsSummary
        '
        Me.dgvPointsSummary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPointsSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvPointsSummary.Location = New System.Drawing.Point(0, 0)
        Me.dgvPointsSummary.Name = "dgvPointsSummary"
        Me.dgvPointsSummary.Size = New System.Drawing.Size(293, 258)
        Me.dgvPointsSummary.TabIndex = 0
        '
        'VeltaLiaUctPointsSummary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.dgvPointsSummary)
        Me.Name = "VeltaLiaUctPointsSummary"
        Me.Size = New System.Drawing.Size(293, 258)
        CType(Me.dgvPointsSummary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvPointsSummary As System.Windows.Forms.DataGridView

End Class
