<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormImportUsers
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
        Me.fnbImportFile = New Aldenor.IO.FileNameBrowser
        Me.dgvUsers = New System.Windows.Forms.DataGridView
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnImportUsers = New System.Windows.Forms.Button
        CType(Me.dgvUsers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fnbImportFile
        '
        Me.fnbImportFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbImportFile.CheckFileExists = True
        Me.fnbImportFile.FileName = ""
        Me.fnbImportFile.FolderName = ""
        Me.fnbImportFile.LabelText = "File Name:"
        Me.fnbImportFile.Location = New System.Drawing.Point(12, 12)
        Me.fnbImportFile.Name = "fnbImportFile"
        Me.fnbImportFile.OpenDialogFilter = "Excel Files (*.xls)|*.xls"
        Me.fnbImportFile.OpenDialogTitle = "Select a File"
        Me.fnbImportFile.Size = New System.Drawing.Size(662, 24)
        Me.fnbImportFile.TabIndex = 0
        '
        'dgvUsers
        '
        Me.dgvUsers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvUsers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvUsers.Location = New System.Drawing.Point(12, 42)
        Me.dgvUsers.Name = "dgvUsers"
        Me.dgvUsers.Size = New System.Drawing.Size(656, 234)
        Me.dgvUsers.TabIndex = 1
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(593, 310)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnImportUsers
        '
        Me.btnImportUsers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportUsers.Enabled = False
        Me.btnImportUsers.Location = New System.Drawing.Point(512, 310)
        Me.btnImportUsers.Name = "btnImportUsers"
        Me.btnImportUsers.Size = New System.Drawing.Size(75, 23)
        Me.btnImportUsers.TabIndex = 3
        Me.btnImportUsers.Text = "Import Users"
        Me.btnImportUsers.UseVisualStyleBackColor = True
        '
        'VeltaLiaFormImportUsers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(680, 345)
        Me.Controls.Add(Me.btnImportUsers)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.dgvUsers)
        Me.Controls.Add(Me.fnbImportFile)
        Me.Name = "VeltaLiaFormImportUsers"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import Users"
        CType(Me.dgvUsers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fnbImportFile As Aldenor.IO.FileNameBrowser
    Friend WithEvents dgvUsers As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnImportUsers As System.Windows.Forms.Button
End Class
