<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSwDbConnectionSelect
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Friend WithEvents lbxNetProvider As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtAccessFilename As System.Windows.Forms.TextBox
    Friend WithEvents btnAccessFilenameBrowse As System.Windows.Forms.Button
    Friend WithEvents panAccess As System.Windows.Forms.Panel
    Friend WithEvents btnAccessFilenameNew As System.Windows.Forms.Button
    Friend WithEvents btnAccessMdwFileBrowse As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtAccessMdwFile As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtAccessUserID As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtAccessPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtConnectionString As System.Windows.Forms.TextBox
    Friend WithEvents btnTestConnection As System.Windows.Forms.Button
    Friend WithEvents lblProviderDescription As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtConnectionStringExtra As System.Windows.Forms.TextBox
    Friend WithEvents panOdbc As System.Windows.Forms.Panel
    Friend WithEvents btnDsnBrowse As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents grpPanels As System.Windows.Forms.GroupBox
    Friend WithEvents txtOdbcDsn As System.Windows.Forms.TextBox
    Friend WithEvents panOleDb As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtOleDbPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtOleDbUserID As System.Windows.Forms.TextBox
    Friend WithEvents lblOleDbDatabase As System.Windows.Forms.Label
    Friend WithEvents lblOleDbDataSource As System.Windows.Forms.Label
    Friend WithEvents lblOleDbDataSourceHelpText As System.Windows.Forms.Label
    Friend WithEvents lblOleDbDatabaseHelpText As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtOleDbProvider As System.Windows.Forms.TextBox
    Friend WithEvents txtOleDbDatabase As System.Windows.Forms.TextBox
    Friend WithEvents txtOleDbDataSource As System.Windows.Forms.TextBox
    Friend WithEvents panSql As System.Windows.Forms.Panel
    Friend WithEvents txtSqlIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtSqlPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtSqlUserID As System.Windows.Forms.TextBox
    Friend WithEvents txtSqlDatabase As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtSqlDataSource As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtSqlPortNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents chkSqlIntegratedSecurity As System.Windows.Forms.CheckBox
    Friend WithEvents optSqlServerName As System.Windows.Forms.RadioButton
    Friend WithEvents optSqlIPAdresss As System.Windows.Forms.RadioButton
    Friend WithEvents txtSqlNetworkLibrary As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtSqlServerName As System.Windows.Forms.TextBox
    Friend WithEvents lblSqlDataSourceHelpText As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lbxNetProvider = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.grpPanels = New System.Windows.Forms.GroupBox
        Me.panOdbc = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnDsnBrowse = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtOdbcDsn = New System.Windows.Forms.TextBox
        Me.panOleDb = New System.Windows.Forms.Panel
        Me.txtOleDbProvider = New System.Windows.Forms.TextBox
        Me.lblOleDbDatabaseHelpText = New System.Windows.Forms.Label
        Me.lblOleDbDataSourceHelpText = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtOleDbPassword = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtOleDbUserID = New System.Windows.Forms.TextBox
        Me.txtOleDbDatabase = New System.Windows.Forms.TextBox
        Me.lblOleDbDataSource = New System.Windows.Forms.Label
        Me.txtOleDbDataSource = New System.Windows.Forms.TextBox
        Me.lblOleDbDatabase = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.panAccess = New System.Windows.Forms.Panel
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtAccessPassword = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtAccessUserID = New System.Windows.Forms.TextBox
        Me.btnAccessMdwFileBrowse = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtAccessMdwFile = New System.Windows.Forms.TextBox
        Me.btnAccessFilenameNew = New System.Windows.Forms.Button
        Me.btnAccessFilenameBrowse = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtAccessFilename = New System.Windows.Forms.TextBox
        Me.panSql = New System.Windows.Forms.Panel
        Me.txtSqlNetworkLibrary = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.optSqlIPAdresss = New System.Windows.Forms.RadioButton
        Me.chkSqlIntegratedSecurity = New System.Windows.Forms.CheckBox
        Me.txtSqlPortNumber = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.txtSqlServerName = New System.Windows.Forms.TextBox
        Me.txtSqlIPAddress = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.lblSqlDataSourceHelpText = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.txtSqlPassword = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtSqlUserID = New System.Windows.Forms.TextBox
        Me.txtSqlDatabase = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.txtSqlDataSource = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.optSqlServerName = New System.Windows.Forms.RadioButton
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtConnectionString = New System.Windows.Forms.TextBox
        Me.btnTestConnection = New System.Windows.Forms.Button
        Me.lblProviderDescription = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtConnectionStringExtra = New System.Windows.Forms.TextBox
        Me.grpPanels.SuspendLayout()
        Me.panOdbc.SuspendLayout()
        Me.panOleDb.SuspendLayout()
        Me.panAccess.SuspendLayout()
        Me.panSql.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbxNetProvider
        '
        Me.lbxNetProvider.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lbxNetProvider.Location = New System.Drawing.Point(72, 14)
        Me.lbxNetProvider.Name = "lbxNetProvider"
        Me.lbxNetProvider.Size = New System.Drawing.Size(208, 21)
        Me.lbxNetProvider.Sorted = True
        Me.lbxNetProvider.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Provider:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpPanels
        '
        Me.grpPanels.Controls.Add(Me.panAccess)
        Me.grpPanels.Controls.Add(Me.panSql)
        Me.grpPanels.Controls.Add(Me.panOdbc)
        Me.grpPanels.Controls.Add(Me.panOleDb)
        Me.grpPanels.Location = New System.Drawing.Point(8, 64)
        Me.grpPanels.Name = "grpPanels"
        Me.grpPanels.Size = New System.Drawing.Size(616, 144)
        Me.grpPanels.TabIndex = 2
        Me.grpPanels.TabStop = False
        Me.grpPanels.Text = "Connection Parameters"
        '
        'panOdbc
        '
        Me.panOdbc.BackColor = System.Drawing.Color.FromArgb(255, 192, 192)
        Me.panOdbc.Controls.Add(Me.Label8)
        Me.panOdbc.Controls.Add(Me.btnDsnBrowse)
        Me.panOdbc.Controls.Add(Me.Label11)
        Me.panOdbc.Controls.Add(Me.txtOdbcDsn)
        Me.panOdbc.Location = New System.Drawing.Point(0, 40)
        Me.panOdbc.Name = "panOdbc"
        Me.panOdbc.Size = New System.Drawing.Size(596, 104)
        Me.panOdbc.TabIndex = 6
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(584, 32)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "An ODBC Connection is set up using the Windows Control Panel's ""ODBC Data Source Administrator"".  To connect to this source, configure it in the Adminstrator and enter the Data Source Name (DSN) here:"
        '
        'btnDsnBrowse
        '
        Me.btnDsnBrowse.Location = New System.Drawing.Point(352, 56)
        Me.btnDsnBrowse.Name = "btnDsnBrowse"
        Me.btnDsnBrowse.Size = New System.Drawing.Size(200, 20)
        Me.btnDsnBrowse.TabIndex = 0
        Me.btnDsnBrowse.Text = "ODBC Data Source Administrator..."
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 56)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(103, 16)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "Data Source Name:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtOdbcDsn
        '
        Me.txtOdbcDsn.Location = New System.Drawing.Point(120, 56)
        Me.txtOdbcDsn.Name = "txtOdbcDsn"
        Me.txtOdbcDsn.Size = New System.Drawing.Size(152, 20)
        Me.txtOdbcDsn.TabIndex = 1
        Me.txtOdbcDsn.Text = ""
        '
        'panOleDb
        '
        Me.panOleDb.BackColor = System.Drawing.Color.FromArgb(192, 255, 192)
        Me.panOleDb.Controls.Add(Me.txtOleDbProvider)
        Me.panOleDb.Controls.Add(Me.lblOleDbDatabaseHelpText)
        Me.panOleDb.Controls.Add(Me.lblOleDbDataSourceHelpText)
        Me.panOleDb.Controls.Add(Me.Label9)
        Me.panOleDb.Controls.Add(Me.txtOleDbPassword)
        Me.panOleDb.Controls.Add(Me.Label10)
        Me.panOleDb.Controls.Add(Me.txtOleDbUserID)
        Me.panOleDb.Controls.Add(Me.txtOleDbDatabase)
        Me.panOleDb.Controls.Add(Me.lblOleDbDataSource)
        Me.panOleDb.Controls.Add(Me.txtOleDbDataSource)
        Me.panOleDb.Controls.Add(Me.lblOleDbDatabase)
        Me.panOleDb.Controls.Add(Me.Label12)
        Me.panOleDb.Location = New System.Drawing.Point(10, 10)
        Me.panOleDb.Name = "panOleDb"
        Me.panOleDb.Size = New System.Drawing.Size(596, 112)
        Me.panOleDb.TabIndex = 7
        '
        'txtOleDbProvider
        '
        Me.txtOleDbProvider.Location = New System.Drawing.Point(408, 88)
        Me.txtOleDbProvider.Name = "txtOleDbProvider"
        Me.txtOleDbProvider.Size = New System.Drawing.Size(96, 20)
        Me.txtOleDbProvider.TabIndex = 6
        Me.txtOleDbProvider.Text = ""
        '
        'lblOleDbDatabaseHelpText
        '
        Me.lblOleDbDatabaseHelpText.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOleDbDatabaseHelpText.Location = New System.Drawing.Point(264, 48)
        Me.lblOleDbDatabaseHelpText.Name = "lblOleDbDatabaseHelpText"
        Me.lblOleDbDatabaseHelpText.Size = New System.Drawing.Size(328, 32)
        Me.lblOleDbDatabaseHelpText.TabIndex = 3
        '
        'lblOleDbDataSourceHelpText
        '
        Me.lblOleDbDataSourceHelpText.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOleDbDataSourceHelpText.Location = New System.Drawing.Point(264, 8)
        Me.lblOleDbDataSourceHelpText.Name = "lblOleDbDataSourceHelpText"
        Me.lblOleDbDataSourceHelpText.Size = New System.Drawing.Size(328, 32)
        Me.lblOleDbDataSourceHelpText.TabIndex = 1
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(176, 88)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(57, 16)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "Password:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtOleDbPassword
        '
        Me.txtOleDbPassword.Location = New System.Drawing.Point(232, 88)
        Me.txtOleDbPassword.Name = "txtOleDbPassword"
        Me.txtOleDbPassword.Size = New System.Drawing.Size(96, 20)
        Me.txtOleDbPassword.TabIndex = 5
        Me.txtOleDbPassword.Text = ""
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 88)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(46, 16)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "User ID:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtOleDbUserID
        '
        Me.txtOleDbUserID.Location = New System.Drawing.Point(56, 88)
        Me.txtOleDbUserID.Name = "txtOleDbUserID"
        Me.txtOleDbUserID.Size = New System.Drawing.Size(96, 20)
        Me.txtOleDbUserID.TabIndex = 4
        Me.txtOleDbUserID.Text = ""
        '
        'txtOleDbDatabase
        '
        Me.txtOleDbDatabase.Location = New System.Drawing.Point(80, 48)
        Me.txtOleDbDatabase.Name = "txtOleDbDatabase"
        Me.txtOleDbDatabase.Size = New System.Drawing.Size(176, 20)
        Me.txtOleDbDatabase.TabIndex = 2
        Me.txtOleDbDatabase.Text = ""
        '
        'lblOleDbDataSource
        '
        Me.lblOleDbDataSource.AutoSize = True
        Me.lblOleDbDataSource.Location = New System.Drawing.Point(8, 8)
        Me.lblOleDbDataSource.Name = "lblOleDbDataSource"
        Me.lblOleDbDataSource.Size = New System.Drawing.Size(70, 16)
        Me.lblOleDbDataSource.TabIndex = 5
        Me.lblOleDbDataSource.Text = "Data Source:"
        Me.lblOleDbDataSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtOleDbDataSource
        '
        Me.txtOleDbDataSource.Location = New System.Drawing.Point(80, 8)
        Me.txtOleDbDataSource.Name = "txtOleDbDataSource"
        Me.txtOleDbDataSource.Size = New System.Drawing.Size(176, 20)
        Me.txtOleDbDataSource.TabIndex = 0
        Me.txtOleDbDataSource.Text = ""
        '
        'lblOleDbDatabase
        '
        Me.lblOleDbDatabase.AutoSize = True
        Me.lblOleDbDatabase.Location = New System.Drawing.Point(8, 48)
        Me.lblOleDbDatabase.Name = "lblOleDbDatabase"
        Me.lblOleDbDatabase.Size = New System.Drawing.Size(76, 16)
        Me.lblOleDbDatabase.TabIndex = 9
        Me.lblOleDbDatabase.Text = "Initial Catalog:"
        Me.lblOleDbDatabase.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(360, 88)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(50, 16)
        Me.Label12.TabIndex = 18
        Me.Label12.Text = "Provider:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'panAccess
        '
        Me.panAccess.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.panAccess.Controls.Add(Me.Label5)
        Me.panAccess.Controls.Add(Me.txtAccessPassword)
        Me.panAccess.Controls.Add(Me.Label4)
        Me.panAccess.Controls.Add(Me.txtAccessUserID)
        Me.panAccess.Controls.Add(Me.btnAccessMdwFileBrowse)
        Me.panAccess.Controls.Add(Me.Label3)
        Me.panAccess.Controls.Add(Me.txtAccessMdwFile)
        Me.panAccess.Controls.Add(Me.btnAccessFilenameNew)
        Me.panAccess.Controls.Add(Me.btnAccessFilenameBrowse)
        Me.panAccess.Controls.Add(Me.Label2)
        Me.panAccess.Controls.Add(Me.txtAccessFilename)
        Me.panAccess.Location = New System.Drawing.Point(10, 10)
        Me.panAccess.Name = "panAccess"
        Me.panAccess.Size = New System.Drawing.Size(596, 104)
        Me.panAccess.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(176, 74)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 16)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Password:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAccessPassword
        '
        Me.txtAccessPassword.Location = New System.Drawing.Point(234, 72)
        Me.txtAccessPassword.Name = "txtAccessPassword"
        Me.txtAccessPassword.Size = New System.Drawing.Size(96, 20)
        Me.txtAccessPassword.TabIndex = 6
        Me.txtAccessPassword.Text = ""
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 74)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 16)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "User ID:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAccessUserID
        '
        Me.txtAccessUserID.Location = New System.Drawing.Point(56, 72)
        Me.txtAccessUserID.Name = "txtAccessUserID"
        Me.txtAccessUserID.Size = New System.Drawing.Size(96, 20)
        Me.txtAccessUserID.TabIndex = 5
        Me.txtAccessUserID.Text = ""
        '
        'btnAccessMdwFileBrowse
        '
        Me.btnAccessMdwFileBrowse.Location = New System.Drawing.Point(512, 40)
        Me.btnAccessMdwFileBrowse.Name = "btnAccessMdwFileBrowse"
        Me.btnAccessMdwFileBrowse.Size = New System.Drawing.Size(72, 20)
        Me.btnAccessMdwFileBrowse.TabIndex = 4
        Me.btnAccessMdwFileBrowse.Text = "Browse..."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(172, 16)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Workgroup Information Filename:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAccessMdwFile
        '
        Me.txtAccessMdwFile.Location = New System.Drawing.Point(184, 40)
        Me.txtAccessMdwFile.Name = "txtAccessMdwFile"
        Me.txtAccessMdwFile.Size = New System.Drawing.Size(320, 20)
        Me.txtAccessMdwFile.TabIndex = 3
        Me.txtAccessMdwFile.Text = ""
        '
        'btnAccessFilenameNew
        '
        Me.btnAccessFilenameNew.Location = New System.Drawing.Point(504, 8)
        Me.btnAccessFilenameNew.Name = "btnAccessFilenameNew"
        Me.btnAccessFilenameNew.Size = New System.Drawing.Size(72, 20)
        Me.btnAccessFilenameNew.TabIndex = 2
        Me.btnAccessFilenameNew.Text = "New..."
        '
        'btnAccessFilenameBrowse
        '
        Me.btnAccessFilenameBrowse.Location = New System.Drawing.Point(424, 8)
        Me.btnAccessFilenameBrowse.Name = "btnAccessFilenameBrowse"
        Me.btnAccessFilenameBrowse.Size = New System.Drawing.Size(72, 20)
        Me.btnAccessFilenameBrowse.TabIndex = 1
        Me.btnAccessFilenameBrowse.Text = "Browse..."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "File Name:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtAccessFilename
        '
        Me.txtAccessFilename.Location = New System.Drawing.Point(72, 8)
        Me.txtAccessFilename.Name = "txtAccessFilename"
        Me.txtAccessFilename.Size = New System.Drawing.Size(344, 20)
        Me.txtAccessFilename.TabIndex = 0
        Me.txtAccessFilename.Text = ""
        '
        'panSql
        '
        Me.panSql.BackColor = System.Drawing.Color.FromArgb(192, 255, 255)
        Me.panSql.Controls.Add(Me.txtSqlNetworkLibrary)
        Me.panSql.Controls.Add(Me.Label19)
        Me.panSql.Controls.Add(Me.optSqlIPAdresss)
        Me.panSql.Controls.Add(Me.chkSqlIntegratedSecurity)
        Me.panSql.Controls.Add(Me.txtSqlPortNumber)
        Me.panSql.Controls.Add(Me.Label21)
        Me.panSql.Controls.Add(Me.txtSqlServerName)
        Me.panSql.Controls.Add(Me.txtSqlIPAddress)
        Me.panSql.Controls.Add(Me.Label13)
        Me.panSql.Controls.Add(Me.lblSqlDataSourceHelpText)
        Me.panSql.Controls.Add(Me.Label15)
        Me.panSql.Controls.Add(Me.txtSqlPassword)
        Me.panSql.Controls.Add(Me.Label16)
        Me.panSql.Controls.Add(Me.txtSqlUserID)
        Me.panSql.Controls.Add(Me.txtSqlDatabase)
        Me.panSql.Controls.Add(Me.Label17)
        Me.panSql.Controls.Add(Me.txtSqlDataSource)
        Me.panSql.Controls.Add(Me.Label18)
        Me.panSql.Controls.Add(Me.optSqlServerName)
        Me.panSql.Location = New System.Drawing.Point(8, 16)
        Me.panSql.Name = "panSql"
        Me.panSql.Size = New System.Drawing.Size(596, 128)
        Me.panSql.TabIndex = 8
        '
        'txtSqlNetworkLibrary
        '
        Me.txtSqlNetworkLibrary.Location = New System.Drawing.Point(464, 56)
        Me.txtSqlNetworkLibrary.Name = "txtSqlNetworkLibrary"
        Me.txtSqlNetworkLibrary.ReadOnly = True
        Me.txtSqlNetworkLibrary.Size = New System.Drawing.Size(80, 20)
        Me.txtSqlNetworkLibrary.TabIndex = 6
        Me.txtSqlNetworkLibrary.Text = "DBMSSOCN"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(376, 56)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(87, 16)
        Me.Label19.TabIndex = 27
        Me.Label19.Text = "Network Library:"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'optSqlIPAdresss
        '
        Me.optSqlIPAdresss.Location = New System.Drawing.Point(16, 56)
        Me.optSqlIPAdresss.Name = "optSqlIPAdresss"
        Me.optSqlIPAdresss.Size = New System.Drawing.Size(88, 16)
        Me.optSqlIPAdresss.TabIndex = 3
        Me.optSqlIPAdresss.Text = "IP Address:"
        '
        'chkSqlIntegratedSecurity
        '
        Me.chkSqlIntegratedSecurity.Location = New System.Drawing.Point(16, 104)
        Me.chkSqlIntegratedSecurity.Name = "chkSqlIntegratedSecurity"
        Me.chkSqlIntegratedSecurity.Size = New System.Drawing.Size(144, 16)
        Me.chkSqlIntegratedSecurity.TabIndex = 8
        Me.chkSqlIntegratedSecurity.Text = "Use Integrated Security"
        '
        'txtSqlPortNumber
        '
        Me.txtSqlPortNumber.Location = New System.Drawing.Point(288, 56)
        Me.txtSqlPortNumber.Name = "txtSqlPortNumber"
        Me.txtSqlPortNumber.Size = New System.Drawing.Size(56, 20)
        Me.txtSqlPortNumber.TabIndex = 5
        Me.txtSqlPortNumber.Text = "1433"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(248, 56)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(37, 16)
        Me.Label21.TabIndex = 22
        Me.Label21.Text = "Port #:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSqlServerName
        '
        Me.txtSqlServerName.Location = New System.Drawing.Point(104, 32)
        Me.txtSqlServerName.Name = "txtSqlServerName"
        Me.txtSqlServerName.Size = New System.Drawing.Size(136, 20)
        Me.txtSqlServerName.TabIndex = 2
        Me.txtSqlServerName.Text = ""
        '
        'txtSqlIPAddress
        '
        Me.txtSqlIPAddress.Location = New System.Drawing.Point(104, 56)
        Me.txtSqlIPAddress.Name = "txtSqlIPAddress"
        Me.txtSqlIPAddress.Size = New System.Drawing.Size(136, 20)
        Me.txtSqlIPAddress.TabIndex = 4
        Me.txtSqlIPAddress.Text = ""
        '
        'Label13
        '
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label13.Location = New System.Drawing.Point(264, 80)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(328, 20)
        Me.Label13.TabIndex = 16
        Me.Label13.Text = "The name of the database"
        '
        'lblSqlDataSourceHelpText
        '
        Me.lblSqlDataSourceHelpText.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSqlDataSourceHelpText.Location = New System.Drawing.Point(264, 8)
        Me.lblSqlDataSourceHelpText.Name = "lblSqlDataSourceHelpText"
        Me.lblSqlDataSourceHelpText.Size = New System.Drawing.Size(328, 40)
        Me.lblSqlDataSourceHelpText.TabIndex = 2
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(360, 104)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(57, 16)
        Me.Label15.TabIndex = 14
        Me.Label15.Text = "Password:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSqlPassword
        '
        Me.txtSqlPassword.Location = New System.Drawing.Point(416, 104)
        Me.txtSqlPassword.Name = "txtSqlPassword"
        Me.txtSqlPassword.Size = New System.Drawing.Size(96, 20)
        Me.txtSqlPassword.TabIndex = 10
        Me.txtSqlPassword.Text = ""
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(192, 104)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(46, 16)
        Me.Label16.TabIndex = 12
        Me.Label16.Text = "User ID:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSqlUserID
        '
        Me.txtSqlUserID.Location = New System.Drawing.Point(240, 104)
        Me.txtSqlUserID.Name = "txtSqlUserID"
        Me.txtSqlUserID.Size = New System.Drawing.Size(96, 20)
        Me.txtSqlUserID.TabIndex = 9
        Me.txtSqlUserID.Text = ""
        '
        'txtSqlDatabase
        '
        Me.txtSqlDatabase.Location = New System.Drawing.Point(80, 80)
        Me.txtSqlDatabase.Name = "txtSqlDatabase"
        Me.txtSqlDatabase.Size = New System.Drawing.Size(176, 20)
        Me.txtSqlDatabase.TabIndex = 7
        Me.txtSqlDatabase.Text = ""
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(8, 8)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(70, 16)
        Me.Label17.TabIndex = 5
        Me.Label17.Text = "Data Source:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSqlDataSource
        '
        Me.txtSqlDataSource.Location = New System.Drawing.Point(80, 8)
        Me.txtSqlDataSource.Name = "txtSqlDataSource"
        Me.txtSqlDataSource.ReadOnly = True
        Me.txtSqlDataSource.Size = New System.Drawing.Size(176, 20)
        Me.txtSqlDataSource.TabIndex = 0
        Me.txtSqlDataSource.Text = ""
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(8, 80)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(76, 16)
        Me.Label18.TabIndex = 9
        Me.Label18.Text = "Initial Catalog:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'optSqlServerName
        '
        Me.optSqlServerName.Checked = True
        Me.optSqlServerName.Location = New System.Drawing.Point(16, 34)
        Me.optSqlServerName.Name = "optSqlServerName"
        Me.optSqlServerName.Size = New System.Drawing.Size(96, 16)
        Me.optSqlServerName.TabIndex = 1
        Me.optSqlServerName.TabStop = True
        Me.optSqlServerName.Text = "Server Name:"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(552, 328)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 24)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(472, 328)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(72, 24)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 264)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 16)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Connection String:"
        '
        'txtConnectionString
        '
        Me.txtConnectionString.Location = New System.Drawing.Point(8, 280)
        Me.txtConnectionString.Multiline = True
        Me.txtConnectionString.Name = "txtConnectionString"
        Me.txtConnectionString.ReadOnly = True
        Me.txtConnectionString.Size = New System.Drawing.Size(616, 40)
        Me.txtConnectionString.TabIndex = 4
        Me.txtConnectionString.Text = ""
        '
        'btnTestConnection
        '
        Me.btnTestConnection.Location = New System.Drawing.Point(8, 328)
        Me.btnTestConnection.Name = "btnTestConnection"
        Me.btnTestConnection.Size = New System.Drawing.Size(112, 24)
        Me.btnTestConnection.TabIndex = 5
        Me.btnTestConnection.Text = "Test Connection..."
        '
        'lblProviderDescription
        '
        Me.lblProviderDescription.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProviderDescription.Location = New System.Drawing.Point(288, 14)
        Me.lblProviderDescription.Name = "lblProviderDescription"
        Me.lblProviderDescription.Size = New System.Drawing.Size(336, 50)
        Me.lblProviderDescription.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 216)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(256, 16)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Additional Connection String Parameters:"
        '
        'txtConnectionStringExtra
        '
        Me.txtConnectionStringExtra.Location = New System.Drawing.Point(8, 232)
        Me.txtConnectionStringExtra.Name = "txtConnectionStringExtra"
        Me.txtConnectionStringExtra.Size = New System.Drawing.Size(616, 20)
        Me.txtConnectionStringExtra.TabIndex = 3
        Me.txtConnectionStringExtra.Text = ""
        '
        'frmSwDbConnectionSelect
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(634, 360)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtConnectionStringExtra)
        Me.Controls.Add(Me.txtConnectionString)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblProviderDescription)
        Me.Controls.Add(Me.btnTestConnection)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.grpPanels)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbxNetProvider)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmSwDbConnectionSelect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Database Connection Properties"
        Me.grpPanels.ResumeLayout(False)
        Me.panOdbc.ResumeLayout(False)
        Me.panOleDb.ResumeLayout(False)
        Me.panAccess.ResumeLayout(False)
        Me.panSql.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
