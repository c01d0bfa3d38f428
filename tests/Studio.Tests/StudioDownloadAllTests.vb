Imports System.IO
Imports Aldenor.Qt
Imports Xunit

''' <summary>
''' File > Download All Files of a server project whose local copy the Open Project list's Clean Up deleted,
''' from the started Studio; the file is read back from the local project and its node's file list.
''' </summary>
Partial Public Class StudioProjectTests

    <Fact>
    Public Sub DownloadAll_AfterCleanUp_WritesTheServerFilesIntoTheLocalProject()
        Dim strName As String = "Test Download All " & Now.Ticks
        NewServerProject(strName)
        File.WriteAllText(RootFolder() & "drawing26.txt", "from the server")
        Menu("mnuFileUploadAllFiles_Click")
        Menu("mnuFileCheckIn_Click")
        Try_(Sub() S.Studio.CloseProject(True))
        OnServerList(strName, Sub(f) f.BeginInvoke(New Action(Sub() f.GetType().GetMethod("CleanupLocalFiles", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {GetType(Boolean)}, Nothing).Invoke(f, {False}))))
        Dim listSeen As List(Of String) = OnServerList(strName, Sub(f) Raise(f, "lvServerProjects_DoubleClick"))
        listSeen.AddRange(Menu("mnuFileDownloadAllFiles_Click"))
        Assert.True(File.Exists(RootFolder() & "drawing26.txt"), String.Join(" | ", listSeen))
        Assert.Equal("from the server", File.ReadAllText(RootFolder() & "drawing26.txt"))
        Assert.NotNull(VeltaLiaGlobals.Current.CurrentProject.ProjectGraph.RootProject.FileManager.FindFileByName("drawing26.txt"))
    End Sub

    ''' <summary>A denial kept by Admin > Edit Project's Permissions holds after a new login of that user (no IT administrator).</summary>
    <Fact>
    Public Sub Permissions_AKeptDenialRefusesOpenAndDownloadAfterANewLogin()
        Dim strName As String = "Test Denied " & Now.Ticks
        Dim intId As Integer = NewServerProject(strName)
        Try_(Sub() S.Studio.CloseProject(True))
        Dim listKept As VeltaLiaProjectPermissions = VeltaLiaProjectPermissions.GetIdentityProjectPermissionsListFromDatabase("")
        listKept.Add(New VeltaLiaProjectPermission With {.UserNumber = VeltaLiaGlobals.Current.CurrentUser.CustomerUserNumber.Value, .ProjectId = intId, .Action = VeltaLiaProjectPermissionAction.OpenProject})
        Assert.Equal("", listKept.SaveToEncryptedXml(True))
        ' A new start: nothing loaded until the login, which runs as the Studio's start runs it.
        VeltaLiaGlobals.Current.CurrentUser = Nothing
        VeltaLiaGlobals.Current.IdentityProjectPermissions = Nothing
        Assert.True(S.OnUi(Function() CBool(GetType(Aldenor.Applications.Studio.frmStudio).Assembly.GetType("Aldenor.Applications.Studio.modMain").GetMethod("ValidateUser").Invoke(Nothing, Nothing))))
        VeltaLiaGlobals.Current.CurrentUser.IsITAdmin.Value = False
        Try
            Dim listSeen As List(Of String) = OnServerList(strName, Sub(f) Raise(f, "lvServerProjects_DoubleClick"))
            Assert.Contains("MessageBoxForm:You do not have permission to open this project.", listSeen)
            Assert.Null(VeltaLiaGlobals.Current.CurrentProject)
            Assert.Contains("MessageBoxForm:You do not have permission to perform this action.", OnServerList(strName, Sub(f) Raise(f, "DownloadAllFiles")))
        Finally
            VeltaLiaGlobals.Current.CurrentUser.IsITAdmin.Value = True
            listKept.RemoveAll(Function(p) p.ProjectId = intId)
            listKept.SaveToEncryptedXml(True)
            VeltaLiaGlobals.Current.IdentityProjectPermissions = listKept
        End Try
    End Sub
End Class
