' Runs the host's other commands and the utilities that need no collected data: a batch whose one
' job backs up the station, the StationInfo report, the task scheduler utility's grid and rename
' dialog, and schema checks for each kind of utility file. Batch and info runs go through RunHost
' as separate processes. The scheduler tests first write .job files into a folder named by
' TASKSCHEDULER_FOLDER, then open the utility's form in this process. Each test gets a fresh
' folder and station from StationTestBase.
Imports System.IO
Imports System.Windows.Forms
Imports Aldenor.Applications.WorkPlacePro
Imports Aldenor.Types
Imports Xunit

' The host's other commands (batch, backup, station info), the task scheduler utility, and the utilities' file schemas.
Public Class HostCommandTests
    Inherits StationTestBase

    <Fact>
    Public Sub ABatchRunsItsBackupJobAndTheHostReportsTheStation()
        Dim strBackup As String = Path.Combine(Folder, "backup.xml")
        Dim strWpb As String = Path.Combine(Folder, "Nightly.wpb")
        ' The backup job names the station and writes its backup as XML to backup.xml in the test
        ' folder.
        File.WriteAllText(strWpb, String.Format("<wputilities version=""2.0""><moduledata module=""backup"" version=""2.0""><station url=""127.0.0.1:{0}"" format=""XML"" filename=""{1}"" /></moduledata></wputilities>", Port, strBackup))
        Dim strWph As String = Path.Combine(Folder, "Nightly.wph")
        ' The batch lists the backup job by its full path.
        File.WriteAllText(strWph, "<wputilities version=""2.0"" xmlns=""WphFile.xsd""><moduledata module=""batchfile"" version=""2.0""><files><file filename=""" & strWpb & """ /></files></moduledata></wputilities>")
        RunHost(strWph, "RunBatch")
        Dim backup As XElement = XElement.Load(strBackup)
        ' The backup holds one log element per station log, each identified by its full slash
        ' path, in the order the station lists them.
        Assert.Equal({"Station/Logs/OATemp", "Station/Logs/RATemp", "Station/Logs/SATemp"}, backup.Elements("log").Select(Function(x) CStr(x.Attribute("swid"))))
        ' StationInfo takes the station address itself rather than a file, and RunHost returns the
        ' host's standard output.
        Assert.Contains("Station 'Station' (UNC) is up.", RunHost("127.0.0.1:" & Port, "StationInfo"))
    End Sub

    <Fact>
    Public Sub TheTaskSchedulerUtilityShowsEachTasksNextRunFromItsTriggers()
        ' Points the scheduler at a folder inside the test folder, so tasks are written there as
        ' .job files and are deleted along with it.
        Environment.SetEnvironmentVariable("TASKSCHEDULER_FOLDER", Path.Combine(Folder, "Tasks"))
        ' This is yesterday at 02:00, so both triggers have already started by the time the
        ' utility reads them.
        Dim dtStart As Date = Date.Today.AddDays(-1).AddHours(2)
        Using tasks As New TaskScheduler.ScheduledTasks
            Dim daily As TaskScheduler.Task = tasks.CreateTask("WPU-Nightly")
            ' The parameters quote the utility file and then name the host command, in the same
            ' form as the host's own command line.
            daily.Parameters = """Nightly.wpc"" CollectData"
            daily.Triggers.Add(New TaskScheduler.Trigger With {.Kind = TaskScheduler.TriggerKind.Daily, .StartTime = dtStart})
            daily.Save()
            Dim once As TaskScheduler.Task = tasks.CreateTask("WPU-Once")
            once.Parameters = """Once.wpr"" RunReport"
            once.Triggers.Add(New TaskScheduler.Trigger With {.Kind = TaskScheduler.TriggerKind.Once, .StartTime = dtStart})
            once.Save()
        End Using
        ' Once this returns, the utility's form is open in this process, and its TasksTable holds
        ' a row for each task.
        Call New WpuInterface().LaunchTaskSchedulerUtility("WorkPlaceProHost.exe")
        Dim frm As frmTaskSchedulerUtility = Application.OpenForms.OfType(Of frmTaskSchedulerUtility).Single()
        ' An empty filter keeps every row. Sorting by TaskName puts Nightly before Once, because
        ' the grid shows names without the WPU- prefix.
        Dim rows As DataRow() = frm.TasksTable.Select("", "TaskName")
        frm.Dispose()
        ' A daily trigger that started yesterday at 02:00 next fires today at 02:00, unless that
        ' time has passed, in which case it fires tomorrow. At 01:30 it is today 02:00; at 14:00
        ' it is tomorrow 02:00.
        Dim dtNext As Date = If(Date.Now > dtStart.AddDays(1), dtStart.AddDays(2), dtStart.AddDays(1))
        ' The CollectData parameter shows as the Data Collector utility, and a saved task that has
        ' not run reports NeverRun. The time uses the utility's format, with two spaces before the
        ' date.
        Assert.Equal({"Nightly", "Data Collector", "NeverRun", SwDate.Format(dtNext, "h:mm:ss am/pm  mm/dd/yyyy")}, {rows(0)("TaskName"), rows(0)("Utility"), rows(0)("Status"), rows(0)("NextRunTime")})
        ' A one-time trigger that started yesterday has no next run, so both Status and
        ' NextRunTime read NoTriggerTime.
        Assert.Equal({"Once", "NoTriggerTime", "NoTriggerTime"}, {rows(1)("TaskName"), rows(1)("Status"), rows(1)("NextRunTime")})
    End Sub

    <Fact>
    Public Sub RenamingATaskToTheNameItHasKeepsTheTask()
        Environment.SetEnvironmentVariable("TASKSCHEDULER_FOLDER", Path.Combine(Folder, "Tasks"))
        Using tasks As New TaskScheduler.ScheduledTasks
            tasks.CreateTask("WPU-Nightly").Save()
        End Using
        Call New WpuInterface().LaunchTaskSchedulerUtility("WorkPlaceProHost.exe")
        Dim frm As frmTaskSchedulerUtility = Application.OpenForms.OfType(Of frmTaskSchedulerUtility).Single()
        ' PerformClick blocks while the rename dialog is modal. This timer ticks on the UI thread
        ' inside that dialog's message loop and accepts the dialog with the name unchanged.
        Using tmr As New Timer With {.Interval = 100}
            AddHandler tmr.Tick, Sub() Application.OpenForms.OfType(Of frmTaskSchedulerRename).ToList().ForEach(Sub(dlg) dlg.DialogResult = DialogResult.OK)
            tmr.Start()
            CType(frm.GetType().GetField("_mnuTaskRename", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(frm), MenuItem).PerformClick()
        End Using
        frm.Dispose()
        ' Accepting the task's own name must leave its job file in place.
        Assert.True(File.Exists(Path.Combine(Folder, "Tasks", "WPU-Nightly.job")))
    End Sub

    <Theory>
    <InlineData("WpcFile.xsd", "<wputilities version=""2.0"" xmlns=""WpcFile.xsd""><moduledata module=""datacollection""><nodes><node name=""S""><node name=""L"" checked=""True"" /></node></nodes></moduledata></wputilities>", True)>
    <InlineData("WpcFile.xsd", "<wputilities xmlns=""WpcFile.xsd""><moduledata module=""datacollection""><nodes><nod name=""S"" /></nodes></moduledata></wputilities>", False)>
    <InlineData("WprFile.xsd", "<wputilities xmlns=""WprFile.xsd""><moduledata module=""reportgenerator""><reportparameters sqlquery=""SELECT 1"" /><reportset><report title=""R""><table name=""T"" /></report></reportset></moduledata></wputilities>", True)>
    <InlineData("WprFile.xsd", "<wputilities xmlns=""WprFile.xsd""><moduledata module=""datacollection""><reportparameters /></moduledata></wputilities>", False)>
    <InlineData("WphFile.xsd", "<wputilities xmlns=""WphFile.xsd""><moduledata module=""batchfile""><files><file filename=""a.wpc"" /></files></moduledata></wputilities>", True)>
    <InlineData("WphFile.xsd", "<wputilities xmlns=""WphFile.xsd""><moduledata module=""batchfile""><files><file /></files></moduledata></wputilities>", False)>
    Public Sub TheUtilitiesFilesAreCheckedAgainstTheirSchemas(strXsd As String, strXml As String, boolValid As Boolean)
        ' Each invalid case differs from its valid one at one point: a nod element in place of
        ' node, a report file whose module is datacollection and which has no reportset, and a
        ' file entry without a filename.
        Dim strFile As String = Path.Combine(Folder, "file.xml")
        File.WriteAllText(strFile, strXml)
        Dim strError As String = ""
        ' The schema is looked up by name in the WpuInterface assembly. On failure the call
        ' returns Nothing and sets strError, which the assertion shows as its message.
        Dim doc = New Aldenor.Xml.SwXmlReader().LoadAndValidate(strFile, strXsd, GetType(WpuInterface).Assembly, strError)
        Assert.True(boolValid = (doc IsNot Nothing), strError)
    End Sub
End Class
