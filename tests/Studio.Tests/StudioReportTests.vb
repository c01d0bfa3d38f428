Imports System.IO
Imports System.Windows.Forms
Imports Aldenor.Data
Imports Aldenor.Qt
Imports Aldenor.Qt.UI.Configuration
Imports Xunit

''' <summary>
''' Issue 18: the Studio's signature report, update check and server file sizes, from the started Studio; the windows a
''' job opens are closed and named (a message box is Mono's MessageBoxForm).
''' </summary>
<Collection("Studio")>
Public Class StudioReportTests

    Private ReadOnly S As StudioFixture

    Public Sub New(fixture As StudioFixture)
        S = fixture
    End Sub

    <Fact>
    Public Sub Tools_SignatureReportRunsOnTheProjectsSignatures()
        Dim conn As SwDbConnection = Aldenor.Qt.Server.VeltaLiaDatabase.GetConnection()
        Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(conn, "INSERT INTO VeltaLiaProjects (ProjectName) VALUES (?)", "Signatures18"))
        Dim strError As String = ""
        Dim intProjectId As Integer = conn.ExecuteScalarInteger("SELECT MAX(ProjectId) FROM VeltaLiaProjects", strError)
        Assert.Equal("", VeltaLiaStudioSql.ExecuteNonQuery(conn, "INSERT INTO VeltaLiaSignatures (ProjectID, NodeID, SignUserID, SignDate, SignComment) VALUES (?, ?, ?, ?, ?)", intProjectId, 1, 1, Now, "Checked 18"))
        Dim strTemplate As String = VeltaLiaGlobals.Current.ReportsPath(True) & "Admin/Signatures.xls"
        Directory.CreateDirectory(Path.GetDirectoryName(strTemplate))
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(StudioReportTests).Assembly.Location), "Reports/Admin/Signatures.xls"), strTemplate, True)
        VeltaLiaGlobals.Current.CurrentProject = New Aldenor.Qt.Node.Projects.VeltaLiaProject With {.ProjectID = intProjectId}
        Try
            Assert.DoesNotContain("MessageBoxForm", S.Click("mnuToolsReportsSignatures"))
        Finally
            VeltaLiaGlobals.Current.CurrentProject = Nothing
            VeltaLiaStudioSql.ExecuteNonQuery(conn, "DELETE FROM VeltaLiaSignatures WHERE ProjectID = ?", intProjectId)
            VeltaLiaStudioSql.ExecuteNonQuery(conn, "DELETE FROM VeltaLiaProjects WHERE ProjectId = ?", intProjectId)
        End Try
    End Sub

    <Fact>
    Public Sub Tools_CheckForUpdatesFindsTheSetupPublishedInTheNetworkFolder()
        Dim strFolder As String = VeltaLiaGlobals.Current.NetworkSystemConfigPath(True)
        Directory.CreateDirectory(strFolder)
        File.WriteAllText(strFolder & "Aldenor Studio Setup_v9.18.0.msi", "setup 18")
        Try
            Dim listOpened As List(Of String) = S.Click("mnuToolsCheckForUpdates")
            Assert.Contains("VeltaLiaFormApplicationUpdater", listOpened)
            Assert.Equal("setup 18", File.ReadAllText(Path.Combine(Aldenor.IO.SwFile.ApplicationPath, "Temp", "Aldenor Studio Setup_v9.18.0.msi")))
        Finally
            File.Delete(strFolder & "Aldenor Studio Setup_v9.18.0.msi")
        End Try
    End Sub

    <Fact>
    Public Sub ServerConfiguration_CalculateFileSizeShowsTheProjectsSizes()
        Dim listOpened As List(Of String) = S.OnUi(Function()
                                                       Dim form As New VeltaLiaFormServerConfiguration()
                                                       form.Initialize(False)
                                                       form.Show()
                                                       Try
                                                           Return ClosingNewWindows(Sub() CType(form.Controls.Find("btnCalculateFileSize", True)(0), Button).PerformClick())
                                                       Finally
                                                           form.Close()
                                                       End Try
                                                   End Function)
        Assert.Equal({"VeltaLiaFormServerFileSize"}, listOpened)
    End Sub

    ''' <summary>Runs act on the UI thread, closing each window it opens; returns their type names.</summary>
    Private Shared Function ClosingNewWindows(act As Action) As List(Of String)
        Dim listBefore As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList()
        Dim listOpened As New List(Of String)
        Using tmr As New Timer With {.Interval = 500}
            AddHandler tmr.Tick, Sub()
                                     For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) Not listBefore.Contains(x) AndAlso x.Visible).ToList()
                                         listOpened.Add(f.GetType().Name)
                                         f.Close()
                                     Next
                                 End Sub
            tmr.Start()
            act()
        End Using
        Return listOpened
    End Function
End Class
