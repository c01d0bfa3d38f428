Imports Aldenor.Types.SwString
Imports Aldenor.IO.SwFile
Imports Aldenor.IO.SwDirectory

''' <summary>
''' A folder in a snapshot tree, with its physical path, its path relative to the tree root and
''' a two-character folder type.
''' </summary>
Public Class DsSnapshotTreeNode
    Public Property FolderName() As String
        Get
            FolderName = mvarFolderName
        End Get
        Set(ByVal Value As String)
            mvarFolderName = Value

            'Now update the folder type based on the folder name
            'Folder types are numeric values found on a table
            'The table contains names to help you remember what they are.
            'This property gives you access to an actual value
            Dim strCandidateFolderType As String
            ' Example: "03 Drawings" gives type "03", and "Drawings" gives "00". A
            ' one-character numeric name such as "5" gives type "5".
            strCandidateFolderType = Left(Value, 2)
            If IsNumeric(strCandidateFolderType) Then
                FolderType = strCandidateFolderType
            Else
                FolderType = "00"
            End If
        End Set
    End Property
    Private mvarFolderName As String

    Public Property PhysicalPath() As String
        Get
            PhysicalPath = mvarPhysicalPath
        End Get
        Set(ByVal Value As String)
            mvarPhysicalPath = Value
        End Set
    End Property
    Private mvarPhysicalPath As String

    Public Property RelativePath() As String
        Get
            RelativePath = mvarRelativePath
        End Get
        Set(ByVal Value As String)
            mvarRelativePath = Value
        End Set
    End Property
    Private mvarRelativePath As String

    'FolderType returns the numeric value (as a string) of the available types that are listed in the Fabrication Folders Table
    Public Property FolderType() As String
        Get
            FolderType = mvarFolderType
        End Get
        Set(ByVal Value As String)
            mvarFolderType = Value
        End Set
    End Property
    Private mvarFolderType As String

    Public Property ParentNode() As DsSnapshotTreeNode
        Get
            ParentNode = mvarParentNode
        End Get
        Set(ByVal Value As DsSnapshotTreeNode)
            mvarParentNode = Value
        End Set
    End Property
    Private mvarParentNode As DsSnapshotTreeNode

    Public Property ChildFolders() As DsSnapshotTreeNodeList
        Get
            ChildFolders = mvarChildFolders
        End Get
        Set(ByVal Value As DsSnapshotTreeNodeList)
            mvarChildFolders = Value
        End Set
    End Property
    Private mvarChildFolders As New DsSnapshotTreeNodeList

    ''' <summary>
    ''' The new node adds itself to the parent's ChildFolders before its own paths are set. This
    ''' constructor never sets ParentNode.
    ''' </summary>
    Public Sub New(ByVal tnParent As DsSnapshotTreeNode, ByVal strFolderName As String, ByVal strActualPath As String, ByVal strRelativePath As String)
        MyBase.New()
        If Not tnParent Is Nothing Then
            tnParent.ChildFolders.Add(Me)
        End If
        Me.FolderName = strFolderName
        Me.PhysicalPath = strActualPath
        Me.RelativePath = strRelativePath
    End Sub

    ''' <summary>
    ''' Copies a project tree recursively and returns the node built for tn.
    ''' </summary>
    Public Shared Function LoadFromProjectTree(ByVal tn As ProjectTreeNode, Optional ByVal stnParent As DsSnapshotTreeNode = Nothing) As DsSnapshotTreeNode
        Dim tnFolder As DsSnapshotTreeNode
        tnFolder = New DsSnapshotTreeNode(stnParent, tn.FolderActualName, tn.FolderActualFullPath, tn.FolderActualRelativePath)

        'Recurse into subfolders
        Dim tnSubFolder As ProjectTreeNode
        For Each tnSubFolder In tn.Nodes()
            ' The return value is not needed, because the constructor has already linked the
            ' child into tnFolder.
            LoadFromProjectTree(tnSubFolder, tnFolder)
        Next tnSubFolder

        LoadFromProjectTree = tnFolder
    End Function

    Public Shared Function LoadFromLauncher(ByVal dslFolder As DsLauncherFolder, Optional ByVal stnParent As DsSnapshotTreeNode = Nothing) As DsSnapshotTreeNode
        Dim tnFolder As DsSnapshotTreeNode
        tnFolder = New DsSnapshotTreeNode(stnParent, dslFolder.Name, dslFolder.FullPath, dslFolder.RelativePath)

        'Recurse into subfolders
        Dim slfSub As DsLauncherFolder
        For Each slfSub In dslFolder.ChildFolders
            LoadFromLauncher(slfSub, tnFolder)
        Next slfSub

        LoadFromLauncher = tnFolder
    End Function

    ''' <summary>
    ''' Builds the tree from disk. Every node's RelativePath is taken against the same
    ''' strRootPath, with any leading backslash removed.
    ''' </summary>
    Public Shared Function LoadFromWindows(ByVal strFullPath As String, ByVal strRootPath As String, Optional ByVal stnParent As DsSnapshotTreeNode = Nothing) As DsSnapshotTreeNode
        Dim tnFolder As DsSnapshotTreeNode
        Dim astrDirectories As String()
        Dim strDirectory As String
        Dim strRelativePath As String
        strRelativePath = StrEnsureNoPrefix(FileSpecRelativeTo(strFullPath, strRootPath, False), "\")

        tnFolder = New DsSnapshotTreeNode(stnParent, FileSpecFileName(strFullPath), strFullPath, strRelativePath)

        'Recurse into subfolders
        astrDirectories = DirectoryGetDirectories(strFullPath)
        ' Folders that give no listing are kept as leaves.
        If Not astrDirectories Is Nothing Then
            For Each strDirectory In astrDirectories
                LoadFromWindows(strDirectory, strRootPath, tnFolder)
            Next strDirectory
        End If

        LoadFromWindows = tnFolder
    End Function

    ''' <summary>
    ''' One line per node in the form "name , relative , physical", indented by one tab per
    ''' depth level. Parents come before their children.
    ''' </summary>
    Public Function TreeToString(Optional ByVal intLevel As Integer = 0) As String
        Dim sb As New System.Text.StringBuilder
        Dim tnChild As DsSnapshotTreeNode

        Dim strTabs As String
        strTabs = StrRepeat(vbTab, intLevel)

        sb.Append(strTabs)
        sb.Append(Me.FolderName & " , " & Me.RelativePath & " , " & Me.PhysicalPath & vbCrLf)
        For Each tnChild In Me.ChildFolders
            sb.Append(tnChild.TreeToString(intLevel + 1))
        Next tnChild

        TreeToString = sb.ToString
    End Function

    ''' <summary>
    ''' Walks the tree depth-first and collects every node whose FolderType the table marks as a
    ''' search directory. The caller's list is appended to and then returned.
    ''' </summary>
    Public Function GetSystemFolderList(ByVal tblFolderTypeTable As DsFolderTypeTable, Optional ByVal listFolders As DsSnapshotTreeNodeList = Nothing) As DsSnapshotTreeNodeList
        If listFolders Is Nothing Then
            listFolders = New DsSnapshotTreeNodeList
        End If
        If tblFolderTypeTable.GetIsSearchDirectory(Me.FolderType) Then
            listFolders.Add(Me)
        End If
        Dim tnChild As DsSnapshotTreeNode
        For Each tnChild In Me.ChildFolders
            tnChild.GetSystemFolderList(tblFolderTypeTable, listFolders)
        Next tnChild
        Return listFolders
    End Function

    ''' <summary>
    ''' Case-insensitive depth-first search that returns the first match, parent before
    ''' children, or Nothing. Only the argument's trailing backslash is removed. Stored
    ''' RelativePath values are compared as they are.
    ''' </summary>
    Public Function FindFolderByRelativePath(ByVal strRelativePath As String) As DsSnapshotTreeNode
        'Convert to paths without trailing slashes
        strRelativePath = StrEnsureNoSuffix(strRelativePath, "\")

        'Test for match
        If Me.RelativePath.ToLower = strRelativePath.ToLower Then
            Return Me
        End If

        'Drill down the tree
        Dim tn As DsSnapshotTreeNode
        Dim tnFound As DsSnapshotTreeNode
        For Each tn In ChildFolders
            tnFound = tn.FindFolderByRelativePath(strRelativePath)
            If Not tnFound Is Nothing Then
                Return tnFound
            End If
        Next tn

        'Not found
        Return Nothing
    End Function

    Public Function FindFolderByPhysicalPath(ByVal strPhysicalPath As String) As DsSnapshotTreeNode
        'Convert to paths without trailing slashes
        strPhysicalPath = StrEnsureNoSuffix(strPhysicalPath, "\")

        'Test for match
        If Me.PhysicalPath.ToLower = strPhysicalPath.ToLower Then
            Return Me
        End If

        'Drill down the tree
        Dim tn As DsSnapshotTreeNode
        Dim tnFound As DsSnapshotTreeNode
        For Each tn In ChildFolders
            tnFound = tn.FindFolderByPhysicalPath(strPhysicalPath)
            If Not tnFound Is Nothing Then
                Return tnFound
            End If
        Next tn

        'Not found
        Return Nothing
    End Function

    ''' <summary>
    ''' Example: "03 Drawings\Sheet1.vsd" with a matching node whose PhysicalPath is
    ''' "D:\Jobs\J1\03 Drawings" gives "D:\Jobs\J1\03 Drawings\Sheet1.vsd". Returns an empty
    ''' string when the folder is not in the tree.
    ''' </summary>
    Public Function MapRelativeFilePathToPhysicalFilePath(ByVal strRelativeFilePath As String) As String
        'Get the relative folder name from the fully qualified relative file path
        Dim strRelativeFolderPath As String
        strRelativeFolderPath = FileSpecGetParent(strRelativeFilePath, 1, False)

        'Using the relative folder path, drill into the DsSnapshotTree and look for the matching
        '...snapshot folder object
        Dim tnFolder As DsSnapshotTreeNode
        tnFolder = Me.FindFolderByRelativePath(strRelativeFolderPath)
        If tnFolder Is Nothing Then
            'Strange, the folder does not exist in the current scan tree.
            Return String.Empty
        End If

        'Found the physical folder object...
        '...get the file name from the fully qualified relative file path
        Dim strFileName As String
        strFileName = FileSpecFileName(strRelativeFilePath)

        'Grab the physical folder name from the found folder object
        'and join the parts together to make a physical file path.
        Return FileSpecWithTrailingSlash(tnFolder.PhysicalPath) & strFileName
    End Function

    ''' <summary>
    ''' The reverse of MapRelativeFilePathToPhysicalFilePath. Returns an empty string when the
    ''' folder is not in the tree.
    ''' </summary>
    Public Function MapPhysicalFilePathToRelativeFilePath(ByVal strPhysicalFilePath As String) As String
        'Get the physical folder name from the fully qualified physical file path
        Dim strPhysicalFolderPath As String
        strPhysicalFolderPath = FileSpecGetParent(strPhysicalFilePath, 1, False)

        'Using the physical folder path, drill into the DsSnapshotTree and look for the matching
        '...snapshot folder object
        Dim tnFolder As DsSnapshotTreeNode
        tnFolder = Me.FindFolderByPhysicalPath(strPhysicalFolderPath)
        If tnFolder Is Nothing Then
            'Strange, the folder does not exist in the current scan tree.
            Return String.Empty
        End If

        'Found the physical folder object...
        '...get the file name from the fully qualified physical file path
        Dim strFileName As String
        strFileName = FileSpecFileName(strPhysicalFilePath)

        'Grab the relative folder name from the found folder object
        '...and join the parts together to make a relative file path.
        Return FileSpecWithTrailingSlash(tnFolder.RelativePath) & strFileName
    End Function
End Class

''' <summary>
''' Typed list of nodes, used for child folders and search results.
''' </summary>
Public Class DsSnapshotTreeNodeList
    Inherits System.Collections.Generic.List(Of DsSnapshotTreeNode)
End Class
