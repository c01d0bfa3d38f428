' Keeps one graph node's folder under the project's file system root in step with a hidden XML
' index of its files and with the server. GetFileList reads the index, reconciles it with what is
' on disk, writes it back if anything changed and caches the result until RefreshList clears the
' cache. Most other members work on that cached list and persist it through SaveFiles or
' SaveFileListToXml. Server synchronization starts with UpdateIndexesFromServer, which records
' each file's server change status, and continues with the upload and download pairs that first
' size the work and then transfer it. A hidden hash of file write times lets GetTotalUploadSize
' skip its scan when the folder has not changed, and renaming the node moves its folder through a
' name-changing handler hooked up in the constructor.
Imports System.Xml
Imports Aldenor.Qt.Dx
Imports Aldenor.IO
Imports Aldenor.Xml
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.Node.ServerFiles
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Types
Imports Aldenor.Qt.Node.Graph


Namespace Node.Files

    ''' <summary>
    ''' The interface members it implements are the server synchronization entry points (index
    ''' update, upload and download sizing, and transfers); everything else is reached directly by
    ''' callers holding this manager.
    ''' </summary>
    Public Class VeltaLiaFileManager
        Implements IVeltaLiaNodeDataManager

        ''' <summary>
        ''' The node whose files are managed; its Name and QTNID together form the folder name, so
        ''' both must be set before any path method is called.
        ''' </summary>
        Private mvarQtNode As VeltaLiaGraphNode
        Private mvarParentFileManager As VeltaLiaProjectFileManager
        ''' <summary>
        ''' Cached index of the node's files. It is meaningful only while mvarIsLoaded is True, and
        ''' it is replaced wholesale by the next GetFileList after a refresh.
        ''' </summary>
        Private mvarFileList As VeltaLiaFileList
        ''' <summary>
        ''' Cache flag for mvarFileList. GetFileList sets it after loading, and RefreshList clears
        ''' it to force a reload from the XML index and the disk.
        ''' </summary>
        Private mvarIsLoaded As Boolean = False
        Private WithEvents mvarCurrentGraph As VeltaLiaProjectGraph
        ''' <summary>
        ''' Gate checked by RefreshList. It is a single flag rather than a counter, so one
        ''' ResumeRefresh re-enables refreshing after any number of SuspendRefresh calls.
        ''' </summary>
        Private mvarAllowRefresh As Boolean = True

        ''' <summary>
        ''' Element and attribute names of the XML index. GetFileList queries "/Files/File"
        ''' literally, so renaming RootName or FileNodeName here also requires changing that XPath.
        ''' </summary>
        Private Class XmlFieldNames
            Public Const CurrentFileId As String = "CurrentFileId"
            Public Const RootName As String = "Files"
            Public Const FileNodeName As String = "File"
            Public Const FileIdName As String = "FileId"
            Public Const FileProperties As String = "Properties"
        End Class

        ''' <summary>
        ''' The index file name starts with "_~", which makes the directory scan in GetFileList skip
        ''' it. ComputeHash names it explicitly so that index rewrites still change the folder hash.
        ''' </summary>
        Private Class ManagedFiles
            Public Const XmlFile As String = "_~Files.xml"
        End Class

#Region "Properties"
        ''' <summary>
        ''' Hooks the node name's ValueChanging event so the folder on disk can be moved to the new
        ''' name, or the rename refused, before the name takes effect.
        ''' </summary>
        Public Sub New(ByVal qtn As VeltaLiaGraphNode, ByVal parentManager As VeltaLiaProjectFileManager)
            MyBase.New()
            mvarQtNode = qtn
            AddHandler CType(qtn.Name, VeltaLiaDxBase).ValueChanging, AddressOf Node_NameChanging

            mvarParentFileManager = parentManager
            ' Starts with an empty list and mvarIsLoaded False, so the first GetFileList call
            ' loads from disk.
            mvarFileList = New VeltaLiaFileList
        End Sub

        ''' <summary>
        ''' Every path built by this class hangs off this root. No path can be formed until the
        ''' parent manager exists.
        ''' </summary>
        Public ReadOnly Property ProjectFileSystemRoot() As String
            Get
                Return ParentFileManager.ProjectFileSystemRoot
            End Get
        End Property

        Public ReadOnly Property ParentFileManager() As VeltaLiaProjectFileManager
            Get
                Return mvarParentFileManager
            End Get
        End Property

        Public ReadOnly Property QtNode() As VeltaLiaGraphNode
            Get
                Return mvarQtNode
            End Get
        End Property

#End Region ' Properties

#Region "Folder Management"
        ''' <summary>
        ''' Returns the message from SwDirectory.DirectoryDelete, or an empty string when the folder
        ''' is absent or was deleted without a message. The cached file list is left untouched.
        ''' </summary>
        Public Function DeleteNodeFolder() As String
            Dim strOutput = String.Empty
            Dim strFolder = GetNodeFolderPath(False)

            'delete the entire folder
            If SwDirectory.DirectoryExists(strFolder) Then
                strOutput = SwDirectory.DirectoryDelete(strFolder, True)
                If strOutput <> String.Empty Then
                    Return strOutput
                End If
            End If
            Return strOutput
        End Function

        ''' <summary>
        ''' The node folder path already ends in a slash, so appending "Temp" gives
        ''' "&lt;root&gt;\Docs {12}\Temp", and "&lt;root&gt;\Docs {12}\Temp\" with the default
        ''' trailing slash. When boolEnsureExists is set, both the node folder and the Temp folder
        ''' are created.
        ''' </summary>
        Public Function GetTempFolder(Optional ByVal boolEnsureExists As Boolean = True, Optional ByVal boolWithTrailingSlash As Boolean = True) As String
            Dim strFolder = GetNodeFolderPath(boolEnsureExists) & "Temp"
            If boolEnsureExists Then SwDirectory.DirectoryEnsureExists(strFolder)

            If boolWithTrailingSlash Then
                strFolder = SwFile.FileSpecWithTrailingSlash(strFolder)
            End If

            Return strFolder
        End Function

        ''' <summary>
        ''' Builds the folder name as name, space, then the node id in braces. For example, "Docs"
        ''' with QTNID 12 gives "Docs {12}". Node_NameChanging relies on this "{id}" suffix to find
        ''' a folder whose name part is out of date. An empty strName falls back to the current node
        ''' name.
        ''' </summary>
        Public Function GetNodeFolderName(Optional ByVal strName As String = "") As String
            If strName = String.Empty Then strName = QtNode.Name.Value
            Return strName & " {" & QtNode.QTNID.Value & "}"
        End Function

        ''' <summary>
        ''' Unlike GetTempFolder, the defaults here neither create the folder nor add a trailing
        ''' slash. The trailing slash is forced on the node path before the sub-folder name is
        ''' appended.
        ''' </summary>
        Public Function GetNodeManagedFolder(ByVal strFolderName As String, Optional ByVal boolEnsureExists As Boolean = False, Optional ByVal boolWithTrailingSlash As Boolean = False) As String
            Dim strFolder As String = String.Empty

            strFolder = SwFile.FileSpecWithTrailingSlash(GetNodeFolderPath(boolEnsureExists)) & strFolderName
            If boolEnsureExists Then SwDirectory.DirectoryEnsureExists(strFolder)

            If boolWithTrailingSlash Then
                Return SwFile.FileSpecWithTrailingSlash(strFolder)
            End If

            Return strFolder
        End Function

        ''' <summary>
        ''' Only the node folder can be ensured; the file itself is neither created nor checked for
        ''' existence.
        ''' </summary>
        Public Function GetNodeManagedFile(ByVal strFileName As String, Optional ByVal boolEnsureFolderExists As Boolean = False) As String

            Dim strFilePath As String = String.Empty
            strFilePath = SwFile.FileSpecWithTrailingSlash(GetNodeFolderPath(boolEnsureFolderExists))

            strFilePath &= strFileName

            Return strFilePath
        End Function

        ''' <summary>
        ''' strNodeName overrides the current node name, which lets the rename handler compute the
        ''' target folder before the name changes. The default trailing slash is what lets callers
        ''' such as HashFileFP and CreateShadowFile append a file name directly.
        ''' </summary>
        Public Function GetNodeFolderPath(Optional ByVal boolEnsureExists As Boolean = False, Optional ByVal boolWithTrainlingSlash As Boolean = True, Optional ByVal strNodeName As String = "") As String

            Dim strResult As String

            strResult = SwFile.FileSpecWithTrailingSlash(ProjectFileSystemRoot) & GetNodeFolderName(strNodeName)

            If boolEnsureExists Then SwDirectory.DirectoryEnsureExists(strResult)

            If boolWithTrainlingSlash Then
                Return SwFile.FileSpecWithTrailingSlash(strResult)
            End If

            Return strResult

        End Function

#End Region ' Folder Management

#Region "FileList"

        Public Event FileListRefreshed(ByVal sender As Object, ByVal e As System.EventArgs)

        ''' <summary>
        ''' Reloading discards any in-memory changes to the cached list that were not yet saved with
        ''' SaveFiles. Files on disk are re-registered from scratch, but edits such as descriptions
        ''' or statuses are lost. While refreshing is suspended, this call does nothing and the
        ''' stale cache stays in use.
        ''' </summary>
        Public Sub RefreshList()
            If Not mvarAllowRefresh Then Exit Sub
            mvarIsLoaded = False
            GetFileList()

            ' Raised only after a reload has completed, so handlers that call GetFileList see the
            ' new list.
            RaiseEvent FileListRefreshed(Me, New EventArgs)
        End Sub

        Public Sub SuspendRefresh()
            mvarAllowRefresh = False
        End Sub

        ''' <summary>
        ''' Re-enables RefreshList without triggering a refresh itself; callers that need a fresh
        ''' list must call RefreshList afterwards.
        ''' </summary>
        Public Sub ResumeRefresh()
            mvarAllowRefresh = True
        End Sub

        ''' <summary>
        ''' The "_~" prefix keeps this file out of both the index scan and ComputeHash, so writing
        ''' the hash does not change the hash.
        ''' </summary>
        Private ReadOnly Property HashFileFP() As String
            Get
                Return GetNodeFolderPath() & "_~hash.txt"
            End Get
        End Property

        ''' <summary>
        ''' Produces a cheap change marker rather than a content hash. It sums the hash codes of the
        ''' last-write times of the visible user files plus the index file. Because addition does
        ''' not depend on order, file enumeration order does not matter; for instance, hash codes 5
        ''' and -3 give "2". The result is "" when the folder is missing and "0" when no file
        ''' qualifies.
        ''' </summary>
        Public Function ComputeHash() As String
            Dim lngTotalHash As Long
            Dim strFiles As String()

            'compute the hash value
            lngTotalHash = 0
            Dim strFolderPath = GetNodeFolderPath()
            'Check to see if there are any files in the folder
            If Not SwDirectory.DirectoryExists(strFolderPath) Then Return String.Empty
            strFiles = SwDirectory.DirectoryGetFiles(strFolderPath)
            If Not strFiles Is Nothing AndAlso strFiles.Length > 0 Then
                'Get the hash values from all files

                For Each strFile In strFiles
                    Dim strFileName = SwFile.FileSpecFileName(strFile)
                    ' The index file is counted even though it is hidden and starts with "_~", so
                    ' a saved status change also changes the hash. Other "_~" files, "~$" files
                    ' and hidden files are left out.
                    If strFileName.ToLower = "_~files.xml" OrElse (Not strFileName.StartsWith("_~") AndAlso Not strFileName.StartsWith("~$") AndAlso Not SwFile.FileIsHidden(strFile)) Then
                        lngTotalHash += SwFile.FileGetLastWriteTime(strFile).GetHashCode
                    End If
                Next
            End If
            Return lngTotalHash.ToString
        End Function

        ''' <summary>
        ''' Does nothing when the node folder does not exist, so saving the hash never creates the
        ''' folder. The hidden attribute is cleared around the write and set again afterwards.
        ''' </summary>
        Public Sub SaveHash()
            If Not SwDirectory.DirectoryExists(GetNodeFolderPath()) Then Exit Sub
            Dim strHash As String = ComputeHash()
            SwFile.FileSetHidden(HashFileFP, False)
            SwFile.FileWriteAll(HashFileFP, strHash)
            SwFile.FileSetHidden(HashFileFP, True)
        End Sub

        ''' <summary>
        ''' The first assignment holds the folder path, not a hash. A missing folder counts as
        ''' unchanged (nothing to upload), while a folder with no saved hash counts as changed, so
        ''' the first scan after the folder appears always runs.
        ''' </summary>
        Public Function CheckDirectoryChanged() As Boolean
            Dim strOldHash, strCurrentHash As String
            strCurrentHash = GetNodeFolderPath()
            If Not SwDirectory.DirectoryExists(strCurrentHash) Then Return False
            If Not SwFile.FileExists(HashFileFP) Then Return True
            strOldHash = SwFile.FileReadAll(HashFileFP)
            strCurrentHash = ComputeHash()

            'compare the hash values
            Return Not strCurrentHash.Equals(strOldHash)
        End Function

        ''' <summary>
        ''' Rebuilds the list in two passes. The first pass reads the XML entries and resolves their
        ''' statuses; the second scans the folder for files missing from the index. The index is
        ''' rewritten only when either pass changed something, and the cached result is then
        ''' returned until RefreshList.
        ''' </summary>
        Public Function GetFileList() As VeltaLiaFileList
            If mvarIsLoaded Then Return mvarFileList
            mvarFileList = New VeltaLiaFileList
            Dim boolChanged = False

            'Get the list of files from _~files.xml file (the database)
            Dim xmlFiles As XmlDocument = GetFilesXml()
            Dim xmlNodes As XmlNodeList = xmlFiles.SelectNodes("/Files/File")
            For Each xmlEachElement As XmlElement In xmlNodes
                ' A missing FileId attribute reads as 0. An entry with id 0 and Unknown status
                ' therefore resolves to NewFile or DeletedFile below, never to Normal or Shadowed.
                Dim intFileId As Integer = SwXml.GetAttributeInteger(xmlEachElement, XmlFieldNames.FileIdName, 0)
                Dim qtFile As New VeltaLiaFileNode()
                qtFile.FileManager = Me
                qtFile.FileId.Value = intFileId
                qtFile.LoadFromXml(xmlEachElement, True)

                'special condition: an empty name value is not allowed, meaning xml data is corrupted
                If qtFile.Name.Value <> String.Empty Then
                    'only add the item if it exists locally, or if it is shadowed or deleted
                    If SwFile.FileExists(qtFile.FileFullPath) OrElse qtFile.FileStatus.Value = VeltaLiaFileStatus.Shadowed _
                            OrElse qtFile.FileStatus.Value = VeltaLiaFileStatus.DeletedFile _
                            OrElse qtFile.FileStatus.Value = VeltaLiaFileStatus.Unknown Then
                        ' Entries whose file is gone and whose status is Normal or NewFile are not
                        ' added. They drop out of the index at the next save.
                        mvarFileList.AddIfNotExists(qtFile)
                    End If
                End If
                'if this item is unknown make sure the file status is correctly set.
                If qtFile.FileStatus.Value = VeltaLiaFileStatus.Unknown Then
                    ' Unknown status is resolved from whether the file is on disk and whether it
                    ' has a positive id. For example, id 7 with no local file becomes Shadowed,
                    ' and id 0 with a local file becomes NewFile. Because the same object was
                    ' already added above, the list sees the corrected status.
                    boolChanged = True
                    If SwFile.FileExists(qtFile.FileFullPath) Then
                        If qtFile.FileId.Value > 0 Then
                            qtFile.FileStatus.Value = VeltaLiaFileStatus.Normal
                        Else
                            qtFile.FileStatus.Value = VeltaLiaFileStatus.NewFile
                        End If
                    Else
                        If qtFile.FileId.Value > 0 Then
                            qtFile.FileStatus.Value = VeltaLiaFileStatus.Shadowed
                        Else
                            qtFile.FileStatus.Value = VeltaLiaFileStatus.DeletedFile
                        End If
                    End If
                End If
            Next
            ' Second pass: any visible file on disk without a live index entry is registered here
            ' with a fresh id and NewFile status.
            Dim strFolderPath = GetNodeFolderPath()
            If SwDirectory.DirectoryExists(strFolderPath) Then
                Dim strFiles As String() = SwDirectory.DirectoryGetFiles(strFolderPath)
                If Not strFiles Is Nothing AndAlso strFiles.Length > 0 Then
                    For Each strFile In strFiles
                        Dim strFileName = SwFile.FileSpecFileName(strFile)
                        ' The skip rules match the ones in ComputeHash, except that the index file
                        ' itself is skipped here as well.
                        If strFileName.StartsWith("_~") OrElse strFileName.StartsWith("~$") _
                                OrElse SwFile.FileIsHidden(strFile) Then Continue For
                        Dim qtFile = mvarFileList.FindByFileName(strFileName, False)

                        'check for a new file
                        If qtFile Is Nothing OrElse qtFile.FileStatus.Value = VeltaLiaFileStatus.DeletedFile Then
                            boolChanged = True

                            ' The list is saved once at the end rather than per file, so boolSave
                            ' is False here. A name held only by a DeletedFile entry gets a
                            ' second, new entry while the deleted one stays for the upload step.
                            RegisterNewFile(strFile, mvarFileList, False)

                            'check for a shadowed file that now exists locally
                        ElseIf qtFile.FileStatus.Value = VeltaLiaFileStatus.Shadowed Then
                            ' A shadowed file that has appeared on disk (for example, after a
                            ' download) is treated as present again.
                            qtFile.FileStatus.Value = VeltaLiaFileStatus.Normal
                        End If
                    Next

                End If
            End If
            If boolChanged Then SaveFileListToXml(mvarFileList)

            ' Set last, after the save, so a failure while loading leaves the cache marked as not
            ' loaded.
            mvarIsLoaded = True

            Return mvarFileList

        End Function

        ''' <summary>
        ''' Setting XmlResolver to Nothing stops XmlDocument from fetching external DTDs or entities
        ''' while loading. When no index exists yet, an empty in-memory document with
        ''' CurrentFileId="0" is returned and nothing is written to disk.
        ''' </summary>
        Public Function GetFilesXml() As XmlDocument
            Dim strFileName As String
            Dim xmlFiles As XmlDocument = New XmlDocument()
            Dim xmlRoot As XmlElement

            xmlFiles.XmlResolver = Nothing
            strFileName = GetNodeManagedFile(ManagedFiles.XmlFile)

            If SwFile.FileExists(strFileName) Then
                xmlFiles.Load(strFileName)
            Else
                xmlRoot = xmlFiles.CreateElement(XmlFieldNames.RootName)
                xmlFiles.AppendChild(xmlRoot)

                SwXml.SetAttributeValue(xmlRoot, XmlFieldNames.CurrentFileId, "0", True)
            End If

            Return xmlFiles

        End Function

        Public Function SaveFiles() As String

            ' Saves the cached list. If the cache is not loaded, GetFileList loads it first and
            ' may already save it during reconciliation.
            Return SaveFileListToXml(GetFileList)

        End Function

        Private Sub SaveFilesXml(ByVal xmlFiles As XmlDocument)
            Dim strFileName As String

            strFileName = GetNodeManagedFile(ManagedFiles.XmlFile)

            ' Called only for its side effect of creating the node folder before the index file is
            ' written into it; the returned path is ignored.
            GetNodeFolderPath(True)

            ' The hidden attribute is cleared around the write and restored afterwards.
            SwFile.FileSetHidden(strFileName, False)
            SwXml.Save(xmlFiles, strFileName)
            SwFile.FileSetHidden(strFileName, True)

        End Sub

        ''' <summary>
        ''' Writes a fresh document from the list, so any entry not in the list disappears from the
        ''' index. The CurrentFileId attribute created by GetFilesXml is not written here.
        ''' </summary>
        Private Function SaveFileListToXml(ByVal listFiles As VeltaLiaFileList) As String

            Dim strError As String = String.Empty
            Dim xmlDoc As XmlDocument = New XmlDocument()
            Dim xmlRoot As XmlElement = xmlDoc.CreateElement(XmlFieldNames.RootName)
            xmlDoc.AppendChild(xmlRoot)

            For Each qtFile As VeltaLiaFileNode In listFiles
                'Do not save newly deleted files
                If qtFile.FileStatus.Value = VeltaLiaFileStatus.DeletedFile AndAlso qtFile.FileId.Value < 0 Then
                    Continue For
                End If

                Dim xmlFile As XmlElement = SwXml.CreateChildElementNode(xmlRoot, XmlFieldNames.FileNodeName)
                SwXml.SetAttributeValue(xmlFile, XmlFieldNames.FileIdName, CType(qtFile.FileId, Dx.VeltaLiaDxPrimative(Of Integer)).ToString, True)
                strError = qtFile.SaveToXml(xmlFile)

                If strError <> String.Empty Then
                    ' Returning on the first node error skips SaveFilesXml, so a failing entry
                    ' leaves the index file as it was instead of writing a partial list.
                    Return strError
                End If
            Next

            SaveFilesXml(xmlDoc)

            Return strError
        End Function

        ''' <summary>
        ''' Compares lower-cased names and returns the first match in list order. Deleted entries
        ''' are skipped by default, which matters because GetFileList can keep both a DeletedFile
        ''' entry and a new entry with the same name.
        ''' </summary>
        Public Function FindFileByName(ByVal strFileName As String, Optional ByVal boolIncludeDeleted As Boolean = False) As VeltaLiaFileNode

            strFileName = strFileName.ToLower
            Dim listFiles As VeltaLiaFileList = GetFileList()

            For Each fileNode In listFiles
                If fileNode.Name.Value.ToLower = strFileName Then
                    If boolIncludeDeleted OrElse fileNode.FileStatus.Value <> VeltaLiaFileStatus.DeletedFile Then
                        Return fileNode
                    End If
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' Uses the VB Like operator with both sides lower-cased, so matching ignores case:
        ''' "*.docx" matches "Report.DOCX", "?" matches one character and "#" one digit. Deleted
        ''' entries are skipped unless requested.
        ''' </summary>
        Public Function FindFilesByName(ByVal strFileNamePattern As String, Optional ByVal boolIncludeDeleted As Boolean = False) As VeltaLiaFileList
            Dim listResult = New VeltaLiaFileList()
            strFileNamePattern = strFileNamePattern.ToLower

            Dim listFiles As VeltaLiaFileList = GetFileList()

            For Each fileNode In listFiles
                If fileNode.Name.Value.ToLower Like strFileNamePattern Then
                    If boolIncludeDeleted OrElse fileNode.FileStatus.Value <> VeltaLiaFileStatus.DeletedFile Then
                        listResult.Add(fileNode)
                    End If
                End If
            Next
            Return listResult
        End Function

#End Region

#Region "Files"
        ''' <summary>
        ''' Copies the file described by qtFile into the node folder, creating the folder if needed,
        ''' then registers it or reuses its existing entry. The description and extended properties
        ''' of qtFile are carried over to that entry.
        ''' </summary>
        Public Function AddFileToNode(ByVal qtFile As VeltaLiaFileNode, ByVal callback As SwFile.FileSaveCallback, Optional ByVal boolOverwrite As Boolean = False, Optional ByVal boolIgnoreRefresh As Boolean = False) As String

            Dim strError As String = String.Empty
            Dim strDestinationFolder As String = GetNodeFolderPath(True)
            Dim boolIsNewFile As Boolean = False
            Dim strFile As String = CopyFile(qtFile.FileFullPath, strDestinationFolder, callback, boolOverwrite, boolIsNewFile, strError)
            ' This also covers a cancelled copy, where the text "abort" is returned as the error.
            If strError <> String.Empty Then Return strError

            Dim newNode As VeltaLiaFileNode
            If boolIsNewFile Then
                ' Registered without saving; the save happens below unless the caller asked to
                ' skip it.
                newNode = RegisterNewFile(strFile, GetFileList, False)
            Else
                ' In this branch CopyFile found a live entry with this name, so FindFileByName,
                ' which skips deleted entries, finds it too.
                newNode = FindFileByName(qtFile.Name.Value)
                If newNode.FileStatus.Value = VeltaLiaFileStatus.Shadowed Then newNode.FileStatus.Value = VeltaLiaFileStatus.Normal
            End If
            newNode.Description.Value = qtFile.Description.Value
            newNode.ExtendedProperties.Value = qtFile.ExtendedProperties.Value

            ' With boolIgnoreRefresh the new or updated entry exists only in the cached list. A
            ' later RefreshList before SaveFiles would discard the description and property
            ' changes.
            If Not boolIgnoreRefresh Then
                SaveFiles()
                RefreshList()
            End If
            Return strError
        End Function

        ''' <summary>
        ''' Only copies the file; registering it in the index is left to the disk scan in
        ''' GetFileList run by RefreshList. With boolIgnoreRefresh the file stays unindexed until
        ''' the next refresh.
        ''' </summary>
        Public Function AddFileToNode(ByVal strFileName As String, ByVal callback As SwFile.FileSaveCallback, Optional ByVal boolOverwrite As Boolean = False, Optional ByVal boolIgnoreRefresh As Boolean = False) As String

            Dim strError As String = String.Empty
            Dim strDestinationFolder As String = GetNodeFolderPath(True)
            Dim boolIsNewFile As Boolean = False
            Dim strFile As String = CopyFile(strFileName, strDestinationFolder, callback, boolOverwrite, boolIsNewFile, strError)

            If strError <> String.Empty Then Return strError

            If Not boolIgnoreRefresh Then RefreshList()

            Return strError
        End Function

        ''' <summary>
        ''' Looks the file up by id in the current list, so the passed node may be a stale copy. The
        ''' entry is kept with DeletedFile status rather than removed, so the upload step can send
        ''' the deletion to the server.
        ''' </summary>
        Public Function DeleteFile(ByVal qtDeletedFiled As VeltaLiaFileNode, Optional ByVal boolSaveList As Boolean = True) As String

            Dim strError As String = String.Empty

            Dim listFiles As VeltaLiaFileList = GetFileList()
            Dim qtCurrentFile As VeltaLiaFileNode = listFiles.FindByFileId(qtDeletedFiled.FileId.Value, False)

            If Not qtCurrentFile Is Nothing Then
                Dim boolDeleteFile As Boolean = False
                ' A shadowed file has no local copy, so nothing is deleted from disk. LocalFileST
                ' is aligned with ServerFileST for the record.
                If qtCurrentFile.FileStatus.Value = VeltaLiaFileStatus.Shadowed Then
                    boolDeleteFile = True
                    qtCurrentFile.LocalFileST.Value = qtCurrentFile.ServerFileST.Value
                Else
                    boolDeleteFile = SwFile.FileDelete(qtCurrentFile.FileFullPath, False)
                End If

                If boolDeleteFile Then
                    qtCurrentFile.DeleteNode()
                    qtCurrentFile.FileStatus.Value = VeltaLiaFileStatus.DeletedFile
                    qtCurrentFile.OriginalModifiedLT.Value = Date.Now
                    SwFile.FileSetLastWriteTime(qtCurrentFile.FileFullPath, qtCurrentFile.OriginalModifiedLT.Value)

                    ' UpdateIndexesForDeletedFiles passes False and relies on the caller's single
                    ' SaveFiles at the end.
                    If boolSaveList Then SaveFileListToXml(listFiles)
                Else
                    strError = "Unable to delete file " & qtCurrentFile.Name.Value
                End If
            Else
                strError = "Cannot find this file with file id: " & qtDeletedFiled.FileId.Value
            End If

            Return strError

        End Function

        ''' <summary>
        ''' Copies the file next to itself under a free name: "Plan.xlsx" becomes "Plan
        ''' (Copy).xlsx", and if that exists then "Plan (Copy 2).xlsx", "Plan (Copy 3).xlsx" and so
        ''' on. The copy is not registered here; the next RefreshList picks it up from disk.
        ''' </summary>
        Public Function DuplicateFile(ByVal qtFile As VeltaLiaFileNode, ByVal callback As SwFile.FileSaveCallback) As String

            Dim strErrorMessage As String = String.Empty

            Dim strFolder As String = GetNodeFolderPath(True)
            Dim strPrefix As String = SwFile.FileSpecFilePrefix(qtFile.Name.Value)
            Dim strExt As String = SwFile.FileSpecFileExt(qtFile.Name.Value)
            Dim intCopyNumber As Integer = 2
            Dim strDestinationb As String = strFolder & strPrefix & " (Copy)." & strExt
            While SwFile.FileExists(strDestinationb)
                strDestinationb = strFolder & strPrefix & " (Copy " & intCopyNumber & ")." & strExt
                intCopyNumber += 1
            End While

            ' The False argument is the overwrite flag, matching the way CopyFile passes
            ' boolOverwrite in the same position.
            strErrorMessage = SwFile.FileCopyWithCallback(qtFile.FileFullPath, strDestinationb, False, callback, 33536)
            ' On cancel the partial copy is removed and "abort" is passed back unchanged, so
            ' callers can tell a cancel from a failure.
            If strErrorMessage = "abort" Then
                SwFile.FileDelete(strDestinationb, False)
            ElseIf strErrorMessage <> String.Empty Then
                strErrorMessage = "Unable to add file: " & strErrorMessage
            End If

            Return strErrorMessage
        End Function

        ''' <summary>
        ''' Returns the destination path and reports errors through strError. boolIsNewFile tells
        ''' the caller whether to register a new entry or reuse the existing one. The path is
        ''' returned even when strError is set, so callers must check the error first.
        ''' </summary>
        Private Function CopyFile(ByVal strSourceFile As String, ByVal strDestinationFolder As String, ByVal callback As SwFile.FileSaveCallback _
            , Optional ByVal boolOverwrite As Boolean = False, Optional ByRef boolIsNewFile As Boolean = False _
            , Optional ByRef strError As String = "") As String

            'Returns the destination file path, error outputs
            If Not SwFile.FileExists(strSourceFile) Then
                ' A missing source returns an empty path and leaves boolIsNewFile False.
                strError = "The file to be added does not exist: " & strSourceFile
                Return String.Empty
            End If

            Dim strFileName = SwFile.FileSpecFileName(strSourceFile)
            Dim qtFile = GetFileList.FindByFileName(strFileName, False)
            Dim strDestinationFile = SwFile.FileSpecWithTrailingSlash(strDestinationFolder) & strFileName

            ' A name held only by a DeletedFile entry counts as new, so re-adding a deleted file
            ' gets a fresh entry.
            boolIsNewFile = (qtFile Is Nothing OrElse qtFile.FileStatus.Value = VeltaLiaFileStatus.DeletedFile)
            ' Without overwrite, the copy needs both a free destination name and no index entry
            ' with that name; a shadowed entry blocks it even though no local file exists.
            If (Not SwFile.FileExists(strDestinationFile) AndAlso _
                    GetFileList.FindByFileName(strFileName, False) Is Nothing) OrElse boolOverwrite Then

                ' Read-only is cleared on the source and on any existing destination before
                ' copying, and again on the result after a successful copy.
                SwFile.FileSetReadOnly(strSourceFile, False)
                If SwFile.FileExists(strDestinationFile) Then
                    SwFile.FileSetReadOnly(strDestinationFile, False)
                End If
                strError = SwFile.FileCopyWithCallback(strSourceFile, strDestinationFile, boolOverwrite, callback, 33536)
                ' On cancel, an existing entry is told to delete itself; otherwise the partial
                ' destination file is removed.
                If strError = "abort" Then
                    If Not qtFile Is Nothing Then
                        qtFile.Delete()
                    Else
                        SwFile.FileDelete(strDestinationFile, False)
                    End If
                ElseIf strError <> String.Empty Then
                    strError = "Unable to add file: " & strError
                Else
                    SwFile.FileSetReadOnly(strDestinationFile, False)
                End If

            Else
                strError = "Unable to add the file. The file " & strFileName & " already exists."
            End If

            Return strDestinationFile

        End Function

        ''' <summary>
        ''' Creates the entry for a file that is already on disk, with an id from the list, NewFile
        ''' status, versioned at version 1, and the file's current modified date as the baseline.
        ''' GetFileList and AddFileToNode pass boolSave False and save later themselves.
        ''' </summary>
        Public Function RegisterNewFile(ByVal strNewFile As String, ByVal listFiles As VeltaLiaFileList, Optional ByVal boolSave As Boolean = True) As VeltaLiaFileNode

            Dim intId = listFiles.GetNewId
            Dim strNodeName As String = SwFile.FileSpecFileName(strNewFile)
            Dim qtFile As New VeltaLiaFileNode
            qtFile.FileManager = Me
            qtFile.FileId.Value = intId
            qtFile.Name.Value = strNodeName
            qtFile.FileStatus.Value = VeltaLiaFileStatus.NewFile
            qtFile.OriginalModifiedLT.Value = qtFile.GetFileLastModifiedDate
            qtFile.IsVersioned.Value = True
            qtFile.VersionNumber.Value = 1

            SwFile.FileSetReadOnly(strNewFile, False)
            listFiles.Add(qtFile)
            If boolSave Then SaveFileListToXml(listFiles)

            Return qtFile

        End Function

        ''' <summary>
        ''' True for negative ids, the same test SaveFileListToXml uses to drop deleted files that
        ''' never reached the server.
        ''' </summary>
        Public Function IsLocalOnlyFile(ByVal qtFile As VeltaLiaFileNode) As Boolean
            Return qtFile.FileId.Value < 0
        End Function

        ''' <summary>
        ''' Makes sure the local copy of qtFile matches the server before it is used. It returns
        ''' True when no download is needed or the download succeeded, and False with strError set
        ''' otherwise. On success the whole index is saved.
        ''' </summary>
        Public Function EnsureFileLatestVersion(ByVal qtFile As VeltaLiaFileNode, ByRef strError As String _
                , Optional ByVal boolOverwrite As Boolean = False, Optional ByVal callback As SwFile.FileSaveCallback = Nothing _
                , Optional ByVal boolLogTransaction As Boolean = True) As Boolean

            If Not VeltaLiaGlobals.Current.NetworkAvailable() Then
                ' In this case, do not perform the following existence check, and return true
                ' Because if network is not available, and the file exists, then it is the latest version.  If the file
                ' does not exist, it ensures that the currently older version is accessed.  So, simply return true.
                Return True
            End If

            ' Must exist in the current project on the workstation (Must not be shadowed).
            If qtFile.FileStatus.Value = VeltaLiaFileStatus.Shadowed AndAlso Not QtNode.ParentProject.WorkConnected Then
                ' A shadowed file has no local copy, so without a connection it cannot be provided
                ' at all.
                strError = "This file does not exist locally and the project is in disconnected mode, so the file cannot be downloaded or accessed at this time.  Please try again when you are connected to the server."
                Return False
            End If

            Dim qtDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer()
            Dim fileSync = qtFile.GetFileSynchStatus().Value

            ' Non-shadowed files return early when the server has deleted them, or when they do
            ' not need a download and overwrite was not requested. Shadowed files always go on to
            ' the server, and boolOverwrite forces a download of an existing copy.
            If qtFile.FileStatus.Value <> VeltaLiaFileStatus.Shadowed AndAlso _
                    (qtFile.ServerFileChangeStatus.Value = VeltaLiaServerFileChangeStatus.Deleted OrElse _
                    (fileSync <> VeltaLiaFileSyncStatus.NeedsDownload AndAlso Not boolOverwrite)) Then Return True
            Dim qtServerFile As ServerFiles.VeltaLiaServerFileList
            qtServerFile = qtDataTransfer.GetServerNodeFileList(QtNode.QTNID.Value, QtNode.ParentProject.ProjectID, strError)
            If strError <> String.Empty Then Return False

            ' The server list is fetched for the whole node, and the file is matched by id, not by
            ' name, so local renames do not break the lookup.
            Dim svrFile As VeltaLiaServerFileNode = qtServerFile.FindByFileId(qtFile.FileId.Value)
            If Not EnsureFileLatestVersion(qtDataTransfer, qtFile, svrFile, strError, callback, boolLogTransaction) AndAlso strError = String.Empty _
                    AndAlso qtFile.FileStatus.Value = VeltaLiaFileStatus.Shadowed Then
                strError = "The file '" & qtFile.Name.Value & "' could not be found on the server."
            End If
            ' Failure is decided by strError; a shadowed file missing from the server is given one
            ' above. A local copy with no server entry is kept as the latest version.
            If strError <> String.Empty Then Return False
            SaveFiles()
            Return True

        End Function

        Private Function EnsureFileLatestVersion(ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer, ByVal qtFile As VeltaLiaFileNode _
                , ByVal qtServerFile As VeltaLiaServerFileNode, ByRef strError As String, ByVal callback As SwFile.FileSaveCallback _
                , ByVal boolLogTransaction As Boolean) As Boolean

            ' With no server entry the method returns False and leaves strError untouched. The
            ' public overload uses that to tell a missing server copy from a failed download.
            If qtServerFile Is Nothing Then Return False
            ' Captured before the download so the logged duration covers the whole transfer.
            Dim dtmStartTime As Date = Date.Now

            strError = qtDataTransfer.DownloadFile(qtServerFile, qtFile.FileFullPath, callback)

            If strError <> String.Empty Then
                ' A cancelled transfer removes the partial local file and keeps the "abort" text
                ' in strError, which DownloadDataFromServer checks for to stop the whole batch.
                If strError.Contains("abort") Then
                    SwFile.FileDelete(qtFile.FileFullPath, False)
                    Return False
                End If
                strError = "Unable to download the file '" & qtFile.Name.Value _
                    & "' for the folder '" & QtNode.Name.Value & "': " & vbNewLine & vbNewLine & strError
                Return False
            End If

            ' The file metadata is updated only after a successful download, so a failed transfer
            ' leaves the previous timestamps and status in place.
            UpdateFileInfo(qtServerFile, qtFile)
            qtFile.FileStatus.Value = VeltaLiaFileStatus.Normal
            Dim dtmEndTime = Date.Now
            If boolLogTransaction AndAlso VeltaLiaGlobals.Current.LogFileTransfers Then
                ' The count of 1 and the downloaded file's size are logged only when the caller
                ' asks and transfer logging is enabled globally.
                qtDataTransfer.LogFileTransfer(VeltaLiaGlobals.Current.CurrentUser.UserId.Value, "FileDownload", dtmStartTime, dtmEndTime, 1, qtFile.GetFileSize)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Answers from the index, not the disk: a shadowed entry counts as existing even though no
        ''' local copy is present yet.
        ''' </summary>
        Public Function FileExists(ByVal strFileName As String) As Boolean
            Dim qtFile = FindFileByName(strFileName)
            Return Not qtFile Is Nothing AndAlso qtFile.FileStatus.Value <> VeltaLiaFileStatus.DeletedFile
        End Function

#End Region

#Region "Graph"

        ''' <summary>
        ''' Moves the node folder to match the new name before the name changes, and refuses the
        ''' rename if the move fails. During project initialization the folder is found by its
        ''' "{id}" suffix, because the name loaded so far may not match the folder on disk.
        ''' </summary>
        Private Sub Node_NameChanging(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
            Dim valValue As Dx.VeltaLiaDxPrimative(Of String) = e.NewValue
            Dim strNewName = valValue.Value
            Dim strOldFolder As String = String.Empty
            Dim strNewFolder As String = String.Empty
            Dim strError As String = String.Empty
            Dim boolCreateFolder As Boolean = False
            Dim strOriginalName = String.Empty
            ' A node id of 0 cannot identify a folder, so nothing is moved. The folder is acted on
            ' only when exactly one directory ends in "{id}".
            If QtNode.ParentProject.IsInitializing Then
                If QtNode.QTNID.Value = 0 Then Exit Sub
                Dim aryFolders = SwDirectory.DirectoryGetDirectories(ProjectFileSystemRoot, "*{" & QtNode.QTNID.Value & "}")
                If Not aryFolders Is Nothing AndAlso aryFolders.Length = 1 Then
                    Dim strFolder = SwFile.FileSpecFileName(aryFolders(0))
                    ' Takes the part of the folder name before the first "{", trimmed. For "Old
                    ' {12}" with the new name "New", the folder moves to "<root>\New {12}\".
                    strOriginalName = strFolder.Substring(0, strFolder.IndexOf("{")).Trim
                    If strOriginalName <> strNewName Then
                        strOldFolder = aryFolders(0)
                        strNewFolder = GetNodeFolderPath(False, True, strNewName)
                        boolCreateFolder = True
                    End If
                End If
            Else
                ' Because this runs on ValueChanging, QtNode.Name is read as the old name, so
                ' GetNodeFolderPath(False) still points at the current folder. If that folder does
                ' not exist, there is nothing to move.
                strOldFolder = GetNodeFolderPath(False)
                strNewFolder = GetNodeFolderPath(False, True, strNewName)
                strOriginalName = QtNode.Name.Value
                If SwDirectory.DirectoryExists(strOldFolder) Then boolCreateFolder = True
            End If

            If boolCreateFolder Then
                ' The paths are compared lower-cased and without a trailing backslash, so a rename
                ' that changes only letter case, such as "Docs" to "DOCS", does not move the
                ' folder.
                If SwString.StrEnsureNoSuffix(strOldFolder.ToLower, "\") <> SwString.StrEnsureNoSuffix(strNewFolder.ToLower, "\") Then
                    strError = SwDirectory.DirectoryMove(strOldFolder, strNewFolder)
                    If strError <> String.Empty Then
                        ' Failure is reported back through the event arguments with Cancel and a
                        ' message, and the folder stays where it was.
                        e.Cancel = True
                        e.ErrorMessage = "Unable to rename the folder from " & strOriginalName & " to " & strNewName & ". Make sure there are no open files from this folder."
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Creates a new local file node from server file information.
        ''' </summary>
        Private Function CreateShadowFile(ByVal qtServerFile As VeltaLiaServerFileNode) As VeltaLiaFileNode
            ' The new entry is Shadowed with the server's size and date, and its server change
            ' status is NewFile so that GetTotalDownloadSize counts it.
            Dim qtFile As New VeltaLiaFileNode()
            qtFile.FileManager = Me
            qtFile.FileStatus.Value = VeltaLiaFileStatus.Shadowed
            qtFile.FileId.Value = qtServerFile.FileId.Value
            qtFile.ShadowModifiedDate.Value = qtServerFile.LastModifiedDate.Value
            qtFile.ShadowFileSize.Value = qtServerFile.FileSize.Value

            qtFile.ServerFileChangeStatus.Value = VeltaLiaServerFileChangeStatus.NewFile
            UpdateFileInfo(qtServerFile, qtFile)

            Dim strDestinationFolder As String = GetNodeFolderPath(False)
            Dim strFileName = GetServerFileName(qtServerFile)
            ' If a file with the server's name is already in the folder, the local entry using
            ' that name gets a "(Duplicate Name n)" name from HandleNameConflicts, and the shadow
            ' takes the server name.
            If SwFile.FileExists(strDestinationFolder & strFileName) Then
                'handle name conflict
                Dim qtConflictFile = GetFileList() _
                    .FindByFileName(strFileName, False)
                Dim strNewFileName = GetServerFileName(qtServerFile)
                HandleNameConflicts(strDestinationFolder, strFileName, strNewFileName)

                qtConflictFile.Name.Value = strNewFileName
            End If
            qtFile.Name.Value = GetServerFileName(qtServerFile)

            Return qtFile
        End Function

        ''' <summary>
        ''' Keeps only the file-name part of the server's FileName, so any folder part stored on the
        ''' server is ignored.
        ''' </summary>
        Private Shared Function GetServerFileName(ByVal qtServerFile As VeltaLiaServerFileNode) As String
            Return SwFile.FileSpecFileName(qtServerFile.FileName.Value)
        End Function

        ''' <summary>
        ''' Local property edits take precedence: if PropertiesChanged is set, nothing is copied, so
        ''' pending property uploads are not overwritten. Otherwise the server values are copied and
        ''' both property timestamps are set to the server's, which marks the properties as in sync.
        ''' </summary>
        Private Sub CopyServerFileProperties(ByVal qtServerFile As VeltaLiaServerFileNode, ByVal qtLocalFile As VeltaLiaFileNode)
            If qtLocalFile.PropertiesChanged.Value Then Return
            qtLocalFile.Description.Value = qtServerFile.Description.Value
            qtLocalFile.ExtendedProperties.Value = qtServerFile.ExtendedProperties.Value
            qtLocalFile.LocalPropertiesST.Value = qtServerFile.ServerPropertiesST.Value
            qtLocalFile.ServerPropertiesST.Value = qtServerFile.ServerPropertiesST.Value
            qtLocalFile.PropertiesChanged.Value = False
        End Sub

#End Region 'Graph

#Region "File Syncronization"

#Region "Update Indexes from Server"  'Step 1, download the file indexes before uploading, then downloading

        ''' <summary>
        ''' Updates indexes to get an updated version of the index file from the server.  This includes
        ''' updating the file ID values, file time stamps, and creating shadow files for those that 
        ''' do not yet exist locally.
        ''' </summary>
        ''' <param name="intProjectId">Id of the current project</param>
        ''' <param name="qtDataTransfer">Connection to the server</param>
        ''' <param name="boolFirstTime">If it is the first time to get index information from the server</param>
        ''' <returns>error message</returns>
        Public Function UpdateIndexesFromServer(ByVal intProjectId As Integer, ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer, ByVal boolFirstTime As Boolean) As String _
                Implements IVeltaLiaNodeDataManager.UpdateIndexesFromServer
            ' Index refresh works only on metadata: no file content is transferred here, except
            ' that local files are deleted or renamed to match the server.
            Dim strError = String.Empty


            ' The list is reloaded from disk first so files added or removed outside the program
            ' are classified correctly. If refreshing is suspended, the cached list is used as it
            ' is.
            RefreshList()
            Dim listLocalFiles = GetFileList()

            ' Index files into categories for deleted, modified, new, and unmodified, and copy the appropriate info.
            Dim listServerFiles = qtDataTransfer.GetServerNodeFileList(QtNode.QTNID.Value, intProjectId, strError)
            ' A failure to fetch the server list returns before any local entry is touched.
            If strError <> String.Empty Then Return strError

            Dim listServerDeleted = New ServerFiles.VeltaLiaServerFileList()
            Dim listServerModified = New ServerFiles.VeltaLiaServerFileList()
            Dim listServerNew = New ServerFiles.VeltaLiaServerFileList()
            Dim listServerUnmodified = New ServerFiles.VeltaLiaServerFileList()
            Dim boolChanged As Boolean = False ' Boolean to determine if the file needs to be resaved due to a modification.

            For Each qtServerFile As ServerFiles.VeltaLiaServerFileNode In listServerFiles
                Dim qtLocalFile = listLocalFiles.FindByFileId(qtServerFile.FileId.Value, False)
                ' Each server file is classified against its local entry by id (the local entry
                ' may be missing). Statuses other than the four below are ignored, and local files
                ' absent from the server list are left alone.
                Select Case qtServerFile.GetFileChangeStatus(qtLocalFile)
                    Case VeltaLiaServerFileChangeStatus.NewFile
                        listServerNew.Add(qtServerFile)
                    Case VeltaLiaServerFileChangeStatus.Modified
                        listServerModified.Add(qtServerFile)
                    Case VeltaLiaServerFileChangeStatus.Deleted
                        listServerDeleted.Add(qtServerFile)
                    Case VeltaLiaServerFileChangeStatus.NoChange
                        listServerUnmodified.Add(qtServerFile)
                End Select
            Next

            ' Update local files by category
            UpdateIndexesForDeletedFiles(listLocalFiles, listServerDeleted, boolChanged)
            ' Modified entries are applied after deletions and before new files, so renames see
            ' the list with server-deleted entries already removed.
            UpdateIndexesForModifiedFiles(listLocalFiles, listServerModified, boolChanged)
            UpdateIndexesForNewFiles(listLocalFiles, listServerNew, boolChanged)
            UpdateIndexesForUnmodifiedFiles(listLocalFiles, listServerUnmodified, boolChanged)

            ' The index is written once for all four categories.
            If boolChanged Then SaveFiles()
            If boolFirstTime Then
                ' On the first index update, the current folder state becomes the hash baseline,
                ' so GetTotalUploadSize reports nothing until a file actually changes.
                SaveHash()
            End If

            'return blank if no error.  Otherwise, return the error message.
            Return strError
        End Function

        ''' <summary>
        ''' Updates the deleted files when updating indexes.
        ''' </summary>
        ''' <param name="listLocalFiles">The existing list of local files to be updated</param>
        ''' <param name="listDeletedFiles">The list of server-deleted files</param>
        ''' <param name="boolChanged">Returns whether the index file was changed (true, needs to be saved)</param>
        Private Sub UpdateIndexesForDeletedFiles(ByVal listLocalFiles As VeltaLiaFileList, ByVal listDeletedFiles As ServerFiles.VeltaLiaServerFileList, ByRef boolChanged As Boolean)
            ' Each server-deleted file is marked Deleted locally. The local copy is also deleted
            ' and the entry dropped, but only when it has no local work: its sync status is
            ' NeedsDownload or Shadowed. Entries with local changes stay and appear in
            ' GetTotalDownloadSize as files to delete.
            For Each qtServerFile In listDeletedFiles
                Dim qtFile As VeltaLiaFileNode
                qtFile = listLocalFiles.FindByFileId(qtServerFile.FileId.Value, False)
                qtFile.ServerFileST.Value = qtServerFile.ServerFileST.Value
                qtFile.ServerFileChangeStatus.Value = VeltaLiaServerFileChangeStatus.Deleted
                ' set the local file status to deleted.
                If qtFile.GetFileSynchStatus().Value = VeltaLiaFileSyncStatus.NeedsDownload _
                    OrElse qtFile.GetFileSynchStatus().Value = VeltaLiaFileSyncStatus.Shadowed Then

                    ' boolSaveList is False because the caller saves once; the entry is then
                    ' removed from the list, so the save drops it from the index entirely.
                    DeleteFile(qtFile, False)
                    listLocalFiles.Remove(qtFile)
                End If

                boolChanged = True
            Next
        End Sub

        ''' <summary>
        ''' Updates the modified files when updating indexes.
        ''' </summary>
        ''' <param name="listLocalFiles">The existing list of local files to be updated</param>
        ''' <param name="listModifiedFiles">The list of server-modified files</param>
        ''' <param name="boolChanged">Returns whether the index file was changed (true, needs to be saved)</param>
        Private Sub UpdateIndexesForModifiedFiles(ByVal listLocalFiles As VeltaLiaFileList, ByVal listModifiedFiles As ServerFiles.VeltaLiaServerFileList, ByRef boolChanged As Boolean)
            ' Name changes are collected first and applied in two passes after the loop, so they
            ' do not interfere with one another.
            Dim listServerNames As New ServerFiles.VeltaLiaServerFileList() ' List to contain server names for files whose file name conflict.
            Dim listLocalNames As New VeltaLiaFileList() ' List to contain local files whose names conflict with server file names.
            For Each qtServerFile In listModifiedFiles
                Dim qtFile As VeltaLiaFileNode
                qtFile = listLocalFiles.FindByFileId(qtServerFile.FileId.Value, False)

                If Not qtFile.Name.Value.Equals(GetServerFileName(qtServerFile)) Then
                    listServerNames.Add(qtServerFile)
                    listLocalNames.Add(qtFile)
                End If

                ' Shadow date and size are refreshed for shadowed entries along with ServerFileST,
                ' so a later download uses the new server values.
                qtFile.ServerFileST.Value = qtServerFile.ServerFileST.Value
                qtFile.ServerFileChangeStatus.Value = VeltaLiaServerFileChangeStatus.Modified
                ' Must update shadow information because the ServerFileST is updated.
                If qtFile.FileStatus.Value = VeltaLiaFileStatus.Shadowed Then
                    qtFile.ShadowModifiedDate.Value = qtServerFile.LastModifiedDate.Value
                    qtFile.ShadowFileSize.Value = qtServerFile.FileSize.Value
                End If
                CopyServerFileProperties(qtServerFile, qtFile)

                boolChanged = True
            Next

            ' Update any necessary name conflicts
            For Each qtLocalFile In listLocalNames
                If qtLocalFile.FileStatus.Value = VeltaLiaFileStatus.Shadowed Then

                    qtLocalFile.RenameFile(qtLocalFile.Name.Value & ".sstemp")
                Else
                    ' Non-shadowed files keep their last-write time across the rename, since
                    ' ComputeHash and the local change checks work from last-write times.
                    Dim dtmLastModifiedLT = qtLocalFile.GetFileLastModifiedDate()
                    qtLocalFile.RenameFile(qtLocalFile.Name.Value & ".sstemp")
                    SwFile.FileSetLastWriteTime(qtLocalFile.FileFullPath, dtmLastModifiedLT)
                End If
            Next
            For Each qtLocalFile In listLocalNames
                Dim qtServerFile = listServerNames.FindByFileId(qtLocalFile.FileId.Value)
                Dim strNewFileName = GetServerFileName(qtServerFile)
                ' If an unrelated entry still holds the server name, that entry is moved to a
                ' "(Duplicate Name n)" name first; strNewFileName is passed ByRef and comes back
                ' as that name.
                Dim origFile = listLocalFiles.FindByFileName(strNewFileName, False)
                If Not origFile Is Nothing Then
                    HandleNameConflicts(GetNodeFolderPath, strNewFileName, strNewFileName)
                    origFile.Name.Value = strNewFileName
                End If
                If qtLocalFile.FileStatus.Value = VeltaLiaFileStatus.Shadowed Then
                    qtLocalFile.RenameFile(GetServerFileName(qtServerFile))
                Else
                    Dim dtmLastModifiedLT = qtLocalFile.GetFileLastModifiedDate
                    qtLocalFile.RenameFile(GetServerFileName(qtServerFile))
                    SwFile.FileSetLastWriteTime(qtLocalFile.FileFullPath, dtmLastModifiedLT)
                End If

            Next
        End Sub

        ''' <summary>
        ''' Updates the new files when updating indexes.
        ''' </summary>
        ''' <param name="listLocalFiles">The existing list of local files to be updated</param>
        ''' <param name="listNewFiles">The list of server-new files</param>
        ''' <param name="boolChanged">Returns whether the index file was changed (true, needs to be saved)</param>
        Private Sub UpdateIndexesForNewFiles(ByVal listLocalFiles As VeltaLiaFileList, ByVal listNewFiles As ServerFiles.VeltaLiaServerFileList, ByRef boolChanged As Boolean)
            ' A server-new file with no local entry becomes a shadow entry to be downloaded later.
            ' An existing entry with the same id only gets the server timestamp and properties.
            For Each qtServerFile In listNewFiles
                Dim qtNewFile As VeltaLiaFileNode
                qtNewFile = listLocalFiles.FindByFileId(qtServerFile.FileId.Value, False)
                If qtNewFile Is Nothing Then
                    Dim qtFile = CreateShadowFile(qtServerFile)
                    listLocalFiles.Add(qtFile)
                Else
                    qtNewFile.ServerFileST.Value = qtServerFile.ServerFileST.Value
                    CopyServerFileProperties(qtServerFile, qtNewFile)
                End If
                boolChanged = True
            Next

        End Sub

        ''' <summary>
        ''' Properties are copied only when the server and local property timestamps differ after
        ''' rounding both to the nearest second, so sub-second differences count as equal. Every
        ''' matched entry is reset to NoChange and marks the index for saving.
        ''' </summary>
        Private Sub UpdateIndexesForUnmodifiedFiles(ByVal listLocalFiles As VeltaLiaFileList, ByVal listUnmodifiedFiles As ServerFiles.VeltaLiaServerFileList, ByRef boolChanged As Boolean)
            For Each qtServerFile In listUnmodifiedFiles
                Dim qtFile = listLocalFiles.FindByFileId(qtServerFile.FileId.Value, False)
                If Not qtFile Is Nothing AndAlso SwDate.CompareRoundedToNearestSecond(qtServerFile.ServerPropertiesST.Value, qtFile.LocalPropertiesST.Value) <> 0 Then
                    CopyServerFileProperties(qtServerFile, qtFile)
                End If
                If Not qtFile Is Nothing Then
                    qtFile.ServerFileChangeStatus.Value = VeltaLiaServerFileChangeStatus.NoChange
                    boolChanged = True
                End If
            Next
        End Sub

#End Region 'Update Indexes from Server

#Region "Download Latest"
        ''' <summary>
        ''' Gets the total size of downloads for this node, also creates the statusMessages.
        ''' </summary>
        ''' <param name="intProjectId">Current project id</param>
        ''' <param name="qtDataTransfer">Connection to the server</param>
        ''' <param name="messages">Collection that receives the messages</param>
        ''' <param name="intItemCount">ByRef output parameter to sum total number of downloads for this node</param>
        ''' <param name="strError">ByRef output parameter with error information</param>
        ''' <returns>The total size of bytes to be downloaded</returns>
        Public Function GetTotalDownloadSize(ByVal intProjectId As Integer, ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer _
                , ByVal messages As SwMessageCollection _
                , ByRef intItemCount As Integer, _
                Optional ByRef strError As String = "") As Long Implements IVeltaLiaNodeDataManager.GetTotalDownloadSize
            ' Get the file list
            Dim listFiles = GetFileList()
            ' Reads only the server change statuses stored in the index, so
            ' UpdateIndexesFromServer must have run first. intItemCount is added to, not reset, so
            ' callers can total it across nodes.
            Dim lngTotalSize As Long = 0

            Dim listMessages As New List(Of SwMessage)
            ' Find files to download from the local index and sum the sizes
            For Each qtFile In listFiles
                Select Case qtFile.ServerFileChangeStatus.Value
                    Case VeltaLiaServerFileChangeStatus.NewFile
                        ' New and modified entries add their file size; the value returned is a
                        ' byte estimate for the progress display.
                        lngTotalSize += qtFile.GetFileSize
                        intItemCount += 1
                        listMessages.Add(New SwMessage("New File to download: '" & qtFile.Name.Value & "'", SwMessageType.Information, 0))
                    Case VeltaLiaServerFileChangeStatus.Modified
                        lngTotalSize += qtFile.GetFileSize
                        intItemCount += 1
                        Dim strMessage As String = "Upated File to download: '" & qtFile.Name.Value & "'"
                        listMessages.Add(New SwMessage(strMessage, SwMessageType.Information, 0))
                    Case VeltaLiaServerFileChangeStatus.Deleted
                        ' A deletion adds a nominal 1 byte, so a node whose only work is deletions
                        ' still reports a total above zero and gets its messages.
                        lngTotalSize += 1
                        intItemCount += 1
                        listMessages.Add(New SwMessage("File to delete: '" & qtFile.Name.Value & "'", SwMessageType.Information, 0))
                    Case Else
                        'do nothing
                End Select
            Next
            ' Update the messages           
            If lngTotalSize > 0 Then
                ' Messages are published under a node heading only when there is something to
                ' download, and the index is saved at that point.
                SaveFiles()
                messages.AddMessage("File Updates for '" & QtNode.Name.Value & "'", SwMessageType.Information, 0, 0)

                For Each message In listMessages
                    messages.Add(message, 1)
                Next
            End If
            Return lngTotalSize
        End Function

        Public Function DownloadDataFromServer(ByVal intProjectId As Integer, ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer _
                , ByVal statusMessages As SwMessageCollection, ByVal qtProgress As VeltaLiaProgressForm) As String _
                Implements IVeltaLiaNodeDataManager.DownloadDataFromServer
            ' Downloads every file whose sync status is NeedsDownload, NeedsUploadConflict or
            ' Shadowed, so a file in upload conflict is also replaced by the server copy here.
            ' Per-file failures become error messages and do not stop the loop.
            Dim strError As String = String.Empty

            ' The list is reloaded from disk before deciding what to download.
            RefreshList()
            Dim listFiles = GetFileList()
            Dim boolChanged As Boolean = False
            Dim listMessages As New List(Of SwMessage)
            Dim listServerFiles = qtDataTransfer.GetServerNodeFileList(QtNode.QTNID.Value, intProjectId, strError)
            If strError <> String.Empty Then Return strError
            Dim callback As New SwFile.FileSaveCallback(AddressOf qtProgress.SubProgresCallback)

            For Each qtFile In listFiles
                Select Case qtFile.GetFileSynchStatus().Value
                    Case VeltaLiaFileSyncStatus.NeedsDownload, VeltaLiaFileSyncStatus.NeedsUploadConflict, VeltaLiaFileSyncStatus.Shadowed
                        qtProgress.IncrementMainProgress()
                        Dim qtServerFile = listServerFiles.FindByFileId(qtFile.FileId.Value)
                        qtProgress.UpdateSubInformation(qtServerFile.FileName.Value, qtServerFile.FileSize.Value)
                        ' Logging is turned off for these per-file downloads. Progress is advanced
                        ' before each transfer using the server's name and size.
                        EnsureFileLatestVersion(qtDataTransfer, qtFile, qtServerFile, strError, callback, False)
                        If strError <> String.Empty Then
                            ' A cancel stops the whole node at once and returns an empty string,
                            ' without saving the index for files already downloaded in this call.
                            If strError.Contains("abort") Then
                                strError = String.Empty
                                Return strError
                            End If
                            listMessages.Add(New SwMessage("Unable to ensure latest for '" & qtServerFile.FileName.Value & "': " & strError, SwMessageType.Error, 1))
                            ' The error is cleared after it is recorded, so the next file starts
                            ' clean. The method therefore returns a non-empty string only when the
                            ' server list could not be fetched.
                            strError = String.Empty
                        Else
                            listMessages.Add(New SwMessage("File Downloaded: '" & qtFile.Name.Value & "'", SwMessageType.Information, 1))
                        End If
                        boolChanged = True
                    Case Else
                        ' Do nothing
                End Select
            Next

            If boolChanged Then
                ' The index and the message group are written only if at least one file was
                ' attempted.
                SaveFileListToXml(listFiles)
                statusMessages.AddMessage("Getting the latest files for '" & QtNode.Name.Value & "'", SwMessageType.Information, 0, 0)
                For Each message In listMessages
                    statusMessages.Add(message, 1)
                Next
            End If
            Return strError
        End Function

        ''' <summary>
        ''' Records a completed download: the baseline modified time is read from the file now on
        ''' disk, the local and server file timestamps are both set to the server's, and version
        ''' information is copied. Properties are copied only if there are no local property edits.
        ''' </summary>
        Private Sub UpdateFileInfo(ByVal qtServerFile As VeltaLiaServerFileNode, ByVal qtLocalFile As VeltaLiaFileNode)
            qtLocalFile.OriginalModifiedLT.Value = qtLocalFile.GetFileLastModifiedDate
            qtLocalFile.LocalFileST.Value = qtServerFile.ServerFileST.Value
            qtLocalFile.ServerFileST.Value = qtServerFile.ServerFileST.Value
            qtLocalFile.LastDownloadedLT.Value = Date.Now
            qtLocalFile.VersionNumber.Value = qtServerFile.VersionNumber.Value
            qtLocalFile.IsVersioned.Value = qtServerFile.IsVersioned.Value
            CopyServerFileProperties(qtServerFile, qtLocalFile)
        End Sub

        ''' <summary>
        ''' Returns False and leaves strNewFileName as it was when nothing is on disk under the
        ''' original name. Otherwise it numbers the name until it is free both on disk and in the
        ''' index: "Plan.docx" gives "Plan (Duplicate Name 1).docx", then "(Duplicate Name 2)" and
        ''' so on. Only the name is computed; no file is renamed here.
        ''' </summary>
        Private Function HandleNameConflicts(ByVal strFolderPath As String, ByVal strOriginalFileName As String, ByRef strNewFileName As String) As Boolean
            strFolderPath = SwFile.FileSpecWithTrailingSlash(strFolderPath)
            Dim strFullPath = strFolderPath & strOriginalFileName

            If Not SwFile.FileExists(strFullPath) Then Return False

            ' Get the prefix and extension
            Dim strPrefix As String = SwFile.FileSpecFilePrefix(strOriginalFileName)
            Dim strExt As String = SwFile.FileSpecFileExt(strOriginalFileName)
            Dim intNameNumber As Integer = 1
            Dim files = GetFileList()

            ' The first pass always runs because the original file exists, so the original name is
            ' never returned when the method returns True.
            While SwFile.FileExists(strFullPath) OrElse files.FindByFileName(SwFile.FileSpecFileName(strFullPath), False) IsNot Nothing
                ' To create new file naming, add a number until it is unique
                strNewFileName = strPrefix & " (Duplicate Name"
                If intNameNumber > 0 Then strNewFileName &= " " & intNameNumber
                strNewFileName &= ")." & strExt
                strFullPath = strFolderPath & strNewFileName
                intNameNumber += 1
            End While

            Return True

        End Function

#End Region 'Download Latest

#Region "Upload Changes"

        ''' <summary>
        ''' Returns an estimated byte total of pending uploads and adds their count to intItemCount.
        ''' When the folder hash has not changed since it was last saved, it returns 0 without
        ''' scanning and leaves the count untouched.
        ''' </summary>
        Public Function GetTotalUploadSize(ByVal messages As SwMessageCollection _
                , ByRef intItemCount As Integer, Optional ByRef strError As String = "") As Long _
                Implements IVeltaLiaNodeDataManager.GetTotalUploadSize

            'nothing to upload if the folder has not changed since the last synchronization
            If Not CheckDirectoryChanged() Then Return 0

            ' The list is reloaded from disk so UploadChangesToServer, which reads the cached
            ' list, works on what this method counted.
            RefreshList()
            Dim listFiles = GetFileList()

            Dim lngTotalSize As Long = 0
            Dim listMessages As New List(Of SwMessage)
            For Each qtFile In listFiles
                Dim fileChangeStatus = GetLocalFileChangeStatus(qtFile)
                Select Case fileChangeStatus
                    Case VeltaLiaFileChangeStatus.NewFile, VeltaLiaFileChangeStatus.Modified
                        lngTotalSize += qtFile.GetFileSize
                        intItemCount += 1
                        Dim strMessage As String = ""
                        If fileChangeStatus = VeltaLiaFileChangeStatus.NewFile Then
                            strMessage = "New File to Upload: '"
                        Else
                            strMessage = "Updated File to Upload: '"
                        End If
                        strMessage &= qtFile.Name.Value & "'"
                        listMessages.Add(New SwMessage(strMessage, SwMessageType.Information, 0))
                        ' A conflicting upload is still counted; the conflict only adds a warning
                        ' message.
                        If qtFile.GetFileSynchStatus().Value = VeltaLiaFileSyncStatus.NeedsUploadConflict Then
                            listMessages.Add(New SwMessage("Upload Conflict for '" & qtFile.Name.Value & "'", SwMessageType.Warning, 0))
                        End If
                    Case VeltaLiaFileChangeStatus.Deleted
                        ' A deletion adds 1 byte and a property-only change adds 10 bytes, nominal
                        ' weights that keep such work above zero in the total.
                        lngTotalSize += 1
                        intItemCount += 1
                        listMessages.Add(New SwMessage("File to Delete: '" & qtFile.Name.Value & "'", SwMessageType.Information, 1))
                    Case Else
                        If qtFile.PropertiesChanged.Value Then
                            listMessages.Add(New SwMessage("Updated File Properties: " & qtFile.Name.ToSqlString, SwMessageType.Information, 1))
                            lngTotalSize += 10
                            intItemCount += 1
                        End If
                End Select
            Next


            If lngTotalSize > 0 Then
                messages.AddMessage("File Updates for '" & QtNode.Name.Value & "'", SwMessageType.Information, 0, 0)
                For Each message In listMessages
                    messages.Add(message, 1)
                Next
            Else
                ' When nothing is pending, the current hash is saved so the next call returns
                ' early until a file changes.
                SaveHash()
            End If
            Return lngTotalSize
        End Function

        ''' <summary>
        ''' Sends each new, modified or deleted file and each property-only change, and records the
        ''' results on the entries. The first failure returns at once and does not save the index,
        ''' so statuses updated for earlier files in this call are lost at the next refresh.
        ''' </summary>
        Public Function UploadChangesToServer(ByVal messages As SwMessageCollection, ByVal intProjectId As Integer _
                , ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer, ByVal qtProgress As VeltaLiaProgressForm) As String _
                Implements IVeltaLiaNodeDataManager.UploadChangesToServer
            Dim strError = String.Empty
            Dim boolChanged = False
            ' Uses the cached list without a refresh, relying on GetTotalUploadSize having just
            ' reloaded it.
            Dim listFiles = GetFileList()
            Dim listDeleted = New VeltaLiaFileList

            Dim callback As New SwFile.FileSaveCallback(AddressOf qtProgress.SubProgresCallback)
            For Each qtFile In listFiles
                Dim fileChangeStatus = GetLocalFileChangeStatus(qtFile)
                Select Case fileChangeStatus
                    Case VeltaLiaFileChangeStatus.NewFile, VeltaLiaFileChangeStatus.Modified, VeltaLiaFileChangeStatus.Deleted
                        Dim strFileErrors = String.Empty
                        ' Deleted files have no content to upload, so the progress detail is
                        ' skipped for them.
                        If fileChangeStatus <> VeltaLiaFileChangeStatus.Deleted Then
                            qtProgress.UpdateSubInformation(qtFile.Name.Value, qtFile.GetFileSize)
                        End If
                        qtProgress.IncrementMainProgress()
                        strError = qtDataTransfer.UploadFile(qtFile, QtNode.QTNID.Value, intProjectId _
                            , fileChangeStatus, strFileErrors, callback)
                        If strError <> String.Empty Then
                            strError = "Unable to upload the file '" & qtFile.Name.Value _
                                & "' for the folder '" & QtNode.Name.Value & "': " & vbNewLine & vbNewLine & strError
                            Return strError
                        End If

                        Dim strMessage As String = String.Empty
                        If fileChangeStatus = VeltaLiaFileChangeStatus.Modified Then
                            ' After an upload, the current modified time becomes the new baseline,
                            ' so the next change check compares against the uploaded state.
                            qtFile.OriginalModifiedLT.Value = qtFile.GetFileLastModifiedDate
                            strMessage = "Modified file '" & qtFile.Name.Value & "' uploaded"
                        ElseIf fileChangeStatus = VeltaLiaFileChangeStatus.NewFile Then
                            ' A new file becomes Normal once the server has it.
                            qtFile.FileStatus.Value = VeltaLiaFileStatus.Normal
                            qtFile.OriginalModifiedLT.Value = qtFile.GetFileLastModifiedDate
                            strMessage = "New file '" & qtFile.Name.Value & "' uploaded"
                        ElseIf fileChangeStatus = VeltaLiaFileChangeStatus.Deleted Then
                            ' Deleted entries are collected and removed after the loop rather than
                            ' during the For Each over the same list.
                            listDeleted.Add(qtFile)
                            strMessage = "File deleted '" & qtFile.Name.Value & "'"
                        End If
                        ' Server-side conflicts do not fail the upload; they are reported as a
                        ' warning message.
                        If strFileErrors <> String.Empty Then
                            strMessage &= " with conflicts: " & strFileErrors
                            messages.AddMessage(strMessage, SwMessageType.Warning, 1, 0)
                        Else
                            messages.AddMessage(strMessage, SwMessageType.Information, 1, 0)
                        End If
                        qtFile.LastUploadedLT.Value = Date.Now

                        boolChanged = True
                    Case Else
                        If qtFile.PropertiesChanged.Value Then
                            qtProgress.IncrementMainProgress()
                            strError = qtDataTransfer.UpdateFileProperties(qtFile)
                            If strError <> String.Empty Then Return strError
                            ' The flag is cleared only after the server accepts the properties, so
                            ' a failed update is retried next time.
                            qtFile.PropertiesChanged.Value = False
                            boolChanged = True
                        End If
                End Select
            Next

            If boolChanged Then
                For Each qtFile In listDeleted
                    listFiles.Remove(qtFile)
                Next
                SaveFileListToXml(listFiles)
            End If
            Return strError
        End Function

        ''' <summary>
        ''' A NewFile status takes precedence over any timestamp comparison. Otherwise a change
        ''' since the last sync counts as Deleted for DeletedFile entries and as Modified for all
        ''' others; with no change the result is NoChange.
        ''' </summary>
        Private Function GetLocalFileChangeStatus(ByVal qtFile As VeltaLiaFileNode) As VeltaLiaFileChangeStatus
            ' The local file status should be compared only to the server change status.
            If qtFile Is Nothing Then Return VeltaLiaFileChangeStatus.DoesNotExist
            If qtFile.FileStatus.Value = VeltaLiaFileStatus.NewFile Then Return VeltaLiaFileChangeStatus.NewFile
            If qtFile.FileHasChangedSinceLastSync() Then
                If qtFile.FileStatus.Value = VeltaLiaFileStatus.DeletedFile Then Return VeltaLiaFileChangeStatus.Deleted
                Return VeltaLiaFileChangeStatus.Modified
            End If
            Return VeltaLiaFileChangeStatus.NoChange

        End Function

#End Region ' Upload Changes

#Region "Helper Methods"
        ''' <summary>
        ''' Returns Nothing with strError set when the name is not in the index (deleted entries are
        ''' skipped) or when the entry cannot be brought up to date. The second message wraps the
        ''' file's own error with the file and node names.
        ''' </summary>
        Public Function FindFileByNameAndEnsureLatestVersion(ByVal strFileName As String, ByRef strError As String) As VeltaLiaFileNode

            Dim qtFile = FindFileByName(strFileName)
            If qtFile Is Nothing Then
                strError = "File '" & strFileName & "' not found in '" & QtNode.Name.Value & "'."
                Return Nothing
            End If

            If Not qtFile.EnsureLatestVersion(strError, True, Nothing, True) Then
                strError = "File '" & strFileName & "' in '" & QtNode.Name.Value & "' could not be accessed: " & strError
                Return Nothing
            End If
            Return qtFile
        End Function

#End Region 'Helper Methods

#End Region 'File Synchronization

    End Class

End Namespace
