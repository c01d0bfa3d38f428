<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SwReportsDataSourcesForm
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
        Me.tcDataSources = New System.Windows.Forms.TabControl()
        Me.tbpDataSources = New System.Windows.Forms.TabPage()
        Me.btnLoadDataSources = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbxDataSources = New System.Windows.Forms.CheckedListBox()
        Me.txtTestFieldCode = New System.Windows.Forms.TextBox()
        Me.btnEvaluateExpression = New System.Windows.Forms.Button()
        Me.txtTestResult = New System.Windows.Forms.TextBox()
        Me.grpTestExpression = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tcDataSources.SuspendLayout()
        Me.tbpDataSources.SuspendLayout()
        Me.grpTestExpression.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcDataSources
        '
        Me.tcDataSources.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tcDataSources.Controls.Add(Me.tbpDataSources)
        Me.tcDataSources.Location = New System.Drawing.Point(12, 12)
        Me.tcDataSources.Name = "tcDataSources"
        Me.tcDataSources.SelectedIndex = 0
        Me.tcDataSources.Size = New System.Drawing.Size(1133, 626)
        Me.tcDataSources.TabIndex = 0
        '
        'tbpDataSources
        '
        Me.tbpDataSources.Controls.Add(Me.grpTestExpression)
        Me.tbpDataSources.Controls.Add(Me.btnLoadDataSources)
        Me.tbpDataSources.Controls.Add(Me.Label1)
        Me.tbpDataSources.Controls.Add(Me.lbxDataSources)
        Me.tbpDataSources.Location = New System.Drawing.Point(4, 22)
        Me.tbpDataSources.Name = "tbpDataSources"
        Me.tbpDataSources.Size = New System.Drawing.Size(1125, 600)
        Me.tbpDataSources.TabIndex = 0
        Me.tbpDataSources.Text = "Data Sources"
        Me.tbpDataSources.UseVisualStyleBackColor = True
        '
        'btnLoadDataSources
        '
        Me.btnLoadDataSources.Location = New System.Drawing.Point(307, 56)
        Me.btnLoadDataSources.Name = "btnLoadDataSources"
        Me.btnLoadDataSources.Size = New System.Drawing.Size(124, 23)
        Me.btnLoadDataSources.TabIndex = 2
        Me.btnLoadDataSources.Text = "Load Data Sources"
        Me.btnLoadDataSources.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(684, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "This form will show you the Data Sources that are available for reporting.  Selec" & _
            "t one or more of the Data Sources and click Load Data Sources."
        '
        'lbxDataSources
        '
        Me.lbxDataSources.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbxDataSources.CheckOnClick = True
        Me.lbxDataSources.FormattingEnabled = True
        Me.lbxDataSources.Location = New System.Drawing.Point(20, 56)
        Me.lbxDataSources.Name = "lbxDataSources"
        Me.lbxDataSources.Size = New System.Drawing.Size(263, 529)
        Me.lbxDataSources.Sorted = True
        Me.lbxDataSources.TabIndex = 0
        '
        'txtTestFieldCode
        '
        Me.txtTestFieldCode.Location = New System.Drawing.Point(142, 29)
        Me.txtTestFieldCode.Name = "txtTestFieldCode"
        Me.txtTestFieldCode.Size = New System.Drawing.Size(273, 20)
        Me.txtTestFieldCode.TabIndex = 3
        '
        'btnEvaluateExpression
        '
        Me.btnEvaluateExpression.Location = New System.Drawing.Point(142, 58)
        Me.btnEvaluateExpression.Name = "btnEvaluateExpression"
        Me.btnEvaluateExpression.Size = New System.Drawing.Size(75, 23)
        Me.btnEvaluateExpression.TabIndex = 4
        Me.btnEvaluateExpression.Text = "Evaluate"
        Me.btnEvaluateExpression.UseVisualStyleBackColor = True
        '
        'txtTestResult
        '
        Me.txtTestResult.Location = New System.Drawing.Point(142, 87)
        Me.txtTestResult.Name = "txtTestResult"
        Me.txtTestResult.Size = New System.Drawing.Size(273, 20)
        Me.txtTestResult.TabIndex = 5
        '
        'grpTestExpression
        '
        Me.grpTestExpression.Controls.Add(Me.Label3)
        Me.grpTestExpression.Controls.Add(Me.Label2)
        Me.grpTestExpression.Controls.Add(Me.txtTestFieldCode)
        Me.grpTestExpression.Controls.Add(Me.btnEvaluateExpression)
        Me.grpTestExpression.Controls.Add(Me.txtTestResult)
        Me.grpTestExpression.Location = New System.Drawing.Point(307, 125)
        Me.grpTestExpression.Name = "grpTestExpression"
        Me.grpTestExpression.Size = New System.Drawing.Size(458, 123)
        Me.grpTestExpression.TabIndex = 6
        Me.grpTestExpression.TabStop = False
        Me.grpTestExpression.Text = "Test Field Code Expression"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(114, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Field Code Expression:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(96, 90)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Result:"
        '
        'SwReportsDataSourcesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1157, 650)
        Me.Controls.Add(Me.tcDataSources)
        Me.MinimizeBox = False
        Me.Name = "SwReportsDataSourcesForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data Sources"
        Me.tcDataSources.ResumeLayout(False)
        Me.tbpDataSources.ResumeLayout(False)
        Me.tbpDataSources.PerformLayout()
        Me.grpTestExpression.ResumeLayout(False)
        Me.grpTestExpression.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tcDataSources As System.Windows.Forms.TabControl
    Friend WithEvents tbpDataSources As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbxDataSources As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnLoadDataSources As System.Windows.Forms.Button
    Friend WithEvents grpTestExpression As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTestFieldCode As System.Windows.Forms.TextBox
    Friend WithEvents btnEvaluateExpression As System.Windows.Forms.Button
    Friend WithEvents txtTestResult As System.Windows.Forms.TextBox
End Class
