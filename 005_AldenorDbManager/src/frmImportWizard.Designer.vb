Partial Class frmImportWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rtfApplyDescription As System.Windows.Forms.RichTextBox
    Friend WithEvents btnApplyToDatabaseSelect As System.Windows.Forms.Button
    Friend WithEvents txtDbManagerPath As Aldenor.IO.LabeledTextBox
    Friend WithEvents lvImportSets As System.Windows.Forms.ListView
    Friend WithEvents colSelected As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDatabaseName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFolderName As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnImportSetAdd As System.Windows.Forms.Button
    Friend WithEvents btnImportSetEdit As System.Windows.Forms.Button
    Friend WithEvents btnImportSetDelete As System.Windows.Forms.Button
    Friend WithEvents btnRunUpdates As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnApplyToDatabaseSelect = New System.Windows.Forms.Button
        Me.rtfApplyDescription = New System.Windows.Forms.RichTextBox
        Me.txtDbManagerPath = New Aldenor.IO.LabeledTextBox
        Me.lvImportSets = New System.Windows.Forms.ListView
        Me.colSelected = New System.Windows.Forms.ColumnHeader
        Me.colDatabaseName = New System.Windows.Forms.ColumnHeader
        Me.colFolderName = New System.Windows.Forms.ColumnHeader
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnImportSetDelete = New System.Windows.Forms.Button
        Me.btnImportSetEdit = New System.Windows.Forms.Button
        Me.btnImportSetAdd = New System.Windows.Forms.Button
        Me.btnRunUpdates = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btnApplyToDatabaseSelect)
        Me.GroupBox1.Controls.Add(Me.rtfApplyDescription)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(644, 135)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Apply Changes To Which Database"
        '
        'btnApplyToDatabaseSelect
        '
        Me.btnApplyToDatabaseSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApplyToDatabaseSelect.Location = New System.Drawing.Point(564, 24)
        Me.btnApplyToDatabaseSelect.Name = "btnApplyToDatabaseSelect"
        Me.btnApplyToDatabaseSelect.Size = New System.Drawing.Size(75, 23)
        Me.btnApplyToDatabaseSelect.TabIndex = 1
        Me.btnApplyToDatabaseSelect.Text = "Select..."
        '
        'rtfApplyDescription
        '
        Me.rtfApplyDescription.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtfApplyDescription.Location = New System.Drawing.Point(8, 24)
        Me.rtfApplyDescription.Name = "rtfApplyDescription"
        Me.rtfApplyDescription.ReadOnly = True
        Me.rtfApplyDescription.Size = New System.Drawing.Size(548, 103)
        Me.rtfApplyDescription.TabIndex = 0
        Me.rtfApplyDescription.Text = ""
        '
        'txtDbManagerPath
        '
        Me.txtDbManagerPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDbManagerPath.CaptionSpacing = 4
        Me.txtDbManagerPath.Enabled = False
        Me.txtDbManagerPath.LabelText = "Database Manager Path:"
        Me.txtDbManagerPath.Location = New System.Drawing.Point(8, 8)
        Me.txtDbManagerPath.MaxLength = 32767
        Me.txtDbManagerPath.Name = "txtDbManagerPath"
        Me.txtDbManagerPath.ReadOnly = False
        Me.txtDbManagerPath.Size = New System.Drawing.Size(652, 24)
        Me.txtDbManagerPath.TabIndex = 1
        Me.txtDbManagerPath.TextboxGridWidth = 8
        '
        'lvImportSets
        '
        Me.lvImportSets.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvImportSets.CheckBoxes = True
        Me.lvImportSets.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colSelected, Me.colDatabaseName, Me.colFolderName})
        Me.lvImportSets.FullRowSelect = True
        Me.lvImportSets.GridLines = True
        Me.lvImportSets.HideSelection = False
        Me.lvImportSets.Location = New System.Drawing.Point(8, 24)
        Me.lvImportSets.Name = "lvImportSets"
        Me.lvImportSets.Size = New System.Drawing.Size(380, 272)
        Me.lvImportSets.TabIndex = 2
        Me.lvImportSets.UseCompatibleStateImageBehavior = False
        Me.lvImportSets.View = System.Windows.Forms.View.Details
        '
        'colSelected
        '
        Me.colSelected.Text = ""
        Me.colSelected.Width = 18
        '
        'colDatabaseName
        '
        Me.colDatabaseName.Text = "Database Name"
        Me.colDatabaseName.Width = 114
        '
        'colFolderName
        '
        Me.colFolderName.Text = "Folder Name"
        Me.colFolderName.Width = 220
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.btnImportSetDelete)
        Me.GroupBox2.Controls.Add(Me.btnImportSetEdit)
        Me.GroupBox2.Controls.Add(Me.btnImportSetAdd)
        Me.GroupBox2.Controls.Add(Me.lvImportSets)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 190)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(492, 304)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Import Wizard Sets to Run"
        '
        'btnImportSetDelete
        '
        Me.btnImportSetDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportSetDelete.Enabled = False
        Me.btnImportSetDelete.Location = New System.Drawing.Point(396, 88)
        Me.btnImportSetDelete.Name = "btnImportSetDelete"
        Me.btnImportSetDelete.Size = New System.Drawing.Size(88, 23)
        Me.btnImportSetDelete.TabIndex = 5
        Me.btnImportSetDelete.Text = "Delete..."
        '
        'btnImportSetEdit
        '
        Me.btnImportSetEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportSetEdit.Enabled = False
        Me.btnImportSetEdit.Location = New System.Drawing.Point(396, 56)
        Me.btnImportSetEdit.Name = "btnImportSetEdit"
        Me.btnImportSetEdit.Size = New System.Drawing.Size(88, 23)
        Me.btnImportSetEdit.TabIndex = 4
        Me.btnImportSetEdit.Text = "Edit..."
        '
        'btnImportSetAdd
        '
        Me.btnImportSetAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportSetAdd.Location = New System.Drawing.Point(396, 24)
        Me.btnImportSetAdd.Name = "btnImportSetAdd"
        Me.btnImportSetAdd.Size = New System.Drawing.Size(88, 23)
        Me.btnImportSetAdd.TabIndex = 3
        Me.btnImportSetAdd.Text = "Create New..."
        '
        'btnRunUpdates
        '
        Me.btnRunUpdates.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRunUpdates.Enabled = False
        Me.btnRunUpdates.Location = New System.Drawing.Point(543, 201)
        Me.btnRunUpdates.Name = "btnRunUpdates"
        Me.btnRunUpdates.Size = New System.Drawing.Size(88, 23)
        Me.btnRunUpdates.TabIndex = 4
        Me.btnRunUpdates.Text = "Run Updates"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.Location = New System.Drawing.Point(580, 476)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        '
        'frmImportWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(660, 506)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnRunUpdates)
        Me.Controls.Add(Me.txtDbManagerPath)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.MinimumSize = New System.Drawing.Size(600, 400)
        Me.Name = "frmImportWizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Database Import Wizard"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
