<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctDsPartFind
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
        Me.components = New System.ComponentModel.Container()
        Me.btnResetFilters = New System.Windows.Forms.Button
        Me.chkAutoRefresh = New System.Windows.Forms.CheckBox
        Me.grpFilters = New System.Windows.Forms.GroupBox
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.chkTopParts = New System.Windows.Forms.CheckBox
        Me.mnuCopyEntireRowText = New System.Windows.Forms.ToolStripMenuItem
        Me.txtPartNumber = New System.Windows.Forms.TextBox
        Me.lblPartNumber = New System.Windows.Forms.Label
        Me.btnViewPdf = New System.Windows.Forms.Button
        Me.chkTestedParts = New System.Windows.Forms.CheckBox
        Me.lblMatchCount = New System.Windows.Forms.Label
        Me.btnAddPart = New System.Windows.Forms.Button
        Me.mnuCopyEntireRowExcel = New System.Windows.Forms.ToolStripMenuItem
        Me.lblManufacturer = New System.Windows.Forms.Label
        Me.mnuCopyEntireRow = New System.Windows.Forms.ToolStripMenuItem
        Me.dgParts = New System.Windows.Forms.DataGrid
        Me.mnuPartsDataGridContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCopyPartNumber = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyDescription = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCopyMfgPrice = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyVendorPrice = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.cbxManufacturer = New System.Windows.Forms.ComboBox
        Me.cbxPdfType = New System.Windows.Forms.ComboBox
        Me.grpFilters.SuspendLayout()
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuPartsDataGridContext.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnResetFilters
        '
        Me.btnResetFilters.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnResetFilters.Location = New System.Drawing.Point(594, 5)
        Me.btnResetFilters.Name = "btnResetFilters"
        Me.btnResetFilters.Size = New System.Drawing.Size(81, 23)
        Me.btnResetFilters.TabIndex = 15
        Me.btnResetFilters.Text = "Reset Filters"
        Me.btnResetFilters.UseVisualStyleBackColor = True
        '
        'chkAutoRefresh
        '
        Me.chkAutoRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkAutoRefresh.Checked = True
        Me.chkAutoRefresh.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoRefresh.Location = New System.Drawing.Point(8, 24)
        Me.chkAutoRefresh.Name = "chkAutoRefresh"
        Me.chkAutoRefresh.Size = New System.Drawing.Size(96, 24)
        Me.chkAutoRefresh.TabIndex = 0
        Me.chkAutoRefresh.Text = "Auto Refresh"
        '
        'grpFilters
        '
        Me.grpFilters.Controls.Add(Me.chkAutoRefresh)
        Me.grpFilters.Controls.Add(Me.btnRefresh)
        Me.grpFilters.Location = New System.Drawing.Point(3, 73)
        Me.grpFilters.Name = "grpFilters"
        Me.grpFilters.Size = New System.Drawing.Size(544, 80)
        Me.grpFilters.TabIndex = 20
        Me.grpFilters.TabStop = False
        Me.grpFilters.Text = "Additional Filters"
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Enabled = False
        Me.btnRefresh.Location = New System.Drawing.Point(8, 48)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(80, 23)
        Me.btnRefresh.TabIndex = 1
        Me.btnRefresh.Text = "Refresh List"
        '
        'chkTopParts
        '
        Me.chkTopParts.Location = New System.Drawing.Point(411, 33)
        Me.chkTopParts.Name = "chkTopParts"
        Me.chkTopParts.Size = New System.Drawing.Size(136, 24)
        Me.chkTopParts.TabIndex = 19
        Me.chkTopParts.Text = "Show Only Top Parts"
        '
        'mnuCopyEntireRowText
        '
        Me.mnuCopyEntireRowText.Name = "mnuCopyEntireRowText"
        Me.mnuCopyEntireRowText.Size = New System.Drawing.Size(147, 22)
        Me.mnuCopyEntireRowText.Text = "&Text Format"
        Me.mnuCopyEntireRowText.Visible = False
        '
        'txtPartNumber
        '
        Me.txtPartNumber.Location = New System.Drawing.Point(83, 33)
        Me.txtPartNumber.Name = "txtPartNumber"
        Me.txtPartNumber.Size = New System.Drawing.Size(144, 20)
        Me.txtPartNumber.TabIndex = 17
        '
        'lblPartNumber
        '
        Me.lblPartNumber.AutoSize = True
        Me.lblPartNumber.Location = New System.Drawing.Point(6, 35)
        Me.lblPartNumber.Name = "lblPartNumber"
        Me.lblPartNumber.Size = New System.Drawing.Size(69, 13)
        Me.lblPartNumber.TabIndex = 16
        Me.lblPartNumber.Text = "Part Number:"
        Me.lblPartNumber.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnViewPdf
        '
        Me.btnViewPdf.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnViewPdf.Enabled = False
        Me.btnViewPdf.Location = New System.Drawing.Point(115, 439)
        Me.btnViewPdf.Name = "btnViewPdf"
        Me.btnViewPdf.Size = New System.Drawing.Size(72, 24)
        Me.btnViewPdf.TabIndex = 23
        Me.btnViewPdf.Text = "View PDF"
        '
        'chkTestedParts
        '
        Me.chkTestedParts.Location = New System.Drawing.Point(259, 33)
        Me.chkTestedParts.Name = "chkTestedParts"
        Me.chkTestedParts.Size = New System.Drawing.Size(160, 24)
        Me.chkTestedParts.TabIndex = 18
        Me.chkTestedParts.Text = "Show Only Tested Parts"
        '
        'lblMatchCount
        '
        Me.lblMatchCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblMatchCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMatchCount.Location = New System.Drawing.Point(3, 439)
        Me.lblMatchCount.Name = "lblMatchCount"
        Me.lblMatchCount.Size = New System.Drawing.Size(100, 23)
        Me.lblMatchCount.TabIndex = 22
        Me.lblMatchCount.Text = "Matches: 0"
        Me.lblMatchCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnAddPart
        '
        Me.btnAddPart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddPart.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnAddPart.Enabled = False
        Me.btnAddPart.Location = New System.Drawing.Point(600, 441)
        Me.btnAddPart.Name = "btnAddPart"
        Me.btnAddPart.Size = New System.Drawing.Size(75, 23)
        Me.btnAddPart.TabIndex = 24
        Me.btnAddPart.Text = "Add Part to System"
        '
        'mnuCopyEntireRowExcel
        '
        Me.mnuCopyEntireRowExcel.Name = "mnuCopyEntireRowExcel"
        Me.mnuCopyEntireRowExcel.Size = New System.Drawing.Size(147, 22)
        Me.mnuCopyEntireRowExcel.Text = "&Excel Format"
        Me.mnuCopyEntireRowExcel.Visible = False
        '
        'lblManufacturer
        '
        Me.lblManufacturer.AutoSize = True
        Me.lblManufacturer.Location = New System.Drawing.Point(3, 9)
        Me.lblManufacturer.Name = "lblManufacturer"
        Me.lblManufacturer.Size = New System.Drawing.Size(73, 13)
        Me.lblManufacturer.TabIndex = 13
        Me.lblManufacturer.Text = "Manufacturer:"
        Me.lblManufacturer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'mnuCopyEntireRow
        '
        Me.mnuCopyEntireRow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyEntireRowExcel, Me.mnuCopyEntireRowText})
        Me.mnuCopyEntireRow.Name = "mnuCopyEntireRow"
        Me.mnuCopyEntireRow.Size = New System.Drawing.Size(151, 22)
        Me.mnuCopyEntireRow.Text = "Copy Entire &Row"
        '
        'dgParts
        '
        Me.dgParts.AlternatingBackColor = System.Drawing.SystemColors.ScrollBar
        Me.dgParts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgParts.CaptionVisible = False
        Me.dgParts.ContextMenuStrip = Me.mnuPartsDataGridContext
        Me.dgParts.DataMember = ""
        Me.dgParts.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgParts.Location = New System.Drawing.Point(3, 159)
        Me.dgParts.Name = "dgParts"
        Me.dgParts.ReadOnly = True
        Me.dgParts.RowHeadersVisible = False
        Me.dgParts.RowHeaderWidth = 0
        Me.dgParts.Size = New System.Drawing.Size(672, 274)
        Me.dgParts.TabIndex = 21
        '
        'mnuPartsDataGridContext
        '
        Me.mnuPartsDataGridContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyPartNumber, Me.mnuCopyDescription, Me.ToolStripSeparator1, Me.mnuCopyMfgPrice, Me.mnuCopyVendorPrice, Me.ToolStripMenuItem1, Me.mnuCopyEntireRow})
        Me.mnuPartsDataGridContext.Name = "mnuPartsDataGridContext"
        Me.mnuPartsDataGridContext.ShowImageMargin = False
        Me.mnuPartsDataGridContext.Size = New System.Drawing.Size(152, 126)
        '
        'mnuCopyPartNumber
        '
        Me.mnuCopyPartNumber.Name = "mnuCopyPartNumber"
        Me.mnuCopyPartNumber.Size = New System.Drawing.Size(151, 22)
        Me.mnuCopyPartNumber.Text = "Copy Part &Number"
        '
        'mnuCopyDescription
        '
        Me.mnuCopyDescription.Name = "mnuCopyDescription"
        Me.mnuCopyDescription.Size = New System.Drawing.Size(151, 22)
        Me.mnuCopyDescription.Text = "Copy &Description"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(148, 6)
        '
        'mnuCopyMfgPrice
        '
        Me.mnuCopyMfgPrice.Name = "mnuCopyMfgPrice"
        Me.mnuCopyMfgPrice.Size = New System.Drawing.Size(151, 22)
        Me.mnuCopyMfgPrice.Text = "Copy Mfg &List Price"
        '
        'mnuCopyVendorPrice
        '
        Me.mnuCopyVendorPrice.Name = "mnuCopyVendorPrice"
        Me.mnuCopyVendorPrice.Size = New System.Drawing.Size(151, 22)
        Me.mnuCopyVendorPrice.Text = "Copy &Vendor Price"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(148, 6)
        '
        'cbxManufacturer
        '
        Me.cbxManufacturer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxManufacturer.Location = New System.Drawing.Point(83, 7)
        Me.cbxManufacturer.MaxLength = 32
        Me.cbxManufacturer.Name = "cbxManufacturer"
        Me.cbxManufacturer.Size = New System.Drawing.Size(208, 21)
        Me.cbxManufacturer.TabIndex = 14
        '
        'cbxPdfType
        '
        Me.cbxPdfType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbxPdfType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPdfType.FormattingEnabled = True
        Me.cbxPdfType.Items.AddRange(New Object() {"Default PDF", "Submittal PDF", "Installation PDF", "Other PDF"})
        Me.cbxPdfType.Location = New System.Drawing.Point(193, 441)
        Me.cbxPdfType.Name = "cbxPdfType"
        Me.cbxPdfType.Size = New System.Drawing.Size(121, 21)
        Me.cbxPdfType.TabIndex = 26
        '
        'uctDsPartFind
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpFilters)
        Me.Controls.Add(Me.chkTopParts)
        Me.Controls.Add(Me.btnResetFilters)
        Me.Controls.Add(Me.txtPartNumber)
        Me.Controls.Add(Me.lblPartNumber)
        Me.Controls.Add(Me.btnViewPdf)
        Me.Controls.Add(Me.chkTestedParts)
        Me.Controls.Add(Me.lblMatchCount)
        Me.Controls.Add(Me.lblManufacturer)
        Me.Controls.Add(Me.btnAddPart)
        Me.Controls.Add(Me.dgParts)
        Me.Controls.Add(Me.cbxManufacturer)
        Me.Controls.Add(Me.cbxPdfType)
        Me.Name = "uctDsPartFind"
        Me.Size = New System.Drawing.Size(686, 470)
        Me.grpFilters.ResumeLayout(False)
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuPartsDataGridContext.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Protected WithEvents btnResetFilters As System.Windows.Forms.Button
    Protected WithEvents chkAutoRefresh As System.Windows.Forms.CheckBox
    Protected WithEvents grpFilters As System.Windows.Forms.GroupBox
    Protected WithEvents btnRefresh As System.Windows.Forms.Button
    Protected WithEvents chkTopParts As System.Windows.Forms.CheckBox
    Friend WithEvents mnuCopyEntireRowText As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents txtPartNumber As System.Windows.Forms.TextBox
    Protected WithEvents btnViewPdf As System.Windows.Forms.Button
    Public WithEvents chkTestedParts As System.Windows.Forms.CheckBox
    Protected WithEvents lblMatchCount As System.Windows.Forms.Label
    Protected WithEvents btnAddPart As System.Windows.Forms.Button
    Friend WithEvents mnuCopyEntireRowExcel As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents lblManufacturer As System.Windows.Forms.Label
    Friend WithEvents mnuCopyEntireRow As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents dgParts As System.Windows.Forms.DataGrid
    Friend WithEvents mnuPartsDataGridContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCopyPartNumber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyDescription As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCopyMfgPrice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyVendorPrice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents cbxManufacturer As System.Windows.Forms.ComboBox
    Protected WithEvents cbxPdfType As System.Windows.Forms.ComboBox
    Public WithEvents lblPartNumber As System.Windows.Forms.Label

End Class
