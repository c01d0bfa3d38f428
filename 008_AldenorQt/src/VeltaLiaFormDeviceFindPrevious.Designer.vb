<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormDeviceFindPrevious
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtNewBus = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lbxPreviousBus = New System.Windows.Forms.ListBox
        Me.cbxMatchRule = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnMatch = New System.Windows.Forms.Button
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(178, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Bus with New Instances of Devices:"
        '
        'txtNewBus
        '
        Me.txtNewBus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtNewBus.Location = New System.Drawing.Point(15, 25)
        Me.txtNewBus.Name = "txtNewBus"
        Me.txtNewBus.ReadOnly = True
        Me.txtNewBus.Size = New System.Drawing.Size(467, 20)
        Me.txtNewBus.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(197, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Bus with Previous Instances of Devices:"
        '
        'lbxPreviousBus
        '
        Me.lbxPreviousBus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbxPreviousBus.FormattingEnabled = True
        Me.lbxPreviousBus.Location = New System.Drawing.Point(15, 83)
        Me.lbxPreviousBus.Name = "lbxPreviousBus"
        Me.lbxPreviousBus.Size = New System.Drawing.Size(467, 108)
        Me.lbxPreviousBus.TabIndex = 3
        '
        'cbxMatchRule
        '
        Me.cbxMatchRule.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxMatchRule.FormattingEnabled = True
        Me.cbxMatchRule.Location = New System.Drawing.Point(97, 204)
        Me.cbxMatchRule.MinimumSize = New System.Drawing.Size(267, 0)
        Me.cbxMatchRule.Name = "cbxMatchRule"
        Me.cbxMatchRule.Size = New System.Drawing.Size(267, 21)
        Me.cbxMatchRule.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 207)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Match by Rule:"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(407, 252)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnMatch
        '
        Me.btnMatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMatch.Enabled = False
        Me.btnMatch.Location = New System.Drawing.Point(298, 252)
        Me.btnMatch.Name = "btnMatch"
        Me.btnMatch.Size = New System.Drawing.Size(103, 23)
        Me.btnMatch.TabIndex = 7
        Me.btnMatch.Text = "Find Matches"
        Me.btnMatch.UseVisualStyleBackColor = True
        '
        'VeltaLiaFormDeviceFindPrevious
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(494, 287)
        Me.Controls.Add(Me.btnMatch)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cbxMatchRule)
        Me.Controls.Add(Me.lbxPreviousBus)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtNewBus)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(502, 321)
        Me.Name = "VeltaLiaFormDeviceFindPrevious"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Find Previous Device Instances"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNewBus As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbxPreviousBus As System.Windows.Forms.ListBox
    Friend WithEvents cbxMatchRule As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnMatch As System.Windows.Forms.Button
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
End Class
