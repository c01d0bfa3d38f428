Namespace UI.Node.Devices.PcNet
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctPcNetBuses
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
        Me.btnApplyChanges = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.nudPortCount = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtPortLabel = New System.Windows.Forms.TextBox
        Me.optShowOneBus = New System.Windows.Forms.RadioButton
        Me.optShowMultipleBuses = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.chkShowWifiBus = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cbxPcNetGatewayType = New System.Windows.Forms.ComboBox
        CType(Me.nudPortCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnApplyChanges
        '
        Me.btnApplyChanges.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnApplyChanges.Location = New System.Drawing.Point(3, 399)
        Me.btnApplyChanges.Name = "btnApplyChanges"
        Me.btnApplyChanges.Size = New System.Drawing.Size(90, 23)
        Me.btnApplyChanges.TabIndex = 5
        Me.btnApplyChanges.Text = "Apply Changes"
        Me.btnApplyChanges.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(117, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Number of Wired Ports:"
        '
        'nudPortCount
        '
        Me.nudPortCount.Location = New System.Drawing.Point(141, 23)
        Me.nudPortCount.Maximum = New Decimal(New Integer() {256, 0, 0, 0})
        Me.nudPortCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudPortCount.Name = "nudPortCount"
        Me.nudPortCount.Size = New System.Drawing.Size(63, 20)
        Me.nudPortCount.TabIndex = 15
        Me.nudPortCount.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Port Name Format:"
        '
        'txtPortLabel
        '
        Me.txtPortLabel.Location = New System.Drawing.Point(119, 49)
        Me.txtPortLabel.Name = "txtPortLabel"
        Me.txtPortLabel.Size = New System.Drawing.Size(116, 20)
        Me.txtPortLabel.TabIndex = 17
        Me.txtPortLabel.Text = "Port [N]"
        '
        'optShowOneBus
        '
        Me.optShowOneBus.AutoSize = True
        Me.optShowOneBus.Checked = True
        Me.optShowOneBus.Location = New System.Drawing.Point(17, 19)
        Me.optShowOneBus.Name = "optShowOneBus"
        Me.optShowOneBus.Size = New System.Drawing.Size(122, 17)
        Me.optShowOneBus.TabIndex = 18
        Me.optShowOneBus.TabStop = True
        Me.optShowOneBus.Text = "One Bus for All Ports"
        Me.optShowOneBus.UseVisualStyleBackColor = True
        '
        'optShowMultipleBuses
        '
        Me.optShowMultipleBuses.AutoSize = True
        Me.optShowMultipleBuses.Location = New System.Drawing.Point(17, 42)
        Me.optShowMultipleBuses.Name = "optShowMultipleBuses"
        Me.optShowMultipleBuses.Size = New System.Drawing.Size(153, 17)
        Me.optShowMultipleBuses.TabIndex = 19
        Me.optShowMultipleBuses.Text = "Separate Bus for each Port"
        Me.optShowMultipleBuses.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optShowOneBus)
        Me.GroupBox1.Controls.Add(Me.optShowMultipleBuses)
        Me.GroupBox1.Location = New System.Drawing.Point(18, 83)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(186, 72)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Show Ports As"
        '
        'chkShowWifiBus
        '
        Me.chkShowWifiBus.AutoSize = True
        Me.chkShowWifiBus.Location = New System.Drawing.Point(21, 24)
        Me.chkShowWifiBus.Name = "chkShowWifiBus"
        Me.chkShowWifiBus.Size = New System.Drawing.Size(144, 17)
        Me.chkShowWifiBus.TabIndex = 21
        Me.chkShowWifiBus.Text = "Show Wi-Fi Ethernet Bus"
        Me.chkShowWifiBus.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkShowWifiBus)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 39)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(333, 55)
        Me.GroupBox2.TabIndex = 22
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Wi-Fi Ethernet"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.nudPortCount)
        Me.GroupBox3.Controls.Add(Me.GroupBox1)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.txtPortLabel)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 109)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(333, 164)
        Me.GroupBox3.TabIndex = 23
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Wired Ethernet Ports"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(239, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 13)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "(e.g. ""Port [N]"")"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 13)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Device Type:"
        '
        'cbxPcNetGatewayType
        '
        Me.cbxPcNetGatewayType.FormattingEnabled = True
        Me.cbxPcNetGatewayType.Location = New System.Drawing.Point(80, 6)
        Me.cbxPcNetGatewayType.Name = "cbxPcNetGatewayType"
        Me.cbxPcNetGatewayType.Size = New System.Drawing.Size(121, 21)
        Me.cbxPcNetGatewayType.TabIndex = 25
        '
        'VeltaLiaTabPageUctPcNetBuses
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cbxPcNetGatewayType)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btnApplyChanges)
        Me.Name = "VeltaLiaTabPageUctPcNetBuses"
        Me.Size = New System.Drawing.Size(508, 425)
        CType(Me.nudPortCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnApplyChanges As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nudPortCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPortLabel As System.Windows.Forms.TextBox
    Friend WithEvents optShowOneBus As System.Windows.Forms.RadioButton
    Friend WithEvents optShowMultipleBuses As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowWifiBus As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbxPcNetGatewayType As System.Windows.Forms.ComboBox

End Class
End Namespace
