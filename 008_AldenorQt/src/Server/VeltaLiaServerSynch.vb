' Keeps a project's SSP file, its server folders and its database rows in step with each other.
' ProcessNewSsp registers an uploaded SSP: it inserts a project row, copies the file into a new
' project folder, stores that folder's relative path, then writes every graph node, alias and
' shortcut link. ProcessExistingSsp reconciles a known project: it follows renames on disk,
' rebuilds aliases and sub-project links, marks deleted nodes and saves a backup SSP.
' GetProjectFolder, GetProjectFileSystem and GetNodeFolder build folder paths on top of each
' other, and GetFilePath extends them to a single file. Errors travel as strings, and an empty
' string means success.
Imports Aldenor.Data
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Shortcuts
Imports Aldenor.Qt.Client.VeltaLiaClientServerConnection
Imports Aldenor.Qt.Node.ServerFiles

Namespace Server
Public Class VeltaLiaServerSynch
    ''' <summary>
    ''' Returns the new ProjectId, with failures reported through strError. A failed SSP load
    ''' returns 0, because Exit Function yields the Integer default, and no row is created. Any
    ''' later failure returns the id of the row already inserted, so callers must check strError and
    ''' not only the id.
    ''' </summary>
    Public Shared Function ProcessNewSsp(ByVal strSspTempPath As String, Optional ByRef strError As String = "") As Integer
        '+
        'VARIABLES
        Dim qtProject As New VeltaLiaProject
        Dim dbconn As SwDbConnection
        Dim strSql As String
        Dim strServerFolder As String
        Dim strProjectFolder As String
        Dim intProjectId As Integer
        Dim strSspPath As String


        '+
        'INITIALIZE
        strError = qtProject.LoadSspFile(strSspTempPath)
        If strError <> String.Empty Then Exit Function

        dbconn = VeltaLiaDatabase.GetConnection
        ' The INSERT and SELECT @@IDENTITY run as one batch, so a single scalar call returns the
        ' identity value generated for the new row.
        strSql = "INSERT INTO VeltaLiaProjects (ProjectName, ProjectType, CustomerName, ProjectManager, JobNumber, QuoteNumber) VALUES (" + StrSqlParam(qtProject.ProjectName) + StrSqlParam(qtProject.ProjectType.ToString) + StrSqlParam(qtProject.CustomerName) + StrSqlParam(qtProject.ProjectManager) + StrSqlParam(qtProject.JobNumber) + StrSqlParam(qtProject.QuoteNumber, True) + "); SELECT @@IDENTITY"
        intProjectId = dbconn.ExecuteScalarInteger(strSql, strError)
        ' The id is set on the project before the error check, so the project object carries the
        ' database id for the folder and file names built below.
        qtProject.ProjectId = intProjectId
        If strError <> String.Empty Then Return intProjectId

        '+
        'COPY NEW FILE TO SERVER
        strServerFolder = VeltaLiaGlobals.Current.MappedNetworkProjectPath
        ' The path is built as the mapped root, then the project folder name, then a trailing
        ' slash. For example "P:\Projects" becomes "P:\Projects\<folder>\", so the SSP file name
        ' can be appended directly.
        strServerFolder = SwFile.FileSpecWithTrailingSlash(strServerFolder) + qtProject.GetProjectFolderName(True)
        strServerFolder = SwFile.FileSpecWithTrailingSlash(strServerFolder)
        SwDirectory.DirectoryEnsureExists(strServerFolder)
        strSspPath = strServerFolder & qtProject.GetSspFileName()
        strError = SwFile.FileCopy(strSspTempPath, strSspPath, True)
        If strError <> String.Empty Then Return intProjectId

        ' The temporary upload is removed only after the copy reported no error.
        SwFile.FileDelete(strSspTempPath)

        '+
        'UPDATE PROJECT RECORD SO IT HAS PATH TO THE NEW PROJECT
        strProjectFolder = SwFile.FileSpecWithTrailingSlash(qtProject.GetProjectFolderName(True))
        strSql = "Update VeltaLiaProjects Set ProjectPath = " + strProjectFolder.StrSql + " Where ProjectId = " + intProjectId.ToString
        dbconn.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then Return intProjectId

        '+
        'LOAD ITEMS IN THE NEW PROJECT GRAPH INTO THE DATABASE
        strSql = ""
        ' Each live node is written with status Normal and then gets its alias row. Shortcut nodes
        ' also get a parent-to-sub-project link.
        For Each qtnGraphNode As VeltaLiaGraphNode In qtProject.ProjectGraph.Nodes.Values
            strError = ProcessGraphNode(qtnGraphNode, intProjectId, "Normal")
            If strError <> String.Empty Then Return intProjectId

            strError = UpdateGraphNodeAlias(qtnGraphNode, intProjectId)
            If strError <> String.Empty Then Return intProjectId


            If qtnGraphNode.StencilMaster.GraphNodeType = VeltaLiaGraphNodeType.Shortcut Then strError = AddNewSubProjectAssociation(qtnGraphNode, intProjectId)
        Next

        '+
        'LOAD ITEMS IN THE NEW PROJECT RECYCLE BIN INTO THE DATABASE
        For Each qtnGraphNode As VeltaLiaGraphNode In qtProject.ProjectGraph.RecycledNodes
            ' Recycled nodes get only a status row. No alias or sub-project link is written for
            ' them.
            strError = ProcessGraphNode(qtnGraphNode, intProjectId, "Recycled")
            If strError <> String.Empty Then Return intProjectId
        Next

        Return intProjectId
    End Function

    ''' <summary>
    ''' Calls the UpdateGraphNode procedure with the node id, project id, name, description and
    ''' status, and prefixes any error with the node name. The ToSqlParamString pieces are joined
    ''' with no separators between them, so they must supply their own commas.
    ''' </summary>
    Private Shared Function ProcessGraphNode(qtn As VeltaLiaGraphNode, ByVal intProjectId As Integer, ByVal strStatus As String) As String
        '+
        'VARIABLES
        Dim strSql As String
        Dim strError As String = String.Empty
        Dim dbconn As SwDbConnection


        '+
        'INITIALIZE
        dbconn = VeltaLiaDatabase.GetConnection

        strSql = " Execute UpdateGraphNode " & qtn.QTNID.Value & "," & intProjectId & "," & qtn.Name.ToSqlParamString + qtn.Description.ToSqlParamString + strStatus.StrSql
        dbconn.ExecuteNonQuery(strSql, strError)

        If strError <> String.Empty Then strError = "Error Updating the item '" & qtn.Name.Value & "' in the database: " & strError

        Return strError
    End Function

    ''' <summary>
    ''' Inserts one ParentProjectId/SubProjectId row. CType throws if the node is not a
    ''' VeltaLiaShortcutNode, which is why callers only pass shortcut-typed stencils.
    ''' </summary>
    Private Shared Function AddNewSubProjectAssociation(qtn As VeltaLiaGraphNode, intProjectId As Integer) As String
        Dim dbconn As SwDbConnection
        Dim strError As String = String.Empty
        Dim strSql As String
        Dim shortcut As VeltaLiaShortcutNode

        shortcut = CType(qtn, VeltaLiaShortcutNode)
        ' A target id of 0 means the shortcut points at no project. Nothing is inserted and
        ' success is returned.
        If shortcut.ShortcutToProjectId.Value = 0 Then Return String.Empty
        dbconn = VeltaLiaDatabase.GetConnection

        strSql = " INSERT INTO VeltaLiaSubProjectAssociations (ParentProjectId, SubProjectId) Values (" & intProjectId & "," & shortcut.ShortcutToProjectId.Value & ")"
        dbconn.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then strError = "Error adding subproject association: " & strError


        Return strError
    End Function

    '+
    'PROCESS EXISTING FOLDER 
    'ALTER THE IN CASE THE DIRECTORY WAS MOVED OR RENAME WAS DONE OUTSIDE OF ALDENOR QT
    Public Shared Function ProcessExistingSsp(ByVal strSspPath As String, ByVal intProjectId As Integer) As String
        '+
        'VARIABLES
        Dim strProjectFolder As String
        Dim strSspBackupPath As String
        Dim strError As String = String.Empty
        Dim dbconn As SwDbConnection
        Dim drProject As DataRow
        Dim dtNodes As DataTable
        Dim qtProject As New VeltaLiaProject
        Dim strProjectPath As String
        Dim strProjectNameDatabase As String
        Dim strProjectPathDatabase As String
        Dim drNode As DataRow
        Dim strNodeName As String
        Dim intQTNID As Integer
        Dim strNodePath As String
        Dim strNodePathExisting As String
        Dim strSql As String
        Dim qtn As VeltaLiaGraphNode
        Dim strProjectFolderExisting As String
        Dim strQtFileSystem As String

        strError = qtProject.LoadSspFile(strSspPath)
        If strError <> String.Empty Then Return strError
        ' The id comes from the caller and not from the file, so every path and row below is keyed
        ' to the existing database project.
        qtProject.ProjectID = intProjectId

        '+
        'RETRIEVE THE PROJECT NAME AND PATH
        dbconn = VeltaLiaDatabase.GetConnection
        strSql = "SElECT * FROM VeltaLiaProjects WHERE ProjectId = " & intProjectId
        drProject = dbconn.ExecuteDataRow(strSql, "VeltaLiaProjects", strError)
        If strError <> String.Empty Then Return strError
        strProjectNameDatabase = drProject.GetStringValue("ProjectName")
        ' The empty Then branch leaves folder and row unchanged when the names match or when the
        ' SSP has no name. Only a real rename reaches the Else branch.
        If strProjectNameDatabase = qtProject.ProjectName OrElse qtProject.ProjectName = String.Empty Then
        Else
            strProjectPathDatabase = drProject.GetStringValue("ProjectPath")
            strProjectFolderExisting = SwFile.FileSpecWithTrailingSlash(VeltaLiaGlobals.Current.MappedNetworkProjectPath) + strProjectPathDatabase
            strProjectPath = SwFile.FileSpecWithTrailingSlash(VeltaLiaGlobals.Current.MappedNetworkProjectPath) + qtProject.GetProjectFolderName(True)
            ' The outcome of the move decides which UPDATE runs. If the move failed, only
            ' ProjectName changes and ProjectPath keeps pointing at the folder that is still on
            ' disk.
            strError = SwDirectory.DirectoryMove(strProjectFolderExisting, strProjectPath)
            If strError <> String.Empty Then
                strSql = "UPDATE VeltaLiaProjects SET ProjectName = " & qtProject.ProjectName.StrSql & " WHERE ProjectId = " & intProjectId
            Else
                strSql = "UPDATE VeltaLiaProjects SET ProjectName = " & qtProject.ProjectName.StrSql & ", ProjectPath = " & qtProject.GetProjectFolderName(True).StrSql & " WHERE ProjectId = " & intProjectId
            End If

            dbconn.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then Return strError
        End If


        'DELETE PREVIOUS ITEMS IN THIS PROJECT
        strSql = "DELETE FROM VeltaLiaGraphNodeAliases WHERE ProjectId = " & intProjectId
        dbconn.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then Return strError

        strSql = "DELETE FROM VeltaLiaSubProjectAssociations WHERE ParentProjectId = " & intProjectId
        dbconn.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then Return strError

        '+
        'RECONCILE EACH NODE IN THE PROJECT DATABASE AGAINST THIS PROJECT'S GRAPH
        '+
        'LOAD ALL NODES IN THIS PROJECT FROM THE DATABASE AND LOOP THROUGH THEM
        strSql = "SELECT * FROM VeltaLiaGraphNodes WHERE ProjectId = " & intProjectId
        ' This loop must run before the update loop below. GetNodeFolder reads the node name from
        ' the database, and only at this point does it still return the old name, which locates
        ' the old folder.
        dtNodes = dbconn.ExecuteDataTable(strSql, "VeltaLiaGraphNodes", strError)
        If strError <> String.Empty Then Return strError
        For Each drNode In dtNodes.Rows
            'RENAME THE GRAPH NODE FOLDER NAME IF THE NODE WAS RENAMED IN THE NODE'S SSP FILE
            strNodeName = drNode.GetStringValue("Name")
            intQTNID = drNode.GetIntegerValue("QTNID")
            ' Rows with no name or with id 0 cannot map to a folder or a graph node, so they are
            ' skipped.
            If strNodeName = String.Empty OrElse intQTNID = 0 Then Continue For
            qtn = qtProject.ProjectGraph.SearchAllNodeCollectionsById(intQTNID)
            ' Database nodes that are found in no collection of the graph are left alone here.
            If qtn Is Nothing Then Continue For
            If qtn.Name.Value <> strNodeName Then
                'GET THE EXISTING NODE FOLDER AND THE NEW NODE FOLDER. MOVE IT IF IT EXISTS
                strNodePathExisting = GetNodeFolder(intQTNID, intProjectId)
                If Not SwDirectory.DirectoryExists(strNodePathExisting) Then Continue For

                'RENAME THE NODE FOLDER
                strQtFileSystem = GetProjectFileSystem(intProjectId, strError)
                If strError <> String.Empty Then Return strError
                ' Example: stored name "Pump" with id 42 and SSP name "Pump A" gives a move from
                ' "...\File System\Pump {42}" to "...\File System\Pump A {42}".
                strNodePath = SwFile.FileSpecWithTrailingSlash(strQtFileSystem) & qtn.Name.Value & " {" & intQTNID & "}"
                SwDirectory.DirectoryMove(strNodePathExisting, strNodePath)
            End If
        Next

        '+
        'UPDATE ITEMS IN THE NEW PROJECT GRAPH IN THE DATABASE
        strSql = ""
        For Each qtnGraphNode As VeltaLiaGraphNode In qtProject.ProjectGraph.Nodes.Values
            strError = ProcessGraphNode(qtnGraphNode, intProjectId, "Normal")
            If strError <> String.Empty Then Return strError

            strError = UpdateGraphNodeAlias(qtnGraphNode, intProjectId)
            If strError <> String.Empty Then Return strError

            ' Unlike the new-project path, an error from the sub-project link stops the reconcile
            ' here.
            If qtnGraphNode.StencilMaster.GraphNodeType = VeltaLiaGraphNodeType.Shortcut Then
                strError = AddNewSubProjectAssociation(qtnGraphNode, intProjectId)
                If strError <> String.Empty Then Return strError
            End If
        Next

        '+
        'UPDATE ITEMS IN THE NEW PROJECT RECYCLE BIN IN THE DATABASE
        For Each qtnGraphNode As VeltaLiaGraphNode In qtProject.ProjectGraph.RecycledNodes
            strError = ProcessGraphNode(qtnGraphNode, intProjectId, "Recycled")
            If strError <> String.Empty Then Return strError
        Next

        '+
        'DELETE ITEMS IN THIS PROJECT THAT ARE NO LONGER IN THE PROJECT'S SSP FILE
        For Each qtnDeletedNode As VeltaLiaGraphNode In qtProject.ProjectGraph.DeletedNodes
            ' Deleted nodes use ToSqlString with explicit commas and pass status 'Deleted' plus a
            ' sixth argument of 0, instead of going through ProcessGraphNode.
            strSql = " Execute UpdateGraphNode " & qtnDeletedNode.QTNID.ToSqlString & "," & intProjectId & "," & qtnDeletedNode.Name.ToSqlString & "," & qtnDeletedNode.Description.ToSqlString & ", 'Deleted', 0"
            dbconn.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then Return strError
        Next
        ' The deleted list is cleared only after every Deleted row was written, so the saved SSP
        ' no longer carries those nodes.
        qtProject.ProjectGraph.EmptyDeletedItems()

        strProjectFolder = GetProjectFolder(intProjectId, strError)
        If strError <> String.Empty Then Return strError
        ' The reconciled project is written as "_~Project.ssp" inside the project folder. The
        ' incoming SSP is deleted only if that save succeeded.
        strSspBackupPath = SwFile.FileSpecWithTrailingSlash(strProjectFolder) & "_~Project.ssp"
        qtProject.BackupSsp(strSspBackupPath, SwFile.FileSpecWithTrailingSlash(strProjectFolder))
        strError = qtProject.SaveSspFile(strSspBackupPath)
        If strError <> String.Empty Then Return strError

        SwFile.FileDelete(strSspPath)

        Return strError
    End Function

    ''' <summary>
    ''' Writes one alias row when ExternalAlias is set. An empty alias is a no-op that returns
    ''' success. ProcessExistingSsp clears the project's aliases first, so each pass rebuilds them.
    ''' </summary>
    Private Shared Function UpdateGraphNodeAlias(qtn As VeltaLiaGraphNode, intProjectId As Integer) As String
        Dim strError As String = String.Empty

        'CHECK FOR ANY ALIAS INFORMATION
        If qtn.ExternalAlias.Value <> String.Empty Then

            Dim strDescription As String

            'GET THE DESCRIPTION FOR THIS ALIAS

            strDescription = qtn.GetAliasDescription
            Dim dbconn As SwDbConnection
            Dim strSql = "INSERT INTO VeltaLiaGraphNodeAliases (NodeId, ProjectId, Alias, Description) VALUES (" & qtn.QTNID.Value & ", " & intProjectId & "," & qtn.ExternalAlias.ToSqlParamString & strDescription.StrSql & ")"
            dbconn = VeltaLiaDatabase.GetConnection
            dbconn.ExecuteNonQuery(strSql, strError)
        End If

        Return strError
    End Function

    ''' <summary>
    ''' Turns the stored ProjectPath into a full path. An empty value becomes an error. A value that
    ''' does not contain NetworkProjectPath is treated as relative, so "Acme Job\" with mapped root
    ''' "P:\Projects" becomes "P:\Projects\Acme Job\".
    ''' </summary>
    Public Shared Function GetProjectFolder(intProjectId As Integer, ByRef strError As String) As String
        '+
        'VARIABLES
        Dim dbconn As SwDbConnection
        Dim strProjectFolder As String
        Dim strSql As String

        dbconn = VeltaLiaDatabase.GetConnection
        strSql = "Select ProjectPath From VeltaLiaProjects Where ProjectId = " & intProjectId

        'GET THE PROJECT FOLDER
        strProjectFolder = dbconn.ExecuteScalarString(strSql, strError)
        If strError <> String.Empty Then Return strProjectFolder


        'MAKE THE PROJECT FOLDER A FULL PATH
        If strProjectFolder = String.Empty Then
            strError = "Unable to find the project path."
        Else
            If strProjectFolder.Contains(VeltaLiaGlobals.Current.NetworkProjectPath) = False Then
                strProjectFolder = SwFile.FileSpecWithTrailingSlash(VeltaLiaGlobals.Current.MappedNetworkProjectPath) & strProjectFolder
            End If
        End If

        Return strProjectFolder
    End Function

    ''' <summary>
    ''' Appends "File System" to the project folder. Any lookup error is left in strError for the
    ''' caller, but the path is still built and returned.
    ''' </summary>
    Public Shared Function GetProjectFileSystem(intProjectId As Integer, ByRef strError As String) As String
        '+
        'VARIABLES
        Dim strProjectFolder As String
        Dim strProjectPath As String


        'GET THE PROJECT FOLDER
        strProjectFolder = GetProjectFolder(intProjectId, strError)

        strProjectPath = SwFile.FileSpecWithTrailingSlash(strProjectFolder) & "File System"

        Return strProjectPath
    End Function

    ''' <summary>
    ''' Builds "&lt;project&gt;\File System\&lt;Name&gt; {&lt;id&gt;}" using the name stored in
    ''' VeltaLiaGraphNodes. The trailing slash and folder creation are both optional. The id suffix
    ''' keeps folders apart when two nodes share a name.
    ''' </summary>
    Public Shared Function GetNodeFolder(intNodeId As Integer, ByVal intProjectId As Integer, Optional ByVal boolEnsureExists As Boolean = False, Optional ByVal boolWithTrailingSlash As Boolean = True, Optional ByRef strError As String = "") As String
        '+
        'VARIABLES
        Dim strNodeName As String
        Dim strSql As String
        Dim strNodePath As String
        Dim dbconn As SwDbConnection
        Dim strProjectPath As String
        dbconn = VeltaLiaDatabase.GetConnection


        'GET THE PROJECT FOLDER
        strProjectPath = GetProjectFileSystem(intProjectId, strError)


        'GET THE NODE NAME
        strSql = "Select Name From VeltaLiaGraphNodes Where ProjectId = " & intProjectId & " And QTNID = " & intNodeId
        strNodeName = dbconn.ExecuteScalarString(strSql, strError)


        strNodePath = SwFile.FileSpecWithTrailingSlash(strProjectPath) & strNodeName & " {" & intNodeId & "}"
        If boolWithTrailingSlash Then strNodePath = SwFile.FileSpecWithTrailingSlash(strNodePath)
        If boolEnsureExists Then SwDirectory.DirectoryEnsureExists(strNodePath)


        Return strNodePath

    End Function

    ''' <summary>
    ''' Resolves a file id to its full path on the server. The node folder is requested with a
    ''' trailing slash, so the file name is appended directly, and it is created if missing.
    ''' </summary>
    Public Shared Function GetFilePath(ByVal intFileId As Integer, Optional ByRef strError As String = "") As String
        Dim dbconn As SwDbConnection
        Dim strFilePath As String = String.Empty


        dbconn = VeltaLiaDatabase.GetConnection
        Dim strSql = "SELECT * FROM VeltaLiaFiles WHERE FileId = " & intFileId
        Dim dtProject As DataTable = dbconn.ExecuteDataTable(strSql, "VeltaLiaFile", strError)
        If strError <> String.Empty Then Return strFilePath

        If dtProject.Rows.Count > 0 Then
            Dim drProject As DataRow = dtProject.Rows.Item(0)
            Dim intFileNodeId As Integer = drProject.GetIntegerValue("NodeId")
            Dim intFileProjectId As Integer = drProject.GetIntegerValue("ProjectId")
            Dim strNodeFolder As String = GetNodeFolder(intFileNodeId, intFileProjectId, True, True, strError)
            If strError <> String.Empty Then Return strFilePath

            Dim strFileName As String = drProject.GetStringValue("FileName")
            strFilePath = strNodeFolder & strFileName
            ' The path is still returned when the file is absent, with strError explaining what is
            ' missing.
            If SwFile.FileExists(strFilePath) = False Then
                strError = "Unable to find the file " & strFileName & " on the server at the path " & strFilePath
            End If
        Else
            strError = "Unable to find a file with file id: " & intFileId
        End If

        Return strFilePath

    End Function

    ''' <summary>
    ''' Returns Nothing when the query fails or no row matches, because Exit Function yields the
    ''' default for a reference type. A load error returns the partly filled node.
    ''' </summary>
    Public Shared Function GetServerFile(ByVal intFileId As Integer, Optional ByRef strError As String = "") As VeltaLiaServerFileNode
        Dim dbconn As SwDbConnection
        Dim fileNode As VeltaLiaServerFileNode = Nothing

        dbconn = VeltaLiaDatabase.GetConnection

        'GET THE FILE RECORD FROM THE DATABASE
        Dim strSql = "SELECT * FROM VeltaLiaFiles WHERE FileId = " & intFileId
        Dim drFile As DataRow = dbconn.ExecuteDataRow(strSql, "VeltaLiaFile", strError)
        If strError <> String.Empty Then
            Exit Function
        End If

        If drFile IsNot Nothing Then
            'CREATE THE OBJECT BASED ON THE DATABASE RECORD
            fileNode = New VeltaLiaServerFileNode
            strError = fileNode.LoadFromDataRow(drFile)
            If strError <> String.Empty Then Return fileNode
        End If

        Return fileNode

    End Function

    ''' <summary>
    ''' Looks up one version by file id and version number. A query error is prefixed and returns
    ''' Nothing, and a load error comes back with the node.
    ''' </summary>
    Public Shared Function GetServerFileVersion(ByVal intFileId As Integer, ByVal intVersionNumber As Integer, ByRef strError As String) As VeltaLiaServerFileVersionNode
        Dim dbconn As SwDbConnection
        Dim fileNode As VeltaLiaServerFileVersionNode = Nothing


        dbconn = VeltaLiaDatabase.GetConnection

        'GET THE FILE RECORD FROM THE DATABASE
        Dim strSql = "SELECT * FROM VeltaLiaFileVersions WHERE FileId = " & intFileId & " AND VersionNumber = " & intVersionNumber
        Dim drFile As DataRow = dbconn.ExecuteDataRow(strSql, "VeltaLiaFileVersions", strError)
        If strError <> String.Empty Then
            strError = "Unable to load file version information from the database: " & strError
            Exit Function
        End If

        'CREATE THE OBJECT BASED ON THE DATABASE RECORD
        fileNode = New Aldenor.Qt.Node.ServerFiles.VeltaLiaServerFileVersionNode
        strError = fileNode.LoadFromDataRow(drFile)

        Return fileNode
    End Function

End Class
End Namespace
