Imports System.IO
Imports System.Windows.Forms
Imports Aldenor.Applications.Studio
Imports Xunit

''' <summary>
''' The Open Project list's Upload All from the started Studio: a server project opened since its last upload
''' is marked and uploaded without a question (the new version read back from the server rows and folder), one uploaded
''' since is not, and one whose file changed on the server too is skipped as one with conflicts.
''' </summary>
Partial Public Class StudioProjectTests

    ''' <summary>Closes the current project with the close dialog's upload and check-in both answered No.</summary>
    Private Sub CloseWithoutUpload()
        Try_(Sub() S.Studio.CloseProject(True),
             Function(f)
                 If Not TypeOf f Is frmCloseProjectOptions Then Return False
                 Field(Of RadioButton)(f, "optUploadNo").Checked = True
                 Field(Of RadioButton)(f, "optCheckInNo").Checked = True
                 Click(f, "btnOK")
                 Return True
             End Function)
    End Sub

    <Fact>
    Public Sub OpenProjectList_UploadAllUploadsOnlyTheProjectOpenedSinceItsLastUpload_AndSkipsOneWithConflicts()
        Dim strTag As String = "Test UpAll " & Now.Ticks
        NewServerProject(strTag & " same")
        Try_(Sub() S.Studio.CloseProject(True))
        For Each strKind As String In {" changed", " conflict"}
            Dim intId As Integer = NewServerProject(strTag & strKind)
            File.WriteAllText(RootFolder() & "all26.txt", "first")
            Menu("mnuFileUploadAllFiles_Click")
            CloseWithoutUpload()
            ' The conflict project's file is uploaded meanwhile from elsewhere (a newer server stamp).
            If strKind = " conflict" Then ServerValue("UPDATE VeltaLiaFiles SET LastUpdated = TIMESTAMPADD(MINUTE, 1, LastUpdated) WHERE ProjectId = ?", intId)
            Threading.Thread.Sleep(2100)
            OnServerList(strTag & strKind, Sub(f) Raise(f, "lvServerProjects_DoubleClick"))
            Menu("mnuFileRefreshIndexes_Click")
            File.WriteAllText(RootFolder() & "all26.txt", "second")
            File.SetLastWriteTime(RootFolder() & "all26.txt", Now.AddMinutes(1))
            CloseWithoutUpload()
        Next

        Dim listUploaded As New List(Of String)
        Dim listSeen As List(Of String) = Try_(Sub() Main().ShowOpenProjectList(False),
                                               Function(f)
                                                   If Not TypeOf f Is frmOpenProjectList Then Return False
                                                   Field(Of TextBox)(f, "txtFilterServerProjects").Text = strTag
                                                   listUploaded.AddRange(Field(Of ListView)(f, "lvServerProjects").Items.Cast(Of ListViewItem).Select(Function(li) li.Text & ":" & li.SubItems(3).Text.StartsWith("* ")))
                                                   listUploaded.Add("button:" & Field(Of Button)(f, "btnUploadAll").Enabled)
                                                   Raise(f, "btnUploadAll_Click")
                                                   Return False
                                               End Function)
        Assert.Equal({strTag & " changed:True", strTag & " conflict:True", strTag & " same:False", "button:True"}, listUploaded)
        ' Nothing asked; the project with conflicts is left to upload alone.
        Assert.DoesNotContain("VeltaLiaMessageCollectionViewer", listSeen, StringComparer.Ordinal)
        Assert.Contains("MessageBoxForm:Files from 1 project uploaded successfully." & vbCrLf & "You will need to upload 1 project individually to review potential conflicts.", listSeen)
        Dim fnFile = Function(strKind As String) ServerValue("SELECT FileId FROM VeltaLiaFiles f INNER JOIN VeltaLiaProjects p ON p.ProjectId = f.ProjectId WHERE p.ProjectName = ? AND f.FileName = 'all26.txt'", strTag & strKind)
        Assert.Equal("2", ServerValue("SELECT VersionNumber FROM VeltaLiaFiles WHERE FileId = ?", fnFile(" changed")))
        Assert.Equal("second", File.ReadAllText(Aldenor.Qt.Server.VeltaLiaServerSynch.GetFilePath(CInt(fnFile(" changed")))))
        Assert.Equal("first", File.ReadAllText(Aldenor.Qt.Server.VeltaLiaServerSynch.GetFilePath(CInt(fnFile(" conflict")))))
    End Sub
End Class
