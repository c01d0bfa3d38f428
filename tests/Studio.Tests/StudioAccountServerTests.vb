' Runs account-server tests against a separate server process fed from a generated data file. The
' constructor writes the offices and accounts as a DataSet XML in a fresh temp folder, starts the
' server with mono on port 8719, waits for its first output line, and points the ini's SwtServer
' Url at it; Dispose kills the process and writes back the Url read before the change. The tests
' drive forms on the UI thread through the fixture's OnUi, read their controls by reflection
' through Ctl, and answer the user dialog through DuringUserEdit.
Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Aldenor.Data
Imports Aldenor.Qt
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.SwtServer
Imports Xunit

''' <summary>
''' Users and Licenses in Network mode and File - Remote Login's account list against the account-server stand-in
''' (stubs/SwtServer). The stand-in is given two offices of account 1919 and the accounts of family 19
''' (this Studio's own among them) and one of another family, as its data file.
''' </summary>
<Collection("Studio")>
Public Class StudioAccountServerTests
    Implements IDisposable

    Private Const Account As Integer = 1919
    Private ReadOnly S As StudioFixture
    Private ReadOnly mvarServer As Process
    ''' <summary>
    ''' Field initializers run before the constructor body, so this holds the Url from before it is
    ''' rewritten.
    ''' </summary>
    Private ReadOnly mvarUrl As String = VeltaLiaGlobals.Current.IniFile.ReadEntry("SwtServer", "Url", "", False)

    Public Sub New(fixture As StudioFixture)
        S = fixture
        ' xUnit builds a new instance per test, so each test gets its own data folder and server
        ' process.
        Dim strData As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "swt19-" & Guid.NewGuid.ToString("N"))).FullName
        Dim ds As New DataSet("SwtServer")
        Dim dtOffices As DataTable = ds.Tables.Add("Offices")
        Dim dtAccounts As DataTable = ds.Tables.Add("CustomerAccounts")
        For Each strColumn As String In {"CustomerOfficeId", "OfficeName", "CustomerAccountNumber"}
            dtOffices.Columns.Add(strColumn, GetType(String))
        Next
        For Each strColumn As String In {"CustomerAccountNumber", "CompanyName", "AccountFamilyNumber"}
            dtAccounts.Columns.Add(strColumn, GetType(String))
        Next
        dtOffices.Rows.Add("1", "Main 19", Account.ToString)
        ' Office ids 1 and 2 in this order; the user edit later picks index 1 and expects Branch
        ' 19 with id 2.
        dtOffices.Rows.Add("2", "Branch 19", Account.ToString)
        dtAccounts.Rows.Add(VeltaLiaGlobals.Current.CurrentCustomerAccountNumber.ToString, "Own 19", "19")
        dtAccounts.Rows.Add("1921", "Sister 19", "19")
        ' A different family number, so this account must stay out of the remote login list.
        dtAccounts.Rows.Add("1922", "Stranger 19", "77")
        ds.WriteXml(Path.Combine(strData, "SwtServer.xml"), XmlWriteMode.WriteSchema)
        ' Resolved four folders above the test assembly's folder, where the stubs folder is
        ' expected.
        Dim strExe As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(StudioAccountServerTests).Assembly.Location), "../../../../stubs/SwtServer/bin/Debug/SwtServer.exe"))
        ' Arguments are the quoted executable, port 8719 and the quoted data folder; output is
        ' redirected so the next line can wait on it.
        mvarServer = Process.Start(New ProcessStartInfo("mono", """" & strExe & """ 8719 """ & strData & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Blocks until the server writes its first line, taken as the sign it is listening.
        mvarServer.StandardOutput.ReadLine()
        ' Must use the same port as the server's start arguments.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("SwtServer", "Url", "http://127.0.0.1:8719/")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mvarServer.Kill()
        VeltaLiaGlobals.Current.IniFile.WriteEntry("SwtServer", "Url", mvarUrl)
    End Sub

    Private Shared Function Ctl(Of T)(form As Object, strName As String) As T
        ' Designer controls declared WithEvents are properties in VB, hence GetProperty; a wrong
        ' name makes GetProperty return Nothing and the call fail with NullReferenceException.
        Return CType(form.GetType().GetProperty(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(form), T)
    End Function

    ''' <summary>Runs act (on the UI thread); the user dialog it opens is filled by fill and saved with OK.</summary>
    Private Shared Sub DuringUserEdit(act As Action, fill As Action(Of VeltaLiaFormUserEdit))
        ' A Windows Forms timer ticks on the UI thread's message loop, which keeps running while
        ' act waits on the dialog.
        Dim tmr As New Timer With {.Interval = 200}
        AddHandler tmr.Tick, Sub()
                                 ' Until a visible edit dialog is open, the tick does nothing and
                                 ' waits for the next one.
                                 Dim edit As VeltaLiaFormUserEdit = Application.OpenForms.OfType(Of VeltaLiaFormUserEdit).FirstOrDefault(Function(f) f.Visible)
                                 If edit Is Nothing Then Exit Sub
                                 ' Stopped before fill so a slow fill cannot trigger a second run
                                 ' on the same dialog.
                                 tmr.Stop()
                                 fill(edit)
                                 Ctl(Of Button)(edit, "btnOK").PerformClick()
                             End Sub
        tmr.Start()
        Try
            act()
        Finally
            ' Disposed even when act throws, so no tick fires into later tests.
            tmr.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub UsersAndLicenses_NetworkMode_AddsAndUpdatesTheAccountServersUser_WithItsOffice_LicencesRefused()
        Assert.Equal({"VeltaLiaFormAccountManager"}, S.Click("mnuDeveloperBobSmartEdge"))
        Dim db As SwDbConnection = VeltaLiaDatabase.GetConnection()
        Dim listUsers As List(Of String) = S.OnUi(Function()
                                                      Dim form As New VeltaLiaFormAccountManager
                                                      ' An empty string means Initialize succeeded in
                                                      ' Network mode.
                                                      Assert.Equal(String.Empty, form.Initialize(db, db, Account, VeltaLiaFormAccountManager.AccountEditMode.Network))
                                                      form.Show()
                                                      Assert.Empty(form.Users)
                                                      DuringUserEdit(Sub() Ctl(Of Button)(form, "btnAddUser").PerformClick(),
                                                                     Sub(edit)
                                                                         Ctl(Of TextBox)(edit, "txtFirstName").Text = "Ada"
                                                                         Ctl(Of TextBox)(edit, "txtLastName").Text = "Swt19"
                                                                         Ctl(Of TextBox)(edit, "txtEmail").Text = "ada.swt19@example.com"
                                                                         Ctl(Of TextBox)(edit, "txtPassword").Text = "Secret19x"
                                                                         Ctl(Of ComboBox)(edit, "cbxOffice").SelectedIndex = 1
                                                                     End Sub)
                                                      ' Select the added user so Edit User opens it.
                                                      Ctl(Of ListView)(form, "lvUsers").Items(0).Selected = True
                                                      DuringUserEdit(Sub() Ctl(Of Button)(form, "btnEditUser").PerformClick(),
                                                                     Sub(edit)
                                                                         Assert.Equal("Branch 19", CType(Ctl(Of ComboBox)(edit, "cbxOffice").SelectedItem, VeltaLiaOfficeNode).OfficeName.Value)
                                                                         Ctl(Of TextBox)(edit, "txtFirstName").Text = "Grace"
                                                                         Ctl(Of CheckBox)(edit, "chkITAdmin").Checked = True
                                                                     End Sub)
                                                      ' Each user as first name, last name, office id and
                                                      ' IT admin flag.
                                                      Dim list As List(Of String) = form.Users.Select(Function(u) u.FirstName.Value & " " & u.LastName.Value & " " & u.CustomerOfficeId.Value & " " & u.IsITAdmin.Value).ToList
                                                      form.Close()
                                                      Return list
                                                  End Function)
        ' One entry only: the edit updated the added user rather than adding another, keeping
        ' office 2 and the last name.
        Assert.Equal({"Grace Swt19 2 True"}, listUsers)
        Dim strError As String = String.Empty
        ' Logging in with the new credentials shows the server stored the user with its password.
        Assert.Equal("ada.swt19@example.com", New VeltaLiaClientSwt().LoginUser("ada.swt19@example.com", "Secret19x", strError).EmailAddress.Value)
        ' The license accounts form's Initialize result must mention a refusal.
        Assert.Contains("refused", S.OnUi(Function() New VeltaLiaFormLicenseAccounts().Initialize(Account, False)))
    End Sub

    <Fact>
    Public Sub RemoteLogin_ListsTheOtherAccountsOfTheFamily_LogsInAndReturns()
        Dim strError As String = String.Empty
        Dim intFamily As Integer = VeltaLiaGlobals.Current.AccountFamilyNumber
        ' As Main does at the start: the family of the Studio's own account, from the account server.
        VeltaLiaGlobals.Current.AccountFamilyNumber = VeltaLiaClientSwt.GetAccountFamilyNumber(VeltaLiaGlobals.Current.CurrentCustomerAccountNumber, strError)
        Try
            Assert.Equal(19, VeltaLiaGlobals.Current.AccountFamilyNumber)
            Dim listSeen As List(Of String) = S.OnUi(Function()
                                                         Dim list As New List(Of String)
                                                         Dim form As New VeltaLiaFormRemoteLogIn
                                                         form.Initialize2()
                                                         form.Show()
                                                         Dim lv As ListView = Ctl(Of ListView)(form, "lvAccounts")
                                                         ' Each row as account number and company name.
                                                         list.AddRange(lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & " " & i.SubItems(1).Text))
                                                         lv.Items(0).Selected = True
                                                         Ctl(Of Button)(form, "btnLogIn").PerformClick()
                                                         ' After logging in, the current account and remote
                                                         ' name are those of the chosen account.
                                                         list.Add(VeltaLiaGlobals.Current.CurrentCustomerAccountNumber & " " & VeltaLiaGlobals.Current.RemoteCustomerName)
                                                         form = New VeltaLiaFormRemoteLogIn
                                                         form.Initialize2()
                                                         form.Show()
                                                         Ctl(Of Button)(form, "btnLogOut").PerformClick()
                                                         list.Add(VeltaLiaGlobals.Current.IsRemotelyLogin.ToString)
                                                         Return list
                                                     End Function)
            ' Only 1921 is offered: the own account and the account of family 77 are left out.
            Assert.Equal({"1921 Sister 19", "1921 Sister 19", "False"}, listSeen)
        Finally
            ' Reset even on failure, since these globals are shared by the other tests in the
            ' collection.
            VeltaLiaGlobals.Current.IsRemotelyLogin = False
            VeltaLiaGlobals.Current.AccountFamilyNumber = intFamily
        End Try
    End Sub
End Class
