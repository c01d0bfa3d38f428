Namespace Node.Devices.Niagara
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctUncBuses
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
        Me.chkBacnetIp = New System.Windows.Forms.CheckBox
        Me.chkBacnetEthernet = New System.Windows.Forms.CheckBox
        Me.cbxCom1 = New System.Windows.Forms.ComboBox
        Me.btnApplyChanges = New System.Windows.Forms.Button
        Me.chkLonWorks = New System.Windows.Forms.CheckBox
        Me.chkModbusEthernetTcp = New System.Windows.Forms.CheckBox
        Me.chkModem = New System.Windows.Forms.CheckBox
        Me.lblCom1 = New System.Windows.Forms.Label
        Me.lblDescription1 = New System.Windows.Forms.Label
        Me.grpShowBuses = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbxPortConfiguration = New System.Windows.Forms.ComboBox
        Me.grpPorts = New System.Windows.Forms.GroupBox
        Me.cbxCom7 = New System.Windows.Forms.ComboBox
        Me.lblCom7 = New System.Windows.Forms.Label
        Me.lblDescription7 = New System.Windows.Forms.Label
        Me.cbxCom6 = New System.Windows.Forms.ComboBox
        Me.lblCom6 = New System.Windows.Forms.Label
        Me.lblDescription6 = New System.Windows.Forms.Label
        Me.cbxCom5 = New System.Windows.Forms.ComboBox
        Me.lblCom5 = New System.Windows.Forms.Label
        Me.lblDescription5 = New System.Windows.Forms.Label
        Me.cbxCom4 = New System.Windows.Forms.ComboBox
        Me.lblCom4 = New System.Windows.Forms.Label
        Me.lblDescription4 = New System.Windows.Forms.Label
        Me.cbxCom3 = New System.Windows.Forms.ComboBox
        Me.lblCom3 = New System.Windows.Forms.Label
        Me.lblDescription3 = New System.Windows.Forms.Label
        Me.cbxCom2 = New System.Windows.Forms.ComboBox
        Me.lblCom2 = New System.Windows.Forms.Label
        Me.lblDescription2 = New System.Windows.Forms.Label
        Me.grpShowBuses.SuspendLayout()
        Me.grpPorts.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkBacnetIp
        '
        Me.chkBacnetIp.AutoSize = True
        Me.chkBacnetIp.Location = New System.Drawing.Point(6, 65)
        Me.chkBacnetIp.Name = "chkBacnetIp"
        Me.chkBacnetIp.Size = New System.Drawing.Size(75, 17)
        Me.chkBacnetIp.TabIndex = 0
        Me.chkBacnetIp.Text = "BACnet IP"
        Me.chkBacnetIp.UseVisualStyleBackColor = True
        '
        'chkBacnetEthernet
        '
        Me.chkBacnetEthernet.AutoSize = True
        Me.chkBacnetEthernet.Location = New System.Drawing.Point(6, 88)
        Me.chkBacnetEthernet.Name = "chkBacnetEthernet"
        Me.chkBacnetEthernet.Size = New System.Drawing.Size(105, 17)
        Me.chkBacnetEthernet.TabIndex = 1
        Me.chkBacnetEthernet.Text = "BACnet Ethernet"
        Me.chkBacnetEthernet.UseVisualStyleBackColor = True
        '
        'cbxCom1
        '
        Me.cbxCom1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCom1.FormattingEnabled = True
        Me.cbxCom1.Location = New System.Drawing.Point(57, 19)
        Me.cbxCom1.Name = "cbxCom1"
        Me.cbxCom1.Size = New System.Drawing.Size(158, 21)
        Me.cbxCom1.TabIndex = 4
        '
        'btnApplyChanges
        '
        Me.btnApplyChanges.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnApplyChanges.Location = New System.Drawing.Point(3, 422)
        Me.btnApplyChanges.Name = "btnApplyChanges"
        Me.btnApplyChanges.Size = New System.Drawing.Size(90, 23)
        Me.btnApplyChanges.TabIndex = 5
        Me.btnApplyChanges.Text = "Apply Changes"
        Me.btnApplyChanges.UseVisualStyleBackColor = True
        '
        'chkLonWorks
        '
        Me.chkLonWorks.AutoSize = True
        Me.chkLonWorks.Location = New System.Drawing.Point(6, 42)
        Me.chkLonWorks.Name = "chkLonWorks"
        Me.chkLonWorks.Size = New System.Drawing.Size(75, 17)
        Me.chkLonWorks.TabIndex = 7
        Me.chkLonWorks.Text = "LonWorks"
        Me.chkLonWorks.UseVisualStyleBackColor = True
        '
        'chkModbusEthernetTcp
        '
        Me.chkModbusEthernetTcp.AutoSize = True
        Me.chkModbusEthernetTcp.Location = New System.Drawing.Point(6, 111)
        Me.chkModbusEthernetTcp.Name = "chkModbusEthernetTcp"
        Me.chkModbusEthernetTcp.Size = New System.Drawing.Size(131, 17)
        Me.chkModbusEthernetTcp.TabIndex = 8
        Me.chkModbusEthernetTcp.Text = "Modbus Ethernet TCP"
        Me.chkModbusEthernetTcp.UseVisualStyleBackColor = True
        '
        'chkModem
        '
        Me.chkModem.AutoSize = True
        Me.chkModem.Location = New System.Drawing.Point(6, 19)
        Me.chkModem.Name = "chkModem"
        Me.chkModem.Size = New System.Drawing.Size(61, 17)
        Me.chkModem.TabIndex = 9
        Me.chkModem.Text = "Modem"
        Me.chkModem.UseVisualStyleBackColor = True
        '
        'lblCom1
        '
        Me.lblCom1.AutoSize = True
        Me.lblCom1.Location = New System.Drawing.Point(14, 22)
        Me.lblCom1.Name = "lblCom1"
        Me.lblCom1.Size = New System.Drawing.Size(37, 13)
        Me.lblCom1.TabIndex = 10
        Me.lblCom1.Text = "COM1"
        '
        'lblDescription1
        '
        Me.lblDescription1.AutoSize = True
        Me.lblDescription1.Location = New System.Drawing.Point(221, 22)
        Me.lblDescription1.Name = "lblDescription1"
        Me.lblDescription1.Size = New System.Drawing.Size(66, 13)
        Me.lblDescription1.TabIndex = 11
        Me.lblDescription1.Text = "Description1"
        '
        'grpShowBuses
        '
        Me.grpShowBuses.Controls.Add(Me.chkModem)
        Me.grpShowBuses.Controls.Add(Me.chkBacnetIp)
        Me.grpShowBuses.Controls.Add(Me.chkBacnetEthernet)
        Me.grpShowBuses.Controls.Add(Me.chkLonWorks)
        Me.grpShowBuses.Controls.Add(Me.chkModbusEthernetTcp)
        Me.grpShowBuses.Location = New System.Drawing.Point(9, 57)
        Me.grpShowBuses.Name = "grpShowBuses"
        Me.grpShowBuses.Size = New System.Drawing.Size(238, 138)
        Me.grpShowBuses.TabIndex = 12
        Me.grpShowBuses.TabStop = False
        Me.grpShowBuses.Text = "Show Buses For:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(154, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Port Configuration and Options:"
        '
        'cbxPortConfiguration
        '
        Me.cbxPortConfiguration.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxPortConfiguration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPortConfiguration.FormattingEnabled = True
        Me.cbxPortConfiguration.Location = New System.Drawing.Point(9, 30)
        Me.cbxPortConfiguration.Name = "cbxPortConfiguration"
        Me.cbxPortConfiguration.Size = New System.Drawing.Size(462, 21)
        Me.cbxPortConfiguration.TabIndex = 13
        '
        'grpPorts
        '
        Me.grpPorts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPorts.Controls.Add(Me.cbxCom7)
        Me.grpPorts.Controls.Add(Me.lblCom7)
        Me.grpPorts.Controls.Add(Me.lblDescription7)
        Me.grpPorts.Controls.Add(Me.cbxCom6)
        Me.grpPorts.Controls.Add(Me.lblCom6)
        Me.grpPorts.Controls.Add(Me.lblDescription6)
        Me.grpPorts.Controls.Add(Me.cbxCom5)
        Me.grpPorts.Controls.Add(Me.lblCom5)
        Me.grpPorts.Controls.Add(Me.lblDescription5)
        Me.grpPorts.Controls.Add(Me.cbxCom4)
        Me.grpPorts.Controls.Add(Me.lblCom4)
        Me.grpPorts.Controls.Add(Me.lblDescription4)
        Me.grpPorts.Controls.Add(Me.cbxCom3)
        Me.grpPorts.Controls.Add(Me.lblCom3)
        Me.grpPorts.Controls.Add(Me.lblDescription3)
        Me.grpPorts.Controls.Add(Me.cbxCom2)
        Me.grpPorts.Controls.Add(Me.lblCom2)
        Me.grpPorts.Controls.Add(Me.lblDescription2)
        Me.grpPorts.Controls.Add(Me.cbxCom1)
        Me.grpPorts.Controls.Add(Me.lblCom1)
        Me.grpPorts.Controls.Add(Me.lblDescription1)
        Me.grpPorts.Location = New System.Drawing.Point(9, 201)
        Me.grpPorts.Name = "grpPorts"
        Me.grpPorts.Size = New System.Drawing.Size(494, 215)
        Me.grpPorts.TabIndex = 15
        Me.grpPorts.TabStop = False
        Me.grpPorts.Text = "Ports"
        '
        'cbxCom7
        '
        Me.cbxCom7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCom7.FormattingEnabled = True
        Me.cbxCom7.Location = New System.Drawing.Point(57, 181)
        Me.cbxCom7.Name = "cbxCom7"
        Me.cbxCom7.Size = New System.Drawing.Size(158, 21)
        Me.cbxCom7.TabIndex = 27
        '
        'lblCom7
        '
        Me.lblCom7.AutoSize = True
        Me.lblCom7.Location = New System.Drawing.Point(14, 184)
        Me.lblCom7.Name = "lblCom7"
        Me.lblCom7.Size = New System.Drawing.Size(37, 13)
        Me.lblCom7.TabIndex = 28
        Me.lblCom7.Text = "COM7"
        '
        'lblDescription7
        '
        Me.lblDescription7.AutoSize = True
        Me.lblDescription7.Location = New System.Drawing.Point(221, 184)
        Me.lblDescription7.Name = "lblDescription7"
        Me.lblDescription7.Size = New System.Drawing.Size(66, 13)
        Me.lblDescription7.TabIndex = 29
        Me.lblDescription7.Text = "Description7"
        '
        'cbxCom6
        '
        Me.cbxCom6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCom6.FormattingEnabled = True
        Me.cbxCom6.Location = New System.Drawing.Point(57, 154)
        Me.cbxCom6.Name = "cbxCom6"
        Me.cbxCom6.Size = New System.Drawing.Size(158, 21)
        Me.cbxCom6.TabIndex = 24
        '
        'lblCom6
        '
        Me.lblCom6.AutoSize = True
        Me.lblCom6.Location = New System.Drawing.Point(14, 157)
        Me.lblCom6.Name = "lblCom6"
        Me.lblCom6.Size = New System.Drawing.Size(37, 13)
        Me.lblCom6.TabIndex = 25
        Me.lblCom6.Text = "COM6"
        '
        'lblDescription6
        '
        Me.lblDescription6.AutoSize = True
        Me.lblDescription6.Location = New System.Drawing.Point(221, 157)
        Me.lblDescription6.Name = "lblDescription6"
        Me.lblDescription6.Size = New System.Drawing.Size(66, 13)
        Me.lblDescription6.TabIndex = 26
        Me.lblDescription6.Text = "Description6"
        '
        'cbxCom5
        '
        Me.cbxCom5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCom5.FormattingEnabled = True
        Me.cbxCom5.Location = New System.Drawing.Point(57, 127)
        Me.cbxCom5.Name = "cbxCom5"
        Me.cbxCom5.Size = New System.Drawing.Size(158, 21)
        Me.cbxCom5.TabIndex = 21
        '
        'lblCom5
        '
        Me.lblCom5.AutoSize = True
        Me.lblCom5.Location = New System.Drawing.Point(14, 130)
        Me.lblCom5.Name = "lblCom5"
        Me.lblCom5.Size = New System.Drawing.Size(37, 13)
        Me.lblCom5.TabIndex = 22
        Me.lblCom5.Text = "COM5"
        '
        'lblDescription5
        '
        Me.lblDescription5.AutoSize = True
        Me.lblDescription5.Location = New System.Drawing.Point(221, 130)
        Me.lblDescription5.Name = "lblDescription5"
        Me.lblDescription5.Size = New System.Drawing.Size(66, 13)
        Me.lblDescription5.TabIndex = 23
        Me.lblDescription5.Text = "Description5"
        '
        'cbxCom4
        '
        Me.cbxCom4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCom4.FormattingEnabled = True
        Me.cbxCom4.Location = New System.Drawing.Point(57, 100)
        Me.cbxCom4.Name = "cbxCom4"
        Me.cbxCom4.Size = New System.Drawing.Size(158, 21)
        Me.cbxCom4.TabIndex = 18
        '
        'lblCom4
        '
        Me.lblCom4.AutoSize = True
        Me.lblCom4.Location = New System.Drawing.Point(14, 103)
        Me.lblCom4.Name = "lblCom4"
        Me.lblCom4.Size = New System.Drawing.Size(37, 13)
        Me.lblCom4.TabIndex = 19
        Me.lblCom4.Text = "COM4"
        '
        'lblDescription4
        '
        Me.lblDescription4.AutoSize = True
        Me.lblDescription4.Location = New System.Drawing.Point(221, 103)
        Me.lblDescription4.Name = "lblDescription4"
        Me.lblDescription4.Size = New System.Drawing.Size(66, 13)
        Me.lblDescription4.TabIndex = 20
        Me.lblDescription4.Text = "Description4"
        '
        'cbxCom3
        '
        Me.cbxCom3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCom3.FormattingEnabled = True
        Me.cbxCom3.Location = New System.Drawing.Point(57, 73)
        Me.cbxCom3.Name = "cbxCom3"
        Me.cbxCom3.Size = New System.Drawing.Size(158, 21)
        Me.cbxCom3.TabIndex = 15
        '
        'lblCom3
        '
        Me.lblCom3.AutoSize = True
        Me.lblCom3.Location = New System.Drawing.Point(14, 76)
        Me.lblCom3.Name = "lblCom3"
        Me.lblCom3.Size = New System.Drawing.Size(37, 13)
        Me.lblCom3.TabIndex = 16
        Me.lblCom3.Text = "COM3"
        '
        'lblDescription3
        '
        Me.lblDescription3.AutoSize = True
        Me.lblDescription3.Location = New System.Drawing.Point(221, 76)
        Me.lblDescription3.Name = "lblDescription3"
        Me.lblDescription3.Size = New System.Drawing.Size(66, 13)
        Me.lblDescription3.TabIndex = 17
        Me.lblDescription3.Text = "Description3"
        '
        'cbxCom2
        '
        Me.cbxCom2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCom2.FormattingEnabled = True
        Me.cbxCom2.Location = New System.Drawing.Point(57, 46)
        Me.cbxCom2.Name = "cbxCom2"
        Me.cbxCom2.Size = New System.Drawing.Size(158, 21)
        Me.cbxCom2.TabIndex = 12
        '
        'lblCom2
        '
        Me.lblCom2.AutoSize = True
        Me.lblCom2.Location = New System.Drawing.Point(14, 49)
        Me.lblCom2.Name = "lblCom2"
        Me.lblCom2.Size = New System.Drawing.Size(37, 13)
        Me.lblCom2.TabIndex = 13
        Me.lblCom2.Text = "COM2"
        '
        'lblDescription2
        '
        Me.lblDescription2.AutoSize = True
        Me.lblDescription2.Location = New System.Drawing.Point(221, 49)
        Me.lblDescription2.Name = "lblDescription2"
        Me.lblDescription2.Size = New System.Drawing.Size(66, 13)
        Me.lblDescription2.TabIndex = 14
        Me.lblDescription2.Text = "Description2"
        '
        'VeltaLiaTabPageUctUncBuses
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpPorts)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbxPortConfiguration)
        Me.Controls.Add(Me.grpShowBuses)
        Me.Controls.Add(Me.btnApplyChanges)
        Me.Name = "VeltaLiaTabPageUctUncBuses"
        Me.Size = New System.Drawing.Size(518, 448)
        Me.grpShowBuses.ResumeLayout(False)
        Me.grpShowBuses.PerformLayout()
        Me.grpPorts.ResumeLayout(False)
        Me.grpPorts.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkBacnetIp As System.Windows.Forms.CheckBox
    Friend WithEvents chkBacnetEthernet As System.Windows.Forms.CheckBox
    Friend WithEvents cbxCom1 As System.Windows.Forms.ComboBox
    Friend WithEvents btnApplyChanges As System.Windows.Forms.Button
    Friend WithEvents chkLonWorks As System.Windows.Forms.CheckBox
    Friend WithEvents chkModbusEthernetTcp As System.Windows.Forms.CheckBox
    Friend WithEvents chkModem As System.Windows.Forms.CheckBox
    Friend WithEvents lblCom1 As System.Windows.Forms.Label
    Friend WithEvents lblDescription1 As System.Windows.Forms.Label
    Friend WithEvents grpShowBuses As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxPortConfiguration As System.Windows.Forms.ComboBox
    Friend WithEvents grpPorts As System.Windows.Forms.GroupBox
    Friend WithEvents cbxCom2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblCom2 As System.Windows.Forms.Label
    Friend WithEvents lblDescription2 As System.Windows.Forms.Label
    Friend WithEvents cbxCom7 As System.Windows.Forms.ComboBox
    Friend WithEvents lblCom7 As System.Windows.Forms.Label
    Friend WithEvents lblDescription7 As System.Windows.Forms.Label
    Friend WithEvents cbxCom6 As System.Windows.Forms.ComboBox
    Friend WithEvents lblCom6 As System.Windows.Forms.Label
    Friend WithEvents lblDescription6 As System.Windows.Forms.Label
    Friend WithEvents cbxCom5 As System.Windows.Forms.ComboBox
    Friend WithEvents lblCom5 As System.Windows.Forms.Label
    Friend WithEvents lblDescription5 As System.Windows.Forms.Label
    Friend WithEvents cbxCom4 As System.Windows.Forms.ComboBox
    Friend WithEvents lblCom4 As System.Windows.Forms.Label
    Friend WithEvents lblDescription4 As System.Windows.Forms.Label
    Friend WithEvents cbxCom3 As System.Windows.Forms.ComboBox
    Friend WithEvents lblCom3 As System.Windows.Forms.Label
    Friend WithEvents lblDescription3 As System.Windows.Forms.Label

End Class
End Namespace
