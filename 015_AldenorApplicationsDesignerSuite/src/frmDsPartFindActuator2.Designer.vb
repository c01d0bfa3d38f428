Option Strict Off
Option Explicit On

Partial Class frmDsPartFindActuator2
	Inherits Aldenor.Applications.DesignerSuite.frmDsPartFind
	
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents cbxType As System.Windows.Forms.ComboBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents cbxSignal As System.Windows.Forms.ComboBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents cbxAuxSwitches As System.Windows.Forms.ComboBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents cbxPositionFeedback As System.Windows.Forms.ComboBox
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents cbxStrokeMovement As System.Windows.Forms.ComboBox
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents chkHasFailSafe As System.Windows.Forms.CheckBox
	Friend WithEvents chkHasFeedback As System.Windows.Forms.CheckBox
	Friend WithEvents chkHasPositioner As System.Windows.Forms.CheckBox
	Friend WithEvents chkIsDoubleActing As System.Windows.Forms.CheckBox
	Friend WithEvents optDeviceValve As System.Windows.Forms.RadioButton
	Friend WithEvents optDeviceDamper As System.Windows.Forms.RadioButton
	Friend WithEvents cbxSignalSubType As System.Windows.Forms.ComboBox
	Friend WithEvents cbxPowerSource As System.Windows.Forms.ComboBox
	Friend WithEvents cbxSubType As System.Windows.Forms.ComboBox
	Friend WithEvents cbxProductLine As System.Windows.Forms.ComboBox
	Friend WithEvents lblProductLine As System.Windows.Forms.Label

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.chkIsDoubleActing = New System.Windows.Forms.CheckBox()
        Me.chkHasPositioner = New System.Windows.Forms.CheckBox()
        Me.chkHasFeedback = New System.Windows.Forms.CheckBox()
        Me.chkHasFailSafe = New System.Windows.Forms.CheckBox()
        Me.cbxPositionFeedback = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cbxStrokeMovement = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbxAuxSwitches = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbxSignalSubType = New System.Windows.Forms.ComboBox()
        Me.cbxSignal = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbxPowerSource = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbxSubType = New System.Windows.Forms.ComboBox()
        Me.cbxType = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.optDeviceDamper = New System.Windows.Forms.RadioButton()
        Me.optDeviceValve = New System.Windows.Forms.RadioButton()
        Me.cbxProductLine = New System.Windows.Forms.ComboBox()
        Me.lblProductLine = New System.Windows.Forms.Label()
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFilters.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgParts
        '
        Me.dgParts.Location = New System.Drawing.Point(8, 256)
        Me.dgParts.Size = New System.Drawing.Size(628, 144)
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(8, 142)
        Me.btnRefresh.Size = New System.Drawing.Size(88, 23)
        '
        'chkAutoRefresh
        '
        Me.chkAutoRefresh.Location = New System.Drawing.Point(8, 120)
        '
        'chkTopParts
        '
        Me.chkTopParts.Location = New System.Drawing.Point(496, 32)
        '
        'chkTestedParts
        '
        Me.chkTestedParts.Location = New System.Drawing.Point(344, 32)
        '
        'grpFilters
        '
        Me.grpFilters.Controls.Add(Me.GroupBox2)
        Me.grpFilters.Controls.Add(Me.chkHasPositioner)
        Me.grpFilters.Controls.Add(Me.chkHasFeedback)
        Me.grpFilters.Controls.Add(Me.cbxSubType)
        Me.grpFilters.Controls.Add(Me.cbxType)
        Me.grpFilters.Controls.Add(Me.chkHasFailSafe)
        Me.grpFilters.Controls.Add(Me.cbxPositionFeedback)
        Me.grpFilters.Controls.Add(Me.Label6)
        Me.grpFilters.Controls.Add(Me.cbxStrokeMovement)
        Me.grpFilters.Controls.Add(Me.Label7)
        Me.grpFilters.Controls.Add(Me.Label2)
        Me.grpFilters.Controls.Add(Me.Label1)
        Me.grpFilters.Controls.Add(Me.cbxAuxSwitches)
        Me.grpFilters.Controls.Add(Me.Label4)
        Me.grpFilters.Controls.Add(Me.cbxSignalSubType)
        Me.grpFilters.Controls.Add(Me.cbxSignal)
        Me.grpFilters.Controls.Add(Me.Label3)
        Me.grpFilters.Controls.Add(Me.chkIsDoubleActing)
        Me.grpFilters.Controls.Add(Me.cbxPowerSource)
        Me.grpFilters.Size = New System.Drawing.Size(573, 176)
        Me.grpFilters.Text = "Actuator Property Filters"
        Me.grpFilters.Controls.SetChildIndex(Me.cbxPowerSource, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.chkIsDoubleActing, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.Label3, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.cbxSignal, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.cbxSignalSubType, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.Label4, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.cbxAuxSwitches, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.Label1, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.Label2, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.Label7, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.cbxStrokeMovement, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.Label6, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.cbxPositionFeedback, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.chkHasFailSafe, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.cbxType, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.cbxSubType, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.chkHasFeedback, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.chkHasPositioner, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.chkAutoRefresh, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.btnRefresh, 0)
        Me.grpFilters.Controls.SetChildIndex(Me.GroupBox2, 0)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(561, 408)
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(476, 408)
        '
        'btnResetFilters
        '
        Me.btnResetFilters.Location = New System.Drawing.Point(382, 408)
        Me.btnResetFilters.Size = New System.Drawing.Size(88, 23)
        '
        'chkIsDoubleActing
        '
        Me.chkIsDoubleActing.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkIsDoubleActing.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkIsDoubleActing.Location = New System.Drawing.Point(435, 144)
        Me.chkIsDoubleActing.Name = "chkIsDoubleActing"
        Me.chkIsDoubleActing.Size = New System.Drawing.Size(128, 24)
        Me.chkIsDoubleActing.TabIndex = 30
        Me.chkIsDoubleActing.Text = "Is Double Acting"
        Me.chkIsDoubleActing.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkHasPositioner
        '
        Me.chkHasPositioner.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkHasPositioner.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkHasPositioner.Location = New System.Drawing.Point(459, 120)
        Me.chkHasPositioner.Name = "chkHasPositioner"
        Me.chkHasPositioner.Size = New System.Drawing.Size(104, 24)
        Me.chkHasPositioner.TabIndex = 29
        Me.chkHasPositioner.Text = "Has Positioner"
        Me.chkHasPositioner.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkHasFeedback
        '
        Me.chkHasFeedback.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkHasFeedback.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkHasFeedback.Location = New System.Drawing.Point(459, 96)
        Me.chkHasFeedback.Name = "chkHasFeedback"
        Me.chkHasFeedback.Size = New System.Drawing.Size(104, 24)
        Me.chkHasFeedback.TabIndex = 28
        Me.chkHasFeedback.Text = "Has Feedback"
        Me.chkHasFeedback.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkHasFailSafe
        '
        Me.chkHasFailSafe.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkHasFailSafe.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkHasFailSafe.Location = New System.Drawing.Point(459, 72)
        Me.chkHasFailSafe.Name = "chkHasFailSafe"
        Me.chkHasFailSafe.Size = New System.Drawing.Size(104, 24)
        Me.chkHasFailSafe.TabIndex = 27
        Me.chkHasFailSafe.Text = "Has Fail Safe"
        Me.chkHasFailSafe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxPositionFeedback
        '
        Me.cbxPositionFeedback.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxPositionFeedback.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPositionFeedback.Location = New System.Drawing.Point(261, 144)
        Me.cbxPositionFeedback.MaxLength = 32
        Me.cbxPositionFeedback.Name = "cbxPositionFeedback"
        Me.cbxPositionFeedback.Size = New System.Drawing.Size(152, 21)
        Me.cbxPositionFeedback.TabIndex = 25
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(157, 144)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(98, 13)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Position Feedback:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxStrokeMovement
        '
        Me.cbxStrokeMovement.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxStrokeMovement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxStrokeMovement.Location = New System.Drawing.Point(261, 120)
        Me.cbxStrokeMovement.MaxLength = 32
        Me.cbxStrokeMovement.Name = "cbxStrokeMovement"
        Me.cbxStrokeMovement.Size = New System.Drawing.Size(152, 21)
        Me.cbxStrokeMovement.TabIndex = 23
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(165, 120)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(94, 13)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "Stroke Movement:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxAuxSwitches
        '
        Me.cbxAuxSwitches.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxAuxSwitches.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxAuxSwitches.Location = New System.Drawing.Point(261, 96)
        Me.cbxAuxSwitches.MaxLength = 32
        Me.cbxAuxSwitches.Name = "cbxAuxSwitches"
        Me.cbxAuxSwitches.Size = New System.Drawing.Size(152, 21)
        Me.cbxAuxSwitches.TabIndex = 21
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(181, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 13)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "Aux Switches:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxSignalSubType
        '
        Me.cbxSignalSubType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxSignalSubType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSignalSubType.Location = New System.Drawing.Point(419, 40)
        Me.cbxSignalSubType.MaxLength = 32
        Me.cbxSignalSubType.Name = "cbxSignalSubType"
        Me.cbxSignalSubType.Size = New System.Drawing.Size(144, 21)
        Me.cbxSignalSubType.TabIndex = 20
        Me.cbxSignalSubType.Visible = False
        '
        'cbxSignal
        '
        Me.cbxSignal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxSignal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSignal.Location = New System.Drawing.Point(261, 40)
        Me.cbxSignal.MaxLength = 32
        Me.cbxSignal.Name = "cbxSignal"
        Me.cbxSignal.Size = New System.Drawing.Size(152, 21)
        Me.cbxSignal.TabIndex = 18
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(221, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Signal:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxPowerSource
        '
        Me.cbxPowerSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxPowerSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPowerSource.Location = New System.Drawing.Point(261, 72)
        Me.cbxPowerSource.MaxLength = 32
        Me.cbxPowerSource.Name = "cbxPowerSource"
        Me.cbxPowerSource.Size = New System.Drawing.Size(152, 21)
        Me.cbxPowerSource.TabIndex = 16
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(181, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 13)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Power Source:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxSubType
        '
        Me.cbxSubType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxSubType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSubType.Location = New System.Drawing.Point(419, 16)
        Me.cbxSubType.MaxLength = 32
        Me.cbxSubType.Name = "cbxSubType"
        Me.cbxSubType.Size = New System.Drawing.Size(144, 21)
        Me.cbxSubType.TabIndex = 15
        Me.cbxSubType.Visible = False
        '
        'cbxType
        '
        Me.cbxType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxType.Location = New System.Drawing.Point(261, 16)
        Me.cbxType.MaxLength = 32
        Me.cbxType.Name = "cbxType"
        Me.cbxType.Size = New System.Drawing.Size(152, 21)
        Me.cbxType.TabIndex = 13
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(181, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Actuator Type:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optDeviceDamper)
        Me.GroupBox2.Controls.Add(Me.optDeviceValve)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 24)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(96, 64)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Actuators For:"
        '
        'optDeviceDamper
        '
        Me.optDeviceDamper.Location = New System.Drawing.Point(8, 40)
        Me.optDeviceDamper.Name = "optDeviceDamper"
        Me.optDeviceDamper.Size = New System.Drawing.Size(72, 16)
        Me.optDeviceDamper.TabIndex = 1
        Me.optDeviceDamper.Text = "Dampers"
        '
        'optDeviceValve
        '
        Me.optDeviceValve.Checked = True
        Me.optDeviceValve.Location = New System.Drawing.Point(8, 16)
        Me.optDeviceValve.Name = "optDeviceValve"
        Me.optDeviceValve.Size = New System.Drawing.Size(56, 24)
        Me.optDeviceValve.TabIndex = 0
        Me.optDeviceValve.TabStop = True
        Me.optDeviceValve.Text = "Valves"
        '
        'cbxProductLine
        '
        Me.cbxProductLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxProductLine.Location = New System.Drawing.Point(472, 6)
        Me.cbxProductLine.MaxLength = 32
        Me.cbxProductLine.Name = "cbxProductLine"
        Me.cbxProductLine.Size = New System.Drawing.Size(160, 21)
        Me.cbxProductLine.TabIndex = 17
        '
        'lblProductLine
        '
        Me.lblProductLine.AutoSize = True
        Me.lblProductLine.Location = New System.Drawing.Point(392, 8)
        Me.lblProductLine.Name = "lblProductLine"
        Me.lblProductLine.Size = New System.Drawing.Size(70, 13)
        Me.lblProductLine.TabIndex = 18
        Me.lblProductLine.Text = "Product Line:"
        Me.lblProductLine.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmDsPartFindActuator2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(644, 438)
        Me.Controls.Add(Me.lblProductLine)
        Me.Controls.Add(Me.cbxProductLine)
        Me.MinimumSize = New System.Drawing.Size(652, 472)
        Me.Name = "frmDsPartFindActuator2"
        Me.Text = "Select an Actuator"
        Me.Controls.SetChildIndex(Me.btnResetFilters, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnOk, 0)
        Me.Controls.SetChildIndex(Me.lblMatchCount, 0)
        Me.Controls.SetChildIndex(Me.btnViewPdf, 0)
        Me.Controls.SetChildIndex(Me.cbxPdfType, 0)
        Me.Controls.SetChildIndex(Me.grpFilters, 0)
        Me.Controls.SetChildIndex(Me.dgParts, 0)
        Me.Controls.SetChildIndex(Me.chkTestedParts, 0)
        Me.Controls.SetChildIndex(Me.chkTopParts, 0)
        Me.Controls.SetChildIndex(Me.cbxProductLine, 0)
        Me.Controls.SetChildIndex(Me.lblProductLine, 0)
        CType(Me.dgParts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFilters.ResumeLayout(False)
        Me.grpFilters.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
