Partial Class frmCommTerminal
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.txtTerminal = New System.Windows.Forms.TextBox
        Me.btnClearTerminalLog = New System.Windows.Forms.Button
        Me.txtByteToSend = New System.Windows.Forms.TextBox
        Me.btnSendByte = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tbpBlockDumpLog = New System.Windows.Forms.TabPage
        Me.grpStatus = New System.Windows.Forms.GroupBox
        Me.lblStatusFileIsReady = New System.Windows.Forms.Label
        Me.lblStatusVeoGroupsComplete = New System.Windows.Forms.Label
        Me.lblStatusBlocksComplete = New System.Windows.Forms.Label
        Me.chkDisconnectWhenDone = New System.Windows.Forms.CheckBox
        Me.grpTime = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblTimeElapsed = New System.Windows.Forms.Label
        Me.lblTimeRemaining = New System.Windows.Forms.Label
        Me.grpDeviceInfo = New System.Windows.Forms.GroupBox
        Me.lblDeviceNumber = New System.Windows.Forms.Label
        Me.lblNetworkName = New System.Windows.Forms.Label
        Me.lblDeviceType = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.btnGetBlockData = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.lblCollectedBlockCount = New System.Windows.Forms.Label
        Me.lblTotalBlockCount = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblBlockCount = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnClosePort = New System.Windows.Forms.Button
        Me.btnOpenPort = New System.Windows.Forms.Button
        Me.btnModemDial = New System.Windows.Forms.Button
        Me.btnStopMain = New System.Windows.Forms.Button
        Me.btnGetUserPass = New System.Windows.Forms.Button
        Me.pbBlocks = New System.Windows.Forms.ProgressBar
        Me.txtCaptureLog = New System.Windows.Forms.TextBox
        Me.tbpVt100 = New System.Windows.Forms.TabPage
        Me.btnSendUpArrow = New System.Windows.Forms.Button
        Me.btnSendDownArrow = New System.Windows.Forms.Button
        Me.btnStopTerminal = New System.Windows.Forms.Button
        Me.btnSendLeftArrow = New System.Windows.Forms.Button
        Me.btnSendRightArrow = New System.Windows.Forms.Button
        Me.btnSendPlus = New System.Windows.Forms.Button
        Me.btnSendCR = New System.Windows.Forms.Button
        Me.btnSendEsc = New System.Windows.Forms.Button
        Me.txtSend = New System.Windows.Forms.TextBox
        Me.btnSend = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.lvVt100 = New Aldenor.Applications.Pm.Vt100ListView
        Me.tbpActionLog = New System.Windows.Forms.TabPage
        Me.txtActionLog = New System.Windows.Forms.TextBox
        Me.tbpHexDump = New System.Windows.Forms.TabPage
        Me.chkLogToHexDump = New System.Windows.Forms.CheckBox
        Me.lvHexOutput = New Aldenor.Applications.Pm.HexDumpListView
        Me.tbpTerminal = New System.Windows.Forms.TabPage
        Me.btnReturnToMainMenu = New System.Windows.Forms.Button
        Me.btnLogOff = New System.Windows.Forms.Button
        Me.mnuMain = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFileNew = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOptionsCommunications = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOptionsSepAdvanced = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOptionsAdvanced = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuOptionsSepAdmin = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOptionsAdmin = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuHelpUsersGuide = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.TabControl1.SuspendLayout()
        Me.tbpBlockDumpLog.SuspendLayout()
        Me.grpStatus.SuspendLayout()
        Me.grpTime.SuspendLayout()
        Me.grpDeviceInfo.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.tbpVt100.SuspendLayout()
        Me.tbpActionLog.SuspendLayout()
        Me.tbpHexDump.SuspendLayout()
        Me.tbpTerminal.SuspendLayout()
        Me.mnuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtTerminal
        '
        Me.txtTerminal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTerminal.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTerminal.Location = New System.Drawing.Point(6, 35)
        Me.txtTerminal.Multiline = True
        Me.txtTerminal.Name = "txtTerminal"
        Me.txtTerminal.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtTerminal.Size = New System.Drawing.Size(660, 241)
        Me.txtTerminal.TabIndex = 4
        '
        'btnClearTerminalLog
        '
        Me.btnClearTerminalLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearTerminalLog.Location = New System.Drawing.Point(591, 282)
        Me.btnClearTerminalLog.Name = "btnClearTerminalLog"
        Me.btnClearTerminalLog.Size = New System.Drawing.Size(75, 23)
        Me.btnClearTerminalLog.TabIndex = 5
        Me.btnClearTerminalLog.Text = "Clear Log"
        Me.btnClearTerminalLog.UseVisualStyleBackColor = True
        '
        'txtByteToSend
        '
        Me.txtByteToSend.Location = New System.Drawing.Point(321, 8)
        Me.txtByteToSend.Name = "txtByteToSend"
        Me.txtByteToSend.Size = New System.Drawing.Size(48, 20)
        Me.txtByteToSend.TabIndex = 23
        Me.txtByteToSend.Text = "13"
        '
        'btnSendByte
        '
        Me.btnSendByte.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSendByte.Location = New System.Drawing.Point(375, 6)
        Me.btnSendByte.Name = "btnSendByte"
        Me.btnSendByte.Size = New System.Drawing.Size(75, 23)
        Me.btnSendByte.TabIndex = 22
        Me.btnSendByte.Text = "Send Byte"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(213, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Decimal Byte Value:"
        '
        'Timer1
        '
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tbpBlockDumpLog)
        Me.TabControl1.Controls.Add(Me.tbpVt100)
        Me.TabControl1.Controls.Add(Me.tbpActionLog)
        Me.TabControl1.Controls.Add(Me.tbpHexDump)
        Me.TabControl1.Controls.Add(Me.tbpTerminal)
        Me.TabControl1.Location = New System.Drawing.Point(8, 34)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(680, 337)
        Me.TabControl1.TabIndex = 26
        Me.TabControl1.Tag = "False"
        Me.TabControl1.Visible = False
        '
        'tbpBlockDumpLog
        '
        Me.tbpBlockDumpLog.Controls.Add(Me.grpStatus)
        Me.tbpBlockDumpLog.Controls.Add(Me.chkDisconnectWhenDone)
        Me.tbpBlockDumpLog.Controls.Add(Me.grpTime)
        Me.tbpBlockDumpLog.Controls.Add(Me.grpDeviceInfo)
        Me.tbpBlockDumpLog.Controls.Add(Me.btnGetBlockData)
        Me.tbpBlockDumpLog.Controls.Add(Me.GroupBox2)
        Me.tbpBlockDumpLog.Controls.Add(Me.GroupBox1)
        Me.tbpBlockDumpLog.Controls.Add(Me.btnClosePort)
        Me.tbpBlockDumpLog.Controls.Add(Me.btnOpenPort)
        Me.tbpBlockDumpLog.Controls.Add(Me.btnModemDial)
        Me.tbpBlockDumpLog.Controls.Add(Me.btnStopMain)
        Me.tbpBlockDumpLog.Controls.Add(Me.btnGetUserPass)
        Me.tbpBlockDumpLog.Controls.Add(Me.pbBlocks)
        Me.tbpBlockDumpLog.Controls.Add(Me.txtCaptureLog)
        Me.tbpBlockDumpLog.Location = New System.Drawing.Point(4, 22)
        Me.tbpBlockDumpLog.Name = "tbpBlockDumpLog"
        Me.tbpBlockDumpLog.Size = New System.Drawing.Size(672, 311)
        Me.tbpBlockDumpLog.TabIndex = 3
        Me.tbpBlockDumpLog.Text = "Block Dump Capture"
        Me.tbpBlockDumpLog.UseVisualStyleBackColor = True
        '
        'grpStatus
        '
        Me.grpStatus.Controls.Add(Me.lblStatusFileIsReady)
        Me.grpStatus.Controls.Add(Me.lblStatusVeoGroupsComplete)
        Me.grpStatus.Controls.Add(Me.lblStatusBlocksComplete)
        Me.grpStatus.Location = New System.Drawing.Point(13, 3)
        Me.grpStatus.Name = "grpStatus"
        Me.grpStatus.Size = New System.Drawing.Size(643, 68)
        Me.grpStatus.TabIndex = 54
        Me.grpStatus.TabStop = False
        Me.grpStatus.Text = "Device Collection Completion Status"
        '
        'lblStatusFileIsReady
        '
        Me.lblStatusFileIsReady.AutoSize = True
        Me.lblStatusFileIsReady.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatusFileIsReady.Location = New System.Drawing.Point(13, 43)
        Me.lblStatusFileIsReady.Name = "lblStatusFileIsReady"
        Me.lblStatusFileIsReady.Size = New System.Drawing.Size(465, 12)
        Me.lblStatusFileIsReady.TabIndex = 2
        Me.lblStatusFileIsReady.Text = "You must finish collecting the Block Data before you can upload it to the Smartwa" & _
            "re Automated Services web site"
        '
        'lblStatusVeoGroupsComplete
        '
        Me.lblStatusVeoGroupsComplete.AutoSize = True
        Me.lblStatusVeoGroupsComplete.Location = New System.Drawing.Point(242, 23)
        Me.lblStatusVeoGroupsComplete.Name = "lblStatusVeoGroupsComplete"
        Me.lblStatusVeoGroupsComplete.Size = New System.Drawing.Size(305, 13)
        Me.lblStatusVeoGroupsComplete.TabIndex = 1
        Me.lblStatusVeoGroupsComplete.Text = "VEO Group/Current Status Data Collection is NOT COMPLETE"
        '
        'lblStatusBlocksComplete
        '
        Me.lblStatusBlocksComplete.AutoSize = True
        Me.lblStatusBlocksComplete.Location = New System.Drawing.Point(12, 22)
        Me.lblStatusBlocksComplete.Name = "lblStatusBlocksComplete"
        Me.lblStatusBlocksComplete.Size = New System.Drawing.Size(180, 13)
        Me.lblStatusBlocksComplete.TabIndex = 0
        Me.lblStatusBlocksComplete.Text = "Block Collection is NOT COMPLETE"
        '
        'chkDisconnectWhenDone
        '
        Me.chkDisconnectWhenDone.AutoSize = True
        Me.chkDisconnectWhenDone.Location = New System.Drawing.Point(258, 163)
        Me.chkDisconnectWhenDone.Name = "chkDisconnectWhenDone"
        Me.chkDisconnectWhenDone.Size = New System.Drawing.Size(141, 17)
        Me.chkDisconnectWhenDone.TabIndex = 53
        Me.chkDisconnectWhenDone.Text = "Disconnect When Done"
        Me.chkDisconnectWhenDone.UseVisualStyleBackColor = True
        '
        'grpTime
        '
        Me.grpTime.Controls.Add(Me.Label7)
        Me.grpTime.Controls.Add(Me.Label6)
        Me.grpTime.Controls.Add(Me.lblTimeElapsed)
        Me.grpTime.Controls.Add(Me.lblTimeRemaining)
        Me.grpTime.Location = New System.Drawing.Point(530, 77)
        Me.grpTime.Name = "grpTime"
        Me.grpTime.Size = New System.Drawing.Size(126, 76)
        Me.grpTime.TabIndex = 52
        Me.grpTime.TabStop = False
        Me.grpTime.Text = "Time"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 47)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 13)
        Me.Label7.TabIndex = 53
        Me.Label7.Text = "Remaining:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(18, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 13)
        Me.Label6.TabIndex = 52
        Me.Label6.Text = "Elapsed:"
        '
        'lblTimeElapsed
        '
        Me.lblTimeElapsed.AutoSize = True
        Me.lblTimeElapsed.Location = New System.Drawing.Point(72, 22)
        Me.lblTimeElapsed.Name = "lblTimeElapsed"
        Me.lblTimeElapsed.Size = New System.Drawing.Size(31, 13)
        Me.lblTimeElapsed.TabIndex = 50
        Me.lblTimeElapsed.Text = "lblTE"
        '
        'lblTimeRemaining
        '
        Me.lblTimeRemaining.AutoSize = True
        Me.lblTimeRemaining.Location = New System.Drawing.Point(72, 48)
        Me.lblTimeRemaining.Name = "lblTimeRemaining"
        Me.lblTimeRemaining.Size = New System.Drawing.Size(32, 13)
        Me.lblTimeRemaining.TabIndex = 51
        Me.lblTimeRemaining.Text = "lblTR"
        '
        'grpDeviceInfo
        '
        Me.grpDeviceInfo.Controls.Add(Me.lblDeviceNumber)
        Me.grpDeviceInfo.Controls.Add(Me.lblNetworkName)
        Me.grpDeviceInfo.Controls.Add(Me.lblDeviceType)
        Me.grpDeviceInfo.Controls.Add(Me.Label8)
        Me.grpDeviceInfo.Controls.Add(Me.Label9)
        Me.grpDeviceInfo.Location = New System.Drawing.Point(345, 77)
        Me.grpDeviceInfo.Name = "grpDeviceInfo"
        Me.grpDeviceInfo.Size = New System.Drawing.Size(178, 76)
        Me.grpDeviceInfo.TabIndex = 49
        Me.grpDeviceInfo.TabStop = False
        Me.grpDeviceInfo.Text = "Device Information"
        '
        'lblDeviceNumber
        '
        Me.lblDeviceNumber.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDeviceNumber.Location = New System.Drawing.Point(127, 20)
        Me.lblDeviceNumber.Name = "lblDeviceNumber"
        Me.lblDeviceNumber.Size = New System.Drawing.Size(37, 17)
        Me.lblDeviceNumber.TabIndex = 43
        Me.lblDeviceNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNetworkName
        '
        Me.lblNetworkName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNetworkName.Location = New System.Drawing.Point(65, 46)
        Me.lblNetworkName.Name = "lblNetworkName"
        Me.lblNetworkName.Size = New System.Drawing.Size(56, 17)
        Me.lblNetworkName.TabIndex = 42
        Me.lblNetworkName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDeviceType
        '
        Me.lblDeviceType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDeviceType.Location = New System.Drawing.Point(65, 20)
        Me.lblDeviceType.Name = "lblDeviceType"
        Me.lblDeviceType.Size = New System.Drawing.Size(56, 17)
        Me.lblDeviceType.TabIndex = 41
        Me.lblDeviceType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(9, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(50, 13)
        Me.Label8.TabIndex = 40
        Me.Label8.Text = "Network:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(15, 22)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(44, 13)
        Me.Label9.TabIndex = 39
        Me.Label9.Text = "Device:"
        '
        'btnGetBlockData
        '
        Me.btnGetBlockData.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGetBlockData.Location = New System.Drawing.Point(547, 159)
        Me.btnGetBlockData.Name = "btnGetBlockData"
        Me.btnGetBlockData.Size = New System.Drawing.Size(109, 23)
        Me.btnGetBlockData.TabIndex = 28
        Me.btnGetBlockData.Text = "Get Block Data"
        Me.btnGetBlockData.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblCollectedBlockCount)
        Me.GroupBox2.Controls.Add(Me.lblTotalBlockCount)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.lblBlockCount)
        Me.GroupBox2.Location = New System.Drawing.Point(189, 77)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(150, 76)
        Me.GroupBox2.TabIndex = 48
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Block Counts"
        '
        'lblCollectedBlockCount
        '
        Me.lblCollectedBlockCount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCollectedBlockCount.Location = New System.Drawing.Point(101, 45)
        Me.lblCollectedBlockCount.Name = "lblCollectedBlockCount"
        Me.lblCollectedBlockCount.Size = New System.Drawing.Size(37, 17)
        Me.lblCollectedBlockCount.TabIndex = 38
        Me.lblCollectedBlockCount.Text = "0"
        Me.lblCollectedBlockCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTotalBlockCount
        '
        Me.lblTotalBlockCount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTotalBlockCount.Location = New System.Drawing.Point(101, 20)
        Me.lblTotalBlockCount.Name = "lblTotalBlockCount"
        Me.lblTotalBlockCount.Size = New System.Drawing.Size(37, 17)
        Me.lblTotalBlockCount.TabIndex = 37
        Me.lblTotalBlockCount.Text = "TBD"
        Me.lblTotalBlockCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(89, 13)
        Me.Label5.TabIndex = 36
        Me.Label5.Text = "Collected Blocks:"
        '
        'lblBlockCount
        '
        Me.lblBlockCount.AutoSize = True
        Me.lblBlockCount.Location = New System.Drawing.Point(26, 22)
        Me.lblBlockCount.Name = "lblBlockCount"
        Me.lblBlockCount.Size = New System.Drawing.Size(69, 13)
        Me.lblBlockCount.TabIndex = 35
        Me.lblBlockCount.Text = "Total Blocks:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtUserName)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtPassword)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 77)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(170, 76)
        Me.GroupBox1.TabIndex = 47
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Device Login"
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(81, 19)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(83, 20)
        Me.txtUserName.TabIndex = 29
        Me.txtUserName.Text = "USER"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 13)
        Me.Label3.TabIndex = 30
        Me.Label3.Text = "User Name:"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(81, 45)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(83, 20)
        Me.txtPassword.TabIndex = 31
        Me.txtPassword.Text = "PASS"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(19, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 13)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Password:"
        '
        'btnClosePort
        '
        Me.btnClosePort.Location = New System.Drawing.Point(175, 159)
        Me.btnClosePort.Name = "btnClosePort"
        Me.btnClosePort.Size = New System.Drawing.Size(75, 23)
        Me.btnClosePort.TabIndex = 46
        Me.btnClosePort.TabStop = False
        Me.btnClosePort.Text = "Close Port"
        Me.btnClosePort.UseVisualStyleBackColor = True
        '
        'btnOpenPort
        '
        Me.btnOpenPort.Location = New System.Drawing.Point(13, 159)
        Me.btnOpenPort.Name = "btnOpenPort"
        Me.btnOpenPort.Size = New System.Drawing.Size(75, 23)
        Me.btnOpenPort.TabIndex = 45
        Me.btnOpenPort.TabStop = False
        Me.btnOpenPort.Text = "Open Port"
        Me.btnOpenPort.UseVisualStyleBackColor = True
        '
        'btnModemDial
        '
        Me.btnModemDial.Enabled = False
        Me.btnModemDial.Location = New System.Drawing.Point(94, 159)
        Me.btnModemDial.Name = "btnModemDial"
        Me.btnModemDial.Size = New System.Drawing.Size(75, 23)
        Me.btnModemDial.TabIndex = 42
        Me.btnModemDial.Text = "Dial Now"
        Me.btnModemDial.UseVisualStyleBackColor = True
        '
        'btnStopMain
        '
        Me.btnStopMain.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStopMain.Enabled = False
        Me.btnStopMain.Location = New System.Drawing.Point(581, 184)
        Me.btnStopMain.Name = "btnStopMain"
        Me.btnStopMain.Size = New System.Drawing.Size(75, 23)
        Me.btnStopMain.TabIndex = 37
        Me.btnStopMain.Text = "Stop"
        Me.btnStopMain.UseVisualStyleBackColor = True
        '
        'btnGetUserPass
        '
        Me.btnGetUserPass.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGetUserPass.Location = New System.Drawing.Point(432, 159)
        Me.btnGetUserPass.Name = "btnGetUserPass"
        Me.btnGetUserPass.Size = New System.Drawing.Size(109, 23)
        Me.btnGetUserPass.TabIndex = 36
        Me.btnGetUserPass.Text = "Get User/Pass"
        Me.btnGetUserPass.UseVisualStyleBackColor = True
        Me.btnGetUserPass.Visible = False
        '
        'pbBlocks
        '
        Me.pbBlocks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbBlocks.Location = New System.Drawing.Point(13, 186)
        Me.pbBlocks.Name = "pbBlocks"
        Me.pbBlocks.Size = New System.Drawing.Size(563, 19)
        Me.pbBlocks.TabIndex = 34
        '
        'txtCaptureLog
        '
        Me.txtCaptureLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCaptureLog.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCaptureLog.Location = New System.Drawing.Point(13, 213)
        Me.txtCaptureLog.Multiline = True
        Me.txtCaptureLog.Name = "txtCaptureLog"
        Me.txtCaptureLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtCaptureLog.Size = New System.Drawing.Size(644, 86)
        Me.txtCaptureLog.TabIndex = 33
        '
        'tbpVt100
        '
        Me.tbpVt100.Controls.Add(Me.btnSendUpArrow)
        Me.tbpVt100.Controls.Add(Me.btnSendDownArrow)
        Me.tbpVt100.Controls.Add(Me.btnStopTerminal)
        Me.tbpVt100.Controls.Add(Me.btnSendLeftArrow)
        Me.tbpVt100.Controls.Add(Me.btnSendRightArrow)
        Me.tbpVt100.Controls.Add(Me.btnSendPlus)
        Me.tbpVt100.Controls.Add(Me.btnSendCR)
        Me.tbpVt100.Controls.Add(Me.btnSendEsc)
        Me.tbpVt100.Controls.Add(Me.txtSend)
        Me.tbpVt100.Controls.Add(Me.btnSend)
        Me.tbpVt100.Controls.Add(Me.Label1)
        Me.tbpVt100.Controls.Add(Me.lvVt100)
        Me.tbpVt100.Location = New System.Drawing.Point(4, 22)
        Me.tbpVt100.Name = "tbpVt100"
        Me.tbpVt100.Size = New System.Drawing.Size(672, 311)
        Me.tbpVt100.TabIndex = 4
        Me.tbpVt100.Text = "VT 100"
        Me.tbpVt100.UseVisualStyleBackColor = True
        '
        'btnSendUpArrow
        '
        Me.btnSendUpArrow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSendUpArrow.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnSendUpArrow.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSendUpArrow.Location = New System.Drawing.Point(101, 282)
        Me.btnSendUpArrow.Name = "btnSendUpArrow"
        Me.btnSendUpArrow.Size = New System.Drawing.Size(32, 23)
        Me.btnSendUpArrow.TabIndex = 47
        Me.btnSendUpArrow.TabStop = False
        Me.btnSendUpArrow.Text = "^"
        '
        'btnSendDownArrow
        '
        Me.btnSendDownArrow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSendDownArrow.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnSendDownArrow.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSendDownArrow.Location = New System.Drawing.Point(139, 282)
        Me.btnSendDownArrow.Name = "btnSendDownArrow"
        Me.btnSendDownArrow.Size = New System.Drawing.Size(32, 23)
        Me.btnSendDownArrow.TabIndex = 46
        Me.btnSendDownArrow.TabStop = False
        Me.btnSendDownArrow.Text = "V"
        '
        'btnStopTerminal
        '
        Me.btnStopTerminal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStopTerminal.Enabled = False
        Me.btnStopTerminal.Location = New System.Drawing.Point(368, 282)
        Me.btnStopTerminal.Name = "btnStopTerminal"
        Me.btnStopTerminal.Size = New System.Drawing.Size(75, 23)
        Me.btnStopTerminal.TabIndex = 45
        Me.btnStopTerminal.TabStop = False
        Me.btnStopTerminal.Text = "Stop"
        Me.btnStopTerminal.UseVisualStyleBackColor = True
        '
        'btnSendLeftArrow
        '
        Me.btnSendLeftArrow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSendLeftArrow.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnSendLeftArrow.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSendLeftArrow.Location = New System.Drawing.Point(191, 282)
        Me.btnSendLeftArrow.Name = "btnSendLeftArrow"
        Me.btnSendLeftArrow.Size = New System.Drawing.Size(32, 23)
        Me.btnSendLeftArrow.TabIndex = 42
        Me.btnSendLeftArrow.TabStop = False
        Me.btnSendLeftArrow.Text = "<"
        '
        'btnSendRightArrow
        '
        Me.btnSendRightArrow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSendRightArrow.Font = New System.Drawing.Font("Wingdings", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.btnSendRightArrow.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSendRightArrow.Location = New System.Drawing.Point(229, 282)
        Me.btnSendRightArrow.Name = "btnSendRightArrow"
        Me.btnSendRightArrow.Size = New System.Drawing.Size(32, 23)
        Me.btnSendRightArrow.TabIndex = 41
        Me.btnSendRightArrow.TabStop = False
        Me.btnSendRightArrow.Text = ">"
        '
        'btnSendPlus
        '
        Me.btnSendPlus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSendPlus.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSendPlus.Location = New System.Drawing.Point(286, 282)
        Me.btnSendPlus.Name = "btnSendPlus"
        Me.btnSendPlus.Size = New System.Drawing.Size(32, 23)
        Me.btnSendPlus.TabIndex = 40
        Me.btnSendPlus.TabStop = False
        Me.btnSendPlus.Text = "+"
        '
        'btnSendCR
        '
        Me.btnSendCR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSendCR.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSendCR.Location = New System.Drawing.Point(9, 281)
        Me.btnSendCR.Name = "btnSendCR"
        Me.btnSendCR.Size = New System.Drawing.Size(32, 23)
        Me.btnSendCR.TabIndex = 39
        Me.btnSendCR.TabStop = False
        Me.btnSendCR.Text = "CR"
        '
        'btnSendEsc
        '
        Me.btnSendEsc.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSendEsc.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSendEsc.Location = New System.Drawing.Point(47, 281)
        Me.btnSendEsc.Name = "btnSendEsc"
        Me.btnSendEsc.Size = New System.Drawing.Size(36, 23)
        Me.btnSendEsc.TabIndex = 38
        Me.btnSendEsc.TabStop = False
        Me.btnSendEsc.Text = "ESC"
        '
        'txtSend
        '
        Me.txtSend.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSend.Location = New System.Drawing.Point(83, 258)
        Me.txtSend.Name = "txtSend"
        Me.txtSend.Size = New System.Drawing.Size(505, 20)
        Me.txtSend.TabIndex = 30
        Me.txtSend.TabStop = False
        '
        'btnSend
        '
        Me.btnSend.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSend.Location = New System.Drawing.Point(594, 257)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(75, 23)
        Me.btnSend.TabIndex = 31
        Me.btnSend.TabStop = False
        Me.btnSend.Text = "Send"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 261)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 13)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Text to Send:"
        '
        'lvVt100
        '
        Me.lvVt100.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvVt100.CursorColumn = 0
        Me.lvVt100.CursorRow = 0
        Me.lvVt100.DebugLog = Nothing
        Me.lvVt100.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvVt100.Location = New System.Drawing.Point(3, 3)
        Me.lvVt100.Name = "lvVt100"
        Me.lvVt100.Size = New System.Drawing.Size(666, 247)
        Me.lvVt100.TabIndex = 0
        Me.lvVt100.TabStop = False
        Me.lvVt100.UseCompatibleStateImageBehavior = False
        '
        'tbpActionLog
        '
        Me.tbpActionLog.Controls.Add(Me.txtActionLog)
        Me.tbpActionLog.Location = New System.Drawing.Point(4, 22)
        Me.tbpActionLog.Name = "tbpActionLog"
        Me.tbpActionLog.Size = New System.Drawing.Size(672, 311)
        Me.tbpActionLog.TabIndex = 2
        Me.tbpActionLog.Text = "Action Log"
        Me.tbpActionLog.UseVisualStyleBackColor = True
        '
        'txtActionLog
        '
        Me.txtActionLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtActionLog.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtActionLog.Location = New System.Drawing.Point(6, 6)
        Me.txtActionLog.Multiline = True
        Me.txtActionLog.Name = "txtActionLog"
        Me.txtActionLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtActionLog.Size = New System.Drawing.Size(663, 302)
        Me.txtActionLog.TabIndex = 5
        Me.txtActionLog.Tag = "False"
        '
        'tbpHexDump
        '
        Me.tbpHexDump.Controls.Add(Me.chkLogToHexDump)
        Me.tbpHexDump.Controls.Add(Me.lvHexOutput)
        Me.tbpHexDump.Location = New System.Drawing.Point(4, 22)
        Me.tbpHexDump.Name = "tbpHexDump"
        Me.tbpHexDump.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpHexDump.Size = New System.Drawing.Size(672, 311)
        Me.tbpHexDump.TabIndex = 1
        Me.tbpHexDump.Tag = "False"
        Me.tbpHexDump.Text = "Hex Dump"
        Me.tbpHexDump.UseVisualStyleBackColor = True
        '
        'chkLogToHexDump
        '
        Me.chkLogToHexDump.AutoSize = True
        Me.chkLogToHexDump.Location = New System.Drawing.Point(6, 6)
        Me.chkLogToHexDump.Name = "chkLogToHexDump"
        Me.chkLogToHexDump.Size = New System.Drawing.Size(186, 17)
        Me.chkLogToHexDump.TabIndex = 1
        Me.chkLogToHexDump.Text = "Log Response Data to Hex Dump"
        Me.chkLogToHexDump.UseVisualStyleBackColor = True
        '
        'lvHexOutput
        '
        Me.lvHexOutput.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvHexOutput.Location = New System.Drawing.Point(6, 25)
        Me.lvHexOutput.Name = "lvHexOutput"
        Me.lvHexOutput.Size = New System.Drawing.Size(663, 280)
        Me.lvHexOutput.TabIndex = 0
        '
        'tbpTerminal
        '
        Me.tbpTerminal.Controls.Add(Me.btnReturnToMainMenu)
        Me.tbpTerminal.Controls.Add(Me.btnLogOff)
        Me.tbpTerminal.Controls.Add(Me.btnClearTerminalLog)
        Me.tbpTerminal.Controls.Add(Me.txtTerminal)
        Me.tbpTerminal.Controls.Add(Me.btnSendByte)
        Me.tbpTerminal.Controls.Add(Me.txtByteToSend)
        Me.tbpTerminal.Controls.Add(Me.Label2)
        Me.tbpTerminal.Location = New System.Drawing.Point(4, 22)
        Me.tbpTerminal.Name = "tbpTerminal"
        Me.tbpTerminal.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpTerminal.Size = New System.Drawing.Size(672, 311)
        Me.tbpTerminal.TabIndex = 0
        Me.tbpTerminal.Tag = "False"
        Me.tbpTerminal.Text = "Terminal"
        Me.tbpTerminal.UseVisualStyleBackColor = True
        '
        'btnReturnToMainMenu
        '
        Me.btnReturnToMainMenu.Location = New System.Drawing.Point(6, 6)
        Me.btnReturnToMainMenu.Name = "btnReturnToMainMenu"
        Me.btnReturnToMainMenu.Size = New System.Drawing.Size(118, 23)
        Me.btnReturnToMainMenu.TabIndex = 35
        Me.btnReturnToMainMenu.Text = "Return to Main Menu"
        Me.btnReturnToMainMenu.UseVisualStyleBackColor = True
        '
        'btnLogOff
        '
        Me.btnLogOff.Location = New System.Drawing.Point(130, 6)
        Me.btnLogOff.Name = "btnLogOff"
        Me.btnLogOff.Size = New System.Drawing.Size(75, 23)
        Me.btnLogOff.TabIndex = 34
        Me.btnLogOff.Text = "Log Off"
        Me.btnLogOff.UseVisualStyleBackColor = True
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuOptions, Me.mnuHelp})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(700, 24)
        Me.mnuMain.TabIndex = 29
        Me.mnuMain.Text = "MenuStrip1"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNew, Me.ToolStripMenuItem1, Me.mnuFileOpen, Me.ToolStripMenuItem2, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(35, 20)
        Me.mnuFile.Text = "&File"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Name = "mnuFileNew"
        Me.mnuFileNew.Size = New System.Drawing.Size(111, 22)
        Me.mnuFileNew.Text = "&New"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(108, 6)
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Name = "mnuFileOpen"
        Me.mnuFileOpen.Size = New System.Drawing.Size(111, 22)
        Me.mnuFileOpen.Text = "&Open"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(108, 6)
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(111, 22)
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuOptions
        '
        Me.mnuOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOptionsCommunications, Me.mnuOptionsSepAdvanced, Me.mnuOptionsAdvanced, Me.mnuOptionsSepAdmin, Me.mnuOptionsAdmin})
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(56, 20)
        Me.mnuOptions.Text = "&Options"
        '
        'mnuOptionsCommunications
        '
        Me.mnuOptionsCommunications.Name = "mnuOptionsCommunications"
        Me.mnuOptionsCommunications.Size = New System.Drawing.Size(162, 22)
        Me.mnuOptionsCommunications.Text = "&Communications"
        '
        'mnuOptionsSepAdvanced
        '
        Me.mnuOptionsSepAdvanced.Name = "mnuOptionsSepAdvanced"
        Me.mnuOptionsSepAdvanced.Size = New System.Drawing.Size(159, 6)
        '
        'mnuOptionsAdvanced
        '
        Me.mnuOptionsAdvanced.Name = "mnuOptionsAdvanced"
        Me.mnuOptionsAdvanced.Size = New System.Drawing.Size(162, 22)
        Me.mnuOptionsAdvanced.Text = "&Advanced"
        '
        'mnuOptionsSepAdmin
        '
        Me.mnuOptionsSepAdmin.Name = "mnuOptionsSepAdmin"
        Me.mnuOptionsSepAdmin.Size = New System.Drawing.Size(159, 6)
        '
        'mnuOptionsAdmin
        '
        Me.mnuOptionsAdmin.Name = "mnuOptionsAdmin"
        Me.mnuOptionsAdmin.Size = New System.Drawing.Size(162, 22)
        Me.mnuOptionsAdmin.Text = "A&dmin"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpUsersGuide, Me.ToolStripSeparator1, Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(40, 20)
        Me.mnuHelp.Text = "&Help"
        '
        'mnuHelpUsersGuide
        '
        Me.mnuHelpUsersGuide.Name = "mnuHelpUsersGuide"
        Me.mnuHelpUsersGuide.Size = New System.Drawing.Size(144, 22)
        Me.mnuHelpUsersGuide.Text = "&User's Guide"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(141, 6)
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(144, 22)
        Me.mnuHelpAbout.Text = "&About"
        '
        'frmCommTerminal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(700, 383)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.mnuMain)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnuMain
        Me.MinimumSize = New System.Drawing.Size(708, 402)
        Me.Name = "frmCommTerminal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Aldenor NW8000 Communications Utility"
        Me.TabControl1.ResumeLayout(False)
        Me.tbpBlockDumpLog.ResumeLayout(False)
        Me.tbpBlockDumpLog.PerformLayout()
        Me.grpStatus.ResumeLayout(False)
        Me.grpStatus.PerformLayout()
        Me.grpTime.ResumeLayout(False)
        Me.grpTime.PerformLayout()
        Me.grpDeviceInfo.ResumeLayout(False)
        Me.grpDeviceInfo.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.tbpVt100.ResumeLayout(False)
        Me.tbpVt100.PerformLayout()
        Me.tbpActionLog.ResumeLayout(False)
        Me.tbpActionLog.PerformLayout()
        Me.tbpHexDump.ResumeLayout(False)
        Me.tbpHexDump.PerformLayout()
        Me.tbpTerminal.ResumeLayout(False)
        Me.tbpTerminal.PerformLayout()
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
