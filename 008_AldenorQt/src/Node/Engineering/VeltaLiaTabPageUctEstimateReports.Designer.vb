Namespace Node.Engineering
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctEstimateReports
    Inherits Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyPageUserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.btnRunReports = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbxReports = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'btnRunReports
        '
        Me.btnRunReports.Location = New System.Drawing.Point(197, 306)
        Me.btnRunReports.Name = "btnRunReports"
        Me.btnRunReports.Size = New System.Drawing.Size(88, 23)
        Me.btnRunReports.TabIndex = 6
        Me.btnRunReports.Text = "Run Reports"
        Me.btnRunReports.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Report Name:"
        '
        'lbxReports
        '
        Me.lbxReports.FormattingEnabled = True
        Me.lbxReports.Location = New System.Drawing.Point(3, 26)
        Me.lbxReports.Name = "lbxReports"
        Me.lbxReports.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbxReports.Size = New System.Drawing.Size(188, 303)
        Me.lbxReports.TabIndex = 4
        '
        'VeltaLiaTabPageUctEstimateReports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.btnRunReports)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbxReports)
        Me.Name = "VeltaLiaTabPageUctEstimateReports"
        Me.Size = New System.Drawing.Size(891, 418)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnRunReports As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbxReports As System.Windows.Forms.ListBox

End Class
End Namespace
