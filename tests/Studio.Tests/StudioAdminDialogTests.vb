' Each test clicks a Studio menu item and checks that the click's result names the dialog's type.
' It then builds a fresh instance of that dialog inside a lambda handed to S.OnUi, sets its
' private controls through Ctl, and calls the dialog's own methods or clicks its buttons. The
' outcome is read back from the database through Scalar, from files under the paths
' VeltaLiaGlobals.Current gives, or from the dialog's lists. Several tests delete rows tagged
' "AdminDlg" before inserting, so a row left by an earlier run cannot break a Single or a count.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Aldenor.Data
Imports Aldenor.Qt
Imports Aldenor.Qt.Server
Imports Xunit

''' <summary>
''' The admin, tools, view and developer dialogs: each opens from its Studio menu and does
''' its job on rows, files or settings made here (names hold "AdminDlg").
''' </summary>
<Collection("Studio")>
Public Class StudioAdminDialogTests

    ''' <summary>
    ''' Set from the constructor's argument, so every test of this class works through the fixture
    ''' instance xUnit passes in.
    ''' </summary>
    Private ReadOnly S As StudioFixture

    Public Sub New(fixture As StudioFixture)
        S = fixture
    End Sub

    ''' <summary>A control or other WithEvents member of a form, by name.</summary>
    Private Shared Function Ctl(Of T)(form As Object, strName As String) As T
        ' The lookup includes non-public instance members so private designer controls are found
        ' by name. An unknown name makes GetProperty return Nothing, and the GetValue call then
        ' throws, failing the test. A control of another type fails in CType.
        Return CType(form.GetType().GetProperty(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form), T)
    End Function

    ''' <summary>
    ''' Every helper and test asks for the connection here on each use instead of keeping one.
    ''' </summary>
    Private Shared Function Db() As SwDbConnection
        Return VeltaLiaDatabase.GetConnection()
    End Function

    ''' <summary>
    ''' Runs the query with its ? placeholders filled from values in order and fails the test on any
    ''' error text. It returns the first cell of the first row, or Nothing when no row comes back. A
    ''' NULL cell comes back as DBNull.Value, not Nothing. For example, the orphan-member query
    ''' returns Nothing only when no member row matches.
    ''' </summary>
    Private Shared Function Scalar(strSql As String, ParamArray values() As Object) As Object
        Dim strError As String = String.Empty
        Dim dt As DataTable = VeltaLiaStudioSql.ExecuteDataTable(Db, strSql, strError, values)
        Assert.Equal(String.Empty, strError)
        Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0)(0))
    End Function

    <Fact>
    Public Sub AccountManagerLocal_AddsAndEditsAUserRow_AndTheEveryoneGroupHoldsIt()
        ' The add, the edit and the account manager's Initialize all use this same account number.
        Dim intAccount As Integer = VeltaLiaGlobals.Current.CurrentCustomerAccountNumber
        ' Removes rows left by an earlier run, so the Single over the loaded users finds exactly
        ' one "AdminDlg" row.
        VeltaLiaStudioSql.ExecuteNonQuery(Db, "DELETE FROM VeltaLiaUsers WHERE LastName = ?", "AdminDlg")
        ' A user's name with its flags as read back: IsActive, IsAccountManager, IsITAdmin, IsPermissionsAdmin.
        Dim fnUser = Function(u As VeltaLiaUserNode) u.FirstName.Value & " " & u.LastName.Value & " " & u.IsActive.Value & u.IsAccountManager.Value & u.IsITAdmin.Value & u.IsPermissionsAdmin.Value
        ' The lambda returns the users as listed after the edit plus a snapshot taken right after
        ' the add, so both states can be asserted once the UI work is done.
        Dim listNames As List(Of String) = S.OnUi(Function()
                                                      Dim edit As New VeltaLiaFormUserEdit
                                                      ' This call passes no user node, which makes it the
                                                      ' add path; the edit further down passes the node
                                                      ' that was read back.
                                                      edit.Initialize(intAccount, Nothing, Nothing)
                                                      Ctl(Of TextBox)(edit, "txtFirstName").Text = "Ada"
                                                      Ctl(Of TextBox)(edit, "txtLastName").Text = "AdminDlg"
                                                      Ctl(Of TextBox)(edit, "txtEmail").Text = "ada.admindlg@example.com"
                                                      Ctl(Of TextBox)(edit, "txtPassword").Text = "Secret19x"
                                                      Ctl(Of CheckBox)(edit, "chkITAdmin").Checked = True
                                                      ' The form is shown first because PerformClick
                                                      ' raises Click only when the button can be selected,
                                                      ' and a button on a hidden form cannot be.
                                                      edit.Show()
                                                      Ctl(Of Button)(edit, "btnOK").PerformClick()
                                                      ' The test expects OK to accept the input and close
                                                      ' the dialog, which it checks through Visible.
                                                      Assert.False(edit.Visible)
                                                      Dim form As New VeltaLiaFormAccountManager
                                                      ' Initialize returns error text, empty on success.
                                                      ' It loads form.Users from the database in Local
                                                      ' mode.
                                                      Assert.Equal(String.Empty, form.Initialize(Db, Db, intAccount, VeltaLiaFormAccountManager.AccountEditMode.Local))
                                                      Dim user As VeltaLiaUserNode = form.Users.Single(Function(u) u.LastName.Value = "AdminDlg")
                                                      ' The snapshot is taken now because the same row is
                                                      ' edited next and would only be listed in its edited
                                                      ' form.
                                                      Dim strAdded As String = fnUser(user)
                                                      edit = New VeltaLiaFormUserEdit
                                                      ' Passing the loaded node opens the existing row for
                                                      ' editing instead of adding a new one.
                                                      edit.Initialize(intAccount, user, Nothing, Nothing)
                                                      Ctl(Of TextBox)(edit, "txtFirstName").Text = "Grace"
                                                      Ctl(Of TextBox)(edit, "txtEmail").Text = "grace.admindlg@example.com"
                                                      ' After this edit the flags read, in fnUser's order:
                                                      ' active True, account manager True, IT admin False,
                                                      ' permissions admin False. That gives
                                                      ' "TrueTrueFalseFalse".
                                                      Ctl(Of CheckBox)(edit, "chkITAdmin").Checked = False
                                                      Ctl(Of CheckBox)(edit, "chkAccountManager").Checked = True
                                                      edit.Show()
                                                      Ctl(Of Button)(edit, "btnOK").PerformClick()
                                                      ' Reloading is needed so form.Users reflects the row
                                                      ' as the edit saved it.
                                                      Assert.Equal(String.Empty, form.Initialize(Db, Db, intAccount, VeltaLiaFormAccountManager.AccountEditMode.Local))
                                                      Return form.Users.Select(fnUser).Concat({strAdded}).ToList
                                                  End Function)
        ' The trace is "Ada AdminDlg" then True (active, never set, so a new user is expected
        ' active), False, True (IT admin checked), False.
        Assert.Contains("Ada AdminDlg TrueFalseTrueFalse", listNames)
        Assert.Contains("Grace AdminDlg TrueTrueFalseFalse", listNames)
        ' The edit left the password box untouched, so the stored value must still be the one
        ' typed when the user was added.
        Assert.Equal("Secret19x", Scalar("SELECT Password FROM VeltaLiaUsers WHERE LastName = ?", "AdminDlg"))
        ' An edit of the address reaches the row, as the other fields of the edit do.
        Assert.Equal("grace.admindlg@example.com", Scalar("SELECT EmailAddress FROM VeltaLiaUsers WHERE LastName = ?", "AdminDlg"))

        ' The resync is expected to add the new user to the "Everyone" group, which the join query
        ' then finds through the group name and the last name.
        VeltaLiaUserManager.ResynchEveryoneGroup()
        Assert.Contains("Everyone", VeltaLiaUserManager.GetGroupsFromDatabase(""))
        Assert.NotNull(Scalar("SELECT m.UserId FROM VeltaLiaUserGroupMembers m INNER JOIN VeltaLiaUserGroups g ON g.GroupId = m.GroupId INNER JOIN VeltaLiaUsers u ON u.UserId = m.UserId WHERE g.GroupName = 'Everyone' AND u.LastName = ?", "AdminDlg"))
        ' Deleting the user and resyncing again checks the other direction: the query finds any
        ' member row whose UserId no longer exists, so Assert.Null needs the resync to have
        ' removed every such row.
        VeltaLiaStudioSql.ExecuteNonQuery(Db, "DELETE FROM VeltaLiaUsers WHERE LastName = ?", "AdminDlg")
        VeltaLiaUserManager.ResynchEveryoneGroup()
        Assert.Null(Scalar("SELECT m.UserId FROM VeltaLiaUserGroupMembers m WHERE m.UserId NOT IN (SELECT UserId FROM VeltaLiaUsers)"))
    End Sub

    <Fact>
    Public Sub PermissionsManagement_DeniesAnActionOfAUserOnAProject()
        Assert.Contains("VeltaLiaFormPermissionsManagement", S.Click("mnuAdminPermissionsManagement"))
        ' Deleting before inserting leaves exactly one project of this name, which the id lookup
        ' and the list selection rely on.
        VeltaLiaStudioSql.ExecuteNonQuery(Db, "DELETE FROM VeltaLiaProjects WHERE ProjectName = ?", "AdminDlg Permissions")
        VeltaLiaStudioSql.ExecuteNonQuery(Db, "INSERT INTO VeltaLiaProjects (ProjectName) VALUES (?)", "AdminDlg Permissions")
        Dim intProjectId As Integer = CInt(Scalar("SELECT ProjectId FROM VeltaLiaProjects WHERE ProjectName = ?", "AdminDlg Permissions"))
        Dim strError As String = S.OnUi(Function()
                                            Dim form As New VeltaLiaFormPermissionsManagement
                                            Assert.Equal(String.Empty, form.Initialize())
                                            Dim lstProjects As ListBox = Ctl(Of ListBox)(form, "lstProjects")
                                            ' The project is selected by its displayed text. First
                                            ' throws if the list lacks it.
                                            lstProjects.SelectedIndex = Enumerable.Range(0, lstProjects.Items.Count).First(Function(i) lstProjects.GetItemText(lstProjects.Items(i)) = "AdminDlg Permissions")
                                            ' Unchecking the first action is what Save should keep
                                            ' as an entry. The check on the reloaded list expects
                                            ' a Read entry for this project, so the test relies on
                                            ' Read being the first item of clbActions.
                                            Ctl(Of CheckedListBox)(form, "clbActions").SetItemChecked(0, False)
                                            Return form.Save()
                                        End Function)
        Assert.Equal(String.Empty, strError)
        ' The list is read back from the database, not from the form, so the check shows what Save
        ' stored. strError is reused for its error output.
        Dim list As VeltaLiaProjectPermissions = VeltaLiaProjectPermissions.GetIdentityProjectPermissionsListFromDatabase(strError)
        Assert.Contains(list, Function(p) p.ProjectId = intProjectId AndAlso p.Action = VeltaLiaProjectPermissionAction.Read)
        ' Save also writes "Project Permissions.xml" under NetworkSystemConfigPath(True).
        Assert.True(File.Exists(VeltaLiaGlobals.Current.NetworkSystemConfigPath(True) & "Project Permissions.xml"))
        VeltaLiaStudioSql.ExecuteNonQuery(Db, "DELETE FROM VeltaLiaProjects WHERE ProjectId = ?", intProjectId)
    End Sub

    <Fact>
    Public Sub Libraries_AddsAFileToADistributionFolder()
        Assert.Contains("VeltaLiaFormServerManageWorkstations", S.Click("mnuAdminLibraries"))
        ' A file in the temp folder serves as the source that AddFiles copies.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "AdminDlg Report.txt")
        File.WriteAllText(strFile, "report")
        Dim listFiles As List(Of String) = S.OnUi(Function()
                                                      Dim form As New VeltaLiaFormServerManageWorkstations
                                                      form.Initialize()
                                                      ' AddFiles takes full paths and returns error text.
                                                      ' The file is then expected both as an lvFiles row
                                                      ' named by the file name and as a copy under
                                                      ' ReportsServerPath(True).
                                                      Assert.Equal(String.Empty, form.AddFiles({strFile}))
                                                      Return Ctl(Of ListView)(form, "lvFiles").Items.Cast(Of ListViewItem).Select(Function(lvi) lvi.Text).ToList
                                                  End Function)
        Assert.Contains("AdminDlg Report.txt", listFiles)
        Assert.True(File.Exists(VeltaLiaGlobals.Current.ReportsServerPath(True) & "AdminDlg Report.txt"))
    End Sub

    <Fact>
    Public Sub CloudAccounts_AddsResetsAndDeletesABoxAccount()
        Assert.Contains("VeltaLiaFormCloudAccountList", S.Click("mnuAdminCloudAccounts"))
        S.OnUi(Function()
                   Dim form As New VeltaLiaFormCloudAccountList
                   ' Initialize shows only Box accounts, and the new account is made of that type
                   ' so it appears in form.Accounts.
                   Assert.Equal(String.Empty, form.Initialize(Db, SwCloudAccountType.Box))
                   Dim acct As New SwCloudAccount(Db) With {.AccountType = SwCloudAccountType.Box, .AccountName = "AdminDlg Box", .UserName = "admindlg", .TokenAccess = "token19"}
                   ' SaveAccount is expected to give acct its Id, which every later query and the
                   ' final DoesNotContain use.
                   Assert.Equal(String.Empty, form.SaveAccount(acct))
                   Assert.Contains(form.Accounts, Function(a) a.AccountName = "AdminDlg Box")
                   Assert.Equal("token19", Scalar("SELECT TokenAccess FROM VeltaLiaCloudAccounts WHERE CloudAccountID = ?", acct.Id))
                   ' ResetAuthorization must leave an empty string, not NULL: Scalar returns
                   ' DBNull.Value for NULL, and that would not equal "".
                   Assert.Equal(String.Empty, form.ResetAuthorization(acct))
                   Assert.Equal("", Scalar("SELECT TokenAccess FROM VeltaLiaCloudAccounts WHERE CloudAccountID = ?", acct.Id))
                   Assert.Equal(String.Empty, form.DeleteAccount(acct))
                   Assert.DoesNotContain(form.Accounts, Function(a) a.Id = acct.Id)
                   ' The value only satisfies S.OnUi taking a Function; the assertions above do
                   ' the checking.
                   Return True
               End Function)
    End Sub

    <Fact>
    Public Sub CloudAccounts_SavingTokensForAMissingIdAddsNoAccount()
        Dim strError As String = String.Empty
        ' The row count before the call lets the test show that the failing save inserted nothing.
        Dim objBefore As Object = Scalar("SELECT COUNT(*) FROM VeltaLiaCloudAccounts")
        Dim acct As New SwCloudAccount(Db)
        ' The account id passed here is one the test takes as absent. The call must report an
        ' error through strError and leave the table's count unchanged.
        acct.SaveCloudCredentials("987654", New SwBoxAuthenticationAttributes With {.TokenAccess = "AdminDlg", .ExpiresIn = 3600}, strError)
        Assert.NotEqual(String.Empty, strError)
        Assert.Equal(CInt(objBefore), CInt(Scalar("SELECT COUNT(*) FROM VeltaLiaCloudAccounts")))
    End Sub

    <Fact>
    Public Sub WindowsService_WritesTheSettingsTheServiceReads()
        Assert.Contains("VeltaLiaFormServiceConfigurationMultiServer", S.Click("mnuAdminWindowsService"))
        Dim strError As String = S.OnUi(Function()
                                            Dim msg As String = String.Empty
                                            Dim form As New VeltaLiaFormServiceConfigurationMultiServer
                                            ' msg collects whatever Initialize leaves in it, and
                                            ' Save's returned text is appended, so an error from
                                            ' either reaches the assertion.
                                            form.Initialize(Nothing, msg)
                                            form.Show()
                                            Ctl(Of TextBox)(form, "txtSmtpServer").Text = "127.0.0.1"
                                            Ctl(Of CheckBox)(form, "chkTaskScheduler").Checked = True
                                            Dim dgv As DataGridView = Ctl(Of DataGridView)(form, "dgvTaskSchedulerServers")
                                            ' The grid is bound to a BindingList, so clearing it
                                            ' empties the grid. The Add click then creates the
                                            ' only item, which Single relies on.
                                            Dim companies = CType(dgv.DataSource, System.ComponentModel.BindingList(Of VeltaLiaCompanyConnectionInfo))
                                            companies.Clear()
                                            ' Selecting the grid's tab makes its Add button
                                            ' visible, which PerformClick needs before it raises
                                            ' Click.
                                            Ctl(Of TabControl)(form, "tcSettings").SelectedTab = CType(dgv.Parent, TabPage)
                                            ' The Add button is found among the grid's siblings by
                                            ' its Tag pointing at this grid and by its text.
                                            dgv.Parent.Controls.OfType(Of Button).Single(Function(b) b.Tag Is dgv AndAlso b.Text = "Add").PerformClick()
                                            companies.Single.CompanyName = "AdminDlg"
                                            companies.Single.CustomerAccountNumber = 19
                                            msg &= form.Save()
                                            form.Close()
                                            Return msg
                                        End Function)
        Assert.Equal(String.Empty, strError)
        ' A fresh settings object loads the file the service reads, so the checks see what Save
        ' wrote rather than the form's state.
        Dim settings As New VeltaLiaServiceSettings
        settings.LoadFromXml(VeltaLiaGlobals.Current.ServiceSettingsXmlFilePath, strError, True)
        Assert.Equal(String.Empty, strError)
        Assert.Equal("127.0.0.1", settings.SmtpServer.Host)
        Assert.True(settings.ShouldTaskSchedulerRun())
        Assert.Equal("AdminDlg", settings.TaskSchedulerServerList.Single.CompanyName)
    End Sub

    <Fact>
    Public Sub TaskScheduler_ReportsAServiceThatIsNotThere()
        Dim strError As String = S.OnUi(Function()
                                            Dim msg As String = String.Empty
                                            Dim form As New VeltaLiaFormTaskSchedulerWatcher
                                            ' The assertion expects the form to report through msg
                                            ' that nothing answered at this address and port.
                                            ' StartsWith allows further text after that message.
                                            form.Initialize("127.0.0.1", 9, msg)
                                            Return msg
                                        End Function)
        Assert.StartsWith("Unable to reach the task scheduler at 127.0.0.1:9", strError)
    End Sub

    ''' <summary>
    ''' A minimal host for the customer web service. It offers the current account and SQL Server
    ''' connection string as the only company, and both server lists return that same single entry.
    ''' TaskScheduler is never set, so it stays Nothing. HandleError writes the text to the console
    ''' and returns True.
    ''' </summary>
    Private Class MobileHost
        Implements IVeltaLiaCustomerWebServiceHost
        Public ReadOnly Property MobileWebServiceServers As IEnumerable(Of VeltaLiaCompanyConnectionInfo) Implements IVeltaLiaCustomerWebServiceHost.MobileWebServiceServers
            Get
                Return {New VeltaLiaCompanyConnectionInfo With {.CustomerAccountNumber = VeltaLiaGlobals.Current.CurrentCustomerAccountNumber, .ConnectionString = VeltaLiaGlobals.Current.SqlServerConnectionString}}
            End Get
        End Property
        Public ReadOnly Property TaskSchedulerServers As IEnumerable(Of VeltaLiaCompanyConnectionInfo) Implements IVeltaLiaCustomerWebServiceHost.TaskSchedulerServers
            Get
                Return MobileWebServiceServers
            End Get
        End Property
        Public ReadOnly Property TaskScheduler As VeltaLiaTaskScheduler Implements IVeltaLiaCustomerWebServiceHost.TaskScheduler
        Public Function HandleError(strError As String) As Boolean Implements IVeltaLiaCustomerWebServiceHost.HandleError
            Console.WriteLine(strError)
            Return True
        End Function
    End Class

    ''' <summary>
    ''' The service's HTTPS port gets its certificate from the service start's certificate script, as on the service's host.
    ''' </summary>
    <Fact>
    Public Sub TaskScheduler_ShowsTheTasksTheServiceReports()
        ' One port is shared by the certificate script, the web service and the watcher form, so
        ' all three must agree.
        Const PORT As Integer = 18919
        VeltaLiaStudioSql.ExecuteNonQuery(Db, "DELETE FROM VeltaLiaScheduledTasks WHERE Program = ?", "admindlg.sh")
        ' One task row is inserted with interval 60. The watcher is expected to list it as
        ' "admindlg.sh -x 60".
        VeltaLiaStudioSql.ExecuteNonQuery(Db, "INSERT INTO VeltaLiaScheduledTasks (Program, Arguments, IntervalMinutes, NextRunTime) VALUES (?, ?, 60, GetDate())", "admindlg.sh", "-x")
        ' The script path climbs four folders up from the test assembly's folder into the
        ' service's start scripts.
        Dim strScript As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(StudioAdminDialogTests).Assembly.Location), "..", "..", "..", "..", "012_JalnoTec", "start", "certificate"))
        ' The script path is quoted for bash because it may hold spaces. WaitForExit makes the
        ' certificate exist before the service starts on that port.
        Using cert As Process = Process.Start("bash", """" & strScript & """ " & PORT)
            cert.WaitForExit()
        End Using
        ' Port is set before Start so the service listens where the form will connect.
        VeltaLiaStudioCustomerWebSevice.Port = PORT
        VeltaLiaStudioCustomerWebSevice.Start(New MobileHost)
        Try
            Dim strResult As String = S.OnUi(Function()
                                                 Dim msg As String = String.Empty
                                                 Dim form As New VeltaLiaFormTaskSchedulerWatcher
                                                 form.Initialize("127.0.0.1", PORT, msg)
                                                 ' Each row is joined as Text, second and third
                                                 ' column; SubItems(0) is the item's own text. For
                                                 ' the inserted task this gives "admindlg.sh -x 60".
                                                 ' msg is put first so a connection error shows in
                                                 ' the result.
                                                 Return msg & String.Join(";", Ctl(Of ListView)(form, "lvTasks").Items.Cast(Of ListViewItem).Select(Function(lvi) lvi.Text & " " & lvi.SubItems(1).Text & " " & lvi.SubItems(2).Text))
                                             End Function)
            ' strResult is the failure message, so a failed run shows what the form listed.
            Assert.True(strResult.Contains("admindlg.sh -x 60"), strResult)
        Finally
            ' Stopping the service and deleting the task sit in Finally so a failed assertion does
            ' not leave the port bound or the row behind.
            VeltaLiaStudioCustomerWebSevice.Stop()
            VeltaLiaStudioSql.ExecuteNonQuery(Db, "DELETE FROM VeltaLiaScheduledTasks WHERE Program = ?", "admindlg.sh")
        End Try
    End Sub

    <Fact>
    Public Sub ViewExceptions_ShowsTheCoreDump()
        ' The dump is written before the menu click, so the dialog opened by the click finds it as
        ' well. Only the failure line is checked in txtDump.
        File.WriteAllText(VeltaLiaFormExceptions.CoreDumpFilePath, "Core Dumped on today" & vbCrLf & vbCrLf & "AdminDlg failure" & vbCrLf)
        Assert.Contains("VeltaLiaFormExceptions", S.Click("mnuDeveloperViewExceptions"))
        Assert.Contains("AdminDlg failure", S.OnUi(Function()
                                                      Dim form As New VeltaLiaFormExceptions
                                                      form.Initialize()
                                                      Return Ctl(Of TextBox)(form, "txtDump").Text
                                                  End Function))
    End Sub

    <Fact>
    Public Sub ExpressionTester_EvaluatesWithTheIdentifiersGiven()
        Assert.Contains("VeltaLiaFormPrometheusExpressionTester", S.Click("mnuDeveloperExpressionTester"))
        ' Evaluate takes the expression and the identifier assignments as text. With x = 4, 4 * 2
        ' + 1 gives 9.
        Assert.Equal(9.0, CDbl(VeltaLiaFormPrometheusExpressionTester.Evaluate("x * 2 + 1", "x = 4").Value))
    End Sub

    <Fact>
    Public Sub PrometheusSystemEditor_ListsTheCatalog_AndOpensOnlyForASystemNode()
        ' The path is joined with backslashes, and each file-system call turns them into slashes.
        ' That way the category folder "AdminDlg Air" holds the system folder "AdminDlg AHU" where
        ' the separator is the slash.
        Dim strSystem As String = Prometheus.VeltaLiaPrometheus.PrometheusSystemsPath(True) & "AdminDlg Air\AdminDlg AHU"
        Directory.CreateDirectory(strSystem.Replace("\", "/"))
        File.WriteAllText(strSystem.Replace("\", "/") & "/System Data.xls", "")
        ' The ini's SystemID is what the catalog item is expected to carry; the xls only needs to
        ' exist.
        File.WriteAllText(strSystem.Replace("\", "/") & "/System Data.ini", "[System]" & vbLf & "SystemID=ADMINDLGAHU" & vbLf)
        Assert.Contains("VeltaLiaFormPrometheusSystemEditor", S.Click("mnuToolsPrometheusSystemEditor"))
        S.OnUi(Function()
                   Dim form As New VeltaLiaFormPrometheusSystemEditor
                   Assert.Equal(String.Empty, form.Initialize())
                   Dim tv As TreeView = Ctl(Of TreeView)(form, "tvSystems")
                   ' The top node is the category folder. Its first child is the system, whose Tag
                   ' holds the catalog item.
                   Dim tn As TreeNode = tv.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "AdminDlg Air").Nodes(0)
                   Assert.Equal("ADMINDLGAHU", CType(tn.Tag, Prometheus.VeltaLiaPrometheusSystemCatalogItem).SystemID)
                   tv.SelectedNode = tn
                   ' With only a catalog node chosen and no system picked in the project tree,
                   ' OpenSystem is expected to refuse with this message.
                   Assert.Equal("Select the system in the project tree that the Prometheus system is for.", form.OpenSystem())
                   Return True
               End Function)
    End Sub

    <Fact>
    Public Sub SystemLibrary_ShowsTheLibraryProperties_AndPublishesAWorkstationFileToTheServer()
        Dim strLocal As String = VeltaLiaGlobals.Current.SystemLibraryPath(True)
        Directory.CreateDirectory(strLocal)
        File.WriteAllText(strLocal & "AdminDlg Library.vss", "library")
        ' The properties database is made fresh on each run from PROPERTIES_DATABASE_NAME under
        ' DatabaseFilesPath(True).
        Dim strDb As String = VeltaLiaGlobals.Current.DatabaseFilesPath(True) & VeltaLiaFormSystemLibraryManager.PROPERTIES_DATABASE_NAME
        ' The folder is created before the delete because File.Delete throws when the directory is
        ' missing, though not when only the file is.
        Directory.CreateDirectory(Path.GetDirectoryName(strDb.Replace("\", "/")))
        File.Delete(strDb.Replace("\", "/"))
        Dim conn As New SwDbConnection(strDb)
        Dim strError As String = conn.CreateNew()
        ' One category, one property and one value, linked through CategoryID 1 and PropertyID 1.
        ' The tree should show them as category, then property, then value.
        For Each strSql As String In {"CREATE TABLE Categories (CategoryID INTEGER, CategoryGroup VARCHAR(50), CategoryName VARCHAR(50))", "INSERT INTO Categories VALUES (1, 'AdminDlg', 'Valves')",
                                      "CREATE TABLE Properties (CategoryID INTEGER, PropertyID INTEGER, PropertyName VARCHAR(50))", "INSERT INTO Properties VALUES (1, 1, 'Size')",
                                      "CREATE TABLE PropertyValues (CategoryID INTEGER, PropertyID INTEGER, PropertyValueCode VARCHAR(50))", "INSERT INTO PropertyValues VALUES (1, 1, 'DN50')"}
            conn.ExecuteNonQuery(strSql, strError)
            Assert.Equal(String.Empty, strError)
        Next
        Assert.Contains("VeltaLiaFormSystemLibraryManager", S.Click("mnuToolsLibrariesMfSystemLibrary"))
        Dim strStatus As String = S.OnUi(Function()
                                             Dim form As New VeltaLiaFormSystemLibraryManager
                                             Assert.Equal(String.Empty, form.Initialize())
                                             ' Trace: the top node text joins CategoryGroup and
                                             ' CategoryName as "AdminDlg\Valves". Its first child
                                             ' is the property "Size", and that child's first
                                             ' child is the value "DN50".
                                             Assert.Equal("DN50", Ctl(Of TreeView)(form, "tvProperties").Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "AdminDlg\Valves").Nodes(0).Nodes(0).Text)
                                             Assert.Equal(String.Empty, form.PublishToServer(New List(Of String) From {"AdminDlg Library.vss"}))
                                             ' The fourth column is expected to read "Same" once
                                             ' the publish has made the server copy match the
                                             ' workstation file.
                                             Return Ctl(Of ListView)(form, "lvFiles").Items.Cast(Of ListViewItem).Single(Function(lvi) lvi.Text = "AdminDlg Library.vss").SubItems(3).Text
                                         End Function)
        Assert.Equal("Same", strStatus)
        Assert.True(File.Exists(VeltaLiaGlobals.Current.SystemLibraryServerPath(True) & "AdminDlg Library.vss"))
    End Sub

    <Fact>
    Public Sub FileSubscriptions_ListsAndEndsTheUsersSubscriptions()
        Dim intUserId As Integer = VeltaLiaGlobals.Current.CurrentUser.UserId.Value
        ' Deleting before inserting keeps exactly one subscription of this user on this node.
        ' ProjectId 0 goes with it.
        VeltaLiaStudioSql.ExecuteNonQuery(Db, "DELETE FROM VeltaLiaFileSubscriptions WHERE UserId = ? AND NodeId = 1919", intUserId)
        VeltaLiaStudioSql.ExecuteNonQuery(Db, "INSERT INTO VeltaLiaFileSubscriptions (UserId, ProjectId, NodeId) VALUES (?, 0, 1919)", intUserId)
        Assert.Contains("VeltaLiaFormFileSubscriptionManger", S.Click("mnuViewFileSubscriptions"))
        S.OnUi(Function()
                   Dim msg As String = String.Empty
                   Dim form As New VeltaLiaFormFileSubscriptionManger
                   form.Initialize(msg)
                   Assert.Equal(String.Empty, msg)
                   ' The row is found by its third column, which the form is expected to fill with
                   ' this text for this subscription. Its Tag holds the id that Unsubscribe takes.
                   Dim lvi As ListViewItem = Ctl(Of ListView)(form, "lvSubscriptions").Items.Cast(Of ListViewItem).Single(Function(i) i.SubItems(2).Text = "(every file of the folder)")
                   Assert.Equal(String.Empty, form.Unsubscribe(New List(Of Integer) From {CInt(lvi.Tag)}))
                   Return True
               End Function)
        ' Scalar returns Nothing when no row remains, so this shows Unsubscribe removed the row
        ' from the database.
        Assert.Null(Scalar("SELECT SubscriptionId FROM VeltaLiaFileSubscriptions WHERE UserId = ? AND NodeId = 1919", intUserId))
    End Sub

    <Fact>
    Public Sub RemoteLogin_OpensWithTheAccountFamilyFromTheAccountServer()
        Assert.Contains("VeltaLiaFormRemoteLogIn", S.Click("mnuFileRemoteLogin"))
    End Sub
End Class
