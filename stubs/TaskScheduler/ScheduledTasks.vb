' Stand-in for the TaskScheduler library (Windows Task Scheduler 1.0): each task is a file <name>.job in a folder, by default <LocalApplicationData>/Tasks, or the folder the TASKSCHEDULER_FOLDER environment variable names.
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

Public Class Task
    Implements IDisposable

    Private mvarName As String
    Private mvarMostRecentRunTime As DateTime = DateTime.MinValue
    Public Property ApplicationName As String = ""
    Public Property Parameters As String = ""
    Public Property WorkingDirectory As String = ""
    Public Property Comment As String = ""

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
        Return t
    End Function

    Public ReadOnly Property Name As String
        Get
            Return mvarName
        End Get
    End Property

    ''' <summary>No triggers are kept here, so there is never a next run.</summary>
    Public ReadOnly Property NextRunTime As DateTime
        Get
            Return DateTime.MinValue
        End Get
    End Property

    Public ReadOnly Property MostRecentRunTime As DateTime
        Get
            Return mvarMostRecentRunTime
        End Get
    End Property

    Public ReadOnly Property Status As TaskStatus
        Get
            Return If(mvarMostRecentRunTime = DateTime.MinValue, TaskStatus.NeverRun, TaskStatus.NoTriggers)
        End Get
    End Property

    Public Sub Save()
        Call New XElement("Task", New XElement("ApplicationName", ApplicationName), New XElement("Parameters", Parameters),
            New XElement("WorkingDirectory", WorkingDirectory), New XElement("Comment", Comment),
            New XElement("MostRecentRunTime", mvarMostRecentRunTime)).Save(ScheduledTasks.FileOf(mvarName))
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
