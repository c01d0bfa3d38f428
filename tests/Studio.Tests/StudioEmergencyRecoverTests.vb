' Each test drops and recreates a MariaDB catalog from the Studio's table script, then points the
' Studio's connection at it through LaunchCommands.CompanyConnectionInfo. It inserts one project
' with node and file rows and lays out backup folders whose files carry chosen write times. It
' then runs frmEmergencyRecover and checks the restored server files and the RestoredFrom and
' RestoredCurrent columns. The catalog must exist before the connection info is set, and Finally
' sets it back to Nothing so later tests use the shared database again.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Aldenor.Applications.Studio
Imports Aldenor.Data
Imports Aldenor.Qt
Imports Aldenor.Qt.Server
Imports Xunit

''' <summary>
''' Admin - Emergency Recover restores a project's files from backup folders (each holding a copy of the
''' server's Projects folder), the newest copy of each file, and records where each came from. The recover scans every
''' project of the database whose Status is NULL and stops at the first that fails (in the shared database, rows of other
''' tests without a ProjectPath), so the Studio works here on a catalog of its own, as a service launch file's company
''' connection makes it work (LaunchCommands.CompanyConnectionInfo), holding only the project made for the try.
''' </summary>
<Collection("Studio")>
Public Class StudioEmergencyRecoverTests
    ''' <summary>
    ''' Dropped and recreated at the start of each test, so both tests begin with empty tables.
    ''' </summary>
    Private Const Catalog As String = "aldenorrecover18"
    Private ReadOnly S As StudioFixture

    Public Sub New(fixture As StudioFixture)
        S = fixture
    End Sub

    Private Shared Function Ctl(Of T)(form As Object, strName As String) As T
        Return CType(form.GetType().GetProperty(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form), T)
    End Function

    ''' <summary>Writes a backup's copy of a file of node "Docs {5}" of project "Recover18 {18}", with its write time.</summary>
    Private Shared Sub Backup(strBackups As String, strBackup As String, strFile As String, strText As String, dtWritten As Date)
        ' Ordinary files go under the project's File System folder, inside node "Docs {5}".
        Dim strPath As String = Path.Combine(strBackups, strBackup, "Projects", "Recover18 {18}", "File System", "Docs {5}", strFile)
        ' Names starting with "_~", such as the project file, go at the root of the project folder
        ' instead.
        If strFile.StartsWith("_~") Then strPath = Path.Combine(strBackups, strBackup, "Projects", "Recover18 {18}", strFile)
        Directory.CreateDirectory(Path.GetDirectoryName(strPath))
        File.WriteAllText(strPath, strText)
        ' The write time is set after writing because writing stamps the current time. The recover
        ' is expected to pick the newest copy by this time.
        File.SetLastWriteTime(strPath, dtWritten)
    End Sub

    Private Shared Sub CreateServerDatabase()
        Dim strDir As String = Path.GetDirectoryName(GetType(StudioEmergencyRecoverTests).Assembly.Location)
        Using proc As Process = Process.Start(New ProcessStartInfo("mariadb") With {.UseShellExecute = False, .RedirectStandardInput = True})
            ' GetDate() is defined first so SQL written with that function, as the inserts of
            ' other tests are, runs on this server.
            proc.StandardInput.Write("DROP DATABASE IF EXISTS " & Catalog & "; CREATE DATABASE " & Catalog & "; USE " & Catalog & ";" & vbLf & "CREATE FUNCTION GetDate() RETURNS DATETIME RETURN NOW();" & vbLf &
                                     File.ReadAllText(Path.Combine(strDir, "../../../../006_AldenorApplicationsStudio/src/Database Scripts/1.0.0/CreateTables.sql")))
            ' Closing standard input ends the client's input so it runs to the end and exits. A
            ' nonzero exit code fails the test.
            proc.StandardInput.Close()
            proc.WaitForExit()
            Assert.Equal(0, proc.ExitCode)
        End Using
    End Sub

    ''' <summary>Runs the recover from the backups folder and returns the text of the message boxes it showed.</summary>
    Private Function RunRecover(strBackups As String) As List(Of String)
        Return S.OnUi(Function()
                          Dim form As New frmEmergencyRecover
                          form.Initialize()
                          form.Show()
                          Ctl(Of Aldenor.IO.FolderNameBrowser)(form, "fnbRecoveryFolder").FolderName = strBackups
                          Ctl(Of CheckBox)(form, "chkStartFromBeginning").Checked = True
                          Dim list As New List(Of String)
                          ' The timer's Tick runs on the UI thread only while messages are pumped,
                          ' as a modal message box's own loop does. That lets it read and close
                          ' boxes that the Start click opens.
                          Dim tmr As New Timer With {.Interval = 300}
                          AddHandler tmr.Tick, Sub()
                                                   ' ToList copies the matching forms first, because
                                                   ' closing one changes Application.OpenForms while it
                                                   ' is being enumerated.
                                                   For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot form AndAlso x.Visible AndAlso x.Text = "Aldenor Studio").ToList
                                                       ' A box's text is collected by joining the values of
                                                       ' all its private string fields.
                                                       list.Add(String.Join(" ", f.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) fi.GetValue(f))))
                                                       f.Close()
                                                   Next
                                               End Sub
                          tmr.Start()
                          Ctl(Of Button)(form, "btnStart").PerformClick()
                          ' The click returns only after the recover's work, so the timer is
                          ' disposed then.
                          tmr.Dispose()
                          form.Close()
                          Return list
                      End Function)
    End Function

    <Fact>
    Public Sub EmergencyRecover_RestoresTheNewestBackupOfEachFile_AndRecordsWhereFrom()
        CreateServerDatabase()
        ' A Guid in the folder name keeps each run's backups apart.
        Dim strBackups As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "recover18-" & Guid.NewGuid.ToString("N"))).FullName
        Dim dtA As New Date(2026, 12, 1, 10, 0, 0), dtB As New Date(2026, 12, 2, 11, 0, 0)
        ' Trace: the project file and a.txt are newer in "Tuesday", so Tuesday's copies should
        ' win. b.txt exists only in "Monday". gone.txt exists only in "Monday", but its row is
        ' marked Deleted.
        Backup(strBackups, "Monday", "_~Project.ssp", "project of monday", dtA.AddDays(-1))
        Backup(strBackups, "Tuesday", "_~Project.ssp", "project of tuesday", dtA)
        Backup(strBackups, "Monday", "a.txt", "a of monday", dtA.AddDays(-1))
        Backup(strBackups, "Monday", "b.txt", "b of monday", dtB)
        Backup(strBackups, "Monday", "gone.txt", "gone of monday", dtB)
        Backup(strBackups, "Tuesday", "a.txt", "a of tuesday", dtA)
        ' From here, VeltaLiaDatabase.GetConnection is expected to open the fresh catalog.
        VeltaLiaGlobals.Current.LaunchCommands.CompanyConnectionInfo = New VeltaLiaCompanyConnectionInfo With {.ConnectionString = "Data Source=127.0.0.1;Initial Catalog=" & Catalog & ";Integrated Security=True"}
        Try
            Dim db As SwDbConnection = VeltaLiaDatabase.GetConnection()
            ' The ProjectPath matches the backup folder name "Recover18 {18}". A NULL Status puts
            ' the project in the recover's scan.
            Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(db, "INSERT INTO VeltaLiaProjects (ProjectId, ProjectName, ProjectPath, Status) VALUES (?, ?, ?, NULL)", 18, "Recover18", "Recover18 {18}\"))
            Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(db, "INSERT INTO VeltaLiaGraphNodes (QTNID, ProjectId, Name) VALUES (?, ?, ?)", 5, 18, "Docs"))
            Dim strProject As String = VeltaLiaServerSynch.GetProjectFolder(18, "")
            ' Removing the server project folder ensures that every file found afterwards was
            ' written by the recover.
            If Directory.Exists(strProject) Then Directory.Delete(strProject, True)
            For Each file As Object() In {New Object() {1, "a.txt", dtA, "Normal"}, New Object() {2, "b.txt", dtB, "Normal"}, New Object() {3, "gone.txt", dtB, "Deleted"}}
                ' The object array fills the ? placeholders in order: id, name, modified date,
                ' status.
                Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(db, "INSERT INTO VeltaLiaFiles (FileId, ProjectId, NodeId, FileName, LastModifiedDate, Status) VALUES (?, 18, 5, ?, ?, ?)", file))
            Next

            Dim listBoxes As List(Of String) = RunRecover(strBackups)
            Assert.True(String.Join(vbLf, listBoxes).Contains("Restoration Complete"), String.Join(vbLf, listBoxes))

            Dim strNode As String = VeltaLiaServerSynch.GetNodeFolder(5, 18)
            Assert.Equal("a of tuesday", File.ReadAllText(strNode & "a.txt"))
            Assert.Equal("b of monday", File.ReadAllText(strNode & "b.txt"))
            Assert.False(File.Exists(strNode & "gone.txt"))
            Assert.Equal("project of tuesday", File.ReadAllText(strProject & "_~Project.ssp"))
            Dim strError As String = ""
            Dim dt As DataTable = VeltaLiaStudioSql.ExecuteDataTable(db, "SELECT FileName, RestoredFrom, RestoredCurrent FROM VeltaLiaFiles ORDER BY FileId", strError)
            ' Each row is joined as name, source and flag. a.txt and b.txt come from Tuesday and
            ' Monday with True. gone.txt has an empty RestoredFrom and a RestoredCurrent of False,
            ' hence the two spaces.
            Assert.Equal("a.txt Tuesday True|b.txt Monday True|gone.txt  False", String.Join("|", dt.Rows.Cast(Of DataRow).Select(Function(r) r(0) & " " & r(1).ToString & " " & If(IsDBNull(r(2)), "", CBool(r(2)).ToString))))
            ' The project row records the backup its project file came from, Tuesday's newer copy.
            Assert.Equal("Tuesday", db.ExecuteScalarString("SELECT RestoredFrom FROM VeltaLiaProjects WHERE ProjectId = 18", strError))
        Finally
            ' Resetting the connection info in Finally returns the Studio to the shared database
            ' even when an assertion fails.
            VeltaLiaGlobals.Current.LaunchCommands.CompanyConnectionInfo = Nothing
            Directory.Delete(strBackups, True)
            ' The recover also makes a "Name {Id}" folder in the working folder for every project it reads.
            If Directory.Exists("Recover18 {18}") Then Directory.Delete("Recover18 {18}", True)
        End Try
    End Sub

    <Fact>
    Public Sub EmergencyRecover_ABackupWithoutTheProjectFile_StillRestoresItsFiles()
        CreateServerDatabase()
        Dim strBackups As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "recover18-" & Guid.NewGuid.ToString("N"))).FullName
        Dim dtA As New Date(2026, 12, 1, 10, 0, 0)
        ' Only one backup with one file exists, and it has no project file, so the restore must
        ' proceed without one.
        Backup(strBackups, "Monday", "a.txt", "a of monday", dtA)
        VeltaLiaGlobals.Current.LaunchCommands.CompanyConnectionInfo = New VeltaLiaCompanyConnectionInfo With {.ConnectionString = "Data Source=127.0.0.1;Initial Catalog=" & Catalog & ";Integrated Security=True"}
        Try
            Dim db As SwDbConnection = VeltaLiaDatabase.GetConnection()
            Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(db, "INSERT INTO VeltaLiaProjects (ProjectId, ProjectName, ProjectPath, Status) VALUES (?, ?, ?, NULL)", 18, "Recover18", "Recover18 {18}\"))
            Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(db, "INSERT INTO VeltaLiaGraphNodes (QTNID, ProjectId, Name) VALUES (?, ?, ?)", 5, 18, "Docs"))
            Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(db, "INSERT INTO VeltaLiaFiles (FileId, ProjectId, NodeId, FileName, LastModifiedDate, Status) VALUES (?, 18, 5, ?, ?, ?)", 1, "a.txt", dtA, "Normal"))
            Dim strProject As String = VeltaLiaServerSynch.GetProjectFolder(18, "")
            If Directory.Exists(strProject) Then Directory.Delete(strProject, True)

            Dim listBoxes As List(Of String) = RunRecover(strBackups)
            Assert.True(String.Join(vbLf, listBoxes).Contains("Restoration Complete"), String.Join(vbLf, listBoxes))
            Assert.Equal("a of monday", File.ReadAllText(VeltaLiaServerSynch.GetNodeFolder(5, 18) & "a.txt"))
        Finally
            VeltaLiaGlobals.Current.LaunchCommands.CompanyConnectionInfo = Nothing
            Directory.Delete(strBackups, True)
            If Directory.Exists("Recover18 {18}") Then Directory.Delete("Recover18 {18}", True)
        End Try
    End Sub
End Class
