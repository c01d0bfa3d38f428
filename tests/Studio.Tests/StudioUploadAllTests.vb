Imports System.IO
Imports System.Windows.Forms
Imports Aldenor.Applications.Studio
Imports Xunit

''' <summary>
''' The Open Project list's Upload All (issue 26) from the started Studio: a server project opened since its last upload
''' is marked and uploaded (the new version read back from the server rows and folder), one uploaded since is not.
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
    Public Sub OpenProjectList_UploadAllUploadsOnlyTheProjectOpenedSinceItsLastUpload()
        Dim strTag As String = "Try26 UpAll " & Now.Ticks
        NewServerProject(strTag & " same")
        Try_(Sub() S.Studio.CloseProject(True))
        Dim intId As Integer = NewServerProject(strTag & " changed")
        File.WriteAllText(RootFolder() & "all26.txt", "first")
        Menu("mnuFileUploadAllFiles_Click")
        CloseWithoutUpload()
        Threading.Thread.Sleep(2100)
        OnServerList(strTag & " changed", Sub(f) Raise(f, "lvlvServerProjects_DoubleClick"))
        File.WriteAllText(RootFolder() & "all26.txt", "second")
        File.SetLastWriteTime(RootFolder() & "all26.txt", Now.AddMinutes(1))
        CloseWithoutUpload()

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
        Assert.Equal({strTag & " changed:True", strTag & " same:False", "button:True"}, listUploaded)
        Assert.Contains("MessageBoxForm:Files from 1 project uploaded successfully.", listSeen)
        Dim strFileId As String = ServerValue("SELECT FileId FROM VeltaLiaFiles WHERE ProjectId = ? AND FileName = 'all26.txt'", intId)
        Assert.Equal("2", ServerValue("SELECT VersionNumber FROM VeltaLiaFiles WHERE FileId = ?", strFileId))
        Assert.Equal("second", File.ReadAllText(Aldenor.Qt.Server.VeltaLiaServerSynch.GetFilePath(CInt(strFileId))))
    End Sub
End Class
