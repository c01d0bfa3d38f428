' Each test makes its own project, named with the current ticks so runs do not collide, and closes
' it. It then opens the Open Project list through Try_, passing a callback that takes a form and
' returns a Boolean. ClickContext reaches a context menu item as a click on the selected project
' would, and OnLocalList opens the list on a local project and passes other forms to an optional
' answer. Results are read back from server rows, shortcut files and the project's ini, and
' listSeen is joined into failure messages. Changes to the shared globals are undone in Finally.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Aldenor.Qt
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Applications.Studio
Imports Xunit

''' <summary>
''' The Open Project list's context menu items and filter buttons, clicked in the list of the started Studio
''' on projects made for the try, and read back from the shortcut files, the project's ini and the server rows.
''' </summary>
Partial Public Class StudioProjectTests

    ''' <summary>Builds the list's context menu as a click on its selected project does, then clicks the item on that path.</summary>
    Private Shared Sub ClickContext(f As Form, strList As String, ParamArray strPath() As String)
        ' BeginInvoke queues the work on the form's thread and returns at once, so the menu is
        ' clicked after the calling callback has returned; an exception inside surfaces on that
        ' thread, not in the caller.
        f.BeginInvoke(New Action(Sub()
                                     ' The list's own handler, named strList & "_Click", is called
                                     ' with no sender to build the context menu for the selected
                                     ' project.
                                     f.GetType().GetMethod(strList & "_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, {Nothing, EventArgs.Empty})
                                     Dim items As ToolStripItemCollection = Field(Of ListView)(f, strList).ContextMenuStrip.Items
                                     Dim item As ToolStripItem = Nothing
                                     ' The path is followed by text, taking the first match and
                                     ' descending into a menu item's drop-down: for "Admin", "Make
                                     ' Project a New Project Template", Admin is found, then that
                                     ' item in its drop-down, which is clicked. A text with no
                                     ' match makes First throw.
                                     For Each strText As String In strPath
                                         item = items.Cast(Of ToolStripItem).First(Function(i) i.Text = strText)
                                         If TypeOf item Is ToolStripMenuItem Then items = CType(item, ToolStripMenuItem).DropDownItems
                                     Next
                                     item.PerformClick()
                                 End Sub))
    End Sub

    ''' <summary>The Open Project list with the local project of that name selected, handed to act.</summary>
    Private Function OnLocalList(strName As String, act As Action(Of Form), Optional answer As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Return Try_(Sub() Main().ShowOpenProjectList(True),
                    Function(f)
                        ' Forms other than the list go to answer, and count as False when there is
                        ' none.
                        If Not TypeOf f Is frmOpenProjectList Then Return answer IsNot Nothing AndAlso answer(f)
                        Field(Of ListView)(f, "lvLocalProjects").Items.Cast(Of ListViewItem).First(Function(li) li.Text = strName).Selected = True
                        act(f)
                        Return False
                    End Function)
    End Function

    <Fact>
    Public Sub OpenListMenu_ChecksOutUndoesTheCheckoutAndChecksInAServerProject()
        Dim strName As String = "Test List Checkout " & Now.Ticks
        Dim intId As Integer = NewServerProject(strName)
        Menu("mnuFileCheckIn_Click")
        Try_(Sub() S.Studio.CloseProject(True))
        Dim fnCheckedOut = Function() ServerValue("SELECT COUNT(*) FROM VeltaLiaProjectCheckOutHistory WHERE ProjectId = ? AND IsCheckedOut = 1", intId)
        ' After each item the open checkout count is compared: "1" after either Check Out, "0"
        ' after Undo Checkout and after Check In.
        For Each strItem As String In {"Check Out Project", "Undo Checkout", "Check Out Project", "Check In Project"}
            Dim listSeen As List(Of String) = OnServerList(strName, Sub(f) ClickContext(f, "lvServerProjects", strItem))
            Assert.True(If(strItem.StartsWith("Check Out"), "1", "0") = fnCheckedOut(), strItem & ": " & String.Join(" | ", listSeen))
        Next
        Assert.Equal("1", ServerValue("SELECT COUNT(*) FROM VeltaLiaProjectCheckOutHistory WHERE ProjectId = ? AND LogMessage LIKE 'The checkout was undone by %'", intId))
    End Sub

    <Fact>
    Public Sub OpenListMenu_AddsAServerProjectToFavorites_AndSavesALocalProjectShortcut()
        Dim strName As String = "Test List Shortcut " & Now.Ticks
        NewServerProject(strName)
        Try_(Sub() S.Studio.CloseProject(True))
        Dim listSeen As List(Of String) = OnServerList(strName, Sub(f) ClickContext(f, "lvServerProjects", "Add to Favorites"))
        ' The favorite shortcut is looked for under the app data path, named after the project,
        ' and deleted once checked.
        Dim strFavorite As String = VeltaLiaGlobals.Current.AppDataPath(True) & "Studio Shortcuts/Favorites/" & strName & " Shortcut.stcmd"
        Assert.True(File.Exists(strFavorite), String.Join(" | ", listSeen))
        Assert.Contains("Checkout=CheckoutAlways", File.ReadAllText(strFavorite))
        File.Delete(strFavorite)

        ' A custom shortcut is saved where the save dialog says, and its folder handed to the desktop (xdg-open).
        Dim strLocal As String = "Test List Local " & Now.Ticks
        NewProject(strLocal, VeltaLiaProjectType.Job)
        Try_(Sub() S.Studio.CloseProject(True))
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "Test Shortcuts " & Now.Ticks)
        Directory.CreateDirectory(Path.Combine(strFolder, "bin"))
        ' The script writes its arguments into the file opened, and chmod makes it executable.
        File.WriteAllText(Path.Combine(strFolder, "bin", "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$@"" > '" & strFolder & "/opened'" & vbLf)
        Process.Start("chmod", "+x """ & Path.Combine(strFolder, "bin", "xdg-open") & """").WaitForExit()
        Dim strPath As String = Environment.GetEnvironmentVariable("PATH")
        ' The script's folder goes first on PATH, joined with a colon, so a lookup of xdg-open by
        ' name finds it; PATH is process-wide, hence the restore in Finally.
        Environment.SetEnvironmentVariable("PATH", Path.Combine(strFolder, "bin") & ":" & strPath)
        Try
            listSeen = OnLocalList(strLocal, Sub(f) ClickContext(f, "lvLocalProjects", "Create Studio Shortcut"),
                                   Function(f)
                                       ' Only the save dialog, found by its title, is answered:
                                       ' the combo box whose text ends in .stcmd gets the target
                                       ' path, and Save is queued with BeginInvoke so it is
                                       ' clicked after this callback returns True.
                                       If Not f.Text.StartsWith("Save ") Then Return False
                                       f.Controls.OfType(Of ComboBox).First(Function(c) c.Text.EndsWith(".stcmd")).Text = Path.Combine(strFolder, "mine.stcmd")
                                       Dim btnSave As Button = f.Controls.OfType(Of Button).First(Function(b) b.Text = "Save")
                                       f.BeginInvoke(New Action(AddressOf btnSave.PerformClick))
                                       Return True
                                   End Function)
            ' The script runs as a separate process, so this waits up to 50 times 100 ms, about 5
            ' seconds, for its file; a timeout is left to the assertion below.
            For intWait As Integer = 1 To 50
                If File.Exists(Path.Combine(strFolder, "opened")) Then Exit For
                Threading.Thread.Sleep(100)
            Next
        Finally
            Environment.SetEnvironmentVariable("PATH", strPath)
        End Try
        Assert.True(File.Exists(Path.Combine(strFolder, "mine.stcmd")), String.Join(" | ", listSeen))
        Assert.Contains("ProjectName=" & strLocal, File.ReadAllText(Path.Combine(strFolder, "mine.stcmd")))
        ' echo adds a newline and the argument may be quoted, so both are trimmed; the folder is
        ' expected with a trailing slash.
        Assert.Equal(strFolder & "/", File.ReadAllText(Path.Combine(strFolder, "opened")).Trim().Trim(""""c))
    End Sub

    <Fact>
    Public Sub OpenListMenu_TemplateFlagFollowsTheTemplatesFilter_AndTheUploadCheckFlagIsSavedInTheProjectIni()
        Dim strName As String = "Test List Flags " & Now.Ticks
        Dim intId As Integer = NewServerProject(strName)
        Try_(Sub() S.Studio.CloseProject(True))
        Dim listSeen As List(Of String) = OnServerList(strName, Sub(f) ClickContext(f, "lvServerProjects", "Admin", "Make Project a New Project Template"))
        ' Adding 0 yields a number, so the flag compares as "1" or "0".
        Assert.True("1" = ServerValue("SELECT IsNewProjectTemplate + 0 FROM VeltaLiaProjects WHERE ProjectId = ?", intId), String.Join(" | ", listSeen))
        Dim listShown As New List(Of Boolean)
        listSeen = Try_(Sub() Main().ShowOpenProjectList(False),
                        Function(f)
                            If Not TypeOf f Is frmOpenProjectList Then Return False
                            Dim lv As ListView = Field(Of ListView)(f, "lvServerProjects")
                            ' The expected listShown is False, True, True, True: hidden under Hide
                            ' Templates, shown under Only Show Templates where every item is a
                            ' template, and shown under Show All. FindStringExact gives -1 for a
                            ' missing text, which clears the selection rather than failing.
                            For Each strFilter As String In {"Hide Templates", "Only Show Templates", "Show All"}
                                Dim cbx As ComboBox = Field(Of ComboBox)(f, "cbxFilterProjectTemplates")
                                cbx.SelectedIndex = cbx.FindStringExact(strFilter)
                                listShown.Add(lv.Items.Cast(Of ListViewItem).Any(Function(li) li.Text = strName))
                                If strFilter = "Only Show Templates" Then listShown.Add(lv.Items.Cast(Of ListViewItem).All(Function(li) CType(li.Tag, VeltaLiaProject).IsNewProjectTemplate))
                            Next
                            lv.Items.Cast(Of ListViewItem).First(Function(li) li.Text = strName).Selected = True
                            ClickContext(f, "lvServerProjects", "Admin", "Unmark Project as New Project Template")
                            Return False
                        End Function)
        Assert.True(listShown.SequenceEqual({False, True, True, True}), String.Join(" | ", listSeen))
        Assert.Equal("0", ServerValue("SELECT IsNewProjectTemplate + 0 FROM VeltaLiaProjects WHERE ProjectId = ?", intId))

        ' The upload check is an account manager's item in a branch that checks uploads when the list opens.
        Dim strLocal As String = "Test List Local Flag " & Now.Ticks
        NewProject(strLocal, VeltaLiaProjectType.Job)
        Try_(Sub() S.Studio.CloseProject(True))
        ' Both flags live on the shared globals, so they are reset in Finally for later tests.
        VeltaLiaGlobals.Current.IsSeBranch = True
        VeltaLiaGlobals.Current.CurrentUser.IsAccountManager.Value = True
        Try
            For Each strList As String In {"lvServerProjects", "lvLocalProjects"}
                ' project is reset for each list, so the assertion below catches a click that
                ' never reached fnClick.
                Dim project As VeltaLiaProject = Nothing
                Dim fnClick = Sub(f As Form, strItem As String)
                                  project = CType(Field(Of ListView)(f, strList).SelectedItems(0).Tag, VeltaLiaProject)
                                  ClickContext(f, strList, "Admin", strItem)
                              End Sub
                For Each strItem As String In {"Prevent Project Upload Check", "Ensure Project Upload Check"}
                    listSeen = If(strList = "lvServerProjects", OnServerList(strName, Sub(f) fnClick(f, strItem)), OnLocalList(strLocal, Sub(f) fnClick(f, strItem)))
                    Assert.True(project IsNot Nothing, String.Join(" | ", listSeen))
                    ' Prevent must leave DoNotCheckIfProjectUploadRequired True in the project's
                    ' Settings and Ensure must leave it False; a missing entry reads as False.
                    Assert.True(strItem.StartsWith("Prevent") = project.IniFile.ReadBoolean("Settings", "DoNotCheckIfProjectUploadRequired", False), strList & " " & strItem & ": " & String.Join(" | ", listSeen))
                Next
            Next
        Finally
            VeltaLiaGlobals.Current.IsSeBranch = False
            VeltaLiaGlobals.Current.CurrentUser.IsAccountManager.Value = False
        End Try
    End Sub

    <Fact>
    Public Sub OpenListMenu_TypeButtonsFilterTheServerList()
        Dim strName As String = "Test List Types " & Now.Ticks
        NewServerProject(strName)
        Try_(Sub() S.Studio.CloseProject(True))
        Dim listShown As New List(Of String)
        Dim listSeen As List(Of String) = Try_(Sub() Main().ShowOpenProjectList(False),
                                               Function(f)
                                                   If Not TypeOf f Is frmOpenProjectList Then Return False
                                                   For Each strButton As String In {"btnEstimate", "btnJob", "btnAll"}
                                                       Dim btn As VeltaLiaCheckedFlatButton = Field(Of VeltaLiaCheckedFlatButton)(f, strButton)
                                                       ' OnClick is protected, so each filter button is
                                                       ' clicked by invoking it through reflection.
                                                       btn.GetType().GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(btn, {EventArgs.Empty})
                                                       Dim lv As ListView = Field(Of ListView)(f, "lvServerProjects")
                                                       ' Each entry holds the button name, whether the new
                                                       ' project is listed, and whether every listed
                                                       ' project's "btn" plus its type equals the button,
                                                       ' e.g. btnJob for a Job; btnAll passes that check
                                                       ' through OrElse.
                                                       listShown.Add(strButton & " " & lv.Items.Cast(Of ListViewItem).Any(Function(li) li.Text = strName) & " " &
                                                                     lv.Items.Cast(Of ListViewItem).All(Function(li) strButton = "btnAll" OrElse "btn" & CType(li.Tag, VeltaLiaProject).ProjectType.ToString() = strButton))
                                                   Next
                                                   Return False
                                               End Function)
        ' The expected values require the new server project to be listed under Job but not under
        ' Estimate.
        Assert.True(listShown.SequenceEqual({"btnEstimate False True", "btnJob True True", "btnAll True True"}), String.Join(" | ", listShown.Concat(listSeen)))
    End Sub
End Class
