' Keeps one graph node's tasks in memory, loads them lazily from an XML file in the node's managed
' folder, and writes the whole list back after each change. Locally created tasks take negative
' ids from a counter that is saved with the file. TaskStatus, together with the gap between
' LastModifiedDate and OriginalModifiedDate, decides what GetChangeStatus reports.
' UpdateIndexesFromServer pulls in newer server copies and drops tasks the server no longer has.
' UploadChangesToServer pushes new, modified and deleted tasks out, and both save afterwards. A
' failed read of an existing file blocks saving until a later load succeeds.
Imports Aldenor.Enums
Imports System.Xml
Imports Aldenor.Types
Imports Aldenor.IO
Imports Aldenor.Xml
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Net.Ftp


Namespace Node.Tasks
    Public Class VeltaLiaTaskManager
        Implements IVeltaLiaNodeDataManager
        Private Class ManagedFiles
            Public Const TaskXmlFile As String = "_~Tasks.xml"
        End Class
        Private mvarTaskList As VeltaLiaTaskList
        Private mvarQtNode As VeltaLiaGraphNode
        ''' <summary>
        ''' Next id for a local task. It counts down from -1 so local ids stay negative, and it is
        ''' written to the root TaskId attribute so numbering resumes after a reload.
        ''' </summary>
        Private mvarCurrentTaskId As Integer = -1
        Private mvarIsLoaded As Boolean = False
        ''' <summary>
        ''' Set when an existing task file could not be read; SaveTaskList then refuses to write, so
        ''' the file on disk is not replaced by the in-memory list.
        ''' </summary>
        Private mvarLoadFailed As Boolean = False

        Public Sub New(ByVal qtn As VeltaLiaGraphNode)
            mvarTaskList = New VeltaLiaTaskList
            mvarQtNode = qtn
        End Sub

        Public Function CreateTask() As VeltaLiaTaskNode
            Dim result As New VeltaLiaTaskNode
            result.ParentNode = mvarQtNode
            InitializeNewTask(result)
            mvarTaskList.Add(result)
            ' Set after the Add, so MaxDisplayOrder also sees the new node's own value; with
            ' existing orders 1 to 4 the new task normally gets 5.
            result.DisplayOrder.Value = mvarTaskList.MaxDisplayOrder + 1
            Return result
        End Function

        Public Function CreateTask(ByVal strDescription As String, Optional ByVal boolIsTask As Boolean = True) As VeltaLiaTaskNode
            Dim result As VeltaLiaTaskNode = CreateTask()
            result.Description.Value = strDescription
            result.OriginalModifiedDate.Value = Date.Now
            If Not VeltaLiaGlobals.Current.CurrentUser Is Nothing Then result.CreatedBy.Value = VeltaLiaGlobals.Current.CurrentUser.UserId.Value
            result.Priority.Value = 1
            ' Same text as VeltaLiaTaskStatus.NotStarted.
            result.Status.Value = "Not Started"
            result.IsTask.Value = boolIsTask
            ' This overload saves at once; the parameterless one leaves saving to the caller.
            SaveTaskList()
            Return result
        End Function

        Private Sub InitializeNewTask(ByVal qtTask As VeltaLiaTaskNode)
            ' Takes the counter, then decrements it: the first new task gets -1, the next -2, and
            ' so on.
            qtTask.TaskId.Value = mvarCurrentTaskId
            mvarCurrentTaskId -= 1
            qtTask.TaskStatus.Value = VeltaLiaTaskSynchStatus.NewTask
            qtTask.OriginalModifiedDate.Value = Date.Now
            If Not VeltaLiaGlobals.Current.CurrentUser Is Nothing Then qtTask.CreatedBy.Value = VeltaLiaGlobals.Current.CurrentUser.UserId.Value
            qtTask.CreationDate.Value = Date.Now
        End Sub

        ''' <summary>
        ''' Only a positive id is replaced; zero or negative ids are left alone. Re-marking the task
        ''' NewTask makes the next upload send it as new.
        ''' </summary>
        Public Sub AssignerNegativeTaskId(ByVal qtTask As VeltaLiaTaskNode)
            If qtTask.TaskId.Value > 0 Then
                qtTask.TaskId.Value = mvarCurrentTaskId
                mvarCurrentTaskId -= 1
                qtTask.TaskStatus.Value = VeltaLiaTaskSynchStatus.NewTask
            End If
        End Sub

        ''' <summary>
        ''' Virtual tasks are never written to the file or counted for upload. Clearing the flag and
        ''' giving the task a fresh negative id and NewTask status brings it into the next save and
        ''' upload.
        ''' </summary>
        Public Sub PromoteVirtualTask(ByVal qtVirtualTask As VeltaLiaTaskNode)
            qtVirtualTask.IsVirtualTask.Value = False
            InitializeNewTask(qtVirtualTask)
        End Sub

        Public Function DeleteTask(ByVal qtTask As VeltaLiaTaskNode) As String
            Dim strError As String = String.Empty
            ' A soft delete: the task stays in the list and in the file. The newer
            ' LastModifiedDate makes GetChangeStatus report Deleted, or DoesNotExist for a
            ' negative id, until UploadChangesToServer removes it.
            qtTask.TaskStatus.Value = VeltaLiaTaskSynchStatus.Deleted
            qtTask.LastModifiedDate.Value = Date.Now
            SaveTaskList()
            Return strError
        End Function

        Public Function GetTaskList() As VeltaLiaTaskList
            If mvarIsLoaded = False Then
                Dim strXmlFile As String = GetXmlTaskFile()
                Dim strLoadError As String = LoadFromXmlFile(strXmlFile)
                ' A missing file also returns an error, but only an error on a file that exists
                ' counts as a failed load. A missing file leaves the list as it is and is treated
                ' as loaded.
                mvarLoadFailed = strLoadError <> String.Empty AndAlso SwFile.FileExists(strXmlFile)
                ' mvarIsLoaded stays False here, so the next call tries the load again.
                If mvarLoadFailed Then Return mvarTaskList
                mvarIsLoaded = True
                ' Tasks stored with DisplayOrder 0 are numbered once after loading and saved
                ' straight away.
                Dim boolFillDisplayOrder = mvarTaskList.FillInDisplayOrder()
                If boolFillDisplayOrder Then SaveTaskList()
            End If
            Return mvarTaskList
        End Function

        Public Function FindTaskByName(ByVal strName As String, Optional ByVal boolSearchDeleted As Boolean = False) As VeltaLiaTaskNode
            Return GetTaskList.FindByName(strName, boolSearchDeleted)
        End Function

#Region "Load From XML File"
        Private Overloads Function GetXmlTaskFile(Optional ByVal boolEnsureFolderExists As Boolean = False) As String
            Return mvarQtNode.FileManager.GetNodeManagedFile(ManagedFiles.TaskXmlFile, boolEnsureFolderExists)
        End Function

        Private Function LoadFromXmlFile(ByVal strXmlFile As String) As String
            Dim strError As String = String.Empty
            If SwFile.FileExists(strXmlFile) Then
                ' Any tasks already in memory are discarded once the file is found, before the XML
                ' is parsed.
                mvarTaskList.Clear()
                Dim xmlDoc As XmlDocument = SwXml.Load(strXmlFile, strError)
                If strError <> String.Empty Then Return strError
                Dim xmlNodeCount As XmlNode
                xmlNodeCount = xmlDoc.SelectSingleNode("/Tasks/@TaskId")
                ' Restores the id counter from the root attribute; without that attribute the
                ' counter keeps its current value.
                If Not xmlNodeCount Is Nothing Then mvarCurrentTaskId = CInt(xmlNodeCount.InnerText)
                Dim xmlTaskList As XmlNodeList
                xmlTaskList = xmlDoc.SelectNodes("/Tasks/Task")
                For Each n As System.Xml.XmlElement In xmlTaskList
                    ' A Task element without a TaskId attribute gets id 0.
                    Dim intTaskId As Integer = SwXml.GetAttributeInteger(n, "TaskId", 0)
                    'Load each task from the xml
                    Dim qtTask As New VeltaLiaTaskNode
                    qtTask.ParentNode = mvarQtNode
                    qtTask.TaskId.Value = intTaskId
                    qtTask.LoadFromXml(n, True)
                    mvarTaskList.Add(qtTask)
                Next
            Else
                strError = "The task file does not exist"
            End If
            Return strError
        End Function
#End Region

#Region "Save To XML File"
        Public Function SaveTaskList() As String
            Dim strError As String = String.Empty
            Dim strFile As String = GetXmlTaskFile(True)
            ' The path is resolved first, with folder creation requested, but nothing is written
            ' when the last load failed.
            If mvarLoadFailed Then Return "The task file could not be read"
            strError = SaveToXmlFile(strFile)
            Return strError
        End Function

        'Saves everything to an XML file
        Private Function SaveToXmlFile(ByVal strXmlFile As String) As String
            Dim strError As String = String.Empty

            Dim xmlDoc As New XmlDocument()
            Dim eTasks As XmlElement = xmlDoc.CreateElement("Tasks")
            ' The counter goes on the root so new ids keep counting down across sessions. Deleted
            ' tasks are still written here; virtual ones are not.
            SwXml.SetAttributeValue(eTasks, "TaskId", mvarCurrentTaskId.ToString, True)
            xmlDoc.AppendChild(eTasks)
            For Each t In mvarTaskList
                If (t.IsVirtualTask.Value = False) Then
                    Dim eTask As XmlElement = xmlDoc.CreateElement("Task")
                    SwXml.SetAttributeValue(eTask, "TaskId", t.TaskId.Value.ToString, True)
                    t.SaveToXml(eTask)
                    eTasks.AppendChild(eTask)
                End If
            Next
            ' The hidden flag is cleared before XmlDocument.Save and set again afterwards, because
            ' .NET refuses to overwrite a hidden file when creating it anew.
            SwFile.FileSetHidden(strXmlFile, False)
            xmlDoc.Save(strXmlFile)
            SwFile.FileSetHidden(strXmlFile, True)
            Return strError
        End Function
#End Region

#Region "Synchronization with Web Server"

        ''' <summary>
        ''' Merges the server's task list for this node into the client list. The client list is the
        ''' manager's own list, so changes land in memory and are saved once at the end if anything
        ''' changed.
        ''' </summary>
        Public Function UpdateIndexesFromServer(ByVal intProjectId As Integer, ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer, ByVal boolFirstTime As Boolean) As String Implements IVeltaLiaNodeDataManager.UpdateIndexesFromServer
            Dim strError As String = String.Empty
            Dim boolResynchTaskList As Boolean = False
            Dim missingServerTaskList As New VeltaLiaTaskList
            Dim clientTaskList As VeltaLiaTaskList = GetTaskList()
            Dim serverTaskList As VeltaLiaTaskList = qtDataTransfer.GetServerNodeTaskList(mvarQtNode.QTNID.Value, intProjectId, strError)
            If strError <> String.Empty Then Return strError

            'Compare the tasks to the ones on the server
            For Each t In clientTaskList
                Dim serverTask As VeltaLiaTaskNode = serverTaskList.FindById(t.TaskId.Value)
                If Not serverTask Is Nothing Then
                    Dim dateServer As Date = serverTask.ServerDate.Value
                    ' A server copy replaces the local fields only when its ServerDate is strictly
                    ' later; equal or older server dates keep local edits. Setting
                    ' LastModifiedDate equal to OriginalModifiedDate afterwards makes a Normal
                    ' task report no change, so it is not uploaded back.
                    If dateServer.CompareTo(t.ServerDate.Value) > 0 Then
                        t.DisplayOrder.Value = serverTask.DisplayOrder.Value
                        t.Description.Value = serverTask.Description.Value
                        t.Note.Value = serverTask.Note.Value
                        t.IsTask.Value = serverTask.IsTask.Value
                        t.IsComplete.Value = serverTask.IsComplete.Value
                        t.Status.Value = serverTask.Status.Value
                        t.Priority.Value = serverTask.Priority.Value
                        t.DueDate.Value = serverTask.DueDate.Value
                        t.CompletionDate.Value = serverTask.CompletionDate.Value
                        t.AssignedTo.Value = serverTask.AssignedTo.Value
                        Dim dateNow As DateTime = DateTime.Now
                        t.LastDownloaded.Value = dateNow
                        t.OriginalModifiedDate.Value = dateNow
                        t.LastModifiedDate.Value = dateNow
                        t.ServerDate.Value = serverTask.ServerDate.Value
                        boolResynchTaskList = True
                    End If
                Else
                    'Tasks no longer on the server (other than new ones) will be removed
                    If t.TaskStatus.Value <> VeltaLiaTaskSynchStatus.NewTask Then
                        missingServerTaskList.Add(t)
                    End If
                End If
            Next
            'Indicates items that haven't been downloaded yet
            For Each t In serverTaskList
                ' Server tasks with no matching client id are added as Normal with equal modified
                ' dates. Since each one joins clientTaskList, a later server entry with the same
                ' id is skipped.
                If clientTaskList.FindById(t.TaskId.Value) Is Nothing Then
                    t.LastDownloaded.Value = Now
                    t.OriginalModifiedDate.Value = Now
                    t.LastModifiedDate.Value = Now
                    t.TaskStatus.Value = VeltaLiaTaskSynchStatus.Normal
                    clientTaskList.Add(t)
                    boolResynchTaskList = True
                End If
            Next
            'Remove any items that the server determines need to be deleted
            For Each t In missingServerTaskList
                ' Removal waits until after the first loop, because removing from a List while For
                ' Each walks it throws InvalidOperationException.
                clientTaskList.Remove(t)
                boolResynchTaskList = True
            Next
            If boolResynchTaskList Then SaveTaskList()
            Return strError
        End Function


        ''' <summary>
        ''' Task data arrives through UpdateIndexesFromServer, so this reports no download size and
        ''' leaves intItemCount unchanged, and DownloadDataFromServer does nothing.
        ''' </summary>
        Public Function GetTotalDownloadSize(ByVal intProjectId As Integer, ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer, ByVal messages As SwMessageCollection, ByRef intItemCount As Integer, Optional ByRef strError As String = "") As Long Implements IVeltaLiaNodeDataManager.GetTotalDownloadSize
            Return 0
        End Function

        Public Function DownloadDataFromServer(ByVal intProjectId As Integer, ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer, ByVal statusMessages As SwMessageCollection, ByVal qtProgress As VeltaLiaProgressForm) As String Implements IVeltaLiaNodeDataManager.DownloadDataFromServer
            Return String.Empty
        End Function
        Public Function UploadChangesToServer(ByVal messages As SwMessageCollection, ByVal intProjectId As Integer, ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer, ByVal qtProgress As VeltaLiaProgressForm) As String Implements IVeltaLiaNodeDataManager.UploadChangesToServer
            Dim strError As String = String.Empty
            Dim boolResynchTaskList As Boolean = False
            Dim clientTaskList As VeltaLiaTaskList = GetTaskList()
            Dim toBeRemovedFromTaskList As New VeltaLiaTaskList
            For Each t In clientTaskList
                ' New, modified and deleted tasks are uploaded one at a time, each advancing the
                ' main progress bar. Tasks reported as DoesNotExist are only dropped locally.
                Dim changeStatus As VeltaLiaTaskChangeStatus = GetChangeStatus(t)
                Select Case changeStatus
                    Case VeltaLiaTaskChangeStatus.NewTask, VeltaLiaTaskChangeStatus.Modified, VeltaLiaTaskChangeStatus.Deleted
                        qtProgress.IncrementMainProgress()
                        strError = qtDataTransfer.UploadTask(t, mvarQtNode.QTNID.Value, intProjectId, changeStatus)
                        ' The first upload error ends the pass and is returned without reaching
                        ' the save below.
                        If strError <> String.Empty Then Return strError
                        Dim dateNow As DateTime = DateTime.Now
                        ' Equal dates after a successful upload make the task report no change
                        ' until it is edited again.
                        t.OriginalModifiedDate.Value = dateNow
                        t.LastModifiedDate.Value = dateNow
                        t.LastUploaded.Value = dateNow

                        'Once a task has been deleted, remove it from the task list
                        If changeStatus = VeltaLiaTaskChangeStatus.Deleted Then
                            toBeRemovedFromTaskList.Add(t)
                        ElseIf changeStatus = VeltaLiaTaskChangeStatus.NewTask Then
                            t.TaskStatus.Value = VeltaLiaTaskSynchStatus.Normal
                        End If
                        boolResynchTaskList = True
                    Case VeltaLiaTaskChangeStatus.DoesNotExist
                        'Remove non-existing tasks from the client
                        toBeRemovedFromTaskList.Add(t)
                End Select
            Next
            'Remove any items that the client previously deleted
            For Each t In toBeRemovedFromTaskList
                ' Removal is deferred for the same reason as in UpdateIndexesFromServer.
                clientTaskList.Remove(t)
                boolResynchTaskList = True
            Next
            If boolResynchTaskList Then SaveTaskList()

            Return strError
        End Function
        Public Function GetTotalUploadSize(ByVal messages As SwMessageCollection, ByRef intItemCount As Integer, Optional ByRef strError As String = "") As Long Implements IVeltaLiaNodeDataManager.GetTotalUploadSize
            ' Each pending upload is estimated at a flat 500, and intItemCount is added to, not
            ' reset. Example: two modified tasks and one new task add 1500 and 3. The message is
            ' added only when something is pending.
            Dim result As Long = 0
            For Each t In GetTaskList()
                If Not t.IsVirtualTask.Value Then
                    Select Case GetChangeStatus(t)
                        Case VeltaLiaTaskChangeStatus.NewTask, VeltaLiaTaskChangeStatus.Modified, VeltaLiaTaskChangeStatus.Deleted
                            result += 500
                            intItemCount += 1
                    End Select
                End If
            Next
            If result > 0 Then messages.AddMessage("Task updates for '" & mvarQtNode.Name.Value & "'", SwMessageType.OK, 0, 0)
            Return result
        End Function

        ''' <summary>
        ''' Virtual tasks, and any status other than the three handled here, give NoChange.
        ''' </summary>
        Private Function GetChangeStatus(ByVal qtTask As VeltaLiaTaskNode) As VeltaLiaTaskChangeStatus
            If Not qtTask.IsVirtualTask.Value Then
                Select Case qtTask.TaskStatus.Value
                    Case VeltaLiaTaskSynchStatus.NewTask
                        Return VeltaLiaTaskChangeStatus.NewTask
                    Case VeltaLiaTaskSynchStatus.Normal
                        ' Example: OriginalModifiedDate 10:00 and LastModifiedDate 10:05 give
                        ' Modified; equal dates give NoChange.
                        If qtTask.LastModifiedDate.Value.CompareTo(qtTask.OriginalModifiedDate.Value) > 0 Then
                            Return VeltaLiaTaskChangeStatus.Modified
                        End If
                        Return VeltaLiaTaskChangeStatus.NoChange
                    Case VeltaLiaTaskSynchStatus.Deleted
                        ' A negative id gives DoesNotExist whatever the dates, so
                        ' UploadChangesToServer drops the task locally without sending a delete.
                        If (qtTask.TaskId.Value < 0) Then Return VeltaLiaTaskChangeStatus.DoesNotExist
                        If qtTask.LastModifiedDate.Value.CompareTo(qtTask.OriginalModifiedDate.Value) > 0 Then
                            Return VeltaLiaTaskChangeStatus.Deleted
                        End If
                        Return VeltaLiaTaskChangeStatus.NoChange
                End Select
            End If
            Return VeltaLiaTaskChangeStatus.NoChange
        End Function


#End Region


    End Class

End Namespace
