' Runs the service's jobs end to end. ServiceRun builds a server folder holding site.ini and
' serialized settings, and CreateServerDatabase gives it a fresh MariaDB catalog. ServiceRun then
' starts JalnoTec.exe under mono-service and Xvfb. Each test seeds rows with Sql, before or after
' Start, and reads results from outside only: files in the server and cloud share folders, rows
' fetched with Query, and mails caught by the SMTP sink, all polled through ServiceTests.WaitFor.
' Dispose stops the service and deletes the run's temporary folder.
Imports System.Data.Odbc
Imports System.IO
Imports System.Threading
Imports System.Xml.Serialization
Imports Aldenor.Data
Imports Aldenor.Qt
Imports Box
Imports EvdaVia.MobileWebService
Imports JalnoTec
Imports Xunit

''' <summary>
''' The service's jobs, each run from the service's start (mono-service, as the README starts it) against a catalog of
''' its own on the MariaDB stand-in, the service's log and local folders in a folder of the test's own.
''' </summary>
Public Class ServiceJobsTests
    ''' <summary>
    ''' This class uses its own catalog name, apart from the one ServiceTests uses, so each class's
    ''' CreateServerDatabase drops only its own database.
    ''' </summary>
    Private Const Catalog As String = "aldenorservice24"
    ''' <summary>
    ''' This is the string written into site.ini and into the company connection entries; Sql and
    ''' Query open it through ServiceTests.Open.
    ''' </summary>
    Private Const ServerDb As String = "Data Source=127.0.0.1;Initial Catalog=" & Catalog & ";Integrated Security=True"

    ''' <summary>Start and stop write the service log, with the status reporter's counts.</summary>
    <Fact>
    Public Sub StartAndStopAreLogged()
        ' With boolStart left True, the service is already running when the constructor returns.
        Using run As New ServiceRun(New VeltaLiaServiceSettings)
            ' The log sits under Root/data because Start points XDG_DATA_HOME there, which Mono
            ' uses for the local application data folder.
            Dim strLog As String = Path.Combine(run.Root, "data", "Aldenor Studio", "Config", "Service Log.txt")
            ' The completion text is matched letter for letter as the service writes it.
            Assert.True(ServiceTests.WaitFor(30, Function() File.Exists(strLog) AndAlso File.ReadAllText(strLog).Contains("Initialiization Complete")), "No service log")
            ' Stopping first means the shutdown lines, including the thread summary, are in the
            ' log before it is read.
            run.StopService()
            Dim strText As String = File.ReadAllText(strLog)
            Assert.Contains("Service Starting", strText)
            Assert.Contains("Folder scans: ", strText)
            Assert.Contains("All threads finished.", strText)
        End Using
    End Sub

    ''' <summary>A due task runs and gets its next run time; a future one waits; a program that can't run is mailed.</summary>
    <Fact>
    Public Sub DueTasksRunFutureTasksWaitBadProgramIsReported()
        Dim settings As New VeltaLiaServiceSettings With {.TaskSchedulerEnabled = True}
        settings.TaskSchedulerServerList.Add(New VeltaLiaCompanyConnectionInfo With {.CustomerAccountNumber = 1, .ConnectionString = ServerDb})
        ' Started later (boolStart False) so that the task rows exist before the scheduler's first
        ' pass.
        Using run As New ServiceRun(settings, False)
            Dim strDue As String = Path.Combine(run.Root, "due.txt"), strFuture As String = Path.Combine(run.Root, "future.txt")
            Dim dtFuture As Date = Date.Now.AddHours(1)
            ' The due task appends "ran" to due.txt; being five minutes overdue, it should run on
            ' the first pass.
            Sql("INSERT INTO VeltaLiaScheduledTasks (Program, Arguments, IntervalMinutes, NextRunTime) VALUES (?, ?, ?, ?)", "/bin/sh", "-c ""echo ran >> " & strDue & """", 30, Date.Now.AddMinutes(-5))
            Sql("INSERT INTO VeltaLiaScheduledTasks (Program, Arguments, IntervalMinutes, NextRunTime) VALUES (?, ?, ?, ?)", "/bin/sh", "-c ""echo ran >> " & strFuture & """", 30, dtFuture)
            ' This program path does not exist; the task is overdue like the first, so running it
            ' fails and should produce an error mail.
            Sql("INSERT INTO VeltaLiaScheduledTasks (Program, Arguments, IntervalMinutes, NextRunTime) VALUES (?, ?, ?, ?)", "/no/such/program24", "", 30, Date.Now.AddMinutes(-5))
            run.Start()
            ' The error mail marks a pass over the due tasks; by then, due.txt must hold exactly
            ' one "ran" line.
            Assert.True(ServiceTests.WaitFor(40, Function() run.Sink.Mails.Any(Function(m) m.Contains("/no/such/program24"))), "No error mail: " & String.Join(vbLf, run.Sink.Mails))
            Assert.Equal("ran" & vbLf, File.ReadAllText(strDue))
            Assert.False(File.Exists(strFuture))
            Dim dt As DataTable = Query("SELECT Program, NextRunTime FROM VeltaLiaScheduledTasks ORDER BY TaskId")
            ' Rows come back in TaskId order, so row 0 is the due task. Its new NextRunTime should
            ' be about its 30-minute interval after now; the 28 to 31 minute window allows for the
            ' time already spent.
            Assert.InRange(CDate(dt.Rows(0)(1)), Date.Now.AddMinutes(28), Date.Now.AddMinutes(31))
            ' The untouched future time is compared in the sortable "s" format, which drops
            ' fractions of a second the database may not keep.
            Assert.Equal(dtFuture.ToString("s"), CDate(dt.Rows(1)(1)).ToString("s"))
            ' Only the failing program mails; the task that ran adds nothing.
            Assert.Single(run.Sink.Mails)
        End Using
    End Sub

    ''' <summary>A file dropped as "[alias]name" is filed in the aliased node's folder and gets its VeltaLiaFiles row.</summary>
    <Fact>
    Public Sub DroppedAliasFileIsRegisteredUnderTheNode()
        Using run As New ServiceRun(New VeltaLiaServiceSettings)
            ' The file is written outside the drop folder and then moved in, so the monitor never
            ' sees it half-written.
            File.WriteAllText(Path.Combine(run.Root, "x"), "valve list")
            ' "other" is the second alias of node 7 ("Jobs; other"), so the bracketed prefix
            ' routes the file to that node and is dropped from the stored name.
            File.Move(Path.Combine(run.Root, "x"), Path.Combine(run.Drop, "[other]valves.txt"))
            Dim strServerFile As String = Path.Combine(run.Server, "Projects", "P1", "File System", "Job {7}", "valves.txt")
            ' The monitor scans every 60 s; its first pass comes before the status reporter exists and reads no folder.
            Assert.True(ServiceTests.WaitFor(150, Function() File.Exists(strServerFile) AndAlso Directory.GetFiles(run.Drop).Length = 0),
                        "Not filed; mails: " & String.Join(vbLf, run.Sink.Mails))
            Assert.Equal("valve list", File.ReadAllText(strServerFile))
            Dim dt As DataTable = Query("SELECT NodeId, ProjectId, FileName, Status, VersionNumber, FileSize FROM VeltaLiaFiles")
            ' FileSize 10 is the length of "valve list"; Status Normal and version 1 mark a new
            ' file.
            Assert.Equal("7 1 valves.txt Normal 1 10", String.Join(" ", Assert.Single(dt.Rows.Cast(Of DataRow)).ItemArray))
            Assert.Empty(run.Sink.Mails)
        End Using
    End Sub

    ''' <summary>
    ''' A new folder share gets its own folder in the Box stand-in, and the node's Normal files get a share each, whose
    ''' file the Studio puts in the folder share's folder (the one its invitation links to).
    ''' </summary>
    <Fact>
    Public Sub FolderShareIsMadeInTheCloudWithItsFiles()
        Dim settings As New VeltaLiaServiceSettings With {.CloudShareProcessorEnabled = True}
        settings.CloudConnectionSettingsList.Add(New VeltaLiaCompanyConnectionInfo With {.CustomerAccountNumber = 1, .ConnectionString = ServerDb})
        ' Not started yet, so the shares file and the file rows are in place before the first
        ' cloud pass.
        Using run As New ServiceRun(settings, False)
            Dim strBox As String = Path.Combine(run.Root, "data", "Aldenor Studio", "Box")
            Directory.CreateDirectory(strBox)
            Using writer As New StreamWriter(Path.Combine(strBox, "shares.xml"))
                ' One folder share, id 4, of node 7 in project 1, with no FileId of its own.
                Call New XmlSerializer(GetType(List(Of BoxShare))).Serialize(writer, New List(Of BoxShare) From {New BoxShare With {.ShareId = 4, .ShareFileType = "Folder", .NodeId = 7, .ProjectId = 1, .SharedBy = 1}})
            End Using
            File.WriteAllText(Path.Combine(Directory.CreateDirectory(Path.Combine(run.Server, "Projects", "P1", "File System", "Job {7}")).FullName, "spec.pdf"), "studio spec")
            Sql("INSERT INTO VeltaLiaFiles (NodeId, ProjectId, FileName, VersionNumber) VALUES (?, ?, ?, ?)", 7, 1, "spec.pdf", 1)
            ' A Deleted row for the same node; it must get no share.
            Sql("INSERT INTO VeltaLiaFiles (NodeId, ProjectId, FileName, VersionNumber, Status) VALUES (?, ?, ?, ?, ?)", 7, 1, "old.pdf", 1, "Deleted")
            run.Start()
            Dim strCloudSpec As String = Path.Combine(strBox, "files", "4", "spec.pdf")
            Assert.True(ServiceTests.WaitFor(120, Function() File.Exists(strCloudSpec)), "Not in the folder share; mails: " & String.Join(vbLf, run.Sink.Mails))
            Assert.Equal("studio spec", File.ReadAllText(strCloudSpec))
            ' Folder 4 is the only one under files, because the file's share puts its copy in the
            ' folder share's folder rather than in one of its own.
            Assert.Equal({Path.Combine(strBox, "files", "4")}, Directory.GetDirectories(Path.Combine(strBox, "files")))
            Dim dt As DataTable = Query("SELECT f.FileName, s.ShareFileType, s.CloudFileShareID FROM VeltaLiaCloudShares s JOIN VeltaLiaFiles f ON f.FileId = s.FileID")
            ' Exactly one share row joins to a file: spec.pdf, as a File share with cloud id 5;
            ' old.pdf has none.
            Assert.Equal("spec.pdf File 5", String.Join(" ", Assert.Single(dt.Rows.Cast(Of DataRow)).ItemArray))
        End Using
    End Sub

    ''' <summary>Each cloud share pass records the service's ping in the server's Constants row.</summary>
    <Fact>
    Public Sub CloudPassRecordsTheServicePing()
        Dim settings As New VeltaLiaServiceSettings With {.CloudShareProcessorEnabled = True}
        settings.CloudConnectionSettingsList.Add(New VeltaLiaCompanyConnectionInfo With {.CustomerAccountNumber = 1, .ConnectionString = ServerDb})
        Using run As New ServiceRun(settings)
            ' Waits until the Constants row carries a LastServicePing, which a cloud pass should
            ' write.
            Assert.True(ServiceTests.WaitFor(40, Function() Query("SELECT * FROM Constants WHERE LastServicePing IS NOT NULL").Rows.Count = 1), "No ping")
        End Using
    End Sub

    ''' <summary>A folder subscriber's mail lists the node's changed files, its deleted ones left out.</summary>
    <Fact>
    Public Sub FileNotificationLeavesDeletedFilesOut()
        ' Started later so the user, subscription and file rows exist before the notification
        ' pass.
        Using run As New ServiceRun(New VeltaLiaServiceSettings With {.FileNotificationProcessorEnabled = True}, False)
            Sql("INSERT INTO VeltaLiaUsers (UserId, FirstName, EmailAddress) VALUES (?, ?, ?)", 5, "Bob", "bob@localhost")
            ' User 5 subscribes to node 7 of project 1, which holds one file with no status given
            ' and one Deleted file.
            Sql("INSERT INTO VeltaLiaFileSubscriptions (UserId, ProjectId, NodeId) VALUES (?, ?, ?)", 5, 1, 7)
            Sql("INSERT INTO VeltaLiaFiles (NodeId, ProjectId, FileName) VALUES (?, ?, ?)", 7, 1, "spec.pdf")
            Sql("INSERT INTO VeltaLiaFiles (NodeId, ProjectId, FileName, Status) VALUES (?, ?, ?, ?)", 7, 1, "gone.txt", "Deleted")
            run.Start()
            Assert.True(ServiceTests.WaitFor(40, Function() run.Sink.Mails.Count > 0), "No mail")
            Dim strMail As String = Assert.Single(run.Sink.Mails)
            ' The captured mail text includes the SMTP envelope, so its RCPT TO line shows the
            ' mail went to the subscriber.
            Assert.Contains("RCPT TO:<bob@localhost>", strMail)
            Assert.Contains("spec.pdf", strMail)
            Assert.DoesNotContain("gone.txt", strMail)
        End Using
    End Sub

    ''' <summary>
    ''' The mobile web service answers 018's client over HTTPS on the port that the service start's certificate script
    ''' set up, with the project's graph (its root node 1 holding the others, deleted nodes and files left out), its
    ''' project list (job or quote number) and the server's user groups.
    ''' </summary>
    <Fact>
    Public Sub MobileClientGetsTheProjectGraphOverHttps()
        ' A fixed port that the certificate script and the service settings must agree on.
        Const Port As Integer = 18424
        Dim settings As New VeltaLiaServiceSettings With {.MobileWebServiceEnabled = True, .MobileWebServicePort = Port}
        settings.MobileWebServiceConnectionSettingsList.Add(New VeltaLiaCompanyConnectionInfo With {.CustomerAccountNumber = 1, .ConnectionString = ServerDb})
        ' The certificate script lies beside the test assembly and is given the port; it must exit
        ' with 0 before the service starts.
        Dim strScript As String = Path.Combine(Path.GetDirectoryName(GetType(ServiceJobsTests).Assembly.Location), "certificate")
        Using cert As Process = Process.Start("bash", """" & strScript & """ " & Port)
            cert.WaitForExit()
            Assert.Equal(0, cert.ExitCode)
        End Using
        Using run As New ServiceRun(settings, False)
            ' Node 8 is Deleted and must not appear; node 1 "P1" becomes the root holding node 7
            ' from CreateServerDatabase.
            Sql("INSERT INTO VeltaLiaGraphNodes (QTNID, ProjectId, Name, Status) VALUES (?, ?, ?, ?)", 8, 1, "Gone", "Deleted")
            Sql("INSERT INTO VeltaLiaGraphNodes (QTNID, ProjectId, Name) VALUES (?, ?, ?)", 1, 1, "P1")
            Sql("INSERT INTO VeltaLiaFiles (NodeId, ProjectId, FileName) VALUES (?, ?, ?)", 7, 1, "spec.pdf")
            Sql("INSERT INTO VeltaLiaFiles (NodeId, ProjectId, FileName, Status) VALUES (?, ?, ?, ?)", 7, 1, "gone.pdf", "Deleted")
            ' There is no WHERE clause, so every project row gets the job number;
            ' CreateServerDatabase inserts only project 1.
            Sql("UPDATE VeltaLiaProjects SET JobNumber = ?", "J-100")
            Sql("INSERT INTO VeltaLiaUsers (UserId, LastName) VALUES (?, ?)", 5, "Smith")
            ' Two groups are added in one statement. The member row below puts user 5 into group
            ' 1, which the expected result shows as Site crew; Office has no members and comes
            ' first.
            Sql("INSERT INTO VeltaLiaUserGroups (GroupName) VALUES (?), (?)", "Site crew", "Office")
            Sql("INSERT INTO VeltaLiaUserGroupMembers (GroupId, UserId) VALUES (?, ?)", 1, 5)
            run.Start()
            Dim client As VeltaLiaMobileWebServiceClient = VeltaLiaMobileWebServiceClient.CreateServiceClient("127.0.0.1", Port)
            Dim graph As VeltaLiaProjectGraphContract = Nothing
            Dim strLast As String = ""
            ' Retried for up to 30 s, since the listener may not answer right after the lock file
            ' appears; the last exception is kept for the failure message.
            Assert.True(ServiceTests.WaitFor(30, Function()
                                        Try
                                            graph = client.GetProjectGraph(1, 1, 1).Result
                                            Return True
                                        Catch ex As Exception
                                            strLast = ex.ToString
                                            Return False
                                        End Try
                                    End Function), "No answer: " & strLast & "; mails: " & String.Join(vbLf, run.Sink.Mails))
            Assert.Equal("", graph.ErrorMessage)
            Assert.Equal("1 P1", graph.ProjectTreeRoot.Qtnid & " " & graph.ProjectTreeRoot.Name)
            Dim node As VeltaLiaProjectGraphNodeContract = Assert.Single(graph.ProjectTreeRoot.Children)
            ' FileCount is 1 because node 7's Deleted file is left out of the count.
            Assert.Equal("7 Job 1", node.Qtnid & " " & node.Name & " " & node.FileCount)
            Assert.Equal("J-100", Assert.Single(client.GetProjectList(1, 1).Result.ProjectList).JobQuote)
            ' Each group becomes "name:last names", and the groups are joined with spaces in the
            ' order the service returns them.
            Assert.Equal("Office: Site crew:Smith", String.Join(" ", client.GetEmployeeGroups(1, 1).Result.EmployeeGroups.Select(Function(g) g.GroupName & ":" & String.Join(",", g.EmployeeList.Select(Function(e) e.LastName)))))
        End Using
    End Sub

#Region "Service run"
    ''' <summary>
    ''' A server folder (site.ini naming the test's catalog, the settings given, a drop folder), a fresh catalog with
    ''' project 1 "P1" whose node 7 "Job" has the aliases "Jobs; other", the SMTP sink, and the service under
    ''' mono-service with its local folders (log, Box) under Root/data; stopped and removed at Dispose.
    ''' </summary>
    Private Class ServiceRun
        Implements IDisposable

        ''' <summary>
        ''' Field initializers run in order, so Server and Drop below can build on Root; the GUID
        ''' keeps runs apart.
        ''' </summary>
        Public ReadOnly Root As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "service24-" & Guid.NewGuid().ToString("N"))).FullName
        ''' <summary>
        ''' Creates server/System Config in one call and keeps its parent, the server folder that
        ''' Start uses as the working directory.
        ''' </summary>
        Public ReadOnly Server As String = Directory.CreateDirectory(Path.Combine(Root, "server", "System Config")).Parent.FullName
        Public ReadOnly Drop As String = Directory.CreateDirectory(Path.Combine(Root, "drop")).FullName
        ''' <summary>
        ''' Catches the service's mails so tests can read them through Mails; it is created before
        ''' the service starts.
        ''' </summary>
        Public ReadOnly Sink As New SmtpSink()
        Private mvarProcess As Process

        ''' <summary>
        ''' Changes the settings object it is given: the SMTP relay, the addresses and the drop
        ''' folder are added before it is serialized.
        ''' </summary>
        Public Sub New(settings As VeltaLiaServiceSettings, Optional boolStart As Boolean = True)
            settings.SmtpServer = New VeltaLiaServiceSmtpServer With {.Host = "127.0.0.1", .Port = 2525}
            settings.FromEmail = "studio-service@localhost"
            settings.ToEmail = "admin@localhost"
            settings.FolderList.Add(Drop)
            Using stream As New FileStream(Path.Combine(Server, "System Config", "ServiceSettings.xml"), FileMode.Create)
                Call New XmlSerializer(GetType(VeltaLiaServiceSettings)).Serialize(stream, settings)
            End Using
            File.WriteAllText(Path.Combine(Server, "site.ini"), "[Database]" & vbLf & "ConnectionString=" & ServerDb & vbLf)
            ' Each run drops and rebuilds the catalog, so no rows carry over between tests.
            CreateServerDatabase()
            ' Tests that must seed rows before the first pass use False and call Start themselves.
            If boolStart Then Start()
        End Sub

        ''' <summary>
        ''' mono-service writes the service's process id into this file; Start waits for it, and
        ''' StopService reads it.
        ''' </summary>
        Private ReadOnly Property LockFile As String
            Get
                Return Path.Combine(Root, "service.lock")
            End Get
        End Property

        Public Sub Start()
            Dim strBin As String = Path.GetDirectoryName(GetType(AldenorWindowsService).Assembly.Location)
            ' xvfb-run -a gives the process a free virtual display, and --no-daemon keeps
            ' mono-service in the foreground, so mvarProcess lives as long as the service.
            Dim psi As New ProcessStartInfo("xvfb-run", "-a -s ""-screen 0 1280x1024x24 -noreset"" mono-service --no-daemon -l:" & LockFile & " " & Path.Combine(strBin, "JalnoTec.exe")) With {
                .UseShellExecute = False, .WorkingDirectory = Server}
            ' MONO_IOMAP=all makes Mono resolve paths case-insensitively and with backslashes.
            psi.EnvironmentVariables("MONO_IOMAP") = "all"
            psi.EnvironmentVariables("XDG_DATA_HOME") = Path.Combine(Root, "data")
            mvarProcess = Process.Start(psi)
            ' An empty lock file counts as not started yet, since the process id may not have been
            ' written.
            Assert.True(ServiceTests.WaitFor(30, Function() File.Exists(LockFile) AndAlso File.ReadAllText(LockFile).Trim() <> ""), "The service did not start")
        End Sub

        Public Sub StopService()
            ' kill sends SIGTERM to the process id in the lock file, and mono-service answers by
            ' stopping the service.
            If File.Exists(LockFile) Then Process.Start("kill", File.ReadAllText(LockFile).Trim()).WaitForExit()
            ' Waits up to 40 s for a clean exit before killing the process; with no lock file,
            ' this wait is all that happens.
            If mvarProcess IsNot Nothing AndAlso Not mvarProcess.WaitForExit(40000) Then mvarProcess.Kill()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            StopService()
            Sink.Dispose()
            ' The folder is deleted only after the service has stopped and the sink is closed.
            Directory.Delete(Root, True)
        End Sub
    End Class

    Private Shared Sub CreateServerDatabase()
        ' The mariadb command-line client reads the whole script from standard input.
        Dim psi As New ProcessStartInfo("mariadb") With {.UseShellExecute = False, .RedirectStandardInput = True}
        Using proc As Process = Process.Start(psi)
            ' GetDate is added for the scripts' calls to it. The GO lines of the stored procedure
            ' script become "//" under DELIMITER //, so each procedure is sent as one statement.
            proc.StandardInput.Write("DROP DATABASE IF EXISTS " & Catalog & "; CREATE DATABASE " & Catalog & "; USE " & Catalog & ";" & vbLf &
                                     "CREATE FUNCTION GetDate() RETURNS DATETIME RETURN NOW();" & vbLf &
                                     File.ReadAllText(Path.Combine(Path.GetDirectoryName(GetType(ServiceJobsTests).Assembly.Location), "Studio Server.sql")) & vbLf & "DELIMITER //" & vbLf &
                                     Text.RegularExpressions.Regex.Replace(File.ReadAllText(Path.Combine(Path.GetDirectoryName(GetType(ServiceJobsTests).Assembly.Location), "CreateSprocs.sql")), "^GO\r?$", "//", Text.RegularExpressions.RegexOptions.Multiline))
            ' Closing standard input ends the script so the client exits; a non-zero exit code
            ' means a statement failed.
            proc.StandardInput.Close()
            proc.WaitForExit()
            Assert.Equal(0, proc.ExitCode)
        End Using
        ' Project 1 "P1" and its node 7 "Job", with the aliases "Jobs; other", are what the tests'
        ' Projects/P1/File System/Job {7} paths and alias routing rely on.
        Sql("INSERT INTO VeltaLiaProjects (ProjectId, ProjectName, ProjectPath) VALUES (?, ?, ?)", 1, "P1", "P1")
        Sql("INSERT INTO VeltaLiaGraphNodes (QTNID, ProjectId, Name) VALUES (?, ?, ?)", 7, 1, "Job")
        Sql("INSERT INTO VeltaLiaGraphNodeAliases (NodeId, ProjectId, Alias) VALUES (?, ?, ?)", 7, 1, "Jobs; other")
    End Sub

    ''' <summary>
    ''' ODBC binds "?" markers by position, so the values go in order and the empty parameter names
    ''' play no part.
    ''' </summary>
    Private Shared Sub Sql(strSql As String, ParamArray values() As Object)
        Using conn As OdbcConnection = ServiceTests.Open(ServerDb), cmd As New OdbcCommand(strSql, conn)
            For Each value As Object In values
                cmd.Parameters.AddWithValue("", value)
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Fills a DataTable over a connection of its own, opened and closed for this one query.
    ''' </summary>
    Private Shared Function Query(strSql As String) As DataTable
        Dim dt As New DataTable
        Using conn As OdbcConnection = ServiceTests.Open(ServerDb), da As New OdbcDataAdapter(strSql, conn)
            da.Fill(dt)
        End Using
        Return dt
    End Function

#End Region
End Class
