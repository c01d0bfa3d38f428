Namespace Node.Engineering
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctEstimateExpenses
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
        Me.tcExpenses = New System.Windows.Forms.TabControl()
        Me.tbpTravel = New System.Windows.Forms.TabPage()
        Me.tbpTaxes = New System.Windows.Forms.TabPage()
        Me.tbpOther = New System.Windows.Forms.TabPage()
        Me.uctTravelExpenses = New VeltaLiaUctExpensesTravel()
        Me.tcExpenses.SuspendLayout()
        Me.tbpTravel.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcExpenses
        '
        Me.tcExpenses.Controls.Add(Me.tbpTravel)
        Me.tcExpenses.Controls.Add(Me.tbpTaxes)
        Me.tcExpenses.Controls.Add(Me.tbpOther)
        Me.tcExpenses.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcExpenses.Location = New System.Drawing.Point(0, 0)
        Me.tcExpenses.Name = "tcExpenses"
        Me.tcExpenses.SelectedIndex = 0
        Me.tcExpenses.Size = New System.Drawing.Size(907, 584)
        Me.tcExpenses.TabIndex = 0
        '
        'tbpTravel
        '
        Me.tbpTravel.Controls.Add(Me.uctTravelExpenses)
        Me.tbpTravel.Location = New System.Drawing.Point(4, 22)
        Me.tbpTravel.Name = "tbpTravel"
        Me.tbpTravel.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpTravel.Size = New System.Drawing.Size(899, 558)
        Me.tbpTravel.TabIndex = 0
        Me.tbpTravel.Text = "Travel"
        Me.tbpTravel.UseVisualStyleBackColor = True
        '
        'tbpTaxes
        '
        Me.tbpTaxes.Location = New System.Drawing.Point(4, 22)
        Me.tbpTaxes.Name = "tbpTaxes"
        Me.tbpTaxes.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpTaxes.Size = New System.Drawing.Size(899, 558)
        Me.tbpTaxes.TabIndex = 1
        Me.tbpTaxes.Text = "Taxes"
        Me.tbpTaxes.UseVisualStyleBackColor = True
        '
        'tbpOther
        '
        Me.tbpOther.Location = New System.Drawing.Point(4, 22)
        Me.tbpOther.Name = "tbpOther"
        Me.tbpOther.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpOther.Size = New System.Drawing.Size(899, 558)
        Me.tbpOther.TabIndex = 2
        Me.tbpOther.Text = "Other"
        Me.tbpOther.UseVisualStyleBackColor = True
        '
        'uctTravelExpenses
        '
        Me.uctTravelExpenses.Dock = System.Windows.Forms.DockStyle.Fill
        Me.uctTravelExpenses.EstimateNode = Nothing
        Me.uctTravelExpenses.Location = New System.Drawing.Point(3, 3)
        Me.uctTravelExpenses.Name = "uctTravelExpenses"
        Me.uctTravelExpenses.Size = New System.Drawing.Size(893, 552)
        Me.uctTravelExpenses.TabIndex = 0
        '
        'VeltaLiaTabPageUctEstimateExpenses
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.tcExpenses)
        Me.Name = "VeltaLiaTabPageUctEstimateExpenses"
        Me.Size = New System.Drawing.Size(907, 584)
        Me.tcExpenses.ResumeLayout(False)
        Me.tbpTravel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tcExpenses As System.Windows.Forms.TabControl
    Friend WithEvents tbpTravel As System.Windows.Forms.TabPage
    Friend WithEvents tbpTaxes As System.Windows.Forms.TabPage
    Friend WithEvents tbpOther As System.Windows.Forms.TabPage
    Friend WithEvents uctTravelExpenses As VeltaLiaUctExpensesTravel

End Class
End Namespace
