' Shared routines that move a VeltaLiaProject's graph node data between the local project folder
' and the server, using the transfer object held by VeltaLiaGlobals.Current. To upload, the graph
' is loaded and saved locally, GetUploadDataSize asks every data manager of every live and
' recycled node for its pending size and collects the nodes that have something to send, the user
' confirms, the SSP file goes up, and UploadNodeDataToServer pushes each collected node and then
' marks it modified on the server. To download, DownloadProjectDataFromServer fetches the SSP
' file, picks the nodes changed since the last download, lets CalculateDownloadSize flag the nodes
' that need data, prunes the rest, downloads them, deletes folders of nodes no longer in the graph
' and stamps the server time. A VeltaLiaProgressForm's Abort flag is checked between nodes to stop
' the loops early. Every public routine reports failure as a returned string, with String.Empty
' meaning success.
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.UI.Application
Imports Aldenor.IO

Namespace Node.Projects
    ''' <summary>
    ''' Holds no state of its own; every member is Shared and works only on the project and lists it
    ''' is given.
    ''' </summary>
    Public Class VeltaLiaProjectManager

        ''' <summary>
        ''' Reads the transfer object from VeltaLiaGlobals.Current on every call, so each routine
        ''' uses whichever instance the globals hold at that moment.
        ''' </summary>
        Private Shared Function GetDataTransfer() As VeltaLiaNetworkDataTransfer
            Return VeltaLiaGlobals.Current.GetDataTransfer
        End Function

        ''' <summary>
        ''' Publishes a project to the server for the first time: it measures the upload, asks for
        ''' confirmation, creates the server project from the SSP file, records the new ID locally
        ''' and then uploads the node data. It returns the first error met, or String.Empty when it
        ''' succeeds or the user cancels.
        ''' </summary>
        Public Shared Function AddProjectToServer(ByVal qtProject As VeltaLiaProject) As String
            Dim strError As String = String.Empty

            'Get the network data transfer object
            Dim qtDataTransfer As VeltaLiaNetworkDataTransfer = GetDataTransfer()

            'Show the progress form
            Dim frmProgress As New VeltaLiaProgressForm()
            frmProgress.Initialize(True)
            frmProgress.Text = "Adding Project To Server"
            frmProgress.ShowOnTop()

            frmProgress.MainMessage = "Getting Total Upload Size..."
            ' DoEvents lets the progress form paint before the size scan blocks the UI thread.
            Application.DoEvents()

            ' If the graph cannot be loaded, every later step is skipped and the load error is
            ' returned once the progress form is closed.
            strError = qtProject.EnsureGraphIsLoaded()
            If strError = String.Empty Then
                'Save the project to the local folder
                qtProject.SaveProjectToLocalFolder()

                'Get the nodes collection
                Dim listUploadNodes As New VeltaLiaGraphNodeList()
                Dim messages As New Global.Aldenor.Types.SwMessageCollection()
                Dim numItems As Integer = 0
                ' Fills listUploadNodes with the nodes that have data to send, adds the total item
                ' count to numItems and collects conflict messages that the viewer shows next.
                Dim lngUploadSize As Long = GetUploadDataSize(qtProject, listUploadNodes, numItems, frmProgress, messages)
                If Not frmProgress.Abort Then
                    'Format the text
                    Dim strFormattedUploadSize As String = Aldenor.Types.SwString.StrFormatByteCount(lngUploadSize)

                    ' Always-on-top is turned off so the modal viewer can appear above the
                    ' progress form.
                    Aldenor.Windows.Forms.SwForm.SetAlwaysOnTop(frmProgress, False)
                    Dim viewer As New VeltaLiaMessageCollectionViewer()
                    ' Sets the text the viewer uses for the information message type, here the
                    ' formatted total size.
                    viewer(Global.Aldenor.Types.SwMessageType.swInformation) = "The total upload size is " & strFormattedUploadSize
                    viewer.Initialize(messages, "Upload Files", , True, True)
                    viewer.btnOK.Text = "Upload"
                    Dim res As DialogResult = viewer.ShowDialog()
                    ' Any result other than Cancel goes ahead with the upload.
                    If res <> DialogResult.Cancel Then
                        'Show progress
                        frmProgress.MainMessage = "Uploading Project..."
                        frmProgress.ResetMainProgress()
                        frmProgress.MainProgressMaximum = 1
                        Application.DoEvents()

                        'Upload empty SSP file to server to set the values
                        Dim projectId As Integer = qtDataTransfer.UploadNewSsp(qtProject.GetSspFileFullPath, strError)
                        If strError = String.Empty Then
                            frmProgress.IncrementMainProgress()
                            frmProgress.MainMessage = "Uploading Files..."
                            ' From here the progress bar counts individual items, using the count
                            ' gathered during the size scan.
                            frmProgress.MainProgressMaximum = numItems
                            frmProgress.ResetMainProgress()
                            Application.DoEvents()

                            'Change the project locale to local and server
                            qtProject.ProjectLocale = VeltaLiaProjectLocale.LocalAndServer

                            'Set the project id of the local project and save
                            qtProject.ProjectID = projectId
                            qtProject.SaveProjectToLocalFolder()
                            If Not frmProgress.Abort Then
                                'Upload the files
                                messages = New Global.Aldenor.Types.SwMessageCollection()
                                ' A fresh collection is passed so the completion dialog lists only
                                ' upload results, not the conflicts from the size scan.
                                strError = UploadNodeDataToServer(messages, frmProgress, qtProject, listUploadNodes, numItems, lngUploadSize, qtDataTransfer)
                                ' A cancel during the upload clears the error text, so the caller
                                ' sees success; the cancel message shown near the end tells the
                                ' user what happened.
                                If frmProgress.Abort Then
                                    strError = String.Empty
                                ElseIf strError = String.Empty Then
                                    ' The upload time comes from the server's clock rather than
                                    ' the local one, so it can be compared with server-side
                                    ' modification times.
                                    qtProject.LastUploadedDataST = VeltaLiaDatabase.GetServerDate()
                                    qtProject.SaveProjectToLocalFolder()
                                    viewer(Global.Aldenor.Types.SwMessageType.swInformation) = "The Project was Added Successfully."
                                    viewer(Global.Aldenor.Types.SwMessageType.swError) = "The Project Files were Uploaded with Conflicts."
                                    viewer.Initialize(messages, "Add Project Complete", , False, True)
                                    viewer.ShowDisplayButtons = False
                                    viewer.ShowDialog()

                                    ' Only users with permissions-admin rights are offered the
                                    ' dialog that adds the new project to groups; it is given the
                                    ' full server project list.
                                    If VeltaLiaGlobals.Current.CurrentUser.IsPermissionsAdmin.Value Then
                                        Dim frmAdd As New VeltaLiaFormAddProjectToGroups()
                                        frmAdd.Initialize(qtProject, VeltaLiaProjectList.GetServerProjectList(""))
                                        frmAdd.ShowDialog()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Abort is checked once at the end, whichever stage set it, so a cancel at any point
            ' produces the same message.
            If frmProgress.Abort Then VeltaLiaMessageBox.ShowMessage("The project upload was canceled.")
            If Not frmProgress Is Nothing Then frmProgress.Close()

            Return strError
        End Function

        ''' <summary>
        ''' Picks the nodes to refresh, either those the server reports as modified since
        ''' LastDownloadedIndexesST or every live and recycled node when boolScanAllNodes is set,
        ''' and passes them to the list overload.
        ''' </summary>
        Public Shared Function UpdateNodeDataIndexes(ByVal qtProject As VeltaLiaProject, Optional ByVal boolScanAllNodes As Boolean = False, Optional ByVal boolShowProgress As Boolean = True, Optional ByVal boolFirstTime As Boolean = False) As String
            Dim strError As String = String.Empty

            qtProject.EnsureGraphIsLoaded()
            Dim listModifiedNodes As VeltaLiaGraphNodeList = GetProjectNodeList(qtProject, qtProject.LastDownloadedIndexesST, strError, boolScanAllNodes)
            If strError <> String.Empty Then Return strError

            strError = UpdateNodeDataIndexes(qtProject, listModifiedNodes, boolShowProgress, boolFirstTime)
            If strError <> String.Empty Then Return strError

            Return strError
        End Function

        ''' <summary>
        ''' Refreshes the local index tables of every data manager of the given nodes from the
        ''' server, inside a download synchronization session for the project ID. It stops at the
        ''' first manager error or when the progress form is aborted.
        ''' </summary>
        Public Shared Function UpdateNodeDataIndexes(ByVal qtProject As VeltaLiaProject, ByVal listNodes As VeltaLiaGraphNodeList, Optional ByVal boolShowProgress As Boolean = True, Optional ByVal boolFirstTime As Boolean = False) As String
            Dim strError As String = String.Empty

            'Show the progress form
            Dim frmProgress As New VeltaLiaProgressForm()
            frmProgress.Initialize(False)
            frmProgress.Text = "Downloading Project..."
            frmProgress.MainMessage = "Updating Data Indexes..."
            ' The bar advances once per node, before that node's managers are processed.
            frmProgress.MainProgressMaximum = listNodes.Count
            If boolShowProgress Then frmProgress.ShowOnTop()

            'Make sure the project graph is loaded
            qtProject.EnsureGraphIsLoaded()

            'Get the data transfer object
            Dim dataTransfer As VeltaLiaNetworkDataTransfer = GetDataTransfer()
            ' The synchronization session has to be opened before any manager calls
            ' UpdateIndexesFromServer.
            dataTransfer.InitializeDownloadSyncronization(qtProject.ProjectID)

            Dim stpNodes As New Stopwatch
            Dim stpDataManagers As New Stopwatch
            Dim stpCrawl As New Stopwatch

            'Loop through the modified nodes
            Dim boolStopped As Boolean = False
            ' Exit For inside the manager loop leaves only that inner loop, so boolStopped carries
            ' the stop out to this one.
            For Each qtNode As VeltaLiaGraphNode In listNodes
                frmProgress.IncrementMainProgress()

                'Loop through the node data managers
                For Each qtManager As IVeltaLiaNodeDataManager In qtNode.GetDataManagers
                    strError = qtManager.UpdateIndexesFromServer(qtProject.ProjectID, dataTransfer, boolFirstTime)
                    If strError <> String.Empty Then
                        boolStopped = True
                        Exit For
                    End If
                Next qtManager
                If boolStopped Then Exit For
                ' A cancel stops the loop without setting error text, so a canceled refresh
                ' returns String.Empty.
                If frmProgress.Abort Then
                    boolStopped = True
                    Exit For
                End If
            Next qtNode

            ' The session is only cleaned up when every node was processed; after an error or a
            ' cancel it is left as it is.
            If Not boolStopped Then dataTransfer.CleanDownloadSyncronization()

            'Close progress
            If boolShowProgress Then frmProgress.Close()

            'Return the error message
            Return strError
        End Function

        ''' <summary>
        ''' Returns the nodes to work on. With boolScanAllNodes every live node is added followed by
        ''' every recycled node, and dtLastModified is ignored; otherwise the server is asked for
        ''' the nodes modified since that time. strError is set by reference, and the server's list
        ''' is returned even when it reports an error.
        ''' </summary>
        Public Shared Function GetProjectNodeList(ByVal qtProject As VeltaLiaProject, ByVal dtLastModified As DateTime, ByRef strError As String, Optional ByVal boolScanAllNodes As Boolean = False) As VeltaLiaGraphNodeList
            'Get the list of modified nodes
            Dim listModifiedNodes As New VeltaLiaGraphNodeList()
            qtProject.EnsureGraphIsLoaded()
            If boolScanAllNodes Then
                For Each qtNode As VeltaLiaGraphNode In qtProject.ProjectGraph.Nodes.Values
                    listModifiedNodes.Add(qtNode)
                Next qtNode
                For Each qtNode As VeltaLiaGraphNode In qtProject.ProjectGraph.RecycledNodes
                    listModifiedNodes.Add(qtNode)
                Next qtNode
            Else
                'Get the network data transfer object
                Dim qtDataTransfer As VeltaLiaNetworkDataTransfer = GetDataTransfer()

                listModifiedNodes = qtDataTransfer.GetModifiedGraphNodes(qtProject, dtLastModified, strError)
                If strError <> String.Empty Then Return listModifiedNodes
            End If

            Return listModifiedNodes
        End Function

        ''' <summary>
        ''' Sums the download size of every data manager of every node and sets NeedsDownloading on
        ''' each node whose managers report a positive size. For example, if node A's managers
        ''' report 100 and 0 bytes and node B's report 0, the result is 100 and only A is flagged.
        ''' intItemCount is passed on to each manager's GetTotalDownloadSize, and callers start it
        ''' at zero.
        ''' </summary>
        Public Shared Function CalculateDownloadSize(ByVal qtProject As VeltaLiaProject, ByVal listNodes As VeltaLiaGraphNodeList, ByVal messages As Global.Aldenor.Types.SwMessageCollection, ByRef strError As String, ByRef intItemCount As Integer, Optional ByVal boolRefreshIndexes As Boolean = True, Optional ByVal boolShowProgress As Boolean = True) As Long
            'Instantiate the download size variable
            Dim lngDownloadSize As Long = 0

            'Show the progress form
            Dim frmProgress As New VeltaLiaProgressForm()
            frmProgress.Initialize(False)
            frmProgress.Text = "Downloading Project..."
            frmProgress.MainMessage = "Calculating Total Download Size..."
            frmProgress.MainProgressMaximum = listNodes.Count
            If boolShowProgress Then frmProgress.ShowOnTop()

            'Get the data transfer object
            Dim dataTransfer As VeltaLiaNetworkDataTransfer = GetDataTransfer()
            dataTransfer.InitializeDownloadSyncronization(qtProject.ProjectID)

            'Loop through the modified nodes
            Dim boolStopped As Boolean = False
            For Each qtNode As VeltaLiaGraphNode In listNodes
                frmProgress.IncrementMainProgress()

                'Loop through the node data managers
                For Each qtManager As IVeltaLiaNodeDataManager In qtNode.GetDataManagers
                    'Make sure the index tables are current
                    If boolRefreshIndexes Then
                        ' With boolRefreshIndexes set, the index tables are brought up to date
                        ' first, so the size reflects the server's current state; boolFirstTime is
                        ' always False here.
                        strError = qtManager.UpdateIndexesFromServer(qtProject.ProjectID, dataTransfer, False)
                        If strError <> String.Empty Then
                            boolStopped = True
                            Exit For
                        End If
                    End If

                    'Calculate the size of the data changes
                    Dim lngSize As Long = qtManager.GetTotalDownloadSize(qtProject.ProjectID, dataTransfer, messages, intItemCount, strError)
                    If strError <> String.Empty Then
                        boolStopped = True
                        Exit For
                    End If

                    If lngSize > 0 Then
                        lngDownloadSize += lngSize
                        qtNode.NeedsDownloading = True
                    End If
                Next qtManager
                If boolStopped Then Exit For
                If frmProgress.Abort Then
                    ' Unlike the index refresh, a cancel here returns error text, which makes
                    ' callers stop before downloading.
                    strError = "The action was canceled by the user."
                    Exit For
                End If
            Next qtNode

            'Close progress
            If boolShowProgress Then frmProgress.Close()

            ' The synchronization session is cleaned up on every path here, including after an
            ' error or a cancel.
            dataTransfer.CleanDownloadSyncronization()

            'Return the size
            Return lngDownloadSize
        End Function

        ''' <summary>
        ''' Deletes every folder under the project file system root whose name holds an ID in braces
        ''' that matches no node in any of the graph's collections, the recycling bin included. For
        ''' example, a folder named "Pump{42}" yields "42"; if no node has ID 42, the folder and its
        ''' contents are deleted. Names whose braced text is not an integer are left alone, and the
        ''' routine returns String.Empty.
        ''' </summary>
        Private Shared Function CleanupDeletedGraphNodes(ByVal qtProject As VeltaLiaProject) As String
            'Variables
            Dim strError As String = String.Empty

            Dim strProjectRoot As String = qtProject.FileManager.ProjectFileSystemRoot

            'Delete all file directories for nodes that no longer exist anywhere in the graph-including recycling bin
            Dim arrFolders() As String = SwDirectory.DirectoryGetDirectories(strProjectRoot, "*{*}")
            For Each strFolderFull As String In arrFolders
                Dim strId As String = Global.Aldenor.Types.SwString.StrSubStringBetween(SwFile.FileSpecFileName(strFolderFull), "{", "}")
                Dim intId As Integer = 0
                If Integer.TryParse(strId, intId) Then
                    If qtProject.ProjectGraph.SearchAllNodeCollectionsById(intId) Is Nothing Then
                        SwDirectory.DirectoryDelete(strFolderFull, True)
                    End If
                End If
            Next

            Return strError
        End Function

        ''' <summary>
        ''' Has every data manager of every listed node download its data. The progress form is
        ''' handed to the managers, so they advance the bar, whose maximum is the item count from
        ''' CalculateDownloadSize. The transfer is logged only when the loop finishes and
        ''' file-transfer logging is turned on.
        ''' </summary>
        Public Shared Function DownloadNodeDataFromServer(ByVal qtProject As VeltaLiaProject, ByVal listNodes As VeltaLiaGraphNodeList, ByVal messages As Global.Aldenor.Types.SwMessageCollection, ByRef intItemCount As Integer, ByVal lngFileSize As Long, Optional ByVal boolShowProgress As Boolean = True) As String
            'Variables
            Dim strError As String = String.Empty

            'Show the progress form
            Dim frmProgress As New VeltaLiaProgressForm()
            frmProgress.Initialize(True)
            frmProgress.Text = "Downloading Project..."
            frmProgress.MainMessage = "Downloading Files..."
            frmProgress.MainProgressMaximum = intItemCount
            If boolShowProgress Then frmProgress.ShowOnTop()

            ' The start time is taken before the loop so the log entry covers the whole transfer.
            Dim dtStart As DateTime = DateTime.Now

            'Get the data transfer object
            Dim dataTransfer As VeltaLiaNetworkDataTransfer = GetDataTransfer()

            'Loop through the modified nodes
            Dim boolStopped As Boolean = False
            For Each qtNode As VeltaLiaGraphNode In listNodes
                'Loop through the node data managers
                For Each qtManager As IVeltaLiaNodeDataManager In qtNode.GetDataManagers
                    strError = qtManager.DownloadDataFromServer(qtProject.ProjectID, dataTransfer, messages, frmProgress)
                    If strError <> String.Empty Then
                        boolStopped = True
                        Exit For
                    End If
                Next qtManager
                If boolStopped Then Exit For
                ' A cancel turns into an error string, so DownloadProjectDataFromServer returns
                ' before it updates the download timestamp.
                If frmProgress.Abort Then
                    strError = "The action was canceled by the user."
                    boolStopped = True
                    Exit For
                End If
            Next qtNode

            If Not boolStopped Then
                Dim dtEnd As DateTime = DateTime.Now

                'Log the file downloading
                If VeltaLiaGlobals.Current.LogFileTransfers Then dataTransfer.LogFileTransfer(VeltaLiaGlobals.Current.CurrentUser.UserId.Value, "FileDownload", dtStart, dtEnd, intItemCount, lngFileSize)
            End If

            'Close progress
            If boolShowProgress Then frmProgress.Close()

            'Return the error message
            Return strError
        End Function

        ''' <summary>
        ''' Runs the download steps in order: SSP file, changed-node list, node data, orphan-folder
        ''' cleanup, timestamp. Any failure returns early with a prefixed message.
        ''' LastDownloadedDataST only moves forward after a full successful pass, so after a failure
        ''' or a cancel the next run asks for the same changes again.
        ''' </summary>
        Public Shared Function DownloadProjectDataFromServer(ByVal qtProject As VeltaLiaProject, Optional ByVal boolScanAll As Boolean = False, Optional ByVal boolShowUI As Boolean = True) As String
            Dim strError As String = String.Empty

            'Download the SSP file
            strError = qtProject.DownloadSspFromServer()
            If strError <> String.Empty Then
                strError = "Unable to download project from server: " & strError
                Return strError
            End If

            'Get a list of modified nodes
            Dim listModifiedNodes As VeltaLiaGraphNodeList = GetProjectNodeList(qtProject, qtProject.LastDownloadedDataST, strError, boolScanAll)
            If strError <> String.Empty Then
                strError = "Unable to get modified items: " & strError
                Return strError
            End If

            'Download data for the nodes
            strError = DownloadDataForNodeList(qtProject, listModifiedNodes, boolShowUI)
            If strError <> String.Empty Then Return strError

            'Cleanup any orphan nodes
            CleanupDeletedGraphNodes(qtProject)

            'Set the value for last download time
            Dim dtm As DateTime = VeltaLiaDatabase.GetServerDate()
            ' If GetServerDate returns the default DateTime, which Nothing compares equal to, the
            ' previous timestamp is kept.
            If dtm <> Nothing Then qtProject.LastDownloadedDataST = dtm
            ' The project ini data is saved on this path even when the timestamp was not changed.
            qtProject.SaveProjectIniData()

            'Return the error message
            Return strError
        End Function

        ''' <summary>
        ''' Works out the download size with refreshed indexes, asks the user when UI is enabled,
        ''' then downloads only the flagged nodes. A zero size returns success without showing a
        ''' dialog or downloading anything. listNodes is trimmed in place, so the caller's list
        ''' afterwards holds only the nodes that needed downloading.
        ''' </summary>
        Public Shared Function DownloadDataForNodeList(ByVal qtProject As VeltaLiaProject, ByVal listNodes As VeltaLiaGraphNodeList, Optional ByVal boolShowUI As Boolean = True) As String
            Dim strError As String = String.Empty

            'Calculate the download size of the modified nodes
            Dim numItems As Integer = 0
            Dim messages As New Global.Aldenor.Types.SwMessageCollection()
            ' The progress form is shown only when UI is enabled, so with boolShowUI False the
            ' whole download runs without any windows.
            Dim lngDownloadSize As Long = CalculateDownloadSize(qtProject, listNodes, messages, strError, numItems, True, boolShowUI)
            If strError <> String.Empty Then
                strError = "Unable to calculate total download size: " & strError
                Return strError
            ElseIf lngDownloadSize = 0 Then
                Return strError
            End If
            If boolShowUI AndAlso lngDownloadSize <> 0 Then
                'Format the text
                Dim strFormattedSize As String = Global.Aldenor.Types.SwString.StrFormatByteCount(lngDownloadSize)

                Dim viewer As New VeltaLiaMessageCollectionViewer()
                viewer(Global.Aldenor.Types.SwMessageType.swInformation) = "The total download size will be " & strFormattedSize
                viewer.Initialize(messages, "Download Project", , True, True)
                viewer.ShowDisplayButtons = False
                viewer.btnOK.Text = "Download"
                ' The confirmation stays on top until the user interacts with it, so it is not
                ' lost behind other windows.
                viewer.SetAlwaysOnTopUntilUserInteracts()
                Dim res As DialogResult = viewer.ShowDialog()
                If res = DialogResult.Cancel Then
                    strError = "The download has been canceled by the user."
                    Return strError
                End If
            End If

            ' A new collection keeps the download's messages apart from the size-calculation
            ' messages the user has just seen.
            messages = New Global.Aldenor.Types.SwMessageCollection()

            'Remove the nodes that do not need to be downloaded from the download list
            For intNode As Integer = listNodes.Count - 1 To 0 Step -1
                ' The loop runs from the last index down, so RemoveAt never shifts a position that
                ' is still to be visited; with three nodes, removing index 1 leaves index 0 where
                ' it was.
                If Not listNodes(intNode).NeedsDownloading Then
                    listNodes.RemoveAt(intNode)
                End If
            Next

            'Download data
            strError = DownloadNodeDataFromServer(qtProject, listNodes, messages, numItems, lngDownloadSize, boolShowUI)
            If strError <> String.Empty Then Return strError

            'Return the error message
            Return strError
        End Function

        ''' <summary>
        ''' Uploads local changes for a project the server already knows. boolShowProgress controls
        ''' the progress window, boolInteractive controls the dialogs, and boolSilent, which only
        ''' applies when boolInteractive is set, replaces the confirmation with an automatic skip
        ''' when there are conflicts. With boolInteractive False, nothing is confirmed and conflicts
        ''' do not prevent the upload.
        ''' </summary>
        Public Shared Function UploadChangesToServer(ByVal qtProject As VeltaLiaProject, Optional ByVal boolShowProgress As Boolean = True, Optional ByVal boolInteractive As Boolean = True, Optional ByVal boolSilent As Boolean = False) As String
            'Variables
            Dim strError As String = String.Empty

            'Show the progress form
            Dim frmProgress As New VeltaLiaProgressForm()
            frmProgress.Initialize(True)
            Dim qtDataTransfer As VeltaLiaNetworkDataTransfer = GetDataTransfer()
            frmProgress.Text = "Uploading Files for Project '" & qtProject.ProjectName & "'..."
            ' Show is used instead of ShowOnTop; always-on-top is switched on only around the size
            ' scan below.
            If boolShowProgress Then frmProgress.Show()

            frmProgress.MainMessage = "Getting Total Size for Files for Project '" & qtProject.ProjectName & "'..."
            Application.DoEvents()

            'Get the project/local node data
            strError = qtProject.EnsureGraphIsLoaded()
            If strError = String.Empty Then
                'Save the project to the local folder
                qtProject.SaveProjectToLocalFolder()

                'Get the nodes collection
                Aldenor.Windows.Forms.SwForm.SetAlwaysOnTop(frmProgress, True)
                Dim listUploadNodes As New VeltaLiaGraphNodeList()
                Dim messages As New Global.Aldenor.Types.SwMessageCollection()
                Dim timer As New Stopwatch()
                timer.Start()
                Dim numItems As Integer = 0
                ' Fills listUploadNodes and numItems for the upload step and collects conflict
                ' messages for the confirmation dialog.
                Dim lngUploadSize As Long = GetUploadDataSize(qtProject, listUploadNodes, numItems, frmProgress, messages)
                Aldenor.Windows.Forms.SwForm.SetAlwaysOnTop(frmProgress, False)
                If Not frmProgress.Abort Then
                    timer.Stop()
                    Dim span As TimeSpan = timer.Elapsed

                    'Format the text
                    Dim strFormattedUploadSize As String = Aldenor.Types.SwString.StrFormatByteCount(lngUploadSize)

                    'Notify the user via a dialog if necessary of the upload size and return an error if not
                    If boolInteractive Then
                        ' A zero upload size skips the confirmation dialog, and the empty list is
                        ' then handled by UploadNodeDataToServer.
                        ' A silent upload asks nothing: a project with conflicts is skipped.
                        If boolSilent Then
                            ' For example, 0 errors and 2 warnings give 2, which is above 0, so
                            ' the call returns "Skipped" without uploading anything.
                            If messages.ErrorCount + messages.WarningCount > 0 Then strError = "Skipped"
                        ElseIf lngUploadSize <> 0 Then
                            Dim viewer As New VeltaLiaMessageCollectionViewer()
                            viewer(Global.Aldenor.Types.SwMessageType.swInformation) = "The total upload size is " & strFormattedUploadSize
                            ' The error-type text adds "with conflicts" to the same size summary.
                            viewer(Global.Aldenor.Types.SwMessageType.swError) = "The total upload size is " & strFormattedUploadSize & " with conflicts"
                            viewer.Initialize(messages, "Upload Files", , True, True)
                            viewer.btnOK.Text = "Upload"
                            Dim res As DialogResult = viewer.ShowDialog()
                            If res = DialogResult.Cancel Then
                                strError = "The upload was canceled by the user"
                            End If
                        End If
                    End If

                    If strError = String.Empty Then
                        ' A server-only project has no local data to send, so it is refused here.
                        If qtProject.ProjectLocale = VeltaLiaProjectLocale.ServerOnly Then
                            strError = "This project '" & qtProject.ProjectName & "' only exists on the server.  It cannot be uploaded"
                        Else
                            ' The SSP file is uploaded only when the project is checked out by the
                            ' current user; otherwise only node data goes up.
                            If qtProject.CheckoutStatus = VeltaLiaProjectCheckoutStatus.CheckedOutMe Then
                                frmProgress.MainMessage = "Uploading Files for Project '" & qtProject.ProjectName & "'..."
                                frmProgress.ResetMainProgress()
                                frmProgress.MainProgressMaximum = 1
                                Application.DoEvents()

                                'Upload SSP file to server
                                strError = qtDataTransfer.UploadExistingSsp(qtProject.GetSspFileFullPath, qtProject.ProjectID)
                                If strError = String.Empty Then frmProgress.IncrementMainProgress()
                            End If

                            If strError = String.Empty Then
                                'Show progress
                                frmProgress.MainMessage = "Uploading Files for Project '" & qtProject.ProjectName & "'..."
                                Application.DoEvents()

                                messages = New Global.Aldenor.Types.SwMessageCollection()
                                ' Initialize is called again on the same form before the node
                                ' upload.
                                frmProgress.Initialize(True)
                                strError = UploadNodeDataToServer(messages, frmProgress, qtProject, listUploadNodes, numItems, lngUploadSize, qtDataTransfer)
                                If strError = String.Empty Then
                                    ' When the node upload is aborted without an error, the
                                    ' project is saved but LastUploadedDataST is left unchanged.
                                    If frmProgress.Abort Then
                                        qtProject.SaveProjectToLocalFolder()
                                    Else
                                        'Set the value for last upload time
                                        qtProject.LastUploadedDataST = VeltaLiaDatabase.GetServerDate()
                                        qtProject.SaveProjectToLocalFolder()

                                        ' The completion dialog appears only when progress is
                                        ' shown, the run is interactive and something was actually
                                        ' uploaded.
                                        If boolShowProgress AndAlso boolInteractive AndAlso lngUploadSize > 0 Then
                                            Dim viewer As New VeltaLiaMessageCollectionViewer()
                                            If lngUploadSize <> 0 Then
                                                viewer(Global.Aldenor.Types.SwMessageType.swInformation) = "The Project Files were Uploaded Successfully."
                                                viewer(Global.Aldenor.Types.SwMessageType.swError) = "The Project Files were Uploaded with Conflicts."
                                            Else
                                                viewer(Global.Aldenor.Types.SwMessageType.swInformation) = "There are no Files to Upload."
                                            End If
                                            viewer.Initialize(messages, "Project Upload Complete", , False, True)
                                            viewer.ShowDisplayButtons = False
                                            viewer.ShowDialog()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            'Close progress
            If Not frmProgress Is Nothing Then frmProgress.Close()

            ' A cancel overrides any other result and returns the fixed cancel text, even when an
            ' error was recorded earlier.
            If frmProgress.Abort Then
                VeltaLiaMessageBox.ShowMessage("The Upload was Canceled.")
                Return "The Upload was Canceled"
            End If

            'Return the error message
            Return strError
        End Function

        ''' <summary>
        ''' Sizes the whole graph: the live nodes first, then the recycled ones, with the progress
        ''' maximum set to the sum of both counts. The live nodes are copied into a
        ''' VeltaLiaGraphNodeList because that is the type GetNodeListUploadSize takes. An abort
        ''' returns 0, but nodes already added to listUploadNodes stay there.
        ''' </summary>
        Private Shared Function GetUploadDataSize(ByVal qtProject As VeltaLiaProject, ByVal listUploadNodes As VeltaLiaGraphNodeList, ByRef intItemCount As Integer, ByVal qtProgressForm As VeltaLiaProgressForm, ByVal messages As Global.Aldenor.Types.SwMessageCollection) As Long
            Dim lngUploadSize As Long = 0

            qtProgressForm.ResetMainProgress()
            qtProgressForm.MainProgressMaximum = qtProject.ProjectGraph.Nodes.Values.Count + qtProject.ProjectGraph.RecycledNodes.Count
            Dim listNodes As New VeltaLiaGraphNodeList()
            For Each qtNode As VeltaLiaGraphNode In qtProject.ProjectGraph.Nodes.Values
                listNodes.Add(qtNode)
            Next
            lngUploadSize = lngUploadSize + GetNodeListUploadSize(listNodes, listUploadNodes, intItemCount, qtProgressForm, messages)
            If qtProgressForm.Abort Then Return 0
            lngUploadSize = lngUploadSize + GetNodeListUploadSize(qtProject.ProjectGraph.RecycledNodes, listUploadNodes, intItemCount, qtProgressForm, messages)
            If qtProgressForm.Abort Then Return 0

            Return lngUploadSize
        End Function

        ''' <summary>
        ''' Adds up each node's upload size from all its data managers and adds the node to
        ''' listUploadNodes at most once, when any manager reports more than zero. For example,
        ''' managers reporting 0, 250 and 0 bytes add 250 to the total and add the node once; a node
        ''' whose managers all report 0 still advances the progress bar but is not added. An abort
        ''' returns 0 and the partial total is lost.
        ''' </summary>
        Private Shared Function GetNodeListUploadSize(ByVal listNodes As VeltaLiaGraphNodeList, ByVal listUploadNodes As VeltaLiaGraphNodeList, ByRef intItemCount As Integer, ByVal qtProgressForm As VeltaLiaProgressForm, ByVal messages As Global.Aldenor.Types.SwMessageCollection) As Long
            Dim lngUploadSize As Long = 0

            For Each qtNode As VeltaLiaGraphNode In listNodes
                qtProgressForm.IncrementMainProgress()
                Dim nodeUpload As Boolean = False
                For Each qtManager As IVeltaLiaNodeDataManager In qtNode.GetDataManagers
                    Dim size As Long = qtManager.GetTotalUploadSize(messages, intItemCount, "")
                    lngUploadSize += size
                    If size > 0 Then nodeUpload = True
                Next
                If nodeUpload Then listUploadNodes.Add(qtNode)

                If qtProgressForm.Abort Then Return 0
            Next
            Return lngUploadSize
        End Function

        ''' <summary>
        ''' Sends every collected node's data and then tells the server the node was modified. An
        ''' empty list does nothing and returns String.Empty. The progress form stays on top for the
        ''' whole transfer and is released at the end on every path.
        ''' </summary>
        Private Shared Function UploadNodeDataToServer(ByVal messages As Global.Aldenor.Types.SwMessageCollection, ByVal qtProgressForm As VeltaLiaProgressForm, ByVal qtProject As VeltaLiaProject, ByVal listUploadNodes As VeltaLiaGraphNodeList, ByRef intItemCount As Integer, ByVal lngFileSize As Long, ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer) As String
            Dim strError As String = String.Empty

            Aldenor.Windows.Forms.SwForm.SetAlwaysOnTop(qtProgressForm, True)

            'Do not go any further if there are no nodes to upload
            If listUploadNodes.Count <> 0 Then
                ' The bar is reset to the item count from the size scan; the managers advance it
                ' as they upload.
                qtProgressForm.ResetMainProgress(intItemCount)

                Dim i As Integer = 0

                Dim dtStart As DateTime = DateTime.Now

                'Loop through the modified nodes
                Dim boolStopped As Boolean = False
                For Each qtNode As VeltaLiaGraphNode In listUploadNodes
                    ' Abort is checked before each node, so a cancel never stops a node halfway
                    ' and returns no error text.
                    If qtProgressForm.Abort Then
                        boolStopped = True
                        Exit For
                    End If

                    ' An information line is added before each node so any conflict messages that
                    ' follow can be traced to that node.
                    messages.AddMessage("Uploading data for '" & qtNode.Name.Value & "'", Global.Aldenor.Types.SwMessageType.swInformation, 0, 0)

                    'Loop through the node data managers
                    For Each qtManager As IVeltaLiaNodeDataManager In qtNode.GetDataManagers
                        strError = qtManager.UploadChangesToServer(messages, qtProject.ProjectID, qtDataTransfer, qtProgressForm)
                        If strError <> String.Empty Then
                            boolStopped = True
                            Exit For
                        End If
                    Next qtManager
                    If boolStopped Then Exit For
                    ' The node is marked modified on the server only after all of its managers
                    ' have uploaded successfully; a node that fails partway is not marked.
                    strError = qtDataTransfer.GraphNodeModified(qtNode.QTNID.Value, qtProject.ProjectID)
                    If strError <> String.Empty Then
                        boolStopped = True
                        Exit For
                    End If
                Next qtNode

                If Not boolStopped Then
                    Dim dtEnd As DateTime = DateTime.Now

                    'Log the file uploading
                    If VeltaLiaGlobals.Current.LogFileTransfers Then qtDataTransfer.LogFileTransfer(VeltaLiaGlobals.Current.CurrentUser.UserId.Value, "FileUpload", dtStart, dtEnd, intItemCount, lngFileSize)
                End If
            End If

            Aldenor.Windows.Forms.SwForm.SetAlwaysOnTop(qtProgressForm, False)

            'Return the error message
            Return strError
        End Function

        ''' <summary>
        ''' Offers to remove every recycled node whose IsEmpty is true, after the user confirms with
        ''' the count. The nodes are gathered into a separate list first, so removal does not happen
        ''' while RecycledNodes itself is being enumerated. IsEmpty is checked again before each
        ''' removal, and the routine always returns String.Empty.
        ''' </summary>
        Public Shared Function PurgeRecycling(ByVal qtProject As VeltaLiaProject) As String
            Dim strError As String = String.Empty

            Dim numItems As Integer = 0
            Dim listPurgeableNodes As New VeltaLiaGraphNodeList()

            For Each qtNode As VeltaLiaGraphNode In qtProject.ProjectGraph.RecycledNodes
                If qtNode.IsEmpty Then listPurgeableNodes.Add(qtNode)
            Next

            If listPurgeableNodes.Count > 0 Then
                'Notify the user via a dialog
                Dim res As DialogResult = VeltaLiaMessageBox.ShowConfirmMessage("Do you want to purge " & listPurgeableNodes.Count & " empty items from the recycled items bin?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If res = DialogResult.Yes Then
                    For Each node As VeltaLiaGraphNode In listPurgeableNodes
                        If node.IsEmpty Then qtProject.ProjectGraph.RemoveFromRecycling(node)
                    Next
                End If
            End If
            Return strError
        End Function

        ''' <summary>
        ''' Reloads the project's server-side fields from the first row that qryVeltaLiaProjectsEx
        ''' returns for the project ID. If no row matches, the project is left unchanged and
        ''' String.Empty is returned; a query failure is returned as the error.
        ''' </summary>
        Public Shared Function RefreshServerProject(ByVal qtProject As VeltaLiaProject) As String
            Dim strError As String = String.Empty

            'Get the remote project information into a data table
            Dim dbConnection As Aldenor.Data.SwDbConnection = VeltaLiaDatabase.GetConnection()
            Dim strSql As String = "SELECT * FROM qryVeltaLiaProjectsEx WHERE ProjectId = " & qtProject.ProjectID
            Dim tbl As DataTable = dbConnection.ExecuteDataTable(strSql, "Projects", strError)
            If strError = String.Empty Then
                If tbl.Rows.Count > 0 Then
                    Dim row As DataRow = tbl.Rows(0)
                    qtProject.InitializeFromServer(row)
                End If
            End If

            Return strError
        End Function

        ''' <summary>
        ''' Deletes the project on the server first and stops there if that fails, so the local copy
        ''' is never removed on its own. The local project root is deleted only for a LocalAndServer
        ''' project; any other locale leaves local files untouched.
        ''' </summary>
        Public Shared Function DeleteServerProject(ByVal qtProject As VeltaLiaProject) As String
            Dim strError As String = String.Empty

            'Get the network data transfer object
            Dim qtDataTransfer As VeltaLiaNetworkDataTransfer = GetDataTransfer()

            strError = qtDataTransfer.DeleteProject(qtProject)
            If strError <> String.Empty Then Return strError

            If qtProject.ProjectLocale = VeltaLiaProjectLocale.LocalAndServer Then
                'Delete the project from the local hard drive
                Dim strProjectRoot As String = qtProject.FileManager.ProjectRoot
                strError = SwDirectory.DirectoryDelete(strProjectRoot, True)
                If strError <> String.Empty Then Return strError
            End If

            'Return the error message
            Return strError
        End Function
    End Class
End Namespace
