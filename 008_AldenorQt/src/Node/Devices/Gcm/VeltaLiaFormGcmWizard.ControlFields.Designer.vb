Namespace Node.Devices.Gcm
Partial Class VeltaLiaFormGcmWizard
    Inherits System.Windows.Forms.Form

    Friend WithEvents dgvBlocks As System.Windows.Forms.DataGridView
    Friend WithEvents dgvAttributes As System.Windows.Forms.DataGridView
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbpAllBlocks As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbpDeviceBlocks As System.Windows.Forms.TabPage
    Friend WithEvents tbpBlockDatabaseNotImported As System.Windows.Forms.TabPage
    Friend WithEvents chkEditAttributeValues As System.Windows.Forms.CheckBox
    Friend WithEvents dgvDeviceBlocks As System.Windows.Forms.DataGridView
    Friend WithEvents btnCreateDeviceNodes As System.Windows.Forms.Button
    Friend WithEvents btnDevicesUnselectAll As System.Windows.Forms.Button
    Friend WithEvents btnDevicesSelectAll As System.Windows.Forms.Button
    Friend WithEvents cbxImportFileName As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblBlockDatabaseMessage As System.Windows.Forms.Label
    Friend WithEvents grpImportBlockDatabase As System.Windows.Forms.GroupBox
    Friend WithEvents btnImportFile As System.Windows.Forms.Button
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents lblImportBlockDatabase As System.Windows.Forms.Label
    Friend WithEvents lblBlockDatabaseImportStatus As System.Windows.Forms.Label
    Friend WithEvents pbImportStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents btnLoadBlocks As System.Windows.Forms.Button
    Friend WithEvents btnReimportBlockDatabase As System.Windows.Forms.Button
    Friend WithEvents btnDevicesRefresh As System.Windows.Forms.Button
    Friend WithEvents tbpSimBlocks As System.Windows.Forms.TabPage
    Friend WithEvents btnSimBlockImportNvInfo As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbpBlockReports As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents chkFillDownPageAndBlockNames As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents optReportShowAttributesWithMinimumReportCode As System.Windows.Forms.RadioButton
    Friend WithEvents nudReportCodeMinimum As System.Windows.Forms.NumericUpDown
    Friend WithEvents optReportShowAttributesWithSpecificCode As System.Windows.Forms.RadioButton
    Friend WithEvents pbStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents btnRunReport As System.Windows.Forms.Button
    Friend WithEvents btnLoadBlockList As System.Windows.Forms.Button
    Friend WithEvents btnUnselectAll As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents lbxBlocks As System.Windows.Forms.CheckedListBox

    Friend WithEvents btnUpdateFLO2s As System.Windows.Forms.Button
    Friend WithEvents optReportShowAttributesWithException As System.Windows.Forms.RadioButton
    Friend WithEvents optReportShowAttributesAll As System.Windows.Forms.RadioButton
End Class
End Namespace
