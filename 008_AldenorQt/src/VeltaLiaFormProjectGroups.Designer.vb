<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormProjectGroups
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VeltaLiaFormProjectGroups))
        Me.scMain = New System.Windows.Forms.SplitContainer
        Me.VeltaLiaBorderPanel2 = New Aldenor.Qt.VeltaLiaBorderPanel
        Me.Label2 = New System.Windows.Forms.Label
        Me.tvGroups = New Aldenor.Qt.UI.Tree.VeltaLiaTreeView
        Me.scProjects = New System.Windows.Forms.SplitContainer
        Me.VeltaLiaBorderPanel3 = New Aldenor.Qt.VeltaLiaBorderPanel
        Me.lblProjectsInGroup = New System.Windows.Forms.Label
        Me.lvGroupProjects = New Aldenor.Qt.UI.Application.VeltaLiaListView
        Me.colInGroupProjectName = New System.Windows.Forms.ColumnHeader
        Me.VeltaLiaBorderPanel1 = New Aldenor.Qt.VeltaLiaBorderPanel
        Me.lvUnassociatedProjects = New Aldenor.Qt.UI.Application.VeltaLiaListView
        Me.colProjectName = New System.Windows.Forms.ColumnHeader
        Me.Label1 = New System.Windows.Forms.Label
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tsbNewGroup = New System.Windows.Forms.ToolStripButton
        Me.tsbDeleteGroup = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbMoveGroupUp = New System.Windows.Forms.ToolStripButton
        Me.tsbMoveGroupDown = New System.Windows.Forms.ToolStripButton
        Me.scMain.Panel1.SuspendLayout()
        Me.scMain.Panel2.SuspendLayout()
        Me.scMain.SuspendLayout()
        Me.VeltaLiaBorderPanel2.SuspendLayout()
        Me.scProjects.Panel1.SuspendLayout()
        Me.scProjects.Panel2.SuspendLayout()
        Me.scProjects.SuspendLayout()
        Me.VeltaLiaBorderPanel3.SuspendLayout()
        Me.VeltaLiaBorderPanel1.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'scMain
        '
        Me.scMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scMain.Location = New System.Drawing.Point(0, 0)
        Me.scMain.Name = "scMain"
        '
        'scMain.Panel1
        '
        Me.scMain.Panel1.Controls.Add(Me.VeltaLiaBorderPanel2)
        '
        'scMain.Panel2
        '
        Me.scMain.Panel2.Controls.Add(Me.scProjects)
        Me.scMain.Size = New System.Drawing.Size(806, 444)
        Me.scMain.SplitterDistance = 291
        Me.scMain.TabIndex = 0
        '
        'VeltaLiaBorderPanel2
        '
        Me.VeltaLiaBorderPanel2.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.VeltaLiaBorderPanel2.Controls.Add(Me.Label2)
        Me.VeltaLiaBorderPanel2.Controls.Add(Me.tvGroups)
        Me.VeltaLiaBorderPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VeltaLiaBorderPanel2.Location = New System.Drawing.Point(0, 0)
        Me.VeltaLiaBorderPanel2.Name = "VeltaLiaBorderPanel2"
        Me.VeltaLiaBorderPanel2.Size = New System.Drawing.Size(291, 444)
        Me.VeltaLiaBorderPanel2.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 22)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Groups"
        '
        'tvGroups
        '
        Me.tvGroups.AllowDrop = True
        Me.tvGroups.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvGroups.HideSelection = False
        Me.tvGroups.Location = New System.Drawing.Point(0, 36)
        Me.tvGroups.Name = "tvGroups"
        Me.tvGroups.Size = New System.Drawing.Size(291, 408)
        Me.tvGroups.TabIndex = 0
        '
        'scProjects
        '
        Me.scProjects.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scProjects.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scProjects.Location = New System.Drawing.Point(0, 0)
        Me.scProjects.Name = "scProjects"
        Me.scProjects.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scProjects.Panel1
        '
        Me.scProjects.Panel1.Controls.Add(Me.VeltaLiaBorderPanel3)
        '
        'scProjects.Panel2
        '
        Me.scProjects.Panel2.Controls.Add(Me.VeltaLiaBorderPanel1)
        Me.scProjects.Size = New System.Drawing.Size(511, 444)
        Me.scProjects.SplitterDistance = 218
        Me.scProjects.TabIndex = 0
        '
        'VeltaLiaBorderPanel3
        '
        Me.VeltaLiaBorderPanel3.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.VeltaLiaBorderPanel3.Controls.Add(Me.lblProjectsInGroup)
        Me.VeltaLiaBorderPanel3.Controls.Add(Me.lvGroupProjects)
        Me.VeltaLiaBorderPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VeltaLiaBorderPanel3.Location = New System.Drawing.Point(0, 0)
        Me.VeltaLiaBorderPanel3.Name = "VeltaLiaBorderPanel3"
        Me.VeltaLiaBorderPanel3.Size = New System.Drawing.Size(511, 218)
        Me.VeltaLiaBorderPanel3.TabIndex = 4
        '
        'lblProjectsInGroup
        '
        Me.lblProjectsInGroup.AutoSize = True
        Me.lblProjectsInGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProjectsInGroup.Location = New System.Drawing.Point(3, 8)
        Me.lblProjectsInGroup.Name = "lblProjectsInGroup"
        Me.lblProjectsInGroup.Size = New System.Drawing.Size(149, 22)
        Me.lblProjectsInGroup.TabIndex = 3
        Me.lblProjectsInGroup.Text = "Projects in Group"
        '
        'lvGroupProjects
        '
        Me.lvGroupProjects.AllowDrop = True
        Me.lvGroupProjects.AlwaysShowSelection = False
        Me.lvGroupProjects.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvGroupProjects.ArrowDownName = ""
        Me.lvGroupProjects.ArrowUpName = ""
        Me.lvGroupProjects.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colInGroupProjectName})
        Me.lvGroupProjects.ColumnSortingDisabled = False
        Me.lvGroupProjects.HideSelection = False
        Me.lvGroupProjects.LastColumnClicked = -1
        Me.lvGroupProjects.Location = New System.Drawing.Point(0, 36)
        Me.lvGroupProjects.Name = "lvGroupProjects"
        Me.lvGroupProjects.Size = New System.Drawing.Size(508, 182)
        Me.lvGroupProjects.TabIndex = 0
        Me.lvGroupProjects.UseCompatibleStateImageBehavior = False
        Me.lvGroupProjects.View = System.Windows.Forms.View.Details
        '
        'colInGroupProjectName
        '
        Me.colInGroupProjectName.Text = "Project Name"
        Me.colInGroupProjectName.Width = 269
        '
        'VeltaLiaBorderPanel1
        '
        Me.VeltaLiaBorderPanel1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.VeltaLiaBorderPanel1.Controls.Add(Me.lvUnassociatedProjects)
        Me.VeltaLiaBorderPanel1.Controls.Add(Me.Label1)
        Me.VeltaLiaBorderPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VeltaLiaBorderPanel1.Location = New System.Drawing.Point(0, 0)
        Me.VeltaLiaBorderPanel1.Name = "VeltaLiaBorderPanel1"
        Me.VeltaLiaBorderPanel1.Size = New System.Drawing.Size(511, 222)
        Me.VeltaLiaBorderPanel1.TabIndex = 3
        '
        'lvUnassociatedProjects
        '
        Me.lvUnassociatedProjects.AlwaysShowSelection = False
        Me.lvUnassociatedProjects.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvUnassociatedProjects.ArrowDownName = ""
        Me.lvUnassociatedProjects.ArrowUpName = ""
        Me.lvUnassociatedProjects.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colProjectName})
        Me.lvUnassociatedProjects.ColumnSortingDisabled = False
        Me.lvUnassociatedProjects.HideSelection = False
        Me.lvUnassociatedProjects.LastColumnClicked = -1
        Me.lvUnassociatedProjects.Location = New System.Drawing.Point(0, 34)
        Me.lvUnassociatedProjects.Name = "lvUnassociatedProjects"
        Me.lvUnassociatedProjects.Size = New System.Drawing.Size(508, 187)
        Me.lvUnassociatedProjects.TabIndex = 1
        Me.lvUnassociatedProjects.UseCompatibleStateImageBehavior = False
        Me.lvUnassociatedProjects.View = System.Windows.Forms.View.Details
        '
        'colProjectName
        '
        Me.colProjectName.Text = "Project Name"
        Me.colProjectName.Width = 249
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(175, 22)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Unassigned Projects"
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.scMain)
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(806, 444)
        Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(806, 469)
        Me.ToolStripContainer1.TabIndex = 1
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip1)
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbNewGroup, Me.tsbDeleteGroup, Me.ToolStripSeparator1, Me.tsbMoveGroupUp, Me.tsbMoveGroupDown})
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(110, 25)
        Me.ToolStrip1.TabIndex = 0
        '
        'tsbNewGroup
        '
        Me.tsbNewGroup.AutoToolTip = False
        Me.tsbNewGroup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbNewGroup.Image = CType(resources.GetObject("tsbNewGroup.Image"), System.Drawing.Image)
        Me.tsbNewGroup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNewGroup.Name = "tsbNewGroup"
        Me.tsbNewGroup.Size = New System.Drawing.Size(23, 22)
        Me.tsbNewGroup.Text = "Create New Group"
        Me.tsbNewGroup.ToolTipText = "Create New Group"
        '
        'tsbDeleteGroup
        '
        Me.tsbDeleteGroup.AutoToolTip = False
        Me.tsbDeleteGroup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDeleteGroup.Image = CType(resources.GetObject("tsbDeleteGroup.Image"), System.Drawing.Image)
        Me.tsbDeleteGroup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDeleteGroup.Name = "tsbDeleteGroup"
        Me.tsbDeleteGroup.Size = New System.Drawing.Size(23, 22)
        Me.tsbDeleteGroup.Text = "Delete Group"
        Me.tsbDeleteGroup.ToolTipText = "Delete Group"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbMoveGroupUp
        '
        Me.tsbMoveGroupUp.AutoToolTip = False
        Me.tsbMoveGroupUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbMoveGroupUp.Image = CType(resources.GetObject("tsbMoveGroupUp.Image"), System.Drawing.Image)
        Me.tsbMoveGroupUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbMoveGroupUp.Name = "tsbMoveGroupUp"
        Me.tsbMoveGroupUp.Size = New System.Drawing.Size(23, 22)
        Me.tsbMoveGroupUp.Text = "Move Group Up"
        Me.tsbMoveGroupUp.ToolTipText = "Move Group Up"
        '
        'tsbMoveGroupDown
        '
        Me.tsbMoveGroupDown.AutoToolTip = False
        Me.tsbMoveGroupDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbMoveGroupDown.Image = CType(resources.GetObject("tsbMoveGroupDown.Image"), System.Drawing.Image)
        Me.tsbMoveGroupDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbMoveGroupDown.Name = "tsbMoveGroupDown"
        Me.tsbMoveGroupDown.Size = New System.Drawing.Size(23, 22)
        Me.tsbMoveGroupDown.Text = "Move Group Down"
        Me.tsbMoveGroupDown.ToolTipText = "Move Group Down"
        '
        'VeltaLiaFormProjectGroups
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(806, 469)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Name = "VeltaLiaFormProjectGroups"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Project Groups"
        Me.scMain.Panel1.ResumeLayout(False)
        Me.scMain.Panel2.ResumeLayout(False)
        Me.scMain.ResumeLayout(False)
        Me.VeltaLiaBorderPanel2.ResumeLayout(False)
        Me.VeltaLiaBorderPanel2.PerformLayout()
        Me.scProjects.Panel1.ResumeLayout(False)
        Me.scProjects.Panel2.ResumeLayout(False)
        Me.scProjects.ResumeLayout(False)
        Me.VeltaLiaBorderPanel3.ResumeLayout(False)
        Me.VeltaLiaBorderPanel3.PerformLayout()
        Me.VeltaLiaBorderPanel1.ResumeLayout(False)
        Me.VeltaLiaBorderPanel1.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents scMain As System.Windows.Forms.SplitContainer
    Friend WithEvents scProjects As System.Windows.Forms.SplitContainer
    Friend WithEvents lvGroupProjects As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents tvGroups As Aldenor.Qt.UI.Tree.VeltaLiaTreeView
    Friend WithEvents lvUnassociatedProjects As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents colProjectName As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents colInGroupProjectName As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblProjectsInGroup As System.Windows.Forms.Label
    Friend WithEvents VeltaLiaBorderPanel1 As VeltaLiaBorderPanel
    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbNewGroup As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDeleteGroup As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbMoveGroupUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbMoveGroupDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents VeltaLiaBorderPanel2 As VeltaLiaBorderPanel
    Friend WithEvents VeltaLiaBorderPanel3 As VeltaLiaBorderPanel
End Class
