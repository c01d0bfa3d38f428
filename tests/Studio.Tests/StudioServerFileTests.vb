' Drives the running Studio through its menu handlers and dialog callbacks to run server file
' jobs, then checks each outcome in the server tables over ODBC and in the server and local
' folders. NewServerProject is the common start: it makes a local Job project, adds it to the
' server, reopens it from the Open Project list, checks it out and returns the ProjectId that
' later queries filter on. DeletedServerFile builds on it to leave a file row in the Deleted
' state, which the recycle bin tests then open, restore or purge through InRecycleBin. Project
' names carry the tick count, so lookups by name pick this run's project.
Imports System.IO
Imports System.Windows.Forms
Imports Aldenor.Qt
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Applications.Studio
Imports Xunit

''' <summary>
''' Project jobs with files on the server, run from the started Studio on a server project made for the try:
''' upload of changed files, the recycle bin's deleted files and purged folders, the Open Project list's Clean Up and
''' server and local delete; each read back from the server rows and folder.
''' </summary>
Partial Public Class StudioProjectTests

    ''' <summary>A scalar of the server database, with the values bound to its "?" placeholders.</summary>
    Private Shared Function ServerValue(strSql As String, ParamArray values() As Object) As String
        ' The connection string is taken from the application's own server connection, so queries
        ' read the same database the Studio writes to.
        Using conn As New System.Data.Odbc.OdbcConnection(Aldenor.Qt.Server.VeltaLiaDatabase.GetConnection().ConnectionString)
            conn.Open()
            Dim cmd As New System.Data.Odbc.OdbcCommand(strSql, conn)
            For Each value As Object In values
                ' ODBC binds parameters by position to the "?" markers, so every parameter can
                ' share the name "p"; values must come in the order their markers appear in
                ' strSql.
                cmd.Parameters.AddWithValue("p", value)
            Next
            ' ExecuteScalar gives Nothing when no row comes back and DBNull for a NULL column;
            ' both end as "", which callers test for.
            Return If(cmd.ExecuteScalar(), "").ToString()
        End Using
    End Function

    ''' <summary>A new Job project added to the server, opened from the server list and checked out; its server id.</summary>
    Private Function NewServerProject(strName As String) As Integer
        ' The project is made locally first; the add-to-server menu then puts it in the server
        ' list that the next step searches.
        NewProject(strName, VeltaLiaProjectType.Job)
        Menu("mnuFileAddProjectServer_Click")
        ' The handler selects this project's row and double-clicks it, then confirms the options
        ' dialog that the open shows; First throws if no row carries the exact name.
        Dim listSeen As List(Of String) = Try_(Sub() Main().ShowOpenProjectList(False),
                                               Function(f)
                                                   If TypeOf f Is frmOpenProjectList Then
                                                       Field(Of ListView)(f, "lvServerProjects").Items.Cast(Of ListViewItem).First(Function(li) li.Text = strName).Selected = True
                                                       Raise(f, "lvServerProjects_DoubleClick")
                                                       Return True
                                                   ElseIf TypeOf f Is frmOpenProjectOptions Then
                                                       Click(f, "btnOpenProject")
                                                       Return True
                                                   End If
                                                   Return False
                                               End Function)
        ' Window texts from the checkout are added so a failed assert shows every window met on
        ' the way.
        listSeen.AddRange(Menu("mnuFileCheckOut_Click"))
        Assert.True(VeltaLiaGlobals.Current.CurrentProject IsNot Nothing AndAlso VeltaLiaGlobals.Current.CurrentProject.ProjectName = strName, String.Join(" | ", listSeen))
        Return CInt(ServerValue("SELECT ProjectId FROM VeltaLiaProjects WHERE ProjectName = ?", strName))
    End Function

    ''' <summary>
    ''' Callers append a file name straight to this path, and it is read afresh each call because
    ''' uploads reload the current project.
    ''' </summary>
    Private Function RootFolder() As String
        Return VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.RootProject.FileManager.GetNodeFolderPath(True)
    End Function

    <Fact>
    Public Sub ServerFiles_UploadChangedFiles_KeepsVersionsAndTheServerCopy()
        Dim strName As String = "Test Files " & Now.Ticks
        Dim intId As Integer = NewServerProject(strName)
        File.WriteAllText(RootFolder() & "spec26.txt", "first")
        Dim listSeen As List(Of String) = Menu("mnuFileUploadAllFiles_Click")
        Dim strFileId As String = ServerValue("SELECT FileId FROM VeltaLiaFiles WHERE ProjectId = ? AND FileName = 'spec26.txt'", intId)
        Assert.True(strFileId <> "", String.Join(" | ", listSeen))
        ' The server keeps the current copy at one path per file id; the second upload is checked
        ' at this same path.
        Dim strServerFile As String = Aldenor.Qt.Server.VeltaLiaServerSynch.GetFilePath(CInt(strFileId))
        Assert.Equal("first", File.ReadAllText(strServerFile))

        File.WriteAllText(RootFolder() & "spec26.txt", "second")
        ' The write time is pushed a minute ahead so the upload treats the file as newer than what
        ' the first upload recorded.
        File.SetLastWriteTime(RootFolder() & "spec26.txt", Now.AddMinutes(1))
        listSeen.AddRange(Menu("mnuFileUploadAllFiles_Click"))
        ' After the second upload the row reads version 2, the same server path holds the new
        ' text, and VeltaLiaFileVersions has one row per upload.
        Assert.True("2" = ServerValue("SELECT VersionNumber FROM VeltaLiaFiles WHERE FileId = ?", strFileId), String.Join(" | ", listSeen))
        Assert.Equal("second", File.ReadAllText(strServerFile))
        Assert.Equal("2", ServerValue("SELECT COUNT(*) FROM VeltaLiaFileVersions WHERE FileId = ?", strFileId))
    End Sub

    <Fact>
    Public Sub ServerFileVersion_AVersionWithNoRowIsAnError()
        Dim strError As String = String.Empty
        ' The return value is discarded; only a non-empty strError is checked.
        Aldenor.Qt.Server.VeltaLiaServerSynch.GetServerFileVersion(-1, 1, strError)
        Assert.NotEqual("", strError)
    End Sub
    ''' <summary>The Open Project list with the server project of that name selected, handed to act (a project it opens is opened).</summary>
    Private Function OnServerList(strName As String, act As Action(Of Form)) As List(Of String)
        ' The options dialog is confirmed before the type test, so a project that act opens goes
        ' through Open; any other window that is not the list is left unclaimed.
        Return Try_(Sub() Main().ShowOpenProjectList(False),
                    Function(f)
                        If TypeOf f Is frmOpenProjectOptions Then Click(f, "btnOpenProject")
                        If Not TypeOf f Is frmOpenProjectList Then Return TypeOf f Is frmOpenProjectOptions
                        Field(Of ListView)(f, "lvServerProjects").Items.Cast(Of ListViewItem).First(Function(li) li.Text = strName).Selected = True
                        act(f)
                        Return False
                    End Function)
    End Function

    <Fact>
    Public Sub OpenProjectList_CleanUpDeletesTheLocalCopyOnly()
        Dim strName As String = "Test Cleanup " & Now.Ticks
        Dim intId As Integer = NewServerProject(strName)
        File.WriteAllText(RootFolder() & "plan26.txt", "kept on the server")
        Menu("mnuFileUploadAllFiles_Click")
        Menu("mnuFileCheckIn_Click")
        Dim strLocal As String = Path.GetDirectoryName(VeltaLiaGlobals.Current.CurrentProject.GetSspFileFullPath())
        Try_(Sub() S.Studio.CloseProject(True))
        ' CleanupLocalFiles is private, so it is found by reflection as an instance non-public
        ' method taking one Boolean and called with False. BeginInvoke posts the call to the
        ' form's message loop, so it runs after this handler returns.
        Dim listSeen As List(Of String) = OnServerList(strName, Sub(f) f.BeginInvoke(New Action(Sub() f.GetType().GetMethod("CleanupLocalFiles", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {GetType(Boolean)}, Nothing).Invoke(f, {False}))))
        ' The local folder must be gone while the uploaded text still reads back from the server
        ' path.
        Assert.False(Directory.Exists(strLocal), String.Join(" | ", listSeen))
        Dim strFileId As String = ServerValue("SELECT FileId FROM VeltaLiaFiles WHERE ProjectId = ? AND FileName = 'plan26.txt'", intId)
        Assert.Equal("kept on the server", File.ReadAllText(Aldenor.Qt.Server.VeltaLiaServerSynch.GetFilePath(CInt(strFileId))))

    End Sub

    <Fact>
    Public Sub OpenProjectList_DeletesAServerProject_RowsAndServerFolder()
        Dim strName As String = "Test Delete Server " & Now.Ticks
        Dim intId As Integer = NewServerProject(strName)
        File.WriteAllText(RootFolder() & "gone26.txt", "x")
        Menu("mnuFileUploadAllFiles_Click")
        ' The server folder must exist after the upload, so its absence at the end shows the
        ' delete removed it.
        Dim strServerFolder As String = Aldenor.Qt.Server.VeltaLiaServerSynch.GetProjectFolder(intId, "")
        Assert.True(Directory.Exists(strServerFolder), strServerFolder)
        Menu("mnuFileCheckIn_Click")
        Try_(Sub() S.Studio.CloseProject(True))
        Dim listSeen As List(Of String) = OnServerList(strName, Sub(f) Raise(f, "DeleteServerProject"))
        Assert.True(listSeen.Any(Function(w) w.Contains("The project has been deleted.")), String.Join(" | ", listSeen))
        ' Only project rows with Status 'Normal' are counted, while VeltaLiaFiles must have no row
        ' for the project at all.
        Assert.Equal("0", ServerValue("SELECT COUNT(*) FROM qryVeltaLiaProjectsEx WHERE ProjectId = ? AND Status = 'Normal'", intId))
        Assert.Equal("0", ServerValue("SELECT COUNT(*) FROM VeltaLiaFiles WHERE ProjectId = ?", intId))
        Assert.False(Directory.Exists(strServerFolder))
    End Sub

    <Fact>
    Public Sub OpenProjectList_DeletesALocalProjectFolder()
        Dim strName As String = "Test Delete Local " & Now.Ticks
        NewProject(strName, VeltaLiaProjectType.Job)
        Dim strLocal As String = Path.GetDirectoryName(VeltaLiaGlobals.Current.CurrentProject.GetSspFileFullPath())
        Try_(Sub() S.Studio.CloseProject(True))
        ' True opens the list on its local side, where lvLocalProjects holds this project; the
        ' handler never claims a window.
        Dim listSeen As List(Of String) = Try_(Sub() Main().ShowOpenProjectList(True),
                                               Function(f)
                                                   If Not TypeOf f Is frmOpenProjectList Then Return False
                                                   Field(Of ListView)(f, "lvLocalProjects").Items.Cast(Of ListViewItem).First(Function(li) li.Text = strName).Selected = True
                                                   Raise(f, "DeleteLocalProject")
                                                   Return False
                                               End Function)
        Assert.False(Directory.Exists(strLocal), String.Join(" | ", listSeen))
    End Sub
    ''' <summary>A file uploaded to a new server project (into a folder of its root), deleted as the Files tab deletes it and uploaded again; its file id.</summary>
    Private Function DeletedServerFile(strName As String, strFile As String, Optional boolInAFolder As Boolean = False) As String
        Dim intId As Integer = NewServerProject(strName)
        ' With boolInAFolder a folder node is added under the root and fnMgr takes the root's
        ' single child, so the file lands in that folder; Single throws if the root has another
        ' number of children.
        If boolInAFolder Then AddFolderToRoot()
        ' The upload reloads the project: its file manager is taken again after it.
        Dim fnMgr = Function() If(boolInAFolder, VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.RootProject.GetChildNodes().Single(), VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.RootProject).FileManager
        File.WriteAllText(fnMgr().GetNodeFolderPath(True) & strFile, "deleted once")
        Menu("mnuFileUploadAllFiles_Click")
        Dim strFileId As String = ServerValue("SELECT FileId FROM VeltaLiaFiles WHERE ProjectId = ? AND FileName = ?", intId, strFile)
        Dim mgr As Aldenor.Qt.Node.Files.VeltaLiaFileManager = fnMgr()
        ' The delete goes through the file manager's DeleteFile on the file found by name, and the
        ' next upload carries it to the server.
        Dim listSeen As List(Of String) = Try_(Sub() mgr.DeleteFile(mgr.FindFileByName(strFile)))
        listSeen.AddRange(Menu("mnuFileUploadAllFiles_Click"))
        ' The row stays with Status 'Deleted' instead of being removed, which is what the Recycle
        ' Bin tests then list, restore or purge.
        Assert.True("Deleted" = ServerValue("SELECT Status FROM VeltaLiaFiles WHERE FileId = ?", strFileId), String.Join(" | ", listSeen))
        Return strFileId
    End Function

    ''' <summary>View → Recycle Bin, its first deleted file selected and the bin handed to act; the windows seen.</summary>
    Private Function InRecycleBin(act As Action(Of Form, ListView)) As List(Of String)
        Return Try_(Sub()
                        CallHandler("mnuViewRecycledItems_Click")
                        SelectNode(Nothing)
                    End Sub,
                    Function(f)
                        If Not TypeOf f Is frmRecycleBin Then Return False
                        Dim lv As ListView = Field(Of ListView)(f, "lvDeletedFiles")
                        If lv.Items.Count > 0 Then lv.Items(0).Selected = True
                        act(f, lv)
                        Return True
                    End Function)
    End Function

    <Fact>
    Public Sub RecycleBin_ADeletedFileIsListedOpenedAndUndeleted()
        Dim strFileId As String = DeletedServerFile("Test Recycle File " & Now.Ticks, "old26.txt")
        Dim listDeleted As New List(Of String)
        Dim listSeen As List(Of String) = InRecycleBin(Sub(f, lv)
                                                           ' Each row becomes "name|column 5", and column 5 is
                                                           ' compared with the current user's display name
                                                           ' below.
                                                           listDeleted.AddRange(lv.Items.Cast(Of ListViewItem).Select(Function(li) li.Text & "|" & li.SubItems(5).Text))
                                                           Raise(f, "Open_Click")
                                                           Raise(f, "UndeleteFile_Click")
                                                       End Sub)
        Assert.True(listDeleted.SequenceEqual({"old26.txt|" & VeltaLiaGlobals.Current.CurrentUser.GetDisplayName()}), String.Join(" | ", listSeen.Concat(listDeleted)))
        ' The opened copy is matched by base name, a space, braces holding the file id, an
        ' underscore and anything, then the extension: for id 57 the pattern is "old26
        ' {57_*}.txt". FirstOrDefault gives Nothing when nothing matches, so the Equal fails
        ' instead of throwing.
        Dim strOpened As String = Directory.GetFiles(VeltaLiaGlobals.Current.CurrentProject.FileManager.GetTempFolder(True, True), "old26 {" & strFileId & "_*}.txt").Select(Function(p) File.ReadAllText(p)).FirstOrDefault()
        Assert.Equal("deleted once", strOpened)
        Assert.True("Normal" = ServerValue("SELECT Status FROM VeltaLiaFiles WHERE FileId = ?", strFileId), String.Join(" | ", listSeen))
        RestoredAndDownloaded(strFileId, "old26.txt", listSeen)
    End Sub

    ''' <summary>A restored file is back on the server where its node's files are read from, and so downloaded again.</summary>
    Private Sub RestoredAndDownloaded(strFileId As String, strFile As String, listSeen As List(Of String))
        Assert.Equal("deleted once", File.ReadAllText(Aldenor.Qt.Server.VeltaLiaServerSynch.GetFilePath(CInt(strFileId))))
        ' Download all then writes the restored file into the root folder, where both restore
        ' tests expect it.
        listSeen.AddRange(Menu("mnuFileDownloadAllFiles_Click"))
        Assert.True(File.Exists(RootFolder() & strFile), String.Join(" | ", listSeen))
    End Sub

    <Fact>
    Public Sub RecycleBin_APermanentlyDeletedFileLeavesNoServerCopy()
        Dim strFileId As String = DeletedServerFile("Test Purge File " & Now.Ticks, "gone35.txt")
        ' The node folder comes from the project id on the file row and node id 1, the same node
        ' id the folder restore test expects.
        Dim strFolder As String = Aldenor.Qt.Server.VeltaLiaServerSynch.GetNodeFolder(1, CInt(ServerValue("SELECT ProjectId FROM VeltaLiaFiles WHERE FileId = ?", strFileId)))
        ' The trailing * also matches names that only begin with the file name.
        Assert.NotEmpty(Directory.GetFileSystemEntries(strFolder, "gone35.txt*"))
        Dim listSeen As List(Of String) = InRecycleBin(Sub(f, lv) Raise(f, "PurgeFile_Click"))
        ' Purging removes the row itself, unlike the Deleted status left by a plain delete.
        Assert.True("0" = ServerValue("SELECT COUNT(*) FROM VeltaLiaFiles WHERE FileId = ?", strFileId), String.Join(" | ", listSeen))
        Assert.Empty(Directory.GetFileSystemEntries(strFolder, "gone35.txt*"))
    End Sub
    ''' <summary>The root's first folder deleted in the project tree (it goes to the Recycle Bin).</summary>
    Private Function DeleteFirstFolder() As List(Of String)
        Return Try_(Sub()
                        ' The first tree node is taken as the root and its first child as the
                        ' folder; both indexes throw if the tree is shorter.
                        SelectNode(ProjectTree().Nodes(0).Nodes(0))
                        ' The Delete key goes straight to the key handler of the view manager read
                        ' from the Studio's private mvarProjectViewManager field.
                        Field(Of Aldenor.Qt.UI.Tree.VeltaLiaProjectTreeViewManager)(S.Studio, "mvarProjectViewManager").tvManagedTree_KeyPressed(ProjectTree(), New KeyEventArgs(Keys.Delete))
                    End Sub)
    End Function

    <Fact>
    Public Sub RecycleBin_ADeletedFileOfADeletedFolderIsRestoredToTheRoot()
        Dim strFileId As String = DeletedServerFile("Test Restore Root " & Now.Ticks, "moved35.txt", True)
        Dim listSeen As List(Of String) = DeleteFirstFolder()
        listSeen.AddRange(InRecycleBin(Sub(f, lv) Raise(f, "UndeleteFile_Click")))
        ' CONCAT packs node id and status into one scalar, so "1 Normal" needs both the restore
        ' and the move to node 1.
        Assert.True("1 Normal" = ServerValue("SELECT CONCAT(NodeId, ' ', Status) FROM VeltaLiaFiles WHERE FileId = ?", strFileId), String.Join(" | ", listSeen))
        RestoredAndDownloaded(strFileId, "moved35.txt", listSeen)
    End Sub
    <Fact>
    Public Sub ServerProject_APurgedFolderIsMarkedDeletedOnTheServer()
        Dim strName As String = "Test Purge " & Now.Ticks
        Dim intId As Integer = NewServerProject(strName)
        Dim listSeen As List(Of String) = AddFolderToRoot()
        Dim graph As VeltaLiaProjectGraph = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph
        ' The folder's QTNID is read before the upload reloads the project, and it keys the
        ' VeltaLiaGraphNodes queries.
        Dim intFolder As Integer = graph.RootProject.GetChildNodes().Single().QTNID.Value
        listSeen.AddRange(Menu("mnuFileUploadAllFiles_Click"))
        Assert.True("Normal" = ServerValue("SELECT Status FROM VeltaLiaGraphNodes WHERE ProjectId = ? AND QTNID = ?", intId, intFolder), String.Join(" | ", listSeen))

        graph = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph
        listSeen.AddRange(DeleteFirstFolder())
        listSeen.AddRange(InRecycleBin(Sub(f, lv)
                                           ' Switching to the deleted folders tab makes the select
                                           ' and delete buttons act on folders, not files.
                                           Field(Of TabControl)(f, "tcDeletedItems").SelectedTab = Field(Of TabPage)(f, "tpDeletedFolders")
                                           Click(f, "btnSelect")
                                           Click(f, "btnDelete")
                                       End Sub))
        ' The purge reaches the server only with the next upload, which marks the node row
        ' Deleted.
        listSeen.AddRange(Menu("mnuFileUploadAllFiles_Click"))
        Assert.True("Deleted" = ServerValue("SELECT Status FROM VeltaLiaGraphNodes WHERE ProjectId = ? AND QTNID = ?", intId, intFolder), String.Join(" | ", listSeen))
    End Sub
End Class
