<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SwReportsUct5
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
    me.lbxReports = New System.Windows.Forms.CheckedListBox()
    me.lblReportsToGenerate = New System.Windows.Forms.Label()
    me.grpOptions = New System.Windows.Forms.GroupBox()
    me.chkShowFileExtensions = New System.Windows.Forms.CheckBox()
    me.chkRunReportsIndividually = New System.Windows.Forms.CheckBox()
    me.chkShow = New System.Windows.Forms.CheckBox()
    me.chkSave = New System.Windows.Forms.CheckBox()
    me.chkSavePdf = New System.Windows.Forms.CheckBox()
    me.chkPrintNow = New System.Windows.Forms.CheckBox()
    me.btnRunReports = New System.Windows.Forms.Button()
    me.btnViewDataSources = New System.Windows.Forms.Button()
    me.chkAllowDetailGenerationV2 = New System.Windows.Forms.CheckBox()
    me.lblOpenReportTemplateFolder = New System.Windows.Forms.Label()
    me.lblSaveLocation = New System.Windows.Forms.Label()
    me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
    me.chkUseFlexcel = New System.Windows.Forms.CheckBox()
    me.chkUseFlexword = New System.Windows.Forms.CheckBox()
    me.chkUseDocVariables = New System.Windows.Forms.CheckBox()
    me.chkSaveToCSV = New System.Windows.Forms.CheckBox()
    Me.grpOptions.SuspendLayout
    CType(Me.SplitContainer1,System.ComponentModel.ISupportInitialize).BeginInit
    Me.SplitContainer1.Panel1.SuspendLayout
    Me.SplitContainer1.Panel2.SuspendLayout
    Me.SplitContainer1.SuspendLayout
    Me.SuspendLayout
    '
    'lbxReports
    '
    Me.lbxReports.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.lbxReports.CheckOnClick = true
    Me.lbxReports.FormattingEnabled = true
    Me.lbxReports.Location = New System.Drawing.Point(6, 23)
    Me.lbxReports.Name = "lbxReports"
    Me.lbxReports.Size = New System.Drawing.Size(279, 469)
    Me.lbxReports.TabIndex = 10
    '
    'lblReportsToGenerate
    '
    Me.lblReportsToGenerate.AutoSize = true
    Me.lblReportsToGenerate.Location = New System.Drawing.Point(3, 3)
    Me.lblReportsToGenerate.Name = "lblReportsToGenerate"
    Me.lblReportsToGenerate.Size = New System.Drawing.Size(106, 13)
    Me.lblReportsToGenerate.TabIndex = 11
    Me.lblReportsToGenerate.Text = "Reports to Generate:"
    '
    'grpOptions
    '
    Me.grpOptions.Controls.Add(Me.chkSaveToCSV)
    Me.grpOptions.Controls.Add(Me.chkShowFileExtensions)
    Me.grpOptions.Controls.Add(Me.chkRunReportsIndividually)
    Me.grpOptions.Controls.Add(Me.chkShow)
    Me.grpOptions.Controls.Add(Me.chkSave)
    Me.grpOptions.Controls.Add(Me.chkSavePdf)
    Me.grpOptions.Controls.Add(Me.chkPrintNow)
    Me.grpOptions.Location = New System.Drawing.Point(3, 3)
    Me.grpOptions.Name = "grpOptions"
    Me.grpOptions.Size = New System.Drawing.Size(172, 190)
    Me.grpOptions.TabIndex = 16
    Me.grpOptions.TabStop = false
    Me.grpOptions.Text = "Options"
    '
    'chkShowFileExtensions
    '
    Me.chkShowFileExtensions.AutoSize = true
    Me.chkShowFileExtensions.Location = New System.Drawing.Point(11, 164)
    Me.chkShowFileExtensions.Name = "chkShowFileExtensions"
    Me.chkShowFileExtensions.Size = New System.Drawing.Size(126, 17)
    Me.chkShowFileExtensions.TabIndex = 25
    Me.chkShowFileExtensions.Text = "Show File Extensions"
    Me.chkShowFileExtensions.UseVisualStyleBackColor = true
    '
    'chkRunReportsIndividually
    '
    Me.chkRunReportsIndividually.AutoSize = true
    Me.chkRunReportsIndividually.Location = New System.Drawing.Point(11, 95)
    Me.chkRunReportsIndividually.Name = "chkRunReportsIndividually"
    Me.chkRunReportsIndividually.Size = New System.Drawing.Size(141, 17)
    Me.chkRunReportsIndividually.TabIndex = 24
    Me.chkRunReportsIndividually.Text = "Run Reports Individually"
    Me.chkRunReportsIndividually.UseVisualStyleBackColor = true
    '
    'chkShow
    '
    Me.chkShow.AutoSize = true
    Me.chkShow.Checked = true
    Me.chkShow.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkShow.Location = New System.Drawing.Point(11, 26)
    Me.chkShow.Name = "chkShow"
    Me.chkShow.Size = New System.Drawing.Size(93, 17)
    Me.chkShow.TabIndex = 12
    Me.chkShow.Text = "Show Reports"
    Me.chkShow.UseVisualStyleBackColor = true
    '
    'chkSave
    '
    Me.chkSave.AutoSize = true
    Me.chkSave.Checked = true
    Me.chkSave.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkSave.Location = New System.Drawing.Point(11, 49)
    Me.chkSave.Name = "chkSave"
    Me.chkSave.Size = New System.Drawing.Size(91, 17)
    Me.chkSave.TabIndex = 7
    Me.chkSave.Text = "Save Reports"
    Me.chkSave.UseVisualStyleBackColor = true
    '
    'chkSavePdf
    '
    Me.chkSavePdf.AutoSize = true
    Me.chkSavePdf.Location = New System.Drawing.Point(11, 72)
    Me.chkSavePdf.Name = "chkSavePdf"
    Me.chkSavePdf.Size = New System.Drawing.Size(134, 17)
    Me.chkSavePdf.TabIndex = 8
    Me.chkSavePdf.Text = "Generate PDF Reports"
    Me.chkSavePdf.UseVisualStyleBackColor = true
    '
    'chkPrintNow
    '
    Me.chkPrintNow.AutoSize = true
    Me.chkPrintNow.Location = New System.Drawing.Point(11, 118)
    Me.chkPrintNow.Name = "chkPrintNow"
    Me.chkPrintNow.Size = New System.Drawing.Size(136, 17)
    Me.chkPrintNow.TabIndex = 10
    Me.chkPrintNow.Text = "Send Reports to Printer"
    Me.chkPrintNow.UseVisualStyleBackColor = true
    '
    'btnRunReports
    '
    Me.btnRunReports.Enabled = false
    Me.btnRunReports.Location = New System.Drawing.Point(3, 199)
    Me.btnRunReports.Name = "btnRunReports"
    Me.btnRunReports.Size = New System.Drawing.Size(135, 23)
    Me.btnRunReports.TabIndex = 14
    Me.btnRunReports.Text = "Run Selected Reports"
    Me.btnRunReports.UseVisualStyleBackColor = true
    '
    'btnViewDataSources
    '
    Me.btnViewDataSources.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.btnViewDataSources.Location = New System.Drawing.Point(14, 503)
    Me.btnViewDataSources.Name = "btnViewDataSources"
    Me.btnViewDataSources.Size = New System.Drawing.Size(135, 23)
    Me.btnViewDataSources.TabIndex = 20
    Me.btnViewDataSources.Text = "View Data Sources..."
    Me.btnViewDataSources.UseVisualStyleBackColor = true
    '
    'chkAllowDetailGenerationV2
    '
    Me.chkAllowDetailGenerationV2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.chkAllowDetailGenerationV2.AutoSize = true
    Me.chkAllowDetailGenerationV2.Checked = true
    Me.chkAllowDetailGenerationV2.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkAllowDetailGenerationV2.Location = New System.Drawing.Point(505, 507)
    Me.chkAllowDetailGenerationV2.Name = "chkAllowDetailGenerationV2"
    Me.chkAllowDetailGenerationV2.Size = New System.Drawing.Size(113, 17)
    Me.chkAllowDetailGenerationV2.TabIndex = 21
    Me.chkAllowDetailGenerationV2.Text = "Optimize for speed"
    Me.chkAllowDetailGenerationV2.UseVisualStyleBackColor = true
    Me.chkAllowDetailGenerationV2.Visible = false
    '
    'lblOpenReportTemplateFolder
    '
    Me.lblOpenReportTemplateFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.lblOpenReportTemplateFolder.AutoSize = true
    Me.lblOpenReportTemplateFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
    Me.lblOpenReportTemplateFolder.ForeColor = System.Drawing.Color.Blue
    Me.lblOpenReportTemplateFolder.Location = New System.Drawing.Point(155, 508)
    Me.lblOpenReportTemplateFolder.Name = "lblOpenReportTemplateFolder"
    Me.lblOpenReportTemplateFolder.Size = New System.Drawing.Size(147, 13)
    Me.lblOpenReportTemplateFolder.TabIndex = 22
    Me.lblOpenReportTemplateFolder.Text = "Open Report Template Folder"
    '
    'lblSaveLocation
    '
    Me.lblSaveLocation.AutoSize = true
    Me.lblSaveLocation.Location = New System.Drawing.Point(164, 204)
    Me.lblSaveLocation.Name = "lblSaveLocation"
    Me.lblSaveLocation.Size = New System.Drawing.Size(203, 13)
    Me.lblSaveLocation.TabIndex = 23
    Me.lblSaveLocation.Text = "This is a label for where reports are saved"
    Me.lblSaveLocation.Visible = false
    '
    'SplitContainer1
    '
    Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
    Me.SplitContainer1.Name = "SplitContainer1"
    '
    'SplitContainer1.Panel1
    '
    Me.SplitContainer1.Panel1.Controls.Add(Me.lbxReports)
    Me.SplitContainer1.Panel1.Controls.Add(Me.lblReportsToGenerate)
    '
    'SplitContainer1.Panel2
    '
    Me.SplitContainer1.Panel2.Controls.Add(Me.grpOptions)
    Me.SplitContainer1.Panel2.Controls.Add(Me.lblSaveLocation)
    Me.SplitContainer1.Panel2.Controls.Add(Me.btnRunReports)
    Me.SplitContainer1.Size = New System.Drawing.Size(1006, 497)
    Me.SplitContainer1.SplitterDistance = 288
    Me.SplitContainer1.TabIndex = 24
    '
    'chkUseFlexcel
    '
    Me.chkUseFlexcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.chkUseFlexcel.AutoSize = true
    Me.chkUseFlexcel.Checked = true
    Me.chkUseFlexcel.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkUseFlexcel.Location = New System.Drawing.Point(308, 507)
    Me.chkUseFlexcel.Name = "chkUseFlexcel"
    Me.chkUseFlexcel.Size = New System.Drawing.Size(81, 17)
    Me.chkUseFlexcel.TabIndex = 24
    Me.chkUseFlexcel.Text = "Use Flexcel"
    Me.chkUseFlexcel.UseVisualStyleBackColor = true
    '
    'chkUseFlexword
    '
    Me.chkUseFlexword.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.chkUseFlexword.AutoSize = true
    Me.chkUseFlexword.Checked = true
    Me.chkUseFlexword.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkUseFlexword.Location = New System.Drawing.Point(395, 507)
    Me.chkUseFlexword.Name = "chkUseFlexword"
    Me.chkUseFlexword.Size = New System.Drawing.Size(90, 17)
    Me.chkUseFlexword.TabIndex = 25
    Me.chkUseFlexword.Text = "Use Flexword"
    Me.chkUseFlexword.UseVisualStyleBackColor = true
    Me.chkUseFlexword.Visible = false
    '
    'chkUseDocVariables
    '
    Me.chkUseDocVariables.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.chkUseDocVariables.AutoSize = true
    Me.chkUseDocVariables.Checked = true
    Me.chkUseDocVariables.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkUseDocVariables.Location = New System.Drawing.Point(633, 507)
    Me.chkUseDocVariables.Name = "chkUseDocVariables"
    Me.chkUseDocVariables.Size = New System.Drawing.Size(170, 17)
    Me.chkUseDocVariables.TabIndex = 24
    Me.chkUseDocVariables.Text = "Use Doc Variables (developer)"
    Me.chkUseDocVariables.UseVisualStyleBackColor = true
    '
    'chkSaveToCSV
    '
    Me.chkSaveToCSV.AutoSize = true
    Me.chkSaveToCSV.Location = New System.Drawing.Point(11, 141)
    Me.chkSaveToCSV.Name = "chkSaveToCSV"
    Me.chkSaveToCSV.Size = New System.Drawing.Size(156, 17)
    Me.chkSaveToCSV.TabIndex = 26
    Me.chkSaveToCSV.Text = "Save Excel Reports to CSV"
    Me.chkSaveToCSV.UseVisualStyleBackColor = true
    '
    'SwReportsUct5
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
    Me.Controls.Add(Me.chkUseDocVariables)
    Me.Controls.Add(Me.chkUseFlexword)
    Me.Controls.Add(Me.chkUseFlexcel)
    Me.Controls.Add(Me.SplitContainer1)
    Me.Controls.Add(Me.lblOpenReportTemplateFolder)
    Me.Controls.Add(Me.chkAllowDetailGenerationV2)
    Me.Controls.Add(Me.btnViewDataSources)
    Me.Name = "SwReportsUct5"
    Me.Size = New System.Drawing.Size(1006, 529)
    Me.grpOptions.ResumeLayout(false)
    Me.grpOptions.PerformLayout
    Me.SplitContainer1.Panel1.ResumeLayout(false)
    Me.SplitContainer1.Panel1.PerformLayout
    Me.SplitContainer1.Panel2.ResumeLayout(false)
    Me.SplitContainer1.Panel2.PerformLayout
    CType(Me.SplitContainer1,System.ComponentModel.ISupportInitialize).EndInit
    Me.SplitContainer1.ResumeLayout(false)
    Me.ResumeLayout(false)
    Me.PerformLayout

End Sub
    Friend WithEvents lblReportsToGenerate As System.Windows.Forms.Label
    Public WithEvents grpOptions As System.Windows.Forms.GroupBox
    Friend WithEvents btnRunReports As System.Windows.Forms.Button
    Public WithEvents lbxReports As System.Windows.Forms.CheckedListBox
    Public WithEvents chkShow As System.Windows.Forms.CheckBox
    Public WithEvents chkSave As System.Windows.Forms.CheckBox
    Public WithEvents chkSavePdf As System.Windows.Forms.CheckBox
    Public WithEvents chkPrintNow As System.Windows.Forms.CheckBox
    Friend WithEvents btnViewDataSources As System.Windows.Forms.Button
    Public WithEvents chkAllowDetailGenerationV2 As System.Windows.Forms.CheckBox
    Friend WithEvents lblOpenReportTemplateFolder As System.Windows.Forms.Label
    Public WithEvents lblSaveLocation As System.Windows.Forms.Label
    Friend WithEvents chkRunReportsIndividually As System.Windows.Forms.CheckBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Public WithEvents chkUseFlexcel As System.Windows.Forms.CheckBox
    Public WithEvents chkUseFlexword As System.Windows.Forms.CheckBox
    Public WithEvents chkUseDocVariables As System.Windows.Forms.CheckBox
    Public WithEvents chkShowFileExtensions As System.Windows.Forms.CheckBox
    Public WithEvents chkSaveToCSV As System.Windows.Forms.CheckBox
End Class
