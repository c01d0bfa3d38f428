<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaUctPartsSummary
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
        Me.txtTotalNetCost = New System.Windows.Forms.TextBox
        Me.txtTotalEstimatePrice = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtTotalPartCount = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtMaterialMargin = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.grpMultipliedByTypical = New System.Windows.Forms.GroupBox
        Me.txtTypicalOfMaterialMargin = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtTypicalOfPartCount = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtTypicalOfEstimatePrice = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtTypicalOfNetCost = New System.Windows.Forms.TextBox
        Me.grpThisSystemAndSubsystems = New System.Windows.Forms.GroupBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtTotalListPrice = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtTypicalOfListPrice = New System.Windows.Forms.TextBox
        Me.grpMultipliedByTypical.SuspendLayout()
        Me.grpThisSystemAndSubsystems.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(32, 52)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Total Net Cost:"
        '
        'txtTotalNetCost
        '
        Me.txtTotalNetCost.Location = New System.Drawing.Point(119, 49)
        Me.txtTotalNetCost.Name = "txtTotalNetCost"
        Me.txtTotalNetCost.ReadOnly = True
        Me.txtTotalNetCost.Size = New System.Drawing.Size(100, 20)
        Me.txtTotalNetCost.TabIndex = 1
        '
        'txtTotalEstimatePrice
        '
        Me.txtTotalEstimatePrice.Location = New System.Drawing.Point(119, 75)
        Me.txtTotalEstimatePrice.Name = "txtTotalEstimatePrice"
        Me.txtTotalEstimatePrice.ReadOnly = True
        Me.txtTotalEstimatePrice.Size = New System.Drawing.Size(100, 20)
        Me.txtTotalEstimatePrice.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 78)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Total Estimate Price:"
        '
        'txtTotalPartCount
        '
        Me.txtTotalPartCount.Location = New System.Drawing.Point(326, 23)
        Me.txtTotalPartCount.Name = "txtTotalPartCount"
        Me.txtTotalPartCount.ReadOnly = True
        Me.txtTotalPartCount.Size = New System.Drawing.Size(100, 20)
        Me.txtTotalPartCount.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(233, 26)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(87, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Total Part Count:"
        '
        'txtMaterialMargin
        '
        Me.txtMaterialMargin.Location = New System.Drawing.Point(326, 49)
        Me.txtMaterialMargin.Name = "txtMaterialMargin"
        Me.txtMaterialMargin.ReadOnly = True
        Me.txtMaterialMargin.Size = New System.Drawing.Size(100, 20)
        Me.txtMaterialMargin.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(233, 52)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Material Margin:"
        '
        'grpMultipliedByTypical
        '
        Me.grpMultipliedByTypical.Controls.Add(Me.Label10)
        Me.grpMultipliedByTypical.Controls.Add(Me.txtTypicalOfListPrice)
        Me.grpMultipliedByTypical.Controls.Add(Me.txtTypicalOfMaterialMargin)
        Me.grpMultipliedByTypical.Controls.Add(Me.Label7)
        Me.grpMultipliedByTypical.Controls.Add(Me.txtTypicalOfPartCount)
        Me.grpMultipliedByTypical.Controls.Add(Me.Label8)
        Me.grpMultipliedByTypical.Controls.Add(Me.Label6)
        Me.grpMultipliedByTypical.Controls.Add(Me.txtTypicalOfEstimatePrice)
        Me.grpMultipliedByTypical.Controls.Add(Me.Label5)
        Me.grpMultipliedByTypical.Controls.Add(Me.txtTypicalOfNetCost)
        Me.grpMultipliedByTypical.Location = New System.Drawing.Point(447, 3)
        Me.grpMultipliedByTypical.Name = "grpMultipliedByTypical"
        Me.grpMultipliedByTypical.Size = New System.Drawing.Size(426, 112)
        Me.grpMultipliedByTypical.TabIndex = 8
        Me.grpMultipliedByTypical.TabStop = False
        Me.grpMultipliedByTypical.Text = "Total of n Typical System"
        '
        'txtTypicalOfMaterialMargin
        '
        Me.txtTypicalOfMaterialMargin.Location = New System.Drawing.Point(318, 49)
        Me.txtTypicalOfMaterialMargin.Name = "txtTypicalOfMaterialMargin"
        Me.txtTypicalOfMaterialMargin.ReadOnly = True
        Me.txtTypicalOfMaterialMargin.Size = New System.Drawing.Size(100, 20)
        Me.txtTypicalOfMaterialMargin.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(230, 52)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(82, 13)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Material Margin:"
        '
        'txtTypicalOfPartCount
        '
        Me.txtTypicalOfPartCount.Location = New System.Drawing.Point(318, 23)
        Me.txtTypicalOfPartCount.Name = "txtTypicalOfPartCount"
        Me.txtTypicalOfPartCount.ReadOnly = True
        Me.txtTypicalOfPartCount.Size = New System.Drawing.Size(100, 20)
        Me.txtTypicalOfPartCount.TabIndex = 9
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(225, 26)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(87, 13)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Total Part Count:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 78)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Total Estimate Price:"
        '
        'txtTypicalOfEstimatePrice
        '
        Me.txtTypicalOfEstimatePrice.Location = New System.Drawing.Point(119, 75)
        Me.txtTypicalOfEstimatePrice.Name = "txtTypicalOfEstimatePrice"
        Me.txtTypicalOfEstimatePrice.ReadOnly = True
        Me.txtTypicalOfEstimatePrice.Size = New System.Drawing.Size(100, 20)
        Me.txtTypicalOfEstimatePrice.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(32, 52)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(78, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Total Net Cost:"
        '
        'txtTypicalOfNetCost
        '
        Me.txtTypicalOfNetCost.Location = New System.Drawing.Point(119, 49)
        Me.txtTypicalOfNetCost.Name = "txtTypicalOfNetCost"
        Me.txtTypicalOfNetCost.ReadOnly = True
        Me.txtTypicalOfNetCost.Size = New System.Drawing.Size(100, 20)
        Me.txtTypicalOfNetCost.TabIndex = 3
        '
        'grpThisSystemAndSubsystems
        '
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.Label9)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.txtTotalListPrice)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.Label1)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.txtTotalNetCost)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.txtMaterialMargin)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.Label2)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.Label4)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.txtTotalEstimatePrice)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.txtTotalPartCount)
        Me.grpThisSystemAndSubsystems.Controls.Add(Me.Label3)
        Me.grpThisSystemAndSubsystems.Location = New System.Drawing.Point(3, 3)
        Me.grpThisSystemAndSubsystems.Name = "grpThisSystemAndSubsystems"
        Me.grpThisSystemAndSubsystems.Size = New System.Drawing.Size(438, 112)
        Me.grpThisSystemAndSubsystems.TabIndex = 9
        Me.grpThisSystemAndSubsystems.TabStop = False
        Me.grpThisSystemAndSubsystems.Text = "This System"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(30, 26)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Total List Price:"
        '
        'txtTotalListPrice
        '
        Me.txtTotalListPrice.Location = New System.Drawing.Point(119, 23)
        Me.txtTotalListPrice.Name = "txtTotalListPrice"
        Me.txtTotalListPrice.ReadOnly = True
        Me.txtTotalListPrice.Size = New System.Drawing.Size(100, 20)
        Me.txtTotalListPrice.TabIndex = 9
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(30, 26)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 13)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Total List Price:"
        '
        'txtTypicalOfListPrice
        '
        Me.txtTypicalOfListPrice.Location = New System.Drawing.Point(119, 23)
        Me.txtTypicalOfListPrice.Name = "txtTypicalOfListPrice"
        Me.txtTypicalOfListPrice.ReadOnly = True
        Me.txtTypicalOfListPrice.Size = New System.Drawing.Size(100, 20)
        Me.txtTypicalOfListPrice.TabIndex = 13
        '
        'VeltaLiaUctPartsSummary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpThisSystemAndSubsystems)
        Me.Controls.Add(Me.grpMultipliedByTypical)
        Me.Name = "VeltaLiaUctPartsSummary"
        Me.Size = New System.Drawing.Size(882, 122)
        Me.grpMultipliedByTypical.ResumeLayout(False)
        Me.grpMultipliedByTypical.PerformLayout()
        Me.grpThisSystemAndSubsystems.ResumeLayout(False)
        Me.grpThisSystemAndSubsystems.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtTotalNetCost As System.Windows.Forms.TextBox
    Friend WithEvents txtTotalEstimatePrice As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTotalPartCount As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtMaterialMargin As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents grpMultipliedByTypical As System.Windows.Forms.GroupBox
    Friend WithEvents grpThisSystemAndSubsystems As System.Windows.Forms.GroupBox
    Friend WithEvents txtTypicalOfMaterialMargin As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtTypicalOfPartCount As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtTypicalOfEstimatePrice As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtTypicalOfNetCost As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtTypicalOfListPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtTotalListPrice As System.Windows.Forms.TextBox
End Class
