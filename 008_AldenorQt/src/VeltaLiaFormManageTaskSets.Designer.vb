<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormManageTaskSets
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
        Me.components = New System.ComponentModel.Container()
        Me.btnAddTaskSet = New System.Windows.Forms.Button()
        Me.btnEditTaskSet = New System.Windows.Forms.Button()
        Me.btnDeleteTaskSet = New System.Windows.Forms.Button()
        Me.lvTaskSets = New Aldenor.Qt.UI.Application.VeltaLiaListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'btnAddTaskSet
        '
        Me.btnAddTaskSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddTaskSet.Location = New System.Drawing.Point(12, 176)
        Me.btnAddTaskSet.Name = "btnAddTaskSet"
        Me.btnAddTaskSet.Size = New System.Drawing.Size(103, 23)
        Me.btnAddTaskSet.TabIndex = 1
        Me.btnAddTaskSet.Text = "New Task Set"
        Me.btnAddTaskSet.UseVisualStyleBackColor = True
        '
        'btnEditTaskSet
        '
        Me.btnEditTaskSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEditTaskSet.Location = New System.Drawing.Point(121, 176)
        Me.btnEditTaskSet.Name = "btnEditTaskSet"
        Me.btnEditTaskSet.Size = New System.Drawing.Size(103, 23)
        Me.btnEditTaskSet.TabIndex = 2
        Me.btnEditTaskSet.Text = "Edit Task Set"
        Me.btnEditTaskSet.UseVisualStyleBackColor = True
        '
        'btnDeleteTaskSet
        '
        Me.btnDeleteTaskSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteTaskSet.Location = New System.Drawing.Point(230, 176)
        Me.btnDeleteTaskSet.Name = "btnDeleteTaskSet"
        Me.btnDeleteTaskSet.Size = New System.Drawing.Size(103, 23)
        Me.btnDeleteTaskSet.TabIndex = 3
        Me.btnDeleteTaskSet.Text = "Delete Task Set"
        Me.btnDeleteTaskSet.UseVisualStyleBackColor = True
        '
        'lvTaskSets
        '
        Me.lvTaskSets.AlwaysShowSelection = True
        Me.lvTaskSets.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvTaskSets.ArrowDownName = ""
        Me.lvTaskSets.ArrowUpName = ""
        Me.lvTaskSets.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvTaskSets.ColumnSortingDisabled = False
        Me.lvTaskSets.LastColumnClicked = -1
        Me.lvTaskSets.Location = New System.Drawing.Point(12, 12)
        Me.lvTaskSets.Name = "lvTaskSets"
        Me.lvTaskSets.Size = New System.Drawing.Size(358, 158)
        Me.lvTaskSets.TabIndex = 0
        Me.lvTaskSets.UseCompatibleStateImageBehavior = False
        Me.lvTaskSets.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Task Set Name"
        Me.ColumnHeader1.Width = 339
        '
        'VeltaLiaFormManageTaskSets
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(381, 208)
        Me.Controls.Add(Me.btnDeleteTaskSet)
        Me.Controls.Add(Me.btnEditTaskSet)
        Me.Controls.Add(Me.btnAddTaskSet)
        Me.Controls.Add(Me.lvTaskSets)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(389, 242)
        Me.Name = "VeltaLiaFormManageTaskSets"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Manage Task Sets"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvTaskSets As Aldenor.Qt.UI.Application.VeltaLiaListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnAddTaskSet As System.Windows.Forms.Button
    Friend WithEvents btnEditTaskSet As System.Windows.Forms.Button
    Friend WithEvents btnDeleteTaskSet As System.Windows.Forms.Button
End Class
