Namespace Aldenor.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSwSerialPort
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblModemPhoneNumber = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtModemPhoneNumber = New System.Windows.Forms.TextBox()
        Me.cbxPortName = New System.Windows.Forms.ComboBox()
        Me.cbxBaudRate = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbxDataBits = New System.Windows.Forms.ComboBox()
        Me.cbxParity = New System.Windows.Forms.ComboBox()
        Me.cbxStopBits = New System.Windows.Forms.ComboBox()
        Me.cbxHandshake = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cbxNewLine = New System.Windows.Forms.ComboBox()
        Me.optConnectDirect = New System.Windows.Forms.RadioButton()
        Me.optConnectModem = New System.Windows.Forms.RadioButton()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblModemPhoneNumber
        '
        Me.lblModemPhoneNumber.AutoSize = True
        Me.lblModemPhoneNumber.Location = New System.Drawing.Point(258, 72)
        Me.lblModemPhoneNumber.Name = "lblModemPhoneNumber"
        Me.lblModemPhoneNumber.Size = New System.Drawing.Size(81, 13)
        Me.lblModemPhoneNumber.TabIndex = 50
        Me.lblModemPhoneNumber.Text = "Phone Number:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(25, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 13)
        Me.Label5.TabIndex = 49
        Me.Label5.Text = "COM Port:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtModemPhoneNumber
        '
        Me.txtModemPhoneNumber.Location = New System.Drawing.Point(345, 69)
        Me.txtModemPhoneNumber.Name = "txtModemPhoneNumber"
        Me.txtModemPhoneNumber.Size = New System.Drawing.Size(95, 20)
        Me.txtModemPhoneNumber.TabIndex = 48
        '
        'cbxPortName
        '
        Me.cbxPortName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPortName.FormattingEnabled = True
        Me.cbxPortName.Location = New System.Drawing.Point(86, 15)
        Me.cbxPortName.Name = "cbxPortName"
        Me.cbxPortName.Size = New System.Drawing.Size(95, 21)
        Me.cbxPortName.Sorted = True
        Me.cbxPortName.TabIndex = 46
        '
        'cbxBaudRate
        '
        Me.cbxBaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxBaudRate.FormattingEnabled = True
        Me.cbxBaudRate.Location = New System.Drawing.Point(86, 42)
        Me.cbxBaudRate.Name = "cbxBaudRate"
        Me.cbxBaudRate.Size = New System.Drawing.Size(95, 21)
        Me.cbxBaudRate.TabIndex = 51
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.TabIndex = 52
        Me.Label1.Text = "Baud Rate:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxDataBits
        '
        Me.cbxDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDataBits.FormattingEnabled = True
        Me.cbxDataBits.Location = New System.Drawing.Point(86, 69)
        Me.cbxDataBits.Name = "cbxDataBits"
        Me.cbxDataBits.Size = New System.Drawing.Size(95, 21)
        Me.cbxDataBits.TabIndex = 53
        '
        'cbxParity
        '
        Me.cbxParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxParity.FormattingEnabled = True
        Me.cbxParity.Location = New System.Drawing.Point(86, 96)
        Me.cbxParity.Name = "cbxParity"
        Me.cbxParity.Size = New System.Drawing.Size(95, 21)
        Me.cbxParity.TabIndex = 54
        '
        'cbxStopBits
        '
        Me.cbxStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxStopBits.FormattingEnabled = True
        Me.cbxStopBits.Location = New System.Drawing.Point(86, 123)
        Me.cbxStopBits.Name = "cbxStopBits"
        Me.cbxStopBits.Size = New System.Drawing.Size(95, 21)
        Me.cbxStopBits.TabIndex = 55
        '
        'cbxHandshake
        '
        Me.cbxHandshake.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxHandshake.FormattingEnabled = True
        Me.cbxHandshake.Location = New System.Drawing.Point(86, 150)
        Me.cbxHandshake.Name = "cbxHandshake"
        Me.cbxHandshake.Size = New System.Drawing.Size(95, 21)
        Me.cbxHandshake.TabIndex = 56
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(28, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 13)
        Me.Label2.TabIndex = 57
        Me.Label2.Text = "Data Bits:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(45, 99)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 13)
        Me.Label3.TabIndex = 58
        Me.Label3.Text = "Parity:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(29, 126)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(52, 13)
        Me.Label4.TabIndex = 59
        Me.Label4.Text = "Stop Bits:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(16, 153)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 13)
        Me.Label7.TabIndex = 60
        Me.Label7.Text = "Handshake:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(26, 180)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(55, 13)
        Me.Label8.TabIndex = 61
        Me.Label8.Text = "New Line:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxNewLine
        '
        Me.cbxNewLine.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxNewLine.FormattingEnabled = True
        Me.cbxNewLine.Location = New System.Drawing.Point(86, 177)
        Me.cbxNewLine.Name = "cbxNewLine"
        Me.cbxNewLine.Size = New System.Drawing.Size(95, 21)
        Me.cbxNewLine.TabIndex = 62
        '
        'optConnectDirect
        '
        Me.optConnectDirect.AutoSize = True
        Me.optConnectDirect.Checked = True
        Me.optConnectDirect.Location = New System.Drawing.Point(213, 19)
        Me.optConnectDirect.Name = "optConnectDirect"
        Me.optConnectDirect.Size = New System.Drawing.Size(110, 17)
        Me.optConnectDirect.TabIndex = 63
        Me.optConnectDirect.TabStop = True
        Me.optConnectDirect.Text = "Direct Connection"
        Me.optConnectDirect.UseVisualStyleBackColor = True
        '
        'optConnectModem
        '
        Me.optConnectModem.AutoSize = True
        Me.optConnectModem.Location = New System.Drawing.Point(213, 46)
        Me.optConnectModem.Name = "optConnectModem"
        Me.optConnectModem.Size = New System.Drawing.Size(60, 17)
        Me.optConnectModem.TabIndex = 64
        Me.optConnectModem.Text = "Modem"
        Me.optConnectModem.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(365, 175)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 65
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(284, 175)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 66
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmSwSerialPort
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(449, 208)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.optConnectModem)
        Me.Controls.Add(Me.optConnectDirect)
        Me.Controls.Add(Me.cbxNewLine)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbxHandshake)
        Me.Controls.Add(Me.cbxStopBits)
        Me.Controls.Add(Me.cbxParity)
        Me.Controls.Add(Me.cbxDataBits)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbxBaudRate)
        Me.Controls.Add(Me.lblModemPhoneNumber)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtModemPhoneNumber)
        Me.Controls.Add(Me.cbxPortName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSwSerialPort"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Communications Options"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblModemPhoneNumber As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtModemPhoneNumber As System.Windows.Forms.TextBox
    Friend WithEvents cbxPortName As System.Windows.Forms.ComboBox
    Friend WithEvents cbxBaudRate As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxDataBits As System.Windows.Forms.ComboBox
    Friend WithEvents cbxParity As System.Windows.Forms.ComboBox
    Friend WithEvents cbxStopBits As System.Windows.Forms.ComboBox
    Friend WithEvents cbxHandshake As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cbxNewLine As System.Windows.Forms.ComboBox
    Friend WithEvents optConnectDirect As System.Windows.Forms.RadioButton
    Friend WithEvents optConnectModem As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
End Namespace
