
Namespace Prometheus

Partial Class VeltaLiaFormPrometheus
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCreatePartList As System.Windows.Forms.Button
    Friend WithEvents btnCreateSchematic As System.Windows.Forms.Button
    Friend WithEvents btnCreatePointList As System.Windows.Forms.Button
    Friend WithEvents btnCreateSequenceDoc As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tbpPartList As System.Windows.Forms.TabPage
    Friend WithEvents dgvPartList As System.Windows.Forms.DataGridView
    Friend WithEvents btnPartListViewPdf As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pbStatus As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents lblRecalcCount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblRecalc As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblPointCountNeeded As System.Windows.Forms.Label
    Friend WithEvents tbpConfigurations As System.Windows.Forms.TabPage
    Friend WithEvents tbpPoints As System.Windows.Forms.TabPage
    Friend WithEvents dgvConfigurations As System.Windows.Forms.DataGridView
    Friend WithEvents dgvPointList As System.Windows.Forms.DataGridView
    Friend WithEvents dgvConfigurationPoints As System.Windows.Forms.DataGridView
    Friend WithEvents btnCreateDsDrawing As System.Windows.Forms.Button
    Friend WithEvents btnCreateLaborList As System.Windows.Forms.Button
    Friend WithEvents dgvSLinks As System.Windows.Forms.DataGridView
    Friend WithEvents tbpPage1 As System.Windows.Forms.TabPage
    Friend WithEvents tbpPage2 As System.Windows.Forms.TabPage
    Friend WithEvents pbxPage1 As System.Windows.Forms.PictureBox
    Friend WithEvents pbxPage2 As System.Windows.Forms.PictureBox
    Friend WithEvents tbpSetpoints As System.Windows.Forms.TabPage
    Friend WithEvents dgvSetpoints As System.Windows.Forms.DataGridView
    Friend WithEvents nudImageZoom As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnSaveImage As System.Windows.Forms.Button
    Friend WithEvents tbpSequence As System.Windows.Forms.TabPage
    Friend WithEvents brwSequence As System.Windows.Forms.WebBrowser
    Friend WithEvents lblSequenceLoading As System.Windows.Forms.Label
    Friend WithEvents btnCreateSubmittal As System.Windows.Forms.Button
    Friend WithEvents chkSumbittalIncludeSchematic As System.Windows.Forms.CheckBox
    Friend WithEvents chkSumbittalIncludeSequence As System.Windows.Forms.CheckBox
    Friend WithEvents chkSumbittalIncludePointList As System.Windows.Forms.CheckBox
    Friend WithEvents chkSubmittalIncludeImage As System.Windows.Forms.CheckBox
    Friend WithEvents chkSubmittalIncludePartList As System.Windows.Forms.CheckBox
    Friend WithEvents tbpReports As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents grpRequiredParts As System.Windows.Forms.GroupBox
    Friend WithEvents txtPartListTotalPerSystem As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtPartListTotalPrice As System.Windows.Forms.TextBox
    Friend WithEvents btnPartListAddCustomPart As System.Windows.Forms.Button
    Friend WithEvents grpPartListPartDetails As System.Windows.Forms.GroupBox
    Friend WithEvents txtPartListPdfSubmittal As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtPartListVendorPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtPartListMfgListPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtPartListQuantity As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtPartListDescriptionShort As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtPartListMfgPartNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
End Namespace
