' Exercises the Studio's parts, stencil and developer tools end to end. Each test seeds its own
' rows or files in the SQL test database, a SQLite parts cache or temporary folders. It then
' either runs a frmStudio menu handler through RunHandler or builds a tool form directly on the UI
' thread through the shared StudioFixture. RunHandler reduces every window the handler opens to a
' value with a test-specific reader and closes it, so modal windows cannot stall the test. Seeded
' data carries TOOL or partstools prefixes, and each run deletes its earlier rows before
' inserting, so lookups by those names find exactly one row.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Aldenor.Data
Imports Aldenor.Qt
Imports Aldenor.Applications.Studio
Imports Xunit

''' <summary>
''' The parts tools, part browsers, stencil utilities and developer tools, each reached through the
''' Studio's own menu handler (behind the licence check), on rows and files made here (named TOOL or partstools).
''' </summary>
<Collection("Studio")>
Public Class StudioPartsToolsTests

    ''' <summary>
    ''' Shared fixture of the Studio test collection, supplying the UI-thread runner OnUi and the
    ''' running frmStudio instance.
    ''' </summary>
    Private ReadOnly S As StudioFixture

    Public Sub New(fixture As StudioFixture)
        S = fixture
    End Sub

    ''' <summary>Runs a frmStudio handler on the UI thread; each window it opens is read by fnRead, then closed.</summary>
    Private Function RunHandler(strHandler As String, fnRead As Func(Of Form, Object)) As List(Of Object)
        ' Everything runs inside S.OnUi, so the handler, the timer and the forms share the UI
        ' thread. The snapshot of forms already open keeps the Studio and leftovers from earlier
        ' tests out of the results.
        Return S.OnUi(Function()
                          Dim listBefore As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList()
                          Dim listRead As New List(Of Object)
                          ' inspect reads and then closes each visible form that was not open
                          ' before. It enumerates a copy of OpenForms because closing a form
                          ' removes it from that collection.
                          Dim inspect As Action = Sub()
                                                      For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                                          If listBefore.Contains(f) OrElse Not f.Visible Then Continue For
                                                          listRead.Add(fnRead(f))
                                                          f.Close()
                                                      Next
                                                  End Sub
                          ' A WinForms timer ticks through the message loop of any modal window
                          ' the handler shows, so inspect runs while Invoke is still blocked.
                          ' Closing the dialog ends its ShowDialog and lets the handler return.
                          Dim tmr As New Timer With {.Interval = 300}
                          AddHandler tmr.Tick, Sub() inspect()
                          tmr.Start()
                          Try
                              ' The handler is found by name on frmStudio, public or not, and
                              ' invoked with the Studio as sender, as a menu click would do.
                              GetType(frmStudio).GetMethod(strHandler, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(S.Studio, New Object() {S.Studio, EventArgs.Empty})
                          Finally
                              ' The timer is disposed even when the handler throws, so no later
                              ' tick closes another test's forms.
                              tmr.Dispose()
                          End Try
                          ' A last pass catches non-modal windows that the handler shows and
                          ' returns from before any tick fires.
                          inspect()
                          ' Each window read adds one entry, so callers use Contains: unrelated
                          ' windows only add their type name.
                          Return listRead
                      End Function)
    End Function

    ''' <summary>
    ''' Connection to the SQL test database, used by the tests to seed rows and check the results.
    ''' </summary>
    Private Shared Function Server() As SwDbConnection
        Return Aldenor.Qt.Server.VeltaLiaDatabase.GetConnection()
    End Function

    <Fact>
    Public Sub AdminPartsDatabase_ShowsThePzTablesAndSavesAnEditedRow()
        ' Points the Parts Database Manager at the local test database through the ini file before
        ' its window opens; AldenorMenu is also switched on for this handler.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Parts Database Manager", "SqlServer", "127.0.0.1")
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Parts Database Manager", "SqlDatabase", "aldenortest")
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Parts Database Manager", "AldenorMenu", "True")
        ' The tests treat an empty string from ExecuteNonQuery as success, so a failing statement
        ' shows its error text as the assertion message. Deleting first keeps TOOL-PZ1 unique
        ' across reruns.
        Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(Server(), "DELETE FROM Pz_Parts WHERE MfgPartNumber = ?", "TOOL-PZ1"))
        Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(Server(), "INSERT INTO Pz_Parts (MfgID, MfgPartNumber, Description) VALUES ('TOOL', ?, 'before')", "TOOL-PZ1"))

        ' Only a VeltaLiaFormPzMgrMain is edited; any other window is reported by its type name.
        ' The reader selects Pz_Parts, changes the seeded row in the form's Rows table and saves,
        ' returning the title joined to SaveChanges's result.
        Dim listRead = RunHandler("mnuAdminPartsDatabase_Click", Function(f)
                                                                        Dim fm = TryCast(f, VeltaLiaFormPzMgrMain)
                                                                        If fm Is Nothing Then Return f.GetType.Name
                                                                        fm.SelectTable("Pz_Parts")
                                                                        fm.Rows.Select("MfgPartNumber = 'TOOL-PZ1'")(0)("Description") = "after"
                                                                        Return fm.Text & "|" & fm.SaveChanges()
                                                                    End Function)
        ' Expects the admin title naming the database, followed by an empty SaveChanges result.
        Assert.Contains("Parts Database (Admin) - aldenortest|", listRead)
        Dim strError As String = String.Empty
        ' Reads the value back from the server rather than from the form, showing that the edit
        ' reached the table.
        Assert.Equal("after", VeltaLiaStudioSql.ExecuteDataTable(Server(), "SELECT Description FROM Pz_Parts WHERE MfgPartNumber = ?", strError, "TOOL-PZ1").Rows(0)(0))
    End Sub

    ''' <summary>Update from Excel on a TOOL part of Pz_Parts: the worksheet's PartUID and one changed column, previewed and written; the part's column after it.</summary>
    Private Function UpdateFromExcel(strColumn As String, objValue As Object) As String
        ' The update form builds its own parts connection from these same ini settings.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Parts Database Manager", "SqlServer", "127.0.0.1")
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Parts Database Manager", "SqlDatabase", "aldenortest")
        Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(Server(), "DELETE FROM Pz_Parts WHERE MfgPartNumber = ?", "TOOL-PZ3"))
        ' The row starts with Description 'before' and MfgListPrice 1, so both callers write a
        ' value that differs from the stored one.
        Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(Server(), "INSERT INTO Pz_Parts (MfgID, MfgPartNumber, Description, MfgListPrice) VALUES ('TOOL', ?, 'before', 1)", "TOOL-PZ3"))
        Dim strError As String = String.Empty
        ' fnRead returns the first field of the single seeded row. strSelect is concatenated into
        ' the SQL, so it must be a column name.
        Dim fnRead = Function(strSelect As String) VeltaLiaStudioSql.ExecuteDataTable(Server(), "SELECT " & strSelect & " FROM Pz_Parts WHERE MfgPartNumber = ?", strError, "TOOL-PZ3").Rows(0)(0)
        ' The worksheet as the workbook's Jet read gives it: numbers as Double.
        Dim dtSheet As New DataTable
        ' The sheet matches rows by PartUID, so the seeded row's generated key is read back as a
        ' Double. The changed column takes objValue's CLR type: String for 'after', Double for
        ' 12.5.
        dtSheet.Columns.Add("PartUID", GetType(Double))
        dtSheet.Columns.Add(strColumn, objValue.GetType)
        dtSheet.Rows.Add(CDbl(fnRead("PartUID")), objValue)
        ' The preview workbook is saved in the program's Temp folder, which the updater makes.
        Directory.CreateDirectory(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Temp")
        ' The form is used without being shown. Its controls are set as a user would set them
        ' (Pz_Parts as target, the one column ticked, SQL-only preview off), and a prepared table
        ' stands in for the workbook read.
        Assert.Equal("", S.OnUi(Function()
                                    Using f As New VeltaLiaFormPzMgrUpdateFromExcel
                                        f.Initialize()
                                        CType(f.Controls.Find("cbxImportToTableName", True).Single(), ComboBox).SelectedItem = "Pz_Parts"
                                        CType(f.Controls.Find("lbxColumnsToImport", True).Single(), CheckedListBox).Items.Add(strColumn, True)
                                        CType(f.Controls.Find("chkOnlyShowSqlStatements", True).Single(), CheckBox).Checked = False
                                        ' Setting the private mvarImportedDataTable by reflection
                                        ' skips the workbook import, so no spreadsheet file is
                                        ' needed. The name must match the form's field exactly.
                                        GetType(VeltaLiaFormPzMgrUpdateFromExcel).GetField("mvarImportedDataTable", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(f, dtSheet)
                                        Dim fnRun = Function(strMethod As String) CStr(GetType(VeltaLiaFormPzMgrUpdateFromExcel).GetMethod(strMethod, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, Nothing))
                                        ' Both methods return message text that the test expects
                                        ' to be empty. The update runs only after an empty
                                        ' preview, and the first non-empty message becomes the
                                        ' assertion failure text.
                                        Dim strPreview As String = fnRun("GeneratePreview")
                                        Return If(strPreview <> "", strPreview, fnRun("UpdateDatabase"))
                                    End Using
                                End Function))
        ' The column is read back from the server after the update and returned as text, so the
        ' decimal test converts it with CDec.
        Return fnRead(strColumn).ToString
    End Function

    <Fact>
    Public Sub UpdateFromExcel_WritesAChangedTextColumnIntoTheTable()
        Assert.Equal("after", UpdateFromExcel("Description", "after"))
    End Sub

    <Fact>
    Public Sub UpdateFromExcel_WritesAChangedDecimalColumnIntoTheTable()
        ' 12.5 goes in as a Double, as the worksheet gives numbers, and is compared as a Decimal
        ' after the trip through the table.
        Assert.Equal(12.5D, CDec(UpdateFromExcel("MfgListPrice", 12.5)))
    End Sub

    <Fact>
    Public Sub ValidateSchema_NamesTheSchemaTableMissingOnTheGivenDatabase()
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Parts Database Manager", "SqlServer", "127.0.0.1")
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Parts Database Manager", "SqlDatabase", "aldenortest")
        ' Despite the .mdb extension, the sqlite3 program below creates a SQLite database in this
        ' file.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "partstools validate.mdb")
        ' Removing the file gives each run a database holding only the two tables created next.
        File.Delete(strFile)
        ' Pz_Parts gets a PartUID primary key and Pz_Parts_Vendors none, while Pz_Parts_Sensors is
        ' absent, giving the validator three different outcomes.
        Sqlite(strFile, "CREATE TABLE Pz_Parts (PartUID INTEGER PRIMARY KEY, MfgID TEXT); CREATE TABLE Pz_Parts_Vendors (VendorID TEXT);")
        Dim dt As DataTable = S.OnUi(Function()
                                         Using f As New VeltaLiaFormPzMgrValveParts
                                             ' Validate is expected to return an empty string;
                                             ' Results holds one row per schema table with a
                                             ' Problem column and is still read after the form is
                                             ' disposed.
                                             f.Initialize(New SwDbConnection(strFile))
                                             Assert.Equal("", f.Validate())
                                             Return f.Results
                                         End Using
                                     End Function)
        ' An empty Problem means the table matched. The next two check the messages for a missing
        ' primary key and a missing table.
        Assert.Equal("", dt.Select("TableName = 'Pz_Parts'")(0)("Problem"))
        Assert.StartsWith("Primary key column PartUID", dt.Select("TableName = 'Pz_Parts_Vendors'")(0)("Problem").ToString)
        Assert.StartsWith("Table not found", dt.Select("TableName = 'Pz_Parts_Sensors'")(0)("Problem").ToString)
    End Sub

    <Fact>
    Public Sub CacheToPzDatabase_CopiesThePzTablesIntoTheGivenFile()
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Parts Database Manager", "SqlServer", "127.0.0.1")
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Parts Database Manager", "SqlDatabase", "aldenortest")
        Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(Server(), "DELETE FROM Pz_Parts WHERE MfgPartNumber = ?", "TOOL-PZ2"))
        ' A decimal price and a true IsTopPart flag let the test check that numbers and booleans
        ' survive the copy into the file.
        Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(Server(), "INSERT INTO Pz_Parts (MfgID, MfgPartNumber, MfgListPrice, IsTopPart) VALUES ('TOOL', ?, 12.5, 1)", "TOOL-PZ2"))
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "partstools cache.mdb")
        ' Writing zero bytes empties any file left by an earlier run, so the Pz_Parts row read
        ' below can only come from CacheTables.
        File.WriteAllBytes(strFile, New Byte() {})
        Dim cn As New SwDbConnection(strFile)
        Assert.Equal("", S.OnUi(Function()
                                    Using f As New VeltaLiaFormPzMgrCacheToPzMdb
                                        f.Initialize(cn)
                                        Return f.CacheTables()
                                    End Using
                                End Function))
        Dim strError As String = String.Empty
        ' The same connection object is queried after the form is disposed; ExecuteDataTable
        ' reports failures through strError, which must stay empty.
        Dim dt As DataTable = cn.ExecuteDataTable("SELECT MfgListPrice, IsTopPart FROM Pz_Parts WHERE MfgPartNumber = 'TOOL-PZ2'", "Pz_Parts", strError)
        Assert.Equal("", strError)
        ' CDbl and CBool make the checks hold whatever numeric types the file's driver returns.
        Assert.Equal(12.5, CDbl(dt.Rows(0)(0)))
        Assert.True(CBool(dt.Rows(0)(1)))
    End Sub

    ''' <summary>
    ''' Starts the sqlite3 command-line program on the quoted file and pipes the SQL into its
    ''' standard input. Closing the input ends the session, and WaitForExit makes the file complete
    ''' before the caller goes on.
    ''' </summary>
    Private Shared Sub Sqlite(strFile As String, strSql As String)
        Dim p As Process = Process.Start(New ProcessStartInfo("sqlite3", """" & strFile & """") With {.RedirectStandardInput = True, .UseShellExecute = False})
        p.StandardInput.Write(strSql)
        p.StandardInput.Close()
        p.WaitForExit()
    End Sub

    ''' <summary>A parts cache made from the Designer Suite's Parts schema, with TOOL companies and parts of each kind.</summary>
    Private Shared Sub EnsurePartsCache()
        ' Uses the path the parts cache code itself uses, with backslashes turned into forward
        ' slashes.
        Dim strFile As String = Pz.VeltaLiaPz.PzCache.PzCacheLocalFullPath().Replace("\", "/")
        Directory.CreateDirectory(Path.GetDirectoryName(strFile))
        ' The Designer Suite's Parts.sql schema is loaded only when the file does not exist yet;
        ' the repository root is four folders above the test assembly.
        If Not File.Exists(strFile) Then
            Dim strRoot As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(StudioPartsToolsTests).Assembly.Location), "..", "..", "..", ".."))
            Sqlite(strFile, File.ReadAllText(Path.Combine(strRoot, "015_AldenorApplicationsDesignerSuite", "start", "Databases", "Parts.sql")))
        End If
        ' Each run rebuilds the TOOL data. The valve body table and its manufacturer view are
        ' added if absent, and old TOOL rows are deleted from the companies and every part table.
        ' Then three manufacturers and one part of each kind are inserted, with the valve body
        ' TOOL-VB1 under the actuator company TOOLA.
        Sqlite(strFile, "CREATE TABLE IF NOT EXISTS Parts_ValveBodies (MfgID VARCHAR(10), MfgPartNumber VARCHAR(40));" &
               "CREATE VIEW IF NOT EXISTS qryParts_ValveMfgIDs AS SELECT MfgID FROM Parts_ValveBodies GROUP BY MfgID;" &
               "DELETE FROM Companies WHERE PartDbCompanyCode LIKE 'TOOL%'; DELETE FROM Parts WHERE MfgID LIKE 'TOOL%';" &
               "DELETE FROM Parts_Sensors WHERE MfgID LIKE 'TOOL%'; DELETE FROM Parts_Actuators WHERE MfgID LIKE 'TOOL%'; DELETE FROM Parts_ValveBodies WHERE MfgID LIKE 'TOOL%'; DELETE FROM Parts_ValveAssemblies WHERE MfgID LIKE 'TOOL%';" &
               "INSERT INTO Companies (PartDbCompanyCode, CompanyName, IsMfg, IsVendor) VALUES ('TOOLS', 'TOOL Sensors', 1, 0), ('TOOLA', 'TOOL Actuators', 1, 0), ('TOOLV', 'TOOL Valves', 1, 0);" &
               "INSERT INTO Parts (MfgID, MfgPartNumber, Description) VALUES ('TOOLS', 'TOOL-TS1', 'tool sensor'), ('TOOLA', 'TOOL-ACT1', 'tool actuator'), ('TOOLA', 'TOOL-VB1', 'tool valve body'), ('TOOLV', 'TOOL-VX1', 'tool valve assembly');" &
               "INSERT INTO Parts_Sensors VALUES ('TOOLS', 'TOOL-TS1', 1); INSERT INTO Parts_Actuators (MfgID, MfgPartNumber, ActuatorType) VALUES ('TOOLA', 'TOOL-ACT1', 1); INSERT INTO Parts_ValveBodies (MfgID, MfgPartNumber) VALUES ('TOOLA', 'TOOL-VB1');" &
               "INSERT INTO Parts_ValveAssemblies (MfgID, MfgPartNumber) VALUES ('TOOLV', 'TOOL-VX1');")
    End Sub

    <Fact>
    Public Sub BrowseSensorsAndValves_ListTheFindersManufacturersAndOnlyPartsOfTheirKind()
        EnsurePartsCache()
        ' Keeps only TOOL manufacturers and parts, so other rows in the cache do not change the
        ' expected string, and appends whether the browser shows images.
        Dim fnRead = Function(f As Form) As Object
                         Dim fb = TryCast(f, VeltaLiaFormDsPartBrowse)
                         If fb Is Nothing Then Return f.GetType.Name
                         Return String.Join(",", fb.Manufacturers.Rows.Cast(Of DataRow).Select(Function(r) r("CompanyName").ToString).Where(Function(s) s.StartsWith("TOOL"))) & "|" &
                                String.Join(",", fb.Parts.Rows.Cast(Of DataRow).Select(Function(r) r("MfgPartNumber").ToString).Where(Function(s) s.StartsWith("TOOL"))) & "|" & fb.ShowImages
                     End Function
        Assert.Contains("TOOL Sensors|TOOL-TS1|False", RunHandler("mnuToolsBrowseSensors_Click", fnRead))
        ' TOOL Actuators appears among the valve manufacturers because of the valve body TOOL-VB1,
        ' yet its actuator TOOL-ACT1 is not listed. The sensor browser shows no images; the valve
        ' browser does.
        Assert.Contains("TOOL Actuators,TOOL Valves|TOOL-VB1,TOOL-VX1|True", RunHandler("mnuToolsBrowseValves_Click", fnRead))
    End Sub

    <Fact>
    Public Sub ToolsPartImages_ListsTheImagesOfThePartImagesFolderWithTheirParts()
        EnsurePartsCache()
        ' The image is named after a part number, so the list can join the file to TOOL-TS1's row
        ' in the cache.
        Dim strFolder As String = VeltaLiaGlobals.Current.PartImagesPath(False).Replace("\", "/")
        Directory.CreateDirectory(strFolder)
        Using bmp As New System.Drawing.Bitmap(2, 2)
            bmp.Save(Path.Combine(strFolder, "TOOL-TS1.png"), System.Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim listRead = RunHandler("mnuToolsUserPartImages_Click", Function(f)
                                                                        Dim fi = TryCast(f, VeltaLiaFormPzPartImageList)
                                                                        If fi Is Nothing Then Return f.GetType.Name
                                                                        ' Each Images row for the file is reduced to
                                                                        ' MfgID/Description, so the assertion checks the
                                                                        ' join to the part.
                                                                        Return String.Join(",", fi.Images.Select("FileName = 'TOOL-TS1.png'").Select(Function(r) r("MfgID").ToString & "/" & r("Description").ToString))
                                                                    End Function)
        Assert.Contains("TOOLS/tool sensor", listRead)
    End Sub

    <Fact>
    Public Sub DeveloperStencilUtilities_ListsTheStencilsOfTheStencilFolderWithTheirMasters()
        Dim strFolder As String = VeltaLiaGlobals.Current.DsStencilsPath(False).Replace("\", "/")
        Directory.CreateDirectory(strFolder)
        ' A minimal stencil with one Master carrying Name and Prompt, which the utility shows as
        ' the master count and a 'Name - Prompt' child node.
        File.WriteAllText(Path.Combine(strFolder, "TOOL Valves.vss"), "<VisioDocument><Masters><Master Name=""TOOL Valve"" Prompt=""Two-way valve"" /></Masters></VisioDocument>")
        Dim listRead = RunHandler("mnuDeveloperDsStencilUtilities_Click", Function(f)
                                                                                Dim fs = TryCast(f, VeltaLiaFormDsStencilUtilities)
                                                                                If fs Is Nothing Then Return f.GetType.Name
                                                                                ' The stencil node's text starts with the file name
                                                                                ' and then adds the master count, hence StartsWith.
                                                                                Dim tn As TreeNode = fs.Stencils.Nodes.Cast(Of TreeNode).First(Function(n) n.Text.StartsWith("TOOL Valves.vss"))
                                                                                Return tn.Text & "|" & tn.Nodes(0).Text
                                                                            End Function)
        Assert.Contains("TOOL Valves.vss (1 masters)|TOOL Valve - Two-way valve", listRead)
    End Sub

    <Fact>
    Public Sub DeveloperTaskReports_ListsOpenTasksWithTheirProject()
        ' The pattern 'partstools %' removes rows of earlier runs. The two new tasks share project
        ' -20; one is open and one is complete.
        Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(Server(), "DELETE FROM VeltaLiaTasks WHERE Description LIKE ?", "partstools %"))
        Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(Server(), "INSERT INTO VeltaLiaTasks (ProjectId, Description, IsTask, IsComplete) VALUES (-20, ?, 1, 0), (-20, ?, 1, 1)", "partstools open", "partstools done"))
        Dim listRead = RunHandler("mnuDevTaskReports_Click", Function(f)
                                                                   Dim fr = TryCast(f, frmDevTaskTrackingReport)
                                                                   If fr Is Nothing Then Return f.GetType.Name
                                                                   Return String.Join(",", fr.Tasks.Rows.Cast(Of DataRow).Select(Function(r) r("Description").ToString).Where(Function(s) s.StartsWith("partstools")))
                                                               End Function)
        ' The joined descriptions must equal 'partstools open' exactly, which also shows that the
        ' completed task is left out.
        Assert.Contains("partstools open", listRead)
    End Sub

    <Fact>
    Public Sub DeveloperBoxFiles_ListsTheFilesSharedInTheCloudAccount()
        ' Keeps the current cloud folder setting, read with a default under the app data path, so
        ' Finally can restore it for the other tests.
        Dim strOld As String = VeltaLiaGlobals.Current.IniFile.ReadEntry("Cloud", "Folder", VeltaLiaGlobals.Current.AppDataPath(True) & "Box", False)
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "partstools box")
        Directory.CreateDirectory(strFolder)
        ' One share record, for file 2020 in project -20, which the files window lists as
        ' FileName/ProjectId.
        File.WriteAllText(Path.Combine(strFolder, "shares.xml"), "<ArrayOfBoxShare><BoxShare><ShareId>1</ShareId><FileId>2020</FileId><ProjectId>-20</ProjectId><FileName>partstools drawing.vsd</FileName></BoxShare></ArrayOfBoxShare>")
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Cloud", "Folder", strFolder)
        Try
            Dim listRead = RunHandler("mnuDeveloperDonBox_Click", Function(f) If(TypeOf f Is frmDonBoxFiles, String.Join(",", CType(f, frmDonBoxFiles).Files.Select(Function(c) c.FileName & "/" & c.ProjectId)), f.GetType.Name))
            Assert.Contains("partstools drawing.vsd/-20", listRead)
            ' The first node of the cloud objects test window counts the same shares, so one share
            ' reads 'Files (1)'.
            Assert.Contains("Files (1)", RunHandler("mnuDonTestCloudServerFunctions_Click", Function(f) If(TypeOf f Is frmDonCloudObjectsForServiceTest, CType(f, frmDonCloudObjectsForServiceTest).Objects.Nodes(0).Text, f.GetType.Name)))
        Finally
            VeltaLiaGlobals.Current.IniFile.WriteEntry("Cloud", "Folder", strOld)
        End Try
    End Sub

    <Fact>
    Public Sub ChangeServer_RefusesAMissingFolderAndKeepsTheSettings()
        ' The network root is read first, to show that a refused folder leaves it unchanged.
        Dim strRoot As String = VeltaLiaGlobals.Current.NetworkRootPath(False)
        Dim strText As String = S.OnUi(Function()
                                           Using f As New frmAdminChangeServerConfig
                                               ' The form's first direct TextBox is the folder
                                               ' field; it gets a path that does not exist.
                                               f.Controls.OfType(Of TextBox).First().Text = "/nonexistent/partstools"
                                               Return f.TestSettings()
                                           End Using
                                       End Function)
        ' TestSettings returns message text naming the rejected folder.
        Assert.Contains("/nonexistent/partstools", strText)
        Assert.Equal(strRoot, VeltaLiaGlobals.Current.NetworkRootPath(False))
    End Sub
End Class
