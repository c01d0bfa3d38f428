' Declares the server operations the client can call, grouped into projects, files, tasks, emails,
' passwords and graph nodes. Calls that return a data object, such as a list or a server file
' node, report failures through a ByRef strError. Most other calls hand back a String directly.
' Calls for a single node identify it by a node id plus a project id, while project-level calls
' take a whole VeltaLiaProject.
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.ServerFiles
Imports Aldenor.Qt.Node.Tasks
Imports Aldenor.Qt.Node
Imports System.ServiceProcess
Imports Aldenor.Qt.Node.Communications
Imports Aldenor.Qt.Node.Graph

Namespace Server

    Public Interface IVeltaLiaDataTransfer

        ''' <summary>
        ''' strError is Optional here, as it is on UploadNewSsp and GetPasswordList, so a caller may
        ''' leave it out.
        ''' </summary>
        Function GetProjectList(Optional ByRef strError As String = "") As VeltaLiaProjectList

        ''' <summary>
        ''' Returns an Integer rather than a String and takes no project id, while UploadExistingSsp
        ''' names its target project and reports only through its String result.
        ''' </summary>
        Function UploadNewSsp(ByVal strSspPath As String, Optional ByRef strError As String = "") As Integer

        Function UploadExistingSsp(ByVal strSspPath As String,
                                   ByVal intProjectId As Integer) As String

        Function CheckInProject(ByVal qtProject As VeltaLiaProject,
                                ByVal intUserId As Integer) As String

        ''' <summary>
        ''' Of the checkout calls, only this one takes the computer name as well as the user id.
        ''' </summary>
        Function CheckOutProject(ByVal qtProject As VeltaLiaProject,
                                 ByVal intUserId As Integer,
                                 ByVal strComputerName As String) As String

        Function UndoCheckout(ByVal qtProject As VeltaLiaProject,
                              ByVal intUserId As Integer) As String

        Function OverrideCheckout(ByVal qtProject As VeltaLiaProject,
                                  ByVal intUserId As Integer) As String

        ''' <summary>
        ''' DownloadSspFile and DeleteProject take just the project, with no user id.
        ''' </summary>
        Function DownloadSspFile(ByVal qtProject As VeltaLiaProject) As String

        Function DeleteProject(ByVal qtProject As VeltaLiaProject) As String

        ''' <summary>
        ''' strError is ByRef but not Optional here, so every caller must supply a variable for it.
        ''' </summary>
        Function CalculateServerProjectsFileSize(ByRef strError As String) As VeltaLiaServerProjectFileSizeList

#Region " Files "

        ''' <summary>
        ''' Conflict text comes back in strConflictMessage, separate from the returned String, so a
        ''' caller has two outputs to read.
        ''' </summary>
        Function UploadFile(ByVal qtFile As VeltaLiaFileNode,
                            ByVal intNodeId As Integer,
                            ByVal intProjectId As Integer,
                            ByVal qtFileChangeStatus As VeltaLiaFileChangeStatus,
                            ByRef strConflictMessage As String) As String

        Function UpdateFileProperties(ByVal qtFile As VeltaLiaFileNode) As String

        Function GetServerNodeFileList(ByVal intNodeId As Integer,
                                       ByVal intProjectId As Integer,
                                       ByRef strError As String) As VeltaLiaServerFileList

        Function DownloadFile(ByVal qtServerFile As VeltaLiaServerFileNode, ByVal strFileDestination As String) As String

        ''' <summary>
        ''' The initialize call takes a project id, while the clean call takes no arguments.
        ''' </summary>
        Function InitializeDownloadSyncronization(ByVal intProjectId As Integer) As String

        Function CleanDownloadSyncronization() As String

        Function GetFileVersionHistory(ByVal intFileId As Integer,
                                       ByRef strError As String) As VeltaLiaFileVersionList

        Function DownloadFileVersion(ByVal qtVersion As VeltaLiaFileVersionNode,
                                     ByVal strDestinationFile As String) As String

        ''' <summary>
        ''' Maps a version node to a VeltaLiaServerFileNode and reports failures through strError
        ''' instead of a String result.
        ''' </summary>
        Function MakeVersionCurrent(ByVal qtVersion As VeltaLiaFileVersionNode,
                                    ByRef strError As String) As VeltaLiaServerFileNode

#End Region

#Region " Tasks "

        ''' <summary>
        ''' Unlike UploadFile, a task upload has no conflict output, only its String result.
        ''' </summary>
        Function UploadTask(ByVal qtTask As VeltaLiaTaskNode,
                            ByVal intNodeId As Integer,
                            ByVal intProjectId As Integer,
                            ByVal qtTaskChangeStatus As VeltaLiaTaskChangeStatus) As String

        Function GetServerNodeTaskList(ByVal intNodeId As Integer, ByVal intProjectId As Integer, ByRef strError As String) As VeltaLiaTaskList

#End Region

#Region " Emails "

        ''' <summary>
        ''' An email upload takes no change status, unlike file and task uploads.
        ''' </summary>
        Function UploadEmail(ByVal qtEmail As VeltaLiaEmailNode,
                             ByVal intNodeId As Integer,
                             ByVal intProjectId As Integer) As String

        ''' <summary>
        ''' The only list call here that needs a caller-supplied VeltaLiaEmailManager.
        ''' </summary>
        Function GetServerNodeEmailList(ByVal intNodeId As Integer,
                                        ByVal intProjectId As Integer,
                                        ByVal qtEmailManager As VeltaLiaEmailManager,
                                        ByRef strError As String) As VeltaLiaEmailList

        ''' <summary>
        ''' Identifies the email by its server file name plus the node and project ids, and returns
        ''' both a String result and a ByRef strError.
        ''' </summary>
        Function DownloadEmailFile(ByVal strServerEmailFileName As String,
                                   ByVal intNodeId As Integer,
                                   ByVal intProjectId As Integer,
                                   ByVal strEmailDestination As String,
                                   ByRef strError As String) As String

#End Region

#Region " Passwords "

        ''' <summary>
        ''' Of the password writes, only adding takes node and project ids; the update calls take
        ''' just the password node.
        ''' </summary>
        Function AddPassword(ByVal qtPassword As VeltaLiaPasswordNode,
                             ByVal intNodeId As Integer,
                             ByVal intProjectId As Integer) As String

        ''' <summary>
        ''' boolShowInactiveUsers is required and comes before the Optional strError, because
        ''' optional parameters must come last.
        ''' </summary>
        Function GetPasswordList(ByVal intNodeId As Integer, ByVal intProjectId As Integer, ByVal boolShowInactiveUsers As Boolean, Optional ByRef strError As String = "") As VeltaLiaPasswordList

        ''' <summary>
        ''' Identifies the password by its id alone and takes the action as free text.
        ''' </summary>
        Function LogPasswordAction(ByVal intPasswordId As Integer, ByVal strAction As String) As String

        Function UpdatePassword(ByVal qtPassword As VeltaLiaPasswordNode) As String

        Function UpdatePasswordDescription(ByVal qtPassword As VeltaLiaPasswordNode) As String

        Function SetPasswordUserActive(ByVal qtPassword As VeltaLiaPasswordNode, ByVal boolIsActive As Boolean) As String

#End Region

#Region " Graph Nodes "

        ''' <summary>
        ''' Takes ids only, while GetModifiedGraphNodes takes the whole VeltaLiaProject and a date.
        ''' </summary>
        Function GraphNodeModified(ByVal intNodeId As Integer,
                                   ByVal intProjectId As Integer) As String

        ''' <summary>
        ''' strError here is ByRef and not Optional, so callers always pass a variable for it.
        ''' </summary>
        Function GetModifiedGraphNodes(ByVal qtProject As VeltaLiaProject,
                                       ByVal dtLastDownloaded As Date,
                                       ByRef strError As String) As VeltaLiaGraphNodeList

#End Region

    End Interface

End Namespace
