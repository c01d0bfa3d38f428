<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DsUcAutoInsertForm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optAppend = New System.Windows.Forms.RadioButton
        Me.optRemoveIO = New System.Windows.Forms.RadioButton
        Me.optRemoveIoAndJumpers = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.optAllPages = New System.Windows.Forms.RadioButton
        Me.optThisPageOnly = New System.Windows.Forms.RadioButton
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnRun = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.optRemoveIoAndJumpers)
        Me.GroupBox1.Controls.Add(Me.optRemoveIO)
        Me.GroupBox1.Controls.Add(Me.optAppend)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(226, 101)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Auto Insert"
        '
        'optAppend
        '
        Me.optAppend.AutoSize = True
        Me.optAppend.Checked = True
        Me.optAppend.Location = New System.Drawing.Point(13, 25)
        Me.optAppend.Name = "optAppend"
        Me.optAppend.Size = New System.Drawing.Size(62, 17)
        Me.optAppend.TabIndex = 0
        Me.optAppend.TabStop = True
        Me.optAppend.Text = "Append"
        Me.optAppend.UseVisualStyleBackColor = True
        '
        'optRemoveIO
        '
        Me.optRemoveIO.AutoSize = True
        Me.optRemoveIO.Location = New System.Drawing.Point(13, 48)
        Me.optRemoveIO.Name = "optRemoveIO"
        Me.optRemoveIO.Size = New System.Drawing.Size(116, 17)
        Me.optRemoveIO.TabIndex = 1
        Me.optRemoveIO.Text = "Remove Empty I/O"
        Me.optRemoveIO.UseVisualStyleBackColor = True
        '
        'optRemoveIoAndJumpers
        '
        Me.optRemoveIoAndJumpers.AutoSize = True
        Me.optRemoveIoAndJumpers.Location = New System.Drawing.Point(13, 71)
        Me.optRemoveIoAndJumpers.Name = "optRemoveIoAndJumpers"
        Me.optRemoveIoAndJumpers.Size = New System.Drawing.Size(193, 17)
        Me.optRemoveIoAndJumpers.TabIndex = 2
        Me.optRemoveIoAndJumpers.Text = "Remove Empty I/O and All Jumpers"
        Me.optRemoveIoAndJumpers.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.optAllPages)
        Me.GroupBox2.Controls.Add(Me.optThisPageOnly)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 119)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(226, 84)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Search"
        '
        'optAllPages
        '
        Me.optAllPages.AutoSize = True
        Me.optAllPages.Location = New System.Drawing.Point(13, 50)
        Me.optAllPages.Name = "optAllPages"
        Me.optAllPages.Size = New System.Drawing.Size(69, 17)
        Me.optAllPages.TabIndex = 4
        Me.optAllPages.Text = "All Pages"
        Me.optAllPages.UseVisualStyleBackColor = True
        '
        'optThisPageOnly
        '
        Me.optThisPageOnly.AutoSize = True
        Me.optThisPageOnly.Checked = True
        Me.optThisPageOnly.Location = New System.Drawing.Point(13, 27)
        Me.optThisPageOnly.Name = "optThisPageOnly"
        Me.optThisPageOnly.Size = New System.Drawing.Size(97, 17)
        Me.optThisPageOnly.TabIndex = 3
        Me.optThisPageOnly.TabStop = True
        Me.optThisPageOnly.Text = "This Page Only"
        Me.optThisPageOnly.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(163, 219)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnRun
        '
        Me.btnRun.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRun.Location = New System.Drawing.Point(82, 219)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(75, 23)
        Me.btnRun.TabIndex = 3
        Me.btnRun.Text = "Run"
        Me.btnRun.UseVisualStyleBackColor = True
        '
        'DsUcAutoInsertForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(250, 254)
        Me.Controls.Add(Me.btnRun)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DsUcAutoInsertForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Auto Insert"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optRemoveIoAndJumpers As System.Windows.Forms.RadioButton
    Friend WithEvents optRemoveIO As System.Windows.Forms.RadioButton
    Friend WithEvents optAppend As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents optAllPages As System.Windows.Forms.RadioButton
    Friend WithEvents optThisPageOnly As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnRun As System.Windows.Forms.Button
End Class
