<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportWizardSet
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
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnAddAction As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnAddAction = New System.Windows.Forms.Button
        Me.txtDatabaseName = New Aldenor.IO.LabeledTextBox
        Me.txtDatabasePriority = New Aldenor.IO.LabeledTextBox
        Me.lvActions = New System.Windows.Forms.ListView
        Me.colEnabled = New System.Windows.Forms.ColumnHeader
        Me.colActionName = New System.Windows.Forms.ColumnHeader
        Me.colActionType = New System.Windows.Forms.ColumnHeader
        Me.colFileName = New System.Windows.Forms.ColumnHeader
        Me.colTableName = New System.Windows.Forms.ColumnHeader
        Me.lbxDatabaseFiles = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnEditAction = New System.Windows.Forms.Button
        Me.btnOpenDatabaseFile = New System.Windows.Forms.Button
        Me.txtFolderPath = New Aldenor.IO.LabeledTextBox
        Me.btnDeleteAction = New System.Windows.Forms.Button
        Me.btnRunActions = New System.Windows.Forms.Button
        Me.btnMoveActionUp = New System.Windows.Forms.Button
        Me.btnMoveActionDown = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(528, 296)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(608, 296)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        '
        'btnAddAction
        '
        Me.btnAddAction.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddAction.Location = New System.Drawing.Point(8, 296)
        Me.btnAddAction.Name = "btnAddAction"
        Me.btnAddAction.Size = New System.Drawing.Size(75, 23)
        Me.btnAddAction.TabIndex = 9
        Me.btnAddAction.Text = "Add Action"
        '
        'txtDatabaseName
        '
        Me.txtDatabaseName.CaptionSpacing = 4
        Me.txtDatabaseName.LabelText = "Database Name:"
        Me.txtDatabaseName.Location = New System.Drawing.Point(16, 40)
        Me.txtDatabaseName.MaxLength = 12
        Me.txtDatabaseName.Name = "txtDatabaseName"
        Me.txtDatabaseName.ReadOnly = False
        Me.txtDatabaseName.Size = New System.Drawing.Size(208, 24)
        Me.txtDatabaseName.TabIndex = 10
        Me.txtDatabaseName.TextboxGridWidth = 8
        '
        'txtDatabasePriority
        '
        Me.txtDatabasePriority.CaptionSpacing = 4
        Me.txtDatabasePriority.LabelText = "Database Priority:"
        Me.txtDatabasePriority.Location = New System.Drawing.Point(8, 64)
        Me.txtDatabasePriority.MaxLength = 32767
        Me.txtDatabasePriority.Name = "txtDatabasePriority"
        Me.txtDatabasePriority.ReadOnly = False
        Me.txtDatabasePriority.Size = New System.Drawing.Size(216, 24)
        Me.txtDatabasePriority.TabIndex = 11
        Me.txtDatabasePriority.TextboxGridWidth = 8
        '
        'lvActions
        '
        Me.lvActions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvActions.CheckBoxes = True
        Me.lvActions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colEnabled, Me.colActionName, Me.colActionType, Me.colFileName, Me.colTableName})
        Me.lvActions.FullRowSelect = True
        Me.lvActions.GridLines = True
        Me.lvActions.HideSelection = False
        Me.lvActions.Location = New System.Drawing.Point(8, 104)
        Me.lvActions.Name = "lvActions"
        Me.lvActions.Size = New System.Drawing.Size(640, 184)
        Me.lvActions.TabIndex = 13
        Me.lvActions.UseCompatibleStateImageBehavior = False
        Me.lvActions.View = System.Windows.Forms.View.Details
        '
        'colEnabled
        '
        Me.colEnabled.Text = ""
        Me.colEnabled.Width = 20
        '
        'colActionName
        '
        Me.colActionName.Text = "Action Name"
        Me.colActionName.Width = 149
        '
        'colActionType
        '
        Me.colActionType.Text = "Action Type"
        Me.colActionType.Width = 165
        '
        'colFileName
        '
        Me.colFileName.Text = "File Name"
        Me.colFileName.Width = 127
        '
        'colTableName
        '
        Me.colTableName.Text = "Worksheet or Table"
        Me.colTableName.Width = 147
        '
        'lbxDatabaseFiles
        '
        Me.lbxDatabaseFiles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxDatabaseFiles.Location = New System.Drawing.Point(416, 40)
        Me.lbxDatabaseFiles.Name = "lbxDatabaseFiles"
        Me.lbxDatabaseFiles.Size = New System.Drawing.Size(264, 56)
        Me.lbxDatabaseFiles.Sorted = True
        Me.lbxDatabaseFiles.TabIndex = 14
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(256, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 16)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Workbooks and Databases:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnEditAction
        '
        Me.btnEditAction.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEditAction.Enabled = False
        Me.btnEditAction.Location = New System.Drawing.Point(96, 296)
        Me.btnEditAction.Name = "btnEditAction"
        Me.btnEditAction.Size = New System.Drawing.Size(75, 23)
        Me.btnEditAction.TabIndex = 17
        Me.btnEditAction.Text = "Edit Action"
        '
        'btnOpenDatabaseFile
        '
        Me.btnOpenDatabaseFile.Enabled = False
        Me.btnOpenDatabaseFile.Location = New System.Drawing.Point(336, 76)
        Me.btnOpenDatabaseFile.Name = "btnOpenDatabaseFile"
        Me.btnOpenDatabaseFile.Size = New System.Drawing.Size(75, 20)
        Me.btnOpenDatabaseFile.TabIndex = 18
        Me.btnOpenDatabaseFile.Text = "Open..."
        '
        'txtFolderPath
        '
        Me.txtFolderPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFolderPath.CaptionSpacing = 4
        Me.txtFolderPath.LabelText = "Import Set Folder Name:"
        Me.txtFolderPath.Location = New System.Drawing.Point(0, 8)
        Me.txtFolderPath.MaxLength = 32767
        Me.txtFolderPath.Name = "txtFolderPath"
        Me.txtFolderPath.ReadOnly = True
        Me.txtFolderPath.Size = New System.Drawing.Size(688, 24)
        Me.txtFolderPath.TabIndex = 19
        Me.txtFolderPath.TextboxGridWidth = 8
        '
        'btnDeleteAction
        '
        Me.btnDeleteAction.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteAction.Enabled = False
        Me.btnDeleteAction.Location = New System.Drawing.Point(184, 296)
        Me.btnDeleteAction.Name = "btnDeleteAction"
        Me.btnDeleteAction.Size = New System.Drawing.Size(80, 23)
        Me.btnDeleteAction.TabIndex = 20
        Me.btnDeleteAction.Text = "Delete Action"
        '
        'btnRunActions
        '
        Me.btnRunActions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRunActions.Enabled = False
        Me.btnRunActions.Location = New System.Drawing.Point(344, 296)
        Me.btnRunActions.Name = "btnRunActions"
        Me.btnRunActions.Size = New System.Drawing.Size(80, 23)
        Me.btnRunActions.TabIndex = 21
        Me.btnRunActions.Text = "Run Actions"
        '
        'btnMoveActionUp
        '
        Me.btnMoveActionUp.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnMoveActionUp.Enabled = False
        Me.btnMoveActionUp.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnMoveActionUp.Location = New System.Drawing.Point(656, 168)
        Me.btnMoveActionUp.Name = "btnMoveActionUp"
        Me.btnMoveActionUp.Size = New System.Drawing.Size(24, 24)
        Me.btnMoveActionUp.TabIndex = 22
        Me.btnMoveActionUp.Text = "^"
        '
        'btnMoveActionDown
        '
        Me.btnMoveActionDown.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnMoveActionDown.Enabled = False
        Me.btnMoveActionDown.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnMoveActionDown.Location = New System.Drawing.Point(656, 200)
        Me.btnMoveActionDown.Name = "btnMoveActionDown"
        Me.btnMoveActionDown.Size = New System.Drawing.Size(24, 24)
        Me.btnMoveActionDown.TabIndex = 23
        Me.btnMoveActionDown.Text = "V"
        '
        'frmImportWizardSet
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(688, 326)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnMoveActionDown)
        Me.Controls.Add(Me.btnMoveActionUp)
        Me.Controls.Add(Me.btnRunActions)
        Me.Controls.Add(Me.btnDeleteAction)
        Me.Controls.Add(Me.txtFolderPath)
        Me.Controls.Add(Me.btnOpenDatabaseFile)
        Me.Controls.Add(Me.btnEditAction)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbxDatabaseFiles)
        Me.Controls.Add(Me.lvActions)
        Me.Controls.Add(Me.txtDatabasePriority)
        Me.Controls.Add(Me.txtDatabaseName)
        Me.Controls.Add(Me.btnAddAction)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.MinimumSize = New System.Drawing.Size(616, 344)
        Me.Name = "frmImportWizardSet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Database Wizard Import Set"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtDatabaseName As Aldenor.IO.LabeledTextBox
    Friend WithEvents txtDatabasePriority As Aldenor.IO.LabeledTextBox
    Friend WithEvents lvActions As System.Windows.Forms.ListView
    Friend WithEvents lbxDatabaseFiles As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents colActionName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colActionType As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFileName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTableName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colEnabled As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnEditAction As System.Windows.Forms.Button
    Friend WithEvents btnOpenDatabaseFile As System.Windows.Forms.Button
    Friend WithEvents txtFolderPath As Aldenor.IO.LabeledTextBox
    Friend WithEvents btnDeleteAction As System.Windows.Forms.Button
    Friend WithEvents btnRunActions As System.Windows.Forms.Button
    Friend WithEvents btnMoveActionUp As System.Windows.Forms.Button
    Friend WithEvents btnMoveActionDown As System.Windows.Forms.Button
End Class
