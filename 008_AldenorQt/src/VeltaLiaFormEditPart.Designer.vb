<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormEditPart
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPartNumber = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.nudQuantity = New System.Windows.Forms.NumericUpDown
        Me.txtBomTag = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tbpPartInformation = New System.Windows.Forms.TabPage
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtSellPrice = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtSellPriceMultiplier = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtNetCost = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtCostMultiplier = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtListPrice = New System.Windows.Forms.TextBox
        Me.chkIsNotTypical = New System.Windows.Forms.CheckBox
        Me.chkShowOnBom = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.tbpLabor = New System.Windows.Forms.TabPage
        Me.uctLaborDataGridView = New Aldenor.Qt.VeltaLiaUctLaborDataGridView
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        CType(Me.nudQuantity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.tbpPartInformation.SuspendLayout()
        Me.tbpLabor.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Part Number:"
        '
        'txtPartNumber
        '
        Me.txtPartNumber.Location = New System.Drawing.Point(84, 16)
        Me.txtPartNumber.Name = "txtPartNumber"
        Me.txtPartNumber.Size = New System.Drawing.Size(175, 20)
        Me.txtPartNumber.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(29, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Quantity:"
        '
        'nudQuantity
        '
        Me.nudQuantity.DecimalPlaces = 2
        Me.nudQuantity.Location = New System.Drawing.Point(84, 42)
        Me.nudQuantity.Maximum = New Decimal(New Integer() {100000000, 0, 0, 0})
        Me.nudQuantity.Name = "nudQuantity"
        Me.nudQuantity.Size = New System.Drawing.Size(71, 20)
        Me.nudQuantity.TabIndex = 1
        Me.nudQuantity.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'txtBomTag
        '
        Me.txtBomTag.Location = New System.Drawing.Point(84, 68)
        Me.txtBomTag.Name = "txtBomTag"
        Me.txtBomTag.Size = New System.Drawing.Size(175, 20)
        Me.txtBomTag.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "BOM Tag:"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tbpPartInformation)
        Me.TabControl1.Controls.Add(Me.tbpLabor)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(549, 307)
        Me.TabControl1.TabIndex = 6
        '
        'tbpPartInformation
        '
        Me.tbpPartInformation.Controls.Add(Me.Label8)
        Me.tbpPartInformation.Controls.Add(Me.txtSellPrice)
        Me.tbpPartInformation.Controls.Add(Me.Label9)
        Me.tbpPartInformation.Controls.Add(Me.txtSellPriceMultiplier)
        Me.tbpPartInformation.Controls.Add(Me.Label7)
        Me.tbpPartInformation.Controls.Add(Me.txtNetCost)
        Me.tbpPartInformation.Controls.Add(Me.Label6)
        Me.tbpPartInformation.Controls.Add(Me.txtCostMultiplier)
        Me.tbpPartInformation.Controls.Add(Me.Label5)
        Me.tbpPartInformation.Controls.Add(Me.txtListPrice)
        Me.tbpPartInformation.Controls.Add(Me.chkIsNotTypical)
        Me.tbpPartInformation.Controls.Add(Me.chkShowOnBom)
        Me.tbpPartInformation.Controls.Add(Me.Label4)
        Me.tbpPartInformation.Controls.Add(Me.txtDescription)
        Me.tbpPartInformation.Controls.Add(Me.txtPartNumber)
        Me.tbpPartInformation.Controls.Add(Me.Label3)
        Me.tbpPartInformation.Controls.Add(Me.Label1)
        Me.tbpPartInformation.Controls.Add(Me.txtBomTag)
        Me.tbpPartInformation.Controls.Add(Me.Label2)
        Me.tbpPartInformation.Controls.Add(Me.nudQuantity)
        Me.tbpPartInformation.Location = New System.Drawing.Point(4, 22)
        Me.tbpPartInformation.Name = "tbpPartInformation"
        Me.tbpPartInformation.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpPartInformation.Size = New System.Drawing.Size(541, 281)
        Me.tbpPartInformation.TabIndex = 0
        Me.tbpPartInformation.Text = "Part Information"
        Me.tbpPartInformation.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(242, 197)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(54, 13)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "Sell Price:"
        '
        'txtSellPrice
        '
        Me.txtSellPrice.Location = New System.Drawing.Point(302, 194)
        Me.txtSellPrice.Name = "txtSellPrice"
        Me.txtSellPrice.ReadOnly = True
        Me.txtSellPrice.Size = New System.Drawing.Size(71, 20)
        Me.txtSellPrice.TabIndex = 10
        Me.txtSellPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(198, 171)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(98, 13)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Sell Price Multiplier:"
        '
        'txtSellPriceMultiplier
        '
        Me.txtSellPriceMultiplier.Location = New System.Drawing.Point(302, 168)
        Me.txtSellPriceMultiplier.Name = "txtSellPriceMultiplier"
        Me.txtSellPriceMultiplier.Size = New System.Drawing.Size(71, 20)
        Me.txtSellPriceMultiplier.TabIndex = 9
        Me.txtSellPriceMultiplier.Text = "1.000"
        Me.txtSellPriceMultiplier.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(25, 197)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(51, 13)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Net Cost:"
        '
        'txtNetCost
        '
        Me.txtNetCost.Location = New System.Drawing.Point(84, 194)
        Me.txtNetCost.Name = "txtNetCost"
        Me.txtNetCost.ReadOnly = True
        Me.txtNetCost.Size = New System.Drawing.Size(71, 20)
        Me.txtNetCost.TabIndex = 8
        Me.txtNetCost.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 171)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(75, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Cost Multiplier:"
        '
        'txtCostMultiplier
        '
        Me.txtCostMultiplier.Location = New System.Drawing.Point(84, 168)
        Me.txtCostMultiplier.Name = "txtCostMultiplier"
        Me.txtCostMultiplier.Size = New System.Drawing.Size(71, 20)
        Me.txtCostMultiplier.TabIndex = 7
        Me.txtCostMultiplier.Text = "1.000"
        Me.txtCostMultiplier.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(25, 145)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "List Price:"
        '
        'txtListPrice
        '
        Me.txtListPrice.Location = New System.Drawing.Point(84, 142)
        Me.txtListPrice.Name = "txtListPrice"
        Me.txtListPrice.Size = New System.Drawing.Size(71, 20)
        Me.txtListPrice.TabIndex = 6
        Me.txtListPrice.Text = "$0.00"
        Me.txtListPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkIsNotTypical
        '
        Me.chkIsNotTypical.AutoSize = True
        Me.chkIsNotTypical.Location = New System.Drawing.Point(302, 39)
        Me.chkIsNotTypical.Name = "chkIsNotTypical"
        Me.chkIsNotTypical.Size = New System.Drawing.Size(91, 17)
        Me.chkIsNotTypical.TabIndex = 5
        Me.chkIsNotTypical.Text = "Is Not Typical"
        Me.chkIsNotTypical.UseVisualStyleBackColor = True
        '
        'chkShowOnBom
        '
        Me.chkShowOnBom.AutoSize = True
        Me.chkShowOnBom.Checked = True
        Me.chkShowOnBom.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowOnBom.Location = New System.Drawing.Point(302, 16)
        Me.chkShowOnBom.Name = "chkShowOnBom"
        Me.chkShowOnBom.Size = New System.Drawing.Size(97, 17)
        Me.chkShowOnBom.TabIndex = 4
        Me.chkShowOnBom.Text = "Show On BOM"
        Me.chkShowOnBom.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 97)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Description:"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(84, 94)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(315, 20)
        Me.txtDescription.TabIndex = 3
        '
        'tbpLabor
        '
        Me.tbpLabor.Controls.Add(Me.uctLaborDataGridView)
        Me.tbpLabor.Location = New System.Drawing.Point(4, 22)
        Me.tbpLabor.Name = "tbpLabor"
        Me.tbpLabor.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpLabor.Size = New System.Drawing.Size(598, 303)
        Me.tbpLabor.TabIndex = 1
        Me.tbpLabor.Text = "Labor"
        Me.tbpLabor.UseVisualStyleBackColor = True
        '
        'uctLaborDataGridView
        '
        Me.uctLaborDataGridView.AllowEdit = False
        Me.uctLaborDataGridView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uctLaborDataGridView.Location = New System.Drawing.Point(3, 3)
        Me.uctLaborDataGridView.Name = "uctLaborDataGridView"
        Me.uctLaborDataGridView.Size = New System.Drawing.Size(589, 294)
        Me.uctLaborDataGridView.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(486, 325)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(405, 325)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'VeltaLiaFormEditPart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(573, 360)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.TabControl1)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(581, 394)
        Me.MinimizeBox = False
        Me.Name = "VeltaLiaFormEditPart"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Custom Part/Labor"
        CType(Me.nudQuantity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.tbpPartInformation.ResumeLayout(False)
        Me.tbpPartInformation.PerformLayout()
        Me.tbpLabor.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPartNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents nudQuantity As System.Windows.Forms.NumericUpDown
    Friend WithEvents txtBomTag As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbpPartInformation As System.Windows.Forms.TabPage
    Friend WithEvents chkIsNotTypical As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowOnBom As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents tbpLabor As System.Windows.Forms.TabPage
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtSellPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtSellPriceMultiplier As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtNetCost As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtCostMultiplier As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtListPrice As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents uctLaborDataGridView As Aldenor.Qt.VeltaLiaUctLaborDataGridView
End Class
