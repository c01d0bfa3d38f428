Partial Class frmDsPartFindValveSchedule
    Inherits Aldenor.Applications.DesignerSuite.frmDsPartFindValve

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

    Public WithEvents mnuValveSizerApp As System.Windows.Forms.MenuStrip
    Public WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileNewSchedule As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileOpenSchedule As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuFileCloseSchedule As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSep1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuToolsOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuToolsGatherPDFs As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuToolsSeparator1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuHelpUsersGuide As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents mnuHelpSeparator1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents mnuFileExportToIportal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSep2 As System.Windows.Forms.ToolStripSeparator

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mnuValveSizerApp = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileNewSchedule = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileOpenSchedule = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileCloseSchedule = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsGatherPDFs = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuToolsOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpUsersGuide = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileExportToIportal = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileSep2 = New System.Windows.Forms.ToolStripSeparator
        CType(Me.nudSteamInletPressure, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLbsHr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudFlowGpm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFilters.SuspendLayout()
        Me.mnuValveSizerApp.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpCv
        '
        Me.grpCv.Location = New System.Drawing.Point(315, 28)
        '
        'chkNewConstructionParts
        '
        Me.chkNewConstructionParts.Location = New System.Drawing.Point(521, 56)
        '
        'GroupBox1
        '
        Me.GroupBox1.Size = New System.Drawing.Size(301, 50)
        '
        'dgParts
        '
        Me.dgParts.Location = New System.Drawing.Point(8, 465)
        Me.dgParts.Size = New System.Drawing.Size(726, 53)
        '
        'chkTopParts
        '
        Me.chkTopParts.Location = New System.Drawing.Point(521, 33)
        '
        'chkTestedParts
        '
        Me.chkTestedParts.Location = New System.Drawing.Point(521, 79)
        '
        'grpFilters
        '
        Me.grpFilters.Location = New System.Drawing.Point(8, 117)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(358, 528)
        Me.btnCancel.Visible = False
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(622, 528)
        Me.btnOk.Size = New System.Drawing.Size(104, 23)
        Me.btnOk.Text = "Add to Schedule"
        '
        'cbxPdfType
        '
        Me.cbxPdfType.Location = New System.Drawing.Point(198, 530)
        '
        'btnResetFilters
        '
        Me.btnResetFilters.Location = New System.Drawing.Point(535, 528)
        '
        'mnuValveSizerApp
        '
        Me.mnuValveSizerApp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuTools, Me.mnuHelp})
        Me.mnuValveSizerApp.Location = New System.Drawing.Point(0, 0)
        Me.mnuValveSizerApp.Name = "mnuValveSizerApp"
        Me.mnuValveSizerApp.Size = New System.Drawing.Size(742, 24)
        Me.mnuValveSizerApp.TabIndex = 47
        Me.mnuValveSizerApp.Text = "MenuStrip1"
        Me.mnuValveSizerApp.Visible = False
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNewSchedule, Me.mnuFileOpenSchedule, Me.mnuFileCloseSchedule, Me.mnuFileSep1, Me.mnuFileExportToIportal, Me.mnuFileSep2, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(35, 20)
        Me.mnuFile.Text = "&File"
        '
        'mnuFileNewSchedule
        '
        Me.mnuFileNewSchedule.Name = "mnuFileNewSchedule"
        Me.mnuFileNewSchedule.Size = New System.Drawing.Size(175, 22)
        Me.mnuFileNewSchedule.Text = "&New Schedule..."
        '
        'mnuFileOpenSchedule
        '
        Me.mnuFileOpenSchedule.Name = "mnuFileOpenSchedule"
        Me.mnuFileOpenSchedule.Size = New System.Drawing.Size(175, 22)
        Me.mnuFileOpenSchedule.Text = "&Open Schedule..."
        '
        'mnuFileCloseSchedule
        '
        Me.mnuFileCloseSchedule.Name = "mnuFileCloseSchedule"
        Me.mnuFileCloseSchedule.Size = New System.Drawing.Size(175, 22)
        Me.mnuFileCloseSchedule.Text = "&Close Schedule"
        '
        'mnuFileSep1
        '
        Me.mnuFileSep1.Name = "mnuFileSep1"
        Me.mnuFileSep1.Size = New System.Drawing.Size(172, 6)
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(175, 22)
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsGatherPDFs, Me.mnuToolsSeparator1, Me.mnuToolsOptions})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(44, 20)
        Me.mnuTools.Text = "&Tools"
        '
        'mnuToolsGatherPDFs
        '
        Me.mnuToolsGatherPDFs.Name = "mnuToolsGatherPDFs"
        Me.mnuToolsGatherPDFs.Size = New System.Drawing.Size(222, 22)
        Me.mnuToolsGatherPDFs.Text = "Gather and Print &PDF Files..."
        '
        'mnuToolsSeparator1
        '
        Me.mnuToolsSeparator1.Name = "mnuToolsSeparator1"
        Me.mnuToolsSeparator1.Size = New System.Drawing.Size(219, 6)
        '
        'mnuToolsOptions
        '
        Me.mnuToolsOptions.Name = "mnuToolsOptions"
        Me.mnuToolsOptions.Size = New System.Drawing.Size(222, 22)
        Me.mnuToolsOptions.Text = "&Options..."
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpUsersGuide, Me.mnuHelpSeparator1, Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(40, 20)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpUsersGuide
        '
        Me.mnuHelpUsersGuide.Name = "mnuHelpUsersGuide"
        Me.mnuHelpUsersGuide.Size = New System.Drawing.Size(156, 22)
        Me.mnuHelpUsersGuide.Text = "&User's Guide..."
        '
        'mnuHelpSeparator1
        '
        Me.mnuHelpSeparator1.Name = "mnuHelpSeparator1"
        Me.mnuHelpSeparator1.Size = New System.Drawing.Size(153, 6)
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(156, 22)
        Me.mnuHelpAbout.Text = "&About..."
        '
        'mnuFileExportToIportal
        '
        Me.mnuFileExportToIportal.Name = "mnuFileExportToIportal"
        Me.mnuFileExportToIportal.Size = New System.Drawing.Size(175, 22)
        Me.mnuFileExportToIportal.Text = "Export to iPortal..."
        '
        'mnuFileSep2
        '
        Me.mnuFileSep2.Name = "mnuFileSep2"
        Me.mnuFileSep2.Size = New System.Drawing.Size(172, 6)
        '
        'frmDsPartFindValveSchedule
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(742, 558)
        Me.Controls.Add(Me.mnuValveSizerApp)
        Me.MainMenuStrip = Me.mnuValveSizerApp
        Me.Name = "frmDsPartFindValveSchedule"
        Me.OkButtonVisible = True
        Me.Controls.SetChildIndex(Me.btnOptions, 0)
        Me.Controls.SetChildIndex(Me.chkTestedParts, 0)
        Me.Controls.SetChildIndex(Me.chkNewConstructionParts, 0)
        Me.Controls.SetChildIndex(Me.chkTopParts, 0)
        Me.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Controls.SetChildIndex(Me.txtPartNumber, 0)
        Me.Controls.SetChildIndex(Me.grpCv, 0)
        Me.Controls.SetChildIndex(Me.cbxManufacturer, 0)
        Me.Controls.SetChildIndex(Me.lblManufacturer, 0)
        Me.Controls.SetChildIndex(Me.mnuValveSizerApp, 0)
        Me.Controls.SetChildIndex(Me.grpFilters, 0)
        Me.Controls.SetChildIndex(Me.btnResetFilters, 0)
        Me.Controls.SetChildIndex(Me.dgParts, 0)
        Me.Controls.SetChildIndex(Me.cbxPdfType, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnOk, 0)
        Me.Controls.SetChildIndex(Me.lblMatchCount, 0)
        Me.Controls.SetChildIndex(Me.btnViewPdf, 0)
        CType(Me.nudSteamInletPressure, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLbsHr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudFlowGpm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFilters.ResumeLayout(False)
        Me.grpFilters.PerformLayout()
        Me.mnuValveSizerApp.ResumeLayout(False)
        Me.mnuValveSizerApp.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
