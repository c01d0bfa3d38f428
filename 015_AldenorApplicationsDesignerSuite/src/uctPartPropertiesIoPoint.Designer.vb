Partial Class uctPartPropertiesIoPoint
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cbxSignalType As System.Windows.Forms.ComboBox
    Friend WithEvents lblSignalType As System.Windows.Forms.Label
    Friend WithEvents cbxPointP2 As System.Windows.Forms.ComboBox
    Friend WithEvents cbxPointP1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblPointP1P2 As System.Windows.Forms.Label
    Friend WithEvents cbxDevice As System.Windows.Forms.ComboBox
    Friend WithEvents lblDevice As System.Windows.Forms.Label
    Friend WithEvents cbxSoftwareTag As System.Windows.Forms.ComboBox
    Friend WithEvents lblSoftwareTag As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cbxSignalType = New System.Windows.Forms.ComboBox
        Me.lblSignalType = New System.Windows.Forms.Label
        Me.cbxPointP2 = New System.Windows.Forms.ComboBox
        Me.cbxPointP1 = New System.Windows.Forms.ComboBox
        Me.lblPointP1P2 = New System.Windows.Forms.Label
        Me.cbxDevice = New System.Windows.Forms.ComboBox
        Me.lblDevice = New System.Windows.Forms.Label
        Me.cbxSoftwareTag = New System.Windows.Forms.ComboBox
        Me.lblSoftwareTag = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'cbxSignalType
        '
        Me.cbxSignalType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxSignalType.Location = New System.Drawing.Point(168, 80)
        Me.cbxSignalType.Name = "cbxSignalType"
        Me.cbxSignalType.Size = New System.Drawing.Size(128, 21)
        Me.cbxSignalType.TabIndex = 39
        '
        'lblSignalType
        '
        Me.lblSignalType.Location = New System.Drawing.Point(8, 80)
        Me.lblSignalType.Name = "lblSignalType"
        Me.lblSignalType.Size = New System.Drawing.Size(160, 16)
        Me.lblSignalType.TabIndex = 38
        Me.lblSignalType.Text = "Signal Type:"
        Me.lblSignalType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxPointP2
        '
        Me.cbxPointP2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPointP2.Location = New System.Drawing.Point(232, 56)
        Me.cbxPointP2.Name = "cbxPointP2"
        Me.cbxPointP2.Size = New System.Drawing.Size(64, 21)
        Me.cbxPointP2.TabIndex = 37
        '
        'cbxPointP1
        '
        Me.cbxPointP1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPointP1.Location = New System.Drawing.Point(168, 56)
        Me.cbxPointP1.Name = "cbxPointP1"
        Me.cbxPointP1.Size = New System.Drawing.Size(64, 21)
        Me.cbxPointP1.TabIndex = 36
        '
        'lblPointP1P2
        '
        Me.lblPointP1P2.Location = New System.Drawing.Point(88, 56)
        Me.lblPointP1P2.Name = "lblPointP1P2"
        Me.lblPointP1P2.Size = New System.Drawing.Size(80, 16)
        Me.lblPointP1P2.TabIndex = 35
        Me.lblPointP1P2.Text = "Point (P1,P2):"
        Me.lblPointP1P2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxDevice
        '
        Me.cbxDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDevice.Location = New System.Drawing.Point(168, 32)
        Me.cbxDevice.Name = "cbxDevice"
        Me.cbxDevice.Size = New System.Drawing.Size(128, 21)
        Me.cbxDevice.TabIndex = 34
        '
        'lblDevice
        '
        Me.lblDevice.Location = New System.Drawing.Point(88, 32)
        Me.lblDevice.Name = "lblDevice"
        Me.lblDevice.Size = New System.Drawing.Size(80, 16)
        Me.lblDevice.TabIndex = 33
        Me.lblDevice.Text = "Device:"
        Me.lblDevice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxSoftwareTag
        '
        Me.cbxSoftwareTag.Location = New System.Drawing.Point(168, 8)
        Me.cbxSoftwareTag.Name = "cbxSoftwareTag"
        Me.cbxSoftwareTag.Size = New System.Drawing.Size(128, 21)
        Me.cbxSoftwareTag.TabIndex = 32
        '
        'lblSoftwareTag
        '
        Me.lblSoftwareTag.Location = New System.Drawing.Point(88, 8)
        Me.lblSoftwareTag.Name = "lblSoftwareTag"
        Me.lblSoftwareTag.Size = New System.Drawing.Size(80, 16)
        Me.lblSoftwareTag.TabIndex = 31
        Me.lblSoftwareTag.Text = "Software Tag:"
        Me.lblSoftwareTag.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'uctPartPropertiesIoPoint
        '
        Me.Controls.Add(Me.cbxSignalType)
        Me.Controls.Add(Me.lblSignalType)
        Me.Controls.Add(Me.cbxPointP2)
        Me.Controls.Add(Me.cbxPointP1)
        Me.Controls.Add(Me.lblPointP1P2)
        Me.Controls.Add(Me.cbxDevice)
        Me.Controls.Add(Me.lblDevice)
        Me.Controls.Add(Me.cbxSoftwareTag)
        Me.Controls.Add(Me.lblSoftwareTag)
        Me.Name = "uctPartPropertiesIoPoint"
        Me.Size = New System.Drawing.Size(296, 104)
        Me.ResumeLayout(False)

    End Sub

End Class
