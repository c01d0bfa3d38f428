<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctDalvirixSchedule
    Inherits System.Windows.Forms.UserControl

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
        Me.btnSelectCustomAttributes = New System.Windows.Forms.Button()
        Me.optShowCustom = New System.Windows.Forms.RadioButton()
        Me.optShowPriceAndNotes = New System.Windows.Forms.RadioButton()
        Me.optShowValveSelection = New System.Windows.Forms.RadioButton()
        Me.tcSchedules = New System.Windows.Forms.TabControl()
        Me.tpWater = New System.Windows.Forms.TabPage()
        Me.dgvScheduleWater = New Aldenor.Dalvirix.DalvirixDataGridView()
        Me.tpSteam = New System.Windows.Forms.TabPage()
        Me.dgvScheduleSteam = New Aldenor.Dalvirix.DalvirixDataGridView()
        Me.tpPressureIndependent = New System.Windows.Forms.TabPage()
        Me.dgvSchedulePressureIndependent = New Aldenor.Dalvirix.DalvirixDataGridView()
        Me.tpDamperActuator = New System.Windows.Forms.TabPage()
        Me.dgvScheduleDamperActuator = New Aldenor.Dalvirix.DalvirixDataGridView()
        Me.tpRetrofit = New System.Windows.Forms.TabPage()
        Me.dgvScheduleRetrofit = New Aldenor.Dalvirix.DalvirixDataGridView()
        Me.txtApplicationTotal = New System.Windows.Forms.TextBox()
        Me.lblApplicationTotal = New System.Windows.Forms.Label()
        Me.txtGrandTotal = New System.Windows.Forms.TextBox()
        Me.lblGrandTotal = New System.Windows.Forms.Label()
        Me.tcSchedules.SuspendLayout()
        Me.tpWater.SuspendLayout()
        CType(Me.dgvScheduleWater, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpSteam.SuspendLayout()
        CType(Me.dgvScheduleSteam, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpPressureIndependent.SuspendLayout()
        CType(Me.dgvSchedulePressureIndependent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpDamperActuator.SuspendLayout()
        CType(Me.dgvScheduleDamperActuator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpRetrofit.SuspendLayout()
        CType(Me.dgvScheduleRetrofit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSelectCustomAttributes
        '
        Me.btnSelectCustomAttributes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectCustomAttributes.AutoSize = True
        Me.btnSelectCustomAttributes.Location = New System.Drawing.Point(683, 3)
        Me.btnSelectCustomAttributes.Name = "btnSelectCustomAttributes"
        Me.btnSelectCustomAttributes.Size = New System.Drawing.Size(151, 23)
        Me.btnSelectCustomAttributes.TabIndex = 22
        Me.btnSelectCustomAttributes.Text = "Select Custom Attributes..."
        Me.btnSelectCustomAttributes.UseVisualStyleBackColor = True
        '
        'optShowCustom
        '
        Me.optShowCustom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optShowCustom.AutoSize = True
        Me.optShowCustom.Location = New System.Drawing.Point(540, 6)
        Me.optShowCustom.Name = "optShowCustom"
        Me.optShowCustom.Size = New System.Drawing.Size(137, 17)
        Me.optShowCustom.TabIndex = 21
        Me.optShowCustom.TabStop = True
        Me.optShowCustom.Text = "Show Custom Attributes"
        Me.optShowCustom.UseVisualStyleBackColor = True
        '
        'optShowPriceAndNotes
        '
        Me.optShowPriceAndNotes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optShowPriceAndNotes.AutoSize = True
        Me.optShowPriceAndNotes.Location = New System.Drawing.Point(403, 6)
        Me.optShowPriceAndNotes.Name = "optShowPriceAndNotes"
        Me.optShowPriceAndNotes.Size = New System.Drawing.Size(131, 17)
        Me.optShowPriceAndNotes.TabIndex = 20
        Me.optShowPriceAndNotes.Text = "Show Price and Notes"
        Me.optShowPriceAndNotes.UseVisualStyleBackColor = True
        '
        'optShowValveSelection
        '
        Me.optShowValveSelection.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optShowValveSelection.AutoSize = True
        Me.optShowValveSelection.Checked = True
        Me.optShowValveSelection.Location = New System.Drawing.Point(233, 6)
        Me.optShowValveSelection.Name = "optShowValveSelection"
        Me.optShowValveSelection.Size = New System.Drawing.Size(164, 17)
        Me.optShowValveSelection.TabIndex = 19
        Me.optShowValveSelection.TabStop = True
        Me.optShowValveSelection.Text = "Show Valve Selection Criteria"
        Me.optShowValveSelection.UseVisualStyleBackColor = True
        '
        'tcSchedules
        '
        Me.tcSchedules.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcSchedules.Controls.Add(Me.tpWater)
        Me.tcSchedules.Controls.Add(Me.tpSteam)
        Me.tcSchedules.Controls.Add(Me.tpPressureIndependent)
        Me.tcSchedules.Controls.Add(Me.tpDamperActuator)
        Me.tcSchedules.Controls.Add(Me.tpRetrofit)
        Me.tcSchedules.Location = New System.Drawing.Point(0, 9)
        Me.tcSchedules.Name = "tcSchedules"
        Me.tcSchedules.SelectedIndex = 0
        Me.tcSchedules.Size = New System.Drawing.Size(837, 171)
        Me.tcSchedules.TabIndex = 23
        '
        'tpWater
        '
        Me.tpWater.BackColor = System.Drawing.Color.Transparent
        Me.tpWater.Controls.Add(Me.dgvScheduleWater)
        Me.tpWater.Location = New System.Drawing.Point(4, 22)
        Me.tpWater.Name = "tpWater"
        Me.tpWater.Padding = New System.Windows.Forms.Padding(3)
        Me.tpWater.Size = New System.Drawing.Size(829, 145)
        Me.tpWater.TabIndex = 0
        Me.tpWater.Text = "Water"
        Me.tpWater.UseVisualStyleBackColor = True
        '
        'dgvScheduleWater
        '
        Me.dgvScheduleWater.AllowUserToAddRows = False
        Me.dgvScheduleWater.AllowUserToDeleteRows = False
        Me.dgvScheduleWater.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvScheduleWater.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvScheduleWater.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvScheduleWater.IgnoreSelectionChanged = False
        Me.dgvScheduleWater.Location = New System.Drawing.Point(3, 3)
        Me.dgvScheduleWater.Name = "dgvScheduleWater"
        Me.dgvScheduleWater.ReadOnly = True
        Me.dgvScheduleWater.RowHeadersVisible = False
        Me.dgvScheduleWater.Size = New System.Drawing.Size(823, 139)
        Me.dgvScheduleWater.TabIndex = 0
        '
        'tpSteam
        '
        Me.tpSteam.Controls.Add(Me.dgvScheduleSteam)
        Me.tpSteam.Location = New System.Drawing.Point(4, 22)
        Me.tpSteam.Name = "tpSteam"
        Me.tpSteam.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSteam.Size = New System.Drawing.Size(829, 145)
        Me.tpSteam.TabIndex = 1
        Me.tpSteam.Text = "Steam"
        Me.tpSteam.UseVisualStyleBackColor = True
        '
        'dgvScheduleSteam
        '
        Me.dgvScheduleSteam.AllowUserToAddRows = False
        Me.dgvScheduleSteam.AllowUserToDeleteRows = False
        Me.dgvScheduleSteam.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvScheduleSteam.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvScheduleSteam.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvScheduleSteam.IgnoreSelectionChanged = False
        Me.dgvScheduleSteam.Location = New System.Drawing.Point(3, 3)
        Me.dgvScheduleSteam.Name = "dgvScheduleSteam"
        Me.dgvScheduleSteam.ReadOnly = True
        Me.dgvScheduleSteam.RowHeadersVisible = False
        Me.dgvScheduleSteam.Size = New System.Drawing.Size(823, 139)
        Me.dgvScheduleSteam.TabIndex = 23
        '
        'tpPressureIndependent
        '
        Me.tpPressureIndependent.Controls.Add(Me.dgvSchedulePressureIndependent)
        Me.tpPressureIndependent.Location = New System.Drawing.Point(4, 22)
        Me.tpPressureIndependent.Name = "tpPressureIndependent"
        Me.tpPressureIndependent.Padding = New System.Windows.Forms.Padding(3)
        Me.tpPressureIndependent.Size = New System.Drawing.Size(829, 145)
        Me.tpPressureIndependent.TabIndex = 2
        Me.tpPressureIndependent.Text = "Pressure Independent"
        Me.tpPressureIndependent.UseVisualStyleBackColor = True
        '
        'dgvSchedulePressureIndependent
        '
        Me.dgvSchedulePressureIndependent.AllowUserToAddRows = False
        Me.dgvSchedulePressureIndependent.AllowUserToDeleteRows = False
        Me.dgvSchedulePressureIndependent.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvSchedulePressureIndependent.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSchedulePressureIndependent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvSchedulePressureIndependent.IgnoreSelectionChanged = False
        Me.dgvSchedulePressureIndependent.Location = New System.Drawing.Point(3, 3)
        Me.dgvSchedulePressureIndependent.Name = "dgvSchedulePressureIndependent"
        Me.dgvSchedulePressureIndependent.ReadOnly = True
        Me.dgvSchedulePressureIndependent.RowHeadersVisible = False
        Me.dgvSchedulePressureIndependent.Size = New System.Drawing.Size(823, 139)
        Me.dgvSchedulePressureIndependent.TabIndex = 23
        '
        'tpDamperActuator
        '
        Me.tpDamperActuator.Controls.Add(Me.dgvScheduleDamperActuator)
        Me.tpDamperActuator.Location = New System.Drawing.Point(4, 22)
        Me.tpDamperActuator.Name = "tpDamperActuator"
        Me.tpDamperActuator.Padding = New System.Windows.Forms.Padding(3)
        Me.tpDamperActuator.Size = New System.Drawing.Size(829, 145)
        Me.tpDamperActuator.TabIndex = 3
        Me.tpDamperActuator.Text = "Damper Actuator"
        Me.tpDamperActuator.UseVisualStyleBackColor = True
        '
        'dgvScheduleDamperActuator
        '
        Me.dgvScheduleDamperActuator.AllowUserToAddRows = False
        Me.dgvScheduleDamperActuator.AllowUserToDeleteRows = False
        Me.dgvScheduleDamperActuator.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvScheduleDamperActuator.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvScheduleDamperActuator.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvScheduleDamperActuator.IgnoreSelectionChanged = False
        Me.dgvScheduleDamperActuator.Location = New System.Drawing.Point(3, 3)
        Me.dgvScheduleDamperActuator.Name = "dgvScheduleDamperActuator"
        Me.dgvScheduleDamperActuator.ReadOnly = True
        Me.dgvScheduleDamperActuator.RowHeadersVisible = False
        Me.dgvScheduleDamperActuator.Size = New System.Drawing.Size(823, 139)
        Me.dgvScheduleDamperActuator.TabIndex = 0
        '
        'tpRetrofit
        '
        Me.tpRetrofit.Controls.Add(Me.dgvScheduleRetrofit)
        Me.tpRetrofit.Location = New System.Drawing.Point(4, 22)
        Me.tpRetrofit.Name = "tpRetrofit"
        Me.tpRetrofit.Size = New System.Drawing.Size(829, 145)
        Me.tpRetrofit.TabIndex = 4
        Me.tpRetrofit.Text = "Retrofit"
        Me.tpRetrofit.UseVisualStyleBackColor = True
        '
        'dgvScheduleRetrofit
        '
        Me.dgvScheduleRetrofit.AllowUserToAddRows = False
        Me.dgvScheduleRetrofit.AllowUserToDeleteRows = False
        Me.dgvScheduleRetrofit.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgvScheduleRetrofit.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvScheduleRetrofit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvScheduleRetrofit.IgnoreSelectionChanged = False
        Me.dgvScheduleRetrofit.Location = New System.Drawing.Point(0, 0)
        Me.dgvScheduleRetrofit.Name = "dgvScheduleRetrofit"
        Me.dgvScheduleRetrofit.Size = New System.Drawing.Size(829, 145)
        Me.dgvScheduleRetrofit.TabIndex = 0
        '
        'txtApplicationTotal
        '
        Me.txtApplicationTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtApplicationTotal.Location = New System.Drawing.Point(733, 186)
        Me.txtApplicationTotal.Name = "txtApplicationTotal"
        Me.txtApplicationTotal.ReadOnly = True
        Me.txtApplicationTotal.Size = New System.Drawing.Size(100, 20)
        Me.txtApplicationTotal.TabIndex = 42
        Me.txtApplicationTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblApplicationTotal
        '
        Me.lblApplicationTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblApplicationTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblApplicationTotal.Location = New System.Drawing.Point(565, 189)
        Me.lblApplicationTotal.Name = "lblApplicationTotal"
        Me.lblApplicationTotal.Size = New System.Drawing.Size(162, 13)
        Me.lblApplicationTotal.TabIndex = 41
        Me.lblApplicationTotal.Text = "Application Total:"
        Me.lblApplicationTotal.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtGrandTotal
        '
        Me.txtGrandTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtGrandTotal.Location = New System.Drawing.Point(83, 186)
        Me.txtGrandTotal.Name = "txtGrandTotal"
        Me.txtGrandTotal.ReadOnly = True
        Me.txtGrandTotal.Size = New System.Drawing.Size(100, 20)
        Me.txtGrandTotal.TabIndex = 40
        Me.txtGrandTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblGrandTotal
        '
        Me.lblGrandTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblGrandTotal.AutoSize = True
        Me.lblGrandTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGrandTotal.Location = New System.Drawing.Point(3, 189)
        Me.lblGrandTotal.Name = "lblGrandTotal"
        Me.lblGrandTotal.Size = New System.Drawing.Size(74, 13)
        Me.lblGrandTotal.TabIndex = 39
        Me.lblGrandTotal.Text = "GrandTotal:"
        '
        'uctDalvirixSchedule
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.txtApplicationTotal)
        Me.Controls.Add(Me.lblApplicationTotal)
        Me.Controls.Add(Me.txtGrandTotal)
        Me.Controls.Add(Me.lblGrandTotal)
        Me.Controls.Add(Me.btnSelectCustomAttributes)
        Me.Controls.Add(Me.optShowCustom)
        Me.Controls.Add(Me.optShowPriceAndNotes)
        Me.Controls.Add(Me.optShowValveSelection)
        Me.Controls.Add(Me.tcSchedules)
        Me.Name = "uctDalvirixSchedule"
        Me.Size = New System.Drawing.Size(837, 214)
        Me.tcSchedules.ResumeLayout(False)
        Me.tpWater.ResumeLayout(False)
        CType(Me.dgvScheduleWater, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpSteam.ResumeLayout(False)
        CType(Me.dgvScheduleSteam, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpPressureIndependent.ResumeLayout(False)
        CType(Me.dgvSchedulePressureIndependent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpDamperActuator.ResumeLayout(False)
        CType(Me.dgvScheduleDamperActuator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpRetrofit.ResumeLayout(False)
        CType(Me.dgvScheduleRetrofit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSelectCustomAttributes As System.Windows.Forms.Button
    Friend WithEvents optShowCustom As System.Windows.Forms.RadioButton
    Friend WithEvents optShowPriceAndNotes As System.Windows.Forms.RadioButton
    Friend WithEvents optShowValveSelection As System.Windows.Forms.RadioButton
    Friend WithEvents tcSchedules As System.Windows.Forms.TabControl
    Friend WithEvents tpWater As System.Windows.Forms.TabPage
    Friend WithEvents dgvScheduleWater As DalvirixDataGridView
    Friend WithEvents tpSteam As System.Windows.Forms.TabPage
    Friend WithEvents dgvScheduleSteam As DalvirixDataGridView
    Friend WithEvents tpPressureIndependent As System.Windows.Forms.TabPage
    Friend WithEvents dgvSchedulePressureIndependent As DalvirixDataGridView
    Friend WithEvents txtApplicationTotal As System.Windows.Forms.TextBox
    Friend WithEvents lblApplicationTotal As System.Windows.Forms.Label
    Friend WithEvents txtGrandTotal As System.Windows.Forms.TextBox
    Friend WithEvents lblGrandTotal As System.Windows.Forms.Label
    Friend WithEvents tpDamperActuator As System.Windows.Forms.TabPage
    Friend WithEvents tpRetrofit As System.Windows.Forms.TabPage
    Friend WithEvents dgvScheduleDamperActuator As DalvirixDataGridView
    Friend WithEvents dgvScheduleRetrofit As DalvirixDataGridView

End Class
