Imports System.IO
Imports Aldenor.Qt
Imports Xunit

''' <summary>
''' Issue 26: File > Download All Files of a server project whose local copy the Open Project list's Clean Up deleted,
''' from the started Studio; the file is read back from the local project and its node's file list.
''' </summary>
Partial Public Class StudioProjectTests

    <Fact>
    Public Sub DownloadAll_AfterCleanUp_WritesTheServerFilesIntoTheLocalProject()
        Dim strName As String = "Try26 Download All " & Now.Ticks
        NewServerProject(strName)
        File.WriteAllText(RootFolder() & "drawing26.txt", "from the server")
        Menu("mnuFileUploadAllFiles_Click")
        Menu("mnuFileCheckIn_Click")
        Try_(Sub() S.Studio.CloseProject(True))
        OnServerList(strName, Sub(f) f.BeginInvoke(New Action(Sub() f.GetType().GetMethod("CleanupLocalFiles", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {GetType(Boolean)}, Nothing).Invoke(f, {False}))))
        Dim listSeen As List(Of String) = OnServerList(strName, Sub(f) Raise(f, "lvlvServerProjects_DoubleClick"))
        listSeen.AddRange(Menu("mnuFileDownloadAllFiles_Click"))
        Assert.True(File.Exists(RootFolder() & "drawing26.txt"), String.Join(" | ", listSeen))
        Assert.Equal("from the server", File.ReadAllText(RootFolder() & "drawing26.txt"))
        Assert.NotNull(VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.RootProject.FileManager.FindFileByName("drawing26.txt"))
    End Sub
End Class
