' Exports a container node's tree of folders and files to a folder on disk. Initialize stores the
' container, disables both buttons and sizes the progress bar from the container's descendant
' list. Picking a folder enables Export. Export checks that the folder exists, resets the cancel
' flag and calls ExportFolders, which walks the nodes recursively. At each node it makes a
' matching subfolder, copies in the node's files except deleted ones, and then descends into the
' child nodes. Abort only sets a flag, and that flag is checked as each node is entered.
Imports Aldenor.Data
Imports Aldenor.Windows.Forms
Imports Aldenor.IO
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Containers

Public Class VeltaLiaFormExportFolders
   Private mvarSystemContainer As VeltaLiaContainerNode

   ''' <summary>
   ''' Set by Abort and read at the start of each ExportFolders call, so cancelling takes effect
   ''' between nodes, not during a node's file copy.
   ''' </summary>
   Private mvarCancel As Boolean = False

   Public Sub Initialize(ByVal qtContainer As VeltaLiaContainerNode)
      mvarSystemContainer = qtContainer

      btnExport.Enabled = False
      btnAbort.Enabled = False

      Dim nodeList As VeltaLiaGraphNodeList = ContainerNode.GetDescendentChildren(False)
      Dim lvIndex As Integer = 0

      Dim blnFirstFile As Boolean = False

      ' ExportFolders advances the bar one step for each node it visits, the root included.
      pbExport.Maximum = nodeList.Count

   End Sub

   Public Property ContainerNode() As VeltaLiaContainerNode
      Get
         Return (mvarSystemContainer)
      End Get
      Set(ByVal Value As VeltaLiaContainerNode)
         mvarSystemContainer = Value
      End Set
   End Property

   Private Sub fnbExportTo_FolderNameChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles fnbExportTo.FolderNameChanged
      ' An empty folder name disables Export again.
      btnExport.Enabled = (fnbExportTo.FolderName <> String.Empty)
   End Sub

   Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
      If SwDirectory.DirectoryExists(fnbExportTo.FolderName) = False Then
         Dim msg As String = "The destination folder '" & fnbExportTo.FolderName & "' does not exist."
         Qt.UI.Application.VeltaLiaMessageBox.ShowMessage(msg)
         Return
      End If

      ' Cleared so that a cancel from an earlier run does not end this run at once.
      mvarCancel = False

      lblMessage.Visible = True
      btnAbort.Enabled = True

      pbExport.Value = 0

      SwForm.HourglassOn(Me)

      ExportFolders(ContainerNode, fnbExportTo.FolderName)

      ' After a cancel the form stays open so the export can be retried; after success it is
      ' hidden.
      If mvarCancel = True Then
         Dim msg As String = "The Export has been canceled by the user."
         Qt.UI.Application.VeltaLiaMessageBox.ShowMessage(msg)
      Else
         Dim msg As String = "Export complete."
         Qt.UI.Application.VeltaLiaMessageBox.ShowMessage(msg)
         Hide()
      End If

      btnAbort.Enabled = False

      SwForm.HourglassOff(Me)
   End Sub

   Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
      mvarCancel = True
   End Sub

   Public Overridable Sub ExportFolders(ByVal qtGraphNode As VeltaLiaGraphNode, ByVal strExportFolder As String)
      If mvarCancel = True Then
         Return
      End If

      lblMessage.Text = "Exporting Item " & qtGraphNode.Name.Value & "..."
      SwProgressBar.IncrementValue(pbExport)

      ' 1. Create the Destination folder
      Dim strDestinationFolder As String = SwFile.FileSpecWithTrailingSlash(strExportFolder)

      ' 2. Add folderName
      If chkIncludeTypeCodes.Checked Then
         ' The type-code option picks the physical folder name over the display name as the folder
         ' name for this level.
         strDestinationFolder = strDestinationFolder & qtGraphNode.GetPhyiscalFolderName
      Else
         strDestinationFolder = strDestinationFolder & qtGraphNode.Name.Value
      End If
      ' The trailing separator is needed because file names and child folders are added by plain
      ' string concatenation.
      strDestinationFolder = SwFile.FileSpecWithTrailingSlash(strDestinationFolder)

      SwDirectory.DirectoryEnsureExists(strDestinationFolder)

      ' 3. Copy qtFiles to the destination folder
      qtGraphNode.FileManager.RefreshList()
      ' Files whose status is DeletedFile are skipped, so they are not copied out.
      For Each qtFile As VeltaLiaFileNode In qtGraphNode.GetFileList(True, String.Empty, String.Empty)
         If qtFile.FileStatus.Value <> VeltaLiaFileStatus.DeletedFile Then
            Dim strDestinationFile As String = strDestinationFolder & qtFile.Name.Value
            SwFile.FileCopy(qtFile.FileFullPath, strDestinationFile, True)
         End If
      Next qtFile

      ' 4. Recursive on all the Child folders
      For Each node As VeltaLiaGraphNode In qtGraphNode.GetChildNodes
         ' Each child gets this node's folder as its export root, so the disk layout nests the
         ' same way as the node tree.
         ExportFolders(node, strDestinationFolder)
      Next node

   End Sub
End Class
