Namespace Node.Devices.Signal
Partial Class VeltaLiaFormSignalDatabase
    Inherits System.Windows.Forms.Form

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
    Friend WithEvents tbpMonitorScreens As System.Windows.Forms.TabPage
    Friend WithEvents dgvMonitorScreens As System.Windows.Forms.DataGridView
    Friend WithEvents tbpImportBackup As System.Windows.Forms.TabPage
    Friend WithEvents btnReimportSignalBackup As System.Windows.Forms.Button
    Friend WithEvents btnLoadData As System.Windows.Forms.Button
    Friend WithEvents lblSigbackImportStatus As System.Windows.Forms.Label
    Friend WithEvents grpImportSignalBackup As System.Windows.Forms.GroupBox
    Friend WithEvents pbImportStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnImportBackupFile As System.Windows.Forms.Button
    Friend WithEvents cbxImportFileName As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblBlockDatabaseMessage As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbpImportMonitorScreens As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnImportSelectedMonitorFiles As System.Windows.Forms.Button
    Friend WithEvents btnImportMonitorFilesUnselectAll As System.Windows.Forms.Button
    Friend WithEvents btnImportMonitorFilesSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnMonitorScreensRefresh As System.Windows.Forms.Button
    Friend WithEvents tbpProjectDatabase As System.Windows.Forms.TabPage
    Friend WithEvents btnImportProjectDatabase As System.Windows.Forms.Button
    Friend WithEvents tbpScreenReports As System.Windows.Forms.TabPage
    Friend WithEvents pbGenerateScreensStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents btnGenerateProofSheets As System.Windows.Forms.Button
    Friend WithEvents btnGenerateSignalBlocksToDatabase As System.Windows.Forms.Button
    Friend WithEvents btnGenerateSignalValidateBlocks As System.Windows.Forms.Button
    Friend WithEvents txtGenerateScreenStatus As System.Windows.Forms.TextBox
    Friend WithEvents btnGenerateCollectProofSheets As System.Windows.Forms.Button
    Friend WithEvents btnGenerateGxPageBackgroundGifs As System.Windows.Forms.Button
    Friend WithEvents btnGenerateGxPages As System.Windows.Forms.Button
    Friend WithEvents btnMonitorScreensDeleteAll As System.Windows.Forms.Button
    Friend WithEvents btnGenerateSignalBlockReport As System.Windows.Forms.Button
    Friend WithEvents btnGenerateSignalUpdateBlockDatabase As System.Windows.Forms.Button
    Friend WithEvents nudMinimumReportCode As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents chkGenerateGxPagesSaveStations As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenerateGxPagesUpdateBlockDatabase As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenerateGxPagesUnloadStations As System.Windows.Forms.CheckBox
    Friend WithEvents btnGenerateSignalClearPmGenFields As System.Windows.Forms.Button
    Friend WithEvents btnExportToExcel As Global.System.Windows.Forms.Button
    Friend WithEvents spcProjectTree1 As Global.System.Windows.Forms.SplitContainer
End Class
End Namespace
