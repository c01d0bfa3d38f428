<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaMessageCollectionViewer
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
        Me.lblResultHeader = New System.Windows.Forms.Label
        Me.rtfResults = New System.Windows.Forms.RichTextBox
        Me.btnDisplayInNotepad = New System.Windows.Forms.Button
        Me.btnDisplayInExcel = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnShowDetails = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblResultHeader
        '
        Me.lblResultHeader.AutoSize = True
        Me.lblResultHeader.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblResultHeader.Location = New System.Drawing.Point(12, 9)
        Me.lblResultHeader.Name = "lblResultHeader"
        Me.lblResultHeader.Size = New System.Drawing.Size(131, 19)
        Me.lblResultHeader.TabIndex = 5
        Me.lblResultHeader.Text = "lblResultHeader"
        Me.lblResultHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rtfResults
        '
        Me.rtfResults.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.rtfResults.BackColor = System.Drawing.Color.White
        Me.rtfResults.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtfResults.Location = New System.Drawing.Point(12, 35)
        Me.rtfResults.Name = "rtfResults"
        Me.rtfResults.ReadOnly = True
        Me.rtfResults.Size = New System.Drawing.Size(471, 340)
        Me.rtfResults.TabIndex = 6
        Me.rtfResults.Text = ""
        '
        'btnDisplayInNotepad
        '
        Me.btnDisplayInNotepad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDisplayInNotepad.Location = New System.Drawing.Point(12, 379)
        Me.btnDisplayInNotepad.Name = "btnDisplayInNotepad"
        Me.btnDisplayInNotepad.Size = New System.Drawing.Size(114, 23)
        Me.btnDisplayInNotepad.TabIndex = 3
        Me.btnDisplayInNotepad.Text = "Display in Notepad"
        Me.btnDisplayInNotepad.UseVisualStyleBackColor = True
        '
        'btnDisplayInExcel
        '
        Me.btnDisplayInExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDisplayInExcel.Location = New System.Drawing.Point(132, 379)
        Me.btnDisplayInExcel.Name = "btnDisplayInExcel"
        Me.btnDisplayInExcel.Size = New System.Drawing.Size(114, 23)
        Me.btnDisplayInExcel.TabIndex = 4
        Me.btnDisplayInExcel.Text = "Display in Excel"
        Me.btnDisplayInExcel.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(408, 379)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(327, 379)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnShowDetails
        '
        Me.btnShowDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnShowDetails.Location = New System.Drawing.Point(264, 391)
        Me.btnShowDetails.Name = "btnShowDetails"
        Me.btnShowDetails.Size = New System.Drawing.Size(114, 23)
        Me.btnShowDetails.TabIndex = 2
        Me.btnShowDetails.Text = "Show Details >>"
        Me.btnShowDetails.UseVisualStyleBackColor = True
        Me.btnShowDetails.Visible = False
        '
        'VeltaLiaMessageCollectionViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(495, 414)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnDisplayInExcel)
        Me.Controls.Add(Me.rtfResults)
        Me.Controls.Add(Me.lblResultHeader)
        Me.Controls.Add(Me.btnShowDetails)
        Me.Controls.Add(Me.btnDisplayInNotepad)
        Me.MinimumSize = New System.Drawing.Size(429, 130)
        Me.Name = "VeltaLiaMessageCollectionViewer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Results"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblResultHeader As System.Windows.Forms.Label
    Friend WithEvents rtfResults As System.Windows.Forms.RichTextBox
    Friend WithEvents btnDisplayInNotepad As System.Windows.Forms.Button
    Friend WithEvents btnDisplayInExcel As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnShowDetails As System.Windows.Forms.Button
End Class
