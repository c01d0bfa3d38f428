' Mirrors a tree of graph nodes and their logical files onto a folder on disk, and brings changes
' back. LogicalToPhysicalSyncronization gets a working folder from GetStartFolder. CopyToPhysical
' then walks the node and its children recursively, copying newer logical files out and deleting
' disk files and folders that have no logical counterpart. PhysicalToLogicalSyncronization runs
' CopyFromPhysical over the same folder layout, adding or updating logical files from newer disk
' files and logging each result to a message collection. Both directions share one progress form:
' each recursive call increments it once, and each public method closes it when finished.
Imports Aldenor.Types
Imports Aldenor.IO
Imports Aldenor.Data
Imports Aldenor.Security
Imports System.IO
Imports Aldenor.Qt.Node.Graph

Namespace Node.Files
    Public Class VeltaLiaLogicalPhysicalFolderSyncronization
        ''' <summary>
        ''' Subfolder appended to the node folder path from the file manager to form the working
        ''' area that GetStartFolder maps to a drive.
        ''' </summary>
        Private Const PhysicalFolderName As String = "_~DS Working"
        ''' <summary>
        ''' Created with the class and used even when progress display is off, because the recursive
        ''' copies always call IncrementMainProgress on it and the outbound walk reads its Abort
        ''' flag.
        ''' </summary>
        Private mvarProgressForm As New VeltaLiaProgressForm

#Region " Properties "

        Protected Property ProgressForm() As VeltaLiaProgressForm
            Get
                Return mvarProgressForm
            End Get
            Set(ByVal Value As VeltaLiaProgressForm)
                mvarProgressForm = Value
            End Set
        End Property

#End Region


#Region " Public Methods "

        Public Function LogicalToPhysicalSyncronization(ByVal qtGraphNode As VeltaLiaGraphNode, ByRef strError As String, Optional ByVal boolShowProgress As Boolean = True) As String
            Dim strStartFolder As String
            Dim strPhysicalStartFolder As String
            Dim arrStrFolders() As String

            If boolShowProgress = True Then
                With ProgressForm
                    .Text = "Preparing Designer Suite Files"
                    .MainMessage = "Copying Folders..."
                    ' Each visited node, the root included, increments the bar once during the
                    ' recursive walk.
                    .MainProgressMaximum = qtGraphNode.GetDescendentChildren(False).Count
                    .ResetMainProgress()
                    .Show()
                End With
            End If


            ' The start folder is either a substituted drive root or the real working folder, and
            ' it is created if missing.
            strStartFolder = GetStartFolder(qtGraphNode)
            strStartFolder = SwFile.FileSpecWithTrailingSlash(strStartFolder)
            SwDirectory.DirectoryEnsureExists(strStartFolder)

            ' The node's own name becomes the top folder under the start folder, e.g. start Z:\
            ' and node name Plans give Z:\Plans.
            strPhysicalStartFolder = strStartFolder & qtGraphNode.Name.Value

            ' If the start folder holds exactly one subfolder under another name, it is moved to
            ' the node's name so its existing contents are kept and only newer files are copied
            ' over it; with zero or several subfolders nothing is moved.
            arrStrFolders = SwDirectory.DirectoryGetDirectories(strStartFolder)
            If arrStrFolders IsNot Nothing AndAlso arrStrFolders.Length = 1 Then
                If arrStrFolders(0) <> strPhysicalStartFolder Then
                    SwDirectory.DirectoryMove(arrStrFolders(0), strPhysicalStartFolder)
                End If
            End If

            ' Errors come back through the ByRef strError; a cancel returns no error from the
            ' walk, so it is detected here from the Abort flag instead.
            strError = CopyToPhysical(strPhysicalStartFolder, qtGraphNode, boolShowProgress)

            If strError <> String.Empty Then
                'error copying data.
            Else
                If ProgressForm.Abort Then
                    strError = "The action as been canceled by the user."
                Else

                End If
            End If

            ' Closed on every path, even when it was never shown.
            ProgressForm.Close()

            ' The folder path is returned even after an error or cancel, so callers must check
            ' strError.
            Return strPhysicalStartFolder

        End Function

        ''' <summary>
        ''' Syncs one node into strCurrentFolder, then recurses into each child under its physical
        ''' folder name. The first version-check or child error is returned at once and skips the
        ''' cleanup passes; file copy failures only go to the debug output.
        ''' </summary>
        Private Function CopyToPhysical(ByVal strCurrentFolder As String, ByVal qtGraphNode As VeltaLiaGraphNode, Optional ByVal boolShowProgress As Boolean = True) As String
            Dim strError As String = String.Empty
            Dim qtChildNodeList As VeltaLiaGraphNodeList
            Dim qtFileList As VeltaLiaFileList
            Dim strPhysicalFolderList() As String

            Dim strFiles() As String
            Dim qtFileNode As VeltaLiaFileNode
            Dim strPhysicalFileName As String
            Dim strCopyError As String
            Dim strLogicalFileName As String
            Dim qtFileNodeLogical As VeltaLiaFileNode

            Dim strPhysicalFolder As String
            Dim strFolder As String
            Dim qtChildNode As VeltaLiaGraphNode

            Dim strPhysicalFolderName As String

            ProgressForm.IncrementMainProgress()

            SwDirectory.DirectoryEnsureExists(strCurrentFolder)
            strCurrentFolder = SwFile.FileSpecWithTrailingSlash(strCurrentFolder)

            'Check collection for new or updated files
            qtFileList = qtGraphNode.GetFileList(False, "", "")
            ' The disk listing is taken before any copy, so the deletion pass below only sees
            ' files that were already there.
            strFiles = SwDirectory.DirectoryGetFiles(strCurrentFolder)

            For Each qtFileNode In qtFileList
                'before we save back check that we will save the latest version of the file
                qtFileNode.EnsureLatestVersion(strError, False)
                ' A failed version check stops the whole walk, leaving later files and folders
                ' untouched.
                If strError <> String.Empty Then
                    Return strError
                End If
                'else
                strPhysicalFileName = strCurrentFolder & qtFileNode.Name.Value
                ' An existing copy is overwritten only when the logical file's last modified date
                ' is later than the disk file's write time; an equal or older date leaves it as
                ' is.
                If SwFile.FileExists(strPhysicalFileName) Then
                    'file already exists
                    If qtFileNode.GetFileLastModifiedDate > SwFile.FileGetLastWriteTime(strPhysicalFileName) Then
                        strCopyError = SwFile.FileCopy(qtFileNode.FileFullPath, strPhysicalFileName, True)
                        If strCopyError <> String.Empty Then
                            ' couldn't copy the file, error is in strCopyError
                            Debug.WriteLine("Error Copying file: " & strCopyError)
                        End If
                    End If

                Else
                    ' New files are copied only if the full target path is under 256 characters,
                    ' e.g. a 255-character path is copied and a 256-character one is skipped with
                    ' a debug note.
                    If strPhysicalFileName.Length < 256 Then
                        strCopyError = SwFile.FileCopy(qtFileNode.FileFullPath, strPhysicalFileName, True)
                        If strCopyError <> String.Empty Then
                            ' couldn't copy the file, error is in strCopyError
                            Debug.WriteLine("Error Copying file: " & strCopyError)
                        End If
                    Else
                        Debug.WriteLine("The file path is too long. Lenght: " & strPhysicalFileName.Length & ", FilePath: " & strPhysicalFileName)
                    End If
                End If
            Next

            ' Any disk file whose name has no match in this node's file list is deleted, so files
            ' removed or renamed logically disappear from the folder.
            If strFiles IsNot Nothing Then
                For Each strPhysicalFileName In strFiles
                    strLogicalFileName = SwFile.FileSpecFileName(strPhysicalFileName)

                    'delete the file from the physical directory, since the logical file no longer exists.
                    qtFileNodeLogical = qtFileList.FindByFileName(strLogicalFileName, False)
                    If qtFileNodeLogical Is Nothing Then
                        SwFile.FileDelete(strPhysicalFileName, False)
                    End If
                Next
            End If

            ' recurse sub folders
            qtChildNodeList = qtGraphNode.GetChildNodes()
            ' The subfolder listing is also taken before recursion creates any child folders.
            strPhysicalFolderList = SwDirectory.DirectoryGetDirectories(strCurrentFolder)

            For Each qtChildNode In qtChildNodeList
                ' On cancel strError is still empty here, so the return signals no error and the
                ' caller reads Abort itself; the orphan-folder cleanup below is skipped.
                If ProgressForm.Abort Then
                    Return strError
                End If
                ' Child folders are named by GetPhyiscalFolderName, not by node name, and the same
                ' name is used to match folders in the cleanup pass.
                strPhysicalFolder = strCurrentFolder & qtChildNode.GetPhyiscalFolderName

                strError = CopyToPhysical(strPhysicalFolder, qtChildNode, boolShowProgress)
                If strError <> String.Empty Then
                    Return strError
                End If

                If ProgressForm.Abort Then
                    Return strError
                End If

            Next

            'check the directory for any folders that don't exist in the logical directory
            If strPhysicalFolderList IsNot Nothing Then
                For Each strFolder In strPhysicalFolderList
                    strPhysicalFolderName = SwDirectory.DirectoryGetFolderName(strFolder)
                    ' Folders whose name matches no child node's physical folder name are deleted
                    ' together with their contents.
                    If qtChildNodeList.FindByPhysicalFolderName(strPhysicalFolderName) Is Nothing Then
                        'remove the directory since the logical node is not found
                        SwDirectory.DirectoryDelete(strFolder, True)
                    End If
                Next
            End If

            Return strError
        End Function

        ''' <summary>
        ''' Shared so it can be called without an instance. Ensures the working folder exists, then
        ''' maps it to a free drive letter and returns that drive root, or the real folder path when
        ''' mapping fails.
        ''' </summary>
        Public Shared Function GetStartFolder(ByVal qtGraphNode As VeltaLiaGraphNode) As String
            Dim strStartFolder As String
            Dim strDriveSpec As String
            Dim intDriveNumber As Integer
            Dim strDriveLetter As String
            Dim strError As String

            strStartFolder = qtGraphNode.FileManager.GetNodeFolderPath(True, True, "") & PhysicalFolderName
            SwDirectory.DirectoryEnsureExists(strStartFolder)

            'Find a drive letter to substitute to
            strDriveSpec = String.Empty
            ' Scans from Z down to A (Chr(26 + 64) is Z, Chr(1 + 64) is A) and takes the first
            ' letter not in use, so the highest free letter wins.
            For intDriveNumber = 26 To 1 Step -1
                strDriveLetter = Chr(intDriveNumber + 64).ToString
                If SwDriveMappings.DriveInUse(strDriveLetter) = False Then
                    strDriveSpec = strDriveLetter & ":\"
                    Exit For
                End If
            Next

            strError = String.Empty
            SwDriveMappings.AddSubstDrive(strDriveSpec, strStartFolder, strError)
            ' On mapping failure the real folder path is returned, so callers get a usable start
            ' folder either way.
            If strError <> String.Empty Then
                Debug.WriteLine("Unable to use mapped drive " & strDriveSpec & ": " & strError)
                Return strStartFolder
            Else
                Return strDriveSpec
            End If


        End Function

        ''' <summary>
        ''' Pulls changes from the folder tree back into the node graph. It adds and updates but
        ''' never deletes, and it reports per-file results through messages.
        ''' </summary>
        Public Function PhysicalToLogicalSyncronization(ByVal qtGraphNode As VeltaLiaGraphNode, ByVal strStartFolder As String, ByVal messages As SwMessageCollection, Optional ByVal boolShowProgress As Boolean = True) As String
            Dim strError As String

            strError = String.Empty
            If boolShowProgress = True Then
                With ProgressForm
                    .Text = "Retrieving Designer Suite Files"
                    .MainMessage = "Copying Folders..."
                    .MainProgressMaximum = qtGraphNode.GetDescendentChildren(False).Count
                    .ResetMainProgress()
                    .Show()
                End With
            End If

            strStartFolder = SwFile.FileSpecWithTrailingSlash(strStartFolder)

            strError = CopyFromPhysical(strStartFolder, qtGraphNode, messages, boolShowProgress)

            ProgressForm.Close()

            Return strError

        End Function

        ''' <summary>
        ''' Each disk file is matched by file name to this node's logical files: unknown names are
        ''' added, and matched names are added again with the update flag when the disk copy is
        ''' newer.
        ''' </summary>
        Private Function CopyFromPhysical(ByVal strCurrentFolder As String, ByVal qtGraphNode As VeltaLiaGraphNode, ByVal messages As SwMessageCollection, Optional ByVal boolShowProgress As Boolean = True) As String
            Dim strError As String = String.Empty
            Dim qtGraphChildNodeList As VeltaLiaGraphNodeList
            Dim qtFileList As VeltaLiaFileList
            Dim strPhysicalFileList() As String
            Dim strPhysicalFileName As String
            Dim strLogicalFileName As String
            Dim qtFileNodeLogical As VeltaLiaFileNode
            Dim qtGraphChildNode As VeltaLiaGraphNode
            Dim strPhyiscalFolder As String
            Dim datLastModifiedDate As Date

            ProgressForm.IncrementMainProgress()

            strCurrentFolder = SwFile.FileSpecWithTrailingSlash(strCurrentFolder)

            'Check collection for new or updated files
            qtFileList = qtGraphNode.GetFileList(False, "", "")
            strPhysicalFileList = SwDirectory.DirectoryGetFiles(strCurrentFolder)

            If strPhysicalFileList IsNot Nothing Then
                For Each strPhysicalFileName In strPhysicalFileList
                    strLogicalFileName = SwFile.FileSpecFileName(strPhysicalFileName)
                    qtFileNodeLogical = qtFileList.FindByFileName(strLogicalFileName, False)

                    If qtFileNodeLogical Is Nothing Then

                        strError = qtGraphNode.FileManager.AddFileToNode(strPhysicalFileName, Nothing, False)
                        If strError <> String.Empty Then
                            ' Substring(2) drops the first two characters, e.g. the drive spec Z:
                            ' from Z:\Plans\a.txt, leaving \Plans\a.txt.
                            messages.AddMessage("Error adding new file '" & strPhysicalFileName.Substring(2) & "': " & strError, SwMessageType.Warning, 0, 0)
                        Else
                            messages.AddMessage("Added new file '" & strPhysicalFileName.Substring(2) & "'", SwMessageType.Success, 0, 0)
                        End If

                    Else
                        datLastModifiedDate = qtFileNodeLogical.GetFileLastModifiedDate
                        If datLastModifiedDate < SwFile.FileGetLastWriteTime(strPhysicalFileName) Then
                            'file already exists
                            strError = qtGraphNode.FileManager.AddFileToNode(strPhysicalFileName, Nothing, True)
                            If strError <> String.Empty Then
                                messages.AddMessage("Error updating file '" & strPhysicalFileName.Substring(2) & "': " & strError, SwMessageType.Warning, 0, 0)
                            Else
                                messages.AddMessage("Updated file '" & strPhysicalFileName.Substring(2) & "'", SwMessageType.Success, 0, 0)
                            End If

                        End If
                    End If

                    ' Cleared after each file so a failed add is reported only as a warning
                    ' message and does not stop the loop or reach the caller.
                    strError = String.Empty

                Next
            End If


            qtGraphChildNodeList = qtGraphNode.GetChildNodes()

            For Each qtGraphChildNode In qtGraphChildNodeList
                ' Child folders follow GetPhyiscalFolderName, matching the layout CopyToPhysical
                ' writes; disk folders with no matching child node are not visited.
                strPhyiscalFolder = strCurrentFolder & qtGraphChildNode.GetPhyiscalFolderName

                strError = CopyFromPhysical(strPhyiscalFolder, qtGraphChildNode, messages, boolShowProgress)
                If strError <> String.Empty Then
                    Exit For
                End If
            Next

            Return strError
        End Function

#End Region

    End Class
End Namespace
