' Tests the Studio's signature report, its update check and publishing, and two Server
' Configuration buttons, all against the shared started Studio and its server database. Each test
' inserts its rows through VeltaLiaStudioSql and reads the new ids back with MAX queries. It then
' runs a menu item, a button or a server call and checks files on disk or columns in the database,
' removing its rows and files in Finally blocks. Menu items go through the fixture's Click and
' buttons through OnServerConfiguration; both return the type names of the windows the action
' opened, which are closed so that a modal window cannot block the test.
Imports System.IO
Imports System.Windows.Forms
Imports Aldenor.Data
Imports Aldenor.Qt
Imports Aldenor.Qt.UI.Configuration
Imports Xunit

''' <summary>
''' The Studio's signature report, update check and server file sizes, from the started Studio; the windows a
''' job opens are closed and named (a message box is Mono's MessageBoxForm).
''' </summary>
<Collection("Studio")>
Public Class StudioReportTests

    Private ReadOnly S As StudioFixture

    ''' <summary>
    ''' xUnit hands in the one fixture shared by every class in the Studio collection, so all tests
    ''' here drive the same running Studio.
    ''' </summary>
    Public Sub New(fixture As StudioFixture)
        S = fixture
    End Sub

    <Fact>
    Public Sub Tools_SignatureReportRunsOnTheProjectsSignatures()
        Dim conn As SwDbConnection = Aldenor.Qt.Server.VeltaLiaDatabase.GetConnection()
        ' Each insert asserts that the returned error text is empty, so a failed setup stops the
        ' test before the report runs.
        Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(conn, "INSERT INTO VeltaLiaProjects (ProjectName) VALUES (?)", "Signatures18"))
        Dim strError As String = ""
        ' MAX(ProjectId) is taken as the row just inserted; this holds only while nothing else
        ' inserts projects at the same time.
        Dim intProjectId As Integer = conn.ExecuteScalarInteger("SELECT MAX(ProjectId) FROM VeltaLiaProjects", strError)
        ' Signed by a second user of the server and unsigned by the Studio's user: the report names both.
        Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(conn, "INSERT INTO VeltaLiaUsers (FirstName, LastName, CustomerUserNumber) VALUES (?, ?, ?)", "Dana", "Signer36", 36))
        Dim intSigner As Integer = conn.ExecuteScalarInteger("SELECT MAX(UserId) FROM VeltaLiaUsers", strError)
        ' The row is signed by the new user and unsigned by the Studio's user, so the report must
        ' resolve two different user ids into names.
        Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(conn, "INSERT INTO VeltaLiaSignatures (ProjectID, NodeID, SignUserID, SignDate, SignComment, UnsignUserID) VALUES (?, ?, ?, ?, ?, ?)", intProjectId, 1, intSigner, Now, "Checked 18", 1))
        ' ReportsPath(True) is joined without a separator, so it has to end in one; the template
        ' is copied from the test's output folder, overwriting any earlier copy.
        Dim strTemplate As String = VeltaLiaGlobals.Current.ReportsPath(True) & "Admin/Signatures.xls"
        Directory.CreateDirectory(Path.GetDirectoryName(strTemplate))
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(StudioReportTests).Assembly.Location), "Reports/Admin/Signatures.xls"), strTemplate, True)
        ' The report reads the current project, and only its ProjectID is set, which is enough to
        ' select the seeded signature.
        VeltaLiaGlobals.Current.CurrentProject = New Aldenor.Qt.Node.Projects.VeltaLiaProject With {.ProjectID = intProjectId}
        ' The workbook the report shows is written into the temp folder Excel.
        Dim strShown As String = Path.Combine(Path.GetTempPath(), "Excel")
        ' Clearing the folder first means any workbook found afterwards was written by this run;
        ' if the report never creates the folder, GetFiles throws and the test fails.
        If Directory.Exists(strShown) Then Directory.Delete(strShown, True)
        Try
            Assert.DoesNotContain("MessageBoxForm", S.Click("mnuToolsReportsSignatures"))
            ' A single file must hold all three values: the comment, the signer's full name and
            ' the unsigner's name, each as a V attribute.
            Assert.Contains(Directory.GetFiles(strShown), Function(f) File.ReadAllText(f).Contains("V=""Checked 18""") AndAlso File.ReadAllText(f).Contains("V=""Dana Signer36""") AndAlso File.ReadAllText(f).Contains("V=""Studio User"""))
        Finally
            ' The current project is global, so it is reset to keep later tests from running
            ' against this one; the deletes' error text is ignored.
            VeltaLiaGlobals.Current.CurrentProject = Nothing
            VeltaLiaStudioSql.ExecuteNonQuery(conn, "DELETE FROM VeltaLiaSignatures WHERE ProjectID = ?", intProjectId)
            VeltaLiaStudioSql.ExecuteNonQuery(conn, "DELETE FROM VeltaLiaProjects WHERE ProjectId = ?", intProjectId)
            VeltaLiaStudioSql.ExecuteNonQuery(conn, "DELETE FROM VeltaLiaUsers WHERE UserId = ?", intSigner)
        End Try
    End Sub

    <Fact>
    Public Sub Tools_CheckForUpdatesFindsTheSetupPublishedInTheNetworkFolder()
        Dim strFolder As String = VeltaLiaGlobals.Current.NetworkSystemConfigPath(True)
        Directory.CreateDirectory(strFolder)
        ' The version 9.18.0 in this name should appear again both in the copied file and in the
        ' install log name below.
        File.WriteAllText(strFolder & "Aldenor Studio Setup_v9.18.0.msi", "setup 18")
        ' The Windows Installer stand-in, on PATH as the Studio's start puts it.
        Environment.SetEnvironmentVariable("PATH", Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(StudioReportTests).Assembly.Location), "../../../../stubs/msiexec")) & ":" & Environment.GetEnvironmentVariable("PATH"))
        ' A deadline three days ahead is stored, and the update is expected to clear it, as
        ' checked below.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Update", "MustUpdateBy", Now.AddDays(3).ToString)
        Dim strLog As String = Path.Combine(Aldenor.IO.SwFile.ApplicationPath, "Temp", "installLog_v9.18.0.txt")
        ' The old log is removed so the wait below can only succeed on a log written by this run.
        File.Delete(strLog)
        Try
            Dim listOpened As List(Of String) = S.Click("mnuToolsCheckForUpdates")
            Assert.Contains("VeltaLiaFormApplicationUpdater", listOpened)
            ' The setup is expected in the application's Temp folder under its network name, with
            ' unchanged content.
            Assert.Equal("setup 18", File.ReadAllText(Path.Combine(Aldenor.IO.SwFile.ApplicationPath, "Temp", "Aldenor Studio Setup_v9.18.0.msi")))
            Assert.Equal("", VeltaLiaGlobals.Current.IniFile.ReadEntry("Update", "MustUpdateBy", "", False))
            ' The install finishes after the click returns, so the test polls for the log for up
            ' to 5000 ms; SpinUntil returns False on timeout.
            Assert.True(Threading.SpinWait.SpinUntil(Function() File.Exists(strLog), 5000))
            Assert.Contains("Temp/Aldenor Studio Setup_v9.18.0.msi requested", File.ReadAllText(strLog))
        Finally
            File.Delete(strFolder & "Aldenor Studio Setup_v9.18.0.msi")
        End Try
    End Sub

    <Fact>
    Public Sub PublishLatestVersion_KeepsTheNetworkSetupsUntilANewOneIsCopied()
        Dim strFolder As String = VeltaLiaGlobals.Current.NetworkSystemConfigPath(True)
        Directory.CreateDirectory(strFolder)
        ' Ticks make the source folder unique per run, so leftovers from an earlier run cannot
        ' count as new setups.
        Dim strSource As String = Path.Combine(Path.GetTempPath(), "Publish51 " & Now.Ticks)
        Directory.CreateDirectory(strSource)
        Dim strPublished As String = strFolder & "Aldenor Studio Setup_v1.0.171.msi"
        Try
            File.WriteAllText(strPublished, "setup 171")
            ' An older setup is not published, and the one on the network stays.
            File.WriteAllText(Path.Combine(strSource, "Aldenor Studio Setup_v1.0.100.msi"), "setup 100")
            ' 1.0.100 is older than the published 1.0.171, so nothing is copied and the named
            ' message comes back.
            Assert.Equal("No new setup programs exist", Aldenor.Qt.UI.Application.VeltaLiaFormApplicationUpdater.PublishLatestVersionToNetwork(Path.Combine(strSource, "Aldenor Studio Setup_v1.0.100.msi")))
            Assert.False(File.Exists(strFolder & "Aldenor Studio Setup_v1.0.100.msi"))
            Assert.Equal("setup 171", File.ReadAllText(strPublished))
            ' A copy that fails leaves the network setup in place.
            Assert.NotEqual("", Aldenor.Qt.UI.Application.VeltaLiaFormApplicationUpdater.PublishLatestVersionToNetwork(Path.Combine(strSource, "Aldenor Studio Setup_v1.0.172.msi")))
            Assert.Equal("setup 171", File.ReadAllText(strPublished))
            ' A newer setup replaces it.
            File.WriteAllText(Path.Combine(strSource, "Aldenor Studio Setup_v1.0.172.msi"), "setup 172")
            ' Now 1.0.172 exists and is newer than 1.0.171: it is copied and the older network
            ' setup is deleted.
            Assert.Equal("", Aldenor.Qt.UI.Application.VeltaLiaFormApplicationUpdater.PublishLatestVersionToNetwork(Path.Combine(strSource, "Aldenor Studio Setup_v1.0.172.msi")))
            Assert.Equal("setup 172", File.ReadAllText(strFolder & "Aldenor Studio Setup_v1.0.172.msi"))
            Assert.False(File.Exists(strPublished))
        Finally
            ' All three names are deleted whatever the test reached, since any of them may exist
            ' after a failed assertion.
            For Each strFile As String In {strPublished, strFolder & "Aldenor Studio Setup_v1.0.100.msi", strFolder & "Aldenor Studio Setup_v1.0.172.msi"}
                File.Delete(strFile)
            Next
            Directory.Delete(strSource, True)
        End Try
    End Sub

    <Fact>
    Public Sub ServerConfiguration_CalculateFileSizeShowsTheProjectsSizes()
        ' The button must open exactly one window, the file size form; the helper has already
        ' closed it.
        Assert.Equal({"VeltaLiaFormServerFileSize"}, OnServerConfiguration("btnCalculateFileSize"))
    End Sub

    <Fact>
    Public Sub ServerConfiguration_UpdateEmailSizeInfoSetsTheSizeOfEachEmailOnTheServer()
        Dim conn As SwDbConnection = Aldenor.Qt.Server.VeltaLiaDatabase.GetConnection()
        Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(conn, "INSERT INTO VeltaLiaProjects (ProjectName, ProjectPath) VALUES (?, ?)", "Emails30", "Emails30"))
        Dim strError As String = ""
        Dim intProjectId As Integer = conn.ExecuteScalarInteger("SELECT MAX(ProjectId) FROM VeltaLiaProjects", strError)
        Try
            Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(conn, "INSERT INTO VeltaLiaGraphNodes (QTNID, ProjectId, Name) VALUES (?, ?, ?)", 30, intProjectId, "Job"))
            ' The folder path is joined directly to the file name, and the write only works if the
            ' folder exists once this call returns.
            File.WriteAllText(New Aldenor.Qt.Server.VeltaLiaNetworkDataTransfer().GetServerEmailFolder(30, intProjectId, strError, True) & "mail30.eml", "Subject: 30")
            Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(conn, "INSERT INTO VeltaLiaEmails (NodeId, ProjectId, FileName) VALUES (?, ?, ?)", 30, intProjectId, "mail30.eml"))
            ' Updating the sizes must open no window, such as a message box.
            Assert.Empty(OnServerConfiguration("btnUpdateEmailSizeInfo"))
            ' The file holds "Subject: 30", 11 characters, which File.WriteAllText writes as 11
            ' bytes in UTF-8 without a byte order mark, so 11 is the expected size.
            Assert.Equal(11, conn.ExecuteScalarInteger("SELECT EmailSize FROM VeltaLiaEmails WHERE ProjectId = " & intProjectId, strError))
        Finally
            ' The tables holding rows for the project are cleared before the project row itself.
            For Each strTable As String In {"VeltaLiaEmails", "VeltaLiaGraphNodes", "VeltaLiaProjects"}
                VeltaLiaStudioSql.ExecuteNonQuery(conn, "DELETE FROM " & strTable & " WHERE ProjectId = ?", intProjectId)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub UploadEmail_RecordsTheNameTheEmailIsSavedUnderOnTheServer()
        Dim conn As SwDbConnection = Aldenor.Qt.Server.VeltaLiaDatabase.GetConnection()
        Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(conn, "INSERT INTO VeltaLiaProjects (ProjectName, ProjectPath) VALUES (?, ?)", "Emails31", "Emails31"))
        Dim strError As String = ""
        Dim intProjectId As Integer = conn.ExecuteScalarInteger("SELECT MAX(ProjectId) FROM VeltaLiaProjects", strError)
        Dim project As New Aldenor.Qt.Node.Projects.VeltaLiaProject
        ' A unique root in the temp folder gives the email's local file a path no other run
        ' shares.
        project.FileManager.ProjectRoot = Path.Combine(Path.GetTempPath(), "Emails31 " & Now.Ticks)
        Try
            Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(conn, "INSERT INTO VeltaLiaGraphNodes (QTNID, ProjectId, Name) VALUES (?, ?, ?)", 31, intProjectId, "Job"))
            Dim transfer As New Aldenor.Qt.Server.VeltaLiaNetworkDataTransfer()
            Dim strServerFolder As String = transfer.GetServerEmailFolder(31, intProjectId, strError, True)
            ' Another e-mail of the node already has the name on the server.
            File.WriteAllText(strServerFolder & "mail31.eml", "Subject: other")
            Dim email As New Aldenor.Qt.Node.Communications.VeltaLiaEmailNode(New Aldenor.Qt.Node.Graph.VeltaLiaGraphNode(project).EmailManager)
            email.FileName.Value = "mail31.eml"
            email.EmailStatus.Value = Aldenor.Qt.Node.Communications.VeltaLiaEmailStatus.NewEmail
            ' The local content differs from the server file of the same name, so the check below
            ' can tell which file the stored name points to.
            File.WriteAllText(email.FullEmailPath, "Subject: 31")
            Assert.Equal("", transfer.UploadEmail(email, 31, intProjectId))
            ' UploadEmail fills in EmailId, which is used to find the name recorded for this
            ' e-mail.
            Dim strStored As String = conn.ExecuteScalarString("SELECT FileName FROM VeltaLiaEmails WHERE EmailId = " & email.EmailId.Value, strError)
            ' Whatever name was recorded, it must lead to this e-mail's content, not to the file
            ' that was already on the server.
            Assert.Equal("Subject: 31", File.ReadAllText(strServerFolder & strStored))
        Finally
            For Each strTable As String In {"VeltaLiaEmails", "VeltaLiaGraphNodes", "VeltaLiaProjects"}
                VeltaLiaStudioSql.ExecuteNonQuery(conn, "DELETE FROM " & strTable & " WHERE ProjectId = ?", intProjectId)
            Next
            ' The local project folder is deleted with all its contents.
            Directory.Delete(project.FileManager.ProjectRoot, True)
        End Try
    End Sub

    ''' <summary>Clicks the button on a new Server Configuration window; returns the type names of the windows it opened (closed).</summary>
    Private Function OnServerConfiguration(strButton As String) As List(Of String)
        ' OnUi runs the body on the UI thread, since forms may only be created and shown there,
        ' and passes its result back.
        Return S.OnUi(Function()
                          Dim form As New VeltaLiaFormServerConfiguration()
                          form.Initialize(False)
                          form.Show()
                          Try
                              ' Find searches nested controls too; index 0 throws if no control
                              ' has that name, which fails the test.
                              Return ClosingNewWindows(Sub() CType(form.Controls.Find(strButton, True)(0), Button).PerformClick())
                          Finally
                              ' The window is closed even when the click throws.
                              form.Close()
                          End Try
                      End Function)
    End Function

    ''' <summary>Runs act on the UI thread, closing each window it opens; returns their type names.</summary>
    Friend Shared Function ClosingNewWindows(act As Action) As List(Of String)
        ' Windows open before the action are recorded so they are never closed or reported.
        Dim listBefore As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList()
        Dim listOpened As New List(Of String)
        ' A Windows Forms timer ticks on the UI thread's message loop, and a modal dialog opened
        ' by act keeps that loop running. The tick can therefore close the dialog while act is
        ' still blocked in it. Disposing the timer after act returns stops further ticks.
        Using tmr As New Timer With {.Interval = 500}
            AddHandler tmr.Tick, Sub()
                                     ' The list is copied first because closing a form changes
                                     ' OpenForms; only new visible forms count.
                                     For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) Not listBefore.Contains(x) AndAlso x.Visible).ToList()
                                         listOpened.Add(f.GetType().Name)
                                         f.Close()
                                     Next
                                 End Sub
            tmr.Start()
            act()
        End Using
        ' A window that act opens and closes again within one 500 ms interval is never seen, so it
        ' is not listed.
        Return listOpened
    End Function
End Class
