' Manages a project's local folder: its root path, the "File System" subfolder derived from it,
' creating a folder under a unique name, and moving the folder when the project's expected folder
' name changes. Every path is built under VeltaLiaGlobals.Current.MappedLocalProjectPath. For
' local-only projects, a clash with an existing folder is avoided by prefixing "Name Conflict "
' and a counter. ProjectRoot must be set, by CreateLocalProjectFolder or SetProjectRoot, before
' the derived paths point anywhere useful. The file also defines a small event object that carries
' an added graph node.
Imports Aldenor.IO

Namespace Node.Projects
    Public Class VeltaLiaProjectFileManager
        Const FileSystemName = "File System"
        Public Property ParentProject As VeltaLiaProject

        Private mvarProjectRoot As String = String.Empty
        Private mvarProjectFileSystemRoot As String = String.Empty

        Public Sub New(qtProject As VeltaLiaProject)
            ParentProject = qtProject
        End Sub


        Public Property ProjectRoot As String
            Get
                Return mvarProjectRoot
            End Get
            Set(value As String)
                mvarProjectRoot = value
            End Set
        End Property

        ''' <summary>
        ''' The getter rebuilds the path from the project root each time, so the root "C:\P\Bridge"
        ''' gives "C:\P\Bridge\File System".
        ''' </summary>
        Public Property ProjectFileSystemRoot As String
            Get
                Return SwFile.FileSpecWithTrailingSlash(mvarProjectRoot) & FileSystemName
            End Get
            Set(strVal As String)
                mvarProjectFileSystemRoot = strVal
            End Set
        End Property

        Public Function GetProjectManagedFilePath(strManagedFile As String) As String
            Return SwFile.FileSpecWithTrailingSlash(ProjectRoot) & strManagedFile
        End Function

        Public Sub SetProjectRoot(strProjectRoot As String)
            Me.ProjectRoot = strProjectRoot
        End Sub

        ''' <summary>
        ''' Nothing is created when no root is set; the caller gets an empty string instead.
        ''' </summary>
        Public Function GetProjectRoot(boolEnsureExists As Boolean, boolTrainlingSlash As Boolean) As String
            If Me.ProjectRoot = String.Empty Then Return String.Empty
            If boolEnsureExists Then SwDirectory.DirectoryEnsureExists(Me.ProjectRoot)
            If boolTrainlingSlash Then Return SwFile.FileSpecWithTrailingSlash(Me.ProjectRoot)
            Return Me.ProjectRoot
        End Function

        ''' <summary>
        ''' The root must be assigned before the "File System" folder is ensured, because
        ''' ProjectFileSystemRoot is derived from ProjectRoot.
        ''' </summary>
        Public Sub CreateLocalProjectFolder(strProjectName As String, boolIsLocal As Boolean)

            Dim strProjectRoot As String = FindUniqueProjectPath(strProjectName, boolIsLocal)
            SwDirectory.DirectoryEnsureExists(strProjectRoot)
            Me.ProjectRoot = strProjectRoot
            SwDirectory.DirectoryEnsureExists(ProjectFileSystemRoot)

        End Sub

        ''' <summary>
        ''' Nothing happens when no root is set. On a name mismatch, a LocalAndServer project is
        ''' always moved, a LocalOnly project is moved unless its folder already carries a conflict
        ''' name, and other locales are left in place. The return is an empty string whenever
        ''' nothing throws.
        ''' </summary>
        Public Function CheckForRenamedProject(strProjectFolderName As String) As String
            If Me.ProjectRoot <> String.Empty Then
                Dim boolMoveProject As Boolean = False
                Dim strProjectRoot As String = SwFile.FileSpecWithTrailingSlash(VeltaLiaGlobals.Current.MappedLocalProjectPath) & strProjectFolderName
                ' The comparison ignores case, trailing slashes and the kind of separator (Mono's
                ' folder lists give / where the path was built with \), so a change in only those is
                ' not treated as a rename.
                If SwFile.FileSpecWithTrailingSlash(Me.ProjectRoot).ToLower.Replace("/", "\") <> SwFile.FileSpecWithTrailingSlash(strProjectRoot).ToLower.Replace("/", "\") Then
                    If Me.ParentProject.ProjectLocale = VeltaLiaProjectLocale.LocalAndServer Then
                        boolMoveProject = True
                    ElseIf Me.ParentProject.ProjectLocale = VeltaLiaProjectLocale.LocalOnly Then
                        ' A local-only project whose folder already starts with the conflict name
                        ' for this folder is left where it is.
                        ' Only the folder's own name is compared, since Mono's folder lists give /
                        ' where the path was built with \.
                        Dim strConflictPrefix As String = "Name Conflict "
                        Dim strFolderName As String = SwFile.FileSpecFileName(SwFile.FileSpecWithoutTrailingSlash(Me.ProjectRoot))
                        Dim strName As String = SwFile.FileSpecWithoutTrailingSlash(strProjectFolderName)
                        Dim intConflictCtr As Integer
                        ' With the name "Bridge", "Name Conflict 2Bridge" (21 characters) is kept,
                        ' since it is longer than 14 + 6 and the middle "2" parses as a number.
                        ' "Name Conflict Bridge" (20 characters) fails the length test and is
                        ' moved.
                        If Not (strFolderName.StartsWith(strConflictPrefix) AndAlso strFolderName.EndsWith(strName) AndAlso strFolderName.Length > strConflictPrefix.Length + strName.Length AndAlso Integer.TryParse(strFolderName.Substring(strConflictPrefix.Length, strFolderName.Length - strConflictPrefix.Length - strName.Length), intConflictCtr)) Then
                            boolMoveProject = True
                        End If
                    End If
                End If
                If boolMoveProject Then
                    ' Only local-only projects get a conflict-free target. A LocalAndServer
                    ' project targets the plain path even if a folder already exists there.
                    Dim strNewProjectPath As String = FindUniqueProjectPath(strProjectFolderName, Me.ParentProject.ProjectLocale = VeltaLiaProjectLocale.LocalOnly)
                    Try
                        ' ProjectRoot is updated only after the move succeeds. If the move fails
                        ' and both folders exist, a new exception naming both paths is thrown. Any
                        ' other failure is swallowed and the old root is kept.
                        System.IO.Directory.Move(Me.ProjectRoot, strNewProjectPath)
                        Me.ProjectRoot = strNewProjectPath
                    Catch ex As Exception
                        If SwDirectory.DirectoryExists(strNewProjectPath) AndAlso SwDirectory.DirectoryExists(Me.ProjectRoot) Then
                            Throw New Exception("Moving the project folder from " & Me.ProjectRoot & " to " & strNewProjectPath & " failed partway through: " & ex.Message)
                        End If
                    End Try
                End If
            End If
            Return String.Empty
        End Function

        ''' <summary>
        ''' Server-backed projects always get the plain path. For local ones, the counter starts at
        ''' 1 and the number is joined to the name with no space: if "Bridge" exists, "Name Conflict
        ''' 1Bridge" is tried, then "Name Conflict 2Bridge", and so on.
        ''' </summary>
        Private Function FindUniqueProjectPath(strFolderName As String, boolIsLocal As Boolean) As String
            Dim strProjectRoot As String = VeltaLiaGlobals.Current.MappedLocalProjectPath
            strProjectRoot = SwFile.FileSpecWithTrailingSlash(strProjectRoot)
            Dim strProjectFolderName = strProjectRoot & strFolderName
            If boolIsLocal = False Then Return strProjectFolderName
            Dim intCtr As Integer = 1
            While SwDirectory.DirectoryExists(strProjectFolderName)
                strProjectFolderName = strProjectRoot & "Name Conflict " & intCtr & strFolderName
                intCtr += 1
            End While
            Return strProjectFolderName
        End Function
    End Class

    ''' <summary>
    ''' Carries the graph node that was added, which the constructor sets.
    ''' </summary>
    Public Class VeltaLiaNodeAddedEvent

        Public AddedNode As Graph.VeltaLiaGraphNode

        Sub New(qtn As Graph.VeltaLiaGraphNode)
            AddedNode = qtn
        End Sub
    End Class

End Namespace
