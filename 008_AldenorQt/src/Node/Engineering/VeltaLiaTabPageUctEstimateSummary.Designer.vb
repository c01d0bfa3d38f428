Namespace Node.Engineering
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctEstimateSummary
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
        Me.btnViewEstimateModel = New System.Windows.Forms.Button()
        Me.uctSummary = New Aldenor.Qt.VeltaLiaUctEstimateSummary()
        Me.SuspendLayout()
        '
        'btnViewEstimateModel
        '
        Me.btnViewEstimateModel.Location = New System.Drawing.Point(3, 6)
        Me.btnViewEstimateModel.Name = "btnViewEstimateModel"
        Me.btnViewEstimateModel.Size = New System.Drawing.Size(115, 23)
        Me.btnViewEstimateModel.TabIndex = 4
        Me.btnViewEstimateModel.Text = "Estimate Model..."
        Me.btnViewEstimateModel.UseVisualStyleBackColor = True
        '
        'uctSummary
        '
        Me.uctSummary.IncludeChildParts = False
        Me.uctSummary.LaborCodes = Nothing
        Me.uctSummary.Location = New System.Drawing.Point(3, 35)
        Me.uctSummary.Name = "uctSummary"
        Me.uctSummary.PartManager = Nothing
        Me.uctSummary.Size = New System.Drawing.Size(844, 170)
        Me.uctSummary.TabIndex = 3
        '
        'VeltaLiaTabPageUctEstimateSummary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.btnViewEstimateModel)
        Me.Controls.Add(Me.uctSummary)
        Me.Name = "VeltaLiaTabPageUctEstimateSummary"
        Me.Size = New System.Drawing.Size(907, 584)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnViewEstimateModel As System.Windows.Forms.Button
    Friend WithEvents uctSummary As Aldenor.Qt.VeltaLiaUctEstimateSummary

End Class
End Namespace
