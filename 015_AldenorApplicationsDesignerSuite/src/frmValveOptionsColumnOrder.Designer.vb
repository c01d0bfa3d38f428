<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmValveOptionsColumnOrder
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.btnResetColumns = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnMoveDown = New System.Windows.Forms.Button
        Me.btnMoveUp = New System.Windows.Forms.Button
        Me.dgvColumnOrder = New System.Windows.Forms.DataGridView
        Me.ColumnName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ValveBodies = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.Actuators = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.ValveAssemblies = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        CType(Me.dgvColumnOrder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnResetColumns
        '
        Me.btnResetColumns.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnResetColumns.Location = New System.Drawing.Point(445, 113)
        Me.btnResetColumns.Name = "btnResetColumns"
        Me.btnResetColumns.Size = New System.Drawing.Size(106, 23)
        Me.btnResetColumns.TabIndex = 9
        Me.btnResetColumns.Text = "Reset Columns"
        Me.btnResetColumns.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(388, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Select the Columns to Display.  Use the Arrow Keys to Change the Display Order."
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Enabled = False
        Me.btnMoveDown.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnMoveDown.Location = New System.Drawing.Point(440, 214)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(23, 23)
        Me.btnMoveDown.TabIndex = 7
        Me.btnMoveDown.Text = "v"
        Me.btnMoveDown.UseVisualStyleBackColor = True
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Enabled = False
        Me.btnMoveUp.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnMoveUp.Location = New System.Drawing.Point(440, 185)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(23, 23)
        Me.btnMoveUp.TabIndex = 6
        Me.btnMoveUp.Text = "^"
        Me.btnMoveUp.UseVisualStyleBackColor = True
        '
        'dgvColumnOrder
        '
        Me.dgvColumnOrder.AllowUserToAddRows = False
        Me.dgvColumnOrder.AllowUserToDeleteRows = False
        Me.dgvColumnOrder.AllowUserToResizeColumns = False
        Me.dgvColumnOrder.AllowUserToResizeRows = False
        Me.dgvColumnOrder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvColumnOrder.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvColumnOrder.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvColumnOrder.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnName, Me.ValveBodies, Me.Actuators, Me.ValveAssemblies})
        Me.dgvColumnOrder.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvColumnOrder.Location = New System.Drawing.Point(15, 34)
        Me.dgvColumnOrder.MultiSelect = False
        Me.dgvColumnOrder.Name = "dgvColumnOrder"
        Me.dgvColumnOrder.RowHeadersVisible = False
        Me.dgvColumnOrder.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvColumnOrder.Size = New System.Drawing.Size(419, 386)
        Me.dgvColumnOrder.TabIndex = 5
        '
        'ColumnName
        '
        Me.ColumnName.DataPropertyName = "ColumnName"
        Me.ColumnName.HeaderText = "Column Name"
        Me.ColumnName.Name = "ColumnName"
        Me.ColumnName.ReadOnly = True
        Me.ColumnName.Width = 150
        '
        'ValveBodies
        '
        Me.ValveBodies.DataPropertyName = "ValveBodies"
        Me.ValveBodies.HeaderText = "Valve Bodies"
        Me.ValveBodies.Name = "ValveBodies"
        Me.ValveBodies.Width = 80
        '
        'Actuators
        '
        Me.Actuators.DataPropertyName = "Actuators"
        Me.Actuators.HeaderText = "Actuators"
        Me.Actuators.Name = "Actuators"
        Me.Actuators.Width = 80
        '
        'ValveAssemblies
        '
        Me.ValveAssemblies.DataPropertyName = "ValveAssemblies"
        Me.ValveAssemblies.HeaderText = "Assemblies"
        Me.ValveAssemblies.Name = "ValveAssemblies"
        Me.ValveAssemblies.Width = 80
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(445, 33)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(106, 23)
        Me.btnOK.TabIndex = 11
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(445, 63)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(106, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmValveOptionsColumnOrder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(563, 432)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnResetColumns)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnMoveDown)
        Me.Controls.Add(Me.btnMoveUp)
        Me.Controls.Add(Me.dgvColumnOrder)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximumSize = New System.Drawing.Size(569, 864)
        Me.MinimumSize = New System.Drawing.Size(569, 464)
        Me.Name = "frmOptionsColumnOrder"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit Column Display Order"
        CType(Me.dgvColumnOrder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnResetColumns As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents dgvColumnOrder As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ValveBodies As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Actuators As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ValveAssemblies As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
