<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditTags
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
        Me.txtTags = New System.Windows.Forms.TextBox()
        Me.lblPartQuantity = New System.Windows.Forms.Label()
        Me.lblTagCount = New System.Windows.Forms.Label()
        Me.txtQuantity = New System.Windows.Forms.TextBox()
        Me.txtTagCount = New System.Windows.Forms.TextBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblEditTagsInstruction = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtTags
        '
        Me.txtTags.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTags.Location = New System.Drawing.Point(12, 57)
        Me.txtTags.Multiline = True
        Me.txtTags.Name = "txtTags"
        Me.txtTags.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtTags.Size = New System.Drawing.Size(238, 198)
        Me.txtTags.TabIndex = 1
        '
        'lblPartQuantity
        '
        Me.lblPartQuantity.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblPartQuantity.AutoSize = True
        Me.lblPartQuantity.Location = New System.Drawing.Point(129, 264)
        Me.lblPartQuantity.Name = "lblPartQuantity"
        Me.lblPartQuantity.Size = New System.Drawing.Size(71, 13)
        Me.lblPartQuantity.TabIndex = 6
        Me.lblPartQuantity.Text = "Part Quantity:"
        '
        'lblTagCount
        '
        Me.lblTagCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTagCount.AutoSize = True
        Me.lblTagCount.Location = New System.Drawing.Point(9, 264)
        Me.lblTagCount.Name = "lblTagCount"
        Me.lblTagCount.Size = New System.Drawing.Size(60, 13)
        Me.lblTagCount.TabIndex = 4
        Me.lblTagCount.Text = "Tag Count:"
        '
        'txtQuantity
        '
        Me.txtQuantity.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtQuantity.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQuantity.Location = New System.Drawing.Point(206, 261)
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.ReadOnly = True
        Me.txtQuantity.Size = New System.Drawing.Size(44, 20)
        Me.txtQuantity.TabIndex = 7
        Me.txtQuantity.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtTagCount
        '
        Me.txtTagCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtTagCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTagCount.Location = New System.Drawing.Point(75, 261)
        Me.txtTagCount.Name = "txtTagCount"
        Me.txtTagCount.ReadOnly = True
        Me.txtTagCount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTagCount.Size = New System.Drawing.Size(44, 20)
        Me.txtTagCount.TabIndex = 5
        Me.txtTagCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(94, 287)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 2
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(175, 287)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblEditTagsInstruction
        '
        Me.lblEditTagsInstruction.Location = New System.Drawing.Point(9, 9)
        Me.lblEditTagsInstruction.Name = "lblEditTagsInstruction"
        Me.lblEditTagsInstruction.Size = New System.Drawing.Size(241, 34)
        Me.lblEditTagsInstruction.TabIndex = 0
        Me.lblEditTagsInstruction.Text = "Enter in the tags with one tag per line, or seperated by a semi-colon"
        '
        'frmEditTags
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(267, 322)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblEditTagsInstruction)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.txtTagCount)
        Me.Controls.Add(Me.txtQuantity)
        Me.Controls.Add(Me.lblTagCount)
        Me.Controls.Add(Me.lblPartQuantity)
        Me.Controls.Add(Me.txtTags)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(263, 356)
        Me.Name = "frmEditTags"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit Tags"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtTags As System.Windows.Forms.TextBox
    Friend WithEvents lblPartQuantity As System.Windows.Forms.Label
    Friend WithEvents lblTagCount As System.Windows.Forms.Label
    Friend WithEvents txtQuantity As System.Windows.Forms.TextBox
    Friend WithEvents txtTagCount As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblEditTagsInstruction As System.Windows.Forms.Label
End Class
