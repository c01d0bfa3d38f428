' Adds overloads that forward upload and indexing calls to their shorter forms, a helper that
' builds a project's temp folder path, and a context menu routine that removes separators left at
' the ends or doubled.
Imports Aldenor.IO
Imports Aldenor.Qt.Node.Graph

Namespace Node.Projects
    Partial Public Class VeltaLiaProjectManager

        Public Shared Function AddProjectToServer(qtProject As VeltaLiaProject, boolShowProgress As Boolean) As String
            Return AddProjectToServer(qtProject)
        End Function

        Public Shared Function UploadChangesToServer(qtProject As VeltaLiaProject, boolShowProgress As Boolean, boolInteractive As Boolean, boolSilent As Boolean, progress As Object) As String
            Return UploadChangesToServer(qtProject, boolShowProgress, boolInteractive, boolSilent)
        End Function

        Public Shared Function UpdateNodeDataIndexes(qtProject As VeltaLiaProject, listNodes As VeltaLiaGraphNodeList, boolShowProgress As Boolean, boolFirstTime As Boolean, boolRecursive As Boolean) As String
            Return UpdateNodeDataIndexes(qtProject, listNodes, boolShowProgress, boolFirstTime)
        End Function

    End Class

    Partial Public Class VeltaLiaProjectFileManager
        ''' <summary>The project's temporary folder, below its root.</summary>
        Public Function GetTempFolder(boolEnsureExists As Boolean, boolTrailingSlash As Boolean) As String
            ' The folder is created only on request, and the trailing slash is added after that
            ' step.
            Dim strFolder As String = GetProjectRoot(boolEnsureExists, True) & "Temp"
            If boolEnsureExists Then SwDirectory.DirectoryEnsureExists(strFolder)
            If boolTrailingSlash Then strFolder = SwFile.FileSpecWithTrailingSlash(strFolder)
            Return strFolder
        End Function
    End Class
End Namespace

Namespace UI.Application
    Partial Public Class VeltaLiaContextMenu
        ''' <summary>Drops separators that start or end the menu or follow another separator.</summary>
        Public Shared Sub RemoveDanglingSeperators(items As ToolStripItemCollection)
            ' Walks backwards so a removal never shifts an index still to be visited, and checks
            ' the ends against the current Count. Example: Sep, A, Sep, Sep, B, Sep becomes A,
            ' Sep, B.
            For intI As Integer = items.Count - 1 To 0 Step -1
                If Not TypeOf items(intI) Is ToolStripSeparator Then Continue For
                If intI = 0 OrElse intI = items.Count - 1 OrElse TypeOf items(intI - 1) Is ToolStripSeparator Then items.RemoveAt(intI)
            Next
        End Sub
    End Class
End Namespace
