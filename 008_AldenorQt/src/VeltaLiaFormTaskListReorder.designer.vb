<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormTaskListReorder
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
        Me.txtSetName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnExport = New System.Windows.Forms.Button
        Me.btnImport = New System.Windows.Forms.Button
        Me.grpItemEdit = New System.Windows.Forms.GroupBox
        Me.btnCancelEdit = New System.Windows.Forms.Button
        Me.btnSaveItem = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtDescription = New System.Windows.Forms.TextBox
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnSaveTaskSet = New System.Windows.Forms.Button
        Me.btnCancelTaskSet = New System.Windows.Forms.Button
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.btnEdit = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnDown = New System.Windows.Forms.Button
        Me.btnUp = New System.Windows.Forms.Button
        Me.lvItems = New Aldenor.Qt.UI.Application.VeltaLiaListView
        Me.grpItemEdit.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtSetName
        '
        Me.txtSetName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSetName.Location = New System.Drawing.Point(104, 12)
        Me.txtSetName.Name = "txtSetName"
        Me.txtSetName.Size = New System.Drawing.Size(294, 20)
        Me.txtSetName.TabIndex = 25
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Task Set Name:"
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(126, 45)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(106, 23)
        Me.btnExport.TabIndex = 23
        Me.btnExport.Text = "Export Task Set..."
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(15, 45)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(105, 23)
        Me.btnImport.TabIndex = 22
        Me.btnImport.Text = "Import Task Set..."
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'grpItemEdit
        '
        Me.grpItemEdit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpItemEdit.Controls.Add(Me.btnCancelEdit)
        Me.grpItemEdit.Controls.Add(Me.btnSaveItem)
        Me.grpItemEdit.Controls.Add(Me.Label1)
        Me.grpItemEdit.Controls.Add(Me.txtDescription)
        Me.grpItemEdit.Enabled = False
        Me.grpItemEdit.Location = New System.Drawing.Point(15, 284)
        Me.grpItemEdit.MinimumSize = New System.Drawing.Size(200, 86)
        Me.grpItemEdit.Name = "grpItemEdit"
        Me.grpItemEdit.Size = New System.Drawing.Size(383, 86)
        Me.grpItemEdit.TabIndex = 21
        Me.grpItemEdit.TabStop = False
        Me.grpItemEdit.Text = "Task Description"
        '
        'btnCancelEdit
        '
        Me.btnCancelEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelEdit.Location = New System.Drawing.Point(296, 48)
        Me.btnCancelEdit.Name = "btnCancelEdit"
        Me.btnCancelEdit.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelEdit.TabIndex = 6
        Me.btnCancelEdit.Text = "Cancel"
        Me.btnCancelEdit.UseVisualStyleBackColor = True
        '
        'btnSaveItem
        '
        Me.btnSaveItem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveItem.Location = New System.Drawing.Point(215, 48)
        Me.btnSaveItem.Name = "btnSaveItem"
        Me.btnSaveItem.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveItem.TabIndex = 5
        Me.btnSaveItem.Text = "Create"
        Me.btnSaveItem.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Description:"
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Location = New System.Drawing.Point(75, 22)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(296, 20)
        Me.txtDescription.TabIndex = 3
        '
        'btnDelete
        '
        Me.btnDelete.Enabled = False
        Me.btnDelete.Location = New System.Drawing.Point(181, 249)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(77, 23)
        Me.btnDelete.TabIndex = 20
        Me.btnDelete.Text = "Delete Item"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnSaveTaskSet
        '
        Me.btnSaveTaskSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSaveTaskSet.Location = New System.Drawing.Point(188, 416)
        Me.btnSaveTaskSet.Name = "btnSaveTaskSet"
        Me.btnSaveTaskSet.Size = New System.Drawing.Size(102, 23)
        Me.btnSaveTaskSet.TabIndex = 26
        Me.btnSaveTaskSet.Text = "Create Task Set"
        Me.btnSaveTaskSet.UseVisualStyleBackColor = True
        '
        'btnCancelTaskSet
        '
        Me.btnCancelTaskSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelTaskSet.Location = New System.Drawing.Point(296, 416)
        Me.btnCancelTaskSet.Name = "btnCancelTaskSet"
        Me.btnCancelTaskSet.Size = New System.Drawing.Size(102, 23)
        Me.btnCancelTaskSet.TabIndex = 27
        Me.btnCancelTaskSet.Text = "Cancel"
        Me.btnCancelTaskSet.UseVisualStyleBackColor = True
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Task Description"
        Me.ColumnHeader1.Width = 294
        '
        'btnEdit
        '
        Me.btnEdit.Enabled = False
        Me.btnEdit.Location = New System.Drawing.Point(98, 249)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(77, 23)
        Me.btnEdit.TabIndex = 19
        Me.btnEdit.Text = "Edit Item"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(15, 249)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(77, 23)
        Me.btnAdd.TabIndex = 18
        Me.btnAdd.Text = "New Item"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        Me.btnDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDown.Enabled = False
        Me.btnDown.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnDown.Location = New System.Drawing.Point(368, 165)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(30, 26)
        Me.btnDown.TabIndex = 17
        Me.btnDown.Text = "v"
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'btnUp
        '
        Me.btnUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUp.Enabled = False
        Me.btnUp.Font = New System.Drawing.Font("Wingdings", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnUp.Location = New System.Drawing.Point(368, 133)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(30, 26)
        Me.btnUp.TabIndex = 16
        Me.btnUp.Text = "^"
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'lvItems
        '
        Me.lvItems.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.lvItems.AlwaysShowSelection = True
        Me.lvItems.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvItems.ArrowDownName = ""
        Me.lvItems.ArrowUpName = ""
        Me.lvItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvItems.FullRowSelect = True
        Me.lvItems.LastColumnClicked = -1
        Me.lvItems.Location = New System.Drawing.Point(15, 74)
        Me.lvItems.Name = "lvItems"
        Me.lvItems.Size = New System.Drawing.Size(347, 169)
        Me.lvItems.TabIndex = 15
        Me.lvItems.UseCompatibleStateImageBehavior = False
        Me.lvItems.View = System.Windows.Forms.View.Details
        '
        'VeltaLiaFormTaskListReorder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(410, 451)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtSetName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.grpItemEdit)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnSaveTaskSet)
        Me.Controls.Add(Me.btnCancelTaskSet)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.lvItems)
        Me.MinimumSize = New System.Drawing.Size(394, 457)
        Me.Name = "VeltaLiaFormTaskSetEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit Task Set"
        Me.grpItemEdit.ResumeLayout(False)
        Me.grpItemEdit.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtSetName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents grpItemEdit As System.Windows.Forms.GroupBox
    Friend WithEvents btnCancelEdit As System.Windows.Forms.Button
    Friend WithEvents btnSaveItem As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnSaveTaskSet As System.Windows.Forms.Button
    Friend WithEvents btnCancelTaskSet As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents lvItems As Aldenor.Qt.UI.Application.VeltaLiaListView
End Class
