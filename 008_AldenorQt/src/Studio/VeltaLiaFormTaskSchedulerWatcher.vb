' Lists the current account's scheduled tasks by sending a fixed SQL query to a remote mobile web
' service. Initialize stores the service's IP address and port and then loads the tasks. Refresh
' repeats the same load with those stored values, so Initialize must run first. Each load clears
' and refills the list only when the call succeeds, and it updates the status line with the row
' count and time.
Imports EvdaVia.MobileWebService
Imports EvdaVia.DynamicObjects
Imports Aldenor.Qt.UI.Application

''' <summary>
''' Shows the scheduled tasks (VeltaLiaScheduledTasks: Program, Arguments, IntervalMinutes,
''' NextRunTime) of the current account as the studio's Windows service sees them, asked through
''' the service's mobile web service at the address of the service settings.
''' </summary>
Public Class VeltaLiaFormTaskSchedulerWatcher
    Inherits VeltaLiaFormStudioTool

    ''' <summary>
    ''' The rows are ordered by NextRunTime, so the task due soonest is listed first.
    ''' </summary>
    Private Const TASK_SQL As String = "SELECT Program, Arguments, IntervalMinutes, NextRunTime FROM VeltaLiaScheduledTasks ORDER BY NextRunTime"

    Private WithEvents lvTasks As New ListView
    Private WithEvents btnRefresh As New Button
    Private WithEvents lblStatus As New Label
    ''' <summary>
    ''' Both values are set only by Initialize and are read on every load.
    ''' </summary>
    Private mvarIpAddress As String
    Private mvarPort As Integer

    Public Sub New()
        Me.Text = "Task Scheduler"
        lvTasks.View = View.Details
        lvTasks.FullRowSelect = True
        lvTasks.Columns.Add("Program", 200)
        lvTasks.Columns.Add("Arguments", 200)
        lvTasks.Columns.Add("Interval (min)", 80, HorizontalAlignment.Right)
        lvTasks.Columns.Add("Next Run", 120)
        lvTasks.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lvTasks.SetBounds(12, 12, 600, 385)
        btnRefresh.Text = "Refresh"
        btnRefresh.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        btnRefresh.SetBounds(12, 410, 75, 23)
        lblStatus.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        lblStatus.SetBounds(95, 414, 430, 16)
        Me.Controls.AddRange(New Control() {lvTasks, btnRefresh, lblStatus})
    End Sub

    Public Overloads Sub Initialize(strIpAddress As String, intPort As Integer, ByRef strError As String)
        Me.Text = "Task Scheduler - " & strIpAddress & ":" & intPort.ToString
        If VeltaLiaGlobals.Current.StudioForm IsNot Nothing Then Me.Icon = VeltaLiaGlobals.Current.StudioForm.Icon
        mvarIpAddress = strIpAddress
        mvarPort = intPort
        ' A failed load is returned through strError, and the window keeps its empty list.
        strError = LoadTasks()
    End Sub

    ''' <summary>Asks the service for the tasks; returns the error, or an empty string.</summary>
    Private Function LoadTasks() As String
        Dim result As VeltaLiaMobileServiceResult
        Dim intAccount As Integer = VeltaLiaGlobals.Current.CurrentCustomerAccountNumber
        ' With no current user, the query is sent with user ID 0.
        Dim intUserId As Integer = If(VeltaLiaGlobals.Current.CurrentUser Is Nothing, 0, VeltaLiaGlobals.Current.CurrentUser.UserId.Value)
        Try
            Dim client As VeltaLiaMobileWebServiceClient = VeltaLiaMobileWebServiceClient.CreateServiceClient(mvarIpAddress, mvarPort)
            ' Run off the UI thread, so the awaited reply does not wait for this thread.
            result = Task.Run(Function() client.GetDataTableFromSql(String.Empty, intUserId, TASK_SQL, intAccount)).Result
        Catch ex As Exception
            ' Waiting on Result wraps any failure in an AggregateException, so the inner
            ' exception's message is used when there is one.
            Return "Unable to reach the task scheduler at " & mvarIpAddress & ":" & mvarPort.ToString & ": " & If(ex.InnerException, ex).Message
        End Try
        ' An error from the service is returned before the list is cleared, so the rows from the
        ' previous successful load stay visible.
        If result.ResultError IsNot Nothing AndAlso result.ResultError.UserFriendlyMessage <> String.Empty Then Return result.ResultError.UserFriendlyMessage

        lvTasks.Items.Clear()
        ' Only the first data collection of the result is shown.
        If result.DataCollections.Count > 0 Then
            For Each objTask As VeltaLiaDynamicObject In result.DataCollections(0).Data
                ' A missing field shows as an empty cell instead of failing the conversion.
                Dim lvi As New ListViewItem(CStr(If(objTask("Program"), "")))
                lvi.SubItems.Add(CStr(If(objTask("Arguments"), "")))
                lvi.SubItems.Add(CStr(If(objTask("IntervalMinutes"), "")))
                lvi.SubItems.Add(If(objTask("NextRunTime") Is Nothing, "", CDate(objTask("NextRunTime")).ToString("g")))
                lvTasks.Items.Add(lvi)
            Next
        End If
        ' The status line changes only on success, so its time shows when the list was last
        ' refreshed.
        lblStatus.Text = lvTasks.Items.Count.ToString & " task(s), " & Now.ToString("T")
        Return String.Empty
    End Function

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        ' Refresh uses the address and port stored by Initialize, and its returned text is passed
        ' straight to ShowError.
        VeltaLiaMessageBox.ShowError(LoadTasks())
    End Sub
End Class
