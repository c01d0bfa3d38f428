' Lists, creates, runs, renames, deletes and edits the Windows scheduled tasks that belong to this
' application, showing them in a data grid. Initialize stores the executable path and calls
' LoadTasksTable, which opens every scheduler task whose name starts with "WPU-", parses its
' parameters and rebuilds TasksTable as the grid's data source. The menu and context-menu handlers
' find the selected grid row, map its display name back to the scheduler name with
' FormatTaskNameForScheduler, act on the task through the TaskScheduler library and then reload
' the table. Task parameters are written as a quoted file name followed by a utility argument, and
' ParseCommandLine reads that file name back as the first argument.
Option Strict On
Option Explicit On 

Imports System.Data
Imports System.Windows.Forms.Form
Imports Aldenor.Data.SwSql
Imports Aldenor.IO
Imports Aldenor.Types
Imports TaskScheduler
Imports Aldenor.Forms

Public Class frmTaskSchedulerUtility
    Inherits System.Windows.Forms.Form

#Region "Private form level variables to this class"
    ''' <summary>
    ''' Replaced by a new table on each LoadTasksTable call and bound to dgTasks; it stays Nothing
    ''' until the first load, which GetSelectedRowNumber checks for.
    ''' </summary>
    Private mvarTasksTable As DataTable
    ''' <summary>
    ''' Program path given to every new task; its folder also becomes the task's working directory.
    ''' </summary>
    Private mvarApplicationExeFileName As String
#End Region


#Region " Windows Form Designer generated code "
    'Initialize all form objects
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub
#End Region

#Region "Exposed Properties and Methods - how other objects use this object"
    Public Property TasksTable() As DataTable
        Get
            Return mvarTasksTable
        End Get
        Set(ByVal Value As DataTable)
            mvarTasksTable = Value
        End Set
    End Property
    Public Property ApplicationExeFileName() As String
        Get
            Return mvarApplicationExeFileName
        End Get
        Set(ByVal Value As String)
            mvarApplicationExeFileName = Value
        End Set
    End Property
    ''' <summary>
    ''' Must run before the task menus are used, since new tasks take ApplicationExeFileName as
    ''' their program and the grid is empty until LoadTasksTable runs here.
    ''' </summary>
    Public Sub Initialize(ByVal strApplicationExeFileName As String, ByVal strApplicationTitle As String)
        gOemEdition.ApplicationTitle = strApplicationTitle
        Me.Text = strApplicationTitle & " - Task Scheduler Utility"
        ApplicationExeFileName = strApplicationExeFileName
        LoadTasksTable()
    End Sub
#End Region

#Region "Control Events"
    Private Sub frmTaskSchedulerUtility_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        Me.Close()
    End Sub
    Private Sub mnuViewRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewRefresh.Click
        LoadTasksTable()
    End Sub
    Private Sub mnuViewOpenWinTaskScheduler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewOpenWinTaskScheduler.Click
        ' Opens Explorer on a shell namespace string so the user can manage tasks in the system's
        ' own tool.
        Shell("explorer.exe ::{D6277990-4C6A-11CF-8D87-00AA0060F5BF}", AppWinStyle.NormalFocus)
    End Sub
    Private Sub mnuTask_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTask.Popup
        SetupTaskMenu(GetSelectedRowNumber)
    End Sub
    ''' <summary>
    ''' Row -1 means nothing is selected, so every item except New is hidden; with a row selected
    ''' every item in the Task menu is shown.
    ''' </summary>
    Private Sub SetupTaskMenu(ByVal intDataGridRow As Integer)
        If (intDataGridRow = -1) Then
            For Each mnuComp As MenuItem In mnuTask.MenuItems
                mnuComp.Visible = False
            Next
            mnuTaskNew.Visible = True
        Else
            For Each mnuComp As MenuItem In mnuTask.MenuItems
                mnuComp.Visible = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' The context menu is rebuilt from clones of the main Task menu items after SetupTaskMenu
    ''' runs, so it has the same visibility and the same Click handlers as the main menu.
    ''' </summary>
    Private Sub ShowTaskContextMenu(ByVal intDataGridRow As Integer, ByVal x As Integer, ByVal y As Integer)
        SetupTaskMenu(intDataGridRow)
        mnuTaskContext.MenuItems.Clear()
        For Each mnuComp As MenuItem In mnuTask.MenuItems
            mnuTaskContext.MenuItems.Add(mnuComp.CloneMenu)
        Next
        mnuTaskContext.Show(dgTasks, New Point(x, y))
    End Sub

    Private Sub mnuTaskNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTaskNew.Click
        Dim frmNewTask As New frmTaskSchedulerNewTask
        Dim objTask As TaskScheduler.Task
        Dim objScheduler As ScheduledTasks
        Dim strError As String

        ' Any result other than Cancel goes ahead with creation.
        If (frmNewTask.ShowDialog(Me) <> System.Windows.Forms.DialogResult.Cancel) Then
            objScheduler = New ScheduledTasks
            Try
                ' The "WPU-" prefix is what lets LoadTasksTable pick this task out of all
                ' scheduler tasks.
                objTask = objScheduler.CreateTask(FormatTaskNameForScheduler(frmNewTask.TaskName))
                objTask.ApplicationName = ApplicationExeFileName
                ' The quoted file name comes first so ParseCommandLine returns it as argument 0
                ' even when it contains spaces.
                objTask.Parameters = """" & frmNewTask.FileName & """ " & WpuMisc.GetUtilityCmdArg(frmNewTask.FileName)
                objTask.WorkingDirectory = SwFile.FileSpecPath(ApplicationExeFileName, True)
                objTask.Save()
                ' Opens the scheduler's own editor so the user can set the schedule straight after
                ' the task is saved.
                objTask.DisplayForEdit()
            Catch ex As Exception
                strError = ex.Message
            End Try
        End If
        ' Cleanup runs in its own Try because objTask and objScheduler are never created if the
        ' dialog was cancelled, and any failure here is ignored.
        Try
            frmNewTask.Dispose()
            objTask.Dispose()
            objScheduler.Dispose()
        Catch ex As Exception
        End Try
        ' The creation error is shown only after cleanup, and the table is reloaded either way.
        If (strError <> "") Then
            MessageBox.Show("Unable to create Scheduled Task: " & strError, "Unable to Create Task", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        LoadTasksTable()
    End Sub

    Private Sub mnuTaskRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTaskRun.Click
        Dim strError As String
        Dim objTask As Task

        ' GetSelectedTask returns Nothing both when no row is selected, leaving strError
        ' untouched, and when the scheduler cannot open the task.
        objTask = GetSelectedTask(strError)

        If (objTask Is Nothing) Then
            MessageBox.Show(strError, "Unable to Find Task", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            objTask.Run()
            objTask.Dispose()
        End If
    End Sub

    Private Sub mnuTaskDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTaskDelete.Click
        Dim objTask As Task
        Dim objScheduler As ScheduledTasks
        Dim strError As String

        objTask = GetSelectedTask(strError)

        If (objTask Is Nothing) Then
            MessageBox.Show(strError, "Unable to Find Task", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        objScheduler = New ScheduledTasks
        ' The confirmation comes after the task has been opened, so a task that no longer exists
        ' is reported before the user is asked.
        If (MessageBox.Show("Are you sure you want to delete this Scheduled Task?", "Confirm Delete", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Cancel) Then
            Exit Sub
        End If

        Try
            objScheduler.DeleteTask(objTask.Name)
            LoadTasksTable()
        Catch ex As Exception
            MessageBox.Show("Unable to Delete Task: " & ex.Message, "Unable to Delete Task", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        objScheduler.Dispose()
        objTask.Dispose()

    End Sub

    Private Sub mnuTaskRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTaskRename.Click
        Dim objTask As Task
        Dim strError As String
        Dim strTaskName As String
        Dim frmRename As frmTaskSchedulerRename
        Dim objScheduler As ScheduledTasks

        objTask = GetSelectedTask(strError)
        If (objTask Is Nothing) Then
            Exit Sub
        End If

        ' Drops the first four characters, the "WPU-" prefix, to get the name shown to the user.
        strTaskName = Mid(objTask.Name, 5)
        frmRename = New frmTaskSchedulerRename
        frmRename.TaskName = strTaskName
        ' Unchanged names are skipped: saving and then deleting the old name would remove the only
        ' copy of the task.
        If (frmRename.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) AndAlso frmRename.TaskName <> strTaskName Then
            ' The task is first saved under the new scheduler name and only then is the old entry
            ' deleted, so a copy exists at every step; a failed delete is ignored and leaves both
            ' entries.
            objTask.Save(FormatTaskNameForScheduler(frmRename.TaskName))
            Try
                objScheduler = New ScheduledTasks
                objScheduler.DeleteTask(FormatTaskNameForScheduler(strTaskName))
                objScheduler.Dispose()
            Catch
            End Try
            LoadTasksTable()
        End If
        objTask.Dispose()
    End Sub

    Private Sub mnuTaskProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTaskProperties.Click
        Dim objTask As Task
        Dim strError As String

        objTask = GetSelectedTask(strError)

        If (objTask Is Nothing) Then
            MessageBox.Show(strError, "Unable to Find Task", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' Reloads after the editor closes so changed status and run times appear in the grid.
        objTask.DisplayForEdit()
        LoadTasksTable()
        objTask.Dispose()
    End Sub

#End Region

#Region "Private members functions and subroutines to this class/form"
    ''' <summary>
    ''' Splits a parameter string into arguments, taking quoted parts as single arguments without
    ''' their quotes. For "C:\a b.wpu" /x (quoted), the closing quote is found at position 12,
    ''' giving C:\a b.wpu, and the rest, /x, has no space, giving {"C:\a b.wpu", "/x"}. An unclosed
    ''' quote adds the whole remainder, quote included. Empty input gives an empty array.
    ''' </summary>
    Private Function ParseCommandLine(ByVal strCommandLine As String) As String()
        Dim arrArgs As New ArrayList
        Dim intCloseQuote As Integer

        If (strCommandLine = "") Then
            Return SwArrayList.ToArrayOfString(arrArgs)
        End If
        Do
            If (SwString.StrLeft(strCommandLine, 1) = Chr(34)) Then
                intCloseQuote = InStr(2, strCommandLine, Chr(34))
                If (intCloseQuote = 0) Then
                    arrArgs.Add(strCommandLine)
                    strCommandLine = ""
                Else
                    arrArgs.Add(Mid(strCommandLine, 2, intCloseQuote - 2))
                    strCommandLine = Trim(Mid(strCommandLine, intCloseQuote + 1))
                End If
            Else
                intCloseQuote = InStr(strCommandLine, " ")
                If (intCloseQuote = 0) Then
                    arrArgs.Add(strCommandLine)
                    strCommandLine = ""
                Else
                    arrArgs.Add(Trim(SwString.StrLeft(strCommandLine, intCloseQuote - 1)))
                    strCommandLine = Trim(Mid(strCommandLine, intCloseQuote + 1))
                End If
            End If
        Loop While strCommandLine <> ""
        Return SwArrayList.ToArrayOfString(arrArgs)
    End Function

    ''' <summary>
    ''' All six columns are strings, including the run times, which LoadTasksTable formats before
    ''' adding them.
    ''' </summary>
    Private Function CreateTasksTable() As DataTable
        Dim table As DataTable

        table = New DataTable("Tasks")
        table.Columns.Add("TaskName", Type.GetType("System.String"))
        table.Columns.Add("Utility", Type.GetType("System.String"))
        table.Columns.Add("FileName", Type.GetType("System.String"))
        table.Columns.Add("Status", Type.GetType("System.String"))
        table.Columns.Add("NextRunTime", Type.GetType("System.String"))
        table.Columns.Add("LastRunTime", Type.GetType("System.String"))
        Return table
    End Function

#Region "Functions and procedures for getting Tasks into a table for display into data grid"
    Private Function FormatTaskNameForScheduler(ByVal strTaskNameDisplay As String) As String
        Return "WPU-" & strTaskNameDisplay
    End Function
    Private Function FormatTaskNameForDisplay(ByVal strTaskNameInScheduler As String) As String
        ' For "WPU-Backup.job" (length 14), Mid(s, 5, 6) gives "Backup".
        Return Mid(strTaskNameInScheduler, 5, Len(strTaskNameInScheduler) - 8).Trim    'Remove "WPU-" from front and take off ".job"
    End Function
    Private Sub LoadTasksTable()
        Dim objScheduler As New ScheduledTasks
        Dim objTask As Task
        Dim arrTaskNames() As String
        Dim strReopenTaskName As String
        Dim arrArgs() As String
        Dim str As String
        Dim strStatus As String
        Dim strNextRunTime As String
        Dim strLastRunTime As String
        Dim strTaskNameModified As String
        Dim strApplicationArg As String


        ' The selected name is read before the table is replaced, because rebinding the grid loses
        ' the current selection.
        strReopenTaskName = GetSelectedTaskName
        TasksTable = CreateTasksTable()

        arrTaskNames = objScheduler.GetTaskNames
        For Each str In arrTaskNames
            If (str.StartsWith("WPU-")) Then
                objTask = objScheduler.OpenTask(str)
                strTaskNameModified = FormatTaskNameForDisplay(str)
                arrArgs = ParseCommandLine(objTask.Parameters)
                ' Argument 0 is the file name written by mnuTaskNew_Click; a task with no
                ' parameters gets an empty file name and utility lookup.
                If (arrArgs.Length > 0) Then
                    strApplicationArg = arrArgs(0)
                Else
                    strApplicationArg = ""
                End If
                strStatus = objTask.Status.ToString
                ' With no next run date the column shows the status text instead, and an empty
                ' last run date shows blank.
                strNextRunTime = SwString.IIf(SwDate.IsEmptyDate(objTask.NextRunTime), strStatus, SwDate.Format(objTask.NextRunTime, "h:mm:ss am/pm  mm/dd/yyyy"))
                strLastRunTime = SwString.IIf(SwDate.IsEmptyDate(objTask.MostRecentRunTime), "", SwDate.Format(objTask.MostRecentRunTime, "h:mm:ss am/pm  mm/dd/yyyy"))
                TasksTable.Rows.Add(New Object() {strTaskNameModified, WpuMisc.GetUtilityName(strApplicationArg), strApplicationArg, strStatus, strNextRunTime, strLastRunTime})
            End If
        Next str

        'Re-find the task we trying to get back to due to refreshing the table content
        dgTasks.DataSource = TasksTable
        ' The previously selected task is selected again by name; with no earlier selection the
        ' first row is chosen. A name that is no longer listed leaves no row selected.
        If (TasksTable.Rows.Count > 0) Then
            If (strReopenTaskName <> "") Then
                SelectTaskInTable(strReopenTaskName)
            Else
                SelectTaskInTable(0)
            End If
        End If
        Try
            objTask.Dispose()
            objScheduler.Dispose()
        Catch
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Returns the index of the lowest selected row, or -1 when none is selected or no table has
    ''' been loaded.
    ''' </summary>
    Private Function GetSelectedRowNumber() As Integer
        Dim i As Integer
        Dim intSelectedRow As Integer

        If (TasksTable Is Nothing) Then
            Return -1
        End If

        intSelectedRow = -1
        For i = 0 To TasksTable.Rows.Count - 1
            If (dgTasks.IsSelected(i)) Then
                Return i
            End If
        Next
        Return intSelectedRow
    End Function

    Private Function GetSelectedTaskName() As String
        Dim intDataGridRow As Integer

        intDataGridRow = GetSelectedRowNumber
        If (intDataGridRow = -1) Then
            Return String.Empty
        Else
            ' Column 0 holds the display name, without the "WPU-" prefix or the ".job" suffix.
            Return CStr(dgTasks(intDataGridRow, 0))
        End If
    End Function

    ''' <summary>
    ''' The scheduler is disposed here but the opened task is returned, so each caller must dispose
    ''' the task itself.
    ''' </summary>
    Private Function GetSelectedTask(ByRef strError As String) As Task
        Dim strTaskNameDisplay As String
        Dim objScheduler As ScheduledTasks
        Dim toTask As Task

        strTaskNameDisplay = GetSelectedTaskName()
        If (strTaskNameDisplay = "") Then
            Return Nothing
        End If

        objScheduler = New ScheduledTasks
        Try
            toTask = objScheduler.OpenTask(FormatTaskNameForScheduler(strTaskNameDisplay))
        Catch ex As Exception
            strError = "Unable to find task '" & strTaskNameDisplay & "': " & ex.Message
            toTask = Nothing
        End Try
        objScheduler.Dispose()

        Return toTask
    End Function

    ''' <summary>
    ''' Clears every other selected row first so at most one row stays selected; -1 clears the
    ''' selection completely.
    ''' </summary>
    Private Sub SelectTaskInTable(ByVal intDataGridRow As Integer)
        Dim i As Integer

        For i = 0 To TasksTable.Rows.Count - 1
            If (i <> intDataGridRow) AndAlso dgTasks.IsSelected(i) Then
                dgTasks.UnSelect(i)
            End If
        Next
        If intDataGridRow >= 0 Then
            dgTasks.Select(intDataGridRow)
        End If
    End Sub

    ''' <summary>
    ''' Selects the first row whose display name matches; with no match the current selection is
    ''' left as it is.
    ''' </summary>
    Private Sub SelectTaskInTable(ByVal strTaskDisplayName As String)
        Dim i As Integer

        For i = 0 To TasksTable.Rows.Count - 1
            If (CStr(dgTasks(i, 0)) = strTaskDisplayName) Then
                SelectTaskInTable(i)
                Exit Sub
            End If
        Next
    End Sub

    Private Sub dgTasks_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgTasks.MouseDown
        Dim dgHit As DataGrid.HitTestInfo

        dgHit = dgTasks.HitTest(e.X, e.Y)
        ' A click on a cell makes that row the current cell and the only selection, while a click
        ' anywhere else clears the selection so the menus show only New.
        If (dgHit.Type = DataGrid.HitTestType.Cell) Then
            dgTasks.CurrentCell = New DataGridCell(dgHit.Row, dgHit.Column)
            SelectTaskInTable(dgHit.Row)
        Else
            SelectTaskInTable(-1)
        End If
        ' The context menu opens at the mouse position and gets the row, or -1, so its items match
        ' what was clicked.
        If (e.Button = MouseButtons.Right) Then
            If (dgHit.Type = DataGrid.HitTestType.Cell) Then
                ShowTaskContextMenu(dgHit.Row, e.X, e.Y)
            Else
                ShowTaskContextMenu(-1, e.X, e.Y)
            End If
        End If
    End Sub
    Private Sub dgTasks_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgTasks.MouseUp
        Dim dgHit As DataGrid.HitTestInfo

        ' Repeats the cell selection when the button is released, so the row under the pointer is
        ' the one selected.
        dgHit = dgTasks.HitTest(New Point(e.X, e.Y))
        If (dgHit.Type = DataGrid.HitTestType.Cell) Then
            dgTasks.CurrentCell = New DataGridCell(dgHit.Row, dgHit.Column)
            SelectTaskInTable(dgHit.Row)
        End If
    End Sub

#End Region


End Class
