' Stand-in for the TaskScheduler library (Windows Task Scheduler 1.0): each task is a file <name>.job in a folder, by default <LocalApplicationData>/Tasks, or the folder the TASKSCHEDULER_FOLDER environment variable names.
' A task keeps the triggers set in its properties dialog (once, or every n minutes, days or weeks from a start time) and computes its next run from them; nothing here starts a task when it is due.
Imports System.IO
Imports System.Xml.Linq

Public Enum TaskStatus
    Ready
    Running
    NotScheduled
    NeverRun
    Disabled
    Terminated
    NoTriggers
    NoTriggerTime
End Enum

Public Class ScheduledTasks
    Implements IDisposable

    Friend Shared Function Folder() As String
        Dim strFolder As String = Environment.GetEnvironmentVariable("TASKSCHEDULER_FOLDER")
        If String.IsNullOrEmpty(strFolder) Then strFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Tasks")
        Directory.CreateDirectory(strFolder)
        Return strFolder
    End Function

    Friend Shared Function FileOf(ByVal name As String) As String
        If name.EndsWith(".job", StringComparison.OrdinalIgnoreCase) Then name = name.Substring(0, name.Length - 4)
        Return Path.Combine(Folder(), name & ".job")
    End Function

    ''' <summary>The names of all tasks, each with its ".job" ending.</summary>
    Public Function GetTaskNames() As String()
        Return Directory.GetFiles(Folder(), "*.job").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
    End Function

    ''' <summary>Returns Nothing when no task has that name (with or without ".job").</summary>
    Public Function OpenTask(ByVal name As String) As Task
        If Not File.Exists(FileOf(name)) Then Return Nothing
        Return Task.Load(FileOf(name))
    End Function

    ''' <summary>A new task, stored when it is saved.</summary>
    Public Function CreateTask(ByVal name As String) As Task
        If File.Exists(FileOf(name)) Then Throw New ArgumentException("A task named '" & name & "' already exists.")
        Return New Task(Path.GetFileNameWithoutExtension(FileOf(name)))
    End Function

    Public Function DeleteTask(ByVal name As String) As Boolean
        If Not File.Exists(FileOf(name)) Then Return False
        File.Delete(FileOf(name))
        Return True
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Enum TriggerKind
    Once
    Minutes
    Daily
    Weekly
End Enum

''' <summary>When a task runs: once at StartTime, or every Interval minutes, days or weeks from StartTime.</summary>
Public Class Trigger
    Public Property Kind As TriggerKind = TriggerKind.Daily
    Public Property StartTime As DateTime = DateTime.Today
    Public Property Interval As Integer = 1

    ''' <summary>The first run at or after dt; DateTime.MinValue when there is none.</summary>
    Public Function NextRunAfter(ByVal dt As DateTime) As DateTime
        If StartTime >= dt Then Return StartTime
        If Kind = TriggerKind.Once OrElse Interval < 1 Then Return DateTime.MinValue
        Dim period As TimeSpan = If(Kind = TriggerKind.Minutes, TimeSpan.FromMinutes(Interval), TimeSpan.FromDays(If(Kind = TriggerKind.Weekly, 7, 1) * Interval))
        Return StartTime.AddTicks(CLng(Math.Ceiling((dt - StartTime).Ticks / period.Ticks)) * period.Ticks)
    End Function

    Public Overrides Function ToString() As String
        Return If(Kind = TriggerKind.Once, "Once at " & StartTime.ToString(), "Every " & Interval & " " & Kind.ToString().ToLower() & " from " & StartTime.ToString())
    End Function
End Class

Public Class Task
    Implements IDisposable

    Private mvarName As String
    Private mvarMostRecentRunTime As DateTime = DateTime.MinValue
    Public Property ApplicationName As String = ""
    Public Property Parameters As String = ""
    Public Property WorkingDirectory As String = ""
    Public Property Comment As String = ""
    Public ReadOnly Property Triggers As New List(Of Trigger)

    Friend Sub New(ByVal name As String)
        mvarName = name
    End Sub

    Friend Shared Function Load(ByVal strFile As String) As Task
        Dim x As XElement = XElement.Load(strFile)
        Dim t As New Task(Path.GetFileNameWithoutExtension(strFile))
        t.ApplicationName = CStr(x.Element("ApplicationName"))
        t.Parameters = CStr(x.Element("Parameters"))
        t.WorkingDirectory = CStr(x.Element("WorkingDirectory"))
        t.Comment = CStr(x.Element("Comment"))
        t.mvarMostRecentRunTime = CDate(x.Element("MostRecentRunTime"))
        For Each xt As XElement In x.Elements("Trigger")
            t.Triggers.Add(New Trigger With {.Kind = CType([Enum].Parse(GetType(TriggerKind), CStr(xt.Attribute("Kind"))), TriggerKind), .StartTime = CDate(xt.Attribute("StartTime")), .Interval = CInt(xt.Attribute("Interval"))})
        Next
        Return t
    End Function

    Public ReadOnly Property Name As String
        Get
            Return mvarName
        End Get
    End Property

    ''' <summary>The earliest next run of the triggers; DateTime.MinValue when none has one.</summary>
    Public ReadOnly Property NextRunTime As DateTime
        Get
            Dim times = Triggers.Select(Function(tr) tr.NextRunAfter(DateTime.Now)).Where(Function(dt) dt <> DateTime.MinValue)
            Return If(times.Any(), times.Min(), DateTime.MinValue)
        End Get
    End Property

    Public ReadOnly Property MostRecentRunTime As DateTime
        Get
            Return mvarMostRecentRunTime
        End Get
    End Property

    Public ReadOnly Property Status As TaskStatus
        Get
            If Triggers.Count = 0 Then Return TaskStatus.NoTriggers
            If NextRunTime = DateTime.MinValue Then Return TaskStatus.NoTriggerTime
            Return If(mvarMostRecentRunTime = DateTime.MinValue, TaskStatus.NeverRun, TaskStatus.Ready)
        End Get
    End Property

    Public Sub Save()
        Call New XElement("Task", New XElement("ApplicationName", ApplicationName), New XElement("Parameters", Parameters),
            New XElement("WorkingDirectory", WorkingDirectory), New XElement("Comment", Comment),
            New XElement("MostRecentRunTime", mvarMostRecentRunTime),
            Triggers.Select(Function(tr) New XElement("Trigger", New XAttribute("Kind", tr.Kind.ToString()), New XAttribute("StartTime", tr.StartTime), New XAttribute("Interval", tr.Interval)))).Save(ScheduledTasks.FileOf(mvarName))
    End Sub

    ''' <summary>Stores the task under another name; the task then has that name.</summary>
    Public Sub Save(ByVal name As String)
        mvarName = Path.GetFileNameWithoutExtension(ScheduledTasks.FileOf(name))
        Save()
    End Sub

    ''' <summary>Starts the application now, in the working directory, and records the run.</summary>
    Public Sub Run()
        Dim psi As New Diagnostics.ProcessStartInfo(ApplicationName, Parameters) With {.WorkingDirectory = WorkingDirectory, .UseShellExecute = False}
        Diagnostics.Process.Start(psi)
        mvarMostRecentRunTime = DateTime.Now
        Save()
    End Sub

    ''' <summary>Shows the task's settings for editing; OK saves them and returns True.</summary>
    Public Function DisplayForEdit() As Boolean
        Using frm As New System.Windows.Forms.Form With {.Text = mvarName & " Properties", .Width = 480, .Height = 360, .StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen}
            Dim grid As New System.Windows.Forms.PropertyGrid With {.Dock = System.Windows.Forms.DockStyle.Fill, .SelectedObject = Me}
            Dim btnOK As New System.Windows.Forms.Button With {.Text = "OK", .Dock = System.Windows.Forms.DockStyle.Bottom, .DialogResult = System.Windows.Forms.DialogResult.OK}
            frm.Controls.Add(grid)
            frm.Controls.Add(btnOK)
            frm.AcceptButton = btnOK
            If frm.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Return False
        End Using
        Save()
        Return True
    End Function

    Public Sub Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
