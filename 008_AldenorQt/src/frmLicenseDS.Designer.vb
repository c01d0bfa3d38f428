<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmLicenseDS
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents lblSWT As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents txtRefNum As System.Windows.Forms.TextBox
	Public WithEvents txtLicenseKey As System.Windows.Forms.TextBox
	Public WithEvents cmdRegisterManual As System.Windows.Forms.Button
	Public WithEvents cmdGiveBackManual As System.Windows.Forms.Button
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents cmdGiveBackAuto As System.Windows.Forms.Button
	Public WithEvents cmdUpdateAuto As System.Windows.Forms.Button
	Public WithEvents cmdNewAuto As System.Windows.Forms.Button
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents fraOnline As System.Windows.Forms.GroupBox
	Public WithEvents lblStatus2 As System.Windows.Forms.Label
	Public WithEvents lblStatus1 As System.Windows.Forms.Label
	Public WithEvents fraStatus As System.Windows.Forms.GroupBox
	Public WithEvents cmdDemo As System.Windows.Forms.Button
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdRemove As System.Windows.Forms.Button
	Public WithEvents optNotConnectedToInternet As System.Windows.Forms.RadioButton
	Public WithEvents optConnectedToInternet As System.Windows.Forms.RadioButton
	Friend WithEvents lblAldenorWebSite As System.Windows.Forms.LinkLabel
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.lblAldenorWebSite = New System.Windows.Forms.LinkLabel()
		Me.lblSWT = New System.Windows.Forms.Label()
		Me.optNotConnectedToInternet = New System.Windows.Forms.RadioButton()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.txtRefNum = New System.Windows.Forms.TextBox()
		Me.txtLicenseKey = New System.Windows.Forms.TextBox()
		Me.cmdRegisterManual = New System.Windows.Forms.Button()
		Me.cmdGiveBackManual = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.optConnectedToInternet = New System.Windows.Forms.RadioButton()
		Me.fraOnline = New System.Windows.Forms.GroupBox()
		Me.cmdGiveBackAuto = New System.Windows.Forms.Button()
		Me.cmdUpdateAuto = New System.Windows.Forms.Button()
		Me.cmdNewAuto = New System.Windows.Forms.Button()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.fraStatus = New System.Windows.Forms.GroupBox()
		Me.lblStatus2 = New System.Windows.Forms.Label()
		Me.lblStatus1 = New System.Windows.Forms.Label()
		Me.cmdDemo = New System.Windows.Forms.Button()
		Me.cmdClose = New System.Windows.Forms.Button()
		Me.cmdRemove = New System.Windows.Forms.Button()
		Me.Frame2.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.fraOnline.SuspendLayout()
		Me.fraStatus.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.lblAldenorWebSite)
		Me.Frame2.Controls.Add(Me.lblSWT)
		Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(8, 320)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(216, 113)
		Me.Frame2.TabIndex = 22
		Me.Frame2.TabStop = False
		Me.Frame2.Text = "Contact Aldenor Technologies at:"
		'
		'lblAldenorWebSite
		'
		Me.lblAldenorWebSite.Location = New System.Drawing.Point(16, 88)
		Me.lblAldenorWebSite.Name = "lblAldenorWebSite"
		Me.lblAldenorWebSite.Size = New System.Drawing.Size(176, 16)
		Me.lblAldenorWebSite.TabIndex = 23
		Me.lblAldenorWebSite.TabStop = True
		Me.lblAldenorWebSite.Text = "http://www.vendor.example"
		Me.lblAldenorWebSite.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblSWT
		'
		Me.lblSWT.BackColor = System.Drawing.SystemColors.Control
		Me.lblSWT.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSWT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
		Me.lblSWT.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSWT.Location = New System.Drawing.Point(8, 24)
		Me.lblSWT.Name = "lblSWT"
		Me.lblSWT.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSWT.Size = New System.Drawing.Size(200, 65)
		Me.lblSWT.TabIndex = 23
		Me.lblSWT.Text = "Aldenor Technologies, Inc."
		Me.lblSWT.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'optNotConnectedToInternet
		'
		Me.optNotConnectedToInternet.BackColor = System.Drawing.SystemColors.Control
		Me.optNotConnectedToInternet.Cursor = System.Windows.Forms.Cursors.Default
		Me.optNotConnectedToInternet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optNotConnectedToInternet.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optNotConnectedToInternet.Location = New System.Drawing.Point(16, 208)
		Me.optNotConnectedToInternet.Name = "optNotConnectedToInternet"
		Me.optNotConnectedToInternet.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optNotConnectedToInternet.Size = New System.Drawing.Size(256, 16)
		Me.optNotConnectedToInternet.TabIndex = 16
		Me.optNotConnectedToInternet.TabStop = True
		Me.optNotConnectedToInternet.Text = "This computer is not connected to the Internet"
		Me.optNotConnectedToInternet.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.txtRefNum)
		Me.Frame1.Controls.Add(Me.txtLicenseKey)
		Me.Frame1.Controls.Add(Me.cmdRegisterManual)
		Me.Frame1.Controls.Add(Me.cmdGiveBackManual)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.Controls.Add(Me.Label2)
		Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(8, 208)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(433, 105)
		Me.Frame1.TabIndex = 13
		Me.Frame1.TabStop = False
		'
		'txtRefNum
		'
		Me.txtRefNum.AcceptsReturn = True
		Me.txtRefNum.BackColor = System.Drawing.SystemColors.Window
		Me.txtRefNum.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtRefNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtRefNum.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtRefNum.Location = New System.Drawing.Point(112, 23)
		Me.txtRefNum.MaxLength = 0
		Me.txtRefNum.Name = "txtRefNum"
		Me.txtRefNum.ReadOnly = True
		Me.txtRefNum.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtRefNum.Size = New System.Drawing.Size(312, 20)
		Me.txtRefNum.TabIndex = 18
		'
		'txtLicenseKey
		'
		Me.txtLicenseKey.AcceptsReturn = True
		Me.txtLicenseKey.BackColor = System.Drawing.SystemColors.Window
		Me.txtLicenseKey.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtLicenseKey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtLicenseKey.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtLicenseKey.Location = New System.Drawing.Point(112, 47)
		Me.txtLicenseKey.MaxLength = 0
		Me.txtLicenseKey.Name = "txtLicenseKey"
		Me.txtLicenseKey.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtLicenseKey.Size = New System.Drawing.Size(312, 20)
		Me.txtLicenseKey.TabIndex = 17
		'
		'cmdRegisterManual
		'
		Me.cmdRegisterManual.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRegisterManual.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRegisterManual.Enabled = False
		Me.cmdRegisterManual.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRegisterManual.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRegisterManual.Location = New System.Drawing.Point(320, 72)
		Me.cmdRegisterManual.Name = "cmdRegisterManual"
		Me.cmdRegisterManual.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRegisterManual.Size = New System.Drawing.Size(105, 25)
		Me.cmdRegisterManual.TabIndex = 15
		Me.cmdRegisterManual.Text = "Register License"
		Me.cmdRegisterManual.UseVisualStyleBackColor = False
		'
		'cmdGiveBackManual
		'
		Me.cmdGiveBackManual.BackColor = System.Drawing.SystemColors.Control
		Me.cmdGiveBackManual.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdGiveBackManual.Enabled = False
		Me.cmdGiveBackManual.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdGiveBackManual.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdGiveBackManual.Location = New System.Drawing.Point(200, 72)
		Me.cmdGiveBackManual.Name = "cmdGiveBackManual"
		Me.cmdGiveBackManual.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdGiveBackManual.Size = New System.Drawing.Size(112, 25)
		Me.cmdGiveBackManual.TabIndex = 14
		Me.cmdGiveBackManual.Text = "Give Back License"
		Me.cmdGiveBackManual.UseVisualStyleBackColor = False
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(8, 24)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(185, 17)
		Me.Label1.TabIndex = 20
		Me.Label1.Text = "Reference Number:"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(8, 48)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(104, 17)
		Me.Label2.TabIndex = 19
		Me.Label2.Text = "Enter License Key:"
		'
		'optConnectedToInternet
		'
		Me.optConnectedToInternet.BackColor = System.Drawing.SystemColors.Control
		Me.optConnectedToInternet.Checked = True
		Me.optConnectedToInternet.Cursor = System.Windows.Forms.Cursors.Default
		Me.optConnectedToInternet.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.optConnectedToInternet.ForeColor = System.Drawing.SystemColors.ControlText
		Me.optConnectedToInternet.Location = New System.Drawing.Point(16, 80)
		Me.optConnectedToInternet.Name = "optConnectedToInternet"
		Me.optConnectedToInternet.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.optConnectedToInternet.Size = New System.Drawing.Size(240, 16)
		Me.optConnectedToInternet.TabIndex = 5
		Me.optConnectedToInternet.TabStop = True
		Me.optConnectedToInternet.Text = "This computer is connected to the Internet"
		Me.optConnectedToInternet.UseVisualStyleBackColor = False
		'
		'fraOnline
		'
		Me.fraOnline.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraOnline.BackColor = System.Drawing.SystemColors.Control
		Me.fraOnline.Controls.Add(Me.cmdGiveBackAuto)
		Me.fraOnline.Controls.Add(Me.cmdUpdateAuto)
		Me.fraOnline.Controls.Add(Me.cmdNewAuto)
		Me.fraOnline.Controls.Add(Me.Label5)
		Me.fraOnline.Controls.Add(Me.Label4)
		Me.fraOnline.Controls.Add(Me.Label3)
		Me.fraOnline.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraOnline.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraOnline.Location = New System.Drawing.Point(8, 80)
		Me.fraOnline.Name = "fraOnline"
		Me.fraOnline.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraOnline.Size = New System.Drawing.Size(433, 121)
		Me.fraOnline.TabIndex = 6
		Me.fraOnline.TabStop = False
		'
		'cmdGiveBackAuto
		'
		Me.cmdGiveBackAuto.BackColor = System.Drawing.SystemColors.Control
		Me.cmdGiveBackAuto.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdGiveBackAuto.Enabled = False
		Me.cmdGiveBackAuto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdGiveBackAuto.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdGiveBackAuto.Location = New System.Drawing.Point(8, 88)
		Me.cmdGiveBackAuto.Name = "cmdGiveBackAuto"
		Me.cmdGiveBackAuto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdGiveBackAuto.Size = New System.Drawing.Size(112, 25)
		Me.cmdGiveBackAuto.TabIndex = 9
		Me.cmdGiveBackAuto.Text = "Give Back License"
		Me.cmdGiveBackAuto.UseVisualStyleBackColor = False
		'
		'cmdUpdateAuto
		'
		Me.cmdUpdateAuto.BackColor = System.Drawing.SystemColors.Control
		Me.cmdUpdateAuto.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdUpdateAuto.Enabled = False
		Me.cmdUpdateAuto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdUpdateAuto.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdUpdateAuto.Location = New System.Drawing.Point(8, 56)
		Me.cmdUpdateAuto.Name = "cmdUpdateAuto"
		Me.cmdUpdateAuto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdUpdateAuto.Size = New System.Drawing.Size(112, 25)
		Me.cmdUpdateAuto.TabIndex = 8
		Me.cmdUpdateAuto.Text = "Update License"
		Me.cmdUpdateAuto.UseVisualStyleBackColor = False
		'
		'cmdNewAuto
		'
		Me.cmdNewAuto.BackColor = System.Drawing.SystemColors.Control
		Me.cmdNewAuto.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdNewAuto.Enabled = False
		Me.cmdNewAuto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdNewAuto.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdNewAuto.Location = New System.Drawing.Point(8, 24)
		Me.cmdNewAuto.Name = "cmdNewAuto"
		Me.cmdNewAuto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdNewAuto.Size = New System.Drawing.Size(112, 25)
		Me.cmdNewAuto.TabIndex = 7
		Me.cmdNewAuto.Text = "Register License"
		Me.cmdNewAuto.UseVisualStyleBackColor = False
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(128, 92)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(300, 17)
		Me.Label5.TabIndex = 12
		Me.Label5.Text = "Gives back the license on this computer for use on another"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(128, 60)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(265, 17)
		Me.Label4.TabIndex = 11
		Me.Label4.Text = "Updates a license that will or has expired"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(128, 28)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(296, 17)
		Me.Label3.TabIndex = 10
		Me.Label3.Text = "Licenses this computer when it is not currently licensed"
		'
		'fraStatus
		'
		Me.fraStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.fraStatus.BackColor = System.Drawing.SystemColors.Control
		Me.fraStatus.Controls.Add(Me.lblStatus2)
		Me.fraStatus.Controls.Add(Me.lblStatus1)
		Me.fraStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.fraStatus.ForeColor = System.Drawing.SystemColors.ControlText
		Me.fraStatus.Location = New System.Drawing.Point(8, 8)
		Me.fraStatus.Name = "fraStatus"
		Me.fraStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.fraStatus.Size = New System.Drawing.Size(433, 65)
		Me.fraStatus.TabIndex = 2
		Me.fraStatus.TabStop = False
		Me.fraStatus.Text = "License Status"
		'
		'lblStatus2
		'
		Me.lblStatus2.BackColor = System.Drawing.SystemColors.Control
		Me.lblStatus2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStatus2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
		Me.lblStatus2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStatus2.Location = New System.Drawing.Point(16, 40)
		Me.lblStatus2.Name = "lblStatus2"
		Me.lblStatus2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStatus2.Size = New System.Drawing.Size(393, 17)
		Me.lblStatus2.TabIndex = 4
		Me.lblStatus2.Text = "lblStatus2"
		'
		'lblStatus1
		'
		Me.lblStatus1.BackColor = System.Drawing.SystemColors.Control
		Me.lblStatus1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStatus1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
		Me.lblStatus1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStatus1.Location = New System.Drawing.Point(16, 24)
		Me.lblStatus1.Name = "lblStatus1"
		Me.lblStatus1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStatus1.Size = New System.Drawing.Size(393, 17)
		Me.lblStatus1.TabIndex = 3
		Me.lblStatus1.Text = "lblStatus1"
		'
		'cmdDemo
		'
		Me.cmdDemo.BackColor = System.Drawing.SystemColors.Control
		Me.cmdDemo.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdDemo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdDemo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdDemo.Location = New System.Drawing.Point(232, 328)
		Me.cmdDemo.Name = "cmdDemo"
		Me.cmdDemo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdDemo.Size = New System.Drawing.Size(89, 25)
		Me.cmdDemo.TabIndex = 1
		Me.cmdDemo.Text = "Demo"
		Me.cmdDemo.UseVisualStyleBackColor = False
		Me.cmdDemo.Visible = False
		'
		'cmdClose
		'
		Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Location = New System.Drawing.Point(352, 408)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.Size = New System.Drawing.Size(89, 25)
		Me.cmdClose.TabIndex = 0
		Me.cmdClose.Text = "Close"
		Me.cmdClose.UseVisualStyleBackColor = False
		'
		'cmdRemove
		'
		Me.cmdRemove.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRemove.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRemove.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRemove.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRemove.Location = New System.Drawing.Point(344, 320)
		Me.cmdRemove.Name = "cmdRemove"
		Me.cmdRemove.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRemove.Size = New System.Drawing.Size(97, 25)
		Me.cmdRemove.TabIndex = 21
		Me.cmdRemove.Text = "Remove License"
		Me.cmdRemove.UseVisualStyleBackColor = False
		Me.cmdRemove.Visible = False
		'
		'frmLicenseDS
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(450, 439)
		Me.ControlBox = False
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.optNotConnectedToInternet)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.optConnectedToInternet)
		Me.Controls.Add(Me.fraOnline)
		Me.Controls.Add(Me.fraStatus)
		Me.Controls.Add(Me.cmdDemo)
		Me.Controls.Add(Me.cmdClose)
		Me.Controls.Add(Me.cmdRemove)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Name = "frmLicenseDS"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Product Registration"
		Me.Frame2.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.fraOnline.ResumeLayout(False)
		Me.fraStatus.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region
End Class
