' Tests the e-mail drop in two ways. The first test starts the shipped service under mono-service
' with a drop folder on its command line, then waits for the Studio to file an .eml into node 7's
' folder and its table row. The second calls the e-mail monitor's private ProcessFolder directly
' to see an unmapped X-Receiver rejected. Open and WaitFor are shared with ServiceJobsTests, and
' Eml builds the message both tests use.
Imports System.Data.Odbc
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Aldenor.Data
Imports Aldenor.Qt
Imports JalnoTec
Imports Xunit

Public Class ServiceTests
    ''' <summary>
    ''' This catalog belongs to this class alone; ServiceJobsTests uses another, so their database
    ''' rebuilds do not collide.
    ''' </summary>
    Private Const ServerDb As String = "Data Source=127.0.0.1;Initial Catalog=aldenorservice;Integrated Security=True"

    ''' <summary>
    ''' The service started as the README starts it (mono-service under Xvfb, the drop folder given by -p, the shipped
    ''' settings) picks up an .eml and runs the Studio, which files it into the node that the X-Receiver alias names.
    ''' </summary>
    <Fact>
    Public Sub DroppedEmailIsUploadedByTheStudio()
        Dim strRoot As String = Path.Combine(Path.GetTempPath(), "service-" & Guid.NewGuid().ToString("N"))
        Dim strServer As String = Directory.CreateDirectory(Path.Combine(strRoot, "server", "System Config")).Parent.FullName
        Dim strDrop As String = Directory.CreateDirectory(Path.Combine(strRoot, "drop")).FullName
        Dim strBin As String = Path.GetDirectoryName(GetType(AldenorWindowsService).Assembly.Location)
        ' Uses the settings file shipped beside the service instead of writing one.
        File.Copy(Path.Combine(strBin, "System Config", "ServiceSettings.xml"), Path.Combine(strServer, "System Config", "ServiceSettings.xml"))
        File.WriteAllText(Path.Combine(strServer, "site.ini"), "[Database]" & vbLf & "ConnectionString=" & ServerDb & vbLf)
        CreateServerDatabase()

        Dim strLock As String = Path.Combine(strRoot, "service.lock")
        ' -p names the drop folder; --no-daemon and the lock file let the test wait for start and
        ' stop the service by process id.
        Dim psi As New ProcessStartInfo("xvfb-run", "-a -s ""-screen 0 1280x1024x24 -noreset"" mono-service --no-daemon -l:" & strLock & " " & Path.Combine(strBin, "JalnoTec.exe") & " -p " & strDrop) With {
            .UseShellExecute = False, .WorkingDirectory = strServer}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using sink As New SmtpSink(), proc As Process = Process.Start(psi)
            Try
                Assert.True(WaitFor(30, Function() File.Exists(strLock) AndAlso File.ReadAllText(strLock).Trim() <> ""), "The service did not start")
                ' Written in strRoot and moved in, so the monitor never picks up a partial file.
                File.WriteAllText(Path.Combine(strRoot, "job.eml"), Eml("jobs@localhost"))
                File.Move(Path.Combine(strRoot, "job.eml"), Path.Combine(strDrop, "job.eml"))

                ' The monitor scans every 60 s; its first pass comes before the status reporter exists and reads no folder.
                Dim strUploaded As String = Path.Combine(strServer, "Projects", "P1", "File System", "Job {7}", "_~Emails", "job.eml")
                ' 150 s covers the first pass, which reads nothing, and the next scan 60 s later.
                Assert.True(WaitFor(150, Function() File.Exists(strUploaded) AndAlso Not File.Exists(Path.Combine(strDrop, "job.eml"))),
                            "Not uploaded; mails from the service: " & String.Join(vbLf, sink.Mails))
                Assert.Equal(Eml("jobs@localhost"), File.ReadAllText(strUploaded))
                ' No file is left anywhere below the drop folder, not even in a Rejected
                ' subfolder.
                Assert.Empty(Directory.GetFiles(strDrop, "*", SearchOption.AllDirectories))
                Using conn As OdbcConnection = Open(ServerDb), rdr As OdbcDataReader = New OdbcCommand("SELECT NodeId, ProjectId, FromAddress, Subject, FileName FROM VeltaLiaEmails", conn).ExecuteReader()
                    Assert.True(rdr.Read())
                    ' Node 7, project 1, the From address, the Subject and the file name, as one
                    ' space-joined line.
                    Assert.Equal("7 1 sender@localhost Valve schedule job.eml", String.Join(" ", Enumerable.Range(0, 5).Select(Function(i) rdr(i).ToString())))
                    Assert.False(rdr.Read())
                End Using
            Finally
                ' The Finally block stops the service whether or not the assertions passed: first
                ' by SIGTERM to the locked process id, then by kill after 40 s.
                If File.Exists(strLock) Then Process.Start("kill", File.ReadAllText(strLock).Trim()).WaitForExit()
                If Not proc.WaitForExit(40000) Then proc.Kill()
            End Try
        End Using
        Directory.Delete(strRoot, True)
    End Sub

    ''' <summary>
    ''' Mail is routed by its X-Receiver address alone: an .eml whose To: domain is mapped but whose X-Receiver domain is
    ''' not goes to Rejected\ beside it, and the rejection mail goes through the SMTP relay with the sender on copy.
    ''' </summary>
    <Fact>
    Public Sub EmailWhoseXReceiverDomainHasNoMappingIsRejected()
        Dim strDrop As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "service-" & Guid.NewGuid().ToString("N"))).FullName
        ' The To: domain localhost is mapped below, but the X-Receiver domain elsewhere.example is
        ' not.
        File.WriteAllText(Path.Combine(strDrop, "stray.eml"), Eml("jobs@elsewhere.example"))
        ' A fresh VeltaLiaGlobals and a service object that is never started give the monitor its
        ' settings: one domain mapping, the SMTP relay and a status reporter.
        VeltaLiaGlobals.Current = New VeltaLiaGlobals()
        Dim service As New AldenorWindowsService()
        service.ServiceSettings = New VeltaLiaServiceSettings With {.FromEmail = "studio-service@localhost", .ToEmail = "admin@localhost"}
        service.ServiceSettings.DomainMappingList.Add(New VeltaLiaServiceDomainMapping With {.Domain = "localhost", .AccountNumber = 1})
        service.ServiceSettings.SmtpServer = New VeltaLiaServiceSmtpServer With {.Host = "127.0.0.1", .Port = 2525}
        service.StatusReporter = New SwStatusReporter(service)

        Using sink As New SmtpSink()
            ' ProcessFolder is private, so it is invoked through reflection, synchronously on this
            ' thread.
            GetType(SwEmailMonitor).GetMethod("ProcessFolder", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(New SwEmailMonitor(service), {strDrop})
            ' The only file left is stray.eml, moved into Rejected beside where it was.
            Assert.Equal({Path.Combine(strDrop, "Rejected", "stray.eml")}, Directory.GetFiles(strDrop, "*", SearchOption.AllDirectories))
            Dim strMail As String = Assert.Single(sink.Mails)
            Assert.Contains("RCPT TO:<sender@localhost>", strMail)
            Assert.Contains("No valid domain was found", strMail)
        End Using
        Directory.Delete(strDrop, True)
    End Sub

    ''' <summary>
    ''' Headers end in CRLF, and a blank line separates them from the body; only the X-Receiver
    ''' address varies between tests.
    ''' </summary>
    Private Shared Function Eml(strReceiver As String) As String
        Return "From: Sender <sender@localhost>" & vbCrLf & "To: jobs@localhost" & vbCrLf & "X-Receiver: " & strReceiver & vbCrLf &
               "Subject: Valve schedule" & vbCrLf & "Date: Tue, 15 Dec 2026 01:00:00 +0000" & vbCrLf & vbCrLf & "Schedule attached." & vbCrLf
    End Function

    ''' <summary>
    ''' A catalog of this test's own on the MariaDB stand-in, loaded as .ci/mariadb loads the Studio's server tables, plus
    ''' the Studio's table of e-mails filed to nodes; project 1 (folder P1) holds node 7 "Job", whose aliases are "Jobs" and
    ''' "other".
    ''' </summary>
    Private Shared Sub CreateServerDatabase()
        Dim psi As New ProcessStartInfo("mariadb") With {.UseShellExecute = False, .RedirectStandardInput = True}
        Using proc As Process = Process.Start(psi)
            ' GetDate is defined for the server script's calls to it; unlike ServiceJobsTests, no
            ' stored procedure script is loaded.
            proc.StandardInput.Write("DROP DATABASE IF EXISTS aldenorservice; CREATE DATABASE aldenorservice; USE aldenorservice;" & vbLf &
                                     "CREATE FUNCTION GetDate() RETURNS DATETIME RETURN NOW();" & vbLf &
                                     File.ReadAllText(Path.Combine(Path.GetDirectoryName(GetType(ServiceTests).Assembly.Location), "Studio Server.sql")))
            proc.StandardInput.Close()
            proc.WaitForExit()
            Assert.Equal(0, proc.ExitCode)
        End Using
        Using conn As OdbcConnection = Open(ServerDb)
            ' Each array holds the SQL first, then its positional values.
            For Each row As Object() In {New Object() {"INSERT INTO VeltaLiaProjects (ProjectId, ProjectPath) VALUES (?, ?)", 1, "P1"},
                                         New Object() {"INSERT INTO VeltaLiaGraphNodes (QTNID, ProjectId, Name) VALUES (?, ?, ?)", 7, 1, "Job"},
                                         New Object() {"INSERT INTO VeltaLiaGraphNodeAliases (NodeId, ProjectId, Alias) VALUES (?, ?, ?)", 7, 1, "Jobs; other"}}
                Dim cmd As New OdbcCommand(CStr(row(0)), conn)
                For Each value As Object In row.Skip(1)
                    cmd.Parameters.AddWithValue("", value)
                Next
                cmd.ExecuteNonQuery()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Builds the ODBC connection string through SwDbConnection for the Sql provider and returns
    ''' the connection already open; the caller disposes it.
    ''' </summary>
    Friend Shared Function Open(strConnectionString As String) As OdbcConnection
        Dim conn As New OdbcConnection(New SwDbConnection(SwDbNetProvider.Sql, strConnectionString).ConnectionString)
        conn.Open()
        Return conn
    End Function

    ''' <summary>
    ''' Calls fn about once a second until it returns True, and returns at once when the first call
    ''' is true. Time is checked only after a false call, so with 30 s the last call comes about 31
    ''' s in, just before False is returned.
    ''' </summary>
    Friend Shared Function WaitFor(intSeconds As Integer, fn As Func(Of Boolean)) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew()
        While Not fn()
            If sw.Elapsed.TotalSeconds > intSeconds Then Return False
            Thread.Sleep(1000)
        End While
        Return True
    End Function
End Class
