<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormPropertySheetCopyFromLinked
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
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnCopyValues = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optCopyFromNext = New System.Windows.Forms.RadioButton
        Me.optCopyFromPrevious = New System.Windows.Forms.RadioButton
        Me.lbxProperties = New System.Windows.Forms.CheckedListBox
        Me.chkCopyEmptyValues = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(338, 266)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnCopyValues
        '
        Me.btnCopyValues.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopyValues.Enabled = False
        Me.btnCopyValues.Location = New System.Drawing.Point(249, 266)
        Me.btnCopyValues.Name = "btnCopyValues"
        Me.btnCopyValues.Size = New System.Drawing.Size(83, 23)
        Me.btnCopyValues.TabIndex = 1
        Me.btnCopyValues.Text = "Copy Values"
        Me.btnCopyValues.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optCopyFromNext)
        Me.GroupBox1.Controls.Add(Me.optCopyFromPrevious)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(228, 82)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Copy Values from"
        '
        'optCopyFromNext
        '
        Me.optCopyFromNext.AutoSize = True
        Me.optCopyFromNext.Location = New System.Drawing.Point(18, 51)
        Me.optCopyFromNext.Name = "optCopyFromNext"
        Me.optCopyFromNext.Size = New System.Drawing.Size(119, 17)
        Me.optCopyFromNext.TabIndex = 1
        Me.optCopyFromNext.Text = "Linked Next Device"
        Me.optCopyFromNext.UseVisualStyleBackColor = True
        '
        'optCopyFromPrevious
        '
        Me.optCopyFromPrevious.AutoSize = True
        Me.optCopyFromPrevious.Checked = True
        Me.optCopyFromPrevious.Location = New System.Drawing.Point(18, 28)
        Me.optCopyFromPrevious.Name = "optCopyFromPrevious"
        Me.optCopyFromPrevious.Size = New System.Drawing.Size(138, 17)
        Me.optCopyFromPrevious.TabIndex = 0
        Me.optCopyFromPrevious.TabStop = True
        Me.optCopyFromPrevious.Text = "Linked Previous Device"
        Me.optCopyFromPrevious.UseVisualStyleBackColor = True
        '
        'lbxProperties
        '
        Me.lbxProperties.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxProperties.CheckOnClick = True
        Me.lbxProperties.FormattingEnabled = True
        Me.lbxProperties.Location = New System.Drawing.Point(12, 100)
        Me.lbxProperties.Name = "lbxProperties"
        Me.lbxProperties.Size = New System.Drawing.Size(228, 184)
        Me.lbxProperties.TabIndex = 3
        '
        'chkCopyEmptyValues
        '
        Me.chkCopyEmptyValues.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkCopyEmptyValues.AutoSize = True
        Me.chkCopyEmptyValues.Location = New System.Drawing.Point(264, 22)
        Me.chkCopyEmptyValues.Name = "chkCopyEmptyValues"
        Me.chkCopyEmptyValues.Size = New System.Drawing.Size(117, 17)
        Me.chkCopyEmptyValues.TabIndex = 4
        Me.chkCopyEmptyValues.Text = "Copy Empty Values"
        Me.chkCopyEmptyValues.UseVisualStyleBackColor = True
        '
        'VeltaLiaFormPropertySheetCopyFromLinked
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(425, 301)
        Me.Controls.Add(Me.chkCopyEmptyValues)
        Me.Controls.Add(Me.lbxProperties)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnCopyValues)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VeltaLiaFormPropertySheetCopyFromLinked"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Copy Property Values from Linked Devices"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnCopyValues As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optCopyFromNext As System.Windows.Forms.RadioButton
    Friend WithEvents optCopyFromPrevious As System.Windows.Forms.RadioButton
    Friend WithEvents lbxProperties As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkCopyEmptyValues As System.Windows.Forms.CheckBox
End Class
