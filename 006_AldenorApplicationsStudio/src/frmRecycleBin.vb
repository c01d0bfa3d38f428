' Shows a project's recycle bin in two lists, one of recycled graph nodes (folders) and one of
' deleted server files, and lets the user inspect, restore, open or permanently remove them.
' Initialize must run before the form loads, because the Load handler fills both lists from
' CurrentProject and the deleted-files loader reads its ProjectID. Each list item carries its
' source object in Tag, and SelectedNode and SelectedFiles read those Tags back from the current
' selection. The file actions (open, restore, purge) work through a right-click menu built on each
' click, then refresh parent folder data indexes and reload the file list. Folders are restored by
' dragging them out through the shared studio clipboard, and are deleted for good with the Delete
' key or the checked-items button.
Imports System.ComponentModel
Imports Aldenor.Windows.Forms
Imports Aldenor.Windows.Forms.SwListViewItemComparer
Imports Aldenor.IO
Imports Aldenor.Qt
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.ServerFiles
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.UI.PropertyTabs
Imports System.IO
Imports Aldenor.Types
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Server

Public Class frmRecycleBin


    ''' <summary>
    ''' Contains the Current Studio Project Executing
    ''' </summary>
    ''' <remarks></remarks>
    Private mvarCurrentProject As VeltaLiaProject

    ''' <summary>
    ''' Controls the Property Tab Manager
    ''' </summary>
    ''' <remarks></remarks>
    Private mvarTabManager As VeltaLiaPropertyTabManager

    ''' <summary>
    ''' The context menu last shown for the deleted files list
    ''' </summary>
    ''' <remarks></remarks>
    Private mvarFilesContextMenu As ContextMenuStrip

    ''' <summary>
    ''' Compiles the Filesystem Image List for the Form
    ''' </summary>
    ''' <remarks></remarks>
    Private FileImageList As FileSystemImageList = VeltaLiaGlobals.Current.FileSystemImageList

    ''' <summary>
    ''' Builds the form and the property tab manager that shows the properties of a clicked recycled
    ''' node.
    ''' </summary>
    Public Sub New()


        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TabManager = New VeltaLiaPropertyTabManager
        ' The tab manager is bound to the panel and tab control here, after InitializeComponent,
        ' because those controls only exist once the designer code has run.
        TabManager.ParentContainer = pnlProperties
        TabManager.SetTabControl(Me.tcProperties)
    End Sub
    ''' <summary>
    ''' Sets the project, icons and column layout, and subscribes to studio project events. It must
    ''' be called before the form is shown, since Me_Load reads CurrentProject.
    ''' </summary>
    Public Sub Initialize(qtProject As VeltaLiaProject, images As ImageList)
        CurrentProject = qtProject

        VeltaLiaGlobals.SetFormIconToStudioIcon(Me)

        'Populate the Image List
        Me.lvRecycledItems.SmallImageList = images

        ' The two lists use different image sources: recycled nodes use the caller's list keyed by
        ' image name, deleted files use the shared file-system icon list by index.
        Me.lvDeletedFiles.SmallImageList = FileImageList.SmallImageList
        lvDeletedFiles.FormatSetSortingArrows()

        ' Stretches the single name column across the recycled list, leaving 15 pixels at the
        ' right edge.
        Me.colName.Width = Me.lvRecycledItems.Width - 15

        ' These subscriptions keep the form tied to the studio's project lifetime and are removed
        ' again in Me_FormClosing.
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, New IVeltaLiaStudioForm.ProjectClosingEventHandler(AddressOf StudioForm_ProjectClosing)
        AddHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, New IVeltaLiaStudioForm.ProjectClosedEventHandler(AddressOf StudioForm_ProjectClosed)
    End Sub
    ''' <summary>
    ''' Closes this window when the studio starts closing the project, so the form does not outlive
    ''' the project it shows.
    ''' </summary>
    Private Sub StudioForm_ProjectClosing(sender As Object, e As FormClosingEventArgs)
        'this is disposing of the form when a project is closing.  this could cause some odd quirks.   
        Me.Close()
    End Sub
    Private Sub StudioForm_ProjectClosed(sender As Object, e As FormClosedEventArgs)
    End Sub
    ''' <summary>
    ''' Restores the saved column widths and form size, then fills both lists. Both loaders depend
    ''' on CurrentProject having been set by Initialize.
    ''' </summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        SwListView.LoadColumnWidthsFromIniFile(Me, lvDeletedFiles, VeltaLiaGlobals.Current.IniFile, 100)
        SwForm.LoadFormSizeFromIniFile(Me, VeltaLiaGlobals.Current.IniFile, "")
        LoadDeletedFoldersListView()
        LoadDeletedFilesListView()
    End Sub
    ''' <summary>
    ''' Saves the layout, clears the property tabs, detaches from the studio events and disposes the
    ''' last context menu. Without the RemoveHandler calls the studio form would keep a reference to
    ''' this form and keep raising events into it after it is closed.
    ''' </summary>
    Private Sub Me_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SwListView.SaveColumnWidthsToIniFile(Me, lvDeletedFiles, VeltaLiaGlobals.Current.IniFile)
        SwForm.SaveFormSizeToIniFile(Me, VeltaLiaGlobals.Current.IniFile, "")
        Me.TabManager.ClearCurrentNode(False, "")
        ' VB delegate equality matches on target and method, so a newly built delegate with the
        ' same AddressOf removes the handler added in Initialize.
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosing, New IVeltaLiaStudioForm.ProjectClosingEventHandler(AddressOf StudioForm_ProjectClosing)
        RemoveHandler VeltaLiaGlobals.Current.IStudioForm.ProjectClosed, New IVeltaLiaStudioForm.ProjectClosedEventHandler(AddressOf StudioForm_ProjectClosed)
        If mvarFilesContextMenu IsNot Nothing Then
            mvarFilesContextMenu.Dispose()
            mvarFilesContextMenu = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the folder list from the project graph's recycled nodes, storing each node in Tag
    ''' for SelectedNode and the delete handlers. With no project set the list is left empty.
    ''' </summary>
    Public Sub LoadDeletedFoldersListView()
        Dim qtNode As VeltaLiaGraphNode
        Dim lvItem As System.Windows.Forms.ListViewItem

        lvRecycledItems.Items.Clear()

        If CurrentProject IsNot Nothing Then
            For Each qtNode In CurrentProject.ProjectGraph.RecycledNodes
                lvItem = New System.Windows.Forms.ListViewItem
                lvItem.Text = qtNode.Name.Value
                ' The image key is the node's image name with "_Normal" appended, which must match
                ' a key in the image list passed to Initialize.
                lvItem.ImageKey = qtNode.ImageName.Value & "_Normal"
                lvItem.Tag = qtNode

                lvRecycledItems.Items.Add(lvItem)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fetches the deleted files for the project from the server and rebuilds the file list. If the
    ''' server call reports an error, the message is shown and the existing items stay untouched.
    ''' </summary>
    Public Sub LoadDeletedFilesListView()
        Dim net As VeltaLiaNetworkDataTransfer
        Dim deletedFiles As VeltaLiaServerFileList
        Dim deletedFile As VeltaLiaServerFileNode
        Dim qtNode As VeltaLiaGraphNode
        Dim lvItem As ListViewItem
        Dim strErrMsg As String


        net = New VeltaLiaNetworkDataTransfer
        strErrMsg = String.Empty
        deletedFiles = net.GetDeletedFileList(CurrentProject.ProjectID, strErrMsg)

        If strErrMsg <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to load deleted files: " & strErrMsg, "", False, "")
            Exit Sub
        End If

        ' Sorting is switched off while items are added so the list does not re-sort on each Add,
        ' then switched back to Ascending once at the end.
        Me.lvDeletedFiles.BeginUpdate()
        Me.lvDeletedFiles.Sorting = System.Windows.Forms.SortOrder.None

        Me.lvDeletedFiles.Items.Clear()
        For Each deletedFile In deletedFiles
            lvItem = New ListViewItem(deletedFile.FileName)
            lvItem.Tag = deletedFile

            'Get the parent node name (dimmed subitem)
            qtNode = CurrentProject.ProjectGraph.FindNodeByQtnid(deletedFile.ParentNodeId)
            ' A blank subitem is still added when the parent cannot be found so later columns stay
            ' in their places. The columns run name, parent path, size, modified, updated, updated
            ' by.
            If qtNode IsNot Nothing Then
                lvItem.SubItems.Add(qtNode.NodePath.Value)
            Else
                lvItem.SubItems.Add("")
            End If

            'Columns
            lvItem.SubItems.Add(SwString.StrFormatByteCountKB(deletedFile.FileSize) & " KB")
            ' Both date columns use the same localized format from SwDate.
            lvItem.SubItems.Add(deletedFile.LastModifiedDate.ToString(SwDate.DateTimeFormatLocalized(False)))
            lvItem.SubItems.Add(deletedFile.LastUpdated.ToString(SwDate.DateTimeFormatLocalized(False)))
            ' The last column shows the display name of the user who last updated the file, or
            ' stays blank if that user id is not in the studio user list.
            Dim userNode As VeltaLiaUserNode = VeltaLiaGlobals.Current.UserList.FindByUserId(deletedFile.UpdatedBy)
            If userNode IsNot Nothing Then
                lvItem.SubItems.Add(userNode.GetDisplayName())
            Else
                lvItem.SubItems.Add("")
            End If

            'Get the image index of the file
            lvItem.ImageIndex = FileImageList.GetTheFileIconIndex(deletedFile.FileName)

            'Add the item to the collection
            Me.lvDeletedFiles.Items.Add(lvItem)
        Next

        Me.lvDeletedFiles.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvDeletedFiles.EndUpdate()
    End Sub
    ''' <summary>
    ''' Set once in the constructor and used by the click handler and by Me_FormClosing.
    ''' </summary>
    Protected Property TabManager As VeltaLiaPropertyTabManager
        Get
            Return mvarTabManager
        End Get
        Set(value As VeltaLiaPropertyTabManager)
            mvarTabManager = value
        End Set
    End Property

    ''' <summary>
    ''' Set by Initialize. Every file and delete action reads it without a null check; only
    ''' LoadDeletedFoldersListView guards against Nothing.
    ''' </summary>
    Public Property CurrentProject As VeltaLiaProject
        Get
            Return mvarCurrentProject
        End Get
        Set(value As VeltaLiaProject)
            mvarCurrentProject = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the graph node stored in the Tag of the first selected recycled item, or Nothing
    ''' when nothing is selected.
    ''' </summary>
    Public ReadOnly Property SelectedNode As VeltaLiaGraphNode
        Get
            If lvRecycledItems.SelectedItems.Count > 0 Then
                Dim lvItem As ListViewItem = lvRecycledItems.SelectedItems(0)
                Return lvItem.Tag
            Else
                Return Nothing
            End If

        End Get
    End Property

    ''' <summary>
    ''' Builds a new list from the Tags of the selected file items on every call, so it always
    ''' reflects the selection at that moment. Callers that use it after LoadDeletedFilesListView
    ''' would get an empty list, because reloading clears the items.
    ''' </summary>
    Public ReadOnly Property SelectedFiles As VeltaLiaServerFileList
        Get
            Dim files = New VeltaLiaServerFileList
            For Each lvItem As ListViewItem In lvDeletedFiles.SelectedItems
                files.Add(lvItem.Tag)
            Next
            Return files

        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh context menu on every right-click and disposes the previous one; the field
    ''' keeps the current menu so it can also be disposed when the form closes.
    ''' </summary>
    Private Sub lvDeletedFiles_MouseClick(sender As Object, e As MouseEventArgs) Handles lvDeletedFiles.MouseClick
        If e.Button <> System.Windows.Forms.MouseButtons.Right Then Exit Sub

        Dim CM = New ContextMenuStrip
        If mvarFilesContextMenu IsNot Nothing Then mvarFilesContextMenu.Dispose()
        mvarFilesContextMenu = CM
        Dim menuItem As ToolStripItem

        ' Open and Open With are offered only for exactly one selected file, so OpenSelectedFile
        ' in practice handles one file.
        If lvDeletedFiles.SelectedItems.Count = 1 Then
            '=========================================================================
            'Open  (1 item only)
            '=========================================================================
            menuItem = New System.Windows.Forms.ToolStripMenuItem("Open", Nothing, AddressOf Open_Click)
            CM.Items.Add(menuItem)

            '=========================================================================
            'Open With (1 item only)
            '=========================================================================
            menuItem = New System.Windows.Forms.ToolStripMenuItem("Open With...", Nothing, AddressOf OpenWith_Click)
            CM.Items.Add(menuItem)

            '=========================================================================
            'Seperator
            '=========================================================================
            CM.Items.Add(New ToolStripSeparator())
        End If

        '=========================================================================
        'Undelete file
        '=========================================================================
        menuItem = New System.Windows.Forms.ToolStripMenuItem("Restore Deleted File", Nothing, AddressOf UndeleteFile_Click)
        CM.Items.Add(menuItem)
        ' Menu text gets a plural "s" when more than one file is selected, for example "Restore
        ' Deleted Files" for three selected files.
        If lvDeletedFiles.SelectedItems.Count > 1 Then menuItem.Text &= "s"

        'Seperator
        CM.Items.Add(New ToolStripSeparator())

        ' Only users flagged as IT admin get the permanent delete entry.
        If VeltaLiaGlobals.Current.CurrentUser.IsITAdmin.Value = True Then
            '=========================================================================
            'Permanenty delete file (Itadmin only)
            '=========================================================================
            menuItem = New System.Windows.Forms.ToolStripMenuItem("Permanently Delete File", Nothing, AddressOf PurgeFile_Click)
            If lvDeletedFiles.SelectedItems.Count > 1 Then menuItem.Text &= "s"
            CM.Items.Add(menuItem)
        End If

        ' For non-admin users the separator after the restore entry has nothing after it, so
        ' separators are tidied before the menu is shown.
        VeltaLiaContextMenu.RemoveDanglingSeperators(CM.Items)

        CM.Show(lvDeletedFiles, e.Location)

    End Sub
    ''' <summary>
    ''' Collects the distinct parent folder ids of the selected files and asks the project manager
    ''' to refresh those folders' data indexes. It reads SelectedFiles, so callers must run it
    ''' before reloading the file list.
    ''' </summary>
    Public Sub UpdateFileParentNodes()
        Dim strErr As String = String.Empty

        'Get the unique list of parents that are being updated
        Dim parentNodes = New List(Of Integer)
        For Each deletedFile As VeltaLiaServerFileNode In SelectedFiles
            ' Deduplicates parent ids, for example files with parents 7, 7 and 12 give the list 7,
            ' 12, so each folder is updated once.
            If parentNodes.Contains(deletedFile.ParentNodeId) = False Then
                parentNodes.Add(deletedFile.ParentNodeId)
            End If
        Next
        'Get the list of Nodes and push them to update their data index
        Dim selectedNodes As New VeltaLiaGraphNodeList
        For Each nodeId As Integer In parentNodes
            ' Ids with no node in the graph are skipped, so only folders that still exist are
            ' passed on.
            If CurrentProject.ProjectGraph.Nodes.ContainsKey(nodeId) Then
                selectedNodes.Add(CurrentProject.ProjectGraph.Nodes.Item(nodeId))
            End If
        Next

        'This is necessary because generating the reference index from the file headers
        'does not update the Directory Node DataIndex for files
        strErr = VeltaLiaProjectManager.UpdateNodeDataIndexes(CurrentProject, selectedNodes, True, False, False)
        ' Failures are reported but do not stop the caller, which goes on to reload the list.
        If strErr <> String.Empty Then VeltaLiaMessageBox.ShowError("Unable to update folders: " & strErr, "", False, "")
    End Sub
    ''' <summary>
    ''' Opens the selected file with its default program.
    ''' </summary>
    Public Sub Open_Click(sender As Object, e As EventArgs)
        OpenSelectedFile(False)
    End Sub
    ''' <summary>
    ''' Opens the selected file through the Windows "Open with" dialog.
    ''' </summary>
    Public Sub OpenWith_Click(sender As Object, e As EventArgs)
        OpenSelectedFile(True)
    End Sub
    ''' <summary>
    ''' Copies each selected deleted file into the project temp folder under a unique name and
    ''' launches it. The first failure ends the loop and is reported once after it.
    ''' </summary>
    Private Sub OpenSelectedFile(boolUseOpenWithDialog As Boolean)
        Dim strErr As String
        Dim selectedFile As VeltaLiaServerFileNode

        strErr = String.Empty
        For Each selectedFile In SelectedFiles
            'If its active. verify the user has read permissions since we will be opening it
            Dim parentNode As VeltaLiaGraphNode = CurrentProject.ProjectGraph.FindNodeByQtnid(selectedFile.ParentNodeId)
            If parentNode IsNot Nothing Then
                ' Files whose parent folder still exists need view permission on it; a file whose
                ' parent is gone is opened without this check. A denied file stops the whole
                ' operation at once.
                If Not parentNode.CurrentUserHasFolderLevelPermission(Qt.VeltaLiaGraphNodePermissionAction.AllowView) Then
                    VeltaLiaMessageBox.ShowMessage("You do not have permission to perform this action.", False, "")
                    Exit Sub
                End If
            End If

            'Prepare to Open the file
            Dim cacheFilePath As String = selectedFile.GetVersionFileFP(selectedFile.VersionNumber)
            Dim tempFolder As String = CurrentProject.FileManager.GetTempFolder(True, True)
            Dim fileName As String = SwFile.FileSpecFilePrefix(selectedFile.FileName)
            Dim extension As String = SwFile.FileSpecFileExt(selectedFile.FileName)
            ' The temp folder is joined directly to the name, so it must end with a path
            ' separator. For prefix Report, extension pdf, FileId 42 and version 3 the copy is
            ' named "Report {42_3}.pdf", which keeps copies of different files and versions apart.
            Dim destFilePath As String = tempFolder & fileName & " {" & selectedFile.FileId & "_" & selectedFile.VersionNumber & "}." & extension

            If SwFile.FileExists(cacheFilePath) = False Then
                cacheFilePath = selectedFile.GetFilePath("")
                If SwFile.FileExists(cacheFilePath) = False Then
                    strErr = "This file cannot be opened. The file cannot be found on the server."
                    Exit For
                End If
            End If

            ' The file is always opened from the temp copy, never from the server folder itself.
            strErr = VeltaLiaNetworkDataTransfer.CopyFileFromProjectsServerFolder(cacheFilePath, destFilePath, True, Nothing)
            If strErr <> String.Empty Then Exit For

            If boolUseOpenWithDialog Then
                '=========================================================================
                'OPEN WITH DIALOG
                '=========================================================================
                Try
                    ' Uses the shell's OpenAs_RunDLL entry through rundll32 to show the "Open
                    ' with" chooser for the temp copy.
                    System.Diagnostics.Process.Start("rundll32.exe", "shell32.dll, OpenAs_RunDLL " & destFilePath)
                Catch ex As Exception
                    strErr = "Unable to Open File: " & ex.Message
                    Exit For
                End Try
            Else
                '=========================================================================
                'OPEN
                '=========================================================================
                SwForm.HourglassOn(Me)
                ' The hourglass cursor is shown only while the launch call runs.
                SwFile.FileLaunch(destFilePath, "")
                SwForm.HourglassOff(Me, False)
            End If

        Next selectedFile

        If strErr <> String.Empty Then VeltaLiaMessageBox.ShowError(strErr, "", False, "")

        'NO NEED TO REFRESH THIS WINDOW
    End Sub
    ''' <summary>
    ''' After a Yes confirmation, permanently purges each selected deleted file. The first failure
    ''' is reported and stops the loop, but the parent update and list reload still run, so the list
    ''' then shows only what remains on the server.
    ''' </summary>
    Public Sub PurgeFile_Click(sender As Object, e As EventArgs)
        Dim deletedFile As VeltaLiaServerFileNode
        Dim strErr As String
        Dim response As System.Windows.Forms.DialogResult

        'Verify the files aren't being deleted needlessly by user
        strErr = String.Empty
        response = VeltaLiaMessageBox.ShowConfirmMessage("Are you sure you want to permanently delete the selected files? Once deleted, they cannot be undeleted.", MessageBoxButtons.YesNo, MessageBoxIcon.Question, False, "")
        ' Any answer other than No goes ahead; with YesNo buttons that means Yes.
        If response = System.Windows.Forms.DialogResult.No Then Exit Sub

        For Each deletedFile In SelectedFiles
            strErr = deletedFile.PurgeDeletedFile()
            If strErr <> String.Empty Then
                VeltaLiaMessageBox.ShowError("Unable to permanently delete file '" & deletedFile.FileName & "': " & strErr, "", False, "")
                Exit For
            End If
        Next


        ' Runs before the reload because it reads the selection that the reload clears.
        UpdateFileParentNodes()
        'Update the List View
        LoadDeletedFilesListView()

    End Sub

    ''' <summary>
    ''' Restores the selected deleted files. Permissions are checked for every file before any is
    ''' restored, so a single denied file means none are restored. Files whose parent folder no
    ''' longer exists are restored under the project root.
    ''' </summary>
    Public Sub UndeleteFile_Click(sender As Object, e As EventArgs)
        Dim deletedFile As VeltaLiaServerFileNode
        Dim strErr As String
        Dim userNotifyStringToRoot As Boolean
        Dim userNotifyStringToParent As Boolean
        Dim userNotifyMessage As String

        'Add each file back into their respective folders
        'Parents that no longer exist get added to the root
        'Child files get added to the parent as normal
        strErr = String.Empty

        '*****************************************************************
        'Added to test permissions on each file first throughout them all
        '*****************************************************************
        For Each deletedFile In SelectedFiles
            ' Files with no parent in the graph skip the permission check here and go to the root
            ' in the next loop.
            Dim ParentNode As VeltaLiaGraphNode = CurrentProject.ProjectGraph.FindNodeByQtnid(deletedFile.ParentNodeId)
            If ParentNode IsNot Nothing Then
                If Not ParentNode.CurrentUserHasFolderLevelPermission(Qt.VeltaLiaGraphNodePermissionAction.AllowView) Then
                    VeltaLiaMessageBox.ShowMessage("You do not have permission to perform this action on the file '" & deletedFile.FileName & "'.", False, "")
                    Exit Sub
                End If
            End If
        Next


        'Iteratte every file selected to restore them
        userNotifyStringToRoot = False
        userNotifyStringToParent = False
        For Each deletedFile In SelectedFiles
            Dim ParentNode As VeltaLiaGraphNode = CurrentProject.ProjectGraph.FindNodeByQtnid(deletedFile.ParentNodeId)
            ' A missing parent sends the file to the root project node and sets the root flag used
            ' in the final message; otherwise the file goes back under its original parent.
            If ParentNode Is Nothing Then
                'The parent folder was likely deleted and can no longer be found.
                'Add it reasonably to the root
                strErr = deletedFile.RestoreDeletedFileToNode(CurrentProject.ProjectGraph.RootProject)
                userNotifyStringToRoot = True
            Else
                'Its parents original location
                strErr = deletedFile.RestoreDeletedFile()
                userNotifyStringToParent = True
            End If

            'Check for Error, and break if any file fails, this aids in better debug
            If strErr <> String.Empty Then
                ' On the first failure the method returns at once, without the parent index
                ' update, the summary message or the list reload.
                VeltaLiaMessageBox.ShowError("Unable to restore file '" & deletedFile.FileName & "': " & strErr, "", False, "")
                Exit Sub
            End If
        Next
        'Update the Parent Node Data Indexes to reflect the new files have been added \/
        UpdateFileParentNodes()
        userNotifyMessage = ""
        If userNotifyStringToParent Then
            ' The wording uses the total selected count, even when some of those files went to the
            ' root.
            If SelectedFiles.Count = 1 Then
                userNotifyMessage = "The file has been restored to its original location."
            Else
                userNotifyMessage = "The files have been restored to their original locations."
            End If
        End If
        If userNotifyStringToRoot Then
            ' When both cases happened, the two sentences are joined by a line break, for example
            ' two files with one parent found and one missing give the "original locations"
            ' sentence, then the root sentence naming the root node path.
            If userNotifyMessage <> String.Empty Then userNotifyMessage = userNotifyMessage + vbCrLf
            userNotifyMessage = userNotifyMessage & "Files without a location have been restored to '" & CurrentProject.ProjectGraph.RootProject.NodePath.Value & "'."
        End If
        If userNotifyMessage <> String.Empty Then
            VeltaLiaMessageBox.ShowMessage(userNotifyMessage, False, "")
        End If

        'Update the List View
        LoadDeletedFilesListView()


    End Sub

    ''' <summary>
    ''' Starts a drag of the selected recycled folder so it can be dropped somewhere else to restore
    ''' it. The node is wrapped in a temporary tree node with no widget to get clipboard parameters,
    ''' which are placed on the shared studio clipboard as a copy and also used as the drag data.
    ''' </summary>
    Private Sub lvRecycledItems_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles lvRecycledItems.ItemDrag

        'you can only drag and drop using the left mouse button, not the right!
        If e.Button = MouseButtons.Left Then
            Dim qtNode As VeltaLiaGraphNode = SelectedNode

            'Lets create a new tree node and borrow its clipboard. Anyone could do this, since node doesn't have to have a widget.
            If qtNode IsNot Nothing Then
                Dim qtNodeTreeNode = New VeltaLiaTreeNode(qtNode, Nothing)

                'Starting a drag-drop operation is really odd. I think this is the only place to do this.
                Dim clipboardParams As VeltaLiaClipboardParameters = qtNodeTreeNode.GetClipboardParams
                ' The clipboard is set before the drag because the drop target reads the node from
                ' the studio clipboard, not only from the drag data.
                VeltaLiaClipboard.SetClipboardParams(qtNodeTreeNode, clipboardParams, VeltaLiaClipboardAction.Copy)
                'Now we can start our dragdrop on the listview
                Me.lvRecycledItems.DoDragDrop(clipboardParams, DragDropEffects.All)
                'Clear the global clipboard.
                VeltaLiaClipboard.Clear()

                ' DoDragDrop blocks until the drop ends, so at this point the clipboard can be
                ' cleared and the temporary tree node detached from the graph node. The list is
                ' then reloaded, so a folder restored by the drop disappears.
                qtNodeTreeNode.DataNode = Nothing
                'IF successful restore then remove the deleted folder from the listview.
                LoadDeletedFoldersListView()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keeps the standard drag cursors during the drag from the recycled list.
    ''' </summary>
    Private Sub lvRecycledItems_GiveFeedback(sender As Object, e As GiveFeedbackEventArgs) Handles lvRecycledItems.GiveFeedback
        'Required to make the frame shell drawing happy.
        e.UseDefaultCursors = True
    End Sub

    ''' <summary>
    ''' Shows the clicked recycled node's properties in the property tabs; clicks on empty space
    ''' leave the tabs unchanged.
    ''' </summary>
    Private Sub lvRecycledItems_Click(sender As Object, e As EventArgs) Handles lvRecycledItems.Click
        Dim qtNode As VeltaLiaGraphNode = Me.SelectedNode

        'Get the selected object from the file tree
        If qtNode IsNot Nothing Then
            TabManager.SetCurrentNode(qtNode, "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Permanently removes every checked recycled folder, with its subfolders and files, after
    ''' confirmation. It acts on checked items, not selected ones, and only when the project is not
    ''' read-only.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If CurrentProject.IsReadOnly = False Then
            Dim strErr As String = String.Empty
            Dim result As DialogResult

            '*******************************************************************
            'Verify the files aren't being deleted needlessly by user
            '*******************************************************************
            result = VeltaLiaMessageBox.ShowConfirmMessage("Are you sure you want to delete these items and their associated files?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, False, "")

            If result = System.Windows.Forms.DialogResult.Yes Then
                '*******************************************************************
                'Perform Delete
                '*******************************************************************
                For Each objItem As ListViewItem In Me.lvRecycledItems.CheckedItems
                    'Permanently Delete the folder, its subfolders, and all the files
                    Dim qtNode As VeltaLiaGraphNode = CType(objItem.Tag, VeltaLiaGraphNode)
                    ' Processing stops at the first error without reloading the list, so folders
                    ' removed before the error still appear until Refresh is used.
                    strErr = CurrentProject.ProjectGraph.RemoveFromRecycling(qtNode)
                    If strErr <> String.Empty Then
                        VeltaLiaMessageBox.ShowError(strErr, "", False, "")
                        Exit Sub
                    End If
                Next
                LoadDeletedFoldersListView()
            End If
        Else
            VeltaLiaMessageBox.ShowMessage("The project needs to be checked out before you can perform this action.", False, "")

        End If
    End Sub

    ''' <summary>
    ''' The Delete key removes only the selected folder, unlike the button, which removes the
    ''' checked ones.
    ''' </summary>
    Private Sub lvRecycledItems_KeyDown(sender As Object, e As KeyEventArgs) Handles lvRecycledItems.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete
                PerformDelete()
        End Select
    End Sub

    ''' <summary>
    ''' Permanently removes the single selected recycled folder after confirmation when the project
    ''' is not read-only. The list is reloaded after a confirmed delete even if removal failed or
    ''' nothing was selected.
    ''' </summary>
    Private Sub PerformDelete()
        Dim strErr As String
        Dim result As DialogResult

        If CurrentProject.IsReadOnly = False Then
            '*******************************************************************
            'Verify the files aren't being deleted needlessly by user
            '*******************************************************************
            result = VeltaLiaMessageBox.ShowConfirmMessage("Are you sure you want to delete this item and all of its associated files?", MessageBoxButtons.YesNo, MessageBoxIcon.Question, False, "")

            If result = System.Windows.Forms.DialogResult.Yes Then
                '*******************************************************************
                'Perform Delete
                '*******************************************************************
                Dim qtNode As VeltaLiaGraphNode = SelectedNode
                If qtNode IsNot Nothing Then
                    'Permanently Delete the folder, its subfolders, and all the files
                    strErr = CurrentProject.ProjectGraph.RemoveFromRecycling(qtNode)
                    If strErr <> String.Empty Then VeltaLiaMessageBox.ShowError(strErr, "", False, "")
                End If
                LoadDeletedFoldersListView()
            End If
        Else
            VeltaLiaMessageBox.ShowMessage("The project needs to be checked out before you can perform this action.", False, "")
        End If
    End Sub

    ''' <summary>
    ''' Reloads only the folder list; the file list is reloaded by the file actions themselves.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        LoadDeletedFoldersListView()
    End Sub

    ''' <summary>
    ''' Checks every recycled item so that the delete button then removes all of them.
    ''' </summary>
    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        For Each objItem As ListViewItem In Me.lvRecycledItems.Items
            objItem.Checked = True
        Next
    End Sub
End Class
