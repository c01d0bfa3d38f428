' Drives the project group workflow of the running Studio's Open Project list. A job project is
' made and added to the server, a group is created in the Project Groups window, and the project
' is associated with it from the list's context menu. The list is then filtered by that group.
' Drive runs each action on the UI thread and answers every window opened through a timer, while
' the test's callback advances a step counter each time the list itself comes up. The account
' manager flag is forced on for the run and restored afterwards.
Imports System.Windows.Forms
Imports Aldenor.Qt
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Applications.Studio
Imports Xunit

''' <summary>
''' The Open Project list's project groups, as an account manager uses them in the started Studio: a group made
''' in the Project Groups window, a server project associated with it through the list's context menu, and the list's
''' group filter.
''' </summary>
Partial Public Class StudioProjectTests

    ''' <summary>
    ''' Runs act on the UI thread. Each window it opens goes to answer on every tick until answer returns False, and is
    ''' closed when still open after that; questions are answered OK/Yes/Upload. Returns the windows seen.
    ''' </summary>
    Private Function Drive(act As Action, answer As Func(Of Form, Boolean)) As List(Of String)
        Return S.OnUi(Function()
                          ' Only visible forms count as already open, so a hidden form that
                          ' becomes visible later is still driven.
                          Dim listBefore As List(Of Form) = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList()
                          Dim listSeen As New List(Of String), listDone As New List(Of Form)
                          ' intTicks limits the run: after 100 ticks, about 30 seconds at 300 ms,
                          ' each new window is closed rather than answered.
                          Dim intTicks As Integer = 0
                          Dim tmr As New Timer With {.Interval = 300}
                          AddHandler tmr.Tick, Sub()
                                                   intTicks += 1
                                                   ' Forms are visited newest first, so a dialog on top
                                                   ' is handled before the window that opened it.
                                                   For Each f As Form In Application.OpenForms.Cast(Of Form).Reverse().ToList()
                                                       If listBefore.Contains(f) OrElse Not f.Visible Then Continue For
                                                       ' A finished window is closed on a later tick, which
                                                       ' ends its ShowDialog and hands control back to its
                                                       ' caller.
                                                       If listDone.Contains(f) OrElse intTicks > 100 Then f.Close() : Continue For
                                                       ' A type is recorded once for consecutive sightings,
                                                       ' so listSeen reads as the sequence of windows in
                                                       ' the failure message.
                                                       If listSeen.LastOrDefault() <> f.GetType().Name Then listSeen.Add(f.GetType().Name)
                                                       ' OK and Yes buttons are matched with mnemonic
                                                       ' ampersands removed.
                                                       Dim btnYes As Button = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "OK" OrElse b.Text.Replace("&", "") = "Yes")
                                                       If TypeOf f Is VeltaLiaMessageCollectionViewer Then btnYes = Field(Of Button)(f, "btnOK")
                                                       If f.GetType().Name = "MessageBoxForm" OrElse TypeOf f Is VeltaLiaMessageCollectionViewer Then
                                                           ' The click is posted with BeginInvoke, so the tick
                                                           ' handler finishes before the dialog closes.
                                                           f.BeginInvoke(New Action(AddressOf btnYes.PerformClick))
                                                           listDone.Add(f)
                                                       Else
                                                           Try
                                                               ' answer returns True to be called again on the next
                                                               ' tick and False when the window is done. An
                                                               ' exception is logged into listSeen and the window
                                                               ' is closed, so a failing step shows in the
                                                               ' assertion instead of hanging.
                                                               If Not answer(f) Then listDone.Add(f)
                                                           Catch ex As Exception
                                                               listSeen.Add("answer failed: " & ex.Message)
                                                               listDone.Add(f)
                                                           End Try
                                                       End If
                                                   Next
                                               End Sub
                          tmr.Start()
                          Try
                              act()
                          Finally
                              tmr.Dispose()
                          End Try
                          Return listSeen
                      End Function)
    End Function

    <Fact>
    Public Sub ProjectGroups_AGroupMadeAndAssociated_FiltersTheServerList()
        ' Now.Ticks makes the names unique per run, so lookups by text find only this run's
        ' project and group.
        Dim strName As String = "Test Grouped " & Now.Ticks
        Dim strGroup As String = "Test Group " & Now.Ticks
        Dim listSeen As List(Of String) = NewProject(strName, VeltaLiaProjectType.Job)
        listSeen.AddRange(Menu("mnuFileAddProjectServer_Click"))

        ' The list's steps: show the groups and edit them (1), associate the project (2), filter by the group (3).
        Dim intStep As Integer = 0
        Dim listShown As New List(Of String)
        ' The group is looked up by its text among the children of the tree's first root node, All
        ' Projects.
        Dim fnGroupNode = Function(tv As TreeView) tv.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(tn) tn.Text = strGroup)
        ' The list's group tree ticked and selected at the group (or at All Projects).
        Dim fnFilter = Sub(f As Form, boolGroup As Boolean)
                           Dim tv As TreeView = Field(Of TreeView)(f, "tvProjectGroups")
                           For Each tn As TreeNode In tv.Nodes(0).Nodes
                               tn.Checked = boolGroup AndAlso tn.Text = strGroup
                           Next
                           tv.SelectedNode = If(boolGroup, fnGroupNode(tv), tv.Nodes(0))
                       End Sub
        ' The flag is forced on for the group workflow and restored in Finally, so later tests see
        ' the user unchanged.
        Dim boolManager As Boolean = VeltaLiaGlobals.Current.CurrentUser.IsAccountManager.Value
        VeltaLiaGlobals.Current.CurrentUser.IsAccountManager.Value = True
        Try
            ' Each time the list itself is answered, intStep advances; the group windows and other
            ' modal windows are handled before it.
            listSeen.AddRange(Drive(Sub() Main().ShowOpenProjectList(False),
                Function(f)
                    If TypeOf f Is VeltaLiaFormProjectGroups Then
                        ' A new group under All Projects, named in its label editor.
                        Dim mgr As VeltaLiaProjectGroupTreeViewManager = CType(f, VeltaLiaFormProjectGroups).TreeViewManager
                        ' AddNewGroup opens a label edit on the new node; the edit box gets the
                        ' name and EndEdit(False) commits it.
                        mgr.AddNewGroup()
                        mgr.TreeView.Controls.OfType(Of TextBox).First().Text = strGroup
                        mgr.TreeView.Nodes(0).LastNode.EndEdit(False)
                        Return False
                    ElseIf TypeOf f Is VeltaLiaFormAddProjectToGroups Then
                        fnGroupNode(Field(Of TreeView)(f, "tvGroups")).Checked = True
                        Click(f, "btnDone")
                        Return False
                    ElseIf Application.OpenForms.Cast(Of Form).Count(Function(o) o.Visible AndAlso o.Modal) > 1 Then
                        Return True
                    End If
                    intStep += 1
                    If intStep = 1 Then
                        Field(Of CheckBox)(f, "chkShowProjectGroups").Checked = True
                        Click(f, "btnProjectGroups")
                    ElseIf intStep = 2 Then
                        fnFilter(f, False)
                        Field(Of ListView)(f, "lvServerProjects").Items.Cast(Of ListViewItem).First(Function(li) li.Text = strName).Selected = True
                        ' Raise fires the context menu item that opens the window for associating
                        ' the project with groups.
                        Raise(f, "mnuEditProjectGroupAssociations")
                    Else
                        fnFilter(f, True)
                        listShown = Field(Of ListView)(f, "lvServerProjects").Items.Cast(Of ListViewItem).Select(Function(li) li.Text).ToList()
                        ' Group display is switched off again once the filtered names have been
                        ' read.
                        Field(Of CheckBox)(f, "chkShowProjectGroups").Checked = False
                        Return False
                    End If
                    Return True
                End Function))
        Finally
            VeltaLiaGlobals.Current.CurrentUser.IsAccountManager.Value = boolManager
        End Try
        ' Passes only when the group filter shows exactly the new project; the message lists the
        ' windows seen and the names shown.
        Assert.True({strName}.SequenceEqual(listShown), String.Join(" | ", listSeen) & " // shown: " & String.Join(", ", listShown))
    End Sub
End Class
