' Declares the calls for exchanging projects, SSP files, files and their versions, tasks, emails,
' passwords and graph nodes with a server. Per-node calls take an intNodeId and intProjectId pair.
' Calls that return a list, node or size pass a separate String back through ByRef strError, while
' the rest return a String directly.
Imports Aldenor.IO
Imports Aldenor.Qt.Node.Communications
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.ServerFiles
Imports Aldenor.Qt.Node.Tasks

Namespace Server
Public Interface IVeltaLiaDataTransferx
    ''' <summary>
    ''' strError is Optional and ByRef, so a caller may omit it; anything written to it is then
    ''' lost.
    ''' </summary>
    Function GetProjectList(Optional ByRef strError As String = "") As VeltaLiaProjectList
    ''' <summary>
    ''' Returns an Integer for a new SSP, while UploadExistingSsp takes the project id and returns a
    ''' String.
    ''' </summary>
    Function UploadNewSsp(ByVal strSspPath As String, Optional ByRef strError As String = "") As Integer
    Function UploadExistingSsp(ByVal strSspPath As String, ByVal intProjectId As Integer) As String
    Function CheckInProject(ByVal qtProject As VeltaLiaProject, ByVal intUserId As Integer) As String
    ''' <summary>
    ''' Only checkout takes strComputerName. Check-in, undo and override need just the project and
    ''' the user id.
    ''' </summary>
    Function CheckOutProject(ByVal qtProject As VeltaLiaProject, ByVal intUserId As Integer, ByVal strComputerName As String) As String
    Function UndoCheckout(ByVal qtProject As VeltaLiaProject, ByVal intUserId As Integer) As String
    Function OverrideCheckout(ByVal qtProject As VeltaLiaProject, ByVal intUserId As Integer) As String
    Function DownloadSspFile(ByVal qtProject As VeltaLiaProject) As String
    Function DeleteProject(ByVal qtProject As VeltaLiaProject) As String
    Function CalculateServerProjectsFileSize(ByRef strError As String) As VeltaLiaServerProjectFileSizeList
    ''' <summary>
    ''' lngFileSize is Long, so totals above Integer.MaxValue, 2147483647, still fit.
    ''' </summary>
    Function LogFileTransfer(ByVal intUserId As Integer, ByVal strTransferType As String, ByVal dtStart As DateTime, ByVal dtEnd As DateTime, ByVal intFileCount As Integer, ByVal lngFileSize As Long) As String
    ''' <summary>
    ''' strConflictMessage is ByRef and not Optional, so every caller must pass a variable. callback
    ''' has the same SwFile.FileSaveCallback type as in DownloadFile.
    ''' </summary>
    Function UploadFile(ByVal qtFile As VeltaLiaFileNode, ByVal intNodeId As Integer, ByVal intProjectId As Integer, ByVal qtFileChangeStatus As VeltaLiaFileChangeStatus, ByRef strConflictMessage As String, ByVal callback As SwFile.FileSaveCallback) As String
    Function UpdateFileProperties(ByVal qtFile As VeltaLiaFileNode) As String
    Function GetServerNodeFileList(ByVal intNodeId As Integer, ByVal intProjectId As Integer, ByRef strError As String) As VeltaLiaServerFileList
    Function DownloadFile(ByVal qtServerFile As VeltaLiaServerFileNode, ByVal strFileDestination As String, ByVal callback As SwFile.FileSaveCallback) As String
    Function InitializeDownloadSyncronization(ByVal intProjectId As Integer) As String
    Function CleanDownloadSyncronization() As String
    Function GetFileVersionHistory(ByVal intFileId As Integer, ByRef strError As String) As VeltaLiaFileVersionList
    Function DownloadFileVersion(ByVal qtVersion As VeltaLiaFileVersionNode, ByVal strDestinationFile As String) As String
    ''' <summary>
    ''' Takes a version node and returns a VeltaLiaServerFileNode, the type that DownloadFile
    ''' accepts.
    ''' </summary>
    Function MakeVersionCurrent(ByVal qtVersion As VeltaLiaFileVersionNode, ByRef strError As String) As VeltaLiaServerFileNode
    ''' <summary>
    ''' Takes VeltaLiaTaskChangeStatus, the task counterpart of the VeltaLiaFileChangeStatus that
    ''' UploadFile takes. Unlike UploadFile, it has no conflict message or callback.
    ''' </summary>
    Function UploadTask(ByVal qtTask As VeltaLiaTaskNode, ByVal intNodeId As Integer, ByVal intProjectId As Integer, ByVal qtTaskChangeStatus As VeltaLiaTaskChangeStatus) As String
    Function GetServerNodeTaskList(ByVal intNodeId As Integer, ByVal intProjectId As Integer, ByRef strError As String) As VeltaLiaTaskList
    Function UploadEmail(ByVal qtEmail As VeltaLiaEmailNode, ByVal intNodeId As Integer, ByVal intProjectId As Integer) As String
    ''' <summary>
    ''' The only list getter that also needs a VeltaLiaEmailManager.
    ''' </summary>
    Function GetServerNodeEmailList(ByVal intNodeId As Integer, ByVal intProjectId As Integer, ByVal qtEmailManager As VeltaLiaEmailManager, ByRef strError As String) As VeltaLiaEmailList
    Function DownloadEmailFile(ByVal strServerEmailFileName As String, ByVal intNodeId As Integer, ByVal intProjectId As Integer, ByVal strEmailDestination As String, ByRef strError As String) As String
    Function AddPassword(ByVal qtPassword As VeltaLiaPasswordNode, ByVal intNodeId As Integer, ByVal intProjectId As Integer) As String
    Function GetPasswordList(ByVal intNodeId As Integer, ByVal intProjectId As Integer, ByVal boolShowInactiveUsers As Boolean, Optional ByRef strError As String = "") As VeltaLiaPasswordList
    Function LogPasswordAction(ByVal intPasswordId As Integer, ByVal strAction As String) As String
    Function UpdatePassword(ByVal qtPassword As VeltaLiaPasswordNode) As String
    Function UpdatePasswordDescription(ByVal qtPassword As VeltaLiaPasswordNode) As String
    Function SetPasswordUserActive(ByVal qtPassword As VeltaLiaPasswordNode, ByVal boolIsActive As Boolean) As String
    Function GraphNodeModified(ByVal intNodeId As Integer, ByVal intProjectId As Integer) As String
    ''' <summary>
    ''' Takes the project object and a DateTime instead of node and project ids, unlike
    ''' GraphNodeModified.
    ''' </summary>
    Function GetModifiedGraphNodes(ByVal qtProject As VeltaLiaProject, ByVal dtLastDownloaded As DateTime, ByRef strError As String) As VeltaLiaGraphNodeList
End Interface
End Namespace
