Partial Public Class frmDsScheduleManager
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents chkAutoLookupPartInfo As System.Windows.Forms.CheckBox
    Protected WithEvents grpOptions As System.Windows.Forms.GroupBox
    Protected WithEvents btnOpenSchedule As System.Windows.Forms.Button
    Protected WithEvents btnShowFindPart As System.Windows.Forms.Button
    Protected WithEvents btnShowSchedule As System.Windows.Forms.Button
    Protected WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents grpSwitchTo As System.Windows.Forms.GroupBox
    Protected WithEvents fnbFileName As Aldenor.IO.FileNameBrowser
    Protected WithEvents btnCreateSchedule As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDsScheduleManager))
        Me.btnShowFindPart = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.grpOptions = New System.Windows.Forms.GroupBox
        Me.chkAutoLookupPartInfo = New System.Windows.Forms.CheckBox
        Me.btnShowSchedule = New System.Windows.Forms.Button
        Me.fnbFileName = New Aldenor.IO.FileNameBrowser
        Me.btnOpenSchedule = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.grpSwitchTo = New System.Windows.Forms.GroupBox
        Me.btnCreateSchedule = New System.Windows.Forms.Button
        Me.grpOptions.SuspendLayout()
        Me.grpSwitchTo.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnShowFindPart
        '
        Me.btnShowFindPart.Location = New System.Drawing.Point(48, 24)
        Me.btnShowFindPart.Name = "btnShowFindPart"
        Me.btnShowFindPart.Size = New System.Drawing.Size(168, 23)
        Me.btnShowFindPart.TabIndex = 0
        Me.btnShowFindPart.Text = "Show Part Selector"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(8, 226)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(32, 32)
        Me.btnHelp.TabIndex = 6
        '
        'grpOptions
        '
        Me.grpOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpOptions.Controls.Add(Me.chkAutoLookupPartInfo)
        Me.grpOptions.Enabled = False
        Me.grpOptions.Location = New System.Drawing.Point(8, 168)
        Me.grpOptions.Name = "grpOptions"
        Me.grpOptions.Size = New System.Drawing.Size(448, 48)
        Me.grpOptions.TabIndex = 4
        Me.grpOptions.TabStop = False
        Me.grpOptions.Text = "Options"
        '
        'chkAutoLookupPartInfo
        '
        Me.chkAutoLookupPartInfo.Location = New System.Drawing.Point(16, 16)
        Me.chkAutoLookupPartInfo.Name = "chkAutoLookupPartInfo"
        Me.chkAutoLookupPartInfo.Size = New System.Drawing.Size(328, 24)
        Me.chkAutoLookupPartInfo.TabIndex = 0
        Me.chkAutoLookupPartInfo.Text = "Automatically Lookup and Insert Part Details from Database"
        '
        'btnShowSchedule
        '
        Me.btnShowSchedule.Location = New System.Drawing.Point(248, 24)
        Me.btnShowSchedule.Name = "btnShowSchedule"
        Me.btnShowSchedule.Size = New System.Drawing.Size(168, 23)
        Me.btnShowSchedule.TabIndex = 1
        Me.btnShowSchedule.Text = "Show Schedule"
        '
        'fnbFileName
        '
        Me.fnbFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnbFileName.CheckFileExists = True
        Me.fnbFileName.FileName = ""
        Me.fnbFileName.FolderName = "\"
        Me.fnbFileName.LabelText = "File Name:"
        Me.fnbFileName.Location = New System.Drawing.Point(8, 8)
        Me.fnbFileName.Name = "fnbFileName"
        Me.fnbFileName.OpenDialogFilter = "Excel Files (*.xls)|*.xls"
        Me.fnbFileName.OpenDialogTitle = "Select a File"
        Me.fnbFileName.Size = New System.Drawing.Size(456, 24)
        Me.fnbFileName.TabIndex = 0
        '
        'btnOpenSchedule
        '
        Me.btnOpenSchedule.Enabled = False
        Me.btnOpenSchedule.Location = New System.Drawing.Point(192, 48)
        Me.btnOpenSchedule.Name = "btnOpenSchedule"
        Me.btnOpenSchedule.Size = New System.Drawing.Size(96, 23)
        Me.btnOpenSchedule.TabIndex = 2
        Me.btnOpenSchedule.Text = "Open Schedule"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(376, 234)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 23)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        '
        'grpSwitchTo
        '
        Me.grpSwitchTo.Controls.Add(Me.btnShowFindPart)
        Me.grpSwitchTo.Controls.Add(Me.btnShowSchedule)
        Me.grpSwitchTo.Enabled = False
        Me.grpSwitchTo.Location = New System.Drawing.Point(8, 112)
        Me.grpSwitchTo.Name = "grpSwitchTo"
        Me.grpSwitchTo.Size = New System.Drawing.Size(448, 56)
        Me.grpSwitchTo.TabIndex = 3
        Me.grpSwitchTo.TabStop = False
        Me.grpSwitchTo.Text = "Switch To"
        '
        'btnCreateSchedule
        '
        Me.btnCreateSchedule.Location = New System.Drawing.Point(72, 48)
        Me.btnCreateSchedule.Name = "btnCreateSchedule"
        Me.btnCreateSchedule.Size = New System.Drawing.Size(104, 23)
        Me.btnCreateSchedule.TabIndex = 1
        Me.btnCreateSchedule.Text = "Create Schedule"
        '
        'frmDsScheduleManager
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(464, 264)
        Me.Controls.Add(Me.btnCreateSchedule)
        Me.Controls.Add(Me.grpSwitchTo)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnOpenSchedule)
        Me.Controls.Add(Me.fnbFileName)
        Me.Controls.Add(Me.grpOptions)
        Me.Controls.Add(Me.btnHelp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmDsScheduleManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Part Schedule"
        Me.grpOptions.ResumeLayout(False)
        Me.grpSwitchTo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
