Partial Public Class frmDsPartPropertiesSensor
    Inherits frmDsPartProperties

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents grpCustomProperties As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowLoopPowered As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowResistor3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowResistor2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowResistor1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowOnlyTerminals As System.Windows.Forms.CheckBox
    Friend WithEvents grpPowerConnections1 As System.Windows.Forms.GroupBox
    Friend WithEvents uctPowerConnections1 As Aldenor.Applications.DesignerSuite.uctDsPartPropertiesPowerConnections
    Friend WithEvents grpPowerConnections2 As System.Windows.Forms.GroupBox
    Friend WithEvents uctPowerConnections2 As Aldenor.Applications.DesignerSuite.uctDsPartPropertiesPowerConnections
    Friend WithEvents cbxRelayConfig2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbxRelayConfig1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblRelayConfig2 As System.Windows.Forms.Label
    Friend WithEvents lblRelayConfig1 As System.Windows.Forms.Label
    Friend WithEvents uctIoPoint As Global.Aldenor.Applications.DesignerSuite.uctPartPropertiesIoPoint

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpCustomProperties = New System.Windows.Forms.GroupBox
        Me.chkShowLoopPowered = New System.Windows.Forms.CheckBox
        Me.chkShowResistor3 = New System.Windows.Forms.CheckBox
        Me.chkShowResistor2 = New System.Windows.Forms.CheckBox
        Me.chkShowResistor1 = New System.Windows.Forms.CheckBox
        Me.chkShowOnlyTerminals = New System.Windows.Forms.CheckBox
        Me.uctPowerConnections1 = New Aldenor.Applications.DesignerSuite.uctDsPartPropertiesPowerConnections
        Me.grpPowerConnections1 = New System.Windows.Forms.GroupBox
        Me.uctIoPoint = New Aldenor.Applications.DesignerSuite.uctPartPropertiesIoPoint
        Me.grpPowerConnections2 = New System.Windows.Forms.GroupBox
        Me.uctPowerConnections2 = New Aldenor.Applications.DesignerSuite.uctDsPartPropertiesPowerConnections
        Me.lblRelayConfig1 = New System.Windows.Forms.Label
        Me.lblRelayConfig2 = New System.Windows.Forms.Label
        Me.cbxRelayConfig1 = New System.Windows.Forms.ComboBox
        Me.cbxRelayConfig2 = New System.Windows.Forms.ComboBox
        Me.tabPartInformation.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tabTerminals.SuspendLayout()
        Me.grpPowerConnections1.SuspendLayout()
        Me.grpPowerConnections2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabPartInformation
        '
        Me.tabPartInformation.Controls.Add(Me.grpCustomProperties)
        Me.tabPartInformation.Size = New System.Drawing.Size(520, 422)
        Me.tabPartInformation.Controls.SetChildIndex(Me.grpCustomProperties, 0)
        '
        'TabControl1
        '
        Me.TabControl1.Size = New System.Drawing.Size(528, 448)
        '
        'tabTerminals
        '
        Me.tabTerminals.Controls.Add(Me.cbxRelayConfig2)
        Me.tabTerminals.Controls.Add(Me.cbxRelayConfig1)
        Me.tabTerminals.Controls.Add(Me.lblRelayConfig2)
        Me.tabTerminals.Controls.Add(Me.lblRelayConfig1)
        Me.tabTerminals.Controls.Add(Me.grpPowerConnections2)
        Me.tabTerminals.Controls.Add(Me.grpPowerConnections1)
        Me.tabTerminals.Controls.Add(Me.chkShowLoopPowered)
        Me.tabTerminals.Controls.Add(Me.chkShowResistor3)
        Me.tabTerminals.Controls.Add(Me.chkShowResistor2)
        Me.tabTerminals.Controls.Add(Me.chkShowResistor1)
        Me.tabTerminals.Controls.Add(Me.chkShowOnlyTerminals)
        Me.tabTerminals.Controls.Add(Me.uctIoPoint)
        Me.tabTerminals.Size = New System.Drawing.Size(520, 422)
        Me.tabTerminals.Text = "Power and I/O"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(384, 464)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(464, 464)
        '
        'grpCustomProperties
        '
        Me.grpCustomProperties.Location = New System.Drawing.Point(8, 312)
        Me.grpCustomProperties.Name = "grpCustomProperties"
        Me.grpCustomProperties.Size = New System.Drawing.Size(504, 98)
        Me.grpCustomProperties.TabIndex = 32
        Me.grpCustomProperties.TabStop = False
        Me.grpCustomProperties.Visible = False
        '
        'chkShowLoopPowered
        '
        Me.chkShowLoopPowered.Location = New System.Drawing.Point(16, 16)
        Me.chkShowLoopPowered.Name = "chkShowLoopPowered"
        Me.chkShowLoopPowered.Size = New System.Drawing.Size(240, 16)
        Me.chkShowLoopPowered.TabIndex = 31
        Me.chkShowLoopPowered.Text = "Show as Loop Powered"
        '
        'chkShowResistor3
        '
        Me.chkShowResistor3.Location = New System.Drawing.Point(16, 88)
        Me.chkShowResistor3.Name = "chkShowResistor3"
        Me.chkShowResistor3.Size = New System.Drawing.Size(216, 16)
        Me.chkShowResistor3.TabIndex = 21
        Me.chkShowResistor3.Text = "Show Resistor on Auxilliary I/O Point"
        '
        'chkShowResistor2
        '
        Me.chkShowResistor2.Location = New System.Drawing.Point(16, 72)
        Me.chkShowResistor2.Name = "chkShowResistor2"
        Me.chkShowResistor2.Size = New System.Drawing.Size(216, 16)
        Me.chkShowResistor2.TabIndex = 20
        Me.chkShowResistor2.Text = "Show Resistor on Secondary I/O Point"
        '
        'chkShowResistor1
        '
        Me.chkShowResistor1.Location = New System.Drawing.Point(16, 56)
        Me.chkShowResistor1.Name = "chkShowResistor1"
        Me.chkShowResistor1.Size = New System.Drawing.Size(216, 16)
        Me.chkShowResistor1.TabIndex = 19
        Me.chkShowResistor1.Text = "Show Resistor on Primary I/O Point"
        '
        'chkShowOnlyTerminals
        '
        Me.chkShowOnlyTerminals.Location = New System.Drawing.Point(16, 32)
        Me.chkShowOnlyTerminals.Name = "chkShowOnlyTerminals"
        Me.chkShowOnlyTerminals.Size = New System.Drawing.Size(240, 16)
        Me.chkShowOnlyTerminals.TabIndex = 18
        Me.chkShowOnlyTerminals.Text = "Show Only Terminals (hide I/O and wiring)"
        '
        'uctPowerConnections1
        '
        Me.uctPowerConnections1.Location = New System.Drawing.Point(8, 16)
        Me.uctPowerConnections1.Name = "uctPowerConnections1"
        Me.uctPowerConnections1.PartPropertiesForm = Nothing
        Me.uctPowerConnections1.Shape = Nothing
        Me.uctPowerConnections1.Size = New System.Drawing.Size(296, 68)
        Me.uctPowerConnections1.TabIndex = 47
        '
        'grpPowerConnections1
        '
        Me.grpPowerConnections1.Controls.Add(Me.uctPowerConnections1)
        Me.grpPowerConnections1.Location = New System.Drawing.Point(200, 120)
        Me.grpPowerConnections1.Name = "grpPowerConnections1"
        Me.grpPowerConnections1.Size = New System.Drawing.Size(312, 88)
        Me.grpPowerConnections1.TabIndex = 48
        Me.grpPowerConnections1.TabStop = False
        Me.grpPowerConnections1.Text = "Power Connections"
        '
        'uctIoPoint
        '
        Me.uctIoPoint.Location = New System.Drawing.Point(216, 8)
        Me.uctIoPoint.Name = "uctIoPoint"
        Me.uctIoPoint.PartPropertiesForm = Nothing
        Me.uctIoPoint.PointType = Nothing
        Me.uctIoPoint.Shape = Nothing
        Me.uctIoPoint.Size = New System.Drawing.Size(296, 104)
        Me.uctIoPoint.TabIndex = 49
        '
        'grpPowerConnections2
        '
        Me.grpPowerConnections2.Controls.Add(Me.uctPowerConnections2)
        Me.grpPowerConnections2.Location = New System.Drawing.Point(200, 225)
        Me.grpPowerConnections2.Name = "grpPowerConnections2"
        Me.grpPowerConnections2.Size = New System.Drawing.Size(312, 88)
        Me.grpPowerConnections2.TabIndex = 50
        Me.grpPowerConnections2.TabStop = False
        Me.grpPowerConnections2.Text = "Secondary Power Connections"
        Me.grpPowerConnections2.Visible = False
        '
        'uctPowerConnections2
        '
        Me.uctPowerConnections2.Location = New System.Drawing.Point(8, 16)
        Me.uctPowerConnections2.Name = "uctPowerConnections2"
        Me.uctPowerConnections2.PartPropertiesForm = Nothing
        Me.uctPowerConnections2.Shape = Nothing
        Me.uctPowerConnections2.Size = New System.Drawing.Size(296, 68)
        Me.uctPowerConnections2.TabIndex = 47
        '
        'lblRelayConfig1
        '
        Me.lblRelayConfig1.AutoSize = True
        Me.lblRelayConfig1.Location = New System.Drawing.Point(7, 133)
        Me.lblRelayConfig1.Name = "lblRelayConfig1"
        Me.lblRelayConfig1.Size = New System.Drawing.Size(46, 13)
        Me.lblRelayConfig1.TabIndex = 51
        Me.lblRelayConfig1.Text = "Relay 1:"
        '
        'lblRelayConfig2
        '
        Me.lblRelayConfig2.AutoSize = True
        Me.lblRelayConfig2.Location = New System.Drawing.Point(7, 160)
        Me.lblRelayConfig2.Name = "lblRelayConfig2"
        Me.lblRelayConfig2.Size = New System.Drawing.Size(46, 13)
        Me.lblRelayConfig2.TabIndex = 52
        Me.lblRelayConfig2.Text = "Relay 2:"
        '
        'cbxRelayConfig1
        '
        Me.cbxRelayConfig1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxRelayConfig1.FormattingEnabled = True
        Me.cbxRelayConfig1.Location = New System.Drawing.Point(55, 130)
        Me.cbxRelayConfig1.Name = "cbxRelayConfig1"
        Me.cbxRelayConfig1.Size = New System.Drawing.Size(128, 21)
        Me.cbxRelayConfig1.TabIndex = 53
        '
        'cbxRelayConfig2
        '
        Me.cbxRelayConfig2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxRelayConfig2.FormattingEnabled = True
        Me.cbxRelayConfig2.Location = New System.Drawing.Point(55, 157)
        Me.cbxRelayConfig2.Name = "cbxRelayConfig2"
        Me.cbxRelayConfig2.Size = New System.Drawing.Size(128, 21)
        Me.cbxRelayConfig2.TabIndex = 54
        '
        'frmDsPartPropertiesSensor
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(546, 496)
        Me.Name = "frmDsPartPropertiesSensor"
        Me.Text = "Sensor/Transmitter Part Properties"
        Me.tabPartInformation.ResumeLayout(False)
        Me.tabPartInformation.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.tabTerminals.ResumeLayout(False)
        Me.tabTerminals.PerformLayout()
        Me.grpPowerConnections1.ResumeLayout(False)
        Me.grpPowerConnections2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
