<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDevBuildUtilities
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDevBuildUtilities))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnCheckOutIse = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lnkKUsersAndAdminGuide = New System.Windows.Forms.LinkLabel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lnkInstallPfSsStencils = New System.Windows.Forms.LinkLabel()
        Me.lnkWorkingAppDsStencils = New System.Windows.Forms.LinkLabel()
        Me.lnkInstallProgFiles = New System.Windows.Forms.LinkLabel()
        Me.lnkWorkingAppData = New System.Windows.Forms.LinkLabel()
        Me.lnkInstallPfControllers = New System.Windows.Forms.LinkLabel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lnkInstallAppReports = New System.Windows.Forms.LinkLabel()
        Me.lnkWorkingAppReports = New System.Windows.Forms.LinkLabel()
        Me.lnkInstallAppData = New System.Windows.Forms.LinkLabel()
        Me.lnkWorkingPfControllers = New System.Windows.Forms.LinkLabel()
        Me.lnkInstallAppDsStencils = New System.Windows.Forms.LinkLabel()
        Me.lnkWorkingProgFiles = New System.Windows.Forms.LinkLabel()
        Me.lnkWorkingPfSsStencils = New System.Windows.Forms.LinkLabel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.optUpdateStencilsCheckoutCopy = New System.Windows.Forms.RadioButton()
        Me.optUpdateStencilsPreviewOnly = New System.Windows.Forms.RadioButton()
        Me.btnUpdateStencilsAndControllers = New System.Windows.Forms.Button()
        Me.txtOutput = New System.Windows.Forms.TextBox()
        Me.btnUpdateReleaseNotes = New System.Windows.Forms.Button()
        Me.chkIncludeTzSchemaData = New System.Windows.Forms.CheckBox()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(77, 256)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Get Value"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnCheckOutIse
        '
        Me.btnCheckOutIse.Location = New System.Drawing.Point(360, 43)
        Me.btnCheckOutIse.Name = "btnCheckOutIse"
        Me.btnCheckOutIse.Size = New System.Drawing.Size(167, 23)
        Me.btnCheckOutIse.TabIndex = 19
        Me.btnCheckOutIse.Text = "Check Out Install Shield ISE"
        Me.btnCheckOutIse.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lnkKUsersAndAdminGuide)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.lnkInstallPfSsStencils)
        Me.GroupBox3.Controls.Add(Me.lnkWorkingAppDsStencils)
        Me.GroupBox3.Controls.Add(Me.lnkInstallProgFiles)
        Me.GroupBox3.Controls.Add(Me.lnkWorkingAppData)
        Me.GroupBox3.Controls.Add(Me.lnkInstallPfControllers)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.lnkInstallAppReports)
        Me.GroupBox3.Controls.Add(Me.lnkWorkingAppReports)
        Me.GroupBox3.Controls.Add(Me.lnkInstallAppData)
        Me.GroupBox3.Controls.Add(Me.lnkWorkingPfControllers)
        Me.GroupBox3.Controls.Add(Me.lnkInstallAppDsStencils)
        Me.GroupBox3.Controls.Add(Me.lnkWorkingProgFiles)
        Me.GroupBox3.Controls.Add(Me.lnkWorkingPfSsStencils)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 24)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(292, 244)
        Me.GroupBox3.TabIndex = 18
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Open Folders"
        '
        'lnkKUsersAndAdminGuide
        '
        Me.lnkKUsersAndAdminGuide.AutoSize = True
        Me.lnkKUsersAndAdminGuide.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkKUsersAndAdminGuide.Location = New System.Drawing.Point(6, 210)
        Me.lnkKUsersAndAdminGuide.Name = "lnkKUsersAndAdminGuide"
        Me.lnkKUsersAndAdminGuide.Size = New System.Drawing.Size(147, 13)
        Me.lnkKUsersAndAdminGuide.TabIndex = 19
        Me.lnkKUsersAndAdminGuide.TabStop = True
        Me.lnkKUsersAndAdminGuide.Text = "K:\...\Users and Admin Guide"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(166, 29)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Install Files"
        '
        'lnkInstallPfSsStencils
        '
        Me.lnkInstallPfSsStencils.AutoSize = True
        Me.lnkInstallPfSsStencils.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkInstallPfSsStencils.Location = New System.Drawing.Point(189, 171)
        Me.lnkInstallPfSsStencils.Name = "lnkInstallPfSsStencils"
        Me.lnkInstallPfSsStencils.Size = New System.Drawing.Size(61, 13)
        Me.lnkInstallPfSsStencils.TabIndex = 17
        Me.lnkInstallPfSsStencils.TabStop = True
        Me.lnkInstallPfSsStencils.Text = "SS Stencils"
        '
        'lnkWorkingAppDsStencils
        '
        Me.lnkWorkingAppDsStencils.AutoSize = True
        Me.lnkWorkingAppDsStencils.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkWorkingAppDsStencils.Location = New System.Drawing.Point(43, 71)
        Me.lnkWorkingAppDsStencils.Name = "lnkWorkingAppDsStencils"
        Me.lnkWorkingAppDsStencils.Size = New System.Drawing.Size(62, 13)
        Me.lnkWorkingAppDsStencils.TabIndex = 4
        Me.lnkWorkingAppDsStencils.TabStop = True
        Me.lnkWorkingAppDsStencils.Text = "DS Stencils"
        '
        'lnkInstallProgFiles
        '
        Me.lnkInstallProgFiles.AutoSize = True
        Me.lnkInstallProgFiles.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkInstallProgFiles.Location = New System.Drawing.Point(166, 122)
        Me.lnkInstallProgFiles.Name = "lnkInstallProgFiles"
        Me.lnkInstallProgFiles.Size = New System.Drawing.Size(70, 13)
        Me.lnkInstallProgFiles.TabIndex = 16
        Me.lnkInstallProgFiles.TabStop = True
        Me.lnkInstallProgFiles.Text = "Program Files"
        '
        'lnkWorkingAppData
        '
        Me.lnkWorkingAppData.AutoSize = True
        Me.lnkWorkingAppData.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkWorkingAppData.Location = New System.Drawing.Point(20, 48)
        Me.lnkWorkingAppData.Name = "lnkWorkingAppData"
        Me.lnkWorkingAppData.Size = New System.Drawing.Size(85, 13)
        Me.lnkWorkingAppData.TabIndex = 5
        Me.lnkWorkingAppData.TabStop = True
        Me.lnkWorkingAppData.Text = "Application Data"
        '
        'lnkInstallPfControllers
        '
        Me.lnkInstallPfControllers.AutoSize = True
        Me.lnkInstallPfControllers.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkInstallPfControllers.Location = New System.Drawing.Point(189, 148)
        Me.lnkInstallPfControllers.Name = "lnkInstallPfControllers"
        Me.lnkInstallPfControllers.Size = New System.Drawing.Size(82, 13)
        Me.lnkInstallPfControllers.TabIndex = 15
        Me.lnkInstallPfControllers.TabStop = True
        Me.lnkInstallPfControllers.Text = "Controllers (Xml)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(20, 29)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Working"
        '
        'lnkInstallAppReports
        '
        Me.lnkInstallAppReports.AutoSize = True
        Me.lnkInstallAppReports.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkInstallAppReports.Location = New System.Drawing.Point(189, 95)
        Me.lnkInstallAppReports.Name = "lnkInstallAppReports"
        Me.lnkInstallAppReports.Size = New System.Drawing.Size(44, 13)
        Me.lnkInstallAppReports.TabIndex = 14
        Me.lnkInstallAppReports.TabStop = True
        Me.lnkInstallAppReports.Text = "Reports"
        '
        'lnkWorkingAppReports
        '
        Me.lnkWorkingAppReports.AutoSize = True
        Me.lnkWorkingAppReports.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkWorkingAppReports.Location = New System.Drawing.Point(43, 95)
        Me.lnkWorkingAppReports.Name = "lnkWorkingAppReports"
        Me.lnkWorkingAppReports.Size = New System.Drawing.Size(44, 13)
        Me.lnkWorkingAppReports.TabIndex = 7
        Me.lnkWorkingAppReports.TabStop = True
        Me.lnkWorkingAppReports.Text = "Reports"
        '
        'lnkInstallAppData
        '
        Me.lnkInstallAppData.AutoSize = True
        Me.lnkInstallAppData.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkInstallAppData.Location = New System.Drawing.Point(166, 48)
        Me.lnkInstallAppData.Name = "lnkInstallAppData"
        Me.lnkInstallAppData.Size = New System.Drawing.Size(85, 13)
        Me.lnkInstallAppData.TabIndex = 13
        Me.lnkInstallAppData.TabStop = True
        Me.lnkInstallAppData.Text = "Application Data"
        '
        'lnkWorkingPfControllers
        '
        Me.lnkWorkingPfControllers.AutoSize = True
        Me.lnkWorkingPfControllers.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkWorkingPfControllers.Location = New System.Drawing.Point(43, 148)
        Me.lnkWorkingPfControllers.Name = "lnkWorkingPfControllers"
        Me.lnkWorkingPfControllers.Size = New System.Drawing.Size(82, 13)
        Me.lnkWorkingPfControllers.TabIndex = 9
        Me.lnkWorkingPfControllers.TabStop = True
        Me.lnkWorkingPfControllers.Text = "Controllers (Xml)"
        '
        'lnkInstallAppDsStencils
        '
        Me.lnkInstallAppDsStencils.AutoSize = True
        Me.lnkInstallAppDsStencils.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkInstallAppDsStencils.Location = New System.Drawing.Point(189, 71)
        Me.lnkInstallAppDsStencils.Name = "lnkInstallAppDsStencils"
        Me.lnkInstallAppDsStencils.Size = New System.Drawing.Size(62, 13)
        Me.lnkInstallAppDsStencils.TabIndex = 12
        Me.lnkInstallAppDsStencils.TabStop = True
        Me.lnkInstallAppDsStencils.Text = "DS Stencils"
        '
        'lnkWorkingProgFiles
        '
        Me.lnkWorkingProgFiles.AutoSize = True
        Me.lnkWorkingProgFiles.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkWorkingProgFiles.Location = New System.Drawing.Point(20, 122)
        Me.lnkWorkingProgFiles.Name = "lnkWorkingProgFiles"
        Me.lnkWorkingProgFiles.Size = New System.Drawing.Size(70, 13)
        Me.lnkWorkingProgFiles.TabIndex = 10
        Me.lnkWorkingProgFiles.TabStop = True
        Me.lnkWorkingProgFiles.Text = "Program Files"
        '
        'lnkWorkingPfSsStencils
        '
        Me.lnkWorkingPfSsStencils.AutoSize = True
        Me.lnkWorkingPfSsStencils.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkWorkingPfSsStencils.Location = New System.Drawing.Point(43, 171)
        Me.lnkWorkingPfSsStencils.Name = "lnkWorkingPfSsStencils"
        Me.lnkWorkingPfSsStencils.Size = New System.Drawing.Size(61, 13)
        Me.lnkWorkingPfSsStencils.TabIndex = 11
        Me.lnkWorkingPfSsStencils.TabStop = True
        Me.lnkWorkingPfSsStencils.Text = "SS Stencils"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkIncludeTzSchemaData)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.optUpdateStencilsCheckoutCopy)
        Me.GroupBox2.Controls.Add(Me.optUpdateStencilsPreviewOnly)
        Me.GroupBox2.Controls.Add(Me.btnUpdateStencilsAndControllers)
        Me.GroupBox2.Location = New System.Drawing.Point(601, 24)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(378, 244)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Update Resource Files to Install Folder"
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(26, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(346, 149)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'optUpdateStencilsCheckoutCopy
        '
        Me.optUpdateStencilsCheckoutCopy.AutoSize = True
        Me.optUpdateStencilsCheckoutCopy.Location = New System.Drawing.Point(16, 46)
        Me.optUpdateStencilsCheckoutCopy.Name = "optUpdateStencilsCheckoutCopy"
        Me.optUpdateStencilsCheckoutCopy.Size = New System.Drawing.Size(124, 17)
        Me.optUpdateStencilsCheckoutCopy.TabIndex = 3
        Me.optUpdateStencilsCheckoutCopy.Text = "Check Out and Copy"
        Me.optUpdateStencilsCheckoutCopy.UseVisualStyleBackColor = True
        '
        'optUpdateStencilsPreviewOnly
        '
        Me.optUpdateStencilsPreviewOnly.AutoSize = True
        Me.optUpdateStencilsPreviewOnly.Checked = True
        Me.optUpdateStencilsPreviewOnly.Location = New System.Drawing.Point(16, 25)
        Me.optUpdateStencilsPreviewOnly.Name = "optUpdateStencilsPreviewOnly"
        Me.optUpdateStencilsPreviewOnly.Size = New System.Drawing.Size(87, 17)
        Me.optUpdateStencilsPreviewOnly.TabIndex = 2
        Me.optUpdateStencilsPreviewOnly.TabStop = True
        Me.optUpdateStencilsPreviewOnly.Text = "Preview Only"
        Me.optUpdateStencilsPreviewOnly.UseVisualStyleBackColor = True
        '
        'btnUpdateStencilsAndControllers
        '
        Me.btnUpdateStencilsAndControllers.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpdateStencilsAndControllers.Location = New System.Drawing.Point(232, 29)
        Me.btnUpdateStencilsAndControllers.Name = "btnUpdateStencilsAndControllers"
        Me.btnUpdateStencilsAndControllers.Size = New System.Drawing.Size(109, 23)
        Me.btnUpdateStencilsAndControllers.TabIndex = 1
        Me.btnUpdateStencilsAndControllers.Text = "Update Files"
        Me.btnUpdateStencilsAndControllers.UseVisualStyleBackColor = True
        '
        'txtOutput
        '
        Me.txtOutput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtOutput.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOutput.Location = New System.Drawing.Point(12, 302)
        Me.txtOutput.Multiline = True
        Me.txtOutput.Name = "txtOutput"
        Me.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOutput.Size = New System.Drawing.Size(1233, 445)
        Me.txtOutput.TabIndex = 2
        '
        'btnUpdateReleaseNotes
        '
        Me.btnUpdateReleaseNotes.Location = New System.Drawing.Point(360, 75)
        Me.btnUpdateReleaseNotes.Name = "btnUpdateReleaseNotes"
        Me.btnUpdateReleaseNotes.Size = New System.Drawing.Size(167, 23)
        Me.btnUpdateReleaseNotes.TabIndex = 0
        Me.btnUpdateReleaseNotes.Text = "Update Release Notes"
        Me.btnUpdateReleaseNotes.UseVisualStyleBackColor = True
        '
        'chkIncludeTzSchemaData
        '
        Me.chkIncludeTzSchemaData.AutoSize = True
        Me.chkIncludeTzSchemaData.Location = New System.Drawing.Point(232, 60)
        Me.chkIncludeTzSchemaData.Name = "chkIncludeTzSchemaData"
        Me.chkIncludeTzSchemaData.Size = New System.Drawing.Size(141, 17)
        Me.chkIncludeTzSchemaData.TabIndex = 5
        Me.chkIncludeTzSchemaData.Text = "Include TzSchema.Data"
        Me.chkIncludeTzSchemaData.UseVisualStyleBackColor = True
        '
        'frmDevBuildUtilities
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1254, 759)
        Me.Controls.Add(Me.txtOutput)
        Me.Controls.Add(Me.btnCheckOutIse)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnUpdateReleaseNotes)
        Me.Name = "frmDevBuildUtilities"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Studio Build Utilities"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button1 As Button
    Friend WithEvents btnUpdateReleaseNotes As Button
    Friend WithEvents txtOutput As TextBox
    Friend WithEvents btnUpdateStencilsAndControllers As Button
    Friend WithEvents lnkInstallPfSsStencils As LinkLabel
    Friend WithEvents lnkInstallProgFiles As LinkLabel
    Friend WithEvents lnkInstallPfControllers As LinkLabel
    Friend WithEvents lnkInstallAppReports As LinkLabel
    Friend WithEvents lnkInstallAppData As LinkLabel
    Friend WithEvents lnkInstallAppDsStencils As LinkLabel
    Friend WithEvents lnkWorkingPfSsStencils As LinkLabel
    Friend WithEvents lnkWorkingProgFiles As LinkLabel
    Friend WithEvents lnkWorkingPfControllers As LinkLabel
    Friend WithEvents Label4 As Label
    Friend WithEvents lnkWorkingAppReports As LinkLabel
    Friend WithEvents Label3 As Label
    Friend WithEvents lnkWorkingAppData As LinkLabel
    Friend WithEvents lnkWorkingAppDsStencils As LinkLabel
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents btnCheckOutIse As Button
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents lnkKUsersAndAdminGuide As LinkLabel
    Friend WithEvents optUpdateStencilsCheckoutCopy As RadioButton
    Friend WithEvents optUpdateStencilsPreviewOnly As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents chkIncludeTzSchemaData As CheckBox
End Class
