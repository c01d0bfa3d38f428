<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCustomScheduleAttributes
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
        Me.tcCustomAttributes = New System.Windows.Forms.TabControl
        Me.tpWater = New System.Windows.Forms.TabPage
        Me.btnWaterDown = New System.Windows.Forms.Button
        Me.btnWaterUp = New System.Windows.Forms.Button
        Me.chkListWater = New System.Windows.Forms.CheckedListBox
        Me.tpSteam = New System.Windows.Forms.TabPage
        Me.btnSteamDown = New System.Windows.Forms.Button
        Me.btnSteamUp = New System.Windows.Forms.Button
        Me.chkListSteam = New System.Windows.Forms.CheckedListBox
        Me.tpPressureIndependent = New System.Windows.Forms.TabPage
        Me.btnPIDown = New System.Windows.Forms.Button
        Me.btnPIUp = New System.Windows.Forms.Button
        Me.chkListPressureIndependent = New System.Windows.Forms.CheckedListBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnDeselectAll = New System.Windows.Forms.Button
        Me.btnSelectAll = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.tpDamperActuator = New System.Windows.Forms.TabPage
        Me.tpRetrofit = New System.Windows.Forms.TabPage
        Me.btnDamperActuatorDown = New System.Windows.Forms.Button
        Me.btnDamperActuatorUp = New System.Windows.Forms.Button
        Me.chkListDamperActuator = New System.Windows.Forms.CheckedListBox
        Me.btnRetrofitDown = New System.Windows.Forms.Button
        Me.btnRetrofitUp = New System.Windows.Forms.Button
        Me.chkListRetrofit = New System.Windows.Forms.CheckedListBox
        Me.tcCustomAttributes.SuspendLayout()
        Me.tpWater.SuspendLayout()
        Me.tpSteam.SuspendLayout()
        Me.tpPressureIndependent.SuspendLayout()
        Me.tpDamperActuator.SuspendLayout()
        Me.tpRetrofit.SuspendLayout()
        Me.SuspendLayout()
        '
        'tcCustomAttributes
        '
        Me.tcCustomAttributes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tcCustomAttributes.Controls.Add(Me.tpWater)
        Me.tcCustomAttributes.Controls.Add(Me.tpSteam)
        Me.tcCustomAttributes.Controls.Add(Me.tpPressureIndependent)
        Me.tcCustomAttributes.Controls.Add(Me.tpDamperActuator)
        Me.tcCustomAttributes.Controls.Add(Me.tpRetrofit)
        Me.tcCustomAttributes.Location = New System.Drawing.Point(12, 12)
        Me.tcCustomAttributes.Name = "tcCustomAttributes"
        Me.tcCustomAttributes.SelectedIndex = 0
        Me.tcCustomAttributes.Size = New System.Drawing.Size(346, 492)
        Me.tcCustomAttributes.TabIndex = 0
        '
        'tpWater
        '
        Me.tpWater.AutoScroll = True
        Me.tpWater.Controls.Add(Me.btnWaterDown)
        Me.tpWater.Controls.Add(Me.btnWaterUp)
        Me.tpWater.Controls.Add(Me.chkListWater)
        Me.tpWater.Location = New System.Drawing.Point(4, 22)
        Me.tpWater.Name = "tpWater"
        Me.tpWater.Padding = New System.Windows.Forms.Padding(3)
        Me.tpWater.Size = New System.Drawing.Size(338, 466)
        Me.tpWater.TabIndex = 0
        Me.tpWater.Text = "Water"
        Me.tpWater.UseVisualStyleBackColor = True
        '
        'btnWaterDown
        '
        Me.btnWaterDown.Font = New System.Drawing.Font("Symbol", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWaterDown.Location = New System.Drawing.Point(206, 85)
        Me.btnWaterDown.Name = "btnWaterDown"
        Me.btnWaterDown.Size = New System.Drawing.Size(40, 38)
        Me.btnWaterDown.TabIndex = 2
        Me.btnWaterDown.Text = "¯"
        Me.btnWaterDown.UseVisualStyleBackColor = True
        '
        'btnWaterUp
        '
        Me.btnWaterUp.Font = New System.Drawing.Font("Symbol", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnWaterUp.Location = New System.Drawing.Point(206, 19)
        Me.btnWaterUp.Name = "btnWaterUp"
        Me.btnWaterUp.Size = New System.Drawing.Size(40, 38)
        Me.btnWaterUp.TabIndex = 1
        Me.btnWaterUp.Text = ChrW(173)
        Me.btnWaterUp.UseVisualStyleBackColor = True
        '
        'chkListWater
        '
        Me.chkListWater.FormattingEnabled = True
        Me.chkListWater.Location = New System.Drawing.Point(6, 6)
        Me.chkListWater.Name = "chkListWater"
        Me.chkListWater.Size = New System.Drawing.Size(194, 454)
        Me.chkListWater.TabIndex = 0
        '
        'tpSteam
        '
        Me.tpSteam.AutoScroll = True
        Me.tpSteam.Controls.Add(Me.btnSteamDown)
        Me.tpSteam.Controls.Add(Me.btnSteamUp)
        Me.tpSteam.Controls.Add(Me.chkListSteam)
        Me.tpSteam.Location = New System.Drawing.Point(4, 22)
        Me.tpSteam.Name = "tpSteam"
        Me.tpSteam.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSteam.Size = New System.Drawing.Size(338, 466)
        Me.tpSteam.TabIndex = 1
        Me.tpSteam.Text = "Steam"
        Me.tpSteam.UseVisualStyleBackColor = True
        '
        'btnSteamDown
        '
        Me.btnSteamDown.Font = New System.Drawing.Font("Symbol", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSteamDown.Location = New System.Drawing.Point(206, 85)
        Me.btnSteamDown.Name = "btnSteamDown"
        Me.btnSteamDown.Size = New System.Drawing.Size(40, 38)
        Me.btnSteamDown.TabIndex = 4
        Me.btnSteamDown.Text = "¯"
        Me.btnSteamDown.UseVisualStyleBackColor = True
        '
        'btnSteamUp
        '
        Me.btnSteamUp.Font = New System.Drawing.Font("Symbol", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSteamUp.Location = New System.Drawing.Point(206, 19)
        Me.btnSteamUp.Name = "btnSteamUp"
        Me.btnSteamUp.Size = New System.Drawing.Size(40, 38)
        Me.btnSteamUp.TabIndex = 3
        Me.btnSteamUp.Text = ChrW(173)
        Me.btnSteamUp.UseVisualStyleBackColor = True
        '
        'chkListSteam
        '
        Me.chkListSteam.FormattingEnabled = True
        Me.chkListSteam.Location = New System.Drawing.Point(6, 6)
        Me.chkListSteam.Name = "chkListSteam"
        Me.chkListSteam.Size = New System.Drawing.Size(194, 454)
        Me.chkListSteam.TabIndex = 1
        '
        'tpPressureIndependent
        '
        Me.tpPressureIndependent.AutoScroll = True
        Me.tpPressureIndependent.Controls.Add(Me.btnPIDown)
        Me.tpPressureIndependent.Controls.Add(Me.btnPIUp)
        Me.tpPressureIndependent.Controls.Add(Me.chkListPressureIndependent)
        Me.tpPressureIndependent.Location = New System.Drawing.Point(4, 22)
        Me.tpPressureIndependent.Name = "tpPressureIndependent"
        Me.tpPressureIndependent.Padding = New System.Windows.Forms.Padding(3)
        Me.tpPressureIndependent.Size = New System.Drawing.Size(338, 466)
        Me.tpPressureIndependent.TabIndex = 2
        Me.tpPressureIndependent.Text = "Pressure Independent"
        Me.tpPressureIndependent.UseVisualStyleBackColor = True
        '
        'btnPIDown
        '
        Me.btnPIDown.Font = New System.Drawing.Font("Symbol", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPIDown.Location = New System.Drawing.Point(206, 85)
        Me.btnPIDown.Name = "btnPIDown"
        Me.btnPIDown.Size = New System.Drawing.Size(40, 38)
        Me.btnPIDown.TabIndex = 4
        Me.btnPIDown.Text = "¯"
        Me.btnPIDown.UseVisualStyleBackColor = True
        '
        'btnPIUp
        '
        Me.btnPIUp.Font = New System.Drawing.Font("Symbol", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPIUp.Location = New System.Drawing.Point(206, 19)
        Me.btnPIUp.Name = "btnPIUp"
        Me.btnPIUp.Size = New System.Drawing.Size(40, 38)
        Me.btnPIUp.TabIndex = 3
        Me.btnPIUp.Text = ChrW(173)
        Me.btnPIUp.UseVisualStyleBackColor = True
        '
        'chkListPressureIndependent
        '
        Me.chkListPressureIndependent.FormattingEnabled = True
        Me.chkListPressureIndependent.Location = New System.Drawing.Point(6, 6)
        Me.chkListPressureIndependent.Name = "chkListPressureIndependent"
        Me.chkListPressureIndependent.Size = New System.Drawing.Size(194, 454)
        Me.chkListPressureIndependent.TabIndex = 1
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.Location = New System.Drawing.Point(202, 510)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 23)
        Me.btnOk.TabIndex = 1
        Me.btnOk.Text = "OK"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnDeselectAll
        '
        Me.btnDeselectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeselectAll.Location = New System.Drawing.Point(93, 510)
        Me.btnDeselectAll.Name = "btnDeselectAll"
        Me.btnDeselectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnDeselectAll.TabIndex = 3
        Me.btnDeselectAll.Text = "Unselect all"
        Me.btnDeselectAll.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.Location = New System.Drawing.Point(12, 510)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectAll.TabIndex = 2
        Me.btnSelectAll.Text = "Select All"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(283, 510)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'tpDamperActuator
        '
        Me.tpDamperActuator.Controls.Add(Me.btnDamperActuatorDown)
        Me.tpDamperActuator.Controls.Add(Me.btnDamperActuatorUp)
        Me.tpDamperActuator.Controls.Add(Me.chkListDamperActuator)
        Me.tpDamperActuator.Location = New System.Drawing.Point(4, 22)
        Me.tpDamperActuator.Name = "tpDamperActuator"
        Me.tpDamperActuator.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDamperActuator.Size = New System.Drawing.Size(338, 466)
        Me.tpDamperActuator.TabIndex = 3
        Me.tpDamperActuator.Text = "Damper Actuator"
        Me.tpDamperActuator.UseVisualStyleBackColor = True
        '
        'tpRetrofit
        '
        Me.tpRetrofit.Controls.Add(Me.btnRetrofitDown)
        Me.tpRetrofit.Controls.Add(Me.btnRetrofitUp)
        Me.tpRetrofit.Controls.Add(Me.chkListRetrofit)
        Me.tpRetrofit.Location = New System.Drawing.Point(4, 22)
        Me.tpRetrofit.Name = "tpRetrofit"
        Me.tpRetrofit.Padding = New System.Windows.Forms.Padding(3)
        Me.tpRetrofit.Size = New System.Drawing.Size(338, 466)
        Me.tpRetrofit.TabIndex = 4
        Me.tpRetrofit.Text = "Retrofit"
        Me.tpRetrofit.UseVisualStyleBackColor = True
        '
        'btnDamperActuatorDown
        '
        Me.btnDamperActuatorDown.Font = New System.Drawing.Font("Symbol", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDamperActuatorDown.Location = New System.Drawing.Point(206, 85)
        Me.btnDamperActuatorDown.Name = "btnDamperActuatorDown"
        Me.btnDamperActuatorDown.Size = New System.Drawing.Size(40, 38)
        Me.btnDamperActuatorDown.TabIndex = 5
        Me.btnDamperActuatorDown.Text = "¯"
        Me.btnDamperActuatorDown.UseVisualStyleBackColor = True
        '
        'btnDamperActuatorUp
        '
        Me.btnDamperActuatorUp.Font = New System.Drawing.Font("Symbol", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDamperActuatorUp.Location = New System.Drawing.Point(206, 19)
        Me.btnDamperActuatorUp.Name = "btnDamperActuatorUp"
        Me.btnDamperActuatorUp.Size = New System.Drawing.Size(40, 38)
        Me.btnDamperActuatorUp.TabIndex = 4
        Me.btnDamperActuatorUp.Text = ChrW(173)
        Me.btnDamperActuatorUp.UseVisualStyleBackColor = True
        '
        'chkListDamperActuator
        '
        Me.chkListDamperActuator.FormattingEnabled = True
        Me.chkListDamperActuator.Location = New System.Drawing.Point(6, 6)
        Me.chkListDamperActuator.Name = "chkListDamperActuator"
        Me.chkListDamperActuator.Size = New System.Drawing.Size(194, 454)
        Me.chkListDamperActuator.TabIndex = 3
        '
        'btnRetrofitDown
        '
        Me.btnRetrofitDown.Font = New System.Drawing.Font("Symbol", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRetrofitDown.Location = New System.Drawing.Point(206, 85)
        Me.btnRetrofitDown.Name = "btnRetrofitDown"
        Me.btnRetrofitDown.Size = New System.Drawing.Size(40, 38)
        Me.btnRetrofitDown.TabIndex = 5
        Me.btnRetrofitDown.Text = "¯"
        Me.btnRetrofitDown.UseVisualStyleBackColor = True
        '
        'btnRetrofitUp
        '
        Me.btnRetrofitUp.Font = New System.Drawing.Font("Symbol", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRetrofitUp.Location = New System.Drawing.Point(206, 19)
        Me.btnRetrofitUp.Name = "btnRetrofitUp"
        Me.btnRetrofitUp.Size = New System.Drawing.Size(40, 38)
        Me.btnRetrofitUp.TabIndex = 4
        Me.btnRetrofitUp.Text = ChrW(173)
        Me.btnRetrofitUp.UseVisualStyleBackColor = True
        '
        'chkListRetrofit
        '
        Me.chkListRetrofit.FormattingEnabled = True
        Me.chkListRetrofit.Location = New System.Drawing.Point(6, 6)
        Me.chkListRetrofit.Name = "chkListRetrofit"
        Me.chkListRetrofit.Size = New System.Drawing.Size(194, 454)
        Me.chkListRetrofit.TabIndex = 3
        '
        'frmCustomScheduleAttributes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(370, 545)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.btnDeselectAll)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.tcCustomAttributes)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(350, 400)
        Me.Name = "frmCustomScheduleAttributes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Custom Attributes"
        Me.tcCustomAttributes.ResumeLayout(False)
        Me.tpWater.ResumeLayout(False)
        Me.tpSteam.ResumeLayout(False)
        Me.tpPressureIndependent.ResumeLayout(False)
        Me.tpDamperActuator.ResumeLayout(False)
        Me.tpRetrofit.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tcCustomAttributes As System.Windows.Forms.TabControl
    Friend WithEvents tpWater As System.Windows.Forms.TabPage
    Friend WithEvents tpSteam As System.Windows.Forms.TabPage
    Friend WithEvents tpPressureIndependent As System.Windows.Forms.TabPage
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnDeselectAll As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkListWater As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkListSteam As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkListPressureIndependent As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnWaterDown As System.Windows.Forms.Button
    Friend WithEvents btnWaterUp As System.Windows.Forms.Button
    Friend WithEvents btnSteamDown As System.Windows.Forms.Button
    Friend WithEvents btnSteamUp As System.Windows.Forms.Button
    Friend WithEvents btnPIDown As System.Windows.Forms.Button
    Friend WithEvents btnPIUp As System.Windows.Forms.Button
    Friend WithEvents tpDamperActuator As System.Windows.Forms.TabPage
    Friend WithEvents tpRetrofit As System.Windows.Forms.TabPage
    Friend WithEvents btnDamperActuatorDown As System.Windows.Forms.Button
    Friend WithEvents btnDamperActuatorUp As System.Windows.Forms.Button
    Friend WithEvents chkListDamperActuator As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnRetrofitDown As System.Windows.Forms.Button
    Friend WithEvents btnRetrofitUp As System.Windows.Forms.Button
    Friend WithEvents chkListRetrofit As System.Windows.Forms.CheckedListBox


End Class
