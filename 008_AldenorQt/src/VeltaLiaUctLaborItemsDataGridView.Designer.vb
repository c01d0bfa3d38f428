<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaUctLaborItemsDataGridView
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
    Me.dgvLabor = New System.Windows.Forms.DataGridView()
    Me.colDelete = New System.Windows.Forms.DataGridViewButtonColumn()
    Me.dgcDescription = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.dgcNotTypical = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    CType(Me.dgvLabor, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'dgvLabor
    '
    Me.dgvLabor.AllowUserToAddRows = False
    Me.dgvLabor.AllowUserToDeleteRows = False
    Me.dgvLabor.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dgvLabor.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colDelete, Me.dgcDescription, Me.dgcNotTypical})
    Me.dgvLabor.Dock = System.Windows.Forms.DockStyle.Fill
    Me.dgvLabor.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
    Me.dgvLabor.Location = New System.Drawing.Point(0, 0)
    Me.dgvLabor.Name = "dgvLabor"
    Me.dgvLabor.RowHeadersVisible = False
    Me.dgvLabor.Size = New System.Drawing.Size(675, 230)
    Me.dgvLabor.TabIndex = 0
    '
    'colDelete
    '
    Me.colDelete.HeaderText = ""
    Me.colDelete.Name = "colDelete"
    Me.colDelete.Text = "Del"
    Me.colDelete.UseColumnTextForButtonValue = True
    '
    'dgcDescription
    '
    Me.dgcDescription.DataPropertyName = "Name"
    Me.dgcDescription.HeaderText = "Description"
    Me.dgcDescription.Name = "dgcDescription"
    '
    'dgcNotTypical
    '
    Me.dgcNotTypical.DataPropertyName = "IsNotTypical"
    Me.dgcNotTypical.HeaderText = "Not Typical"
    Me.dgcNotTypical.Name = "dgcNotTypical"
    '
    'VeltaLiaUctLaborItemsDataGridView
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.dgvLabor)
    Me.Name = "VeltaLiaUctLaborItemsDataGridView"
    Me.Size = New System.Drawing.Size(675, 230)
    CType(Me.dgvLabor, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents dgvLabor As System.Windows.Forms.DataGridView
  Friend WithEvents colDelete As System.Windows.Forms.DataGridViewButtonColumn
  Friend WithEvents dgcDescription As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents dgcNotTypical As System.Windows.Forms.DataGridViewCheckBoxColumn

End Class
