<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormPzMgrExportToExcel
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
        Me.chkExportReverseTableOrder = New System.Windows.Forms.CheckBox
        Me.btnExportColumnsUnselectAll = New System.Windows.Forms.Button
        Me.btnExportColumnsSelectAll = New System.Windows.Forms.Button
        Me.btnExportToExcel = New System.Windows.Forms.Button
        Me.lbxExportColumns = New System.Windows.Forms.CheckedListBox
        Me.lbxExportTables = New System.Windows.Forms.CheckedListBox
        Me.lbxExportViews = New System.Windows.Forms.CheckedListBox
        Me.grpTables = New System.Windows.Forms.GroupBox
        Me.optTables = New System.Windows.Forms.RadioButton
        Me.grpViews = New System.Windows.Forms.GroupBox
        Me.optViews = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtAdditionalWhereConditions = New System.Windows.Forms.TextBox
        Me.grpTables.SuspendLayout()
        Me.grpViews.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkExportReverseTableOrder
        '
        Me.chkExportReverseTableOrder.AutoSize = True
        Me.chkExportReverseTableOrder.Enabled = False
        Me.chkExportReverseTableOrder.Location = New System.Drawing.Point(20, 22)
        Me.chkExportReverseTableOrder.Name = "chkExportReverseTableOrder"
        Me.chkExportReverseTableOrder.Size = New System.Drawing.Size(172, 17)
        Me.chkExportReverseTableOrder.TabIndex = 25
        Me.chkExportReverseTableOrder.Text = "Reverse Table Order for JOINs"
        Me.chkExportReverseTableOrder.UseVisualStyleBackColor = True
        '
        'btnExportColumnsUnselectAll
        '
        Me.btnExportColumnsUnselectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExportColumnsUnselectAll.Location = New System.Drawing.Point(472, 424)
        Me.btnExportColumnsUnselectAll.Name = "btnExportColumnsUnselectAll"
        Me.btnExportColumnsUnselectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnExportColumnsUnselectAll.TabIndex = 28
        Me.btnExportColumnsUnselectAll.Text = "Unselect All"
        Me.btnExportColumnsUnselectAll.UseVisualStyleBackColor = True
        '
        'btnExportColumnsSelectAll
        '
        Me.btnExportColumnsSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExportColumnsSelectAll.Location = New System.Drawing.Point(391, 423)
        Me.btnExportColumnsSelectAll.Name = "btnExportColumnsSelectAll"
        Me.btnExportColumnsSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnExportColumnsSelectAll.TabIndex = 27
        Me.btnExportColumnsSelectAll.Text = "Select All"
        Me.btnExportColumnsSelectAll.UseVisualStyleBackColor = True
        '
        'btnExportToExcel
        '
        Me.btnExportToExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExportToExcel.Enabled = False
        Me.btnExportToExcel.Location = New System.Drawing.Point(572, 526)
        Me.btnExportToExcel.Name = "btnExportToExcel"
        Me.btnExportToExcel.Size = New System.Drawing.Size(112, 23)
        Me.btnExportToExcel.TabIndex = 26
        Me.btnExportToExcel.Text = "Export to Excel"
        Me.btnExportToExcel.UseVisualStyleBackColor = True
        '
        'lbxExportColumns
        '
        Me.lbxExportColumns.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxExportColumns.CheckOnClick = True
        Me.lbxExportColumns.FormattingEnabled = True
        Me.lbxExportColumns.Location = New System.Drawing.Point(392, 34)
        Me.lbxExportColumns.Name = "lbxExportColumns"
        Me.lbxExportColumns.Size = New System.Drawing.Size(292, 379)
        Me.lbxExportColumns.TabIndex = 23
        '
        'lbxExportTables
        '
        Me.lbxExportTables.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxExportTables.CheckOnClick = True
        Me.lbxExportTables.FormattingEnabled = True
        Me.lbxExportTables.Location = New System.Drawing.Point(20, 45)
        Me.lbxExportTables.Name = "lbxExportTables"
        Me.lbxExportTables.Size = New System.Drawing.Size(316, 154)
        Me.lbxExportTables.TabIndex = 3
        '
        'lbxExportViews
        '
        Me.lbxExportViews.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxExportViews.CheckOnClick = True
        Me.lbxExportViews.FormattingEnabled = True
        Me.lbxExportViews.Location = New System.Drawing.Point(20, 19)
        Me.lbxExportViews.Name = "lbxExportViews"
        Me.lbxExportViews.Size = New System.Drawing.Size(316, 154)
        Me.lbxExportViews.TabIndex = 4
        '
        'grpTables
        '
        Me.grpTables.Controls.Add(Me.lbxExportTables)
        Me.grpTables.Controls.Add(Me.chkExportReverseTableOrder)
        Me.grpTables.Location = New System.Drawing.Point(12, 12)
        Me.grpTables.Name = "grpTables"
        Me.grpTables.Size = New System.Drawing.Size(357, 226)
        Me.grpTables.TabIndex = 29
        Me.grpTables.TabStop = False
        '
        'optTables
        '
        Me.optTables.AutoSize = True
        Me.optTables.Checked = True
        Me.optTables.Location = New System.Drawing.Point(18, 8)
        Me.optTables.Name = "optTables"
        Me.optTables.Size = New System.Drawing.Size(63, 17)
        Me.optTables.TabIndex = 30
        Me.optTables.TabStop = True
        Me.optTables.Text = "Table(s)"
        Me.optTables.UseVisualStyleBackColor = True
        '
        'grpViews
        '
        Me.grpViews.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpViews.Controls.Add(Me.lbxExportViews)
        Me.grpViews.Location = New System.Drawing.Point(12, 253)
        Me.grpViews.Name = "grpViews"
        Me.grpViews.Size = New System.Drawing.Size(357, 194)
        Me.grpViews.TabIndex = 30
        Me.grpViews.TabStop = False
        '
        'optViews
        '
        Me.optViews.AutoSize = True
        Me.optViews.Location = New System.Drawing.Point(18, 248)
        Me.optViews.Name = "optViews"
        Me.optViews.Size = New System.Drawing.Size(48, 17)
        Me.optViews.TabIndex = 31
        Me.optViews.TabStop = True
        Me.optViews.Text = "View"
        Me.optViews.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(389, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Columns to Include:"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 462)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(151, 13)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "Additional WHERE conditions:"
        '
        'txtAdditionalWhereConditions
        '
        Me.txtAdditionalWhereConditions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAdditionalWhereConditions.Location = New System.Drawing.Point(12, 478)
        Me.txtAdditionalWhereConditions.Multiline = True
        Me.txtAdditionalWhereConditions.Name = "txtAdditionalWhereConditions"
        Me.txtAdditionalWhereConditions.Size = New System.Drawing.Size(490, 69)
        Me.txtAdditionalWhereConditions.TabIndex = 34
        '
        'VeltaLiaFormPzMgrExportToExcel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(696, 559)
        Me.Controls.Add(Me.txtAdditionalWhereConditions)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.optViews)
        Me.Controls.Add(Me.optTables)
        Me.Controls.Add(Me.grpTables)
        Me.Controls.Add(Me.btnExportColumnsUnselectAll)
        Me.Controls.Add(Me.btnExportColumnsSelectAll)
        Me.Controls.Add(Me.btnExportToExcel)
        Me.Controls.Add(Me.lbxExportColumns)
        Me.Controls.Add(Me.grpViews)
        Me.MaximizeBox = False
        Me.Name = "VeltaLiaFormPzMgrExportToExcel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Database Manager - Export to Excel"
        Me.grpTables.ResumeLayout(False)
        Me.grpTables.PerformLayout()
        Me.grpViews.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkExportReverseTableOrder As System.Windows.Forms.CheckBox
    Friend WithEvents btnExportColumnsUnselectAll As System.Windows.Forms.Button
    Friend WithEvents btnExportColumnsSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnExportToExcel As System.Windows.Forms.Button
    Friend WithEvents lbxExportColumns As System.Windows.Forms.CheckedListBox
    Friend WithEvents lbxExportTables As System.Windows.Forms.CheckedListBox
    Friend WithEvents lbxExportViews As System.Windows.Forms.CheckedListBox
    Friend WithEvents grpTables As System.Windows.Forms.GroupBox
    Friend WithEvents optTables As System.Windows.Forms.RadioButton
    Friend WithEvents grpViews As System.Windows.Forms.GroupBox
    Friend WithEvents optViews As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtAdditionalWhereConditions As System.Windows.Forms.TextBox
End Class
