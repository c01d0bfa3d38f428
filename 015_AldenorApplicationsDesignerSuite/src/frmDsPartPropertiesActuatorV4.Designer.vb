Partial Class frmDsPartPropertiesActuator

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents chkHideGround As System.Windows.Forms.CheckBox
    Friend WithEvents grpCustomProperties As System.Windows.Forms.GroupBox
    Friend WithEvents txtPneumaticPort2 As System.Windows.Forms.TextBox
    Friend WithEvents lblPneumaticPort2 As System.Windows.Forms.Label
    Friend WithEvents txtPneumaticPort1 As System.Windows.Forms.TextBox
    Friend WithEvents lblPneumaticPort1 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpCustomProperties = New System.Windows.Forms.GroupBox
        Me.txtPneumaticPort2 = New System.Windows.Forms.TextBox
        Me.lblPneumaticPort2 = New System.Windows.Forms.Label
        Me.txtPneumaticPort1 = New System.Windows.Forms.TextBox
        Me.lblPneumaticPort1 = New System.Windows.Forms.Label
        Me.chkHideGround = New System.Windows.Forms.CheckBox
        Me.tabPartInformation.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.grpCustomProperties.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabPartInformation
        '
        Me.tabPartInformation.Controls.Add(Me.grpCustomProperties)
        Me.tabPartInformation.Controls.SetChildIndex(Me.grpCustomProperties, 0)
        '
        'grpCustomProperties
        '
        Me.grpCustomProperties.Controls.Add(Me.txtPneumaticPort2)
        Me.grpCustomProperties.Controls.Add(Me.lblPneumaticPort2)
        Me.grpCustomProperties.Controls.Add(Me.txtPneumaticPort1)
        Me.grpCustomProperties.Controls.Add(Me.lblPneumaticPort1)
        Me.grpCustomProperties.Controls.Add(Me.chkHideGround)
        Me.grpCustomProperties.Location = New System.Drawing.Point(8, 312)
        Me.grpCustomProperties.Name = "grpCustomProperties"
        Me.grpCustomProperties.Size = New System.Drawing.Size(488, 104)
        Me.grpCustomProperties.TabIndex = 32
        Me.grpCustomProperties.TabStop = False
        '
        'txtPneumaticPort2
        '
        Me.txtPneumaticPort2.Location = New System.Drawing.Point(56, 48)
        Me.txtPneumaticPort2.Name = "txtPneumaticPort2"
        Me.txtPneumaticPort2.Size = New System.Drawing.Size(48, 20)
        Me.txtPneumaticPort2.TabIndex = 4
        Me.txtPneumaticPort2.Visible = False
        '
        'lblPneumaticPort2
        '
        Me.lblPneumaticPort2.AutoSize = True
        Me.lblPneumaticPort2.Location = New System.Drawing.Point(16, 48)
        Me.lblPneumaticPort2.Name = "lblPneumaticPort2"
        Me.lblPneumaticPort2.Size = New System.Drawing.Size(38, 13)
        Me.lblPneumaticPort2.TabIndex = 3
        Me.lblPneumaticPort2.Text = "Port 2:"
        Me.lblPneumaticPort2.Visible = False
        '
        'txtPneumaticPort1
        '
        Me.txtPneumaticPort1.Location = New System.Drawing.Point(56, 22)
        Me.txtPneumaticPort1.Name = "txtPneumaticPort1"
        Me.txtPneumaticPort1.Size = New System.Drawing.Size(48, 20)
        Me.txtPneumaticPort1.TabIndex = 2
        Me.txtPneumaticPort1.Visible = False
        '
        'lblPneumaticPort1
        '
        Me.lblPneumaticPort1.AutoSize = True
        Me.lblPneumaticPort1.Location = New System.Drawing.Point(16, 24)
        Me.lblPneumaticPort1.Name = "lblPneumaticPort1"
        Me.lblPneumaticPort1.Size = New System.Drawing.Size(38, 13)
        Me.lblPneumaticPort1.TabIndex = 1
        Me.lblPneumaticPort1.Text = "Port 1:"
        Me.lblPneumaticPort1.Visible = False
        '
        'chkHideGround
        '
        Me.chkHideGround.Location = New System.Drawing.Point(16, 72)
        Me.chkHideGround.Name = "chkHideGround"
        Me.chkHideGround.Size = New System.Drawing.Size(112, 16)
        Me.chkHideGround.TabIndex = 0
        Me.chkHideGround.Text = "Hide Ground"
        Me.chkHideGround.Visible = False
        '
        'frmDsPartPropertiesActuator
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(522, 496)
        Me.Name = "frmDsPartPropertiesActuator"
        Me.Text = "Actuator Part Properties"
        Me.tabPartInformation.ResumeLayout(False)
        Me.tabPartInformation.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.grpCustomProperties.ResumeLayout(False)
        Me.grpCustomProperties.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
