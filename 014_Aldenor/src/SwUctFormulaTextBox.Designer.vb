<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SwUctFormulaTextBox
    Inherits System.Windows.Forms.UserControl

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.txtFormula = New System.Windows.Forms.TextBox()
        Me.ttFormulaValid = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblIsValid = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'txtFormula
        '
        Me.txtFormula.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFormula.Location = New System.Drawing.Point(1, 1)
        Me.txtFormula.Name = "txtFormula"
        Me.txtFormula.Size = New System.Drawing.Size(205, 20)
        Me.txtFormula.TabIndex = 0
        '
        'lblIsValid
        '
        Me.lblIsValid.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblIsValid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblIsValid.Location = New System.Drawing.Point(208, 1)
        Me.lblIsValid.Name = "lblIsValid"
        Me.lblIsValid.Size = New System.Drawing.Size(50, 20)
        Me.lblIsValid.TabIndex = 1
        Me.lblIsValid.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SwUctFormulaTextBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblIsValid)
        Me.Controls.Add(Me.txtFormula)
        Me.Name = "SwUctFormulaTextBox"
        Me.Size = New System.Drawing.Size(259, 22)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents txtFormula As System.Windows.Forms.TextBox
    Private WithEvents ttFormulaValid As System.Windows.Forms.ToolTip
    Private WithEvents lblIsValid As System.Windows.Forms.Label

End Class
