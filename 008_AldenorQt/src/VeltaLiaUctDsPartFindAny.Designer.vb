<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaUctDsPartFindAny
    Inherits Aldenor.Applications.DesignerSuite.uctDsPartFind

    'UserControl overrides dispose to clean up the component list.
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
        Me.txtKeywords = New Aldenor.IO.LabeledTextBox
        Me.lblCategory = New System.Windows.Forms.Label
        Me.cbxCategory = New System.Windows.Forms.ComboBox
        Me.btnCategoryTree = New System.Windows.Forms.Button
        Me.grpFilters.SuspendLayout()
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnResetFilters
        '
        Me.btnResetFilters.Location = New System.Drawing.Point(591, 5)
        '
        'grpFilters
        '
        Me.grpFilters.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpFilters.Location = New System.Drawing.Point(393, 444)
        Me.grpFilters.Size = New System.Drawing.Size(139, 80)
        Me.grpFilters.Visible = False
        '
        'chkTopParts
        '
        Me.chkTopParts.AutoSize = True
        Me.chkTopParts.Location = New System.Drawing.Point(452, 36)
        Me.chkTopParts.Size = New System.Drawing.Size(126, 17)
        '
        'txtPartNumber
        '
        Me.txtPartNumber.Location = New System.Drawing.Point(82, 61)
        '
        'btnViewPdf
        '
        Me.btnViewPdf.Location = New System.Drawing.Point(115, 438)
        '
        'chkTestedParts
        '
        Me.chkTestedParts.AutoSize = True
        Me.chkTestedParts.Location = New System.Drawing.Point(306, 36)
        Me.chkTestedParts.Size = New System.Drawing.Size(140, 17)
        '
        'lblMatchCount
        '
        Me.lblMatchCount.Location = New System.Drawing.Point(3, 438)
        '
        'btnAddPart
        '
        Me.btnAddPart.Location = New System.Drawing.Point(597, 440)
        '
        'lblManufacturer
        '
        Me.lblManufacturer.Location = New System.Drawing.Point(2, 37)
        '
        'dgParts
        '
        Me.dgParts.Location = New System.Drawing.Point(3, 89)
        Me.dgParts.Size = New System.Drawing.Size(669, 343)
        '
        'cbxManufacturer
        '
        Me.cbxManufacturer.Location = New System.Drawing.Point(82, 34)
        '
        'cbxPdfType
        '
        Me.cbxPdfType.Location = New System.Drawing.Point(193, 440)
        '
        'lblPartNumber
        '
        Me.lblPartNumber.Location = New System.Drawing.Point(6, 64)
        '
        'txtKeywords
        '
        Me.txtKeywords.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtKeywords.CaptionSpacing = 4
        Me.txtKeywords.LabelText = "Keywords:"
        Me.txtKeywords.Location = New System.Drawing.Point(232, 59)
        Me.txtKeywords.MaxLength = 32767
        Me.txtKeywords.Name = "txtKeywords"
        Me.txtKeywords.ReadOnly = False
        Me.txtKeywords.Size = New System.Drawing.Size(447, 24)
        Me.txtKeywords.TabIndex = 27
        Me.txtKeywords.TextboxGridWidth = 8
        '
        'lblCategory
        '
        Me.lblCategory.AutoSize = True
        Me.lblCategory.Location = New System.Drawing.Point(24, 10)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(52, 13)
        Me.lblCategory.TabIndex = 28
        Me.lblCategory.Text = "Category:"
        '
        'cbxCategory
        '
        Me.cbxCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCategory.FormattingEnabled = True
        Me.cbxCategory.Location = New System.Drawing.Point(82, 7)
        Me.cbxCategory.Name = "cbxCategory"
        Me.cbxCategory.Size = New System.Drawing.Size(282, 21)
        Me.cbxCategory.TabIndex = 29
        '
        'btnCategoryTree
        '
        Me.btnCategoryTree.Location = New System.Drawing.Point(370, 6)
        Me.btnCategoryTree.Name = "btnCategoryTree"
        Me.btnCategoryTree.Size = New System.Drawing.Size(22, 21)
        Me.btnCategoryTree.TabIndex = 30
        Me.btnCategoryTree.UseVisualStyleBackColor = True
        '
        'VeltaLiaUctDsPartFindAny
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.btnCategoryTree)
        Me.Controls.Add(Me.cbxCategory)
        Me.Controls.Add(Me.lblCategory)
        Me.Controls.Add(Me.txtKeywords)
        Me.Name = "VeltaLiaUctDsPartFindAny"
        Me.Size = New System.Drawing.Size(683, 469)
        Me.Controls.SetChildIndex(Me.lblPartNumber, 0)
        Me.Controls.SetChildIndex(Me.chkTestedParts, 0)
        Me.Controls.SetChildIndex(Me.chkTopParts, 0)
        Me.Controls.SetChildIndex(Me.grpFilters, 0)
        Me.Controls.SetChildIndex(Me.cbxPdfType, 0)
        Me.Controls.SetChildIndex(Me.cbxManufacturer, 0)
        Me.Controls.SetChildIndex(Me.dgParts, 0)
        Me.Controls.SetChildIndex(Me.btnAddPart, 0)
        Me.Controls.SetChildIndex(Me.lblManufacturer, 0)
        Me.Controls.SetChildIndex(Me.lblMatchCount, 0)
        Me.Controls.SetChildIndex(Me.btnViewPdf, 0)
        Me.Controls.SetChildIndex(Me.txtPartNumber, 0)
        Me.Controls.SetChildIndex(Me.btnResetFilters, 0)
        Me.Controls.SetChildIndex(Me.txtKeywords, 0)
        Me.Controls.SetChildIndex(Me.lblCategory, 0)
        Me.Controls.SetChildIndex(Me.cbxCategory, 0)
        Me.Controls.SetChildIndex(Me.btnCategoryTree, 0)
        Me.grpFilters.ResumeLayout(False)
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtKeywords As Aldenor.IO.LabeledTextBox
    Friend WithEvents lblCategory As System.Windows.Forms.Label
    Friend WithEvents cbxCategory As System.Windows.Forms.ComboBox
    Friend WithEvents btnCategoryTree As System.Windows.Forms.Button

End Class
