<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBillOfMaterials
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmBillOfMaterials))
        Me.btnRun = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.grpPages = New System.Windows.Forms.GroupBox
        Me.lblSystem = New System.Windows.Forms.Label
        Me.cbxSystem = New System.Windows.Forms.ComboBox
        Me.optPagesAllPages = New System.Windows.Forms.RadioButton
        Me.optPagesThisPageOnly = New System.Windows.Forms.RadioButton
        Me.grpGroupBy = New System.Windows.Forms.GroupBox
        Me.optGroupByTrade = New System.Windows.Forms.RadioButton
        Me.optGroupBySubSystemTrade = New System.Windows.Forms.RadioButton
        Me.optGroupBySubSustem = New System.Windows.Forms.RadioButton
        Me.optGroupBySystemTrade = New System.Windows.Forms.RadioButton
        Me.optGroupBySystem = New System.Windows.Forms.RadioButton
        Me.optGroupByNone = New System.Windows.Forms.RadioButton
        Me.grpShowColumns = New System.Windows.Forms.GroupBox
        Me.chkShowBomTag = New System.Windows.Forms.CheckBox
        Me.optShowManufacturer = New System.Windows.Forms.RadioButton
        Me.optShowVendor = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkOverrideShowOnBomForAccessories = New System.Windows.Forms.CheckBox
        Me.chkOverrideShowOnBomForParts = New System.Windows.Forms.CheckBox
        Me.pbStatus = New System.Windows.Forms.ProgressBar
        Me.lblScanning = New System.Windows.Forms.Label
        Me.grpPages.SuspendLayout()
        Me.grpGroupBy.SuspendLayout()
        Me.grpShowColumns.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnRun
        '
        Me.btnRun.Location = New System.Drawing.Point(224, 256)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.TabIndex = 6
        Me.btnRun.Text = "Update"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(309, 256)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Close"
        '
        'grpPages
        '
        Me.grpPages.Controls.Add(Me.lblSystem)
        Me.grpPages.Controls.Add(Me.cbxSystem)
        Me.grpPages.Controls.Add(Me.optPagesAllPages)
        Me.grpPages.Controls.Add(Me.optPagesThisPageOnly)
        Me.grpPages.Location = New System.Drawing.Point(8, 8)
        Me.grpPages.Name = "grpPages"
        Me.grpPages.Size = New System.Drawing.Size(208, 96)
        Me.grpPages.TabIndex = 0
        Me.grpPages.TabStop = False
        Me.grpPages.Text = "Show Parts From"
        '
        'lblSystem
        '
        Me.lblSystem.AutoSize = True
        Me.lblSystem.Location = New System.Drawing.Point(16, 68)
        Me.lblSystem.Name = "lblSystem"
        Me.lblSystem.Size = New System.Drawing.Size(45, 16)
        Me.lblSystem.TabIndex = 2
        Me.lblSystem.Text = "System:"
        '
        'cbxSystem
        '
        Me.cbxSystem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSystem.Location = New System.Drawing.Point(62, 66)
        Me.cbxSystem.Name = "cbxSystem"
        Me.cbxSystem.Size = New System.Drawing.Size(128, 21)
        Me.cbxSystem.TabIndex = 3
        '
        'optPagesAllPages
        '
        Me.optPagesAllPages.Location = New System.Drawing.Point(16, 40)
        Me.optPagesAllPages.Name = "optPagesAllPages"
        Me.optPagesAllPages.TabIndex = 1
        Me.optPagesAllPages.Text = "All Pages"
        '
        'optPagesThisPageOnly
        '
        Me.optPagesThisPageOnly.Checked = True
        Me.optPagesThisPageOnly.Location = New System.Drawing.Point(16, 16)
        Me.optPagesThisPageOnly.Name = "optPagesThisPageOnly"
        Me.optPagesThisPageOnly.TabIndex = 0
        Me.optPagesThisPageOnly.TabStop = True
        Me.optPagesThisPageOnly.Text = "This Page Only"
        '
        'grpGroupBy
        '
        Me.grpGroupBy.Controls.Add(Me.optGroupByTrade)
        Me.grpGroupBy.Controls.Add(Me.optGroupBySubSystemTrade)
        Me.grpGroupBy.Controls.Add(Me.optGroupBySubSustem)
        Me.grpGroupBy.Controls.Add(Me.optGroupBySystemTrade)
        Me.grpGroupBy.Controls.Add(Me.optGroupBySystem)
        Me.grpGroupBy.Controls.Add(Me.optGroupByNone)
        Me.grpGroupBy.Location = New System.Drawing.Point(8, 112)
        Me.grpGroupBy.Name = "grpGroupBy"
        Me.grpGroupBy.Size = New System.Drawing.Size(208, 168)
        Me.grpGroupBy.TabIndex = 1
        Me.grpGroupBy.TabStop = False
        Me.grpGroupBy.Text = "Group Parts By"
        '
        'optGroupByTrade
        '
        Me.optGroupByTrade.Location = New System.Drawing.Point(16, 64)
        Me.optGroupByTrade.Name = "optGroupByTrade"
        Me.optGroupByTrade.TabIndex = 2
        Me.optGroupByTrade.Text = "Trade"
        '
        'optGroupBySubSystemTrade
        '
        Me.optGroupBySubSystemTrade.Location = New System.Drawing.Point(16, 136)
        Me.optGroupBySubSystemTrade.Name = "optGroupBySubSystemTrade"
        Me.optGroupBySubSystemTrade.Size = New System.Drawing.Size(168, 24)
        Me.optGroupBySubSystemTrade.TabIndex = 5
        Me.optGroupBySubSystemTrade.Text = "Sub-System, then Trade"
        '
        'optGroupBySubSustem
        '
        Me.optGroupBySubSustem.Location = New System.Drawing.Point(16, 112)
        Me.optGroupBySubSustem.Name = "optGroupBySubSustem"
        Me.optGroupBySubSustem.TabIndex = 4
        Me.optGroupBySubSustem.Text = "Sub-System"
        '
        'optGroupBySystemTrade
        '
        Me.optGroupBySystemTrade.Location = New System.Drawing.Point(16, 88)
        Me.optGroupBySystemTrade.Name = "optGroupBySystemTrade"
        Me.optGroupBySystemTrade.Size = New System.Drawing.Size(144, 24)
        Me.optGroupBySystemTrade.TabIndex = 3
        Me.optGroupBySystemTrade.Text = "System, then Trade"
        '
        'optGroupBySystem
        '
        Me.optGroupBySystem.Location = New System.Drawing.Point(16, 40)
        Me.optGroupBySystem.Name = "optGroupBySystem"
        Me.optGroupBySystem.TabIndex = 1
        Me.optGroupBySystem.Text = "System"
        '
        'optGroupByNone
        '
        Me.optGroupByNone.Checked = True
        Me.optGroupByNone.Location = New System.Drawing.Point(16, 16)
        Me.optGroupByNone.Name = "optGroupByNone"
        Me.optGroupByNone.TabIndex = 0
        Me.optGroupByNone.TabStop = True
        Me.optGroupByNone.Text = "No Groupings"
        '
        'grpShowColumns
        '
        Me.grpShowColumns.Controls.Add(Me.chkShowBomTag)
        Me.grpShowColumns.Controls.Add(Me.optShowManufacturer)
        Me.grpShowColumns.Controls.Add(Me.optShowVendor)
        Me.grpShowColumns.Location = New System.Drawing.Point(224, 8)
        Me.grpShowColumns.Name = "grpShowColumns"
        Me.grpShowColumns.Size = New System.Drawing.Size(160, 96)
        Me.grpShowColumns.TabIndex = 2
        Me.grpShowColumns.TabStop = False
        Me.grpShowColumns.Text = "Columns to Show"
        '
        'chkShowBomTag
        '
        Me.chkShowBomTag.Checked = True
        Me.chkShowBomTag.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowBomTag.Location = New System.Drawing.Point(8, 16)
        Me.chkShowBomTag.Name = "chkShowBomTag"
        Me.chkShowBomTag.Size = New System.Drawing.Size(140, 24)
        Me.chkShowBomTag.TabIndex = 0
        Me.chkShowBomTag.Text = "Show BOM Tags"
        '
        'optShowManufacturer
        '
        Me.optShowManufacturer.Location = New System.Drawing.Point(8, 64)
        Me.optShowManufacturer.Name = "optShowManufacturer"
        Me.optShowManufacturer.Size = New System.Drawing.Size(120, 24)
        Me.optShowManufacturer.TabIndex = 2
        Me.optShowManufacturer.Text = "Show Manufacturer"
        '
        'optShowVendor
        '
        Me.optShowVendor.Checked = True
        Me.optShowVendor.Location = New System.Drawing.Point(8, 40)
        Me.optShowVendor.Name = "optShowVendor"
        Me.optShowVendor.TabIndex = 1
        Me.optShowVendor.TabStop = True
        Me.optShowVendor.Text = "Show Vendor"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkOverrideShowOnBomForAccessories)
        Me.GroupBox1.Controls.Add(Me.chkOverrideShowOnBomForParts)
        Me.GroupBox1.Location = New System.Drawing.Point(224, 112)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(160, 72)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Override ""Show on BOM"""
        '
        'chkOverrideShowOnBomForAccessories
        '
        Me.chkOverrideShowOnBomForAccessories.Location = New System.Drawing.Point(8, 40)
        Me.chkOverrideShowOnBomForAccessories.Name = "chkOverrideShowOnBomForAccessories"
        Me.chkOverrideShowOnBomForAccessories.Size = New System.Drawing.Size(144, 24)
        Me.chkOverrideShowOnBomForAccessories.TabIndex = 1
        Me.chkOverrideShowOnBomForAccessories.Text = "Include all Accessories"
        '
        'chkOverrideShowOnBomForParts
        '
        Me.chkOverrideShowOnBomForParts.Location = New System.Drawing.Point(8, 16)
        Me.chkOverrideShowOnBomForParts.Name = "chkOverrideShowOnBomForParts"
        Me.chkOverrideShowOnBomForParts.TabIndex = 0
        Me.chkOverrideShowOnBomForParts.Text = "Include all Parts"
        '
        'pbStatus
        '
        Me.pbStatus.Location = New System.Drawing.Point(224, 216)
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(160, 16)
        Me.pbStatus.TabIndex = 5
        Me.pbStatus.Visible = False
        '
        'lblScanning
        '
        Me.lblScanning.Location = New System.Drawing.Point(224, 200)
        Me.lblScanning.Name = "lblScanning"
        Me.lblScanning.TabIndex = 4
        Me.lblScanning.Text = "Scanning..."
        Me.lblScanning.Visible = False
        '
        'frmBillOfMaterials
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(390, 288)
        Me.Controls.Add(Me.pbStatus)
        Me.Controls.Add(Me.lblScanning)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpShowColumns)
        Me.Controls.Add(Me.grpGroupBy)
        Me.Controls.Add(Me.grpPages)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnRun)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBillOfMaterials"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Bill of Materials"
        Me.grpPages.ResumeLayout(False)
        Me.grpGroupBy.ResumeLayout(False)
        Me.grpShowColumns.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnRun As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents grpPages As System.Windows.Forms.GroupBox
    Friend WithEvents optPagesThisPageOnly As System.Windows.Forms.RadioButton
    Friend WithEvents optPagesAllPages As System.Windows.Forms.RadioButton
    Friend WithEvents lblSystem As System.Windows.Forms.Label
    Friend WithEvents grpGroupBy As System.Windows.Forms.GroupBox
    Friend WithEvents optGroupByNone As System.Windows.Forms.RadioButton
    Friend WithEvents optGroupBySystem As System.Windows.Forms.RadioButton
    Friend WithEvents optGroupBySystemTrade As System.Windows.Forms.RadioButton
    Friend WithEvents optGroupBySubSustem As System.Windows.Forms.RadioButton
    Friend WithEvents optGroupBySubSystemTrade As System.Windows.Forms.RadioButton
    Friend WithEvents grpShowColumns As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkOverrideShowOnBomForParts As System.Windows.Forms.CheckBox
    Friend WithEvents cbxSystem As System.Windows.Forms.ComboBox
    Friend WithEvents optGroupByTrade As System.Windows.Forms.RadioButton
    Friend WithEvents chkOverrideShowOnBomForAccessories As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowBomTag As System.Windows.Forms.CheckBox
    Friend WithEvents pbStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents lblScanning As System.Windows.Forms.Label
    Public WithEvents optShowVendor As System.Windows.Forms.RadioButton
    Public WithEvents optShowManufacturer As System.Windows.Forms.RadioButton
#End Region
End Class
