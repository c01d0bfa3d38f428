Imports Aldenor.IO
Imports Aldenor.Office

''' <summary>
''' The Project Explorer: the project's folder tree from the launcher file, the drawings and
''' schedules of the selected folder; a double-clicked file opens in Visio or its schedule manager.
''' </summary>
Public Class frmProjectExplorer
    Implements IProjectExplorerForm

    Private mvarDsGlobals As DsGlobals

    Public ReadOnly Property ProjectTreeView() As TreeView Implements IProjectExplorerForm.ProjectTreeView
        Get
            Return tvProject
        End Get
    End Property

    ''' <summary>
    ''' Loads the folder types from the .ds2 file and builds the tree from the launcher's folders.
    ''' Returns "" on success, otherwise the error.
    ''' </summary>
    Public Function OpenProject(ByVal dsGlobals As DsGlobals) As String
        Dim strError As String = String.Empty
        mvarDsGlobals = dsGlobals

        dsGlobals.tblFolderTypeTable = DsProject.LoadFolderTypeTable(dsGlobals.GetDs2Connection(), strError, imlFolders)
        If dsGlobals.tblFolderTypeTable Is Nothing Then Return "Unable to load the folder types of " & dsGlobals.Project.Ds2FileFullPath & ": " & strError

        dsGlobals.Project.RootTreeNode = AddFolderNode(Nothing, dsGlobals.Project.DsLauncher.RootFolder())
        tvProject.Nodes.Add(dsGlobals.Project.RootTreeNode)
        dsGlobals.Project.RootTreeNode.ExpandAll()
        dsGlobals.Project.IsProjectOpen = True
        Me.Text = dsGlobals.Application.ApplicationTitle & " - " & System.IO.Path.GetFileName(dsGlobals.Project.Ds2FileFullPath)
        Return String.Empty
    End Function

    ''' <summary>
    ''' Folder names carry their two-digit type in front ("03Drawings"); the project root has none.
    ''' </summary>
    Private Function AddFolderNode(ByVal tnParent As ProjectTreeNode, ByVal dslFolder As DsLauncherFolder) As ProjectTreeNode
        Dim tn As New ProjectTreeNode(tnParent, dslFolder.Name, tnParent IsNot Nothing)
        tn.HardcodedActualPath = dslFolder.FullPath
        For Each dslChild As DsLauncherFolder In dslFolder.ChildFolders
            AddFolderNode(tn, dslChild)
        Next
        Return tn
    End Function

    Private Sub tvProject_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvProject.AfterSelect
        Dim strFolder As String = CType(e.Node, ProjectTreeNode).FolderActualFullPath()
        lvFiles.Items.Clear()
        For Each strPattern As String In New String() {"*.vsd", "*.xls"}
            Dim astrFiles As String() = SwDirectory.DirectoryGetFiles(strFolder, strPattern)
            If astrFiles Is Nothing Then Continue For
            For Each strFile As String In astrFiles
                lvFiles.Items.Add(System.IO.Path.GetFileName(strFile)).Tag = strFile
            Next
        Next
    End Sub

    Private Sub lvFiles_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lvFiles.DoubleClick
        If lvFiles.SelectedItems.Count = 0 Then Exit Sub
        Dim strFileName As String = CStr(lvFiles.SelectedItems(0).Tag)
        Dim strError As String = String.Empty

        If strFileName.ToLower.EndsWith(".vsd") Then
            DsVisioDrawing.OpenDrawing(strFileName, DsVisioDrawing.DsVisioOpenFlags.ForProjectExplorer, mvarDsGlobals)
        Else
            strError = DsSchedule.OpenSchedule(mvarDsGlobals, strFileName, SwOleFileProperties.GetCustomPropertyValueString(strFileName, "DsScheduleClassName"))
        End If
        If strError <> "" Then MessageBox.Show(strError, mvarDsGlobals.Application.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

End Class
