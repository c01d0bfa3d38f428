<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uctDsPartPropertiesPowerConnections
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
    Friend WithEvents txtPower_31 As System.Windows.Forms.TextBox
    Friend WithEvents lblPower_31 As System.Windows.Forms.Label
    Friend WithEvents chkPowerHide As System.Windows.Forms.CheckBox
    Friend WithEvents lblPower_22 As System.Windows.Forms.Label
    Friend WithEvents txtPower_22 As System.Windows.Forms.TextBox
    Friend WithEvents txtPower_21 As System.Windows.Forms.TextBox
    Friend WithEvents lblPower_21 As System.Windows.Forms.Label
    Friend WithEvents lblPower_12 As System.Windows.Forms.Label
    Friend WithEvents txtPower_12 As System.Windows.Forms.TextBox
    Friend WithEvents txtPower_11 As System.Windows.Forms.TextBox
    Friend WithEvents lblPower_11 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtPower_31 = New System.Windows.Forms.TextBox
        Me.lblPower_31 = New System.Windows.Forms.Label
        Me.chkPowerHide = New System.Windows.Forms.CheckBox
        Me.lblPower_22 = New System.Windows.Forms.Label
        Me.txtPower_22 = New System.Windows.Forms.TextBox
        Me.txtPower_21 = New System.Windows.Forms.TextBox
        Me.lblPower_21 = New System.Windows.Forms.Label
        Me.lblPower_12 = New System.Windows.Forms.Label
        Me.txtPower_12 = New System.Windows.Forms.TextBox
        Me.txtPower_11 = New System.Windows.Forms.TextBox
        Me.lblPower_11 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtPower_31
        '
        Me.txtPower_31.Location = New System.Drawing.Point(80, 48)
        Me.txtPower_31.Name = "txtPower_31"
        Me.txtPower_31.Size = New System.Drawing.Size(40, 20)
        Me.txtPower_31.TabIndex = 57
        Me.txtPower_31.Text = "0"
        Me.txtPower_31.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblPower_31
        '
        Me.lblPower_31.Location = New System.Drawing.Point(0, 48)
        Me.lblPower_31.Name = "lblPower_31"
        Me.lblPower_31.Size = New System.Drawing.Size(72, 16)
        Me.lblPower_31.TabIndex = 56
        Me.lblPower_31.Text = "VA of Device"
        Me.lblPower_31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkPowerHide
        '
        Me.chkPowerHide.Location = New System.Drawing.Point(128, 50)
        Me.chkPowerHide.Name = "chkPowerHide"
        Me.chkPowerHide.Size = New System.Drawing.Size(168, 16)
        Me.chkPowerHide.TabIndex = 55
        Me.chkPowerHide.Text = "Hide Power Connections"
        '
        'lblPower_22
        '
        Me.lblPower_22.Location = New System.Drawing.Point(192, 26)
        Me.lblPower_22.Name = "lblPower_22"
        Me.lblPower_22.Size = New System.Drawing.Size(112, 16)
        Me.lblPower_22.TabIndex = 54
        Me.lblPower_22.Text = "Device Number"
        Me.lblPower_22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPower_22
        '
        Me.txtPower_22.Location = New System.Drawing.Point(128, 24)
        Me.txtPower_22.Name = "txtPower_22"
        Me.txtPower_22.Size = New System.Drawing.Size(56, 20)
        Me.txtPower_22.TabIndex = 53
        Me.txtPower_22.Text = "1"
        Me.txtPower_22.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtPower_21
        '
        Me.txtPower_21.Location = New System.Drawing.Point(80, 24)
        Me.txtPower_21.Name = "txtPower_21"
        Me.txtPower_21.Size = New System.Drawing.Size(40, 20)
        Me.txtPower_21.TabIndex = 52
        Me.txtPower_21.Text = "6"
        Me.txtPower_21.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblPower_21
        '
        Me.lblPower_21.Location = New System.Drawing.Point(24, 26)
        Me.lblPower_21.Name = "lblPower_21"
        Me.lblPower_21.Size = New System.Drawing.Size(48, 16)
        Me.lblPower_21.TabIndex = 51
        Me.lblPower_21.Text = "24G"
        Me.lblPower_21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPower_12
        '
        Me.lblPower_12.Location = New System.Drawing.Point(192, 2)
        Me.lblPower_12.Name = "lblPower_12"
        Me.lblPower_12.Size = New System.Drawing.Size(112, 16)
        Me.lblPower_12.TabIndex = 50
        Me.lblPower_12.Text = "Device TCP or XTM"
        Me.lblPower_12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPower_12
        '
        Me.txtPower_12.Location = New System.Drawing.Point(128, 0)
        Me.txtPower_12.Name = "txtPower_12"
        Me.txtPower_12.Size = New System.Drawing.Size(56, 20)
        Me.txtPower_12.TabIndex = 49
        Me.txtPower_12.Text = "TCP1"
        Me.txtPower_12.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtPower_11
        '
        Me.txtPower_11.Location = New System.Drawing.Point(80, 0)
        Me.txtPower_11.Name = "txtPower_11"
        Me.txtPower_11.Size = New System.Drawing.Size(40, 20)
        Me.txtPower_11.TabIndex = 48
        Me.txtPower_11.Text = "5"
        Me.txtPower_11.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblPower_11
        '
        Me.lblPower_11.Location = New System.Drawing.Point(24, 2)
        Me.lblPower_11.Name = "lblPower_11"
        Me.lblPower_11.Size = New System.Drawing.Size(48, 16)
        Me.lblPower_11.TabIndex = 47
        Me.lblPower_11.Text = "24H"
        Me.lblPower_11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'uctDsPartPropertiesPowerConnections
        '
        Me.Controls.Add(Me.txtPower_31)
        Me.Controls.Add(Me.lblPower_31)
        Me.Controls.Add(Me.chkPowerHide)
        Me.Controls.Add(Me.lblPower_22)
        Me.Controls.Add(Me.txtPower_22)
        Me.Controls.Add(Me.txtPower_21)
        Me.Controls.Add(Me.lblPower_21)
        Me.Controls.Add(Me.lblPower_12)
        Me.Controls.Add(Me.txtPower_12)
        Me.Controls.Add(Me.txtPower_11)
        Me.Controls.Add(Me.lblPower_11)
        Me.Name = "uctDsPartPropertiesPowerConnections"
        Me.Size = New System.Drawing.Size(296, 68)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
