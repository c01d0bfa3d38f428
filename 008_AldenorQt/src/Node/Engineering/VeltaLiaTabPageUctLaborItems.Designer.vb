Namespace Node.Engineering
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctLaborItems
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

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
		Me.scLabor = New System.Windows.Forms.SplitContainer
		Me.VeltaLiaBorderPanel1 = New Aldenor.Qt.VeltaLiaBorderPanel
		Me.uctLaborDgv = New Aldenor.Qt.VeltaLiaUctLaborItemsDataGridView
		Me.btnAddLaborItem = New System.Windows.Forms.Button
		Me.nudTypicalOf = New System.Windows.Forms.NumericUpDown
		Me.Label1 = New System.Windows.Forms.Label
		Me.VeltaLiaBorderPanel2 = New Aldenor.Qt.VeltaLiaBorderPanel
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.uctLaborSummary = New Aldenor.Qt.VeltaLiaUctLaborItemsSummary
		Me.scLabor.Panel1.SuspendLayout()
		Me.scLabor.Panel2.SuspendLayout()
		Me.scLabor.SuspendLayout()
		Me.VeltaLiaBorderPanel1.SuspendLayout()
		CType(Me.nudTypicalOf, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.VeltaLiaBorderPanel2.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'
		'scLabor
		'
		Me.scLabor.Dock = System.Windows.Forms.DockStyle.Fill
		Me.scLabor.Location = New System.Drawing.Point(0, 0)
		Me.scLabor.Name = "scLabor"
		Me.scLabor.Orientation = System.Windows.Forms.Orientation.Horizontal
		'
		'scLabor.Panel1
		'
		Me.scLabor.Panel1.Controls.Add(Me.VeltaLiaBorderPanel1)
		'
		'scLabor.Panel2
		'
		Me.scLabor.Panel2.Controls.Add(Me.VeltaLiaBorderPanel2)
		Me.scLabor.Size = New System.Drawing.Size(669, 604)
		Me.scLabor.SplitterDistance = 287
		Me.scLabor.TabIndex = 0
		'
		'VeltaLiaBorderPanel1
		'
		Me.VeltaLiaBorderPanel1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
		Me.VeltaLiaBorderPanel1.Controls.Add(Me.uctLaborDgv)
		Me.VeltaLiaBorderPanel1.Controls.Add(Me.btnAddLaborItem)
		Me.VeltaLiaBorderPanel1.Controls.Add(Me.nudTypicalOf)
		Me.VeltaLiaBorderPanel1.Controls.Add(Me.Label1)
		Me.VeltaLiaBorderPanel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.VeltaLiaBorderPanel1.Location = New System.Drawing.Point(0, 0)
		Me.VeltaLiaBorderPanel1.Name = "VeltaLiaBorderPanel1"
		Me.VeltaLiaBorderPanel1.Size = New System.Drawing.Size(669, 287)
		Me.VeltaLiaBorderPanel1.TabIndex = 0
		'
		'uctLaborDgv
		'
		Me.uctLaborDgv.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.uctLaborDgv.EngineeringNode = Nothing
		Me.uctLaborDgv.Location = New System.Drawing.Point(3, 29)
		Me.uctLaborDgv.Name = "uctLaborDgv"
		Me.uctLaborDgv.Size = New System.Drawing.Size(663, 225)
		Me.uctLaborDgv.TabIndex = 10
		'
		'btnAddLaborItem
		'
		Me.btnAddLaborItem.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.btnAddLaborItem.Location = New System.Drawing.Point(3, 260)
		Me.btnAddLaborItem.Name = "btnAddLaborItem"
		Me.btnAddLaborItem.Size = New System.Drawing.Size(98, 23)
		Me.btnAddLaborItem.TabIndex = 9
		Me.btnAddLaborItem.Text = "Add Labor Item"
		Me.btnAddLaborItem.UseVisualStyleBackColor = True
		'
		'nudTypicalOf
		'
		Me.nudTypicalOf.Location = New System.Drawing.Point(71, 3)
		Me.nudTypicalOf.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
		Me.nudTypicalOf.Name = "nudTypicalOf"
		Me.nudTypicalOf.Size = New System.Drawing.Size(62, 20)
		Me.nudTypicalOf.TabIndex = 7
		Me.nudTypicalOf.Value = New Decimal(New Integer() {1, 0, 0, 0})
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(7, 5)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(58, 13)
		Me.Label1.TabIndex = 6
		Me.Label1.Text = "Typical Of:"
		'
		'VeltaLiaBorderPanel2
		'
		Me.VeltaLiaBorderPanel2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
		Me.VeltaLiaBorderPanel2.Controls.Add(Me.GroupBox1)
		Me.VeltaLiaBorderPanel2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.VeltaLiaBorderPanel2.Location = New System.Drawing.Point(0, 0)
		Me.VeltaLiaBorderPanel2.Name = "VeltaLiaBorderPanel2"
		Me.VeltaLiaBorderPanel2.Size = New System.Drawing.Size(669, 313)
		Me.VeltaLiaBorderPanel2.TabIndex = 0
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.uctLaborSummary)
		Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(254, 287)
		Me.GroupBox1.TabIndex = 1
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Labor Hour Summary"
		'
		'uctLaborSummary
		'
		Me.uctLaborSummary.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.uctLaborSummary.EngineeringNode = Nothing
		Me.uctLaborSummary.IncludeChildren = False
		Me.uctLaborSummary.Location = New System.Drawing.Point(6, 34)
		Me.uctLaborSummary.Name = "uctLaborSummary"
		Me.uctLaborSummary.Size = New System.Drawing.Size(242, 247)
		Me.uctLaborSummary.TabIndex = 0
		'
		'VeltaLiaTabPageUctLaborItems
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.scLabor)
		Me.Name = "VeltaLiaTabPageUctLaborItems"
		Me.Size = New System.Drawing.Size(669, 604)
		Me.scLabor.Panel1.ResumeLayout(False)
		Me.scLabor.Panel2.ResumeLayout(False)
		Me.scLabor.ResumeLayout(False)
		Me.VeltaLiaBorderPanel1.ResumeLayout(False)
		Me.VeltaLiaBorderPanel1.PerformLayout()
		CType(Me.nudTypicalOf, System.ComponentModel.ISupportInitialize).EndInit()
		Me.VeltaLiaBorderPanel2.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents scLabor As System.Windows.Forms.SplitContainer
	Friend WithEvents VeltaLiaBorderPanel1 As Aldenor.Qt.VeltaLiaBorderPanel
	Friend WithEvents VeltaLiaBorderPanel2 As Aldenor.Qt.VeltaLiaBorderPanel
	Friend WithEvents nudTypicalOf As System.Windows.Forms.NumericUpDown
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents btnAddLaborItem As System.Windows.Forms.Button
	Friend WithEvents uctLaborDgv As Aldenor.Qt.VeltaLiaUctLaborItemsDataGridView
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents uctLaborSummary As Aldenor.Qt.VeltaLiaUctLaborItemsSummary

End Class
End Namespace
