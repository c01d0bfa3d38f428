<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalculations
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
        Me.pnlAm = New System.Windows.Forms.Panel()
        Me.pnlAmMethodB = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtGpmB = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtDeltaTAm = New System.Windows.Forms.TextBox()
        Me.txtBtuh = New System.Windows.Forms.TextBox()
        Me.optMethodB = New System.Windows.Forms.RadioButton()
        Me.pnlAmMethodA = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtGpmA = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtDeltaTWater = New System.Windows.Forms.TextBox()
        Me.txtDeltaTAir = New System.Windows.Forms.TextBox()
        Me.txtCfm = New System.Windows.Forms.TextBox()
        Me.optMethodA = New System.Windows.Forms.RadioButton()
        Me.grpFlow = New System.Windows.Forms.GroupBox()
        Me.pnlEu = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtPower = New System.Windows.Forms.TextBox()
        Me.txtV100 = New System.Windows.Forms.TextBox()
        Me.txtDeltaTEu = New System.Windows.Forms.TextBox()
        Me.lblCalcDeltaT = New System.Windows.Forms.Label()
        Me.lblCalcPower = New System.Windows.Forms.Label()
        Me.btnTransferCalc = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.pnlAm.SuspendLayout()
        Me.pnlAmMethodB.SuspendLayout()
        Me.pnlAmMethodA.SuspendLayout()
        Me.pnlEu.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlAm
        '
        Me.pnlAm.Controls.Add(Me.pnlAmMethodB)
        Me.pnlAm.Controls.Add(Me.optMethodB)
        Me.pnlAm.Controls.Add(Me.pnlAmMethodA)
        Me.pnlAm.Controls.Add(Me.optMethodA)
        Me.pnlAm.Location = New System.Drawing.Point(406, 29)
        Me.pnlAm.Name = "pnlAm"
        Me.pnlAm.Size = New System.Drawing.Size(230, 291)
        Me.pnlAm.TabIndex = 0
        '
        'pnlAmMethodB
        '
        Me.pnlAmMethodB.Controls.Add(Me.Label5)
        Me.pnlAmMethodB.Controls.Add(Me.txtGpmB)
        Me.pnlAmMethodB.Controls.Add(Me.Label7)
        Me.pnlAmMethodB.Controls.Add(Me.Label8)
        Me.pnlAmMethodB.Controls.Add(Me.txtDeltaTAm)
        Me.pnlAmMethodB.Controls.Add(Me.txtBtuh)
        Me.pnlAmMethodB.Location = New System.Drawing.Point(28, 187)
        Me.pnlAmMethodB.Name = "pnlAmMethodB"
        Me.pnlAmMethodB.Size = New System.Drawing.Size(194, 100)
        Me.pnlAmMethodB.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(109, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(31, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "GPM"
        '
        'txtGpmB
        '
        Me.txtGpmB.Location = New System.Drawing.Point(3, 69)
        Me.txtGpmB.Name = "txtGpmB"
        Me.txtGpmB.ReadOnly = True
        Me.txtGpmB.Size = New System.Drawing.Size(100, 20)
        Me.txtGpmB.TabIndex = 7
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(109, 32)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(42, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Delta T"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(109, 6)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(37, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "BTUH"
        '
        'txtDeltaTAm
        '
        Me.txtDeltaTAm.Location = New System.Drawing.Point(3, 29)
        Me.txtDeltaTAm.Name = "txtDeltaTAm"
        Me.txtDeltaTAm.Size = New System.Drawing.Size(100, 20)
        Me.txtDeltaTAm.TabIndex = 1
        '
        'txtBtuh
        '
        Me.txtBtuh.Location = New System.Drawing.Point(3, 3)
        Me.txtBtuh.Name = "txtBtuh"
        Me.txtBtuh.Size = New System.Drawing.Size(100, 20)
        Me.txtBtuh.TabIndex = 0
        '
        'optMethodB
        '
        Me.optMethodB.AutoSize = True
        Me.optMethodB.Location = New System.Drawing.Point(13, 164)
        Me.optMethodB.Name = "optMethodB"
        Me.optMethodB.Size = New System.Drawing.Size(71, 17)
        Me.optMethodB.TabIndex = 2
        Me.optMethodB.TabStop = True
        Me.optMethodB.Text = "Method B"
        Me.optMethodB.UseVisualStyleBackColor = True
        '
        'pnlAmMethodA
        '
        Me.pnlAmMethodA.Controls.Add(Me.Label4)
        Me.pnlAmMethodA.Controls.Add(Me.txtGpmA)
        Me.pnlAmMethodA.Controls.Add(Me.Label3)
        Me.pnlAmMethodA.Controls.Add(Me.Label2)
        Me.pnlAmMethodA.Controls.Add(Me.Label1)
        Me.pnlAmMethodA.Controls.Add(Me.txtDeltaTWater)
        Me.pnlAmMethodA.Controls.Add(Me.txtDeltaTAir)
        Me.pnlAmMethodA.Controls.Add(Me.txtCfm)
        Me.pnlAmMethodA.Location = New System.Drawing.Point(28, 28)
        Me.pnlAmMethodA.Name = "pnlAmMethodA"
        Me.pnlAmMethodA.Size = New System.Drawing.Size(194, 132)
        Me.pnlAmMethodA.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(109, 97)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(31, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "GPM"
        '
        'txtGpmA
        '
        Me.txtGpmA.Location = New System.Drawing.Point(3, 94)
        Me.txtGpmA.Name = "txtGpmA"
        Me.txtGpmA.ReadOnly = True
        Me.txtGpmA.Size = New System.Drawing.Size(100, 20)
        Me.txtGpmA.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(109, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Delta T Water"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(109, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Delta T Air"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(109, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "CFM"
        '
        'txtDeltaTWater
        '
        Me.txtDeltaTWater.Location = New System.Drawing.Point(3, 55)
        Me.txtDeltaTWater.Name = "txtDeltaTWater"
        Me.txtDeltaTWater.Size = New System.Drawing.Size(100, 20)
        Me.txtDeltaTWater.TabIndex = 2
        '
        'txtDeltaTAir
        '
        Me.txtDeltaTAir.Location = New System.Drawing.Point(3, 29)
        Me.txtDeltaTAir.Name = "txtDeltaTAir"
        Me.txtDeltaTAir.Size = New System.Drawing.Size(100, 20)
        Me.txtDeltaTAir.TabIndex = 1
        '
        'txtCfm
        '
        Me.txtCfm.Location = New System.Drawing.Point(3, 3)
        Me.txtCfm.Name = "txtCfm"
        Me.txtCfm.Size = New System.Drawing.Size(100, 20)
        Me.txtCfm.TabIndex = 0
        '
        'optMethodA
        '
        Me.optMethodA.AutoSize = True
        Me.optMethodA.Location = New System.Drawing.Point(13, 5)
        Me.optMethodA.Name = "optMethodA"
        Me.optMethodA.Size = New System.Drawing.Size(71, 17)
        Me.optMethodA.TabIndex = 0
        Me.optMethodA.TabStop = True
        Me.optMethodA.Text = "Method A"
        Me.optMethodA.UseVisualStyleBackColor = True
        '
        'grpFlow
        '
        Me.grpFlow.Location = New System.Drawing.Point(12, 12)
        Me.grpFlow.Name = "grpFlow"
        Me.grpFlow.Size = New System.Drawing.Size(259, 159)
        Me.grpFlow.TabIndex = 1
        Me.grpFlow.TabStop = False
        Me.grpFlow.Text = "Flow Calculation"
        '
        'pnlEu
        '
        Me.pnlEu.Controls.Add(Me.Label6)
        Me.pnlEu.Controls.Add(Me.txtPower)
        Me.pnlEu.Controls.Add(Me.txtV100)
        Me.pnlEu.Controls.Add(Me.txtDeltaTEu)
        Me.pnlEu.Controls.Add(Me.lblCalcDeltaT)
        Me.pnlEu.Controls.Add(Me.lblCalcPower)
        Me.pnlEu.Location = New System.Drawing.Point(95, 248)
        Me.pnlEu.Name = "pnlEu"
        Me.pnlEu.Size = New System.Drawing.Size(195, 103)
        Me.pnlEu.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(90, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "V100"
        '
        'txtPower
        '
        Me.txtPower.Location = New System.Drawing.Point(3, 3)
        Me.txtPower.Name = "txtPower"
        Me.txtPower.Size = New System.Drawing.Size(81, 20)
        Me.txtPower.TabIndex = 0
        '
        'txtV100
        '
        Me.txtV100.Location = New System.Drawing.Point(3, 69)
        Me.txtV100.Name = "txtV100"
        Me.txtV100.ReadOnly = True
        Me.txtV100.Size = New System.Drawing.Size(81, 20)
        Me.txtV100.TabIndex = 7
        '
        'txtDeltaTEu
        '
        Me.txtDeltaTEu.Location = New System.Drawing.Point(3, 29)
        Me.txtDeltaTEu.Name = "txtDeltaTEu"
        Me.txtDeltaTEu.Size = New System.Drawing.Size(81, 20)
        Me.txtDeltaTEu.TabIndex = 1
        '
        'lblCalcDeltaT
        '
        Me.lblCalcDeltaT.AutoSize = True
        Me.lblCalcDeltaT.Location = New System.Drawing.Point(90, 32)
        Me.lblCalcDeltaT.Name = "lblCalcDeltaT"
        Me.lblCalcDeltaT.Size = New System.Drawing.Size(62, 13)
        Me.lblCalcDeltaT.TabIndex = 4
        Me.lblCalcDeltaT.Text = "Delta T [°K]"
        '
        'lblCalcPower
        '
        Me.lblCalcPower.AutoSize = True
        Me.lblCalcPower.Location = New System.Drawing.Point(90, 6)
        Me.lblCalcPower.Name = "lblCalcPower"
        Me.lblCalcPower.Size = New System.Drawing.Size(63, 13)
        Me.lblCalcPower.TabIndex = 3
        Me.lblCalcPower.Text = "Power [kW]"
        '
        'btnTransferCalc
        '
        Me.btnTransferCalc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTransferCalc.AutoSize = True
        Me.btnTransferCalc.Location = New System.Drawing.Point(519, 369)
        Me.btnTransferCalc.Name = "btnTransferCalc"
        Me.btnTransferCalc.Size = New System.Drawing.Size(100, 23)
        Me.btnTransferCalc.TabIndex = 5
        Me.btnTransferCalc.Text = "Transfer To Form"
        Me.btnTransferCalc.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.AutoSize = True
        Me.btnCancel.Location = New System.Drawing.Point(625, 369)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmCalculations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(712, 404)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnTransferCalc)
        Me.Controls.Add(Me.pnlEu)
        Me.Controls.Add(Me.grpFlow)
        Me.Controls.Add(Me.pnlAm)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmCalculations"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Calculations"
        Me.pnlAm.ResumeLayout(False)
        Me.pnlAm.PerformLayout()
        Me.pnlAmMethodB.ResumeLayout(False)
        Me.pnlAmMethodB.PerformLayout()
        Me.pnlAmMethodA.ResumeLayout(False)
        Me.pnlAmMethodA.PerformLayout()
        Me.pnlEu.ResumeLayout(False)
        Me.pnlEu.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlAm As System.Windows.Forms.Panel
    Friend WithEvents pnlAmMethodA As System.Windows.Forms.Panel
    Friend WithEvents txtDeltaTWater As System.Windows.Forms.TextBox
    Friend WithEvents txtDeltaTAir As System.Windows.Forms.TextBox
    Friend WithEvents txtCfm As System.Windows.Forms.TextBox
    Friend WithEvents optMethodA As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtGpmA As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlAmMethodB As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtGpmB As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtDeltaTAm As System.Windows.Forms.TextBox
    Friend WithEvents txtBtuh As System.Windows.Forms.TextBox
    Friend WithEvents optMethodB As System.Windows.Forms.RadioButton
    Friend WithEvents grpFlow As System.Windows.Forms.GroupBox
    Friend WithEvents pnlEu As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtV100 As System.Windows.Forms.TextBox
    Friend WithEvents lblCalcDeltaT As System.Windows.Forms.Label
    Friend WithEvents lblCalcPower As System.Windows.Forms.Label
    Friend WithEvents txtDeltaTEu As System.Windows.Forms.TextBox
    Friend WithEvents txtPower As System.Windows.Forms.TextBox
    Friend WithEvents btnTransferCalc As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
