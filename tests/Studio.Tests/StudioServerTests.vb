' Exercises the Studio's database jobs: SQL backup through the server configuration form, the
' server wizard's connection test and database installer, script-driven upgrades, and the
' developer menu's report and SQL documenter. Form work runs through the fixture's OnUi so
' controls are made and used on the UI thread, while installer and connection calls run directly.
' Each job returns an error string that is empty on success, and the tests assert on it before
' checking the database or files. Tables and folders made by a test are dropped or deleted in
' Finally blocks, and the network root is put back the same way.
Imports System.IO
Imports System.Windows.Forms
Imports Aldenor.Data
Imports Aldenor.Qt
Imports Aldenor.Qt.UI.Configuration
Imports Xunit

''' <summary>
''' The Studio's server jobs (backup, server wizard, developer reports) on the MariaDB stand-in, from the
''' started Studio.
''' </summary>
<Collection("Studio")>
Public Class StudioServerTests

    ''' <summary>
    ''' xUnit hands the shared collection fixture to the constructor, and classes in the Studio
    ''' collection do not run in parallel with one another.
    ''' </summary>
    Private ReadOnly S As StudioFixture

    Public Sub New(fixture As StudioFixture)
        S = fixture
    End Sub

    <Fact>
    Public Sub LaunchSqlBackup_WritesTheDatabaseDumpThatTheBackupListShows()
        Dim strDir As String = VeltaLiaGlobals.Current.NetworkSqlBackupPath(True)
        ' OnUi runs the form work on the UI thread and passes back BackupDatabase's error text.
        Dim strError As String = S.OnUi(Function()
                                            Using form As New VeltaLiaFormServerConfiguration()
                                                form.Initialize(False)
                                                Return form.BackupDatabase()
                                            End Using
                                        End Function)
        Assert.Equal("", strError)
        ' The newest DbBackup file by write time is taken, so older backups in the folder do not
        ' hide this run's; First throws if none exists.
        Dim fi As FileInfo = New DirectoryInfo(strDir).GetFiles("DbBackup *.bak").OrderByDescending(Function(f) f.LastWriteTime).First()
        ' Backtick-quoted identifiers are MariaDB/MySQL dump syntax; the dump must hold the
        ' signatures table's definition.
        Assert.Contains("CREATE TABLE `VeltaLiaSignatures`", File.ReadAllText(fi.FullName))
    End Sub

    <Fact>
    Public Sub SqlBackup_OfADatabaseTheServerLacks_ReturnsTheError()
        Dim strError As String = S.OnUi(Function()
                                            Using form As New VeltaLiaFormServerConfiguration()
                                                form.Initialize(False)
                                                ' The database name is overwritten after Initialize
                                                ' has filled the form, so BackupDatabase uses the
                                                ' text box's value and its error must name it.
                                                form.Controls.Find("txtSqlDatabaseName", True)(0).Text = "NoSuchDatabase18"
                                                Return form.BackupDatabase()
                                            End Using
                                        End Function)
        Assert.Contains("NoSuchDatabase18", strError)
    End Sub

    <Fact>
    Public Sub ServerWizard_TestsItsConnectionOnMaster_ItsInstallerCreatesANewServerDatabase_AndSiteIniGoesIntoANewFolder()
        Assert.True(S.OnUi(Function()
                               Using form As New VeltaLiaFormServerWizard()
                                   form.Controls.Find("cmbServer", True)(0).Text = "127.0.0.1"
                                   ' btnTestConnection_Click is private and invoked by reflection
                                   ' with no sender inside ClosingNewWindows; DatabaseTested then
                                   ' carries the outcome back.
                                   StudioReportTests.ClosingNewWindows(Sub() GetType(VeltaLiaFormServerWizard).GetMethod("btnTestConnection_Click", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(form, {Nothing, EventArgs.Empty}))
                                   Return form.DatabaseTested
                               End Using
                           End Function))
        Dim installer As New VeltaLiaDatabaseInstaller()
        ' The installer connects through master with integrated security and creates the named
        ' database with its own login.
        Dim strError As String = installer.InstallDb("Data Source=127.0.0.1;Initial Catalog=master;Integrated Security=True;Connect Timeout=6;",
                                                     "Aldenor18 Wizard", "aldenor18", "pw18", New Aldenor.Types.SwMessageCollection)
        Assert.Equal("", strError)
        Dim conn As SwDbConnection = Aldenor.Qt.Server.VeltaLiaDatabase.GetConnection("Data Source=127.0.0.1;Initial Catalog=Aldenor18 Wizard;User ID=aldenor18;Password=pw18")
        ' Logging in as the new login and finding an empty VeltaLiaCloudAccounts shows the schema
        ' exists; GetDate() checks that the connection answers.
        Assert.Equal(0, conn.ExecuteScalarInteger("SELECT COUNT(*) FROM VeltaLiaCloudAccounts", strError))
        Assert.Equal("", strError)
        Assert.NotEqual(Nothing, conn.ExecuteScalarDate("SELECT GetDate()", strError))
        Dim strRoot As String = VeltaLiaGlobals.Current.NetworkRootPath()
        ' The tick count makes the folder unique, and nothing here creates it, so site.ini
        ' existing afterwards shows the Studio writes it there.
        Dim strNew As String = Path.Combine(Path.GetTempPath(), "Server30 " & Now.Ticks, "Aldenor Studio")
        Try
            VeltaLiaGlobals.Current.SetNetworkRoot(strNew)
            VeltaLiaGlobals.Current.SetSqlConnectionString("Data Source=127.0.0.1;Initial Catalog=Aldenor18 Wizard")
            Assert.True(File.Exists(Path.Combine(strNew, "site.ini")))
            Assert.Equal("Data Source=127.0.0.1;Initial Catalog=Aldenor18 Wizard", VeltaLiaGlobals.Current.SqlServerConnectionString)
        Finally
            ' The original network root is restored even if an assert fails, so later tests in the
            ' collection use it.
            VeltaLiaGlobals.Current.SetNetworkRoot(strRoot)
        End Try
    End Sub

    <Fact>
    Public Sub ServerWizard_ItsInstallerCreatesALoginWhoseNameAndPasswordHoldAQuote()
        ' A single quote in both login and password must survive the installer's SQL; success is
        ' only the empty error.
        Dim strError As String = New VeltaLiaDatabaseInstaller().InstallDb("Data Source=127.0.0.1;Initial Catalog=master;Integrated Security=True;Connect Timeout=6;",
                                                                            "Aldenor18 Wizard", "o'aldenor76", "pw'76", New Aldenor.Types.SwMessageCollection)
        Assert.Equal("", strError)
    End Sub

    <Fact>
    Public Sub DatabaseUpgrade_RunsAScriptWhoseWordsHoldGO()
        Dim strConn As String = "Data Source=127.0.0.1;Initial Catalog=aldenortest;Integrated Security=True"
        Dim strTable As String = "TestCategory" & Now.Ticks
        Dim strDir As String = Path.Combine(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash, "Database Scripts", "99.0.51")
        Directory.CreateDirectory(strDir)
        Try
            File.WriteAllText(Path.Combine(strDir, "Scripts.xml"), "<Scripts><ScriptName>Categories.sql</ScriptName></Scripts>")
            ' The table name TestCategory and the column CATEGORY both hold the letters GO, so the
            ' upgrade must split batches only on the GO line itself.
            File.WriteAllText(Path.Combine(strDir, "Categories.sql"), "CREATE TABLE " & strTable & " (CATEGORY varchar(20))" & vbCrLf & "GO" & vbCrLf)
            Dim strError As String = New VeltaLiaDatabaseInstaller().UpgradeDatabase(strConn, "99.0.51", New Aldenor.Types.SwMessageCollection)
            Assert.Equal("", strError)
            Dim conn As SwDbConnection = Aldenor.Qt.Server.VeltaLiaDatabase.GetConnection(strConn)
            Assert.Equal(0, conn.ExecuteScalarInteger("SELECT COUNT(*) FROM " & strTable, strError))
            Assert.Equal("", strError)
            conn.ExecuteNonQuery("DROP TABLE " & strTable, strError)
        Finally
            ' The version folder is removed recursively even on failure, so no later upgrade finds
            ' this script.
            Directory.Delete(strDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub Developer_StencilMasterReportWritesTheReport()
        Dim strFile As String = VeltaLiaGlobals.Current.TempFilePath(True) & "Stencil Device Report.txt"
        Directory.CreateDirectory(VeltaLiaGlobals.Current.TempFilePath(False))
        ' Any earlier report is deleted so the check reads only what this click writes.
        If File.Exists(strFile) Then File.Delete(strFile)
        S.Click("mnuDeveloperStencilReports")
        ' Contains on the line array needs one whole line equal to the text, final tab included.
        Assert.Contains("CustomerSite" & vbTab & "VeltaLiaProjectContainerNode" & vbTab & "CustomerSite" & vbTab, File.ReadAllLines(strFile))
    End Sub

    <Fact>
    Public Sub Developer_SqlDocumenterListsTheTablesAndColumnsOfTheServerDatabase()
        Dim listTables As List(Of String) = S.OnUi(Function()
                                                       Using form As New frmSqlServerUtilities()
                                                           form.AddConnectionString(New SwDbConnection("127.0.0.1", "aldenortest", True).ConnectionString)
                                                           ' The form is shown because PerformClick raises
                                                           ' Click only on a control that can be selected,
                                                           ' which needs it visible.
                                                           form.Show()
                                                           CType(form.Controls.Find("btnConnect", True)(0), Button).PerformClick()
                                                           Return CType(form.Controls.Find("lbxTables", True)(0), CheckedListBox).Items.Cast(Of String).ToList()
                                                       End Using
                                                   End Function)
        Assert.Contains("VeltaLiaSignatures", listTables)
        Dim sti As New SwDataSql.SqlTableStructureInfo
        Dim conn As New SwDbConnection(SwDbNetProvider.Sql, "") With {.ConnectionString = "Data Source=127.0.0.1;Initial Catalog=aldenortest;Integrated Security=True"}
        Assert.Equal("", sti.Initialize(conn, "VeltaLiaSignatures"))
        Assert.Equal("SignatureID", sti.SysColumnsDataTable.Rows(0)("ColumnName"))
    End Sub

    <Fact>
    Public Sub Developer_SqlDocumenterWritesAColumnWhoseNameHoldsAnApostrophe()
        Dim strError As String = String.Empty
        Dim strTable As String = "TestOwners" & Now.Ticks
        Dim conn As New SwDbConnection(SwDbNetProvider.Sql, "") With {.ConnectionString = "Data Source=127.0.0.1;Initial Catalog=aldenortest;Integrated Security=True"}
        ' Bracket quoting lets the apostrophe be part of the column name.
        conn.ExecuteNonQuery("CREATE TABLE " & strTable & " ([Owner's Name] varchar(20))", strError)
        Assert.Equal("", strError)
        Try
            Dim sti As New SwDataSql.SqlTableStructureInfo
            Assert.Equal("", sti.Initialize(conn, strTable))
            ' The CSV must hold the name in double quotes with the apostrophe unchanged, followed
            ' by its type.
            Assert.Contains("""Owner's Name"", varchar", S.OnUi(Function()
                                                                    Using form As New frmSqlServerUtilities()
                                                                        Return form.DumpStructureCsv(sti)
                                                                    End Using
                                                                End Function))
        Finally
            conn.ExecuteNonQuery("DROP TABLE " & strTable, strError)
        End Try
    End Sub
End Class
