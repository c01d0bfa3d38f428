<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmValveOptionsPreferredParts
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
        Me.lblHeading1 = New System.Windows.Forms.Label
        Me.dgvPreferredParts = New System.Windows.Forms.DataGridView
        Me.IsTopPart = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.MfgPartNumber = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Description = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.optActuators = New System.Windows.Forms.RadioButton
        Me.optValveBodies = New System.Windows.Forms.RadioButton
        Me.optValveAssemblies = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnCheckHighlightedParts = New System.Windows.Forms.Button
        Me.btnUncheckHighlightedParts = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.btnExport = New System.Windows.Forms.Button
        CType(Me.dgvPreferredParts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblHeading1
        '
        Me.lblHeading1.AutoSize = True
        Me.lblHeading1.Location = New System.Drawing.Point(12, 9)
        Me.lblHeading1.Name = "lblHeading1"
        Me.lblHeading1.Size = New System.Drawing.Size(412, 13)
        Me.lblHeading1.TabIndex = 8
        Me.lblHeading1.Text = "Check the parts to show when the ""Show Only Preferred Parts"" checkbox is selected."
        '
        'dgvPreferredParts
        '
        Me.dgvPreferredParts.AllowUserToAddRows = False
        Me.dgvPreferredParts.AllowUserToDeleteRows = False
        Me.dgvPreferredParts.AllowUserToResizeColumns = False
        Me.dgvPreferredParts.AllowUserToResizeRows = False
        Me.dgvPreferredParts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvPreferredParts.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvPreferredParts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPreferredParts.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.IsTopPart, Me.MfgPartNumber, Me.Description})
        Me.dgvPreferredParts.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvPreferredParts.Location = New System.Drawing.Point(12, 90)
        Me.dgvPreferredParts.Name = "dgvPreferredParts"
        Me.dgvPreferredParts.RowHeadersVisible = False
        Me.dgvPreferredParts.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvPreferredParts.Size = New System.Drawing.Size(617, 322)
        Me.dgvPreferredParts.TabIndex = 5
        '
        'IsTopPart
        '
        Me.IsTopPart.DataPropertyName = "IsTopPart"
        Me.IsTopPart.HeaderText = "Preferred"
        Me.IsTopPart.Name = "IsTopPart"
        Me.IsTopPart.Width = 75
        '
        'MfgPartNumber
        '
        Me.MfgPartNumber.DataPropertyName = "MfgPartNumber"
        Me.MfgPartNumber.HeaderText = "Part Number"
        Me.MfgPartNumber.Name = "MfgPartNumber"
        Me.MfgPartNumber.ReadOnly = True
        Me.MfgPartNumber.Width = 150
        '
        'Description
        '
        Me.Description.DataPropertyName = "Description"
        Me.Description.HeaderText = "Description"
        Me.Description.Name = "Description"
        Me.Description.ReadOnly = True
        Me.Description.Width = 200
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(451, 418)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(86, 23)
        Me.btnOK.TabIndex = 11
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(543, 418)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(86, 23)
        Me.btnCancel.TabIndex = 10
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'optActuators
        '
        Me.optActuators.AutoSize = True
        Me.optActuators.Location = New System.Drawing.Point(105, 67)
        Me.optActuators.Name = "optActuators"
        Me.optActuators.Size = New System.Drawing.Size(70, 17)
        Me.optActuators.TabIndex = 12
        Me.optActuators.Text = "Actuators"
        Me.optActuators.UseVisualStyleBackColor = True
        '
        'optValveBodies
        '
        Me.optValveBodies.AutoSize = True
        Me.optValveBodies.Checked = True
        Me.optValveBodies.Location = New System.Drawing.Point(12, 67)
        Me.optValveBodies.Name = "optValveBodies"
        Me.optValveBodies.Size = New System.Drawing.Size(87, 17)
        Me.optValveBodies.TabIndex = 13
        Me.optValveBodies.TabStop = True
        Me.optValveBodies.Text = "Valve Bodies"
        Me.optValveBodies.UseVisualStyleBackColor = True
        '
        'optValveAssemblies
        '
        Me.optValveAssemblies.AutoSize = True
        Me.optValveAssemblies.Location = New System.Drawing.Point(181, 67)
        Me.optValveAssemblies.Name = "optValveAssemblies"
        Me.optValveAssemblies.Size = New System.Drawing.Size(107, 17)
        Me.optValveAssemblies.TabIndex = 14
        Me.optValveAssemblies.Text = "Valve Assemblies"
        Me.optValveAssemblies.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(402, 38)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "To select a range of parts, hold down Shift or Control and click on the Part Numb" & _
            "er to highlight the parts, then click the ""Check Highlighted Parts"" button."
        '
        'btnCheckHighlightedParts
        '
        Me.btnCheckHighlightedParts.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCheckHighlightedParts.Location = New System.Drawing.Point(12, 418)
        Me.btnCheckHighlightedParts.Name = "btnCheckHighlightedParts"
        Me.btnCheckHighlightedParts.Size = New System.Drawing.Size(135, 23)
        Me.btnCheckHighlightedParts.TabIndex = 16
        Me.btnCheckHighlightedParts.Text = "Check Highlighted Parts"
        Me.btnCheckHighlightedParts.UseVisualStyleBackColor = True
        '
        'btnUncheckHighlightedParts
        '
        Me.btnUncheckHighlightedParts.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUncheckHighlightedParts.Location = New System.Drawing.Point(153, 418)
        Me.btnUncheckHighlightedParts.Name = "btnUncheckHighlightedParts"
        Me.btnUncheckHighlightedParts.Size = New System.Drawing.Size(152, 23)
        Me.btnUncheckHighlightedParts.TabIndex = 17
        Me.btnUncheckHighlightedParts.Text = "Uncheck Highlighted Parts"
        Me.btnUncheckHighlightedParts.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImport.Location = New System.Drawing.Point(534, 12)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(95, 23)
        Me.btnImport.TabIndex = 18
        Me.btnImport.Text = "Import Part List"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExport.Location = New System.Drawing.Point(534, 41)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(95, 23)
        Me.btnExport.TabIndex = 19
        Me.btnExport.Text = "Export Part List"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'frmValveOptionsPreferredParts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(641, 453)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnUncheckHighlightedParts)
        Me.Controls.Add(Me.btnCheckHighlightedParts)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.optValveAssemblies)
        Me.Controls.Add(Me.optValveBodies)
        Me.Controls.Add(Me.optActuators)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblHeading1)
        Me.Controls.Add(Me.dgvPreferredParts)
        Me.MinimumSize = New System.Drawing.Size(649, 461)
        Me.Name = "frmValveOptionsPreferredParts"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit Preferred Parts List"
        CType(Me.dgvPreferredParts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblHeading1 As System.Windows.Forms.Label
    Friend WithEvents dgvPreferredParts As System.Windows.Forms.DataGridView
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents optActuators As System.Windows.Forms.RadioButton
    Friend WithEvents optValveBodies As System.Windows.Forms.RadioButton
    Friend WithEvents optValveAssemblies As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnCheckHighlightedParts As System.Windows.Forms.Button
    Friend WithEvents btnUncheckHighlightedParts As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents IsTopPart As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents MfgPartNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Description As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
