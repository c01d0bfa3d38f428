Namespace Node.Tasks
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctTasks
    Inherits UI.PropertyTabs.VeltaLiaPropertyPageUserControl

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
        Me.components = New System.ComponentModel.Container()
        Me.scTasks = New System.Windows.Forms.SplitContainer()
        Me.pnlTasks = New Aldenor.Qt.VeltaLiaBorderPanel()
        Me.btnImportItems = New System.Windows.Forms.Button()
        Me.btnReorderItems = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.lvTasks = New Aldenor.Qt.UI.Application.VeltaLiaListView()
        Me.colDisplayOrder = New System.Windows.Forms.ColumnHeader()
        Me.colDescription = New System.Windows.Forms.ColumnHeader()
        Me.colLocation = New System.Windows.Forms.ColumnHeader()
        Me.colStatus = New System.Windows.Forms.ColumnHeader()
        Me.colPriority = New System.Windows.Forms.ColumnHeader()
        Me.colAssignedTo = New System.Windows.Forms.ColumnHeader()
        Me.colDueDate = New System.Windows.Forms.ColumnHeader()
        Me.btnNewTask = New System.Windows.Forms.Button()
        Me.btnNewNote = New System.Windows.Forms.Button()
        Me.chkRecursive = New System.Windows.Forms.CheckBox()
        Me.pnlTaskDetails = New Aldenor.Qt.VeltaLiaBorderPanel()
        Me.uctTaskEditor = New Aldenor.Qt.Node.Tasks.VeltaLiaUctTaskEditor()
        Me.scTasks.Panel1.SuspendLayout()
        Me.scTasks.Panel2.SuspendLayout()
        Me.scTasks.SuspendLayout()
        Me.pnlTasks.SuspendLayout()
        Me.pnlTaskDetails.SuspendLayout()
        Me.SuspendLayout()
        '
        'scTasks
        '
        Me.scTasks.BackColor = System.Drawing.SystemColors.ControlLight
        Me.scTasks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scTasks.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.scTasks.Location = New System.Drawing.Point(0, 0)
        Me.scTasks.Name = "scTasks"
        Me.scTasks.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'scTasks.Panel1
        '
        Me.scTasks.Panel1.Controls.Add(Me.pnlTasks)
        '
        'scTasks.Panel2
        '
        Me.scTasks.Panel2.Controls.Add(Me.pnlTaskDetails)
        Me.scTasks.Size = New System.Drawing.Size(516, 572)
        Me.scTasks.SplitterDistance = 232
        Me.scTasks.TabIndex = 0
        '
        'pnlTasks
        '
        Me.pnlTasks.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTasks.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.pnlTasks.Controls.Add(Me.btnImportItems)
        Me.pnlTasks.Controls.Add(Me.btnReorderItems)
        Me.pnlTasks.Controls.Add(Me.btnDelete)
        Me.pnlTasks.Controls.Add(Me.lvTasks)
        Me.pnlTasks.Controls.Add(Me.btnNewTask)
        Me.pnlTasks.Controls.Add(Me.btnNewNote)
        Me.pnlTasks.Controls.Add(Me.chkRecursive)
        Me.pnlTasks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTasks.Location = New System.Drawing.Point(0, 0)
        Me.pnlTasks.Name = "pnlTasks"
        Me.pnlTasks.Size = New System.Drawing.Size(516, 232)
        Me.pnlTasks.TabIndex = 0
        '
        'btnImportItems
        '
        Me.btnImportItems.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnImportItems.Location = New System.Drawing.Point(405, 206)
        Me.btnImportItems.Name = "btnImportItems"
        Me.btnImportItems.Size = New System.Drawing.Size(94, 23)
        Me.btnImportItems.TabIndex = 7
        Me.btnImportItems.Text = "Import Items..."
        Me.btnImportItems.UseVisualStyleBackColor = True
        Me.btnImportItems.Visible = False
        '
        'btnReorderItems
        '
        Me.btnReorderItems.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnReorderItems.Location = New System.Drawing.Point(305, 206)
        Me.btnReorderItems.Name = "btnReorderItems"
        Me.btnReorderItems.Size = New System.Drawing.Size(94, 23)
        Me.btnReorderItems.TabIndex = 6
        Me.btnReorderItems.Text = "Reorder Items..."
        Me.btnReorderItems.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(175, 206)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(80, 23)
        Me.btnDelete.TabIndex = 5
        Me.btnDelete.Text = "Delete Items"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'lvTasks
        '
        Me.lvTasks.AlwaysShowSelection = False
        Me.lvTasks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvTasks.ArrowDownName = ""
        Me.lvTasks.ArrowUpName = ""
        Me.lvTasks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDisplayOrder, Me.colDescription, Me.colLocation, Me.colStatus, Me.colPriority, Me.colAssignedTo, Me.colDueDate})
        Me.lvTasks.ColumnSortingDisabled = False
        Me.lvTasks.FullRowSelect = True
        Me.lvTasks.LastColumnClicked = -1
        Me.lvTasks.Location = New System.Drawing.Point(0, 24)
        Me.lvTasks.Name = "lvTasks"
        Me.lvTasks.Size = New System.Drawing.Size(516, 176)
        Me.lvTasks.TabIndex = 4
        Me.lvTasks.UseCompatibleStateImageBehavior = False
        Me.lvTasks.View = System.Windows.Forms.View.Details
        '
        'colDisplayOrder
        '
        Me.colDisplayOrder.Text = ""
        Me.colDisplayOrder.Width = 20
        '
        'colDescription
        '
        Me.colDescription.Text = "Description"
        Me.colDescription.Width = 131
        '
        'colLocation
        '
        Me.colLocation.Text = "Location"
        Me.colLocation.Width = 98
        '
        'colStatus
        '
        Me.colStatus.Text = "Status"
        Me.colStatus.Width = 106
        '
        'colPriority
        '
        Me.colPriority.Text = "Priority"
        Me.colPriority.Width = 78
        '
        'colAssignedTo
        '
        Me.colAssignedTo.Text = "Assigned To"
        Me.colAssignedTo.Width = 80
        '
        'colDueDate
        '
        Me.colDueDate.Text = "Due Date"
        Me.colDueDate.Width = 124
        '
        'btnNewTask
        '
        Me.btnNewTask.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNewTask.Location = New System.Drawing.Point(3, 206)
        Me.btnNewTask.Name = "btnNewTask"
        Me.btnNewTask.Size = New System.Drawing.Size(80, 23)
        Me.btnNewTask.TabIndex = 3
        Me.btnNewTask.Text = "New Task"
        Me.btnNewTask.UseVisualStyleBackColor = True
        '
        'btnNewNote
        '
        Me.btnNewNote.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnNewNote.Location = New System.Drawing.Point(89, 206)
        Me.btnNewNote.Name = "btnNewNote"
        Me.btnNewNote.Size = New System.Drawing.Size(80, 23)
        Me.btnNewNote.TabIndex = 2
        Me.btnNewNote.Text = "New Note"
        Me.btnNewNote.UseVisualStyleBackColor = True
        '
        'chkRecursive
        '
        Me.chkRecursive.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkRecursive.AutoSize = True
        Me.chkRecursive.Location = New System.Drawing.Point(328, 5)
        Me.chkRecursive.Name = "chkRecursive"
        Me.chkRecursive.Size = New System.Drawing.Size(185, 17)
        Me.chkRecursive.TabIndex = 1
        Me.chkRecursive.Text = "Also Show Tasks from Child Items"
        Me.chkRecursive.UseVisualStyleBackColor = True
        '
        'pnlTaskDetails
        '
        Me.pnlTaskDetails.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTaskDetails.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.pnlTaskDetails.Controls.Add(Me.uctTaskEditor)
        Me.pnlTaskDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTaskDetails.Location = New System.Drawing.Point(0, 0)
        Me.pnlTaskDetails.Name = "pnlTaskDetails"
        Me.pnlTaskDetails.Size = New System.Drawing.Size(516, 336)
        Me.pnlTaskDetails.TabIndex = 0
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
        Me.uctTaskEditor.Location = New System.Drawing.Point(3, 3)
        Me.uctTaskEditor.Mode = Aldenor.Qt.Node.Tasks.VeltaLiaUctTaskEditor.TaskEditorMode.Neutral
        Me.uctTaskEditor.Name = "uctTaskEditor"
        Me.uctTaskEditor.Size = New System.Drawing.Size(510, 330)
        Me.uctTaskEditor.TabIndex = 0
        '
        'VeltaLiaTabPageUctTasks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.scTasks)
        Me.Name = "VeltaLiaTabPageUctTasks"
        Me.Size = New System.Drawing.Size(516, 572)
        Me.scTasks.Panel1.ResumeLayout(False)
        Me.scTasks.Panel2.ResumeLayout(False)
        Me.scTasks.ResumeLayout(False)
        Me.pnlTasks.ResumeLayout(False)
        Me.pnlTasks.PerformLayout()
        Me.pnlTaskDetails.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents scTasks As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlTasks As Aldenor.Qt.VeltaLiaBorderPanel
    Friend WithEvents lvTasks As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents colDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPriority As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDueDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnNewTask As System.Windows.Forms.Button
    Friend WithEvents btnNewNote As System.Windows.Forms.Button
    Friend WithEvents chkRecursive As System.Windows.Forms.CheckBox
    Friend WithEvents pnlTaskDetails As Aldenor.Qt.VeltaLiaBorderPanel
    Friend WithEvents colLocation As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents colAssignedTo As System.Windows.Forms.ColumnHeader
    Friend WithEvents uctTaskEditor As Aldenor.Qt.Node.Tasks.VeltaLiaUctTaskEditor
    Friend WithEvents colDisplayOrder As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnImportItems As System.Windows.Forms.Button
    Friend WithEvents btnReorderItems As System.Windows.Forms.Button

End Class
End Namespace
