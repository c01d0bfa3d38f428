Namespace UI.Node
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormTaskChecklist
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VeltaLiaFormTaskChecklist))
        Me.chkShowChildren = New System.Windows.Forms.CheckBox
        Me.btnRunReport = New System.Windows.Forms.Button
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.scMain = New System.Windows.Forms.SplitContainer
        Me.chkExcludeNoTaskItems = New System.Windows.Forms.CheckBox
        Me.dgvChecklist = New Aldenor.Qt.UI.Application.VeltaLiaDataGrid
        Me.scRight = New System.Windows.Forms.SplitContainer
        Me.grpStaticColumns = New System.Windows.Forms.GroupBox
        Me.chkShowColItemType = New System.Windows.Forms.CheckBox
        Me.chkShowColDescription = New System.Windows.Forms.CheckBox
        Me.chkShowColPartNumber = New System.Windows.Forms.CheckBox
        Me.chkShowColLocationServed = New System.Windows.Forms.CheckBox
        Me.chkShowColLocationInstalled = New System.Windows.Forms.CheckBox
        Me.chkShowColItemPath = New System.Windows.Forms.CheckBox
        Me.grpTaskSets = New System.Windows.Forms.GroupBox
        Me.lblTaskSets = New System.Windows.Forms.Label
        Me.cbxTaskSets = New System.Windows.Forms.ComboBox
        Me.btnManageTaskSets = New System.Windows.Forms.Button
        Me.grpCreateTask = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnCreateTask = New System.Windows.Forms.Button
        Me.txtNewTask = New System.Windows.Forms.TextBox
        Me.grpFilters = New System.Windows.Forms.GroupBox
        Me.cbxItemTypes = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.tcEditors = New System.Windows.Forms.TabControl
        Me.tpTaskProperties = New System.Windows.Forms.TabPage
        Me.txtCurrentTaskParent = New System.Windows.Forms.TextBox
        Me.lblCurrentItemLabel = New System.Windows.Forms.Label
        Me.uctTaskEditor = New Aldenor.Qt.Node.Tasks.VeltaLiaUctTaskEditor
        Me.scMain.Panel1.SuspendLayout()
        Me.scMain.Panel2.SuspendLayout()
        Me.scMain.SuspendLayout()
        CType(Me.dgvChecklist, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scRight.Panel1.SuspendLayout()
        Me.scRight.Panel2.SuspendLayout()
        Me.scRight.SuspendLayout()
        Me.grpStaticColumns.SuspendLayout()
        Me.grpTaskSets.SuspendLayout()
        Me.grpCreateTask.SuspendLayout()
        Me.grpFilters.SuspendLayout()
        Me.tcEditors.SuspendLayout()
        Me.tpTaskProperties.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkShowChildren
        '
        Me.chkShowChildren.AutoSize = True
        Me.chkShowChildren.Checked = True
        Me.chkShowChildren.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowChildren.Location = New System.Drawing.Point(12, 12)
        Me.chkShowChildren.Name = "chkShowChildren"
        Me.chkShowChildren.Size = New System.Drawing.Size(177, 17)
        Me.chkShowChildren.TabIndex = 1
        Me.chkShowChildren.Text = "Also Show Tasks for Child Items"
        Me.chkShowChildren.UseVisualStyleBackColor = True
        '
        'btnRunReport
        '
        Me.btnRunReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRunReport.Location = New System.Drawing.Point(12, 684)
        Me.btnRunReport.Name = "btnRunReport"
        Me.btnRunReport.Size = New System.Drawing.Size(90, 23)
        Me.btnRunReport.TabIndex = 2
        Me.btnRunReport.Text = "Reports..."
        Me.btnRunReport.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.Location = New System.Drawing.Point(108, 684)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(90, 23)
        Me.btnRefresh.TabIndex = 3
        Me.btnRefresh.Text = "Reset"
        Me.btnRefresh.UseVisualStyleBackColor = True
        Me.btnRefresh.Visible = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(546, 684)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'scMain
        '
        Me.scMain.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.scMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scMain.Location = New System.Drawing.Point(0, 0)
        Me.scMain.Name = "scMain"
        '
        'scMain.Panel1
        '
        Me.scMain.Panel1.Controls.Add(Me.btnClose)
        Me.scMain.Panel1.Controls.Add(Me.chkExcludeNoTaskItems)
        Me.scMain.Panel1.Controls.Add(Me.btnRefresh)
        Me.scMain.Panel1.Controls.Add(Me.dgvChecklist)
        Me.scMain.Panel1.Controls.Add(Me.btnRunReport)
        Me.scMain.Panel1.Controls.Add(Me.chkShowChildren)
        '
        'scMain.Panel2
        '
        Me.scMain.Panel2.Controls.Add(Me.scRight)
        Me.scMain.Size = New System.Drawing.Size(1128, 721)
        Me.scMain.SplitterDistance = 637
        Me.scMain.TabIndex = 7
        '
        'chkExcludeNoTaskItems
        '
        Me.chkExcludeNoTaskItems.AutoSize = True
        Me.chkExcludeNoTaskItems.Location = New System.Drawing.Point(195, 12)
        Me.chkExcludeNoTaskItems.Name = "chkExcludeNoTaskItems"
        Me.chkExcludeNoTaskItems.Size = New System.Drawing.Size(161, 17)
        Me.chkExcludeNoTaskItems.TabIndex = 8
        Me.chkExcludeNoTaskItems.Text = "Exclude Items with no Tasks"
        Me.chkExcludeNoTaskItems.UseVisualStyleBackColor = True
        '
        'dgvChecklist
        '
        Me.dgvChecklist.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvChecklist.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvChecklist.Location = New System.Drawing.Point(12, 35)
        Me.dgvChecklist.MaximumRotatedLength = 200
        Me.dgvChecklist.Name = "dgvChecklist"
        Me.dgvChecklist.RotatedColumnNames = CType(resources.GetObject("dgvChecklist.RotatedColumnNames"), System.Collections.Generic.List(Of String))
        Me.dgvChecklist.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvChecklist.Size = New System.Drawing.Size(609, 643)
        Me.dgvChecklist.TabIndex = 0
        '
        'scRight
        '
        Me.scRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.scRight.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scRight.Location = New System.Drawing.Point(0, 0)
        Me.scRight.Name = "scRight"
        Me.scRight.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scRight.Panel1
        '
        Me.scRight.Panel1.Controls.Add(Me.grpFilters)
        Me.scRight.Panel1.Controls.Add(Me.grpCreateTask)
        '
        'scRight.Panel2
        '
        Me.scRight.Panel2.Controls.Add(Me.tcEditors)
        Me.scRight.Size = New System.Drawing.Size(487, 721)
        Me.scRight.SplitterDistance = 310
        Me.scRight.TabIndex = 9
        '
        'grpStaticColumns
        '
        Me.grpStaticColumns.Controls.Add(Me.chkShowColItemType)
        Me.grpStaticColumns.Controls.Add(Me.chkShowColDescription)
        Me.grpStaticColumns.Controls.Add(Me.chkShowColPartNumber)
        Me.grpStaticColumns.Controls.Add(Me.chkShowColLocationServed)
        Me.grpStaticColumns.Controls.Add(Me.chkShowColLocationInstalled)
        Me.grpStaticColumns.Controls.Add(Me.chkShowColItemPath)
        Me.grpStaticColumns.Location = New System.Drawing.Point(7, 136)
        Me.grpStaticColumns.Name = "grpStaticColumns"
        Me.grpStaticColumns.Size = New System.Drawing.Size(452, 73)
        Me.grpStaticColumns.TabIndex = 28
        Me.grpStaticColumns.TabStop = False
        Me.grpStaticColumns.Text = "Other Columns to Show"
        '
        'chkShowColItemType
        '
        Me.chkShowColItemType.AutoSize = True
        Me.chkShowColItemType.Location = New System.Drawing.Point(265, 46)
        Me.chkShowColItemType.Name = "chkShowColItemType"
        Me.chkShowColItemType.Size = New System.Drawing.Size(73, 17)
        Me.chkShowColItemType.TabIndex = 27
        Me.chkShowColItemType.Text = "Item Type"
        Me.chkShowColItemType.UseVisualStyleBackColor = True
        '
        'chkShowColDescription
        '
        Me.chkShowColDescription.AutoSize = True
        Me.chkShowColDescription.Location = New System.Drawing.Point(13, 23)
        Me.chkShowColDescription.Name = "chkShowColDescription"
        Me.chkShowColDescription.Size = New System.Drawing.Size(79, 17)
        Me.chkShowColDescription.TabIndex = 22
        Me.chkShowColDescription.Text = "Description"
        Me.chkShowColDescription.UseVisualStyleBackColor = True
        '
        'chkShowColPartNumber
        '
        Me.chkShowColPartNumber.AutoSize = True
        Me.chkShowColPartNumber.Location = New System.Drawing.Point(13, 46)
        Me.chkShowColPartNumber.Name = "chkShowColPartNumber"
        Me.chkShowColPartNumber.Size = New System.Drawing.Size(85, 17)
        Me.chkShowColPartNumber.TabIndex = 26
        Me.chkShowColPartNumber.Text = "Part Number"
        Me.chkShowColPartNumber.UseVisualStyleBackColor = True
        '
        'chkShowColLocationServed
        '
        Me.chkShowColLocationServed.AutoSize = True
        Me.chkShowColLocationServed.Location = New System.Drawing.Point(125, 23)
        Me.chkShowColLocationServed.Name = "chkShowColLocationServed"
        Me.chkShowColLocationServed.Size = New System.Drawing.Size(104, 17)
        Me.chkShowColLocationServed.TabIndex = 23
        Me.chkShowColLocationServed.Text = "Location Served"
        Me.chkShowColLocationServed.UseVisualStyleBackColor = True
        '
        'chkShowColLocationInstalled
        '
        Me.chkShowColLocationInstalled.AutoSize = True
        Me.chkShowColLocationInstalled.Location = New System.Drawing.Point(125, 46)
        Me.chkShowColLocationInstalled.Name = "chkShowColLocationInstalled"
        Me.chkShowColLocationInstalled.Size = New System.Drawing.Size(109, 17)
        Me.chkShowColLocationInstalled.TabIndex = 25
        Me.chkShowColLocationInstalled.Text = "Location Installed"
        Me.chkShowColLocationInstalled.UseVisualStyleBackColor = True
        '
        'chkShowColItemPath
        '
        Me.chkShowColItemPath.AutoSize = True
        Me.chkShowColItemPath.Location = New System.Drawing.Point(265, 23)
        Me.chkShowColItemPath.Name = "chkShowColItemPath"
        Me.chkShowColItemPath.Size = New System.Drawing.Size(71, 17)
        Me.chkShowColItemPath.TabIndex = 24
        Me.chkShowColItemPath.Text = "Item Path"
        Me.chkShowColItemPath.UseVisualStyleBackColor = True
        '
        'grpTaskSets
        '
        Me.grpTaskSets.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpTaskSets.Controls.Add(Me.lblTaskSets)
        Me.grpTaskSets.Controls.Add(Me.cbxTaskSets)
        Me.grpTaskSets.Controls.Add(Me.btnManageTaskSets)
        Me.grpTaskSets.Location = New System.Drawing.Point(7, 47)
        Me.grpTaskSets.Name = "grpTaskSets"
        Me.grpTaskSets.Size = New System.Drawing.Size(457, 83)
        Me.grpTaskSets.TabIndex = 21
        Me.grpTaskSets.TabStop = False
        Me.grpTaskSets.Text = "Task Sets"
        '
        'lblTaskSets
        '
        Me.lblTaskSets.AutoSize = True
        Me.lblTaskSets.Location = New System.Drawing.Point(6, 25)
        Me.lblTaskSets.Name = "lblTaskSets"
        Me.lblTaskSets.Size = New System.Drawing.Size(199, 13)
        Me.lblTaskSets.TabIndex = 18
        Me.lblTaskSets.Text = "Select Columns to display from Task Set:"
        '
        'cbxTaskSets
        '
        Me.cbxTaskSets.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxTaskSets.FormattingEnabled = True
        Me.cbxTaskSets.Location = New System.Drawing.Point(7, 45)
        Me.cbxTaskSets.Name = "cbxTaskSets"
        Me.cbxTaskSets.Size = New System.Drawing.Size(192, 21)
        Me.cbxTaskSets.TabIndex = 17
        '
        'btnManageTaskSets
        '
        Me.btnManageTaskSets.Location = New System.Drawing.Point(205, 43)
        Me.btnManageTaskSets.Name = "btnManageTaskSets"
        Me.btnManageTaskSets.Size = New System.Drawing.Size(125, 23)
        Me.btnManageTaskSets.TabIndex = 19
        Me.btnManageTaskSets.Text = "Manage Task Sets..."
        Me.btnManageTaskSets.UseVisualStyleBackColor = True
        '
        'grpCreateTask
        '
        Me.grpCreateTask.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCreateTask.Controls.Add(Me.Label2)
        Me.grpCreateTask.Controls.Add(Me.btnCreateTask)
        Me.grpCreateTask.Controls.Add(Me.txtNewTask)
        Me.grpCreateTask.Location = New System.Drawing.Point(4, 245)
        Me.grpCreateTask.Name = "grpCreateTask"
        Me.grpCreateTask.Size = New System.Drawing.Size(470, 53)
        Me.grpCreateTask.TabIndex = 21
        Me.grpCreateTask.TabStop = False
        Me.grpCreateTask.Text = "Create New Task"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 13)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "New Tasks Description:"
        '
        'btnCreateTask
        '
        Me.btnCreateTask.Location = New System.Drawing.Point(305, 20)
        Me.btnCreateTask.Name = "btnCreateTask"
        Me.btnCreateTask.Size = New System.Drawing.Size(101, 23)
        Me.btnCreateTask.TabIndex = 16
        Me.btnCreateTask.Text = "Create New Task"
        Me.btnCreateTask.UseVisualStyleBackColor = True
        '
        'txtNewTask
        '
        Me.txtNewTask.Location = New System.Drawing.Point(136, 22)
        Me.txtNewTask.Name = "txtNewTask"
        Me.txtNewTask.Size = New System.Drawing.Size(163, 20)
        Me.txtNewTask.TabIndex = 14
        '
        'grpFilters
        '
        Me.grpFilters.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFilters.Controls.Add(Me.grpStaticColumns)
        Me.grpFilters.Controls.Add(Me.cbxItemTypes)
        Me.grpFilters.Controls.Add(Me.grpTaskSets)
        Me.grpFilters.Controls.Add(Me.Label1)
        Me.grpFilters.Location = New System.Drawing.Point(4, 11)
        Me.grpFilters.Name = "grpFilters"
        Me.grpFilters.Size = New System.Drawing.Size(470, 219)
        Me.grpFilters.TabIndex = 20
        Me.grpFilters.TabStop = False
        Me.grpFilters.Text = "Filters"
        '
        'cbxItemTypes
        '
        Me.cbxItemTypes.FormattingEnabled = True
        Me.cbxItemTypes.Location = New System.Drawing.Point(146, 20)
        Me.cbxItemTypes.Name = "cbxItemTypes"
        Me.cbxItemTypes.Size = New System.Drawing.Size(130, 21)
        Me.cbxItemTypes.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(134, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Show Tasks for Item Type:"
        '
        'tcEditors
        '
        Me.tcEditors.Controls.Add(Me.tpTaskProperties)
        Me.tcEditors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcEditors.Location = New System.Drawing.Point(0, 0)
        Me.tcEditors.Name = "tcEditors"
        Me.tcEditors.SelectedIndex = 0
        Me.tcEditors.Size = New System.Drawing.Size(485, 405)
        Me.tcEditors.TabIndex = 13
        '
        'tpTaskProperties
        '
        Me.tpTaskProperties.Controls.Add(Me.txtCurrentTaskParent)
        Me.tpTaskProperties.Controls.Add(Me.lblCurrentItemLabel)
        Me.tpTaskProperties.Controls.Add(Me.uctTaskEditor)
        Me.tpTaskProperties.Location = New System.Drawing.Point(4, 22)
        Me.tpTaskProperties.Name = "tpTaskProperties"
        Me.tpTaskProperties.Padding = New System.Windows.Forms.Padding(3)
        Me.tpTaskProperties.Size = New System.Drawing.Size(477, 379)
        Me.tpTaskProperties.TabIndex = 1
        Me.tpTaskProperties.Text = "Task Properties"
        Me.tpTaskProperties.UseVisualStyleBackColor = True
        '
        'txtCurrentTaskParent
        '
        Me.txtCurrentTaskParent.Location = New System.Drawing.Point(83, 7)
        Me.txtCurrentTaskParent.Name = "txtCurrentTaskParent"
        Me.txtCurrentTaskParent.Size = New System.Drawing.Size(217, 20)
        Me.txtCurrentTaskParent.TabIndex = 2
        '
        'lblCurrentItemLabel
        '
        Me.lblCurrentItemLabel.AutoSize = True
        Me.lblCurrentItemLabel.Location = New System.Drawing.Point(10, 10)
        Me.lblCurrentItemLabel.Name = "lblCurrentItemLabel"
        Me.lblCurrentItemLabel.Size = New System.Drawing.Size(67, 13)
        Me.lblCurrentItemLabel.TabIndex = 1
        Me.lblCurrentItemLabel.Text = "Current Item:"
        '
        'uctTaskEditor
        '
        Me.uctTaskEditor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.uctTaskEditor.CurrentQtNode = Nothing
        Me.uctTaskEditor.CurrentTask = Nothing
        Me.uctTaskEditor.CurrentTaskList = Nothing
        Me.uctTaskEditor.IgnoreChangeEvents = False
        Me.uctTaskEditor.IsDirty = False
        Me.uctTaskEditor.Location = New System.Drawing.Point(3, 37)
        Me.uctTaskEditor.Mode = Aldenor.Qt.Node.Tasks.VeltaLiaUctTaskEditor.TaskEditorMode.Neutral
        Me.uctTaskEditor.Name = "uctTaskEditor"
        Me.uctTaskEditor.Size = New System.Drawing.Size(471, 339)
        Me.uctTaskEditor.TabIndex = 0
        '
        'VeltaLiaFormTaskChecklist
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1128, 721)
        Me.Controls.Add(Me.scMain)
        Me.Name = "VeltaLiaFormTaskChecklist"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Task Checklist"
        Me.scMain.Panel1.ResumeLayout(False)
        Me.scMain.Panel1.PerformLayout()
        Me.scMain.Panel2.ResumeLayout(False)
        Me.scMain.ResumeLayout(False)
        CType(Me.dgvChecklist, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scRight.Panel1.ResumeLayout(False)
        Me.scRight.Panel2.ResumeLayout(False)
        Me.scRight.ResumeLayout(False)
        Me.grpStaticColumns.ResumeLayout(False)
        Me.grpStaticColumns.PerformLayout()
        Me.grpTaskSets.ResumeLayout(False)
        Me.grpTaskSets.PerformLayout()
        Me.grpCreateTask.ResumeLayout(False)
        Me.grpCreateTask.PerformLayout()
        Me.grpFilters.ResumeLayout(False)
        Me.grpFilters.PerformLayout()
        Me.tcEditors.ResumeLayout(False)
        Me.tpTaskProperties.ResumeLayout(False)
        Me.tpTaskProperties.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvChecklist As Aldenor.Qt.UI.Application.VeltaLiaDataGrid
    Friend WithEvents chkShowChildren As System.Windows.Forms.CheckBox
    Friend WithEvents btnRunReport As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents scMain As System.Windows.Forms.SplitContainer
    Friend WithEvents chkExcludeNoTaskItems As System.Windows.Forms.CheckBox
    Friend WithEvents scRight As System.Windows.Forms.SplitContainer
    Friend WithEvents tcEditors As System.Windows.Forms.TabControl
    Friend WithEvents tpTaskProperties As System.Windows.Forms.TabPage
    Friend WithEvents uctTaskEditor As Aldenor.Qt.Node.Tasks.VeltaLiaUctTaskEditor
    Friend WithEvents lblCurrentItemLabel As System.Windows.Forms.Label
    Friend WithEvents txtCurrentTaskParent As System.Windows.Forms.TextBox
    Friend WithEvents grpTaskSets As System.Windows.Forms.GroupBox
    Friend WithEvents grpCreateTask As System.Windows.Forms.GroupBox
    Friend WithEvents btnCreateTask As System.Windows.Forms.Button
    Friend WithEvents txtNewTask As System.Windows.Forms.TextBox
    Friend WithEvents grpFilters As System.Windows.Forms.GroupBox
    Friend WithEvents cbxItemTypes As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnManageTaskSets As System.Windows.Forms.Button
    Friend WithEvents lblTaskSets As System.Windows.Forms.Label
    Friend WithEvents cbxTaskSets As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkShowColLocationServed As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowColDescription As System.Windows.Forms.CheckBox
    Friend WithEvents grpStaticColumns As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowColItemType As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowColPartNumber As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowColLocationInstalled As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowColItemPath As System.Windows.Forms.CheckBox
End Class
End Namespace
