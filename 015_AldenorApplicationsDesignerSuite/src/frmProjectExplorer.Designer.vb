<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProjectExplorer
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.splMain = New System.Windows.Forms.SplitContainer
        Me.tvProject = New System.Windows.Forms.TreeView
        Me.lvFiles = New System.Windows.Forms.ListView
        Me.imlFolders = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuMain = New System.Windows.Forms.MenuStrip
        Me.mnuProject = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuProjectScan = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuProjectBillOfMaterials = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsImportScripts = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuToolsImportWizard = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpLicense = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuMain.SuspendLayout()
        Me.splMain.Panel1.SuspendLayout()
        Me.splMain.Panel2.SuspendLayout()
        Me.splMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'splMain
        '
        Me.splMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splMain.Location = New System.Drawing.Point(0, 0)
        Me.splMain.Name = "splMain"
        Me.splMain.Panel1.Controls.Add(Me.tvProject)
        Me.splMain.Panel2.Controls.Add(Me.lvFiles)
        Me.splMain.Size = New System.Drawing.Size(640, 480)
        Me.splMain.SplitterDistance = 300
        Me.splMain.TabIndex = 0
        '
        'tvProject
        '
        Me.tvProject.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvProject.HideSelection = False
        Me.tvProject.ImageList = Me.imlFolders
        Me.tvProject.Name = "tvProject"
        Me.tvProject.TabIndex = 0
        '
        'lvFiles
        '
        Me.lvFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvFiles.MultiSelect = False
        Me.lvFiles.Name = "lvFiles"
        Me.lvFiles.TabIndex = 1
        Me.lvFiles.View = System.Windows.Forms.View.List
        '
        'imlFolders
        '
        Me.imlFolders.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.imlFolders.ImageSize = New System.Drawing.Size(16, 16)
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProject, Me.mnuTools, Me.mnuHelp})
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.TabIndex = 1
        '
        'mnuProject
        '
        Me.mnuProject.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProjectScan, Me.mnuProjectBillOfMaterials})
        Me.mnuProject.Name = "mnuProject"
        Me.mnuProject.Text = "&Project"
        '
        'mnuProjectScan
        '
        Me.mnuProjectScan.Name = "mnuProjectScan"
        Me.mnuProjectScan.Text = "&Scan Drawings and Schedules"
        '
        'mnuProjectBillOfMaterials
        '
        Me.mnuProjectBillOfMaterials.Name = "mnuProjectBillOfMaterials"
        Me.mnuProjectBillOfMaterials.Text = "&Bill of Materials..."
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsImportScripts, Me.mnuToolsImportWizard})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Text = "&Tools"
        '
        'mnuToolsImportScripts
        '
        Me.mnuToolsImportScripts.Name = "mnuToolsImportScripts"
        Me.mnuToolsImportScripts.Text = "Import &Scripts..."
        '
        'mnuToolsImportWizard
        '
        Me.mnuToolsImportWizard.Name = "mnuToolsImportWizard"
        Me.mnuToolsImportWizard.Text = "Import &Wizard..."
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpLicense})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpLicense
        '
        Me.mnuHelpLicense.Name = "mnuHelpLicense"
        Me.mnuHelpLicense.Text = "&License..."
        '
        'frmProjectExplorer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.splMain)
        Me.Controls.Add(Me.mnuMain)
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "frmProjectExplorer"
        Me.Text = "Designer Suite 2005"
        Me.splMain.Panel1.ResumeLayout(False)
        Me.splMain.Panel2.ResumeLayout(False)
        Me.splMain.ResumeLayout(False)
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents splMain As System.Windows.Forms.SplitContainer
    Friend WithEvents tvProject As System.Windows.Forms.TreeView
    Friend WithEvents lvFiles As System.Windows.Forms.ListView
    Friend WithEvents imlFolders As System.Windows.Forms.ImageList
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProjectScan As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProjectBillOfMaterials As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsImportScripts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsImportWizard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpLicense As System.Windows.Forms.ToolStripMenuItem
End Class
