Imports System.ComponentModel

Namespace Node.Parts
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaUctPartsDataGridView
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
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.dgvParts = New System.Windows.Forms.DataGridView
        Me.colDelete = New System.Windows.Forms.DataGridViewButtonColumn
        Me.colBom = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colPartNumber = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colQty = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colBomTag = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colLocation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colNotTypical = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colDescription = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colListPrice = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colCostMultiplier = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colNetCost = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colSellPriceMultiplier = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colSellPrice = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.dgvParts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvParts
        '
        Me.dgvParts.AllowUserToAddRows = False
        Me.dgvParts.AllowUserToDeleteRows = False
        Me.dgvParts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvParts.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colDelete, Me.colBom, Me.colPartNumber, Me.colQty, Me.colBomTag, Me.colLocation, Me.colNotTypical, Me.colDescription, Me.colListPrice, Me.colCostMultiplier, Me.colNetCost, Me.colSellPriceMultiplier, Me.colSellPrice})
        Me.dgvParts.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvParts.Location = New System.Drawing.Point(0, 0)
        Me.dgvParts.Name = "dgvParts"
        Me.dgvParts.RowHeadersVisible = False
        Me.dgvParts.Size = New System.Drawing.Size(629, 292)
        Me.dgvParts.TabIndex = 0
        '
        'colDelete
        '
        Me.colDelete.HeaderText = ""
        Me.colDelete.Name = "colDelete"
        Me.colDelete.ReadOnly = True
        Me.colDelete.Text = "Del"
        Me.colDelete.UseColumnTextForButtonValue = True
        '
        'colBom
        '
        Me.colBom.DataPropertyName = "ShowOnBom"
        Me.colBom.HeaderText = "Bom"
        Me.colBom.Name = "colBom"
        '
        'colPartNumber
        '
        Me.colPartNumber.DataPropertyName = "PartNumber"
        Me.colPartNumber.HeaderText = "Part Number"
        Me.colPartNumber.Name = "colPartNumber"
        Me.colPartNumber.ReadOnly = True
        '
        'colQty
        '
        Me.colQty.DataPropertyName = "Quantity"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.colQty.DefaultCellStyle = DataGridViewCellStyle12
        Me.colQty.HeaderText = "Qty"
        Me.colQty.Name = "colQty"
        '
        'colBomTag
        '
        Me.colBomTag.DataPropertyName = "BomTag"
        Me.colBomTag.HeaderText = "Bom Tag"
        Me.colBomTag.Name = "colBomTag"
        '
        'colLocation
        '
        Me.colLocation.DataPropertyName = "TempRelativePath"
        Me.colLocation.HeaderText = "Location"
        Me.colLocation.Name = "colLocation"
        Me.colLocation.ReadOnly = True
        '
        'colNotTypical
        '
        Me.colNotTypical.DataPropertyName = "IsNotTypical"
        Me.colNotTypical.HeaderText = "Not Typical"
        Me.colNotTypical.Name = "colNotTypical"
        '
        'colDescription
        '
        Me.colDescription.DataPropertyName = "Description"
        Me.colDescription.HeaderText = "Description"
        Me.colDescription.Name = "colDescription"
        Me.colDescription.ReadOnly = True
        '
        'colListPrice
        '
        Me.colListPrice.DataPropertyName = "ListPrice"
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle13.Format = "C2"
        DataGridViewCellStyle13.NullValue = Nothing
        Me.colListPrice.DefaultCellStyle = DataGridViewCellStyle13
        Me.colListPrice.HeaderText = "List Price"
        Me.colListPrice.Name = "colListPrice"
        Me.colListPrice.ReadOnly = True
        '
        'colCostMultiplier
        '
        Me.colCostMultiplier.DataPropertyName = "CostMultiplier"
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle14.Format = "N3"
        DataGridViewCellStyle14.NullValue = Nothing
        Me.colCostMultiplier.DefaultCellStyle = DataGridViewCellStyle14
        Me.colCostMultiplier.HeaderText = "Cost Mult"
        Me.colCostMultiplier.Name = "colCostMultiplier"
        '
        'colNetCost
        '
        Me.colNetCost.DataPropertyName = "NetCost"
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle15.Format = "C2"
        Me.colNetCost.DefaultCellStyle = DataGridViewCellStyle15
        Me.colNetCost.HeaderText = "Net Cost"
        Me.colNetCost.Name = "colNetCost"
        Me.colNetCost.ReadOnly = True
        '
        'colSellPriceMultiplier
        '
        Me.colSellPriceMultiplier.DataPropertyName = "SellPriceMultiplier"
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle16.Format = "N3"
        Me.colSellPriceMultiplier.DefaultCellStyle = DataGridViewCellStyle16
        Me.colSellPriceMultiplier.HeaderText = "Sell Price Mult"
        Me.colSellPriceMultiplier.Name = "colSellPriceMultiplier"
        '
        'colSellPrice
        '
        Me.colSellPrice.DataPropertyName = "SellPrice"
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle17.Format = "C2"
        Me.colSellPrice.DefaultCellStyle = DataGridViewCellStyle17
        Me.colSellPrice.HeaderText = "Sell Price"
        Me.colSellPrice.Name = "colSellPrice"
        Me.colSellPrice.ReadOnly = True
        '
        'VeltaLiaUctPartsDataGridView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.dgvParts)
        Me.Name = "VeltaLiaUctPartsDataGridView"
        Me.Size = New System.Drawing.Size(629, 292)
        CType(Me.dgvParts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvParts As System.Windows.Forms.DataGridView
    Friend WithEvents colDelete As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents colBom As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colPartNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colQty As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colBomTag As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLocation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNotTypical As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colDescription As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colListPrice As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCostMultiplier As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNetCost As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSellPriceMultiplier As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSellPrice As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
End Namespace
