<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnInstall = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.fnbDs2005 = New Aldenor.IO.FolderNameBrowser
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtDbManagerPath = New System.Windows.Forms.TextBox
        Me.grpPdf = New System.Windows.Forms.GroupBox
        Me.cbxPdfCurrent = New System.Windows.Forms.ComboBox
        Me.fnbPdfOther = New Aldenor.IO.FolderNameBrowser
        Me.optPdfInstallOther = New System.Windows.Forms.RadioButton
        Me.optPdfInstallIntoCurrent = New System.Windows.Forms.RadioButton
        Me.optPdfDoNotInstall = New System.Windows.Forms.RadioButton
        Me.txtOutputLog = New System.Windows.Forms.TextBox
        Me.btnHelp = New System.Windows.Forms.Button
        Me.grpPdf.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnInstall
        '
        Me.btnInstall.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInstall.Location = New System.Drawing.Point(458, 381)
        Me.btnInstall.Name = "btnInstall"
        Me.btnInstall.Size = New System.Drawing.Size(75, 23)
        Me.btnInstall.TabIndex = 1
        Me.btnInstall.Text = "Install"
        Me.btnInstall.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(539, 381)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'fnbDs2005
        '
        Me.fnbDs2005.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbDs2005.DefaultRootFolderName = ""
        Me.fnbDs2005.FolderName = ""
        Me.fnbDs2005.LabelText = "Designer Suite 2005 Directory:"
        Me.fnbDs2005.Location = New System.Drawing.Point(12, 12)
        Me.fnbDs2005.Name = "fnbDs2005"
        Me.fnbDs2005.OpenDialogTitle = "Select a Folder"
        Me.fnbDs2005.Size = New System.Drawing.Size(602, 24)
        Me.fnbDs2005.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(209, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Database Manager Files will be installed in:"
        '
        'txtDbManagerPath
        '
        Me.txtDbManagerPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDbManagerPath.Enabled = False
        Me.txtDbManagerPath.Location = New System.Drawing.Point(168, 66)
        Me.txtDbManagerPath.Name = "txtDbManagerPath"
        Me.txtDbManagerPath.ReadOnly = True
        Me.txtDbManagerPath.Size = New System.Drawing.Size(446, 20)
        Me.txtDbManagerPath.TabIndex = 4
        '
        'grpPdf
        '
        Me.grpPdf.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpPdf.Controls.Add(Me.cbxPdfCurrent)
        Me.grpPdf.Controls.Add(Me.fnbPdfOther)
        Me.grpPdf.Controls.Add(Me.optPdfInstallOther)
        Me.grpPdf.Controls.Add(Me.optPdfInstallIntoCurrent)
        Me.grpPdf.Controls.Add(Me.optPdfDoNotInstall)
        Me.grpPdf.Location = New System.Drawing.Point(15, 102)
        Me.grpPdf.Name = "grpPdf"
        Me.grpPdf.Size = New System.Drawing.Size(599, 148)
        Me.grpPdf.TabIndex = 5
        Me.grpPdf.TabStop = False
        Me.grpPdf.Text = "PDF Files Installation"
        '
        'cbxPdfCurrent
        '
        Me.cbxPdfCurrent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPdfCurrent.FormattingEnabled = True
        Me.cbxPdfCurrent.Location = New System.Drawing.Point(20, 65)
        Me.cbxPdfCurrent.Name = "cbxPdfCurrent"
        Me.cbxPdfCurrent.Size = New System.Drawing.Size(573, 21)
        Me.cbxPdfCurrent.TabIndex = 8
        '
        'fnbPdfOther
        '
        Me.fnbPdfOther.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbPdfOther.DefaultRootFolderName = ""
        Me.fnbPdfOther.FolderName = ""
        Me.fnbPdfOther.LabelText = ""
        Me.fnbPdfOther.Location = New System.Drawing.Point(20, 114)
        Me.fnbPdfOther.Name = "fnbPdfOther"
        Me.fnbPdfOther.OpenDialogTitle = "Select a Folder"
        Me.fnbPdfOther.Size = New System.Drawing.Size(573, 24)
        Me.fnbPdfOther.TabIndex = 7
        '
        'optPdfInstallOther
        '
        Me.optPdfInstallOther.AutoSize = True
        Me.optPdfInstallOther.Checked = True
        Me.optPdfInstallOther.Location = New System.Drawing.Point(6, 91)
        Me.optPdfInstallOther.Name = "optPdfInstallOther"
        Me.optPdfInstallOther.Size = New System.Drawing.Size(186, 17)
        Me.optPdfInstallOther.TabIndex = 6
        Me.optPdfInstallOther.TabStop = True
        Me.optPdfInstallOther.Text = "Install into separate PDF directory:"
        Me.optPdfInstallOther.UseVisualStyleBackColor = True
        '
        'optPdfInstallIntoCurrent
        '
        Me.optPdfInstallIntoCurrent.AutoSize = True
        Me.optPdfInstallIntoCurrent.Location = New System.Drawing.Point(6, 42)
        Me.optPdfInstallIntoCurrent.Name = "optPdfInstallIntoCurrent"
        Me.optPdfInstallIntoCurrent.Size = New System.Drawing.Size(178, 17)
        Me.optPdfInstallIntoCurrent.TabIndex = 1
        Me.optPdfInstallIntoCurrent.Text = "Install into current PDF directory:"
        Me.optPdfInstallIntoCurrent.UseVisualStyleBackColor = True
        '
        'optPdfDoNotInstall
        '
        Me.optPdfDoNotInstall.AutoSize = True
        Me.optPdfDoNotInstall.Location = New System.Drawing.Point(6, 19)
        Me.optPdfDoNotInstall.Name = "optPdfDoNotInstall"
        Me.optPdfDoNotInstall.Size = New System.Drawing.Size(131, 17)
        Me.optPdfDoNotInstall.TabIndex = 0
        Me.optPdfDoNotInstall.Text = "Do not install PDF files"
        Me.optPdfDoNotInstall.UseVisualStyleBackColor = True
        '
        'txtOutputLog
        '
        Me.txtOutputLog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOutputLog.BackColor = System.Drawing.SystemColors.Window
        Me.txtOutputLog.Location = New System.Drawing.Point(15, 256)
        Me.txtOutputLog.Multiline = True
        Me.txtOutputLog.Name = "txtOutputLog"
        Me.txtOutputLog.ReadOnly = True
        Me.txtOutputLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOutputLog.Size = New System.Drawing.Size(599, 119)
        Me.txtOutputLog.TabIndex = 6
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(15, 376)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(35, 33)
        Me.btnHelp.TabIndex = 7
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(626, 414)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.txtOutputLog)
        Me.Controls.Add(Me.grpPdf)
        Me.Controls.Add(Me.txtDbManagerPath)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInstall)
        Me.Controls.Add(Me.fnbDs2005)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Jalnobex Parts Catalog for Designer Suite 2005"
        Me.grpPdf.ResumeLayout(False)
        Me.grpPdf.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents fnbDs2005 As Aldenor.IO.FolderNameBrowser
    Friend WithEvents btnInstall As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtDbManagerPath As System.Windows.Forms.TextBox
    Friend WithEvents grpPdf As System.Windows.Forms.GroupBox
    Friend WithEvents optPdfInstallIntoCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents optPdfDoNotInstall As System.Windows.Forms.RadioButton
    Friend WithEvents fnbPdfOther As Aldenor.IO.FolderNameBrowser
    Friend WithEvents optPdfInstallOther As System.Windows.Forms.RadioButton
    Friend WithEvents cbxPdfCurrent As System.Windows.Forms.ComboBox
    Friend WithEvents txtOutputLog As System.Windows.Forms.TextBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button

End Class
