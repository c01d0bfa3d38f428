' Gives server file records a deleted-files lifecycle: listing a project's deleted files,
' restoring one to its own or another node's folder, and purging it. A restore moves the versioned
' copy back first and only then updates the VeltaLiaFiles row. A purge deletes the server copy and
' version folder before the row. Each step returns an error string and stops at the first
' non-empty one.
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Server

Namespace Node.ServerFiles
    Partial Public Class VeltaLiaServerFileNode

        ''' <summary>When the server record was last changed (the LastUpdated column).</summary>
        Public ReadOnly Property LastUpdated As VeltaLiaDxDate
            Get
                Return ServerFileST
            End Get
        End Property

        ''' <summary>Removes a deleted file for good: its server copies (its versioned folder too) and its record.</summary>
        Public Function PurgeDeletedFile() As String
            Dim strError As String = String.Empty
            Dim strPath As String = GetFilePath(strError)
            If strError <> String.Empty Then Return strError
            ' The disk copies go first, so if removing them fails the record remains and the purge
            ' can be run again.
            If SwFile.FileExists(strPath) Then SwFile.FileDelete(strPath)
            strError = SwDirectory.DirectoryDelete(GetVersionFolder(), True)
            If strError <> String.Empty Then Return strError
            Return VeltaLiaStudioSql.ExecuteNonQuery(VeltaLiaDatabase.GetConnection, "DELETE FROM VeltaLiaFiles WHERE FileId = ?", FileId.Value)
        End Function

        Public Function RestoreDeletedFile() As String
            ' The file returns to the folder of its recorded parent node. The status is reset only
            ' after that move succeeds.
            Dim strError As String = RestoreServerFile(ParentNodeId.Value)
            If strError <> String.Empty Then Return strError
            Return VeltaLiaStudioSql.ExecuteNonQuery(VeltaLiaDatabase.GetConnection, "UPDATE VeltaLiaFiles SET Status = ? WHERE FileId = ?", VeltaLiaServerFileStatus.Normal.ToString(), FileId.Value)
        End Function

        ''' <summary>Restores a deleted file into another folder (used when its own folder is gone).</summary>
        Public Function RestoreDeletedFileToNode(qtNode As VeltaLiaGraphNode) As String
            Dim strError As String = RestoreServerFile(qtNode.Qtnid.Value)
            If strError <> String.Empty Then Return strError
            ' Besides resetting the status, NodeId is pointed at the new node, so the record
            ' matches where the file now lies.
            Return VeltaLiaStudioSql.ExecuteNonQuery(VeltaLiaDatabase.GetConnection, "UPDATE VeltaLiaFiles SET Status = ?, NodeId = ? WHERE FileId = ?", VeltaLiaServerFileStatus.Normal.ToString(), qtNode.Qtnid.Value, FileId.Value)
        End Function

        ''' <summary>Moves the copy that the delete put in the versioned folder back into the node's server folder.</summary>
        Private Function RestoreServerFile(intNodeId As Integer) As String
            Dim strError As String = String.Empty
            Dim strFolder As String = VeltaLiaServerSynch.GetNodeFolder(intNodeId, ProjectId.Value, True, True, strError)
            If strError <> String.Empty Then Return strError
            Dim strVersionFile As String = GetVersionFileFP(VersionNumber.Value)
            ' A missing version copy counts as success, so the record is still restored.
            If Not SwFile.FileExists(strVersionFile) Then Return String.Empty
            Return SwFile.FileMove(strVersionFile, strFolder & FileName.Value)
        End Function

    End Class
End Namespace

Namespace Server
    Partial Public Class VeltaLiaNetworkDataTransfer

        ''' <summary>The deleted files of a project.</summary>
        Public Function GetDeletedFileList(intProjectId As Integer, ByRef strError As String) As Node.ServerFiles.VeltaLiaServerFileList
            Dim list As New Node.ServerFiles.VeltaLiaServerFileList
            Dim dt As DataTable = VeltaLiaStudioSql.ExecuteDataTable(VeltaLiaDatabase.GetConnection, "SELECT * FROM VeltaLiaFiles WHERE ProjectId = ? AND Status = ?", strError, intProjectId, Node.ServerFiles.VeltaLiaServerFileStatus.Deleted.ToString())
            ' A failed query gives an empty list, with the reason in strError.
            If dt Is Nothing Then Return list
            For Each dr As DataRow In dt.Rows
                Dim qtFile As New Node.ServerFiles.VeltaLiaServerFileNode
                qtFile.LoadFromDataRow(dr)
                list.Add(qtFile)
            Next
            Return list
        End Function

        Public Shared Function CopyFileFromProjectsServerFolder(strSource As String, strDestination As String, boolOverwrite As Boolean, progress As Object) As String
            Try
                ' The destination's folder is created first, so copying into a new folder works.
                ' Any failure, including an existing destination when boolOverwrite is False,
                ' comes back as a message instead of an exception.
                SwDirectory.DirectoryEnsureExists(SwFile.FileSpecPath(strDestination, True))
                Global.System.IO.File.Copy(strSource, strDestination, boolOverwrite)
            Catch ex As Exception
                Return "Unable to copy '" & strSource & "': " & ex.Message
            End Try
            Return String.Empty
        End Function

    End Class
End Namespace
