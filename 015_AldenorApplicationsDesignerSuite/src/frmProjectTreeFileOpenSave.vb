' A modal open/save dialog that only lets the user pick folders of a project explorer tree and
' files in those folders. Initialize copies the caller's tree into tvFolders, tagging each copy
' with its source ProjectTreeNode and preselecting the node that matches the initial path or node.
' Selecting a folder fills lvFiles with that folder's files of the configured extension, and
' picking a file copies its name into txtFileName. OK builds the absolute path and checks whether
' the file exists according to Mode. It then stores the path in FileName and returns
' DialogResult.OK, while Cancel clears FileName. Initialize must run before the form is shown,
' since it fills the tree, the filter box and the button caption.
Imports Aldenor.IO
Imports Aldenor.Types
Imports System
Imports System.IO
Imports System.Threading.Thread
Imports System.Windows.Forms.Control
Imports System.ComponentModel
Imports System.Math
Imports System.Drawing


Public Class frmProjectTreeFileOpenSave
    ''' <summary>
    ''' Supplies the small icons for lvFiles and, through GetTheFileIconIndex, the icon index of
    ''' each listed file.
    ''' </summary>
    Public mFileServerImageList As New FileSystemImageList

    Private mvarProjectExplorerForm As TreeView
    ''' <summary>
    ''' Kept without a leading dot; a "." is prepended wherever a file name or a search pattern is
    ''' built from it.
    ''' </summary>
    Private mvarFileExtension As String = String.Empty
    Private mvarFileName As String = String.Empty
    Private mvarMode As OpenSaveMode
    Private mvarInitAbsolutePath As String = String.Empty
    Private mvarInitSourceTreeNode As TreeNode = Nothing
    Private mvarDontAllowUserToChangeFolder As Boolean = False
    ''' <summary>
    ''' Column of the last ascending sort, or -1 right after a reverse sort, so clicks on one column
    ''' alternate ascending, reverse, ascending. It starts at 0, so the first click on the name
    ''' column sorts in reverse.
    ''' </summary>
    Private lvFiles_LastColumnClicked As Integer

    Public Enum OpenSaveMode
        [Open] = 1
        SaveAs = 2
    End Enum

#Region "Properties"
    Public Property ProjectExplorerTree() As TreeView
        Get
            Return mvarProjectExplorerForm
        End Get

        Set(ByVal sNewValue As TreeView)
            mvarProjectExplorerForm = sNewValue
        End Set
    End Property

    Public Property FileExtenstion() As String
        Get
            Return mvarFileExtension
        End Get

        Set(ByVal sNewValue As String)
            ' The value is passed through StrEnsureNoPrefix with "." before being stored, so
            ' callers may pass "frm" or ".frm".
            mvarFileExtension = Aldenor.Types.SwString.StrEnsureNoPrefix(sNewValue, ".")
        End Set
    End Property

    Public Property FileName() As String
        Get
            Return mvarFileName
        End Get

        Set(ByVal sNewValue As String)
            mvarFileName = sNewValue
        End Set
    End Property

    Public Property Mode() As OpenSaveMode
        Get
            Return mvarMode
        End Get

        Set(ByVal sNewValue As OpenSaveMode)
            mvarMode = sNewValue
        End Set
    End Property

    Private Property InitAbsolutePath() As String
        Get
            Return mvarInitAbsolutePath
        End Get

        Set(ByVal sNewValue As String)
            mvarInitAbsolutePath = sNewValue
        End Set
    End Property

    Private Property InitSourceTreeNode() As TreeNode
        Get
            Return mvarInitSourceTreeNode
        End Get

        Set(ByVal sNewValue As TreeNode)
            mvarInitSourceTreeNode = sNewValue
        End Set
    End Property

    ' don't let the user select a different folder
    Public Property DontAllowUserToChangeFolder() As Boolean
        Get
            Return mvarDontAllowUserToChangeFolder
        End Get

        Set(ByVal sNewValue As Boolean)
            mvarDontAllowUserToChangeFolder = sNewValue
        End Set
    End Property
#End Region

    ''' <summary>
    ''' InitAbsolutePath and InitSourceTreeNode are assigned before CopyProjectTree runs, because
    ''' the copy compares every node against them to choose the initial selection.
    ''' </summary>
    Public Sub Initialize(ByVal tvExplorer As TreeView, ByVal intMode As OpenSaveMode, ByVal strDialogTitle As String, ByVal strFileName As String, ByVal strFileFilter As String, ByVal strFileExtension As String, Optional ByVal strInitAbsolutePath As String = "", Optional ByVal tnInitSourceTreeNode As TreeNode = Nothing)
        ProjectExplorerTree = tvExplorer
        Mode = intMode

        Me.Text = strDialogTitle

        ' Only the text before the first "|" is shown, e.g. "Forms (*.frm)|*.frm" shows "Forms
        ' (*.frm)". The list itself is filtered by FileExtenstion, not by this pattern.
        cbxFileFilter.Items.Add(StrLeftBeforeString(strFileFilter, "|", strFileFilter))
        cbxFileFilter.SelectedIndex = 0    ' always select the first item

        ' set values
        txtFileName.Text = strFileName

        FileExtenstion = Aldenor.Types.SwString.StrEnsureNoPrefix(strFileExtension, ".")
        InitAbsolutePath = strInitAbsolutePath
        InitSourceTreeNode = tnInitSourceTreeNode

        Select Case intMode
            Case OpenSaveMode.Open
                btnOK.Text = "&Open"
            Case OpenSaveMode.SaveAs
                btnOK.Text = "&Save"
        End Select

        ' set list view image list
        lvFiles.SmallImageList = mFileServerImageList.SmallImageList

        ' Setting SelectedNode during the copy raises AfterSelect, which fills the file list for
        ' the preselected folder.
        CopyProjectTree()

        EnableDisableControls()
    End Sub

    ''' <summary>
    ''' Only the first root node of ProjectExplorerTree is copied, so that tree must have at least
    ''' one root.
    ''' </summary>
    Private Sub CopyProjectTree()
        tvFolders.ImageList = ProjectExplorerTree.ImageList

        ' copy the root node
        Dim node As ProjectTreeNode = CType(ProjectExplorerTree.Nodes(0), ProjectTreeNode)
        Dim tnRoot As TreeNode = CopyTreeNode(node)
        tvFolders.Nodes.Add(tnRoot)

        ' select the root in the destination folder tree
        If SwFile.FileSpecEqual(node.FolderActualFullPath(), InitAbsolutePath) OrElse node Is InitSourceTreeNode Then
            tvFolders.SelectedNode = tnRoot
            tnRoot.EnsureVisible()
        End If

        ' copy the child nodes of the root node
        Dim childNode As ProjectTreeNode
        ' The loop variable is typed ProjectTreeNode, so every child in the source tree must be a
        ' ProjectTreeNode or the cast fails.
        For Each childNode In node.Nodes
            CopyProjectTree(childNode, tnRoot)
        Next
    End Sub

    ' Creates a copy of the specified treenode.
    ' This function copies the Text, ImageIndex and SelectedImageIndex.
    Private Function CopyTreeNode(ByVal tnSource As ProjectTreeNode) As TreeNode
        Dim tnDest As New TreeNode
        tnDest.Text = tnSource.Text
        tnDest.ImageIndex = tnSource.ImageIndex
        tnDest.SelectedImageIndex = tnSource.SelectedImageIndex
        ' The source node is kept in Tag so SelectedFolderFullPath can get the real folder path
        ' back from the copied node.
        tnDest.Tag = tnSource

        Return tnDest
    End Function

    ' Recursive routine which copies the specified treenode and the treenode's child treenodes.
    Private Sub CopyProjectTree(ByVal tnSource As ProjectTreeNode, ByVal tnDestParent As TreeNode)
        ' copy the src node
        Dim tnDest As TreeNode = CopyTreeNode(tnSource)

        ' add then copied node to the treeview
        tnDestParent.Nodes.Add(tnDest)

        ' select in the destination folder tree
        If SwFile.FileSpecEqual(tnSource.FolderActualFullPath(), InitAbsolutePath) OrElse tnSource Is InitSourceTreeNode Then
            tvFolders.SelectedNode = tnDest
            tnDest.EnsureVisible()
        End If

        ' copy the child nodes of the source node
        Dim srcChildNode As ProjectTreeNode
        For Each srcChildNode In tnSource.Nodes
            CopyProjectTree(srcChildNode, tnDest)
        Next
    End Sub

    ''' <summary>
    ''' Returns an empty string when no folder is selected, which RefreshFileList treats as "nothing
    ''' to list".
    ''' </summary>
    Private Function SelectedFolderFullPath() As String
        Dim tnSelectedNode As TreeNode = tvFolders.SelectedNode
        If tnSelectedNode Is Nothing Then
            SelectedFolderFullPath = String.Empty
        Else
            Dim ptnSelectedNode As ProjectTreeNode = CType(tnSelectedNode.Tag, ProjectTreeNode)
            SelectedFolderFullPath = ptnSelectedNode.FolderActualFullPath()
        End If
    End Function

    Private Sub tvFolders_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvFolders.BeforeSelect
        ' TreeView raises BeforeSelect for programmatic selection too. If this flag is set before
        ' Initialize, the preselection made during the copy is also cancelled.
        If DontAllowUserToChangeFolder Then e.Cancel = True
    End Sub

    Private Sub tvFolders_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvFolders.AfterSelect
        ' The file list is rebuilt first, then the OK button is re-evaluated for the new
        ' selection.
        RefreshFileList()
        EnableDisableControls()
    End Sub

#Region " OK Button "
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strFileName As String = txtFileName.Text

        ' Name the file a default extension.
        strFileName = StrEnsureSuffix(strFileName, "." & FileExtenstion, False)

        ' The extension is added only when it is missing: "Main" with extension "frm" and folder
        ' "C:\Proj\Forms" gives "C:\Proj\Forms\Main.frm".
        Dim strAbsoluteFile As String = SwFile.FileSpecWithTrailingSlash(SelectedFolderFullPath) & strFileName

        ' if saving make sure the file does not yet exist.
        Select Case Mode
            ' Overwriting an existing file needs the user's confirmation. The dialog writes
            ' nothing itself; the caller acts on FileName.
            Case OpenSaveMode.SaveAs
                If SwFile.FileExists(strAbsoluteFile) Then

                    If MessageBox.Show("The file " & strFileName & " already exists.  Do you want to replace the existing file?", "Designer Suite", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = System.Windows.Forms.DialogResult.No Then
                        Exit Sub
                    End If
                End If
            Case OpenSaveMode.Open
                If Not SwFile.FileExists(strAbsoluteFile) Then
                    MessageBox.Show("The file " & strFileName & " does not exist.", "Designer Suite", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
        End Select

        ' set return vairables
        FileName = strAbsoluteFile

        ' set return code and quit
        DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub
#End Region

#Region " Cancel Button "
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' An empty FileName lets the caller detect a cancel without checking DialogResult.
        Me.FileName = String.Empty

        ' set return code and quit
        DialogResult = System.Windows.Forms.DialogResult.Cancel

        Me.Close()
    End Sub

#End Region

#Region "txtFileName"

    Private Sub txtFileName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFileName.KeyPress
        ' Enter behaves like clicking OK, but only while OK is enabled. Handled stops the key from
        ' reaching the text box.
        If e.KeyChar = ControlChars.Cr Then
            If btnOK.Enabled Then
                e.Handled = True
                btnOK_Click(Me, New EventArgs())
            End If
        End If
    End Sub
    Private Sub txtFileName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        EnableDisableControls()
    End Sub

#End Region

#Region " Methods "
    Private Sub EnableDisableControls()
        ' OK requires a selected folder and a file name that is not blank after trimming.
        btnOK.Enabled = Not (tvFolders.SelectedNode Is Nothing) AndAlso (txtFileName.Text.Trim <> String.Empty)
    End Sub

    Private Sub RefreshFileList()
        Dim strFolderFullPath As String = SelectedFolderFullPath()
        ' With no folder selected, the list is not cleared and keeps its previous items.
        If strFolderFullPath = String.Empty Then Exit Sub

        Dim astrFiles As String()

        ' get the files
        astrFiles = SwDirectory.DirectoryGetFiles(strFolderFullPath, "*." & FileExtenstion)

        ' add the files to the list control
        lvFiles.Items.Clear()

        ' if the array is not empty
        If Not astrFiles Is Nothing Then
            ' Reached only if DirectoryGetFiles returned an array; a Nothing result leaves the
            ' list empty.
            Dim strAbsoluteFile As String

            ' Files whose names start with "_~" are skipped and never listed.
            For Each strAbsoluteFile In astrFiles
                ' filter out objects begin with _~
                If SwFile.FileSpecFileName(strAbsoluteFile).StartsWith("_~") Then
                Else
                    ' Each item has three columns: name, size in KB with a " KB" suffix, and last
                    ' write time. This order matches the column cases in lvFiles_ColumnClick.
                    lvFiles.Items.Add(New ListViewItem(New String() {SwFile.FileSpecFileName(strAbsoluteFile), StrFormatByteCountKB(SwFile.FileSize(strAbsoluteFile)) & " KB", Aldenor.Types.SwDate.Format(File.GetLastWriteTime(strAbsoluteFile), "m/d/yyyy h:mm ampm")}, mFileServerImageList.GetTheFileIconIndex(strAbsoluteFile)))
                End If
            Next
        End If

        lvFiles.Refresh()

    End Sub

    Private Sub lvFiles_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvFiles.ColumnClick

        Dim blnReverseSort As Boolean
        ' A second click on the same column reverses the sort; a click on a different column sorts
        ' ascending.
        If e.Column = Me.lvFiles_LastColumnClicked Then blnReverseSort = True

        Dim enuSortDataType As Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes

        Select Case e.Column
            Case 0   ' name
                enuSortDataType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.Text

            Case 1   ' size
                enuSortDataType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.Int64

            Case 2   ' date modified
                enuSortDataType = Aldenor.Windows.Forms.SwListViewItemComparer.ListViewItemDataTypes.DateTime
        End Select

        ' Assigning a new comparer makes the ListView re-sort its items at once.
        lvFiles.ListViewItemSorter = New Aldenor.Windows.Forms.SwListViewItemComparer(e.Column, enuSortDataType, blnReverseSort)

        If blnReverseSort Then
            Me.lvFiles_LastColumnClicked = -1
        Else
            Me.lvFiles_LastColumnClicked = e.Column
        End If

    End Sub

    Private Sub lvFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFiles.SelectedIndexChanged
        If lvFiles.SelectedItems.Count > 0 Then
            ' Changing the text raises TextChanged, which re-evaluates the OK button; clearing the
            ' selection leaves the typed name unchanged.
            txtFileName.Text = Me.lvFiles.SelectedItems.Item(0).Text
        End If
    End Sub

#End Region

End Class
