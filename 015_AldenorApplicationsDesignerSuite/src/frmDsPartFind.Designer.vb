Partial Class frmDsPartFind
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents lblManufacturer As System.Windows.Forms.Label
    Public WithEvents cbxManufacturer As System.Windows.Forms.ComboBox
    Public WithEvents lblPartNumber As System.Windows.Forms.Label
    Public WithEvents txtPartNumber As System.Windows.Forms.TextBox
    Protected WithEvents dgParts As System.Windows.Forms.DataGrid
    Protected WithEvents btnRefresh As System.Windows.Forms.Button
    Protected WithEvents chkAutoRefresh As System.Windows.Forms.CheckBox
    Protected WithEvents chkTopParts As System.Windows.Forms.CheckBox
    Public WithEvents chkTestedParts As System.Windows.Forms.CheckBox
    Protected WithEvents grpFilters As System.Windows.Forms.GroupBox
    Protected WithEvents btnCancel As System.Windows.Forms.Button
    Protected WithEvents btnOk As System.Windows.Forms.Button
    Protected WithEvents lblMatchCount As System.Windows.Forms.Label
    Protected WithEvents cbxPdfType As System.Windows.Forms.ComboBox
    Protected WithEvents btnResetFilters As System.Windows.Forms.Button
    Friend WithEvents mnuPartsDataGridContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCopyPartNumber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyDescription As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyVendorPrice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCopyMfgPrice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCopyEntireRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyEntireRowExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCopyEntireRowText As System.Windows.Forms.ToolStripMenuItem
    Protected WithEvents btnViewPdf As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDsPartFind))
        Me.chkAutoRefresh = New System.Windows.Forms.CheckBox
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.lblManufacturer = New System.Windows.Forms.Label
        Me.cbxManufacturer = New System.Windows.Forms.ComboBox
        Me.dgParts = New System.Windows.Forms.DataGrid
        Me.mnuPartsDataGridContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCopyPartNumber = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyDescription = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCopyMfgPrice = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyVendorPrice = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuCopyEntireRow = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyEntireRowExcel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCopyEntireRowText = New System.Windows.Forms.ToolStripMenuItem
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.lblMatchCount = New System.Windows.Forms.Label
        Me.chkTopParts = New System.Windows.Forms.CheckBox
        Me.chkTestedParts = New System.Windows.Forms.CheckBox
        Me.btnViewPdf = New System.Windows.Forms.Button
        Me.lblPartNumber = New System.Windows.Forms.Label
        Me.txtPartNumber = New System.Windows.Forms.TextBox
        Me.grpFilters = New System.Windows.Forms.GroupBox
        Me.btnResetFilters = New System.Windows.Forms.Button
        Me.cbxPdfType = New System.Windows.Forms.ComboBox
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuPartsDataGridContext.SuspendLayout()
        Me.grpFilters.SuspendLayout()
        Me.SuspendLayout()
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
        'lblManufacturer
        '
        Me.lblManufacturer.AutoSize = True
        Me.lblManufacturer.Location = New System.Drawing.Point(8, 8)
        Me.lblManufacturer.Name = "lblManufacturer"
        Me.lblManufacturer.Size = New System.Drawing.Size(73, 13)
        Me.lblManufacturer.TabIndex = 0
        Me.lblManufacturer.Text = "Manufacturer:"
        Me.lblManufacturer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxManufacturer
        '
        Me.cbxManufacturer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxManufacturer.Location = New System.Drawing.Point(88, 6)
        Me.cbxManufacturer.MaxLength = 32
        Me.cbxManufacturer.Name = "cbxManufacturer"
        Me.cbxManufacturer.Size = New System.Drawing.Size(208, 21)
        Me.cbxManufacturer.TabIndex = 1
        '
        'dgParts
        '
        Me.dgParts.AlternatingBackColor = System.Drawing.SystemColors.ScrollBar
        Me.dgParts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgParts.CaptionVisible = False
        Me.dgParts.ContextMenuStrip = Me.mnuPartsDataGridContext
        Me.dgParts.DataMember = ""
        Me.dgParts.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgParts.Location = New System.Drawing.Point(8, 232)
        Me.dgParts.Name = "dgParts"
        Me.dgParts.ReadOnly = True
        Me.dgParts.RowHeadersVisible = False
        Me.dgParts.RowHeaderWidth = 0
        Me.dgParts.Size = New System.Drawing.Size(598, 168)
        Me.dgParts.TabIndex = 7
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
        'mnuCopyEntireRow
        '
        Me.mnuCopyEntireRow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopyEntireRowExcel, Me.mnuCopyEntireRowText})
        Me.mnuCopyEntireRow.Name = "mnuCopyEntireRow"
        Me.mnuCopyEntireRow.Size = New System.Drawing.Size(151, 22)
        Me.mnuCopyEntireRow.Text = "Copy Entire &Row"
        '
        'mnuCopyEntireRowExcel
        '
        Me.mnuCopyEntireRowExcel.Name = "mnuCopyEntireRowExcel"
        Me.mnuCopyEntireRowExcel.Size = New System.Drawing.Size(147, 22)
        Me.mnuCopyEntireRowExcel.Text = "&Excel Format"
        Me.mnuCopyEntireRowExcel.Visible = False
        '
        'mnuCopyEntireRowText
        '
        Me.mnuCopyEntireRowText.Name = "mnuCopyEntireRowText"
        Me.mnuCopyEntireRowText.Size = New System.Drawing.Size(147, 22)
        Me.mnuCopyEntireRowText.Text = "&Text Format"
        Me.mnuCopyEntireRowText.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(531, 408)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOk.Enabled = False
        Me.btnOk.Location = New System.Drawing.Point(446, 408)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 10
        Me.btnOk.Text = "Select"
        '
        'lblMatchCount
        '
        Me.lblMatchCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblMatchCount.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMatchCount.Location = New System.Drawing.Point(8, 408)
        Me.lblMatchCount.Name = "lblMatchCount"
        Me.lblMatchCount.Size = New System.Drawing.Size(100, 23)
        Me.lblMatchCount.TabIndex = 8
        Me.lblMatchCount.Text = "Matches: 0"
        Me.lblMatchCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkTopParts
        '
        Me.chkTopParts.Location = New System.Drawing.Point(416, 32)
        Me.chkTopParts.Name = "chkTopParts"
        Me.chkTopParts.Size = New System.Drawing.Size(136, 24)
        Me.chkTopParts.TabIndex = 5
        Me.chkTopParts.Text = "Show Only Top Parts"
        '
        'chkTestedParts
        '
        Me.chkTestedParts.Location = New System.Drawing.Point(264, 32)
        Me.chkTestedParts.Name = "chkTestedParts"
        Me.chkTestedParts.Size = New System.Drawing.Size(160, 24)
        Me.chkTestedParts.TabIndex = 4
        Me.chkTestedParts.Text = "Show Only Tested Parts"
        '
        'btnViewPdf
        '
        Me.btnViewPdf.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnViewPdf.Enabled = False
        Me.btnViewPdf.Location = New System.Drawing.Point(120, 408)
        Me.btnViewPdf.Name = "btnViewPdf"
        Me.btnViewPdf.Size = New System.Drawing.Size(72, 24)
        Me.btnViewPdf.TabIndex = 9
        Me.btnViewPdf.Text = "View PDF"
        '
        'lblPartNumber
        '
        Me.lblPartNumber.AutoSize = True
        Me.lblPartNumber.Location = New System.Drawing.Point(11, 34)
        Me.lblPartNumber.Name = "lblPartNumber"
        Me.lblPartNumber.Size = New System.Drawing.Size(69, 13)
        Me.lblPartNumber.TabIndex = 2
        Me.lblPartNumber.Text = "Part Number:"
        Me.lblPartNumber.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPartNumber
        '
        Me.txtPartNumber.Location = New System.Drawing.Point(88, 32)
        Me.txtPartNumber.Name = "txtPartNumber"
        Me.txtPartNumber.Size = New System.Drawing.Size(144, 20)
        Me.txtPartNumber.TabIndex = 3
        '
        'grpFilters
        '
        Me.grpFilters.Controls.Add(Me.chkAutoRefresh)
        Me.grpFilters.Controls.Add(Me.btnRefresh)
        Me.grpFilters.Location = New System.Drawing.Point(8, 72)
        Me.grpFilters.Name = "grpFilters"
        Me.grpFilters.Size = New System.Drawing.Size(544, 80)
        Me.grpFilters.TabIndex = 6
        Me.grpFilters.TabStop = False
        Me.grpFilters.Text = "Additional Filters"
        '
        'btnResetFilters
        '
        Me.btnResetFilters.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnResetFilters.Location = New System.Drawing.Point(359, 408)
        Me.btnResetFilters.Name = "btnResetFilters"
        Me.btnResetFilters.Size = New System.Drawing.Size(81, 23)
        Me.btnResetFilters.TabIndex = 2
        Me.btnResetFilters.Text = "Reset Filters"
        Me.btnResetFilters.UseVisualStyleBackColor = True
        '
        'cbxPdfType
        '
        Me.cbxPdfType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbxPdfType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPdfType.FormattingEnabled = True
        Me.cbxPdfType.Items.AddRange(New Object() {"Default PDF", "Submittal PDF", "Installation PDF", "Other PDF"})
        Me.cbxPdfType.Location = New System.Drawing.Point(198, 410)
        Me.cbxPdfType.Name = "cbxPdfType"
        Me.cbxPdfType.Size = New System.Drawing.Size(121, 21)
        Me.cbxPdfType.TabIndex = 12
        '
        'frmDsPartFind
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(614, 438)
        Me.Controls.Add(Me.btnResetFilters)
        Me.Controls.Add(Me.cbxPdfType)
        Me.Controls.Add(Me.grpFilters)
        Me.Controls.Add(Me.chkTopParts)
        Me.Controls.Add(Me.txtPartNumber)
        Me.Controls.Add(Me.lblPartNumber)
        Me.Controls.Add(Me.lblManufacturer)
        Me.Controls.Add(Me.btnViewPdf)
        Me.Controls.Add(Me.chkTestedParts)
        Me.Controls.Add(Me.lblMatchCount)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.dgParts)
        Me.Controls.Add(Me.cbxManufacturer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(622, 472)
        Me.Name = "frmDsPartFind"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select a Part"
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuPartsDataGridContext.ResumeLayout(False)
        Me.grpFilters.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
