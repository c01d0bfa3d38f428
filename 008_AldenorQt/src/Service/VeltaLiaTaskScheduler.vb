' Runs externally configured programs for each registered company on a background thread. Start
' launches Run, which makes a pass over every supplier at once and then one every 60 seconds until
' RequestQuit sets the quit event. Each pass calls RunDueTasks on each supplier, and any error
' text it returns goes to the host prefixed with "Task Scheduler: ". Run reads the supplier list
' on its own thread without a lock.
Imports System.Threading
Imports Aldenor.Data
Imports Aldenor.Qt.Server
Imports Aldenor.Windows

Public Interface IVeltaLiaTaskSchedulerHost
    Function HandleError(strError As String) As Boolean
End Interface

''' <summary>
''' Once a minute, runs the tasks that every registered supplier has due.
''' </summary>
Public Class VeltaLiaTaskScheduler
    Private ReadOnly mvarHost As IVeltaLiaTaskSchedulerHost
    ''' <summary>
    ''' Holds at most one supplier per customer account number, as RegisterTaskSupplier enforces.
    ''' </summary>
    Private ReadOnly mvarSuppliers As New List(Of VeltaLiaSchedulableTaskSupplier)
    ''' <summary>
    ''' Stays signalled once set, so WaitOne in Run returns True immediately from then on.
    ''' </summary>
    Private ReadOnly mvarQuitEvent As New ManualResetEvent(False)
    Private mvarThread As Thread

    Public Sub New(host As IVeltaLiaTaskSchedulerHost)
        mvarHost = host
    End Sub

    Public ReadOnly Property TaskSuppliers As IEnumerable(Of VeltaLiaSchedulableTaskSupplier)
        Get
            Return mvarSuppliers.AsReadOnly
        End Get
    End Property

    Public Sub RegisterTaskSupplier(supplier As VeltaLiaSchedulableTaskSupplier, ByRef strError As String)
        strError = String.Empty
        ' A duplicate account is refused with strError set and the list left unchanged.
        If mvarSuppliers.Any(Function(s) s.ConnectionInfo.CustomerAccountNumber = supplier.ConnectionInfo.CustomerAccountNumber) Then
            strError = "A task supplier is already registered for account " & supplier.ConnectionInfo.CustomerAccountNumber.ToString
            Exit Sub
        End If
        mvarSuppliers.Add(supplier)
    End Sub

    Public Sub Start(ByRef strError As String)
        strError = String.Empty
        ' A second Start does nothing. The field is never cleared, so Start after RequestQuit does
        ' not start the thread again.
        If mvarThread IsNot Nothing Then Exit Sub
        ' As a background thread it does not keep the process alive on exit.
        mvarThread = New Thread(AddressOf Run) With {.Name = "Task Scheduler", .IsBackground = True}
        mvarThread.Start()
    End Sub

    Private Sub Run()
        ' WaitOne times out after 60000 ms and returns False, which starts the next pass. It
        ' returns True once the quit event is set, which ends the loop after the current pass.
        Do
            For Each supplier As VeltaLiaSchedulableTaskSupplier In mvarSuppliers
                Dim strError As String = String.Empty
                supplier.RunDueTasks(strError)
                If strError <> String.Empty Then mvarHost.HandleError("Task Scheduler: " & strError)
            Next
        Loop Until mvarQuitEvent.WaitOne(60000)
    End Sub

    ''' <summary>Asks the scheduler to stop and waits for it at most intTimeoutMs.</summary>
    Public Sub RequestQuit(ByRef strError As String, intTimeoutMs As Integer)
        mvarQuitEvent.Set()
        ' strError is only written on timeout. A scheduler that was never started, or that stops
        ' in time, leaves the caller's value as it was.
        If mvarThread IsNot Nothing AndAlso Not mvarThread.Join(intTimeoutMs) Then strError = "The task scheduler did not stop within " & intTimeoutMs.ToString & " ms"
    End Sub
End Class

''' <summary>
''' The scheduled tasks of one company: rows of its VeltaLiaScheduledTasks table (Program,
''' Arguments, IntervalMinutes, NextRunTime), each run when its NextRunTime has come.
''' </summary>
Public Class VeltaLiaSchedulableTaskSupplier
    Public ReadOnly Property ConnectionInfo As VeltaLiaCompanyConnectionInfo

    Public Sub New(cci As VeltaLiaCompanyConnectionInfo)
        ConnectionInfo = cci
    End Sub

    Public Sub RunDueTasks(ByRef strError As String)
        Dim dt As DataTable = ConnectionInfo.SqlServerConnection.ExecuteDataTable("SELECT * FROM VeltaLiaScheduledTasks WHERE NextRunTime <= GetDate()", strError)
        If strError <> String.Empty Then Exit Sub
        ' NextRunTime is advanced before any program runs and is computed from the current time,
        ' so a task due at 09:10 with IntervalMinutes 30 that runs at 10:00 next falls due at
        ' 10:30. Runs missed in between are not made up.
        ConnectionInfo.SqlServerConnection.ExecuteNonQuery("UPDATE VeltaLiaScheduledTasks SET NextRunTime = DATEADD(minute, IntervalMinutes, GetDate()) WHERE NextRunTime <= GetDate()", strError)
        If strError <> String.Empty Then Exit Sub
        For Each dr As DataRow In dt.Rows
            Dim strOutput As String = String.Empty
            Dim strTaskError As String = String.Empty
            SwShell.RunProcess(SwDataRow.GetStringValue(dr, "Program", "", ""), SwDataRow.GetStringValue(dr, "Arguments", "", ""), 3600, strOutput, strTaskError)
            ' A failing task adds one line to strError and the loop goes on with the next row.
            If strTaskError <> String.Empty Then strError &= SwDataRow.GetStringValue(dr, "Program", "", "") & ": " & strTaskError & vbCrLf
        Next
    End Sub
End Class
