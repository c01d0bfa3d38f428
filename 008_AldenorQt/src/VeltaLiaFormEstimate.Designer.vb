<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormEstimate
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
        Me.tcEstimateInfo = New System.Windows.Forms.TabControl
        Me.tbpLabor = New System.Windows.Forms.TabPage
        Me.cbxLaborFieldTypes = New System.Windows.Forms.ComboBox
        Me.grpPointLaborFactors = New System.Windows.Forms.GroupBox
        Me.dgvPointLaborFactors = New System.Windows.Forms.DataGridView
        Me.grpLaborRates = New System.Windows.Forms.GroupBox
        Me.dgvLaborRates = New System.Windows.Forms.DataGridView
        Me.tcEstimateInfo.SuspendLayout()
        Me.tbpLabor.SuspendLayout()
        Me.grpPointLaborFactors.SuspendLayout()
        CType(Me.dgvPointLaborFactors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpLaborRates.SuspendLayout()
        CType(Me.dgvLaborRates, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tcEstimateInfo
        '
        Me.tcEstimateInfo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcEstimateInfo.Controls.Add(Me.tbpLabor)
        Me.tcEstimateInfo.Location = New System.Drawing.Point(12, 12)
        Me.tcEstimateInfo.Name = "tcEstimateInfo"
        Me.tcEstimateInfo.SelectedIndex = 0
        Me.tcEstimateInfo.Size = New System.Drawing.Size(864, 498)
        Me.tcEstimateInfo.TabIndex = 3
        '
        'tbpLabor
        '
        Me.tbpLabor.Controls.Add(Me.cbxLaborFieldTypes)
        Me.tbpLabor.Controls.Add(Me.grpPointLaborFactors)
        Me.tbpLabor.Controls.Add(Me.grpLaborRates)
        Me.tbpLabor.Location = New System.Drawing.Point(4, 22)
        Me.tbpLabor.Name = "tbpLabor"
        Me.tbpLabor.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpLabor.Size = New System.Drawing.Size(856, 472)
        Me.tbpLabor.TabIndex = 3
        Me.tbpLabor.Text = "Labor"
        Me.tbpLabor.UseVisualStyleBackColor = True
        '
        'cbxLaborFieldTypes
        '
        Me.cbxLaborFieldTypes.FormattingEnabled = True
        Me.cbxLaborFieldTypes.Location = New System.Drawing.Point(686, 6)
        Me.cbxLaborFieldTypes.Name = "cbxLaborFieldTypes"
        Me.cbxLaborFieldTypes.Size = New System.Drawing.Size(153, 21)
        Me.cbxLaborFieldTypes.TabIndex = 2
        '
        'grpPointLaborFactors
        '
        Me.grpPointLaborFactors.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPointLaborFactors.Controls.Add(Me.dgvPointLaborFactors)
        Me.grpPointLaborFactors.Location = New System.Drawing.Point(19, 283)
        Me.grpPointLaborFactors.Name = "grpPointLaborFactors"
        Me.grpPointLaborFactors.Size = New System.Drawing.Size(820, 183)
        Me.grpPointLaborFactors.TabIndex = 1
        Me.grpPointLaborFactors.TabStop = False
        Me.grpPointLaborFactors.Text = "Labor Hours By Point Type"
        '
        'dgvPointLaborFactors
        '
        Me.dgvPointLaborFactors.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvPointLaborFactors.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPointLaborFactors.Location = New System.Drawing.Point(12, 19)
        Me.dgvPointLaborFactors.Name = "dgvPointLaborFactors"
        Me.dgvPointLaborFactors.Size = New System.Drawing.Size(808, 158)
        Me.dgvPointLaborFactors.TabIndex = 0
        '
        'grpLaborRates
        '
        Me.grpLaborRates.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpLaborRates.Controls.Add(Me.dgvLaborRates)
        Me.grpLaborRates.Location = New System.Drawing.Point(19, 25)
        Me.grpLaborRates.Name = "grpLaborRates"
        Me.grpLaborRates.Size = New System.Drawing.Size(820, 252)
        Me.grpLaborRates.TabIndex = 0
        Me.grpLaborRates.TabStop = False
        Me.grpLaborRates.Text = "Labor Rates"
        '
        'dgvLaborRates
        '
        Me.dgvLaborRates.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvLaborRates.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLaborRates.Location = New System.Drawing.Point(12, 19)
        Me.dgvLaborRates.Name = "dgvLaborRates"
        Me.dgvLaborRates.Size = New System.Drawing.Size(808, 227)
        Me.dgvLaborRates.TabIndex = 0
        '
        'VeltaLiaFormEstimate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(888, 522)
        Me.Controls.Add(Me.tcEstimateInfo)
        Me.Name = "VeltaLiaFormEstimate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Estimate"
        Me.tcEstimateInfo.ResumeLayout(False)
        Me.tbpLabor.ResumeLayout(False)
        Me.grpPointLaborFactors.ResumeLayout(False)
        CType(Me.dgvPointLaborFactors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLaborRates.ResumeLayout(False)
        CType(Me.dgvLaborRates, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tcEstimateInfo As System.Windows.Forms.TabControl
    Friend WithEvents tbpLabor As System.Windows.Forms.TabPage
    Friend WithEvents grpLaborRates As System.Windows.Forms.GroupBox
    Friend WithEvents dgvLaborRates As System.Windows.Forms.DataGridView
    Friend WithEvents grpPointLaborFactors As System.Windows.Forms.GroupBox
    Friend WithEvents dgvPointLaborFactors As System.Windows.Forms.DataGridView
    Friend WithEvents cbxLaborFieldTypes As System.Windows.Forms.ComboBox
End Class
