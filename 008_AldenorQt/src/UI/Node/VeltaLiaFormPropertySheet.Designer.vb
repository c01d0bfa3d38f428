Namespace UI.Node
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormPropertySheet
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
        Me.dgvProperties = New System.Windows.Forms.DataGridView()
        Me.chkShowChildDevices = New System.Windows.Forms.CheckBox()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnExportToExcel = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExportToExcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuEditFill = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditFillDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInsert = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInsertObject = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDataCopyFromLinked = New System.Windows.Forms.ToolStripMenuItem()
        Me.cbxReport = New System.Windows.Forms.ComboBox()
        Me.lblReport = New System.Windows.Forms.Label()
        CType(Me.dgvProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvProperties
        '
        Me.dgvProperties.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvProperties.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvProperties.Location = New System.Drawing.Point(12, 62)
        Me.dgvProperties.Name = "dgvProperties"
        Me.dgvProperties.Size = New System.Drawing.Size(762, 365)
        Me.dgvProperties.TabIndex = 0
        '
        'chkShowChildDevices
        '
        Me.chkShowChildDevices.AutoSize = True
        Me.chkShowChildDevices.Location = New System.Drawing.Point(12, 39)
        Me.chkShowChildDevices.Name = "chkShowChildDevices"
        Me.chkShowChildDevices.Size = New System.Drawing.Size(203, 17)
        Me.chkShowChildDevices.TabIndex = 1
        Me.chkShowChildDevices.Text = "Also Show Properties from Child Items"
        Me.chkShowChildDevices.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Location = New System.Drawing.Point(117, 433)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(75, 23)
        Me.btnRefresh.TabIndex = 2
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnExportToExcel
        '
        Me.btnExportToExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExportToExcel.Location = New System.Drawing.Point(12, 433)
        Me.btnExportToExcel.Name = "btnExportToExcel"
        Me.btnExportToExcel.Size = New System.Drawing.Size(99, 23)
        Me.btnExportToExcel.TabIndex = 3
        Me.btnExportToExcel.Text = "Export To Excel"
        Me.btnExportToExcel.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuEdit, Me.mnuInsert, Me.mnuData})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(786, 24)
        Me.MenuStrip1.TabIndex = 8
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileExportToExcel})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(35, 20)
        Me.mnuFile.Text = "&File"
        '
        'mnuFileExportToExcel
        '
        Me.mnuFileExportToExcel.Name = "mnuFileExportToExcel"
        Me.mnuFileExportToExcel.Size = New System.Drawing.Size(158, 22)
        Me.mnuFileExportToExcel.Text = "&Export to Excel"
        '
        'mnuEdit
        '
        Me.mnuEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditCut, Me.mnuEditCopy, Me.mnuEditPaste, Me.ToolStripMenuItem1, Me.mnuEditFill, Me.mnuEditDelete})
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.Size = New System.Drawing.Size(37, 20)
        Me.mnuEdit.Text = "&Edit"
        '
        'mnuEditCut
        '
        Me.mnuEditCut.Enabled = False
        Me.mnuEditCut.Name = "mnuEditCut"
        Me.mnuEditCut.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.mnuEditCut.Size = New System.Drawing.Size(150, 22)
        Me.mnuEditCut.Text = "Cu&t"
        '
        'mnuEditCopy
        '
        Me.mnuEditCopy.Name = "mnuEditCopy"
        Me.mnuEditCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuEditCopy.Size = New System.Drawing.Size(150, 22)
        Me.mnuEditCopy.Text = "&Copy"
        '
        'mnuEditPaste
        '
        Me.mnuEditPaste.Name = "mnuEditPaste"
        Me.mnuEditPaste.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.mnuEditPaste.Size = New System.Drawing.Size(150, 22)
        Me.mnuEditPaste.Text = "&Paste"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(147, 6)
        '
        'mnuEditFill
        '
        Me.mnuEditFill.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuEditFillDown})
        Me.mnuEditFill.Name = "mnuEditFill"
        Me.mnuEditFill.Size = New System.Drawing.Size(150, 22)
        Me.mnuEditFill.Text = "F&ill"
        '
        'mnuEditFillDown
        '
        Me.mnuEditFillDown.Name = "mnuEditFillDown"
        Me.mnuEditFillDown.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.mnuEditFillDown.Size = New System.Drawing.Size(151, 22)
        Me.mnuEditFillDown.Text = "&Down"
        '
        'mnuEditDelete
        '
        Me.mnuEditDelete.Name = "mnuEditDelete"
        Me.mnuEditDelete.Size = New System.Drawing.Size(150, 22)
        Me.mnuEditDelete.Text = "&Delete"
        '
        'mnuInsert
        '
        Me.mnuInsert.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuInsertObject})
        Me.mnuInsert.Name = "mnuInsert"
        Me.mnuInsert.Size = New System.Drawing.Size(48, 20)
        Me.mnuInsert.Text = "&Insert"
        '
        'mnuInsertObject
        '
        Me.mnuInsertObject.Name = "mnuInsertObject"
        Me.mnuInsertObject.Size = New System.Drawing.Size(117, 22)
        Me.mnuInsertObject.Text = "Object"
        '
        'mnuData
        '
        Me.mnuData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDataCopyFromLinked})
        Me.mnuData.Name = "mnuData"
        Me.mnuData.Size = New System.Drawing.Size(42, 20)
        Me.mnuData.Text = "&Data"
        '
        'mnuDataCopyFromLinked
        '
        Me.mnuDataCopyFromLinked.Name = "mnuDataCopyFromLinked"
        Me.mnuDataCopyFromLinked.Size = New System.Drawing.Size(254, 22)
        Me.mnuDataCopyFromLinked.Text = "Copy Values from Linked Devices..."
        '
        'cbxReport
        '
        Me.cbxReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxReport.FormattingEnabled = True
        Me.cbxReport.Location = New System.Drawing.Point(593, 35)
        Me.cbxReport.Name = "cbxReport"
        Me.cbxReport.Size = New System.Drawing.Size(181, 21)
        Me.cbxReport.Sorted = True
        Me.cbxReport.TabIndex = 10
        '
        'lblReport
        '
        Me.lblReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblReport.AutoSize = True
        Me.lblReport.Location = New System.Drawing.Point(514, 38)
        Me.lblReport.Name = "lblReport"
        Me.lblReport.Size = New System.Drawing.Size(73, 13)
        Me.lblReport.TabIndex = 9
        Me.lblReport.Text = "Report Name:"
        '
        'VeltaLiaFormPropertySheet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(786, 464)
        Me.Controls.Add(Me.cbxReport)
        Me.Controls.Add(Me.lblReport)
        Me.Controls.Add(Me.btnExportToExcel)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.chkShowChildDevices)
        Me.Controls.Add(Me.dgvProperties)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "VeltaLiaFormPropertySheet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Property Sheet"
        CType(Me.dgvProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvProperties As System.Windows.Forms.DataGridView
    Friend WithEvents chkShowChildDevices As System.Windows.Forms.CheckBox
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnExportToExcel As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileExportToExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditFill As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditFillDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDataCopyFromLinked As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInsert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInsertObject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cbxReport As System.Windows.Forms.ComboBox
    Friend WithEvents lblReport As System.Windows.Forms.Label
End Class
End Namespace
