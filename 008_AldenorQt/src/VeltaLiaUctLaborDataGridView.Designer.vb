<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaUctLaborDataGridView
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
        Me.dgvLaborFactors = New System.Windows.Forms.DataGridView()
        CType(Me.dgvLaborFactors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvLaborFactors
        '
        Me.dgvLaborFactors.AllowUserToAddRows = False
        Me.dgvLaborFactors.AllowUserToDeleteRows = False
        Me.dgvLaborFactors.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvLaborFactors.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLaborFactors.Location = New System.Drawing.Point(3, 3)
        Me.dgvLaborFactors.Name = "dgvLaborFactors"
        Me.dgvLaborFactors.Size = New System.Drawing.Size(534, 401)
        Me.dgvLaborFactors.TabIndex = 1
        '
        'VeltaLiaUctLaborDataGridView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.dgvLaborFactors)
        Me.Name = "VeltaLiaUctLaborDataGridView"
        Me.Size = New System.Drawing.Size(540, 407)
        CType(Me.dgvLaborFactors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvLaborFactors As System.Windows.Forms.DataGridView

End Class
