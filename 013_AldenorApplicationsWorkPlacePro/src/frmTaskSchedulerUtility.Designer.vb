<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTaskSchedulerUtility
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
    Friend WithEvents dgTasks As System.Windows.Forms.DataGrid
    Friend WithEvents csTaskName As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents csUtility As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents csFileName As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents tsTasks As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents csStatus As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents csNextRunTime As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents cdLastRunTime As System.Windows.Forms.DataGridTextBoxColumn

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTaskSchedulerUtility))
        Me.dgTasks = New System.Windows.Forms.DataGrid
        Me.tsTasks = New System.Windows.Forms.DataGridTableStyle
        Me.csTaskName = New System.Windows.Forms.DataGridTextBoxColumn
        Me.csUtility = New System.Windows.Forms.DataGridTextBoxColumn
        Me.csFileName = New System.Windows.Forms.DataGridTextBoxColumn
        Me.csStatus = New System.Windows.Forms.DataGridTextBoxColumn
        Me.csNextRunTime = New System.Windows.Forms.DataGridTextBoxColumn
        Me.cdLastRunTime = New System.Windows.Forms.DataGridTextBoxColumn
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuFileExit = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuViewRefresh = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mnuViewOpenWinTaskScheduler = New System.Windows.Forms.MenuItem
        Me.mnuTask = New System.Windows.Forms.MenuItem
        Me.mnuTaskNew = New System.Windows.Forms.MenuItem
        Me.mnuTaskSep1 = New System.Windows.Forms.MenuItem
        Me.mnuTaskRun = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuTaskDelete = New System.Windows.Forms.MenuItem
        Me.mnuTaskRename = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.mnuTaskProperties = New System.Windows.Forms.MenuItem
        Me.mnuTaskContext = New System.Windows.Forms.ContextMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        CType(Me.dgTasks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgTasks
        '
        Me.dgTasks.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgTasks.CaptionVisible = False
        Me.dgTasks.DataMember = ""
        Me.dgTasks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgTasks.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgTasks.Location = New System.Drawing.Point(0, 0)
        Me.dgTasks.Name = "dgTasks"
        Me.dgTasks.ReadOnly = True
        Me.dgTasks.RowHeadersVisible = False
        Me.dgTasks.Size = New System.Drawing.Size(720, 254)
        Me.dgTasks.TabIndex = 7
        Me.dgTasks.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.tsTasks})
        '
        'tsTasks
        '
        Me.tsTasks.DataGrid = Me.dgTasks
        Me.tsTasks.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.csTaskName, Me.csUtility, Me.csFileName, Me.csStatus, Me.csNextRunTime, Me.cdLastRunTime})
        Me.tsTasks.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.tsTasks.MappingName = "Tasks"
        Me.tsTasks.PreferredColumnWidth = 150
        Me.tsTasks.ReadOnly = True
        Me.tsTasks.RowHeadersVisible = False
        '
        'csTaskName
        '
        Me.csTaskName.Format = ""
        Me.csTaskName.FormatInfo = Nothing
        Me.csTaskName.HeaderText = "Task Name"
        Me.csTaskName.MappingName = "TaskName"
        Me.csTaskName.ReadOnly = True
        Me.csTaskName.Width = 105
        '
        'csUtility
        '
        Me.csUtility.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.csUtility.Format = ""
        Me.csUtility.FormatInfo = Nothing
        Me.csUtility.HeaderText = "Utility"
        Me.csUtility.MappingName = "Utility"
        Me.csUtility.ReadOnly = True
        Me.csUtility.Width = 130
        '
        'csFileName
        '
        Me.csFileName.Format = ""
        Me.csFileName.FormatInfo = Nothing
        Me.csFileName.HeaderText = "File Name"
        Me.csFileName.MappingName = "FileName"
        Me.csFileName.ReadOnly = True
        Me.csFileName.Width = 150
        '
        'csStatus
        '
        Me.csStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.csStatus.Format = ""
        Me.csStatus.FormatInfo = Nothing
        Me.csStatus.HeaderText = "Status"
        Me.csStatus.MappingName = "Status"
        Me.csStatus.ReadOnly = True
        Me.csStatus.Width = 75
        '
        'csNextRunTime
        '
        Me.csNextRunTime.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.csNextRunTime.Format = ""
        Me.csNextRunTime.FormatInfo = Nothing
        Me.csNextRunTime.HeaderText = "Next Run Time"
        Me.csNextRunTime.MappingName = "NextRunTime"
        Me.csNextRunTime.ReadOnly = True
        Me.csNextRunTime.Width = 130
        '
        'cdLastRunTime
        '
        Me.cdLastRunTime.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.cdLastRunTime.Format = ""
        Me.cdLastRunTime.FormatInfo = Nothing
        Me.cdLastRunTime.HeaderText = "Last Run Time"
        Me.cdLastRunTime.MappingName = "LastRunTime"
        Me.cdLastRunTime.ReadOnly = True
        Me.cdLastRunTime.Width = 130
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuView, Me.mnuTask})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileExit})
        Me.mnuFile.Text = "&File"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Index = 0
        Me.mnuFileExit.Text = "E&xit"
        '
        'mnuView
        '
        Me.mnuView.Index = 1
        Me.mnuView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuViewRefresh, Me.MenuItem5, Me.mnuViewOpenWinTaskScheduler})
        Me.mnuView.Text = "&View"
        '
        'mnuViewRefresh
        '
        Me.mnuViewRefresh.Index = 0
        Me.mnuViewRefresh.Text = "&Refresh Task List"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 1
        Me.MenuItem5.Text = "-"
        '
        'mnuViewOpenWinTaskScheduler
        '
        Me.mnuViewOpenWinTaskScheduler.Index = 2
        Me.mnuViewOpenWinTaskScheduler.Text = "Open &Windows Task Scheduler"
        '
        'mnuTask
        '
        Me.mnuTask.Index = 2
        Me.mnuTask.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTaskNew, Me.mnuTaskSep1, Me.mnuTaskRun, Me.MenuItem6, Me.mnuTaskDelete, Me.mnuTaskRename, Me.MenuItem9, Me.mnuTaskProperties})
        Me.mnuTask.Text = "&Task"
        '
        'mnuTaskNew
        '
        Me.mnuTaskNew.Index = 0
        Me.mnuTaskNew.Text = "Add &New Task..."
        '
        'mnuTaskSep1
        '
        Me.mnuTaskSep1.Index = 1
        Me.mnuTaskSep1.Text = "-"
        '
        'mnuTaskRun
        '
        Me.mnuTaskRun.Index = 2
        Me.mnuTaskRun.Text = "&Run Task..."
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 3
        Me.MenuItem6.Text = "-"
        '
        'mnuTaskDelete
        '
        Me.mnuTaskDelete.Index = 4
        Me.mnuTaskDelete.Text = "&Delete Task"
        '
        'mnuTaskRename
        '
        Me.mnuTaskRename.Index = 5
        Me.mnuTaskRename.Text = "Rena&me Task..."
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 6
        Me.MenuItem9.Text = "-"
        '
        'mnuTaskProperties
        '
        Me.mnuTaskProperties.Index = 7
        Me.mnuTaskProperties.Text = "&Properties..."
        '
        'mnuTaskContext
        '
        Me.mnuTaskContext.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.Text = "Context Item 1"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "Context Item 2"
        '
        'frmTaskSchedulerUtility
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(720, 254)
        Me.Controls.Add(Me.dgTasks)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.MinimumSize = New System.Drawing.Size(448, 288)
        Me.Name = "frmTaskSchedulerUtility"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WorkPlace Pro Utilities - Task Scheduler Utility"
        CType(Me.dgTasks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTask As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTaskContext As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTaskNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTaskSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTaskRun As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTaskDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTaskProperties As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuViewOpenWinTaskScheduler As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTaskRename As System.Windows.Forms.MenuItem
End Class
