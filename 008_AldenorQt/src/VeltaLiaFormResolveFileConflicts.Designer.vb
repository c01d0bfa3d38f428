<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormResolveFileConflicts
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
        Me.lblConflictType = New System.Windows.Forms.Label()
        Me.lblConflictDescription = New System.Windows.Forms.Label()
        Me.grpResolveOptions = New System.Windows.Forms.GroupBox()
        Me.optMakeCurrent = New System.Windows.Forms.RadioButton()
        Me.optIgnoreConflict = New System.Windows.Forms.RadioButton()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblConflictDetails = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.grpResolveOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblConflictType
        '
        Me.lblConflictType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblConflictType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblConflictType.Location = New System.Drawing.Point(90, 8)
        Me.lblConflictType.Name = "lblConflictType"
        Me.lblConflictType.Size = New System.Drawing.Size(385, 16)
        Me.lblConflictType.TabIndex = 0
        Me.lblConflictType.Text = "Conflict Type:"
        '
        'lblConflictDescription
        '
        Me.lblConflictDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblConflictDescription.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblConflictDescription.Location = New System.Drawing.Point(90, 32)
        Me.lblConflictDescription.Name = "lblConflictDescription"
        Me.lblConflictDescription.Size = New System.Drawing.Size(385, 73)
        Me.lblConflictDescription.TabIndex = 1
        Me.lblConflictDescription.Text = "Conflict Description: "
        '
        'grpResolveOptions
        '
        Me.grpResolveOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpResolveOptions.Controls.Add(Me.optMakeCurrent)
        Me.grpResolveOptions.Controls.Add(Me.optIgnoreConflict)
        Me.grpResolveOptions.Location = New System.Drawing.Point(12, 177)
        Me.grpResolveOptions.Name = "grpResolveOptions"
        Me.grpResolveOptions.Size = New System.Drawing.Size(463, 74)
        Me.grpResolveOptions.TabIndex = 2
        Me.grpResolveOptions.TabStop = False
        Me.grpResolveOptions.Text = "Options"
        '
        'optMakeCurrent
        '
        Me.optMakeCurrent.AutoSize = True
        Me.optMakeCurrent.Location = New System.Drawing.Point(6, 42)
        Me.optMakeCurrent.Name = "optMakeCurrent"
        Me.optMakeCurrent.Size = New System.Drawing.Size(202, 17)
        Me.optMakeCurrent.TabIndex = 1
        Me.optMakeCurrent.Text = "Make this Version the Current Version"
        Me.optMakeCurrent.UseVisualStyleBackColor = True
        '
        'optIgnoreConflict
        '
        Me.optIgnoreConflict.AutoSize = True
        Me.optIgnoreConflict.Checked = True
        Me.optIgnoreConflict.Location = New System.Drawing.Point(6, 19)
        Me.optIgnoreConflict.Name = "optIgnoreConflict"
        Me.optIgnoreConflict.Size = New System.Drawing.Size(112, 17)
        Me.optIgnoreConflict.TabIndex = 0
        Me.optIgnoreConflict.TabStop = True
        Me.optIgnoreConflict.Text = "Ignore this Conflict"
        Me.optIgnoreConflict.UseVisualStyleBackColor = True
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.Location = New System.Drawing.Point(319, 257)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(75, 23)
        Me.btnAccept.TabIndex = 3
        Me.btnAccept.Text = "Accept"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(400, 257)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblConflictDetails
        '
        Me.lblConflictDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblConflictDetails.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblConflictDetails.Location = New System.Drawing.Point(90, 119)
        Me.lblConflictDetails.Name = "lblConflictDetails"
        Me.lblConflictDetails.Size = New System.Drawing.Size(385, 39)
        Me.lblConflictDetails.TabIndex = 5
        Me.lblConflictDetails.Text = "Conflict Details: "
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Conflict Type:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Description:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(42, 119)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Details:"
        '
        'VeltaLiaFormResolveFileConflicts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(487, 292)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblConflictDetails)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.grpResolveOptions)
        Me.Controls.Add(Me.lblConflictDescription)
        Me.Controls.Add(Me.lblConflictType)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "VeltaLiaFormResolveFileConflicts"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Resolve File Conflicts"
        Me.grpResolveOptions.ResumeLayout(False)
        Me.grpResolveOptions.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblConflictType As System.Windows.Forms.Label
    Friend WithEvents lblConflictDescription As System.Windows.Forms.Label
    Friend WithEvents grpResolveOptions As System.Windows.Forms.GroupBox
    Friend WithEvents optIgnoreConflict As System.Windows.Forms.RadioButton
    Friend WithEvents optMakeCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblConflictDetails As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
