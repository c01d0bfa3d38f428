Partial Class frmDsPartPropertiesSmartClone
    Inherits Aldenor.Applications.DesignerSuite.frmDsPartProperties

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents tabSmartClone As System.Windows.Forms.TabPage
    Friend WithEvents tctlSmartClone As System.Windows.Forms.TabControl
    Friend WithEvents tabSmartClonePartFilters As System.Windows.Forms.TabPage
    Friend WithEvents tabSmartCloneProperties As System.Windows.Forms.TabPage
    Friend WithEvents txtPnFilterMfgPartNumber As Aldenor.IO.LabeledTextBox
    Friend WithEvents txtPnFilterLookupCode As Aldenor.IO.LabeledTextBox
    Friend WithEvents txtPnFilterSoccBitmap As Aldenor.IO.LabeledTextBox
    Friend WithEvents cbxPnFilterDatabaseName As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cbxPnFilterMfgID As System.Windows.Forms.ComboBox
    Friend WithEvents optPartFilterTypeNone As System.Windows.Forms.RadioButton
    Friend WithEvents optPartFilterTypeFields As System.Windows.Forms.RadioButton
    Friend WithEvents optPartFilterTypeQuery As System.Windows.Forms.RadioButton
    Friend WithEvents grpPartFilterFields As System.Windows.Forms.GroupBox
    Friend WithEvents grpPartFilterQuery As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents btnPartFilterQueryCreate As System.Windows.Forms.Button
    Friend WithEvents txtPartFilterQuery As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtSmartCloneShapeName As Aldenor.IO.LabeledTextBox
    Friend WithEvents chkHideAccessoriesTab As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowTerminalsTab As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents chkLoadTerminalTextFromDatabase As System.Windows.Forms.CheckBox
    Friend WithEvents chkLoadTerminalCountFromDatabase As System.Windows.Forms.CheckBox
    Friend WithEvents grpTerminalTab As System.Windows.Forms.GroupBox
    Friend WithEvents txtTerminalTabName As Aldenor.IO.LabeledTextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents nudTerminalCount As System.Windows.Forms.NumericUpDown

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.tabSmartClone = New System.Windows.Forms.TabPage
        Me.tctlSmartClone = New System.Windows.Forms.TabControl
        Me.tabSmartCloneProperties = New System.Windows.Forms.TabPage
        Me.chkHideAccessoriesTab = New System.Windows.Forms.CheckBox
        Me.txtSmartCloneShapeName = New Aldenor.IO.LabeledTextBox
        Me.grpTerminalTab = New System.Windows.Forms.GroupBox
        Me.txtTerminalTabName = New Aldenor.IO.LabeledTextBox
        Me.chkLoadTerminalCountFromDatabase = New System.Windows.Forms.CheckBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.chkLoadTerminalTextFromDatabase = New System.Windows.Forms.CheckBox
        Me.nudTerminalCount = New System.Windows.Forms.NumericUpDown
        Me.chkShowTerminalsTab = New System.Windows.Forms.CheckBox
        Me.tabSmartClonePartFilters = New System.Windows.Forms.TabPage
        Me.optPartFilterTypeQuery = New System.Windows.Forms.RadioButton
        Me.optPartFilterTypeFields = New System.Windows.Forms.RadioButton
        Me.grpPartFilterFields = New System.Windows.Forms.GroupBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.cbxPnFilterMfgID = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.cbxPnFilterDatabaseName = New System.Windows.Forms.ComboBox
        Me.txtPnFilterSoccBitmap = New Aldenor.IO.LabeledTextBox
        Me.txtPnFilterLookupCode = New Aldenor.IO.LabeledTextBox
        Me.txtPnFilterMfgPartNumber = New Aldenor.IO.LabeledTextBox
        Me.optPartFilterTypeNone = New System.Windows.Forms.RadioButton
        Me.grpPartFilterQuery = New System.Windows.Forms.GroupBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.btnPartFilterQueryCreate = New System.Windows.Forms.Button
        Me.txtPartFilterQuery = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.TabControl1.SuspendLayout()
        Me.tabTerminals.SuspendLayout()
        Me.tabSmartClone.SuspendLayout()
        Me.tctlSmartClone.SuspendLayout()
        Me.tabSmartCloneProperties.SuspendLayout()
        Me.grpTerminalTab.SuspendLayout()
        CType(Me.nudTerminalCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabSmartClonePartFilters.SuspendLayout()
        Me.grpPartFilterFields.SuspendLayout()
        Me.grpPartFilterQuery.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabSmartClone)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Controls.SetChildIndex(Me.tabTerminals, 0)
        Me.TabControl1.Controls.SetChildIndex(Me.tabSmartClone, 0)
        Me.TabControl1.Controls.SetChildIndex(Me.tabPartInformation, 0)
        '
        'tabTerminals
        '
        Me.tabTerminals.Controls.Add(Me.CheckBox1)
        Me.tabTerminals.Controls.Add(Me.Label18)
        Me.tabTerminals.Controls.Add(Me.TextBox2)
        Me.tabTerminals.Controls.Add(Me.TextBox1)
        Me.tabTerminals.Name = "tabTerminals"
        '
        'tabPartInformation
        '
        Me.tabPartInformation.Name = "tabPartInformation"
        '
        'tabSmartClone
        '
        Me.tabSmartClone.Controls.Add(Me.tctlSmartClone)
        Me.tabSmartClone.Location = New System.Drawing.Point(4, 22)
        Me.tabSmartClone.Name = "tabSmartClone"
        Me.tabSmartClone.Size = New System.Drawing.Size(504, 422)
        Me.tabSmartClone.TabIndex = 2
        Me.tabSmartClone.Text = "Smart Clone"
        '
        'tctlSmartClone
        '
        Me.tctlSmartClone.Controls.Add(Me.tabSmartCloneProperties)
        Me.tctlSmartClone.Controls.Add(Me.tabSmartClonePartFilters)
        Me.tctlSmartClone.Location = New System.Drawing.Point(8, 8)
        Me.tctlSmartClone.Name = "tctlSmartClone"
        Me.tctlSmartClone.SelectedIndex = 0
        Me.tctlSmartClone.Size = New System.Drawing.Size(488, 408)
        Me.tctlSmartClone.TabIndex = 0
        '
        'tabSmartCloneProperties
        '
        Me.tabSmartCloneProperties.Controls.Add(Me.chkHideAccessoriesTab)
        Me.tabSmartCloneProperties.Controls.Add(Me.txtSmartCloneShapeName)
        Me.tabSmartCloneProperties.Controls.Add(Me.grpTerminalTab)
        Me.tabSmartCloneProperties.Location = New System.Drawing.Point(4, 22)
        Me.tabSmartCloneProperties.Name = "tabSmartCloneProperties"
        Me.tabSmartCloneProperties.Size = New System.Drawing.Size(480, 382)
        Me.tabSmartCloneProperties.TabIndex = 1
        Me.tabSmartCloneProperties.Text = "Smart Clone Properties"
        '
        'chkHideAccessoriesTab
        '
        Me.chkHideAccessoriesTab.Checked = True
        Me.chkHideAccessoriesTab.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHideAccessoriesTab.Location = New System.Drawing.Point(16, 48)
        Me.chkHideAccessoriesTab.Name = "chkHideAccessoriesTab"
        Me.chkHideAccessoriesTab.Size = New System.Drawing.Size(152, 16)
        Me.chkHideAccessoriesTab.TabIndex = 1
        Me.chkHideAccessoriesTab.Text = "Hide Accessories Tab"
        '
        'txtSmartCloneShapeName
        '
        Me.txtSmartCloneShapeName.CaptionSpacing = 4
        Me.txtSmartCloneShapeName.LabelText = "Shape Name:"
        Me.txtSmartCloneShapeName.Location = New System.Drawing.Point(8, 16)
        Me.txtSmartCloneShapeName.MaxLength = 32767
        Me.txtSmartCloneShapeName.Name = "txtSmartCloneShapeName"
        Me.txtSmartCloneShapeName.ReadOnly = False
        Me.txtSmartCloneShapeName.Size = New System.Drawing.Size(208, 24)
        Me.txtSmartCloneShapeName.TabIndex = 0
        Me.txtSmartCloneShapeName.TextboxGridWidth = 8
        '
        'grpTerminalTab
        '
        Me.grpTerminalTab.Controls.Add(Me.txtTerminalTabName)
        Me.grpTerminalTab.Controls.Add(Me.chkLoadTerminalCountFromDatabase)
        Me.grpTerminalTab.Controls.Add(Me.Label17)
        Me.grpTerminalTab.Controls.Add(Me.chkLoadTerminalTextFromDatabase)
        Me.grpTerminalTab.Controls.Add(Me.nudTerminalCount)
        Me.grpTerminalTab.Controls.Add(Me.chkShowTerminalsTab)
        Me.grpTerminalTab.Location = New System.Drawing.Point(16, 80)
        Me.grpTerminalTab.Name = "grpTerminalTab"
        Me.grpTerminalTab.Size = New System.Drawing.Size(448, 120)
        Me.grpTerminalTab.TabIndex = 7
        Me.grpTerminalTab.TabStop = False
        Me.grpTerminalTab.Text = "Terminals"
        '
        'txtTerminalTabName
        '
        Me.txtTerminalTabName.CaptionSpacing = 4
        Me.txtTerminalTabName.LabelText = "Terminals Tab Name:"
        Me.txtTerminalTabName.Location = New System.Drawing.Point(184, 44)
        Me.txtTerminalTabName.MaxLength = 32767
        Me.txtTerminalTabName.Name = "txtTerminalTabName"
        Me.txtTerminalTabName.ReadOnly = False
        Me.txtTerminalTabName.Size = New System.Drawing.Size(240, 24)
        Me.txtTerminalTabName.TabIndex = 7
        Me.txtTerminalTabName.TextboxGridWidth = 8
        '
        'chkLoadTerminalCountFromDatabase
        '
        Me.chkLoadTerminalCountFromDatabase.Checked = True
        Me.chkLoadTerminalCountFromDatabase.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLoadTerminalCountFromDatabase.Location = New System.Drawing.Point(24, 96)
        Me.chkLoadTerminalCountFromDatabase.Name = "chkLoadTerminalCountFromDatabase"
        Me.chkLoadTerminalCountFromDatabase.Size = New System.Drawing.Size(336, 16)
        Me.chkLoadTerminalCountFromDatabase.TabIndex = 6
        Me.chkLoadTerminalCountFromDatabase.Text = "Load Terminal Count from Database when User Selects Part"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(8, 24)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(120, 16)
        Me.Label17.TabIndex = 4
        Me.Label17.Text = "Number of Terminals:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkLoadTerminalTextFromDatabase
        '
        Me.chkLoadTerminalTextFromDatabase.Checked = True
        Me.chkLoadTerminalTextFromDatabase.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLoadTerminalTextFromDatabase.Location = New System.Drawing.Point(24, 72)
        Me.chkLoadTerminalTextFromDatabase.Name = "chkLoadTerminalTextFromDatabase"
        Me.chkLoadTerminalTextFromDatabase.Size = New System.Drawing.Size(336, 16)
        Me.chkLoadTerminalTextFromDatabase.TabIndex = 5
        Me.chkLoadTerminalTextFromDatabase.Text = "Load Terminal Text Values from Database when User Selects Part"
        '
        'nudTerminalCount
        '
        Me.nudTerminalCount.Location = New System.Drawing.Point(136, 24)
        Me.nudTerminalCount.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudTerminalCount.Name = "nudTerminalCount"
        Me.nudTerminalCount.Size = New System.Drawing.Size(48, 20)
        Me.nudTerminalCount.TabIndex = 3
        Me.nudTerminalCount.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'chkShowTerminalsTab
        '
        Me.chkShowTerminalsTab.Checked = True
        Me.chkShowTerminalsTab.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowTerminalsTab.Location = New System.Drawing.Point(24, 48)
        Me.chkShowTerminalsTab.Name = "chkShowTerminalsTab"
        Me.chkShowTerminalsTab.Size = New System.Drawing.Size(152, 16)
        Me.chkShowTerminalsTab.TabIndex = 2
        Me.chkShowTerminalsTab.Text = "Show Terminals Tab"
        '
        'tabSmartClonePartFilters
        '
        Me.tabSmartClonePartFilters.Controls.Add(Me.optPartFilterTypeQuery)
        Me.tabSmartClonePartFilters.Controls.Add(Me.optPartFilterTypeFields)
        Me.tabSmartClonePartFilters.Controls.Add(Me.grpPartFilterFields)
        Me.tabSmartClonePartFilters.Controls.Add(Me.optPartFilterTypeNone)
        Me.tabSmartClonePartFilters.Controls.Add(Me.grpPartFilterQuery)
        Me.tabSmartClonePartFilters.Location = New System.Drawing.Point(4, 22)
        Me.tabSmartClonePartFilters.Name = "tabSmartClonePartFilters"
        Me.tabSmartClonePartFilters.Size = New System.Drawing.Size(480, 382)
        Me.tabSmartClonePartFilters.TabIndex = 0
        Me.tabSmartClonePartFilters.Text = "Part Number Filters"
        '
        'optPartFilterTypeQuery
        '
        Me.optPartFilterTypeQuery.Location = New System.Drawing.Point(16, 256)
        Me.optPartFilterTypeQuery.Name = "optPartFilterTypeQuery"
        Me.optPartFilterTypeQuery.Size = New System.Drawing.Size(80, 16)
        Me.optPartFilterTypeQuery.TabIndex = 9
        Me.optPartFilterTypeQuery.Text = "SQL Query"
        '
        'optPartFilterTypeFields
        '
        Me.optPartFilterTypeFields.Location = New System.Drawing.Point(16, 48)
        Me.optPartFilterTypeFields.Name = "optPartFilterTypeFields"
        Me.optPartFilterTypeFields.Size = New System.Drawing.Size(264, 16)
        Me.optPartFilterTypeFields.TabIndex = 8
        Me.optPartFilterTypeFields.Text = "Filter Part Number List Based on the Following:"
        '
        'grpPartFilterFields
        '
        Me.grpPartFilterFields.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPartFilterFields.Controls.Add(Me.Label15)
        Me.grpPartFilterFields.Controls.Add(Me.Label13)
        Me.grpPartFilterFields.Controls.Add(Me.cbxPnFilterMfgID)
        Me.grpPartFilterFields.Controls.Add(Me.Label12)
        Me.grpPartFilterFields.Controls.Add(Me.cbxPnFilterDatabaseName)
        Me.grpPartFilterFields.Controls.Add(Me.txtPnFilterSoccBitmap)
        Me.grpPartFilterFields.Controls.Add(Me.txtPnFilterLookupCode)
        Me.grpPartFilterFields.Controls.Add(Me.txtPnFilterMfgPartNumber)
        Me.grpPartFilterFields.Enabled = False
        Me.grpPartFilterFields.Location = New System.Drawing.Point(8, 48)
        Me.grpPartFilterFields.Name = "grpPartFilterFields"
        Me.grpPartFilterFields.Size = New System.Drawing.Size(464, 192)
        Me.grpPartFilterFields.TabIndex = 10
        Me.grpPartFilterFields.TabStop = False
        '
        'Label15
        '
        Me.Label15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label15.Location = New System.Drawing.Point(64, 168)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(368, 16)
        Me.Label15.TabIndex = 7
        Me.Label15.Text = "You can use the '?' and '*' wildcard characters in the Filter Fields"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(104, 50)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(100, 16)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Manufacturer ID:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxPnFilterMfgID
        '
        Me.cbxPnFilterMfgID.Location = New System.Drawing.Point(208, 48)
        Me.cbxPnFilterMfgID.Name = "cbxPnFilterMfgID"
        Me.cbxPnFilterMfgID.Size = New System.Drawing.Size(224, 21)
        Me.cbxPnFilterMfgID.TabIndex = 5
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(104, 24)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(100, 16)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "Database Name:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxPnFilterDatabaseName
        '
        Me.cbxPnFilterDatabaseName.Location = New System.Drawing.Point(208, 24)
        Me.cbxPnFilterDatabaseName.Name = "cbxPnFilterDatabaseName"
        Me.cbxPnFilterDatabaseName.Size = New System.Drawing.Size(224, 21)
        Me.cbxPnFilterDatabaseName.TabIndex = 3
        '
        'txtPnFilterSoccBitmap
        '
        Me.txtPnFilterSoccBitmap.CaptionSpacing = 4
        Me.txtPnFilterSoccBitmap.LabelText = "DS 2002 Compatibility String Filter:"
        Me.txtPnFilterSoccBitmap.Location = New System.Drawing.Point(24, 136)
        Me.txtPnFilterSoccBitmap.MaxLength = 32767
        Me.txtPnFilterSoccBitmap.Name = "txtPnFilterSoccBitmap"
        Me.txtPnFilterSoccBitmap.ReadOnly = False
        Me.txtPnFilterSoccBitmap.Size = New System.Drawing.Size(416, 24)
        Me.txtPnFilterSoccBitmap.TabIndex = 2
        Me.txtPnFilterSoccBitmap.TextboxGridWidth = 8
        '
        'txtPnFilterLookupCode
        '
        Me.txtPnFilterLookupCode.CaptionSpacing = 4
        Me.txtPnFilterLookupCode.LabelText = " Part Lookup Code Filter:"
        Me.txtPnFilterLookupCode.Location = New System.Drawing.Point(64, 112)
        Me.txtPnFilterLookupCode.MaxLength = 32767
        Me.txtPnFilterLookupCode.Name = "txtPnFilterLookupCode"
        Me.txtPnFilterLookupCode.ReadOnly = False
        Me.txtPnFilterLookupCode.Size = New System.Drawing.Size(376, 24)
        Me.txtPnFilterLookupCode.TabIndex = 1
        Me.txtPnFilterLookupCode.TextboxGridWidth = 8
        '
        'txtPnFilterMfgPartNumber
        '
        Me.txtPnFilterMfgPartNumber.CaptionSpacing = 4
        Me.txtPnFilterMfgPartNumber.LabelText = "Manufacturer Part Number Filter:"
        Me.txtPnFilterMfgPartNumber.Location = New System.Drawing.Point(32, 88)
        Me.txtPnFilterMfgPartNumber.MaxLength = 32767
        Me.txtPnFilterMfgPartNumber.Name = "txtPnFilterMfgPartNumber"
        Me.txtPnFilterMfgPartNumber.ReadOnly = False
        Me.txtPnFilterMfgPartNumber.Size = New System.Drawing.Size(408, 24)
        Me.txtPnFilterMfgPartNumber.TabIndex = 0
        Me.txtPnFilterMfgPartNumber.TextboxGridWidth = 8
        '
        'optPartFilterTypeNone
        '
        Me.optPartFilterTypeNone.Checked = True
        Me.optPartFilterTypeNone.Location = New System.Drawing.Point(16, 16)
        Me.optPartFilterTypeNone.Name = "optPartFilterTypeNone"
        Me.optPartFilterTypeNone.Size = New System.Drawing.Size(208, 24)
        Me.optPartFilterTypeNone.TabIndex = 7
        Me.optPartFilterTypeNone.TabStop = True
        Me.optPartFilterTypeNone.Text = "No Part Number Lookup List"
        '
        'grpPartFilterQuery
        '
        Me.grpPartFilterQuery.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPartFilterQuery.Controls.Add(Me.Label16)
        Me.grpPartFilterQuery.Controls.Add(Me.btnPartFilterQueryCreate)
        Me.grpPartFilterQuery.Controls.Add(Me.txtPartFilterQuery)
        Me.grpPartFilterQuery.Controls.Add(Me.Label14)
        Me.grpPartFilterQuery.Enabled = False
        Me.grpPartFilterQuery.Location = New System.Drawing.Point(8, 256)
        Me.grpPartFilterQuery.Name = "grpPartFilterQuery"
        Me.grpPartFilterQuery.Size = New System.Drawing.Size(464, 120)
        Me.grpPartFilterQuery.TabIndex = 11
        Me.grpPartFilterQuery.TabStop = False
        '
        'Label16
        '
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label16.Location = New System.Drawing.Point(64, 100)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(392, 16)
        Me.Label16.TabIndex = 13
        Me.Label16.Text = "You can use the '_' and '%' wildcard characters in the SQL Query"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnPartFilterQueryCreate
        '
        Me.btnPartFilterQueryCreate.Location = New System.Drawing.Point(8, 72)
        Me.btnPartFilterQueryCreate.Name = "btnPartFilterQueryCreate"
        Me.btnPartFilterQueryCreate.Size = New System.Drawing.Size(48, 23)
        Me.btnPartFilterQueryCreate.TabIndex = 12
        Me.btnPartFilterQueryCreate.Text = "Create"
        '
        'txtPartFilterQuery
        '
        Me.txtPartFilterQuery.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPartFilterQuery.Location = New System.Drawing.Point(64, 24)
        Me.txtPartFilterQuery.Multiline = True
        Me.txtPartFilterQuery.Name = "txtPartFilterQuery"
        Me.txtPartFilterQuery.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtPartFilterQuery.Size = New System.Drawing.Size(392, 72)
        Me.txtPartFilterQuery.TabIndex = 11
        Me.txtPartFilterQuery.Text = ""
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 24)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(48, 16)
        Me.Label14.TabIndex = 10
        Me.Label14.Text = "WHERE"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(56, 40)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(88, 20)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.Text = ""
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TextBox1.Visible = False
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(152, 40)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(48, 20)
        Me.TextBox2.TabIndex = 1
        Me.TextBox2.Text = "T1"
        Me.TextBox2.Visible = False
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(32, 42)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(24, 16)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "1."
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label18.Visible = False
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(208, 40)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(56, 20)
        Me.CheckBox1.TabIndex = 3
        Me.CheckBox1.Text = "Show"
        Me.CheckBox1.Visible = False
        '
        'frmDsPartPropertiesSmartClone
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(522, 496)
        Me.Name = "frmDsPartPropertiesSmartClone"
        Me.Text = "Smart Clone Properties"
        Me.TabControl1.ResumeLayout(False)
        Me.tabTerminals.ResumeLayout(False)
        Me.tabSmartClone.ResumeLayout(False)
        Me.tctlSmartClone.ResumeLayout(False)
        Me.tabSmartCloneProperties.ResumeLayout(False)
        Me.grpTerminalTab.ResumeLayout(False)
        CType(Me.nudTerminalCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabSmartClonePartFilters.ResumeLayout(False)
        Me.grpPartFilterFields.ResumeLayout(False)
        Me.grpPartFilterQuery.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
