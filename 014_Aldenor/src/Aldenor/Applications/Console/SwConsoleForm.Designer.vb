Namespace Aldenor.Applications.Console
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SwConsoleForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If (Not components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtOutputLog As System.Windows.Forms.TextBox
    Friend WithEvents cmdClearOutputLog As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents cmdAbort As System.Windows.Forms.Button
    Friend WithEvents FileSystemWatcher1 As System.IO.FileSystemWatcher
    Friend WithEvents cmdWatcher As System.Windows.Forms.Button
    Friend WithEvents cmdPulse As System.Windows.Forms.Button
    Friend WithEvents Pulse As System.Windows.Forms.Timer
    Friend WithEvents cmdSaveOutputLog As System.Windows.Forms.Button
    Friend WithEvents lblQueueStatus As System.Windows.Forms.Label
    Friend WithEvents chkLogFileEvents As System.Windows.Forms.CheckBox
    Friend WithEvents lblNextBatchAt As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdRunEvent As System.Windows.Forms.Button
    Friend WithEvents lbxEventDisplay As System.Windows.Forms.ListBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.txtOutputLog = New System.Windows.Forms.TextBox()
        Me.cmdClearOutputLog = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.cmdAbort = New System.Windows.Forms.Button()
        Me.FileSystemWatcher1 = New System.IO.FileSystemWatcher()
        Me.cmdWatcher = New System.Windows.Forms.Button()
        Me.Pulse = New System.Windows.Forms.Timer(Me.components)
        Me.cmdPulse = New System.Windows.Forms.Button()
        Me.cmdSaveOutputLog = New System.Windows.Forms.Button()
        Me.lblQueueStatus = New System.Windows.Forms.Label()
        Me.chkLogFileEvents = New System.Windows.Forms.CheckBox()
        Me.cmdRunEvent = New System.Windows.Forms.Button()
        Me.lblNextBatchAt = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbxEventDisplay = New System.Windows.Forms.ListBox()
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtOutputLog
        '
        Me.txtOutputLog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOutputLog.Location = New System.Drawing.Point(8, 247)
        Me.txtOutputLog.MaxLength = 1000000
        Me.txtOutputLog.Multiline = True
        Me.txtOutputLog.Name = "txtOutputLog"
        Me.txtOutputLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOutputLog.Size = New System.Drawing.Size(808, 164)
        Me.txtOutputLog.TabIndex = 3
        '
        'cmdClearOutputLog
        '
        Me.cmdClearOutputLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClearOutputLog.Location = New System.Drawing.Point(752, 217)
        Me.cmdClearOutputLog.Name = "cmdClearOutputLog"
        Me.cmdClearOutputLog.Size = New System.Drawing.Size(64, 24)
        Me.cmdClearOutputLog.TabIndex = 4
        Me.cmdClearOutputLog.Text = "Clear Log"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 217)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(584, 24)
        Me.ProgressBar1.TabIndex = 6
        '
        'cmdAbort
        '
        Me.cmdAbort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAbort.Enabled = False
        Me.cmdAbort.Location = New System.Drawing.Point(600, 217)
        Me.cmdAbort.Name = "cmdAbort"
        Me.cmdAbort.Size = New System.Drawing.Size(56, 24)
        Me.cmdAbort.TabIndex = 7
        Me.cmdAbort.Text = "Abort"
        '
        'FileSystemWatcher1
        '
        Me.FileSystemWatcher1.EnableRaisingEvents = True
        Me.FileSystemWatcher1.SynchronizingObject = Me
        '
        'cmdWatcher
        '
        Me.cmdWatcher.Location = New System.Drawing.Point(24, 48)
        Me.cmdWatcher.Name = "cmdWatcher"
        Me.cmdWatcher.Size = New System.Drawing.Size(160, 23)
        Me.cmdWatcher.TabIndex = 8
        Me.cmdWatcher.Text = "Start File System Watcher"
        Me.cmdWatcher.Visible = False
        '
        'cmdPulse
        '
        Me.cmdPulse.Location = New System.Drawing.Point(24, 16)
        Me.cmdPulse.Name = "cmdPulse"
        Me.cmdPulse.Size = New System.Drawing.Size(160, 23)
        Me.cmdPulse.TabIndex = 9
        Me.cmdPulse.Text = "Start Pulse"
        '
        'cmdSaveOutputLog
        '
        Me.cmdSaveOutputLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveOutputLog.Location = New System.Drawing.Point(680, 217)
        Me.cmdSaveOutputLog.Name = "cmdSaveOutputLog"
        Me.cmdSaveOutputLog.Size = New System.Drawing.Size(64, 24)
        Me.cmdSaveOutputLog.TabIndex = 10
        Me.cmdSaveOutputLog.Text = "Save Log"
        '
        'lblQueueStatus
        '
        Me.lblQueueStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblQueueStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblQueueStatus.Location = New System.Drawing.Point(624, 80)
        Me.lblQueueStatus.Name = "lblQueueStatus"
        Me.lblQueueStatus.Size = New System.Drawing.Size(184, 16)
        Me.lblQueueStatus.TabIndex = 11
        Me.lblQueueStatus.Text = "Pending File Events:"
        Me.lblQueueStatus.Visible = False
        '
        'chkLogFileEvents
        '
        Me.chkLogFileEvents.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkLogFileEvents.Location = New System.Drawing.Point(624, 104)
        Me.chkLogFileEvents.Name = "chkLogFileEvents"
        Me.chkLogFileEvents.Size = New System.Drawing.Size(160, 16)
        Me.chkLogFileEvents.TabIndex = 12
        Me.chkLogFileEvents.Text = "Log File Events"
        Me.chkLogFileEvents.Visible = False
        '
        'cmdRunEvent
        '
        Me.cmdRunEvent.Location = New System.Drawing.Point(600, 24)
        Me.cmdRunEvent.Name = "cmdRunEvent"
        Me.cmdRunEvent.Size = New System.Drawing.Size(112, 24)
        Me.cmdRunEvent.TabIndex = 14
        Me.cmdRunEvent.Text = "Run Selected Event"
        '
        'lblNextBatchAt
        '
        Me.lblNextBatchAt.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNextBatchAt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblNextBatchAt.Location = New System.Drawing.Point(624, 56)
        Me.lblNextBatchAt.Name = "lblNextBatchAt"
        Me.lblNextBatchAt.Size = New System.Drawing.Size(192, 16)
        Me.lblNextBatchAt.TabIndex = 15
        Me.lblNextBatchAt.Text = "Next Batch at:"
        Me.lblNextBatchAt.Visible = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(208, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(224, 16)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Scheduled Events:"
        '
        'lbxEventDisplay
        '
        Me.lbxEventDisplay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbxEventDisplay.Location = New System.Drawing.Point(208, 24)
        Me.lbxEventDisplay.Name = "lbxEventDisplay"
        Me.lbxEventDisplay.Size = New System.Drawing.Size(384, 173)
        Me.lbxEventDisplay.TabIndex = 18
        '
        'SwConsoleForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(824, 417)
        Me.Controls.Add(Me.lbxEventDisplay)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtOutputLog)
        Me.Controls.Add(Me.lblNextBatchAt)
        Me.Controls.Add(Me.cmdRunEvent)
        Me.Controls.Add(Me.chkLogFileEvents)
        Me.Controls.Add(Me.lblQueueStatus)
        Me.Controls.Add(Me.cmdSaveOutputLog)
        Me.Controls.Add(Me.cmdPulse)
        Me.Controls.Add(Me.cmdWatcher)
        Me.Controls.Add(Me.cmdAbort)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.cmdClearOutputLog)
        Me.Name = "SwConsoleForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Console"
        CType(Me.FileSystemWatcher1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
