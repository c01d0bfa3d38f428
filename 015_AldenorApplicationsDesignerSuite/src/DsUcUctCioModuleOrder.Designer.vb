<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DsUcUctCioModuleOrder
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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
        Me.dgvModulesInUse = New System.Windows.Forms.DataGridView
        Me.dgvModulesNotInUse = New System.Windows.Forms.DataGridView
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnInsertBefore = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnInsertAfter = New System.Windows.Forms.Button
        Me.scMain = New System.Windows.Forms.SplitContainer
        CType(Me.dgvModulesInUse, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvModulesNotInUse, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.scMain.Panel1.SuspendLayout()
        Me.scMain.Panel2.SuspendLayout()
        Me.scMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvModulesInUse
        '
        Me.dgvModulesInUse.AllowUserToAddRows = False
        Me.dgvModulesInUse.AllowUserToDeleteRows = False
        Me.dgvModulesInUse.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvModulesInUse.BackgroundColor = System.Drawing.Color.White
        Me.dgvModulesInUse.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvModulesInUse.Location = New System.Drawing.Point(6, 23)
        Me.dgvModulesInUse.Name = "dgvModulesInUse"
        Me.dgvModulesInUse.ReadOnly = True
        Me.dgvModulesInUse.Size = New System.Drawing.Size(478, 200)
        Me.dgvModulesInUse.TabIndex = 1
        '
        'dgvModulesNotInUse
        '
        Me.dgvModulesNotInUse.AllowUserToAddRows = False
        Me.dgvModulesNotInUse.AllowUserToDeleteRows = False
        Me.dgvModulesNotInUse.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvModulesNotInUse.BackgroundColor = System.Drawing.Color.White
        Me.dgvModulesNotInUse.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvModulesNotInUse.Location = New System.Drawing.Point(3, 23)
        Me.dgvModulesNotInUse.Name = "dgvModulesNotInUse"
        Me.dgvModulesNotInUse.ReadOnly = True
        Me.dgvModulesNotInUse.Size = New System.Drawing.Size(331, 231)
        Me.dgvModulesNotInUse.TabIndex = 2
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Location = New System.Drawing.Point(490, 23)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(75, 23)
        Me.btnRemove.TabIndex = 3
        Me.btnRemove.Text = "Remove >>"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnInsertBefore
        '
        Me.btnInsertBefore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInsertBefore.Location = New System.Drawing.Point(515, 52)
        Me.btnInsertBefore.Name = "btnInsertBefore"
        Me.btnInsertBefore.Size = New System.Drawing.Size(100, 24)
        Me.btnInsertBefore.TabIndex = 4
        Me.btnInsertBefore.Text = "<< Insert Before"
        Me.btnInsertBefore.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Modules in List:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(1, 7)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(98, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Modules not in List:"
        '
        'btnInsertAfter
        '
        Me.btnInsertAfter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInsertAfter.Location = New System.Drawing.Point(515, 82)
        Me.btnInsertAfter.Name = "btnInsertAfter"
        Me.btnInsertAfter.Size = New System.Drawing.Size(100, 24)
        Me.btnInsertAfter.TabIndex = 7
        Me.btnInsertAfter.Text = "<< Insert After"
        Me.btnInsertAfter.UseVisualStyleBackColor = True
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
        Me.scMain.Panel1.Controls.Add(Me.dgvModulesInUse)
        Me.scMain.Panel1.Controls.Add(Me.btnInsertAfter)
        Me.scMain.Panel1.Controls.Add(Me.btnInsertBefore)
        Me.scMain.Panel1.Controls.Add(Me.btnRemove)
        Me.scMain.Panel1.Controls.Add(Me.Label1)
        '
        'scMain.Panel2
        '
        Me.scMain.Panel2.Controls.Add(Me.dgvModulesNotInUse)
        Me.scMain.Panel2.Controls.Add(Me.Label2)
        Me.scMain.Size = New System.Drawing.Size(963, 259)
        Me.scMain.SplitterDistance = 620
        Me.scMain.TabIndex = 8
        '
        'DsUcUctCioModuleOrder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.scMain)
        Me.Name = "DsUcUctCioModuleOrder"
        Me.Size = New System.Drawing.Size(963, 259)
        CType(Me.dgvModulesInUse, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvModulesNotInUse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.scMain.Panel1.ResumeLayout(False)
        Me.scMain.Panel1.PerformLayout()
        Me.scMain.Panel2.ResumeLayout(False)
        Me.scMain.Panel2.PerformLayout()
        Me.scMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvModulesInUse As System.Windows.Forms.DataGridView
    Friend WithEvents dgvModulesNotInUse As System.Windows.Forms.DataGridView
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnInsertBefore As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnInsertAfter As System.Windows.Forms.Button
    Friend WithEvents scMain As System.Windows.Forms.SplitContainer

End Class
