<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCommProBlockUtilities
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.tvProBlock = New System.Windows.Forms.TreeView
        Me.btnPopulateProjectTree = New System.Windows.Forms.Button
        Me.btnExportBlockDatabase = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'tvProBlock
        '
        Me.tvProBlock.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvProBlock.Location = New System.Drawing.Point(12, 12)
        Me.tvProBlock.Name = "tvProBlock"
        Me.tvProBlock.Size = New System.Drawing.Size(455, 375)
        Me.tvProBlock.TabIndex = 0
        '
        'btnPopulateProjectTree
        '
        Me.btnPopulateProjectTree.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPopulateProjectTree.Location = New System.Drawing.Point(473, 12)
        Me.btnPopulateProjectTree.Name = "btnPopulateProjectTree"
        Me.btnPopulateProjectTree.Size = New System.Drawing.Size(136, 23)
        Me.btnPopulateProjectTree.TabIndex = 1
        Me.btnPopulateProjectTree.Text = "Populate Project Tree"
        Me.btnPopulateProjectTree.UseVisualStyleBackColor = True
        '
        'btnExportBlockDatabase
        '
        Me.btnExportBlockDatabase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportBlockDatabase.Location = New System.Drawing.Point(473, 53)
        Me.btnExportBlockDatabase.Name = "btnExportBlockDatabase"
        Me.btnExportBlockDatabase.Size = New System.Drawing.Size(136, 23)
        Me.btnExportBlockDatabase.TabIndex = 2
        Me.btnExportBlockDatabase.Text = "Export Block Database"
        Me.btnExportBlockDatabase.UseVisualStyleBackColor = True
        '
        'frmCommProBlockUtilities
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(621, 399)
        Me.Controls.Add(Me.btnExportBlockDatabase)
        Me.Controls.Add(Me.btnPopulateProjectTree)
        Me.Controls.Add(Me.tvProBlock)
        Me.Name = "frmCommProBlockUtilities"
        Me.Text = "Pro Block Utilities"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tvProBlock As System.Windows.Forms.TreeView
    Friend WithEvents btnPopulateProjectTree As System.Windows.Forms.Button
    Friend WithEvents btnExportBlockDatabase As System.Windows.Forms.Button
End Class
