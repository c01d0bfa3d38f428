' Moves project, file, version, task, email, password and graph-node data between the client
' objects and the shared server store. That store is a SQL database reached through
' VeltaLiaDatabase.GetConnection plus folders under the mapped network project path. Operations
' report failure as text: they return an error string or fill a ByRef strError, an empty string
' means success, and later steps check it before running. Where a file upload copies bytes, it
' copies them into the server node folder before it adds or updates the database row, and it
' writes the local size and date into that row last. Three DataView caches are shared between
' calls: InitializeDownloadSyncronization fills them for one project, the per-node list getters
' filter them by NodeId instead of querying while they are set, and CleanDownloadSyncronization
' empties them.
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Email
Imports Aldenor.Types
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Tasks
Imports Aldenor.Qt.Node.Communications
Imports Aldenor.Qt.Node.ServerFiles
Imports System.Collections.ObjectModel
Imports Aldenor.Qt.Dx

Namespace Server
''' <summary>
''' Holds no connection of its own: functions that touch the database fetch one from
''' VeltaLiaDatabase.GetConnection and build their SQL by string concatenation, so the only instance
''' state is the three DataView caches further down.
''' </summary>
Public Class VeltaLiaNetworkDataTransfer
    
    '===============================================================================
    '= Represents a Create Project Workflow                                        =
    '===============================================================================
    
    'Functions
    '----------
    Public Function GetProjectList(Optional ByRef strError As String = "") As VeltaLiaProjectList

        ' Returns a newly constructed list without touching the database or the network, and
        ' leaves strError as the caller passed it.
        Return New VeltaLiaProjectList
    End Function

    ''' <summary>
    ''' Returns the new project id from ProcessNewSsp. When the network is unavailable or the first
    ''' copy fails, Exit Function returns 0, the Integer default, with the reason in strError. After
    ''' processing, every graph node row of the project is stamped with the current user and server
    ''' time and a 'Create' row is added to the view history, so GetModifiedGraphNodes reports those
    ''' nodes as changed.
    ''' </summary>
    Public Function UploadNewSsp(ByVal strSspPath As String, Optional ByRef strError As String = "") As Integer
        If VeltaLiaGlobals.Current.NetworkAvailable Then
            ' ProcessNewSsp works on a uniquely named copy in the server Temp folder rather than
            ' on the caller's file at strSspPath.
            Dim strTempFile As String = GetTempFilePath()
            strError = SwFile.FileCopy(strSspPath, strTempFile, True)
            If strError <> String.Empty Then Exit Function

            'When processing a new project, the project folder has to be moved first
            Dim intProjectId As Integer = VeltaLiaServerSynch.ProcessNewSsp(strTempFile, strError)
            ' A processing error still returns whatever id ProcessNewSsp produced, so callers must
            ' check strError rather than the id alone.
            If strError <> String.Empty Then Return intProjectId

            'Record as a project view history record
            Dim strSql As String
            Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
            ' Only ProjectId limits this update, so all graph nodes of the new project get the
            ' same LastModified and ModifiedBy.
            strSql = "Update VeltaLiaGraphNodes SET LastModified = GetDate(), ModifiedBy = " _
                & VeltaLiaGlobals.Current.CurrentUser.UserId.Value & " WHERE ProjectId = " & intProjectId
            cnDb.ExecuteNonQuery(strSql, strError)
            ' Relies on the column order of VeltaLiaProjectViewHistory: project id, user id, date,
            ' action.
            cnDb.ExecuteNonQuery("INSERT INTO VeltaLiaProjectViewHistory VALUES(" & intProjectId & "," _
            & VeltaLiaGlobals.Current.CurrentUser.UserId.Value & ",GetDate(), 'Create')", strError)
            ' Both outcomes return the same id; only strError tells the caller whether the history
            ' insert failed.
            If strError <> String.Empty Then Return intProjectId
            Return intProjectId
        Else
            strError = "Server access is not available"
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Builds &lt;mapped project path&gt;\Temp\&lt;new GUID&gt;, with no extension, and creates the
    ''' Temp folder first. A GUID clash with an existing file is very unlikely, but the loop still
    ''' draws new GUIDs until the path is free, so the callers' overwrite copies land on a path no
    ''' other file held.
    ''' </summary>
    Private Function GetTempFilePath() As String
        Dim strTempFilePath As String = SwFile.FileSpecWithTrailingSlash(VeltaLiaGlobals.Current.MappedNetworkProjectPath) & "Temp"
        SwDirectory.DirectoryEnsureExists(strTempFilePath)
        Dim guidTemp As Guid = Guid.NewGuid
        Dim strTempFile As String = SwFile.FileSpecWithTrailingSlash(strTempFilePath) & guidTemp.ToString
        Do Until Not SwFile.FileExists(strTempFile)
            guidTemp = Guid.NewGuid
            strTempFile = SwFile.FileSpecWithTrailingSlash(strTempFilePath) & guidTemp.ToString
        Loop
        Return strTempFile
    End Function

    ''' <summary>
    ''' Returns an error string, empty on success. The project row is read by ProjectID and loaded
    ''' into qtProject, the server file _~Project.ssp in the project folder is copied over the local
    ''' SSP path, a 'View' history row is written, and the server's clock becomes
    ''' LastDownloadedSspST. Any failure returns before the later steps; for example, a failed copy
    ''' writes no history row and leaves LastDownloadedSspST unchanged.
    ''' </summary>
    Public Function DownloadSspFile(ByVal qtProject As VeltaLiaProject) As String
        Dim strError As String = String.Empty
        'Get the proect folder for the project
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        Dim strSql As String = "SELECT * FROM VeltaLiaProjects WHERE ProjectId = " & qtProject.ProjectID
        Dim dtProject As DataTable = cnDb.ExecuteDataTable(strSql, "VeltaLiaProject", strError)
        ' A query error is kept as it is and falls through to the final Return; zero rows gets its
        ' own message.
        If strError <> String.Empty Then
            'Do nothing
        ElseIf dtProject.Rows.Count = 0 Then
            strError = "Unable to find a project with project id '" & qtProject.ProjectID & "' on the server"
        Else
            Dim drProject As DataRow = dtProject.Rows(0)
            ' Loading the row here refreshes qtProject from the server before it is used below,
            ' for example ProjectName in the not-found message.
            qtProject.LoadFromDataRow(drProject)

            Dim strProjectFolder As String = VeltaLiaServerSynch.GetProjectFolder(qtProject.ProjectID, strError)
            If strError <> String.Empty Then
                Return strError
            End If
            ' The variable now holds the full file path: a folder ...\X becomes
            ' ...\X\_~Project.ssp whether or not the folder already ended in a slash.
            strProjectFolder = SwFile.FileSpecWithTrailingSlash(strProjectFolder) & "_~Project.ssp"

            If Not SwFile.FileExists(strProjectFolder) Then
                strError = "Unable to find the project file for the project '" _
                    & qtProject.ProjectName & "' at '" & strProjectFolder & "'"
            Else
                ' Overwrite is True, so an existing local SSP is replaced by the server copy.
                strError = SwFile.FileCopy(strProjectFolder, qtProject.GetSspFileFullPath, True)
                If strError <> String.Empty Then Return strError

                'Record as a project view history record
                cnDb.ExecuteNonQuery("INSERT INTO VeltaLiaProjectViewHistory VALUES (" & qtProject.ProjectID & "," _
                    & VeltaLiaGlobals.Current.CurrentUser.UserId.Value & ",GetDate(), 'View')", strError)
                If strError <> String.Empty Then Return strError

                ' The database server's clock is used rather than the local one, matching the
                ' GetDate() stamps that the SQL in this class writes into LastModified; an empty
                ' date keeps the previous LastDownloadedSspST.
                Dim dtServerDate As DateTime = VeltaLiaDatabase.GetServerDate
                If Not SwDate.IsEmptyDate(dtServerDate) Then
                    qtProject.LastDownloadedSspST = dtServerDate
                End If
            End If
        End If

        Return strError
    End Function

    ''' <summary>
    ''' Copies the SSP to a unique server temp file and hands it, with the project id, to
    ''' ProcessExistingSsp. The temp copy is deleted only after processing succeeds; an earlier
    ''' error return leaves it in the Temp folder. Returns an error string, empty on success.
    ''' </summary>
    Public Function UploadExistingSsp(ByVal strSspPath As String, ByVal intProjectId As Integer) As String
        Dim strError As String = String.Empty
        Dim strTempFile As String = GetTempFilePath()
        strError = SwFile.FileCopy(strSspPath, strTempFile, True)
        If strError <> String.Empty Then Return strError

        strError = VeltaLiaServerSynch.ProcessExistingSsp(strTempFile, intProjectId)
        If strError <> String.Empty Then Return strError

        ' The delete result is not assigned to strError, so a temp file that cannot be removed
        ' does not turn a successful upload into a failure.
        SwFile.FileDelete(strTempFile, False)
        Return strError
    End Function

    ''' <summary>
    ''' Runs the CheckInProject stored procedure with the project id and the user id. The user id is
    ''' wrapped in quotes, so it reaches the procedure as a string literal. Only a database error,
    ''' if any, is returned.
    ''' </summary>
    Public Function CheckInProject(ByVal qtProject As VeltaLiaProject, ByVal intUserId As Integer) As String
        Dim strError As String = String.Empty
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        Dim strSql As String = "Execute CheckInProject " & qtProject.ProjectID & " ,'" & intUserId & "'"
        cnDb.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then
            'Do nothing
        Else
            'Do nothing
        End If
        Return strError
    End Function

    ''' <summary>
    ''' Runs CheckOutProject with the project id, the quoted user id and the computer name quoted by
    ''' StrSql. The procedure's scalar result is read as text with an empty default. Any non-empty
    ''' value is returned as the error, so the caller treats it as a failure; an empty value or no
    ''' row means success.
    ''' </summary>
    Public Function CheckOutProject(ByVal qtProject As VeltaLiaProject, ByVal intUserId As Integer, ByVal strComputerName As String) As String
        Dim strError As String = String.Empty
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        Dim strSqlText As String = "Execute CheckOutProject " & qtProject.ProjectID & " ,'" & intUserId & "', " & StrSql(strComputerName)
        Dim strCheckedOutBy As String = cnDb.ExecuteScalarString(strSqlText, strError, "")
        If strError <> String.Empty Then
            'Do nothing
        Else
            If strCheckedOutBy <> String.Empty Then
                strError = strCheckedOutBy
            Else
                'Do nothing
            End If
        End If
        Return strError
    End Function

    ''' <summary>
    ''' Closes one open checkout of the project with direct SQL rather than a procedure. The first
    ''' row with IsCheckedOut = 1 gets IsCheckedOut 0, the database time as CheckInDate and a log
    ''' message naming the current user. With several open rows, TOP 1 without ORDER BY picks one of
    ''' them. With none, the scalar default 0 becomes the id, so the update only touches a row whose
    ''' CheckoutId is 0.
    ''' </summary>
    Public Function UndoCheckout(ByVal qtProject As VeltaLiaProject, ByVal intUserId As Integer) As String
        Dim strError As String = String.Empty
        Dim strSqlText As String = "SELECT TOP 1 CheckoutId FROM VeltaLiaProjectCheckOutHistory WHERE ProjectId =" _
            & qtProject.ProjectID & " AND IsCheckedOut = 1"
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        Dim intCheckoutId As Integer = cnDb.ExecuteScalarInteger(strSqlText, strError, 0)
        If strError <> String.Empty Then
            'Do nothing
        Else
            Dim strLogMessage As String = "The checkout was undone by " & VeltaLiaGlobals.Current.CurrentUser.GetDisplayName()
            strSqlText = "UPDATE VeltaLiaProjectCheckOutHistory SET IsCheckedOut = 0, " _
                & "CheckInDate = GetDate(), LogMessage = " & StrSql(strLogMessage) & " WHERE CheckoutId = " & intCheckoutId
            cnDb.ExecuteNonQuery(strSqlText, strError)
            If strError <> String.Empty Then Return strError
        End If
        Return strError
    End Function

    ''' <summary>
    ''' Runs OverrideCheckout with the same argument layout as CheckOutProject. Unlike there, a
    ''' non-empty scalar from the procedure is not turned into an error; only a database error
    ''' reaches the caller.
    ''' </summary>
    Public Function OverrideCheckout(ByVal qtProject As VeltaLiaProject, ByVal intUserId As Integer) As String
        Dim strError As String = String.Empty
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        Dim strSql As String = "Execute OverrideCheckout " & qtProject.ProjectID & " ,'" & intUserId & "'"
        Dim strCheckedOutBy As String = cnDb.ExecuteScalarString(strSql, strError, "")
        If strError <> String.Empty Then
            'Do nothing
        Else
            If strCheckedOutBy <> String.Empty Then
            Else
                'Do nothing
            End If
        End If
        Return strError
    End Function

    ''' <summary>
    ''' The steps run in a fixed order, and a failure stops the rest: the DeleteProject procedure,
    ''' then lookup and recursive removal of the project folder, then a 'Delete' history row, then
    ''' removal of the project's group associations. For example, a failed folder delete leaves the
    ''' database records already gone while the files and group links remain and no history row is
    ''' written.
    ''' </summary>
    Public Function DeleteProject(ByVal qtProject As VeltaLiaProject) As String
        'Delete the database record.  The sql code will in turn delete any 
        'server nodes, files, notes etc.. in the database.
        Dim strError As String = String.Empty
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        Dim strSql As String = "Execute DeleteProject " & qtProject.ProjectID
        cnDb.ExecuteNonQuery(strSql, strError)
        ' Only this first failure gets a prefix; later failures return the raw message from the
        ' failing call.
        If strError <> String.Empty Then
            strError = "Unable to delete project from database: " & strError
        Else

            'Get the proect folder for the project
            Dim strProjectFolder As String = VeltaLiaServerSynch.GetProjectFolder(qtProject.ProjectID, strError)
            If strError <> String.Empty Then
                Return strError
            Else
                'Delete the project folder.  Deleting the folder delets all files in it.  The
                '_n~ folder format makes sure we don't lose files here and there.
                strError = SwDirectory.DirectoryDelete(strProjectFolder, True)
                If strError <> String.Empty Then
                    Return strError
                Else
                    'Record as a project view history record
                    cnDb.ExecuteNonQuery("INSERT INTO VeltaliaProjectViewHistory VALUES(" & qtProject.ProjectID & "," _
                    & VeltaLiaGlobals.Current.CurrentUser.UserId.Value & ",GetDate(), 'Delete')", strError)
                    If strError <> String.Empty Then Return strError

                    ' Group associations are removed last and with direct SQL, so they remain if
                    ' any earlier step fails.
                    strSql = "DELETE FROM VeltaLiaProjectGroupAssociations WHERE ProjectId = " & qtProject.ProjectID
                    cnDb.ExecuteNonQuery(strSql, strError)
                    If strError <> String.Empty Then Return strError
                End If
            End If
        End If
        Return strError
    End Function

    Public Function CalculateServerProjectsFileSize(ByRef strError As String) As VeltaLiaServerProjectFileSizeList
        ' Passes the mapped network project path to GetProjectsFileSize and returns its list;
        ' errors come back through strError.
        Return VeltaLiaServerProjectFileSizeList.GetProjectsFileSize(VeltaLiaGlobals.Current.MappedNetworkProjectPath, strError)
    End Function

    ''' <summary>
    ''' Writes one VeltaLiaTransactions row per transfer with the user, the type text, the start and
    ''' end times, the file count and the total size. A transfer of zero bytes writes nothing and
    ''' returns an empty string, so an empty sync leaves no record. Every value except the last is
    ''' passed with False as second argument and the size with True, the same pattern the other
    ''' VALUES lists in this class use for their final value before the closing parenthesis.
    ''' </summary>
    Public Function LogFileTransfer(ByVal intUserId As Integer, _
                                    ByVal strTransferType As String, _
                                    ByVal dtStart As DateTime, _
                                    ByVal dtEnd As DateTime, _
                                    ByVal intFileCount As Integer, _
                                    ByVal lngFileSize As Long) As String
        Dim strError As String = String.Empty

        If lngFileSize <> 0 Then
            Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
            Dim strSql As String = "INSERT INTO VeltaLiaTransactions " _
                & "(UserId, TransactionType, StartTime, EndTime, FileCount, FileSize) " _
                & "VALUES (" & StrSqlParam(intUserId, False) & StrSqlParam(strTransferType, False) _
                & StrSqlParam(dtStart, False, False) & StrSqlParam(dtEnd, False, False) _
                & StrSqlParam(intFileCount, False) & StrSqlParam(CDbl(lngFileSize), True) & ")"
            cnDb.ExecuteNonQuery(strSql, strError)
        End If

        Return strError
    End Function

    '===============================================================================
    '= Represents a File Synchronization workflow                                  =
    '===============================================================================

    'Functions
    '----------
    Public Function GetServerNodeFileList(ByVal intNodeId As Integer, _
                                          ByVal intProjectId As Integer, _
                                          ByRef strError As String) As VeltaLiaServerFileList
        ' Returns the node's files as VeltaLiaServerFileNode objects. They come from the cached
        ' project-wide FilesDataView or, when no cache is set, from a query on node and project.
        ' On a query error, strError is set and the empty list is returned.
        Dim qtFileList As New VeltaLiaServerFileList
        Dim dvData As DataView = Nothing

        If FilesDataView Is Nothing Then
            Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
            Dim strSql As String = "SELECT * FROM VeltaLiaFiles Where NodeId = " & intNodeId & " AND ProjectId=" & intProjectId
            Dim dtData As DataTable = cnDb.ExecuteDataTable(strSql, "VeltaLiaFile", strError)
            If strError <> String.Empty Then
                Return qtFileList
            End If
            dvData = New DataView(dtData)
        Else
            dvData = FilesDataView
            ' The cached view was loaded for one project by InitializeDownloadSyncronization, so
            ' only NodeId is filtered and intProjectId is not used in this branch; the cache must
            ' belong to the same project. Setting RowFilter changes the shared view, and each call
            ' replaces the previous filter.
            dvData.RowFilter = "NodeId = " & intNodeId
        End If

        For Each drData As DataRowView In dvData
            Dim qtFile As New VeltaLiaServerFileNode
            qtFile.LoadFromDataRow(drData.Row)
            '==================================================================================================
            '= This code was put in because of a problem with the "UploadFile from a different computer a      =
            '= second time" when the size of the file has been returned as a 0 and/or the LastModifiedDate    =
            '= is an empty date. Usually, we won't do such a check because of the performance impact, but in  =
            '= this case, we do want to make sure of those values.                                            =
            '==================================================================================================
            If qtFile.Status.Value <> VeltaLiaServerFileStatus.Deleted AndAlso (qtFile.FileSize.Value = 0 OrElse SwDate.IsEmptyDate(qtFile.LastModifiedDate.Value)) Then
                Dim strFilePath As String = qtFile.GetFilePath
                ' CInt raises an OverflowException for a file larger than Integer.MaxValue bytes,
                ' about 2 GB.
                qtFile.FileSize.Value = CInt(SwFile.FileSize(strFilePath))
                qtFile.LastModifiedDate.Value = SwFile.FileGetLastWriteTime(strFilePath)
            End If
            qtFileList.Add(qtFile)
        Next
        Return qtFileList
    End Function

    ''' <summary>
    ''' Copies the current server copy of a file to strFileDestination, overwriting it and reporting
    ''' progress through callback. A path lookup error or a missing server file is returned without
    ''' copying.
    ''' </summary>
    Public Function DownloadFile(ByVal qtServerFile As VeltaLiaServerFileNode, _
                                 ByVal strFileDestination As String, _
                                 ByVal callback As SwFile.FileSaveCallback) As String
        Dim strError As String = String.Empty
        Dim strFileFP As String = qtServerFile.GetFilePath(strError)
        If strError <> String.Empty Then
            'Do nothing
        ElseIf Not SwFile.FileExists(strFileFP) Then
            strError = "The file cannot be found on the server."
        Else
            strError = SwFile.FileCopyWithCallback(strFileFP, strFileDestination, True, callback, 33536)
            If strError <> String.Empty Then Return strError
            ' The destination's read-only flag is cleared so the local file can be edited; this
            ' runs only when the copy succeeded.
            SwFile.FileSetReadOnly(strFileDestination, False)
        End If
        Return strError
    End Function

    ''' <summary>
    ''' Sends Description and ExtendedProperties only when PropertiesChanged is set; with no change
    ''' it returns an empty string without touching the database. The flag is cleared only after a
    ''' successful update, so a failed write is sent again on the next call. PropertiesLastUpdated
    ''' comes from the server clock.
    ''' </summary>
    Public Function UpdateFileProperties(ByVal qtFile As VeltaLiaFileNode) As String
        Dim strError As String = String.Empty

        If qtFile.PropertiesChanged.Value Then
            Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
            Dim strSql As String = "UPDATE VeltaLiaFiles SET Description = " & qtFile.Description.ToSqlString _
                & ", ExtendedProperties =" & qtFile.ExtendedProperties.ToSqlString _
                & ", PropertiesLastUpdated = GetDate() WHERE FileId =" & qtFile.FileId.Value
            cnDb.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then Return strError

            qtFile.PropertiesChanged.Value = False
        End If
        Return strError
    End Function

    ''' <summary>
    ''' Dispatches by change status: NewFile goes to AddNewFile, Modified to UploadExistingFile and
    ''' Deleted to DeleteFile. Any other status does nothing and returns an empty string. The chosen
    ''' path can set strConflictMessage even when the returned error is empty.
    ''' </summary>
    Public Function UploadFile(ByVal qtFile As VeltaLiaFileNode, _
                               ByVal intNodeId As Integer, ByVal intProjectId As Integer, _
                               ByVal qtFileChangeStatus As VeltaLiaFileChangeStatus, _
                               ByRef strConflictMessage As String, _
                               ByVal callback As SwFile.FileSaveCallback) As String

        Dim strError As String = String.Empty

        Select Case qtFileChangeStatus
            Case VeltaLiaFileChangeStatus.NewFile
                strError = AddNewFile(qtFile, intNodeId, intProjectId, strConflictMessage, callback)
            Case VeltaLiaFileChangeStatus.Modified
                strError = UploadExistingFile(qtFile, strConflictMessage, callback)
            Case VeltaLiaFileChangeStatus.Deleted
                strError = DeleteFile(qtFile, strConflictMessage)
            Case Else
                'Do nothing
        End Select
        Return strError
    End Function

    ''' <summary>
    ''' Adds a file that is new locally. A lookup by node, project and file name picks the path.
    ''' With no row, the file is copied into the node folder and the AddNewFile procedure creates
    ''' the record. With a row already present, the server copy is either accepted as identical or
    ''' replaced. Both paths end by storing the file id and one server timestamp in both local
    ''' stamps, and then writing the local size and date into the row.
    ''' </summary>
    Private Function AddNewFile(ByVal qtFile As VeltaLiaFileNode, _
                                ByVal intNodeId As Integer, ByVal intProjectId As Integer, _
                                ByRef strConflictMessage As String, _
                                ByVal callback As SwFile.FileSaveCallback) As String

        Dim strError As String = String.Empty
        Dim strFromFP As String = qtFile.FileFullPath
        Dim strFileName As String = SwFile.FileSpecFileName(strFromFP)
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        Dim strSqlText As String = "SELECT FileId FROM VeltaLiaFiles WHERE NodeId = " & intNodeId _
            & " AND ProjectId = " & intProjectId & " AND FileName = " & StrSql(strFileName)
        ' A missing row and a lookup with no result both give the default 0, which selects the
        ' new-record path.
        Dim intFileId As Integer = cnDb.ExecuteScalarInteger(strSqlText, strError, 0)
        Dim dtLastUpdated As DateTime
        If strError <> String.Empty Then
            'Do nothing
        Else
            If intFileId = 0 Then
                ' The bytes are copied before the record is created, so a copy failure leaves no
                ' row without a file.
                strError = CopyNewFileToServer(qtFile.FileFullPath, intNodeId, intProjectId, strConflictMessage, callback)
                If strError <> String.Empty Then Return strError

                'Update the database
                Dim drFile As DataRow = _
                    ExecuteAddNewFile(cnDb, intNodeId, intProjectId, qtFile.Name.Value, _
                    VeltaLiaGlobals.Current.CurrentUser.UserId.Value, qtFile.IsVersioned.Value, _
                    qtFile.Description.Value, qtFile.ExtendedProperties.ToString, strError)
                If strError <> String.Empty Then Return strError

                'Set the file id in the QT file, and the last updated date
                intFileId = SwDataRow.GetIntegerValue(drFile, "FileId", 0, 0)
                ' The server decides both FileId and LastUpdated; they are read from the row the
                ' procedure returns.
                dtLastUpdated = SwDataRow.GetDateValue(drFile, "LastUpdated")
            Else
                'In this situation, the node is in both Practice and the Professional, but thet
                'file is in the Professional only.  This is a special situation that is handled
                'like a field synchronization.
                Dim qtServerFile As VeltaLiaServerFileNode = VeltaLiaServerSynch.GetServerFile(intFileId)
                ' The server copy counts as the same file when the sizes match, the modification
                ' dates compare equal at whole-second precision, and the record is not marked
                ' Deleted. Example: 10:15:30.4 and 10:15:30.2 both round to 10:15:30 and match,
                ' while 10:15:30.4 and 10:15:30.6 round to :30 and :31 and do not.
                If qtServerFile.FileSize.Value = qtFile.GetFileSize() _
                AndAlso SwDate.CompareRoundedToNearestSecond(qtServerFile.LastModifiedDate.Value, qtFile.GetFileLastModifiedDate()) = 0 _
                AndAlso qtServerFile.Status.Value <> VeltaLiaServerFileStatus.Deleted Then
                    ' Nothing is copied; the local stamps take the server's existing ServerFileST.
                    dtLastUpdated = qtServerFile.ServerFileST.Value
                Else
                    ' The current server copy is moved into the versioned folder before it is
                    ' overwritten below.
                    strError = qtServerFile.MoveToVersionedFolder(False)
                    If strError <> String.Empty Then
                        Return strError
                    End If

                    'We know the file is not checked out, otherwise an empty record would not have been created.
                    Dim strNodeFP As String = qtServerFile.GetParentNodeFolder(True, True, strError)
                    If strError <> String.Empty Then
                        strError = "Unable to access the item's folder on the server: " & strError
                        Return strError
                    Else
                        ' The node folder is concatenated directly with the name, so
                        ' GetParentNodeFolder is expected to end with a separator; the copy
                        ' overwrites any file of that name.
                        Dim strServerFP As String = strNodeFP & strFileName
                        strError = SwFile.FileCopyWithCallback(strFromFP, strServerFP, True, callback, 33536)
                        If strError <> String.Empty Then Return strError

                        ' The empty message makes ExecuteUpdateFile leave out the message
                        ' argument; the returned date becomes both local stamps.
                        dtLastUpdated = ExecuteUpdateFile(cnDb, intFileId, strFileName, VeltaLiaGlobals.Current.CurrentUser.UserId.Value, "Normal", "", strError)
                        If strError <> String.Empty Then
                            strError = "Unable to update the database record for file '" & strFileName & "' :" & strError
                            Return strError
                        End If
                    End If
                End If
            End If

            ' These assignments run for all three paths once no error has returned, which is why
            ' dtLastUpdated is assigned in every branch above.
            qtFile.FileId.Value = intFileId
            qtFile.LocalFileST.Value = dtLastUpdated
            qtFile.ServerFileST.Value = dtLastUpdated
            ' Clearing the flag stops a later UpdateFileProperties call from sending the
            ' description again; in the new-record path it was already passed to AddNewFile.
            qtFile.PropertiesChanged.Value = False
            ' UpdateFileInfo updates the row by FileId, so it depends on the id set just above.
            strError = UpdateFileInfo(qtFile)
            If strError <> String.Empty Then Return strError
        End If
        Return strError
    End Function

    ''' <summary>
    ''' Copies a local file into the node's server folder and renames it only when a file of the
    ''' same name is already there. Returns an error string with the source, destination or item
    ''' name prepended for context.
    ''' </summary>
    Private Function CopyNewFileToServer(ByVal strFileFP As String, ByVal intNodeId As Integer, ByVal intProjectId As Integer, ByRef strConflictMessage As String, ByVal callback As SwFile.FileSaveCallback) As String
        Dim strError As String = String.Empty
        Dim strFileName As String = SwFile.FileSpecFileName(strFileFP)
        Dim strNodeFP As String = VeltaLiaServerSynch.GetNodeFolder(intNodeId, intProjectId, True, True, strError)
        Dim strServerFP As String

        If strError <> String.Empty Then
            strError = "Unable to find the server folder for the item '" & strFileName & "' :" & strError
        Else
            'Ensure the file is not renamed, unless there would be duplicates
            strServerFP = strNodeFP & strFileName
            ' Example: if Plan.docx exists, GetUniqueFileName tries Plan (Duplicate Name 1).docx,
            ' then Plan (Duplicate Name 2).docx, and so on; the conflict message goes back through
            ' the ByRef argument.
            If SwFile.FileExists(strServerFP) Then
                strServerFP = GetUniqueFileName(strFileName, strNodeFP)
                strConflictMessage = "A file with the same name already exists. " _
                    & "Renamed to '" & strFileName & "'"
            End If

            'Copy the file to the server node folder
            SwFile.FileSetReadOnly(strFileFP, False)
            ' Overwrite is False because the target path was just checked or made unique.
            strError = SwFile.FileCopyWithCallback(strFileFP, strServerFP, False, callback, 33536)
            If strError <> String.Empty Then
                strError = "Unable to copy file " & strFileFP & " to " & strServerFP & " :" & strError
            Else
                'Set the file read only in the server folder
                SwFile.FileSetReadOnly(strServerFP, False)
            End If
        End If
        Return strError
    End Function

    ''' <summary>
    ''' Builds the AddNewFile call from node, project, file name, user, the status 'Normal', the
    ''' versioned flag, description and extended properties, and returns the row the procedure
    ''' selects. The user id follows the file name with no separator of its own, so the code relies
    ''' on StrSqlParam with False ending its value with a comma. The Boolean is concatenated as its
    ''' text, True or False.
    ''' </summary>
    Private Function ExecuteAddNewFile(ByVal conn As SwDbConnection, ByVal intNodeId As Integer, _
                                       ByVal intProjectId As Integer, ByVal strFileName As String, _
                                       ByVal intUserId As Integer, ByVal boolVersioned As Boolean, _
                                       ByVal strDescription As String, _
                                       ByVal strExtendedProperties As String, _
                                       ByRef strError As String) As DataRow
        Dim strSql As String = "Execute AddNewFile " & intNodeId & "," & intProjectId _
            & ", " & StrSqlParam(strFileName, False) & intUserId _
            & " , 'Normal'," & boolVersioned & "," & StrSqlParam(strDescription, False) _
            & StrSqlParam(strExtendedProperties, True)
        Dim drFile As DataRow = conn.ExecuteDataRow(strSql, "VeltaLiaFile", strError)

        If strError <> String.Empty Then
            strError = "Unable to add file record to database: " & strError
        Else
            'Do nothing
        End If
        Return drFile
    End Function

    ''' <summary>
    ''' Calls the UpdateFile procedure and returns the date it selects, or DateTime.MinValue when
    ''' there is none. The message argument is added only when it is non-empty, so the procedure
    ''' receives four or five arguments depending on the caller.
    ''' </summary>
    Private Function ExecuteUpdateFile(ByVal conn As SwDbConnection, _
                                       ByVal intFileId As Integer, _
                                       ByVal strFileName As String, _
                                       ByVal intUpdatedBy As Integer, _
                                       ByVal strStatus As String, _
                                       ByVal strMessage As String, _
                                       ByRef strError As String) As DateTime
        Dim strSqlText As String = "Execute UpdateFile " & intFileId & ", " & StrSql(strFileName) _
            & "," & intUpdatedBy & "," & StrSql(strStatus)
        If strMessage <> String.Empty Then
            strSqlText &= "," & StrSql(strMessage)
        End If
        Return conn.ExecuteScalarDate(strSqlText, strError, DateTime.MinValue)
    End Function

    ''' <summary>
    ''' Stores the current size and last-write date of the local file in the row identified by
    ''' FileId, so the row describes the exact bytes just uploaded. The caller must have set FileId
    ''' first.
    ''' </summary>
    Private Function UpdateFileInfo(ByVal qtFile As VeltaLiaFileNode) As String
        Dim strError As String = String.Empty
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection()
        Dim strSql As String = "Update VeltaLiaFiles Set FileSize = " & qtFile.GetFileSize() _
            & ", LastModifiedDate = " & StrSqlDate(qtFile.GetFileLastModifiedDate(), False) _
            & " WHERE FileId = " & qtFile.FileId.Value
        cnDb.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then
            strError = "Unable to update file: " & strError
        Else
            'Do nothing
        End If
        Return strError
    End Function

    ''' <summary>
    ''' Uploads a locally modified file over its server copy. If the server copy changed too and
    ''' conflicts are not ignored, the upload still wins, but a conflict status and message are
    ''' recorded on the replaced version and a notice is returned to the user. The previous server
    ''' copy is moved to the versioned folder, the local file is copied in (possibly under a new
    ''' name), and the row is updated. Then the local node's version number and stamps are advanced
    ''' to match.
    ''' </summary>
    Private Function UploadExistingFile(ByVal qtFile As VeltaLiaFileNode, _
                                        ByRef strConflictMessage As String, _
                                        ByVal callback As SwFile.FileSaveCallback) As String

        Dim strError As String = String.Empty
        Dim qtServerFile As VeltaLiaServerFileNode = VeltaLiaServerSynch.GetServerFile(qtFile.FileId.Value, strError)
        If strError <> String.Empty Then
            'Do nothing
        Else
            Dim svsChangeStatus As VeltaLiaServerFileChangeStatus = qtServerFile.GetFileChangeStatus(qtFile)
            ' A conflict exists whenever GetFileChangeStatus reports anything other than NoChange,
            ' deletion included, unless the file's IgnoreConflicts is set.
            Dim boolVersioned As Boolean = svsChangeStatus <> VeltaLiaServerFileChangeStatus.NoChange AndAlso Not qtFile.IgnoreConflicts.Value
            ' A server copy already marked Deleted is not moved; for the others, the conflict flag
            ' is passed to the move.
            If svsChangeStatus <> VeltaLiaServerFileChangeStatus.Deleted Then
                strError = qtServerFile.MoveToVersionedFolder(boolVersioned)
                If strError <> String.Empty Then
                    strError = "Unable to version file " & qtServerFile.FileName.Value & ": " & strError
                    Return strError
                End If
            End If

            If boolVersioned Then
                'Set a conflict message that two checkouts where done on the same file.
                'In the future we will allow users to mark the file resolved after manually
                'merging.
                Dim strStatus As String = String.Empty
                Dim strMessage As String = String.Empty
                If svsChangeStatus = VeltaLiaServerFileChangeStatus.Deleted Then
                    strStatus = "DeleteConflict"
                    ' + binds tighter than &, so a server at version 4 gives 'Version 5', the
                    ' number the upload is about to create.
                    strMessage = "This file was deleted, but a changed version was restored with Version " _
                        & qtServerFile.VersionNumber.Value + 1
                Else
                    strStatus = "ModifiedConflict"
                    strMessage = "This file was changed, but another changed version (Version " _
                        & qtServerFile.VersionNumber.Value + 1 & ") has superseded these changes."
                End If
                ' The other version's time is the server file's last-write time; if none can be
                ' read, for example because the copy was moved above, ServerFileST is used
                ' instead.
                Dim dtOtherDt As DateTime = SwFile.FileGetLastWriteTime(qtServerFile.GetFilePath)
                If SwDate.IsEmptyDate(dtOtherDt) Then
                    dtOtherDt = qtServerFile.ServerFileST.Value
                End If
                strConflictMessage = "Your changed version has become the current version.  " _
                    & "The other version (" & dtOtherDt.ToString(SwDate.DateTimeFormat) _
                    & ") can still be accessed as a Previous Version of the file."
                ' The conflict is recorded against the server's current version number, before the
                ' upload creates the next one.
                strError = SetFileConflictMessage(qtServerFile.FileId.Value, qtServerFile.VersionNumber.Value, strStatus, strMessage)
                If strError <> String.Empty Then
                    strError = "Unable to add conflict message to file " & qtServerFile.FileName.Value & ": " & strError
                    Return strError
                End If
            End If

            ' Any rename notice is appended to strConflictMessage after a CRLF when a version
            ' conflict notice is already there.
            Dim strServerFP As String = GetServerFilePath(qtFile, qtServerFile, strConflictMessage, strError)
            If strError <> String.Empty Then
                'Do nothing
            Else
                SwFile.FileSetReadOnly(qtFile.FileFullPath, False)
                ' Overwrite is True: when the names are equal, this replaces the server file in
                ' place.
                strError = SwFile.FileCopyWithCallback(qtFile.FileFullPath, strServerFP, True, callback, 33536)
                If strError <> String.Empty Then
                    strError = "Unable to copy the file to the server: " & strError
                Else
                    Dim dtLastUpdated As DateTime = ExecuteUpdateFile(VeltaLiaDatabase.GetConnection, _
                        qtFile.FileId.Value, qtFile.Name.Value, VeltaLiaGlobals.Current.CurrentUser.UserId.Value, "Normal", "", strError)
                    If strError <> String.Empty Then
                        strError = "Unable to update the database record for file " & qtFile.Name.Value & " :" & strError
                    Else
                        ' Size and date are written before the properties. The local version
                        ' number and stamps change only after all three database steps succeed.
                        strError = UpdateFileInfo(qtFile)
                        If strError <> String.Empty Then Return strError
                        strError = UpdateFileProperties(qtFile)
                        If strError <> String.Empty Then Return strError
                        'Update the QtFile's version number and dates for consistency
                        qtFile.VersionNumber.Value += 1
                        ' Both stamps take the date UpdateFile returned, so the local node and the
                        ' server share one baseline.
                        qtFile.LocalFileST.Value = dtLastUpdated
                        qtFile.ServerFileST.Value = dtLastUpdated
                    End If
                End If
            End If
        End If
        Return strError
    End Function

    ''' <summary>
    ''' Returns where the uploaded file should go. With an unchanged name, it is the existing path
    ''' in the server node folder. With a local rename, GetUniqueFileName supplies a free path, so
    ''' another file already holding the new name is not overwritten. On a folder error, strError
    ''' gets a prefix and an empty string is returned.
    ''' </summary>
    Private Function GetServerFilePath(ByVal qtFile As VeltaLiaFileNode, ByVal qtServerFile As VeltaLiaServerFileNode, ByRef strConflictMessage As String, ByRef strError As String) As String
        Dim strNodeServerPath As String = qtServerFile.GetParentNodeFolder(True, True, strError)
        If strError <> String.Empty Then
            strError = "Unable to access the item's folder on the server: " & strError
            Return String.Empty
        End If

        Dim strServerFP As String = strNodeServerPath & qtFile.Name.Value
        If qtFile.Name.Value <> qtServerFile.FileName.Value Then
            Dim boolNameConflict As Boolean = False
            ' boolNameConflict starts False here because GetUniqueFileName only ever sets it to
            ' True. If the new name is free, the plain path comes back and no notice is added.
            strServerFP = GetUniqueFileName(qtFile.Name.Value, strNodeServerPath, boolNameConflict)
            If boolNameConflict Then
                If strConflictMessage <> String.Empty Then
                    strConflictMessage &= vbCr & vbLf
                Else
                    strConflictMessage = ""
                End If
                strConflictMessage &= "A file with the same name already exists.  " _
                    & "This file has been renamed to '" & qtFile.Name.Value & "'"
            End If
        End If
        Return strServerFP
    End Function

    ''' <summary>
    ''' Returns a path in strNodeServerPath that no file occupies, keeping the original name when it
    ''' is free. Each clash inserts ' (Duplicate Name n)' before the extension, with n counting from
    ''' 1: Report.xlsx, then Report (Duplicate Name 1).xlsx, then Report (Duplicate Name 2).xlsx.
    ''' The path is built by plain concatenation, so strNodeServerPath must end with a separator.
    ''' </summary>
    Private Function GetUniqueFileName(ByVal strFileName As String, ByVal strNodeServerPath As String, Optional ByRef boolNameConflict As Boolean = False) As String
        Dim strDupFileName As String = String.Empty
        Dim strServerFP As String = strNodeServerPath & strFileName
        Dim strFilePrefix As String = SwFile.FileSpecFilePrefix(strFileName)
        Dim strFileExt As String = SwFile.FileSpecFileExt(strFileName)
        Dim intIndex As Integer = 1

        Do While SwFile.FileExists(strServerFP)
            strDupFileName = strFilePrefix & " (Duplicate Name " & intIndex & ")." & strFileExt
            strServerFP = strNodeServerPath & strDupFileName
            intIndex += 1
            ' The flag is set only when at least one clash occurred and is never reset, so callers
            ' pass it in as False.
            boolNameConflict = True
        Loop
        Return strServerFP
    End Function

    ''' <summary>
    ''' A missing server record returns no error. A server copy that is unchanged or modified gets
    ''' its record marked Deleted and is moved to the versioned folder. If it was modified and
    ''' conflicts are not ignored, a DeleteConflict is also recorded before that move. A copy the
    ''' server deleted already only gives the file its stamps.
    ''' </summary>
    Private Function DeleteFile(ByVal qtFile As VeltaLiaFileNode, ByRef strConflictMessage As String) As String
        Dim strError As String = String.Empty
        ' This overload takes no error argument; a Nothing result counts as no server record and
        ' returns an empty error.
        Dim qtServerFile As VeltaLiaServerFileNode = VeltaLiaServerSynch.GetServerFile(qtFile.FileId.Value)
        If qtServerFile Is Nothing Then
            'Do nothing
        Else
            Dim svsChangeStatus As VeltaLiaServerFileChangeStatus = qtServerFile.GetFileChangeStatus(qtFile)
            Select Case svsChangeStatus
                Case VeltaLiaServerFileChangeStatus.NoChange, VeltaLiaServerFileChangeStatus.Modified
                    ' Setting the in-memory status first lets Status.Description supply the status
                    ' text for UpdateFileStatus.
                    qtServerFile.Status.Value = VeltaLiaServerFileStatus.Deleted
                    Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
                    Dim strSqlText As String = "Execute UpdateFileStatus " & qtFile.FileId.Value & ", " _
                        & StrSql(qtServerFile.Status.Description) & "," & VeltaLiaGlobals.Current.CurrentUser.UserId.Value
                    ' The date the procedure returns becomes both local stamps, recording the
                    ' delete as the new baseline.
                    Dim dtUpdatedDateTime As DateTime = cnDb.ExecuteScalarDate(strSqlText, strError, DateTime.MinValue)
                    If strError <> String.Empty Then
                        'Do nothing
                    Else
                        'Updated the qt file's dates for consistency
                        qtFile.LocalFileST.Value = dtUpdatedDateTime
                        qtFile.ServerFileST.Value = dtUpdatedDateTime

                        If svsChangeStatus = VeltaLiaServerFileChangeStatus.Modified AndAlso Not qtFile.IgnoreConflicts.Value Then
                            strError = SetFileConflictMessage(qtFile.FileId.Value, qtServerFile.VersionNumber.Value, "DeleteConflict", _
                                "The modifications done to this file are being deleted by " & VeltaLiaGlobals.Current.CurrentUser.GetDisplayName)
                            ' The notice to the user is set before the conflict write is checked,
                            ' so it is returned even if recording the conflict fails.
                            strConflictMessage = "The file is being deleted, even though a newer version exists."
                            If strError <> String.Empty Then
                                strError = "Unable to add a version conflict message to file " & qtFile.Name.Value & " :" & strError
                                ' Exit Select skips the move below, so the record stays Deleted
                                ' while the file stays in the node folder.
                                Exit Select
                            End If
                        End If
                        strError = qtServerFile.MoveToVersionedFolder(False)
                        If strError <> String.Empty Then
                            strError = "Unable to version file " & qtServerFile.FileName.Value & " :" & strError
                        Else
                            'Do nothing
                        End If
                    End If
                Case VeltaLiaServerFileChangeStatus.Deleted
                    ' The server already deleted it, so nothing is written; the local stamps adopt
                    ' the server's stamp.
                    qtFile.LocalFileST.Value = qtServerFile.ServerFileST.Value
                    qtFile.ServerFileST.Value = qtServerFile.ServerFileST.Value
            End Select
        End If
        Return strError
    End Function

    ''' <summary>
    ''' Records a conflict status and message on one version of a file through the
    ''' SetFileConflictMessage procedure. Both texts pass through StrSql before concatenation, and
    ''' the ids are inserted as bare numbers. Returns the database error or an empty string.
    ''' </summary>
    Private Function SetFileConflictMessage(ByVal intFileId As Integer, ByVal intVersionId As Integer, _
                                            ByVal strStatus As String, ByVal strMessage As String) As String
        Dim strError As String = String.Empty

        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        strStatus = StrSql(strStatus)
        strMessage = StrSql(strMessage)
        Dim strSqlText As String = "Execute SetFileConflictMessage " & intFileId & "," & intVersionId _
            & "," & strStatus & "," & strMessage
        cnDb.ExecuteNonQuery(strSqlText, strError)

        If strError <> String.Empty Then
            'Do nothing
        Else
            'Do nothing
        End If
        Return strError
    End Function

    '======================================
    '= Downloading items syncronization   =
    '======================================
    Private mvarFilesDataView As DataView
    Private mvarEmailsDataView As DataView
    Private mvarTasksDataView As DataView

    ''' <summary>
    ''' Filled for one whole project by InitializeDownloadSyncronization and emptied by
    ''' CleanDownloadSyncronization. While it is set, GetServerNodeFileList reads from it and
    ''' rewrites its RowFilter; the email and task views below play the same role for their getters.
    ''' </summary>
    Protected Property FilesDataView() As DataView
        Get
            Return mvarFilesDataView
        End Get
        Set(ByVal value As DataView)
            mvarFilesDataView = value
        End Set
    End Property

    Protected Property EmailsDataView() As DataView
        Get
            Return mvarEmailsDataView
        End Get
        Set(ByVal value As DataView)
            mvarEmailsDataView = value
        End Set
    End Property

    Protected Property TasksDataView() As DataView
        Get
            Return mvarTasksDataView
        End Get
        Set(ByVal value As DataView)
            mvarTasksDataView = value
        End Set
    End Property

    ''' <summary>
    ''' Sets all three caches to Nothing so the list getters go back to per-node queries; it has no
    ''' failure path and returns an empty string.
    ''' </summary>
    Public Function CleanDownloadSyncronization() As String
        Dim strError As String = String.Empty
        FilesDataView = Nothing
        EmailsDataView = Nothing
        TasksDataView = Nothing
        Return strError
    End Function

    ''' <summary>
    ''' Loads every file, email and task row of the project, in that order and with one query each,
    ''' so a whole download sync can list nodes without one query per node. Each view is set only
    ''' after its own query succeeds, and the first failure stops the rest. For example, a failed
    ''' email query leaves FilesDataView new but EmailsDataView and TasksDataView as they were
    ''' before.
    ''' </summary>
    Public Function InitializeDownloadSyncronization(ByVal intProjectId As Integer) As String
        Dim strError As String = String.Empty
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        Dim strSql As String = "SELECT * FROM VeltaLiaFiles WHERE ProjectId = " & intProjectId
        Dim dtData As DataTable = cnDb.ExecuteDataTable(strSql, "VeltaLiaFiles", strError)
        If strError <> String.Empty Then
            strError = "Unable to load file list: " & strError
        Else
            FilesDataView = New DataView(dtData)
            strSql = "SELECT * FROM VeltaLiaEmails WHERE ProjectId = " & intProjectId
            dtData = cnDb.ExecuteDataTable(strSql, "VeltaLiaEmails", strError)
            If strError <> String.Empty Then
                strError = "Unable to load email list: " & strError
            Else
                EmailsDataView = New DataView(dtData)
                strSql = "SELECT * FROM VeltaLiaTasks WHERE ProjectId = " & intProjectId
                dtData = cnDb.ExecuteDataTable(strSql, "VeltaLiaTasls", strError)
                If strError <> String.Empty Then
                    strError = "Unable to load task list: " & strError
                Else
                    TasksDataView = New DataView(dtData)
                End If
            End If
        End If

        Return strError
    End Function

    ''' <summary>
    ''' Uploads a file by path without a local file node, following AddNewFile's two paths. A new
    ''' row is created through CopyNewFileToServer and AddNewFile with user -1, versioned True and
    ''' empty description and properties. An existing row has its server copy moved to the versioned
    ''' folder, overwritten and updated with user -1. Unlike AddNewFile, the existing copy is
    ''' replaced without comparing size and date, no callback is used, and the rename notice written
    ''' to the literal "" argument is not kept.
    ''' </summary>
    Public Function UploadFile(ByVal strFileFP As String, ByVal intNodeId As Integer, _
                               ByVal intProjectId As Integer) As String

        Dim strError As String = String.Empty
        Dim strFileName As String = SwFile.FileSpecFileName(strFileFP)

        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        Dim strSqlText As String = "SELECT FileId FROM VeltaLiaFiles WHERE NodeId = " & intNodeId _
            & " AND ProjectId = " & intProjectId & " AND FileName = " & StrSql(strFileName)
        Dim intFileId As Integer = cnDb.ExecuteScalarInteger(strSqlText, strError, 0)
        If strError <> String.Empty Then
            'Do nothing
        Else
            If intFileId = 0 Then
                strError = CopyNewFileToServer(strFileFP, intNodeId, intProjectId, "", Nothing)
                If strError <> String.Empty Then Return strError

                'Update the database (Itemp created with version 1)
                Dim drFile As DataRow = _
                    ExecuteAddNewFile(cnDb, intNodeId, intProjectId, strFileName, -1, True, "", "", strError)
                If strError <> String.Empty Then Return strError

                'Set the file id
                intFileId = SwDataRow.GetIntegerValue(drFile, "FileId", 0, 0)
            Else
                Dim qtServerFile As VeltaLiaServerFileNode = VeltaLiaServerSynch.GetServerFile(intFileId)
                strError = qtServerFile.MoveToVersionedFolder(False)
                If strError <> String.Empty Then Return strError

                Dim strNodeFP As String = qtServerFile.GetParentNodeFolder(True, True, strError)
                If strError <> String.Empty Then
                    strError = "Unable to access the item's folder on the server: " & strError
                    Return strError
                End If

                'We know the file is not checked out, otherwise an empty record would not have been created.
                Dim strServerFP As String = strNodeFP & strFileName
                strError = SwFile.FileCopy(strFileFP, strServerFP, True)
                If strError <> String.Empty Then Return strError
                ' Only strError matters here; no local node exists to take the returned date.
                ExecuteUpdateFile(cnDb, intFileId, strFileName, -1, "Normal", "", strError)
                If strError <> String.Empty Then
                    strError = "Unable to update the database record for file '" & strFileName & "' :" & strError
                    Return strError
                End If
            End If

            ' Size and date come straight from the file at strFileFP, so the row describes the
            ' bytes just copied.
            strSqlText = "Update VeltaLiaFiles Set FileSize = " & SwFile.FileSize(strFileFP) _
                & ", LastModifiedDate = " & StrSqlDate(SwFile.FileGetLastWriteTime(strFileFP), False) _
                & " WHERE FileId = " & intFileId
            cnDb.ExecuteNonQuery(strSqlText, strError)
            If strError <> String.Empty Then
                strError = "Unable to update file: " & strError
            Else
                'Do nothing
            End If
        End If
        Return strError
    End Function

    '===============================================================================
    '= Represents a Version Synchronization Workflow                               =
    '===============================================================================

    'Functions
    '----------------------------
    Public Function GetFileVersionHistory(ByVal intFileId As Integer, _
                                            ByRef strError As String) As VeltaLiaFileVersionList
        ' Returns every recorded version of the file, newest first because of ORDER BY
        ' VersionNumber Desc. A query error leaves strError set and returns the empty list.
        Dim qtFileVersionList As New VeltaLiaFileVersionList
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        Dim strSql As String = "SELECT * FROM VeltaLiaFileVersions WHERE FileId = " & intFileId _
            & " ORDER BY VersionNumber Desc"
        Dim dtData As DataTable = cnDb.ExecuteDataTable(strSql, "VeltaLiaFileVersions", strError)
        If strError <> String.Empty Then
            'Do nothing
        Else
            For Each drVersion As DataRow In dtData.Rows
                Dim qtVersion As New VeltaLiaFileVersionNode
                qtVersion.LoadFromDataRow(drVersion)
                qtFileVersionList.Add(qtVersion)
            Next
        End If
        Return qtFileVersionList
    End Function

    ''' <summary>
    ''' Copies one version of a file to strDestinationFile, overwriting it. The current version
    ''' lives at the file's normal server path, and every other version at the path GetVersionFileFP
    ''' gives for its number. If no server record is found, nothing is copied and an empty error is
    ''' returned.
    ''' </summary>
    Public Function DownloadFileVersion(ByVal qtVersion As VeltaLiaFileVersionNode, ByVal strDestinationFile As String) As String
        Dim strError As String = String.Empty
        Dim strVersionFP As String = String.Empty
        Dim qtServerFile As VeltaLiaServerFileNode = VeltaLiaServerSynch.GetServerFile(qtVersion.ParentFile.FileId.Value)
        If qtServerFile Is Nothing Then
            'Do nothing
        Else
            If qtVersion.VersionNumber.Equals(qtServerFile.VersionNumber) Then
                strVersionFP = qtServerFile.GetFilePath()
            Else
                strVersionFP = qtServerFile.GetVersionFileFP(qtVersion.VersionNumber.Value)
            End If

            If Not SwFile.FileExists(strVersionFP) Then
                strError = "This version cannot be opened. The file cannot be found on the server."
            Else
                strError = SwFile.FileCopy(strVersionFP, strDestinationFile, True)
                If strError <> String.Empty Then
                    strError = "Unable to copy the versioned file to the local machine: " & strError
                Else
                    'Do nothing
                End If
            End If
        End If
        Return strError
    End Function

    ''' <summary>
    ''' Restores an older version. The current server copy is moved to the versioned folder, the
    ''' chosen version is copied over the file's normal path, and UpdateFile records the change with
    ''' a message such as 'Version 2 made as the current version'. Returns the server file re-read
    ''' after the update, or Nothing on any failure with the reason in strError; each Exit Function
    ''' returns the still-unset qtServerFile.
    ''' </summary>
    Public Function MakeVersionCurrent(ByVal qtVersion As VeltaLiaFileVersionNode, ByRef strError As String) As VeltaLiaServerFileNode
        Dim qtServerFile As VeltaLiaServerFileNode = Nothing

        Dim qtFile As VeltaLiaFileNode = qtVersion.ParentFile
        Dim qtCurrentServerFile As VeltaLiaServerFileNode = VeltaLiaServerSynch.GetServerFile(qtVersion.ParentFile.FileId.Value)
        Dim strVersionPath As String = qtCurrentServerFile.GetVersionFileFP(qtVersion.VersionNumber.Value)
        If Not SwFile.FileExists(strVersionPath) Then
            strError = "This file cannot be found on the server."
        Else
            'Copy the version to the current replacing whatever version is there.
            strError = qtCurrentServerFile.MoveToVersionedFolder(False)
            If strError <> String.Empty Then Exit Function
            Dim strFilePath As String = qtCurrentServerFile.GetFilePath(strError)
            If strError <> String.Empty Then
                'Do nothing
            Else
                strError = SwFile.FileCopy(strVersionPath, strFilePath, True)
                If strError <> String.Empty Then Exit Function

                'Update the database
                Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
                Dim dtFileLastUpdated As DateTime = ExecuteUpdateFile(cnDb, qtFile.FileId.Value, qtFile.Name.Value, _
                    VeltaLiaGlobals.Current.CurrentUser.UserId.Value, "Normal", "Version " & qtVersion.VersionNumber.Value & " made as the current version", strError)
                If strError <> String.Empty Then
                    strError = "Unable to update the database record for file " & qtFile.Name.Value & " :" & strError
                    Exit Function
                End If

                ' Re-reading picks up the server's new version number and stamps instead of
                ' patching the object read at the start.
                qtServerFile = VeltaLiaServerSynch.GetServerFile(qtVersion.ParentFile.FileId.Value)
            End If
        End If
        Return qtServerFile
    End Function

    '===============================================================================
    '= Represents a Tasks Synchronization workflow                                 =
    '===============================================================================

    'Functions
    '----------
    Public Function GetServerNodeTaskList(ByVal intNodeId As Integer, ByVal intProjectId As Integer, ByRef strError As String) As VeltaLiaTaskList

        ' Uses the same source choice as GetServerNodeFileList: the cached project-wide
        ' TasksDataView filtered by NodeId when it is set, otherwise a query on node and project.
        ' A query error returns the empty list with strError set.
        Dim qtTaskList As New VeltaLiaTaskList
        Dim dvData As DataView = Nothing

        If TasksDataView Is Nothing Then
            Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
            Dim strSql As String = "SELECT * FROM VeltaLiaTasks WHERE NodeId = " & intNodeId _
                & " AND ProjectId = " & intProjectId
            Dim dtData As DataTable = cnDb.ExecuteDataTable(strSql, "VeltaLiaTasks", strError)
            If strError <> String.Empty Then
                Return qtTaskList
            End If
            dvData = New DataView(dtData)
        Else
            dvData = TasksDataView
            ' Replacing RowFilter affects the shared view, and intProjectId is not used in this
            ' branch.
            dvData.RowFilter = "NodeId = " & intNodeId
        End If

        For Each drData As DataRowView In dvData
            Dim qtTask As New VeltaLiaTaskNode
            qtTaskList.Add(qtTask)
            qtTask.LoadFromDataRow(drData.Row)
        Next
        Return qtTaskList
    End Function

    ''' <summary>
    ''' Writes one task change to the server and updates the task's ids and dates. NewTask and
    ''' Modified go through stored procedures; Deleted removes the row directly. DisplayOrder is not
    ''' among the procedure arguments, so after either procedure it is written with a separate
    ''' UPDATE. Any other status sends nothing and returns an empty string.
    ''' </summary>
    Public Function UploadTask(ByVal qtTask As VeltaLiaTaskNode, ByVal intNodeId As Integer, _
                               ByVal intProjectId As Integer, _
                               ByVal qtTaskChangeStatus As VeltaLiaTaskChangeStatus) As String

        Dim strError As String = String.Empty

        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        Dim strSql As String = String.Empty

        Select Case qtTaskChangeStatus
            Case VeltaLiaTaskChangeStatus.NewTask
                ' The Booleans IsTask and IsComplete are concatenated as their text, True or
                ' False; the other values come from ToSqlString.
                strSql = "Execute AddNewTask " & intNodeId & ", " _
                    & intProjectId & ", " & qtTask.Description.ToSqlString & ", " & qtTask.Note.ToSqlString _
                    & "," & qtTask.IsTask.Value & "," & qtTask.IsComplete.Value _
                    & "," & qtTask.Status.ToSqlString & "," & qtTask.Priority.ToSqlString _
                    & "," & qtTask.DueDate.ToSqlString & "," & qtTask.CompletionDate.ToSqlString _
                    & "," & qtTask.AssignedTo.ToSqlString & "," & qtTask.CreatedBy.ToSqlString
                Dim drTask As DataRow = cnDb.ExecuteDataRow(strSql, "VeltaLiaTask", strError)
                If strError <> String.Empty Then Return strError

                'Assign the task and creation date
                Dim intTaskId As Integer = SwDataRow.GetIntegerValue(drTask, "TaskId", 0, 0)
                ' The server assigns both TaskId and CreationDate, and CreationDate also becomes
                ' the task's ServerDate.
                Dim dtCreatedDate As DateTime = SwDataRow.GetDateValue(drTask, "CreationDate")
                qtTask.TaskId.Value = intTaskId
                qtTask.CreationDate.Value = dtCreatedDate
                qtTask.ServerDate.Value = dtCreatedDate

                'Update the display order
                strSql = "UPDATE VeltaLiaTasks SET DisplayOrder = " & qtTask.DisplayOrder.Value _
                    & " WHERE TaskId = " & qtTask.TaskId.Value
                ' The display order update needs TaskId, so it can only run after the new row's id
                ' has been read.
                cnDb.ExecuteNonQuery(strSql, strError)
                If strError <> String.Empty Then Return strError
            Case VeltaLiaTaskChangeStatus.Modified
                Dim qtUser As VeltaLiaUserNode = VeltaLiaGlobals.Current.CurrentUser
                strSql = "Execute UpdateTask " & qtTask.TaskId.Value & "," _
                    & qtTask.Description.ToSqlString & ", " & qtTask.Note.ToSqlString _
                    & "," & qtTask.IsTask.Value & "," & qtTask.IsComplete.Value _
                    & "," & qtTask.Status.ToSqlString & "," & qtTask.Priority.ToSqlString _
                    & "," & qtTask.DueDate.ToSqlString & "," & qtTask.CompletionDate.ToSqlString _
                    & "," & qtTask.AssignedTo.ToSqlString & "," & qtUser.UserId.Value
                ' UpdateTask takes the current user's id as its last argument and selects the new
                ' modification date.
                Dim dtLastModified As DateTime = _
                    cnDb.ExecuteScalarDate(strSql, strError, DateTime.MinValue)
                If strError <> String.Empty Then Return strError

                'Update the display order
                strSql = "UPDATE VeltaLiaTasks SET DisplayOrder = " & qtTask.DisplayOrder.Value _
                    & " WHERE TaskId = " & qtTask.TaskId.Value
                cnDb.ExecuteNonQuery(strSql, strError)
                ' ServerDate changes only after both updates succeed, so a failed display order
                ' update leaves it at its old value.
                If strError <> String.Empty Then Return strError

                'Update the server file date
                qtTask.ServerDate.Value = dtLastModified
            ' Deletion is a plain DELETE by TaskId; ServerDate is not touched.
            Case VeltaLiaTaskChangeStatus.Deleted
                strSql = "Delete From VeltaLiaTasks Where TaskId = " & qtTask.TaskId.Value
                cnDb.ExecuteNonQuery(strSql, strError)
                If strError <> String.Empty Then Return strError
        End Select
        Return strError
    End Function

    '===============================================================================
    '=  Represents an Email Synchronization workflow                               =
    '===============================================================================
    Public Function GetServerNodeEmailList(ByVal intNodeId As Integer, _
                                           ByVal intProjectId As Integer, _
                                           ByVal qtEmailManager As VeltaLiaEmailManager, _
                                           ByRef strError As String) As VeltaLiaEmailList
        ' Returns the node's emails, reading the cached EmailsDataView filtered by NodeId when it
        ' is set, or querying node and project otherwise. Each row whose EmailSize is 0 gets the
        ' size of its stored message file, both on the returned node and written back to the row.
        Dim qtEmailList As New VeltaLiaEmailList
        Dim dvData As DataView = Nothing

        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        If EmailsDataView Is Nothing Then
            Dim strSql As String = "SELECT * FROM VeltaLiaEmails WHERE NodeId = " & intNodeId _
                & " AND ProjectId = " & intProjectId
            Dim dtData As DataTable = cnDb.ExecuteDataTable(strSql, "VeltaLiaEmails", strError)
            If strError <> String.Empty Then
                Return qtEmailList
            End If
            dvData = New DataView(dtData)
        Else
            dvData = EmailsDataView
            dvData.RowFilter = "NodeId = " & intNodeId
        End If

        For Each drData As DataRowView In dvData
            Dim qtEmail As New VeltaLiaEmailNode(qtEmailManager)
            qtEmail.LoadFromDataRow(drData.Row)
            ' The folder is looked up once per row with boolEnsureExists False, so listing emails
            ' creates no folder.
            Dim strEmailFolder As String = GetServerEmailFolder(intNodeId, intProjectId, strError, False, True)
            If qtEmail.EmailSize.Value = 0 Then
                Dim strEmailPath As String = strEmailFolder & qtEmail.FileName.Value
                ' CInt raises an OverflowException for a message file larger than Integer.MaxValue
                ' bytes.
                qtEmail.EmailSize.Value = CInt(SwFile.FileSize(strEmailPath))
                Dim strSql As String = "UPDATE VeltaLiaEmails SET EmailSize = " _
                    & qtEmail.EmailSize.Value & " WHERE EmailId = " & qtEmail.EmailId.Value
                ' An error from this update is left in strError but does not stop the loop; the
                ' list is still returned.
                cnDb.ExecuteNonQuery(strSql, strError)
            End If
            qtEmailList.Add(qtEmail)
        Next
        Return qtEmailList
    End Function

    ''' <summary>
    ''' If the name is taken, a counter is appended with no space: "Msg.msg" becomes "Msg1.msg",
    ''' then "Msg2.msg". The insert relies on the column order of VeltaLiaEmails. The graph node is
    ''' stamped afterwards so other clients see it as modified.
    ''' </summary>
    Public Function UploadEmail(ByVal email As SwEmailMessage, ByVal intNodeId As Integer, ByVal intProjectId As Integer) As String
        Dim strError As String = String.Empty
        ' Passing boolEnsureExists True creates the node's _~Emails folder on the first upload.
        Dim strNodeEmailFolder As String = GetServerEmailFolder(intNodeId, intProjectId, strError, True, True)
        If strError <> String.Empty Then
            Return strError
        End If

        'If a file with the same name already exists, add an automatic
        'count to the end until there is no conflict.
        Dim strEmailFileName As String = SwFile.FileSpecFileName(email.EmailFilePath)
        Dim strEmailServerFP As String = strNodeEmailFolder & strEmailFileName
        Dim strFilePrefix As String = SwFile.FileSpecFilePrefix(strEmailFileName)
        Dim strFileExt As String = SwFile.FileSpecFileExt(strEmailFileName)
        Dim intFileIndex As Integer = 1
        Do While SwFile.FileExists(strEmailServerFP)
            strEmailServerFP = SwFile.FileSpecWithTrailingSlash(strNodeEmailFolder) & strFilePrefix _
                & intFileIndex & "." & strFileExt
            intFileIndex += 1
        Loop
        strError = SwFile.FileCopy(email.EmailFilePath, strEmailServerFP, True)
        If strError <> String.Empty Then
            Return strError
        End If

        'Insert a new record into the database
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        ' The batch inserts the row and then selects @@IDENTITY, the last identity value created
        ' in this session, which is read as the scalar result. The stored size is that of the
        ' server copy just written.
        Dim strSql As String = "INSERT INTO VeltaLiaEmails VALUES ( " _
            & StrSqlParam(intNodeId, False) _
            & StrSqlParam(intProjectId, False) _
            & StrSqlParam(email.ToAddress, False) _
            & StrSqlParam(email.FromAddress, False) _
            & StrSqlParam(email.Subject, False) _
            & StrSqlParam(SwFile.FileSpecFileName(strEmailServerFP), False) _
            & StrSqlParam(email.ReceivedDate, False, False) _
            & StrSqlParam(CDbl(SwFile.FileSize(strEmailServerFP)), True) _
            & "); SELECT @@IDENTITY"
        Dim intEmailId As Integer = cnDb.ExecuteScalarInteger(strSql, strError, 0)
        If strError <> String.Empty Then
            Return strError
        End If

        'Update the graph record with an updated modified date
        '-------------------------------------------------------
        strError = GraphNodeModified(intNodeId, intProjectId)
        If strError <> String.Empty Then Return strError
        Return strError
    End Function

    ''' <summary>
    ''' Applies one email node change to the server. NewEmail copies the message into the node's
    ''' email folder under a free name, inserts a row and stores the new id on the node. Deleted
    ''' removes the stored file and then the row. Any other status does nothing. Unlike the
    ''' SwEmailMessage overload, this one does not stamp the graph node as modified.
    ''' </summary>
    Public Function UploadEmail(ByVal qtEmail As VeltaLiaEmailNode, ByVal intNodeId As Integer, ByVal intProjectId As Integer) As String
        Dim strError As String = String.Empty

        Select Case qtEmail.EmailStatus.Value
            Case VeltaLiaEmailStatus.NewEmail
                'Copy the email to the server
                '-------------------------------
                Dim strNodeEmailFolder As String = GetServerEmailFolder(intNodeId, intProjectId, strError, True, True)
                If strError <> String.Empty Then
                    Return strError
                End If

                'If a file with the same name already exists, add an automatic
                'count to the end until there is no conflict.
                '-------------------------------------------------------------
                Dim strEmailServerFP As String = strNodeEmailFolder & qtEmail.FileName.Value
                ' Example: with Status.msg and Status1.msg present, the loop tries Status1.msg and
                ' then settles on Status2.msg; the counter is appended with no separator.
                Dim strFilePrefix As String = SwFile.FileSpecFilePrefix(qtEmail.FileName.Value)
                Dim strFileExt As String = SwFile.FileSpecFileExt(qtEmail.FileName.Value)
                Dim intFileIndex As Integer = 1
                Do While SwFile.FileExists(strEmailServerFP)
                    strEmailServerFP = SwFile.FileSpecWithTrailingSlash(strNodeEmailFolder) & strFilePrefix _
                        & intFileIndex & "." & strFileExt
                    intFileIndex += 1
                Loop
                strError = SwFile.FileCopy(qtEmail.FullEmailPath, strEmailServerFP, True)
                If strError <> String.Empty Then
                    Return strError
                End If

                'Record the record with all properties
                'Insert a new record into the database
                '-------------------------------------
                Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
                ' The row stores the server file name, which can differ from qtEmail.FileName
                ' after renumbering. The size is taken from the local source, which matches the
                ' copy just written.
                Dim strSql As String = "INSERT INTO VeltaLiaEmails VALUES ( " _
                    & StrSqlParam(intNodeId, False) _
                    & StrSqlParam(intProjectId, False) _
                    & qtEmail.ToAddress.ToSqlParamString(False) _
                    & qtEmail.From.ToSqlParamString(False) _
                    & qtEmail.Subject.ToSqlParamString(False) _
                    & StrSqlParam(SwFile.FileSpecFileName(strEmailServerFP), False) _
                    & StrSqlParam(qtEmail.ReceivedDate.Value, False, False) _
                    & StrSqlParam(CDbl(SwFile.FileSize(qtEmail.FullEmailPath)), True) _
                    & "); SELECT @@IDENTITY"
                Dim intEmailId As Integer = cnDb.ExecuteScalarInteger(strSql, strError, 0)
                If strError <> String.Empty Then
                    Return strError
                Else
                    ' The identity value becomes the node's EmailId, which the Deleted branch
                    ' later uses to find the row.
                    qtEmail.EmailId.Value = intEmailId
                End If
            Case VeltaLiaEmailStatus.Deleted
                'Delete the record from the database
                '------------------------------------------
                Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
                ' The file name is read from the row, not from the node, because the upload may
                ' have stored the message under a renumbered name.
                Dim strSql As String = "SELECT FileName FROM VeltaLiaEmails WHERE EmailId = " & qtEmail.EmailId.Value
                Dim strFileName As String = cnDb.ExecuteScalarString(strSql, strError, "")
                If strError <> String.Empty Then
                    Return strError
                Else
                    'Delete the email on the server
                    '-------------------------------
                    Dim strNodeEmailFolder As String = GetServerEmailFolder(intNodeId, intProjectId, strError, True, True)
                    Dim strFilePath As String = strNodeEmailFolder & strFileName
                    ' The file is removed before the row, and the delete result is not checked, so
                    ' a file already gone does not stop the row deletion.
                    SwFile.FileDelete(strFilePath, False)
                    strSql = "DELETE FROM VeltaLiaEmails WHERE EmailId = " & qtEmail.EmailId.Value
                    cnDb.ExecuteNonQuery(strSql, strError)
                    If strError <> String.Empty Then
                        Return strError
                    End If
                End If
            Case Else
                'Do nothing
        End Select

        Return strError
    End Function

    ''' <summary>
    ''' Copies a stored email from the node's server folder into strEmailDestination, picking a free
    ''' local name with the same counter scheme as the uploads. The return value is the server file
    ''' name passed in, not the local name finally used: with Note.msg already present locally, the
    ''' copy lands as Note1.msg but Note.msg is returned. Errors come back through strError.
    ''' </summary>
    Public Function DownloadEmailFile(ByVal strServerEmailFileName As String, _
                                      ByVal intNodeId As Integer, _
                                      ByVal intProjectId As Integer, _
                                      ByVal strEmailDestination As String, _
                                      ByRef strError As String) As String
        Dim strFileName As String = strServerEmailFileName
        Dim strNodeEmailFolder As String = GetServerEmailFolder(intNodeId, intProjectId, strError, False, True)
        Dim strEmailFP As String = strNodeEmailFolder & strServerEmailFileName
        If Not SwFile.FileExists(strEmailFP) Then
            strError = "Unable to find the email on the server."
        Else
            Dim strDestination As String = SwFile.FileSpecWithTrailingSlash(strEmailDestination) _
                & strServerEmailFileName
            Dim strFilePrefix As String = SwFile.FileSpecFilePrefix(strServerEmailFileName)
            Dim strFileExt As String = SwFile.FileSpecFileExt(strServerEmailFileName)
            Dim intFileIndex As Integer = 1
            Do While SwFile.FileExists(strDestination)
                strDestination = SwFile.FileSpecWithTrailingSlash(strEmailDestination) _
                    & strFilePrefix & intFileIndex & "." & strFileExt
                intFileIndex += 1
            Loop

            strError = SwFile.FileCopy(strEmailFP, strDestination, True)
            If strError <> String.Empty Then
                ' Both paths return the server name; the caller tells them apart by strError.
                Return strFileName
            End If
        End If
        Return strFileName
    End Function

    'Uses No data collection properties
    '----------------------------------
    Public Function GetServerEmailFolder(ByVal intNodeId As Integer, ByVal intProjectId As Integer, ByRef strError As String, _
        Optional ByVal boolEnsureExists As Boolean = False, _
        Optional ByVal boolWithTrailingSlash As Boolean = True) As String

        ' Example: a node folder of ...\Node\ gives ...\Node\_~Emails\ when the trailing slash
        ' option is on. The suffix is appended even when the node lookup fails; in that case
        ' strError is set and no folder is created or slashed.
        Dim strNodeEmailFolder As String = VeltaLiaServerSynch.GetNodeFolder(intNodeId, intProjectId, True, True, strError) & "_~Emails"
        If strError <> String.Empty Then
            'Do nothing
        Else
            If boolEnsureExists Then SwDirectory.DirectoryEnsureExists(strNodeEmailFolder)
            If boolWithTrailingSlash Then
                strNodeEmailFolder = SwFile.FileSpecWithTrailingSlash(strNodeEmailFolder)
            Else
                'Do nothing
            End If
        End If
        Return strNodeEmailFolder
    End Function


    '===============================================================================
    '= Represents a Passwords Synchronization Workflow                             =
    '===============================================================================

    'Functions
    '----------
    Public Function AddPassword(ByVal qtPassword As VeltaLiaPasswordNode, ByVal intNodeId As Integer, ByVal intProjectId As Integer) As String
        Dim strError As String = String.Empty
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        ' Stores a password entry through the AddPassword procedure. The password goes in already
        ' encrypted, as the node holds it; nothing here encrypts or decrypts. The current user's
        ' id is passed as the last argument.
        Dim strSql As String = "Execute AddPassword " & intNodeId & "," _
            & intProjectId & "," & qtPassword.Username.ToSqlString & "," _
            & qtPassword.EncryptedPassword.ToSqlString & "," _
            & qtPassword.Description.ToSqlString _
            & "," & VeltaLiaGlobals.Current.CurrentUser.UserId.Value
        cnDb.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then
            'Do nothing
        Else
            'Do nothing
        End If
        Return strError
    End Function

    Public Function GetPasswordList(ByVal intNodeId As Integer, ByVal intProjectId As Integer, ByVal boolShowInactiveUsers As Boolean, Optional ByRef strError As String = "") As VeltaLiaPasswordList
        Dim qtPasswordList As New VeltaLiaPasswordList
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        ' Only rows whose password has Active = 1 are returned, and inactive password users are
        ' included only when boolShowInactiveUsers is True. A query error returns the empty list
        ' with strError set.
        Dim strSql As String = "SELECT * FROM VeltaLiaPasswordUsers AS USERS" _
            & " INNER JOIN VeltaLiaPasswords as PASS ON USERS.PasswordUserId = PASS.PasswordUserId" _
            & " WHERE PASS.Active = 1 AND USERS.NodeId = " & intNodeId _
            & " AND USERS.ProjectId = " & intProjectId
        If Not boolShowInactiveUsers Then
            strSql &= " AND USERS.ActiveUser = 1"
        End If
        Dim dtData As DataTable = cnDb.ExecuteDataTable(strSql, "VeltaLiaPasswordList", strError)
        If strError <> String.Empty Then
            'do nothing
        Else
            For Each drData As DataRow In dtData.Rows
                Dim qtPassword As New VeltaLiaPasswordNode
                qtPassword.LoadFromDataRow(drData)
                qtPasswordList.Add(qtPassword)
            Next
        End If
        Return qtPasswordList
    End Function
    Public Function LogPasswordAction(ByVal intPasswordId As Integer, ByVal strAction As String) As String
        Dim strError As String = String.Empty
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        ' Records the action text for a password together with the current user's id; StrSql
        ' quotes the text.
        Dim strSqlText As String = "Execute LogPasswordAction " & intPasswordId _
            & "," & VeltaLiaGlobals.Current.CurrentUser.UserId.Value _
            & "," & StrSql(strAction)
        cnDb.ExecuteNonQuery(strSqlText, strError)
        If strError <> String.Empty Then
            'do nothing
        Else
            'Do nothing
        End If
        Return strError
    End Function

    '===============================================================================
    Public Function UpdatePassword(ByVal qtPassword As VeltaLiaPasswordNode) As String
        Dim strError As String = String.Empty
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        ' Replaces only the encrypted password of the given password user; the current user's id
        ' is passed as the last argument.
        Dim strSql As String = "Execute UpdatePassword " & qtPassword.PasswordUserId.Value _
            & "," & qtPassword.EncryptedPassword.ToSqlString _
            & "," & VeltaLiaGlobals.Current.CurrentUser.UserId.Value
        cnDb.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then
            'Do nothing
        Else
            'Do nothing
        End If
        Return strError
    End Function

    '===============================================================================
    Public Function UpdatePasswordDescription(ByVal qtPassword As VeltaLiaPasswordNode) As String
        Dim strError As String = String.Empty
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        ' Changes only the description of the given password user.
        Dim strSql As String = "Execute UpdatePasswordDescription " & qtPassword.PasswordUserId.Value _
            & "," & qtPassword.Description.ToSqlString
        cnDb.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then
            'Do nothing
        Else
            'Do nothing
        End If
        Return strError
    End Function

    '===============================================================================
    Public Function SetPasswordUserActive(ByVal qtPassword As VeltaLiaPasswordNode, ByVal boolIsActive As Boolean) As String
        Dim strError As String = String.Empty
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        ' The flag is sent through SwBoolean.ToInteger rather than as True or False text, unlike
        ' the task and file procedures.
        Dim strSql As String = "Execute SetPasswordUserActive " & qtPassword.PasswordId.Value & "," _
            & qtPassword.PasswordUserId.Value _
            & "," & VeltaLiaGlobals.Current.CurrentUser.UserId.Value _
            & "," & SwBoolean.ToInteger(boolIsActive)
        cnDb.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then
            'Do nothing
        Else
            'Do nothing
        End If
        Return strError
    End Function

    '===============================================================================
    '= Represents a Graph Nodes Synchronization Workflow                                  =
    '===============================================================================

    'Functions
    '----------
    Public Function GetModifiedGraphNodes(ByVal qtProject As VeltaLiaProject, ByVal dtLastDownloaded As DateTime, ByRef strError As String) As VeltaLiaGraphNodeList
        ' Returns the local graph nodes whose server rows are not Deleted and have changed since
        ' dtLastDownloaded. An empty date skips the time filter and returns every non-deleted
        ' node. A NULL LastModified counts as changed. The comparison is strict, so a node stamped
        ' at exactly dtLastDownloaded is not returned.
        Dim qtNodeList As New VeltaLiaGraphNodeList
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        Dim strSql As String = "SELECT QTNID FROM VeltaLiaGraphNodes WHERE ProjectId = " & qtProject.ProjectID _
            & " AND Status <> 'Deleted'"
        If Not SwDate.IsEmptyDate(dtLastDownloaded) Then
            strSql = strSql & " AND ( LastModified > " & StrSqlDate(dtLastDownloaded, False) & " OR LastModified IS NULL) "
        End If
        Dim dtNodes As DataTable = cnDb.ExecuteDataTable(strSql, "VeltaLiaGraphNodes", strError)
        If strError <> String.Empty Then
            'Do nothing
        Else
            For Each drNode As DataRow In dtNodes.Rows
                Dim intNodeId As Integer = SwDataRow.GetIntegerValue(drNode, "QTNID", 0, 0)
                ' Server ids missing from the local ProjectGraph are skipped, so nodes the server
                ' has but the local graph lacks do not appear.
                If qtProject.ProjectGraph.Nodes.ContainsKey(intNodeId) Then
                    qtNodeList.Add(qtProject.ProjectGraph.Nodes(intNodeId))
                End If
            Next
        End If
        Return qtNodeList
    End Function

    ''' <summary>
    ''' Stamps one graph node with the server's current time and the current user's id, so
    ''' GetModifiedGraphNodes reports it to clients that downloaded earlier. With no current user, 0
    ''' is written as ModifiedBy.
    ''' </summary>
    Public Function GraphNodeModified(ByVal intNodeId As Integer, ByVal intProjectId As Integer) As String
        Dim strError As String = String.Empty
        Dim cnDb As SwDbConnection = VeltaLiaDatabase.GetConnection
        Dim intUserId As Integer = 0
        If Not VeltaLiaGlobals.Current.CurrentUser Is Nothing Then
            intUserId = VeltaLiaGlobals.Current.CurrentUser.UserId.Value
        End If
        Dim strSql As String = "Update VeltaLiaGraphNodes Set LastModified = GetDate(), " _
            & "ModifiedBy = " & intUserId _
            & " WHERE QTNID = " & intNodeId _
            & " AND ProjectId = " & intProjectId

        cnDb.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then
            'Do nothing
        Else
            'Do nothing
        End If
        Return strError
    End Function

End Class
End Namespace
