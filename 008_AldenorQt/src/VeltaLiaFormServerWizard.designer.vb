Imports Aldenor.Windows.Forms.SwForm
Imports Aldenor.IO.SwFile
Imports Aldenor.Types.SwTypeConversion
Imports Aldenor.Types.SwMessageCollection

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaFormServerWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VeltaLiaFormServerWizard))
        Me.txtInstallerPassword = New System.Windows.Forms.TextBox
        Me.txtInstallerUsername = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.rbtSqlAuthentication = New System.Windows.Forms.RadioButton
        Me.tpStep5 = New System.Windows.Forms.TabPage
        Me.chkUseDefaultAldenorUser = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtAldenorPassword = New System.Windows.Forms.TextBox
        Me.txtAldenorUsername = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtDatabaseName = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.rbtWindowsAuthentication = New System.Windows.Forms.RadioButton
        Me.pbDatabaseStatus = New System.Windows.Forms.ProgressBar
        Me.btnInstall = New System.Windows.Forms.Button
        Me.Label18 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnPrevious = New System.Windows.Forms.Button
        Me.chkPerformUpgrades = New System.Windows.Forms.CheckBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblSqlStatus = New System.Windows.Forms.Label
        Me.tpStep6 = New System.Windows.Forms.TabPage
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.tpStep2 = New System.Windows.Forms.TabPage
        Me.txtServerAddress = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.cmbServer = New System.Windows.Forms.ComboBox
        Me.btnRefreshServerList = New System.Windows.Forms.Button
        Me.rbtInternetServer = New System.Windows.Forms.RadioButton
        Me.rbtLanServer = New System.Windows.Forms.RadioButton
        Me.Label6 = New System.Windows.Forms.Label
        Me.fnbFileServer = New Aldenor.IO.FolderNameBrowser
        Me.tcSqlWizard = New System.Windows.Forms.TabControl
        Me.tpStep1 = New System.Windows.Forms.TabPage
        Me.lblProposedPath = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.txtAldenorStudioFolder = New System.Windows.Forms.TextBox
        Me.lblFileServerMessage = New System.Windows.Forms.Label
        Me.tpStep3 = New System.Windows.Forms.TabPage
        Me.Label10 = New System.Windows.Forms.Label
        Me.tpStep4 = New System.Windows.Forms.TabPage
        Me.Label26 = New System.Windows.Forms.Label
        Me.pbSqlMixedMode = New System.Windows.Forms.PictureBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.btnTestConnection = New System.Windows.Forms.Button
        Me.tpStep5.SuspendLayout()
        Me.tpStep6.SuspendLayout()
        Me.tpStep2.SuspendLayout()
        Me.tcSqlWizard.SuspendLayout()
        Me.tpStep1.SuspendLayout()
        Me.tpStep3.SuspendLayout()
        Me.tpStep4.SuspendLayout()
        CType(Me.pbSqlMixedMode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtInstallerPassword
        '
        Me.txtInstallerPassword.Enabled = False
        Me.txtInstallerPassword.Location = New System.Drawing.Point(137, 357)
        Me.txtInstallerPassword.Name = "txtInstallerPassword"
        Me.txtInstallerPassword.Size = New System.Drawing.Size(136, 20)
        Me.txtInstallerPassword.TabIndex = 11
        Me.txtInstallerPassword.UseSystemPasswordChar = True
        '
        'txtInstallerUsername
        '
        Me.txtInstallerUsername.Enabled = False
        Me.txtInstallerUsername.Location = New System.Drawing.Point(137, 331)
        Me.txtInstallerUsername.Name = "txtInstallerUsername"
        Me.txtInstallerUsername.Size = New System.Drawing.Size(136, 20)
        Me.txtInstallerUsername.TabIndex = 10
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(75, 360)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 13)
        Me.Label11.TabIndex = 9
        Me.Label11.Text = "Password:"
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(7, 53)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(750, 35)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "A new Database will be create on the SQL Server.  You should avoid special charac" & _
            "ters in the database name (spaces are allowed)."
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(7, 53)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(747, 34)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Aldenor Studio will need to log into the SQL Server to initially create the dat" & _
            "abase and its tables.  This information is not saved and will not be used again." & _
            ""
        '
        'Label20
        '
        Me.Label20.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label20.Location = New System.Drawing.Point(26, 245)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(725, 66)
        Me.Label20.TabIndex = 14
        Me.Label20.Text = resources.GetString("Label20.Text")
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(43, 94)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(87, 13)
        Me.Label17.TabIndex = 5
        Me.Label17.Text = "Database Name:"
        '
        'Label19
        '
        Me.Label19.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label19.Location = New System.Drawing.Point(26, 128)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(728, 66)
        Me.Label19.TabIndex = 13
        Me.Label19.Text = resources.GetString("Label19.Text")
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(68, 334)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(63, 13)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "User Name:"
        '
        'rbtSqlAuthentication
        '
        Me.rbtSqlAuthentication.AutoSize = True
        Me.rbtSqlAuthentication.Location = New System.Drawing.Point(10, 214)
        Me.rbtSqlAuthentication.Name = "rbtSqlAuthentication"
        Me.rbtSqlAuthentication.Size = New System.Drawing.Size(173, 17)
        Me.rbtSqlAuthentication.TabIndex = 7
        Me.rbtSqlAuthentication.Text = "Use SQL Server Authentication"
        Me.rbtSqlAuthentication.UseVisualStyleBackColor = True
        '
        'tpStep5
        '
        Me.tpStep5.Controls.Add(Me.chkUseDefaultAldenorUser)
        Me.tpStep5.Controls.Add(Me.Label3)
        Me.tpStep5.Controls.Add(Me.txtAldenorPassword)
        Me.tpStep5.Controls.Add(Me.txtAldenorUsername)
        Me.tpStep5.Controls.Add(Me.Label14)
        Me.tpStep5.Controls.Add(Me.Label15)
        Me.tpStep5.Controls.Add(Me.Label13)
        Me.tpStep5.Controls.Add(Me.Label4)
        Me.tpStep5.Controls.Add(Me.Label17)
        Me.tpStep5.Controls.Add(Me.txtDatabaseName)
        Me.tpStep5.Controls.Add(Me.Label16)
        Me.tpStep5.Location = New System.Drawing.Point(4, 22)
        Me.tpStep5.Name = "tpStep5"
        Me.tpStep5.Padding = New System.Windows.Forms.Padding(3)
        Me.tpStep5.Size = New System.Drawing.Size(760, 421)
        Me.tpStep5.TabIndex = 3
        Me.tpStep5.Text = "Step 5"
        Me.tpStep5.UseVisualStyleBackColor = True
        '
        'chkUseDefaultAldenorUser
        '
        Me.chkUseDefaultAldenorUser.AutoSize = True
        Me.chkUseDefaultAldenorUser.Checked = True
        Me.chkUseDefaultAldenorUser.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseDefaultAldenorUser.Location = New System.Drawing.Point(136, 325)
        Me.chkUseDefaultAldenorUser.Name = "chkUseDefaultAldenorUser"
        Me.chkUseDefaultAldenorUser.Size = New System.Drawing.Size(217, 17)
        Me.chkUseDefaultAldenorUser.TabIndex = 24
        Me.chkUseDefaultAldenorUser.Text = "Use a Default User Name and Password"
        Me.chkUseDefaultAldenorUser.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(7, 172)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(719, 77)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = resources.GetString("Label3.Text")
        '
        'txtAldenorPassword
        '
        Me.txtAldenorPassword.Enabled = False
        Me.txtAldenorPassword.Location = New System.Drawing.Point(136, 288)
        Me.txtAldenorPassword.Name = "txtAldenorPassword"
        Me.txtAldenorPassword.Size = New System.Drawing.Size(184, 20)
        Me.txtAldenorPassword.TabIndex = 22
        Me.txtAldenorPassword.UseSystemPasswordChar = True
        '
        'txtAldenorUsername
        '
        Me.txtAldenorUsername.Enabled = False
        Me.txtAldenorUsername.Location = New System.Drawing.Point(136, 262)
        Me.txtAldenorUsername.Name = "txtAldenorUsername"
        Me.txtAldenorUsername.Size = New System.Drawing.Size(184, 20)
        Me.txtAldenorUsername.TabIndex = 21
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(74, 291)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(56, 13)
        Me.Label14.TabIndex = 20
        Me.Label14.Text = "Password:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(67, 265)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(63, 13)
        Me.Label15.TabIndex = 19
        Me.Label15.Text = "User Name:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(6, 152)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(702, 20)
        Me.Label13.TabIndex = 18
        Me.Label13.Text = "SQL Server Setup: Specify the SQL Server User Account for Aldenor Studio To Use"
        '
        'txtDatabaseName
        '
        Me.txtDatabaseName.Location = New System.Drawing.Point(136, 91)
        Me.txtDatabaseName.Name = "txtDatabaseName"
        Me.txtDatabaseName.Size = New System.Drawing.Size(184, 20)
        Me.txtDatabaseName.TabIndex = 4
        Me.txtDatabaseName.Text = "Aldenor Studio"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(6, 20)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(617, 20)
        Me.Label16.TabIndex = 3
        Me.Label16.Text = "SQL Server Setup: Specify the Name of the SQL Server Database to Create"
        '
        'rbtWindowsAuthentication
        '
        Me.rbtWindowsAuthentication.AutoSize = True
        Me.rbtWindowsAuthentication.Checked = True
        Me.rbtWindowsAuthentication.Location = New System.Drawing.Point(10, 100)
        Me.rbtWindowsAuthentication.Name = "rbtWindowsAuthentication"
        Me.rbtWindowsAuthentication.Size = New System.Drawing.Size(162, 17)
        Me.rbtWindowsAuthentication.TabIndex = 6
        Me.rbtWindowsAuthentication.TabStop = True
        Me.rbtWindowsAuthentication.Text = "Use Windows Authentication"
        Me.rbtWindowsAuthentication.UseVisualStyleBackColor = True
        '
        'pbDatabaseStatus
        '
        Me.pbDatabaseStatus.Location = New System.Drawing.Point(43, 164)
        Me.pbDatabaseStatus.Name = "pbDatabaseStatus"
        Me.pbDatabaseStatus.Size = New System.Drawing.Size(471, 19)
        Me.pbDatabaseStatus.TabIndex = 7
        '
        'btnInstall
        '
        Me.btnInstall.Location = New System.Drawing.Point(43, 91)
        Me.btnInstall.Name = "btnInstall"
        Me.btnInstall.Size = New System.Drawing.Size(99, 23)
        Me.btnInstall.TabIndex = 6
        Me.btnInstall.Text = "Create Database"
        Me.btnInstall.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(6, 20)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(332, 20)
        Me.Label18.TabIndex = 4
        Me.Label18.Text = "SQL Server Setup: Create the Database"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(705, 465)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 21
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Location = New System.Drawing.Point(15, 479)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(312, 13)
        Me.LinkLabel2.TabIndex = 20
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "Tell Me More About Setting Up a Database for Aldenor Studio"
        Me.LinkLabel2.Visible = False
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.Location = New System.Drawing.Point(601, 465)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 19
        Me.btnNext.Text = "Next >>"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnPrevious
        '
        Me.btnPrevious.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrevious.Enabled = False
        Me.btnPrevious.Location = New System.Drawing.Point(520, 465)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(75, 23)
        Me.btnPrevious.TabIndex = 18
        Me.btnPrevious.Text = "<< Previous"
        Me.btnPrevious.UseVisualStyleBackColor = True
        '
        'chkPerformUpgrades
        '
        Me.chkPerformUpgrades.AutoSize = True
        Me.chkPerformUpgrades.Checked = True
        Me.chkPerformUpgrades.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkPerformUpgrades.Location = New System.Drawing.Point(43, 121)
        Me.chkPerformUpgrades.Name = "chkPerformUpgrades"
        Me.chkPerformUpgrades.Size = New System.Drawing.Size(111, 17)
        Me.chkPerformUpgrades.TabIndex = 12
        Me.chkPerformUpgrades.Text = "Perform Upgrades"
        Me.chkPerformUpgrades.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(148, 96)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(275, 13)
        Me.Label22.TabIndex = 11
        Me.Label22.Text = "Create and install the database tables on the SQL Server"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 53)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(300, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "You are now ready to create the database on the SQL Server."
        '
        'lblSqlStatus
        '
        Me.lblSqlStatus.AutoSize = True
        Me.lblSqlStatus.Location = New System.Drawing.Point(40, 139)
        Me.lblSqlStatus.Name = "lblSqlStatus"
        Me.lblSqlStatus.Size = New System.Drawing.Size(40, 13)
        Me.lblSqlStatus.TabIndex = 8
        Me.lblSqlStatus.Text = "Status:"
        '
        'tpStep6
        '
        Me.tpStep6.Controls.Add(Me.chkPerformUpgrades)
        Me.tpStep6.Controls.Add(Me.Label22)
        Me.tpStep6.Controls.Add(Me.Label5)
        Me.tpStep6.Controls.Add(Me.lblSqlStatus)
        Me.tpStep6.Controls.Add(Me.pbDatabaseStatus)
        Me.tpStep6.Controls.Add(Me.btnInstall)
        Me.tpStep6.Controls.Add(Me.Label18)
        Me.tpStep6.Location = New System.Drawing.Point(4, 22)
        Me.tpStep6.Name = "tpStep6"
        Me.tpStep6.Padding = New System.Windows.Forms.Padding(3)
        Me.tpStep6.Size = New System.Drawing.Size(760, 421)
        Me.tpStep6.TabIndex = 4
        Me.tpStep6.Text = "Step 6"
        Me.tpStep6.UseVisualStyleBackColor = True
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(455, 145)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(274, 13)
        Me.LinkLabel1.TabIndex = 14
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "How Do I Install the Free Microsoft SQL Server Express?"
        Me.LinkLabel1.Visible = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(6, 53)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(748, 92)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(5, 20)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(434, 20)
        Me.Label23.TabIndex = 1
        Me.Label23.Text = "File Server Setup: Specify the Server Files Root Path"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(347, 285)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(250, 13)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "(e.g. 203.0.113.16 or sql.ourcompany.example)"
        '
        'tpStep2
        '
        Me.tpStep2.Controls.Add(Me.LinkLabel1)
        Me.tpStep2.Controls.Add(Me.Label1)
        Me.tpStep2.Controls.Add(Me.Label9)
        Me.tpStep2.Controls.Add(Me.txtServerAddress)
        Me.tpStep2.Controls.Add(Me.Label8)
        Me.tpStep2.Controls.Add(Me.Label7)
        Me.tpStep2.Controls.Add(Me.cmbServer)
        Me.tpStep2.Controls.Add(Me.btnRefreshServerList)
        Me.tpStep2.Controls.Add(Me.rbtInternetServer)
        Me.tpStep2.Controls.Add(Me.rbtLanServer)
        Me.tpStep2.Controls.Add(Me.Label6)
        Me.tpStep2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpStep2.Location = New System.Drawing.Point(4, 22)
        Me.tpStep2.Name = "tpStep2"
        Me.tpStep2.Padding = New System.Windows.Forms.Padding(3)
        Me.tpStep2.Size = New System.Drawing.Size(760, 421)
        Me.tpStep2.TabIndex = 0
        Me.tpStep2.Text = "Step 2"
        Me.tpStep2.UseVisualStyleBackColor = True
        '
        'txtServerAddress
        '
        Me.txtServerAddress.Enabled = False
        Me.txtServerAddress.Location = New System.Drawing.Point(142, 282)
        Me.txtServerAddress.Name = "txtServerAddress"
        Me.txtServerAddress.Size = New System.Drawing.Size(199, 20)
        Me.txtServerAddress.TabIndex = 11
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(38, 285)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(98, 13)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "IP Address or URL:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(38, 200)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 13)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Server Name:"
        '
        'cmbServer
        '
        Me.cmbServer.FormattingEnabled = True
        Me.cmbServer.Location = New System.Drawing.Point(116, 197)
        Me.cmbServer.Name = "cmbServer"
        Me.cmbServer.Size = New System.Drawing.Size(156, 21)
        Me.cmbServer.TabIndex = 8
        '
        'btnRefreshServerList
        '
        Me.btnRefreshServerList.Location = New System.Drawing.Point(278, 197)
        Me.btnRefreshServerList.Name = "btnRefreshServerList"
        Me.btnRefreshServerList.Size = New System.Drawing.Size(63, 23)
        Me.btnRefreshServerList.TabIndex = 9
        Me.btnRefreshServerList.Text = "Refresh"
        Me.btnRefreshServerList.UseVisualStyleBackColor = True
        '
        'rbtInternetServer
        '
        Me.rbtInternetServer.AutoSize = True
        Me.rbtInternetServer.Location = New System.Drawing.Point(20, 248)
        Me.rbtInternetServer.Name = "rbtInternetServer"
        Me.rbtInternetServer.Size = New System.Drawing.Size(340, 17)
        Me.rbtInternetServer.TabIndex = 2
        Me.rbtInternetServer.Text = "Connect over the Internet, Local Area Network or VPN Connection"
        Me.rbtInternetServer.UseVisualStyleBackColor = True
        '
        'rbtLanServer
        '
        Me.rbtLanServer.AutoSize = True
        Me.rbtLanServer.Checked = True
        Me.rbtLanServer.Location = New System.Drawing.Point(20, 164)
        Me.rbtLanServer.Name = "rbtLanServer"
        Me.rbtLanServer.Size = New System.Drawing.Size(329, 17)
        Me.rbtLanServer.TabIndex = 1
        Me.rbtLanServer.TabStop = True
        Me.rbtLanServer.Text = "Connect over the Local Area Network or a VPN Connection only"
        Me.rbtLanServer.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(6, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(343, 20)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "SQL Server Setup: Select the SQL Server"
        '
        'fnbFileServer
        '
        Me.fnbFileServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbFileServer.DefaultRootFolderName = ""
        Me.fnbFileServer.FolderName = ""
        Me.fnbFileServer.LabelText = "Network Path:"
        Me.fnbFileServer.Location = New System.Drawing.Point(9, 159)
        Me.fnbFileServer.Name = "fnbFileServer"
        Me.fnbFileServer.OpenDialogTitle = "Select a Folder"
        Me.fnbFileServer.Size = New System.Drawing.Size(745, 24)
        Me.fnbFileServer.TabIndex = 3
        '
        'tcSqlWizard
        '
        Me.tcSqlWizard.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tcSqlWizard.Controls.Add(Me.tpStep1)
        Me.tcSqlWizard.Controls.Add(Me.tpStep2)
        Me.tcSqlWizard.Controls.Add(Me.tpStep3)
        Me.tcSqlWizard.Controls.Add(Me.tpStep4)
        Me.tcSqlWizard.Controls.Add(Me.tpStep5)
        Me.tcSqlWizard.Controls.Add(Me.tpStep6)
        Me.tcSqlWizard.Location = New System.Drawing.Point(12, 12)
        Me.tcSqlWizard.Multiline = True
        Me.tcSqlWizard.Name = "tcSqlWizard"
        Me.tcSqlWizard.SelectedIndex = 0
        Me.tcSqlWizard.Size = New System.Drawing.Size(768, 447)
        Me.tcSqlWizard.TabIndex = 17
        '
        'tpStep1
        '
        Me.tpStep1.Controls.Add(Me.lblProposedPath)
        Me.tpStep1.Controls.Add(Me.Label28)
        Me.tpStep1.Controls.Add(Me.Label27)
        Me.tpStep1.Controls.Add(Me.txtAldenorStudioFolder)
        Me.tpStep1.Controls.Add(Me.fnbFileServer)
        Me.tpStep1.Controls.Add(Me.lblFileServerMessage)
        Me.tpStep1.Controls.Add(Me.Label23)
        Me.tpStep1.Location = New System.Drawing.Point(4, 22)
        Me.tpStep1.Name = "tpStep1"
        Me.tpStep1.Padding = New System.Windows.Forms.Padding(3)
        Me.tpStep1.Size = New System.Drawing.Size(760, 421)
        Me.tpStep1.TabIndex = 5
        Me.tpStep1.Text = "Step 1"
        Me.tpStep1.UseVisualStyleBackColor = True
        '
        'lblProposedPath
        '
        Me.lblProposedPath.AutoSize = True
        Me.lblProposedPath.Font = New System.Drawing.Font("Lucida Console", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProposedPath.Location = New System.Drawing.Point(100, 248)
        Me.lblProposedPath.Name = "lblProposedPath"
        Me.lblProposedPath.Size = New System.Drawing.Size(125, 12)
        Me.lblProposedPath.TabIndex = 7
        Me.lblProposedPath.Text = "lblProposedPath"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(14, 248)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(80, 13)
        Me.Label28.TabIndex = 6
        Me.Label28.Text = "Proposed Path:"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(14, 192)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(70, 13)
        Me.Label27.TabIndex = 5
        Me.Label27.Text = "Folder Name:"
        '
        'txtAldenorStudioFolder
        '
        Me.txtAldenorStudioFolder.Location = New System.Drawing.Point(90, 189)
        Me.txtAldenorStudioFolder.Name = "txtAldenorStudioFolder"
        Me.txtAldenorStudioFolder.Size = New System.Drawing.Size(189, 20)
        Me.txtAldenorStudioFolder.TabIndex = 4
        Me.txtAldenorStudioFolder.Text = "Aldenor Studio Data"
        '
        'lblFileServerMessage
        '
        Me.lblFileServerMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFileServerMessage.Location = New System.Drawing.Point(6, 53)
        Me.lblFileServerMessage.Name = "lblFileServerMessage"
        Me.lblFileServerMessage.Size = New System.Drawing.Size(748, 103)
        Me.lblFileServerMessage.TabIndex = 2
        Me.lblFileServerMessage.Text = resources.GetString("lblFileServerMessage.Text")
        '
        'tpStep3
        '
        Me.tpStep3.Controls.Add(Me.Label20)
        Me.tpStep3.Controls.Add(Me.Label19)
        Me.tpStep3.Controls.Add(Me.Label2)
        Me.tpStep3.Controls.Add(Me.txtInstallerPassword)
        Me.tpStep3.Controls.Add(Me.txtInstallerUsername)
        Me.tpStep3.Controls.Add(Me.Label11)
        Me.tpStep3.Controls.Add(Me.Label12)
        Me.tpStep3.Controls.Add(Me.rbtSqlAuthentication)
        Me.tpStep3.Controls.Add(Me.rbtWindowsAuthentication)
        Me.tpStep3.Controls.Add(Me.Label10)
        Me.tpStep3.Location = New System.Drawing.Point(4, 22)
        Me.tpStep3.Name = "tpStep3"
        Me.tpStep3.Padding = New System.Windows.Forms.Padding(3)
        Me.tpStep3.Size = New System.Drawing.Size(760, 421)
        Me.tpStep3.TabIndex = 1
        Me.tpStep3.Text = "Step 3"
        Me.tpStep3.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(6, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(647, 20)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "SQL Server Setup: Specify How to Log Into SQL Server to Create the Database"
        '
        'tpStep4
        '
        Me.tpStep4.Controls.Add(Me.Label26)
        Me.tpStep4.Controls.Add(Me.pbSqlMixedMode)
        Me.tpStep4.Controls.Add(Me.Label25)
        Me.tpStep4.Controls.Add(Me.Label24)
        Me.tpStep4.Controls.Add(Me.Label21)
        Me.tpStep4.Controls.Add(Me.btnTestConnection)
        Me.tpStep4.Location = New System.Drawing.Point(4, 22)
        Me.tpStep4.Name = "tpStep4"
        Me.tpStep4.Padding = New System.Windows.Forms.Padding(3)
        Me.tpStep4.Size = New System.Drawing.Size(760, 421)
        Me.tpStep4.TabIndex = 2
        Me.tpStep4.Text = "Step 4"
        Me.tpStep4.UseVisualStyleBackColor = True
        '
        'Label26
        '
        Me.Label26.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label26.Location = New System.Drawing.Point(7, 53)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(725, 30)
        Me.Label26.TabIndex = 17
        Me.Label26.Text = "Aldenor Studio now has enough information to test the connection to your SQL Se" & _
            "rver."
        '
        'pbSqlMixedMode
        '
        Me.pbSqlMixedMode.Location = New System.Drawing.Point(19, 188)
        Me.pbSqlMixedMode.Name = "pbSqlMixedMode"
        Me.pbSqlMixedMode.Size = New System.Drawing.Size(705, 179)
        Me.pbSqlMixedMode.TabIndex = 16
        Me.pbSqlMixedMode.TabStop = False
        '
        'Label25
        '
        Me.Label25.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label25.Location = New System.Drawing.Point(16, 149)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(725, 36)
        Me.Label25.TabIndex = 15
        Me.Label25.Text = resources.GetString("Label25.Text")
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(6, 20)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(295, 20)
        Me.Label24.TabIndex = 13
        Me.Label24.Text = "SQL Server Setup: Test Connection"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(162, 98)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(366, 13)
        Me.Label21.TabIndex = 12
        Me.Label21.Text = "Check that you have a valid connection to the SQL Server before beginning"
        '
        'btnTestConnection
        '
        Me.btnTestConnection.Location = New System.Drawing.Point(49, 93)
        Me.btnTestConnection.Name = "btnTestConnection"
        Me.btnTestConnection.Size = New System.Drawing.Size(107, 23)
        Me.btnTestConnection.TabIndex = 11
        Me.btnTestConnection.Text = "Test Connection..."
        Me.btnTestConnection.UseVisualStyleBackColor = True
        '
        'VeltaLiaFormServerWizard
        ' 
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 500)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnPrevious)
        Me.Controls.Add(Me.tcSqlWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "VeltaLiaFormServerWizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Server Setup Wizard"
        Me.tpStep5.ResumeLayout(False)
        Me.tpStep5.PerformLayout()
        Me.tpStep6.ResumeLayout(False)
        Me.tpStep6.PerformLayout()
        Me.tpStep2.ResumeLayout(False)
        Me.tpStep2.PerformLayout()
        Me.tcSqlWizard.ResumeLayout(False)
        Me.tpStep1.ResumeLayout(False)
        Me.tpStep1.PerformLayout()
        Me.tpStep3.ResumeLayout(False)
        Me.tpStep3.PerformLayout()
        Me.tpStep4.ResumeLayout(False)
        Me.tpStep4.PerformLayout()
        CType(Me.pbSqlMixedMode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtInstallerPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtInstallerUsername As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents rbtSqlAuthentication As System.Windows.Forms.RadioButton
    Friend WithEvents tpStep5 As System.Windows.Forms.TabPage
    Friend WithEvents txtDatabaseName As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents rbtWindowsAuthentication As System.Windows.Forms.RadioButton
    Friend WithEvents pbDatabaseStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents btnInstall As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents chkPerformUpgrades As System.Windows.Forms.CheckBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblSqlStatus As System.Windows.Forms.Label
    Friend WithEvents tpStep6 As System.Windows.Forms.TabPage
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tpStep2 As System.Windows.Forms.TabPage
    Friend WithEvents txtServerAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbServer As System.Windows.Forms.ComboBox
    Friend WithEvents btnRefreshServerList As System.Windows.Forms.Button
    Friend WithEvents rbtInternetServer As System.Windows.Forms.RadioButton
    Friend WithEvents rbtLanServer As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents fnbFileServer As Aldenor.IO.FolderNameBrowser
    Friend WithEvents tcSqlWizard As System.Windows.Forms.TabControl
    Friend WithEvents tpStep1 As System.Windows.Forms.TabPage
    Friend WithEvents lblFileServerMessage As System.Windows.Forms.Label
    Friend WithEvents tpStep3 As System.Windows.Forms.TabPage
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents tpStep4 As System.Windows.Forms.TabPage
    Friend WithEvents chkUseDefaultAldenorUser As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtAldenorPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtAldenorUsername As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents btnTestConnection As System.Windows.Forms.Button
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents pbSqlMixedMode As System.Windows.Forms.PictureBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents txtAldenorStudioFolder As System.Windows.Forms.TextBox
    Friend WithEvents lblProposedPath As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
End Class
