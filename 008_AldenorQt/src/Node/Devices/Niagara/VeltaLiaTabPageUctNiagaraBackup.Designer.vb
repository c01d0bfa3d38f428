Imports System.Windows.Forms
Namespace Node.Devices.Niagara
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeltaLiaTabPageUctNiagaraBackup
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
        Me.btnGetStationBackup = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnAbort = New System.Windows.Forms.Button()
        Me.grpStationLogin = New System.Windows.Forms.GroupBox()
        Me.cbxUrl = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpBackupStation = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optBackupSns = New System.Windows.Forms.RadioButton()
        Me.optBackupXml = New System.Windows.Forms.RadioButton()
        Me.grpConvertStation = New System.Windows.Forms.GroupBox()
        Me.cbxRelease = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnConvert = New System.Windows.Forms.Button()
        Me.grpConvertTo = New System.Windows.Forms.GroupBox()
        Me.optToDb = New System.Windows.Forms.RadioButton()
        Me.optToSns = New System.Windows.Forms.RadioButton()
        Me.optToXml = New System.Windows.Forms.RadioButton()
        Me.grpConvertFrom = New System.Windows.Forms.GroupBox()
        Me.optFromDb = New System.Windows.Forms.RadioButton()
        Me.optFromSns = New System.Windows.Forms.RadioButton()
        Me.optFromXml = New System.Windows.Forms.RadioButton()
        Me.StatusStrip1.SuspendLayout()
        Me.grpStationLogin.SuspendLayout()
        Me.grpBackupStation.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpConvertStation.SuspendLayout()
        Me.grpConvertTo.SuspendLayout()
        Me.grpConvertFrom.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnGetStationBackup
        '
        Me.btnGetStationBackup.Location = New System.Drawing.Point(9, 159)
        Me.btnGetStationBackup.Name = "btnGetStationBackup"
        Me.btnGetStationBackup.Size = New System.Drawing.Size(126, 23)
        Me.btnGetStationBackup.TabIndex = 3
        Me.btnGetStationBackup.Text = "Get Station Backup"
        Me.btnGetStationBackup.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 497)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(459, 22)
        Me.StatusStrip1.TabIndex = 5
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(48, 17)
        Me.lblStatus.Text = "lblStatus"
        '
        'btnAbort
        '
        Me.btnAbort.Enabled = False
        Me.btnAbort.Location = New System.Drawing.Point(141, 159)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(75, 23)
        Me.btnAbort.TabIndex = 6
        Me.btnAbort.Text = "Abort"
        Me.btnAbort.UseVisualStyleBackColor = True
        '
        'grpStationLogin
        '
        Me.grpStationLogin.Controls.Add(Me.cbxUrl)
        Me.grpStationLogin.Controls.Add(Me.Label3)
        Me.grpStationLogin.Controls.Add(Me.txtPassword)
        Me.grpStationLogin.Controls.Add(Me.txtUserName)
        Me.grpStationLogin.Controls.Add(Me.Label2)
        Me.grpStationLogin.Controls.Add(Me.Label1)
        Me.grpStationLogin.Location = New System.Drawing.Point(9, 51)
        Me.grpStationLogin.Name = "grpStationLogin"
        Me.grpStationLogin.Size = New System.Drawing.Size(264, 102)
        Me.grpStationLogin.TabIndex = 7
        Me.grpStationLogin.TabStop = False
        Me.grpStationLogin.Text = "Station Login Information"
        '
        'cbxUrl
        '
        Me.cbxUrl.FormattingEnabled = True
        Me.cbxUrl.Location = New System.Drawing.Point(100, 19)
        Me.cbxUrl.Name = "cbxUrl"
        Me.cbxUrl.Size = New System.Drawing.Size(158, 21)
        Me.cbxUrl.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "URL/IP Address:"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(100, 71)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(117, 20)
        Me.txtPassword.TabIndex = 3
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(100, 45)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(117, 20)
        Me.txtUserName.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(35, 74)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Password:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(28, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "User Name:"
        '
        'grpBackupStation
        '
        Me.grpBackupStation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBackupStation.Controls.Add(Me.Label5)
        Me.grpBackupStation.Controls.Add(Me.GroupBox1)
        Me.grpBackupStation.Controls.Add(Me.btnAbort)
        Me.grpBackupStation.Controls.Add(Me.grpStationLogin)
        Me.grpBackupStation.Controls.Add(Me.btnGetStationBackup)
        Me.grpBackupStation.Location = New System.Drawing.Point(3, 3)
        Me.grpBackupStation.Name = "grpBackupStation"
        Me.grpBackupStation.Size = New System.Drawing.Size(453, 193)
        Me.grpBackupStation.TabIndex = 9
        Me.grpBackupStation.TabStop = False
        Me.grpBackupStation.Text = "Backup Running Station"
        '
        'Label5
        '
        Me.Label5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.Location = New System.Drawing.Point(6, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(441, 26)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "This utility will backup a live station and store the backup file in this project" & _
            ". "
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optBackupSns)
        Me.GroupBox1.Controls.Add(Me.optBackupXml)
        Me.GroupBox1.Location = New System.Drawing.Point(279, 51)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(99, 102)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Backup Format"
        '
        'optBackupSns
        '
        Me.optBackupSns.AutoSize = True
        Me.optBackupSns.Location = New System.Drawing.Point(26, 63)
        Me.optBackupSns.Name = "optBackupSns"
        Me.optBackupSns.Size = New System.Drawing.Size(47, 17)
        Me.optBackupSns.TabIndex = 1
        Me.optBackupSns.TabStop = True
        Me.optBackupSns.Text = "SNS"
        Me.optBackupSns.UseVisualStyleBackColor = True
        '
        'optBackupXml
        '
        Me.optBackupXml.AutoSize = True
        Me.optBackupXml.Checked = True
        Me.optBackupXml.Location = New System.Drawing.Point(26, 31)
        Me.optBackupXml.Name = "optBackupXml"
        Me.optBackupXml.Size = New System.Drawing.Size(47, 17)
        Me.optBackupXml.TabIndex = 0
        Me.optBackupXml.TabStop = True
        Me.optBackupXml.Text = "XML"
        Me.optBackupXml.UseVisualStyleBackColor = True
        '
        'grpConvertStation
        '
        Me.grpConvertStation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpConvertStation.Controls.Add(Me.cbxRelease)
        Me.grpConvertStation.Controls.Add(Me.Label6)
        Me.grpConvertStation.Controls.Add(Me.Label4)
        Me.grpConvertStation.Controls.Add(Me.btnConvert)
        Me.grpConvertStation.Controls.Add(Me.grpConvertTo)
        Me.grpConvertStation.Controls.Add(Me.grpConvertFrom)
        Me.grpConvertStation.Location = New System.Drawing.Point(3, 228)
        Me.grpConvertStation.Name = "grpConvertStation"
        Me.grpConvertStation.Size = New System.Drawing.Size(453, 210)
        Me.grpConvertStation.TabIndex = 10
        Me.grpConvertStation.TabStop = False
        Me.grpConvertStation.Text = "Convert Station Backups"
        '
        'cbxRelease
        '
        Me.cbxRelease.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxRelease.FormattingEnabled = True
        Me.cbxRelease.Location = New System.Drawing.Point(83, 181)
        Me.cbxRelease.Name = "cbxRelease"
        Me.cbxRelease.Size = New System.Drawing.Size(121, 21)
        Me.cbxRelease.TabIndex = 7
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 184)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(71, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Use Release:"
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(6, 25)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(441, 45)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "This utility will convert a station backup file stored in this project from one f" & _
            "ormat to another.  It will NOT affect any stations that may exist in WorkPlace P" & _
            "ro on this or a remote machine. "
        '
        'btnConvert
        '
        Me.btnConvert.Enabled = False
        Me.btnConvert.Location = New System.Drawing.Point(213, 181)
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Size = New System.Drawing.Size(146, 23)
        Me.btnConvert.TabIndex = 4
        Me.btnConvert.Text = "Convert Station Backup"
        Me.btnConvert.UseVisualStyleBackColor = True
        '
        'grpConvertTo
        '
        Me.grpConvertTo.Controls.Add(Me.optToDb)
        Me.grpConvertTo.Controls.Add(Me.optToSns)
        Me.grpConvertTo.Controls.Add(Me.optToXml)
        Me.grpConvertTo.Location = New System.Drawing.Point(193, 73)
        Me.grpConvertTo.Name = "grpConvertTo"
        Me.grpConvertTo.Size = New System.Drawing.Size(166, 93)
        Me.grpConvertTo.TabIndex = 1
        Me.grpConvertTo.TabStop = False
        Me.grpConvertTo.Text = "To"
        '
        'optToDb
        '
        Me.optToDb.AutoSize = True
        Me.optToDb.Location = New System.Drawing.Point(6, 65)
        Me.optToDb.Name = "optToDb"
        Me.optToDb.Size = New System.Drawing.Size(40, 17)
        Me.optToDb.TabIndex = 2
        Me.optToDb.TabStop = True
        Me.optToDb.Text = "DB"
        Me.optToDb.UseVisualStyleBackColor = True
        '
        'optToSns
        '
        Me.optToSns.AutoSize = True
        Me.optToSns.Location = New System.Drawing.Point(6, 42)
        Me.optToSns.Name = "optToSns"
        Me.optToSns.Size = New System.Drawing.Size(47, 17)
        Me.optToSns.TabIndex = 1
        Me.optToSns.TabStop = True
        Me.optToSns.Text = "SNS"
        Me.optToSns.UseVisualStyleBackColor = True
        '
        'optToXml
        '
        Me.optToXml.AutoSize = True
        Me.optToXml.Location = New System.Drawing.Point(6, 19)
        Me.optToXml.Name = "optToXml"
        Me.optToXml.Size = New System.Drawing.Size(47, 17)
        Me.optToXml.TabIndex = 0
        Me.optToXml.TabStop = True
        Me.optToXml.Text = "XML"
        Me.optToXml.UseVisualStyleBackColor = True
        '
        'grpConvertFrom
        '
        Me.grpConvertFrom.Controls.Add(Me.optFromDb)
        Me.grpConvertFrom.Controls.Add(Me.optFromSns)
        Me.grpConvertFrom.Controls.Add(Me.optFromXml)
        Me.grpConvertFrom.Location = New System.Drawing.Point(21, 73)
        Me.grpConvertFrom.Name = "grpConvertFrom"
        Me.grpConvertFrom.Size = New System.Drawing.Size(166, 93)
        Me.grpConvertFrom.TabIndex = 0
        Me.grpConvertFrom.TabStop = False
        Me.grpConvertFrom.Text = "From"
        '
        'optFromDb
        '
        Me.optFromDb.AutoSize = True
        Me.optFromDb.Location = New System.Drawing.Point(6, 65)
        Me.optFromDb.Name = "optFromDb"
        Me.optFromDb.Size = New System.Drawing.Size(40, 17)
        Me.optFromDb.TabIndex = 2
        Me.optFromDb.TabStop = True
        Me.optFromDb.Text = "DB"
        Me.optFromDb.UseVisualStyleBackColor = True
        '
        'optFromSns
        '
        Me.optFromSns.AutoSize = True
        Me.optFromSns.Location = New System.Drawing.Point(6, 42)
        Me.optFromSns.Name = "optFromSns"
        Me.optFromSns.Size = New System.Drawing.Size(47, 17)
        Me.optFromSns.TabIndex = 1
        Me.optFromSns.TabStop = True
        Me.optFromSns.Text = "SNS"
        Me.optFromSns.UseVisualStyleBackColor = True
        '
        'optFromXml
        '
        Me.optFromXml.AutoSize = True
        Me.optFromXml.Location = New System.Drawing.Point(6, 19)
        Me.optFromXml.Name = "optFromXml"
        Me.optFromXml.Size = New System.Drawing.Size(47, 17)
        Me.optFromXml.TabIndex = 0
        Me.optFromXml.TabStop = True
        Me.optFromXml.Text = "XML"
        Me.optFromXml.UseVisualStyleBackColor = True
        '
        'VeltaLiaTabPageUctNiagaraBackup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.grpConvertStation)
        Me.Controls.Add(Me.grpBackupStation)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Name = "VeltaLiaTabPageUctNiagaraBackup"
        Me.Size = New System.Drawing.Size(459, 519)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.grpStationLogin.ResumeLayout(False)
        Me.grpStationLogin.PerformLayout()
        Me.grpBackupStation.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpConvertStation.ResumeLayout(False)
        Me.grpConvertStation.PerformLayout()
        Me.grpConvertTo.ResumeLayout(False)
        Me.grpConvertTo.PerformLayout()
        Me.grpConvertFrom.ResumeLayout(False)
        Me.grpConvertFrom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnGetStationBackup As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnAbort As System.Windows.Forms.Button
    Friend WithEvents grpStationLogin As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grpBackupStation As System.Windows.Forms.GroupBox
    Friend WithEvents grpConvertStation As System.Windows.Forms.GroupBox
    Friend WithEvents btnConvert As System.Windows.Forms.Button
    Friend WithEvents grpConvertTo As System.Windows.Forms.GroupBox
    Friend WithEvents optToDb As System.Windows.Forms.RadioButton
    Friend WithEvents optToSns As System.Windows.Forms.RadioButton
    Friend WithEvents optToXml As System.Windows.Forms.RadioButton
    Friend WithEvents grpConvertFrom As System.Windows.Forms.GroupBox
    Friend WithEvents optFromDb As System.Windows.Forms.RadioButton
    Friend WithEvents optFromSns As System.Windows.Forms.RadioButton
    Friend WithEvents optFromXml As System.Windows.Forms.RadioButton
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optBackupSns As System.Windows.Forms.RadioButton
    Friend WithEvents optBackupXml As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cbxRelease As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cbxUrl As System.Windows.Forms.ComboBox

End Class
End Namespace
