<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaUctEstimateSummary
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtNetMaterialCost = New System.Windows.Forms.TextBox
        Me.txtMaterialSellPrice = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.grpThisSystemAndSubsystems = New System.Windows.Forms.GroupBox
        Me.txtContractorSellPrice = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtContractorCost = New System.Windows.Forms.TextBox
        Me.txtMargin = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.txtTotalSellPrice = New System.Windows.Forms.TextBox
        Me.txtLaborSellPrice = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtTotalCost = New System.Windows.Forms.TextBox
        Me.txtLaborCost = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.grpMultipliedByTypical = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtTypMargin = New System.Windows.Forms.TextBox
        Me.txtTypTotalSellPrice = New System.Windows.Forms.TextBox
        Me.txtTypLaborSellPrice = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtTypTotalCost = New System.Windows.Forms.TextBox
        Me.txtTypLaborCost = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtTypMaterialListPrice = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtTypNetMaterialCost = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtTypMaterialSellPrice = New System.Windows.Forms.TextBox
        Me.grpThisSystemAndSubsystems.SuspendLayout()
        Me.grpMultipliedByTypical.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(91, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Net Material Cost:"
        '
        'txtNetMaterialCost
        '
        Me.txtNetMaterialCost.Location = New System.Drawing.Point(103, 20)
        Me.txtNetMaterialCost.Name = "txtNetMaterialCost"
        Me.txtNetMaterialCost.ReadOnly = True
        Me.txtNetMaterialCost.Size = New System.Drawing.Size(86, 20)
        Me.txtNetMaterialCost.TabIndex = 1
        Me.txtNetMaterialCost.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMaterialSellPrice
        '
        Me.txtMaterialSellPrice.Location = New System.Drawing.Point(314, 20)
        Me.txtMaterialSellPrice.Name = "txtMaterialSellPrice"
        Me.txtMaterialSellPrice.ReadOnly = True
        Me.txtMaterialSellPrice.Size = New System.Drawing.Size(86, 20)
        Me.txtMaterialSellPrice.TabIndex = 3
        Me.txtMaterialSellPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(214, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(94, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Material Sell Price:"
        '
        'grpThisSystemAndSubsystems
        '
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.txtContractorSellPrice)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.Label17)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.txtContractorCost)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.txtMargin)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.Label3)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.Label18)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.txtTotalSellPrice)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.txtLaborSellPrice)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.Label14)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.Label13)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.Label12)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.txtTotalCost)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.txtLaborCost)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.Label11)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.Label1)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.txtNetMaterialCost)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.Label2)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.txtMaterialSellPrice)
        Me.grpThisSystemAndSubsystems.Location = New System.Drawing.Point(3, 3)
        Me.grpThisSystemAndSubsystems.Name = "grpThisSystemAndSubsystems"
        Me.grpThisSystemAndSubsystems.Size = New System.Drawing.Size(421, 161)
        Me.grpThisSystemAndSubsystems.TabIndex = 9
        Me.grpThisSystemAndSubsystems.TabStop = False
        Me.grpThisSystemAndSubsystems.Text = "Totals (This System)"
        '
        'txtContractorSellPrice
        '
        Me.txtContractorSellPrice.Location = New System.Drawing.Point(314, 72)
        Me.txtContractorSellPrice.Name = "txtContractorSellPrice"
        Me.txtContractorSellPrice.ReadOnly = True
        Me.txtContractorSellPrice.Size = New System.Drawing.Size(86, 20)
        Me.txtContractorSellPrice.TabIndex = 23
        Me.txtContractorSellPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(224, 49)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(84, 13)
        Me.Label17.TabIndex = 22
        Me.Label17.Text = "Labor Sell Price:"
        '
        'txtContractorCost
        '
        Me.txtContractorCost.Location = New System.Drawing.Point(103, 72)
        Me.txtContractorCost.Name = "txtContractorCost"
        Me.txtContractorCost.ReadOnly = True
        Me.txtContractorCost.Size = New System.Drawing.Size(86, 20)
        Me.txtContractorCost.TabIndex = 21
        Me.txtContractorCost.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtMargin
        '
        Me.txtMargin.Location = New System.Drawing.Point(314, 124)
        Me.txtMargin.Name = "txtMargin"
        Me.txtMargin.ReadOnly = True
        Me.txtMargin.Size = New System.Drawing.Size(86, 20)
        Me.txtMargin.TabIndex = 19
        Me.txtMargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(266, 127)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Margin:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(36, 49)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(61, 13)
        Me.Label18.TabIndex = 20
        Me.Label18.Text = "Labor Cost:"
        '
        'txtTotalSellPrice
        '
        Me.txtTotalSellPrice.Location = New System.Drawing.Point(314, 98)
        Me.txtTotalSellPrice.Name = "txtTotalSellPrice"
        Me.txtTotalSellPrice.ReadOnly = True
        Me.txtTotalSellPrice.Size = New System.Drawing.Size(86, 20)
        Me.txtTotalSellPrice.TabIndex = 17
        Me.txtTotalSellPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLaborSellPrice
        '
        Me.txtLaborSellPrice.Location = New System.Drawing.Point(314, 46)
        Me.txtLaborSellPrice.Name = "txtLaborSellPrice"
        Me.txtLaborSellPrice.ReadOnly = True
        Me.txtLaborSellPrice.Size = New System.Drawing.Size(86, 20)
        Me.txtLaborSellPrice.TabIndex = 16
        Me.txtLaborSellPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(227, 101)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(81, 13)
        Me.Label14.TabIndex = 15
        Me.Label14.Text = "Total Sell Price:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(202, 75)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(106, 13)
        Me.Label13.TabIndex = 14
        Me.Label13.Text = "Contractor Sell Price:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(39, 101)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(58, 13)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "Total Cost:"
        '
        'txtTotalCost
        '
        Me.txtTotalCost.Location = New System.Drawing.Point(103, 98)
        Me.txtTotalCost.Name = "txtTotalCost"
        Me.txtTotalCost.ReadOnly = True
        Me.txtTotalCost.Size = New System.Drawing.Size(86, 20)
        Me.txtTotalCost.TabIndex = 12
        Me.txtTotalCost.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtLaborCost
        '
        Me.txtLaborCost.Location = New System.Drawing.Point(103, 46)
        Me.txtLaborCost.Name = "txtLaborCost"
        Me.txtLaborCost.ReadOnly = True
        Me.txtLaborCost.Size = New System.Drawing.Size(86, 20)
        Me.txtLaborCost.TabIndex = 11
        Me.txtLaborCost.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(14, 75)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(83, 13)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "Contractor Cost:"
        '
        'grpMultipliedByTypical
        '
        Me.grpMultipliedByTypical.Controls.Add(Me.Label4)
        Me.grpMultipliedByTypical.Controls.Add(Me.txtTypMargin)
        Me.grpMultipliedByTypical.Controls.Add(Me.txtTypTotalSellPrice)
        Me.grpMultipliedByTypical.Controls.Add(Me.txtTypLaborSellPrice)
        Me.grpMultipliedByTypical.Controls.Add(Me.Label5)
        Me.grpMultipliedByTypical.Controls.Add(Me.Label6)
        Me.grpMultipliedByTypical.Controls.Add(Me.Label7)
        Me.grpMultipliedByTypical.Controls.Add(Me.txtTypTotalCost)
        Me.grpMultipliedByTypical.Controls.Add(Me.txtTypLaborCost)
        Me.grpMultipliedByTypical.Controls.Add(Me.Label8)
        Me.grpMultipliedByTypical.Controls.Add(Me.Label10)
        Me.grpMultipliedByTypical.Controls.Add(Me.txtTypMaterialListPrice)
        Me.grpMultipliedByTypical.Controls.Add(Me.Label15)
        Me.grpMultipliedByTypical.Controls.Add(Me.txtTypNetMaterialCost)
        Me.grpMultipliedByTypical.Controls.Add(Me.Label16)
        Me.grpMultipliedByTypical.Controls.Add(Me.txtTypMaterialSellPrice)
        Me.grpMultipliedByTypical.Location = New System.Drawing.Point(430, 3)
        Me.grpMultipliedByTypical.Name = "grpMultipliedByTypical"
        Me.grpMultipliedByTypical.Size = New System.Drawing.Size(402, 146)
        Me.grpMultipliedByTypical.TabIndex = 8
        Me.grpMultipliedByTypical.TabStop = False
        Me.grpMultipliedByTypical.Text = "Total of n Typical System"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(256, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(42, 13)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "Margin:"
        '
        'txtTypMargin
        '
        Me.txtTypMargin.Location = New System.Drawing.Point(304, 20)
        Me.txtTypMargin.Name = "txtTypMargin"
        Me.txtTypMargin.ReadOnly = True
        Me.txtTypMargin.Size = New System.Drawing.Size(86, 20)
        Me.txtTypMargin.TabIndex = 35
        Me.txtTypMargin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtTypTotalSellPrice
        '
        Me.txtTypTotalSellPrice.Location = New System.Drawing.Point(304, 111)
        Me.txtTypTotalSellPrice.Name = "txtTypTotalSellPrice"
        Me.txtTypTotalSellPrice.ReadOnly = True
        Me.txtTypTotalSellPrice.Size = New System.Drawing.Size(86, 20)
        Me.txtTypTotalSellPrice.TabIndex = 33
        Me.txtTypTotalSellPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtTypLaborSellPrice
        '
        Me.txtTypLaborSellPrice.Location = New System.Drawing.Point(304, 85)
        Me.txtTypLaborSellPrice.Name = "txtTypLaborSellPrice"
        Me.txtTypLaborSellPrice.ReadOnly = True
        Me.txtTypLaborSellPrice.Size = New System.Drawing.Size(86, 20)
        Me.txtTypLaborSellPrice.TabIndex = 32
        Me.txtTypLaborSellPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(217, 114)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(81, 13)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Total Sell Price:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(214, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(84, 13)
        Me.Label6.TabIndex = 30
        Me.Label6.Text = "Labor Sell Price:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(41, 114)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(58, 13)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Total Cost:"
        '
        'txtTypTotalCost
        '
        Me.txtTypTotalCost.Location = New System.Drawing.Point(105, 111)
        Me.txtTypTotalCost.Name = "txtTypTotalCost"
        Me.txtTypTotalCost.ReadOnly = True
        Me.txtTypTotalCost.Size = New System.Drawing.Size(86, 20)
        Me.txtTypTotalCost.TabIndex = 28
        Me.txtTypTotalCost.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtTypLaborCost
        '
        Me.txtTypLaborCost.Location = New System.Drawing.Point(105, 85)
        Me.txtTypLaborCost.Name = "txtTypLaborCost"
        Me.txtTypLaborCost.ReadOnly = True
        Me.txtTypLaborCost.Size = New System.Drawing.Size(86, 20)
        Me.txtTypLaborCost.TabIndex = 27
        Me.txtTypLaborCost.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(38, 88)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(61, 13)
        Me.Label8.TabIndex = 26
        Me.Label8.Text = "Labor Cost:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 23)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(93, 13)
        Me.Label10.TabIndex = 24
        Me.Label10.Text = "Material List Price:"
        '
        'txtTypMaterialListPrice
        '
        Me.txtTypMaterialListPrice.Location = New System.Drawing.Point(105, 20)
        Me.txtTypMaterialListPrice.Name = "txtTypMaterialListPrice"
        Me.txtTypMaterialListPrice.ReadOnly = True
        Me.txtTypMaterialListPrice.Size = New System.Drawing.Size(86, 20)
        Me.txtTypMaterialListPrice.TabIndex = 25
        Me.txtTypMaterialListPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(8, 62)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(91, 13)
        Me.Label15.TabIndex = 20
        Me.Label15.Text = "Net Material Cost:"
        '
        'txtTypNetMaterialCost
        '
        Me.txtTypNetMaterialCost.Location = New System.Drawing.Point(105, 59)
        Me.txtTypNetMaterialCost.Name = "txtTypNetMaterialCost"
        Me.txtTypNetMaterialCost.ReadOnly = True
        Me.txtTypNetMaterialCost.Size = New System.Drawing.Size(86, 20)
        Me.txtTypNetMaterialCost.TabIndex = 21
        Me.txtTypNetMaterialCost.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(204, 62)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(94, 13)
        Me.Label16.TabIndex = 22
        Me.Label16.Text = "Material Sell Price:"
        '
        'txtTypMaterialSellPrice
        '
        Me.txtTypMaterialSellPrice.Location = New System.Drawing.Point(304, 59)
        Me.txtTypMaterialSellPrice.Name = "txtTypMaterialSellPrice"
        Me.txtTypMaterialSellPrice.ReadOnly = True
        Me.txtTypMaterialSellPrice.Size = New System.Drawing.Size(86, 20)
        Me.txtTypMaterialSellPrice.TabIndex = 23
        Me.txtTypMaterialSellPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VeltaLiaUctEstimateSummary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpThisSystemAndSubsystems)
        Me.Controls.Add(Me.grpMultipliedByTypical)
        Me.Name = "VeltaLiaUctEstimateSummary"
        Me.Size = New System.Drawing.Size(882, 204)
        Me.grpThisSystemAndSubsystems.ResumeLayout(False)
        Me.grpThisSystemAndSubsystems.PerformLayout()
        Me.grpMultipliedByTypical.ResumeLayout(False)
        Me.grpMultipliedByTypical.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNetMaterialCost As System.Windows.Forms.TextBox
    Friend WithEvents txtMaterialSellPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents grpThisSystemAndSubsystems As System.Windows.Forms.GroupBox
    Friend WithEvents txtTotalSellPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtLaborSellPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtTotalCost As System.Windows.Forms.TextBox
    Friend WithEvents txtLaborCost As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtMargin As System.Windows.Forms.TextBox
    Friend WithEvents grpMultipliedByTypical As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtTypMargin As System.Windows.Forms.TextBox
    Friend WithEvents txtTypTotalSellPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtTypLaborSellPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtTypTotalCost As System.Windows.Forms.TextBox
    Friend WithEvents txtTypLaborCost As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtTypMaterialListPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtTypNetMaterialCost As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtTypMaterialSellPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtContractorSellPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtContractorCost As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
End Class
