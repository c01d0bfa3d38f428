' Declares project-level sync over a VeltaLiaNetworkDataTransfer: uploading changes, downloading
' data and updating indexes, plus size totals for each direction.
Imports Aldenor.Types

Namespace Server
Public Interface IVeltaLiaNodeDataManager
    Function UploadChangesToServer(ByVal messages As SwMessageCollection, ByVal intProjectId As Integer, ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer, ByVal qtProgress As VeltaLiaProgressForm) As String
    Function UpdateIndexesFromServer(ByVal intProjectId As Integer, ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer, ByVal boolFirstTime As Boolean) As String
    Function DownloadDataFromServer(ByVal intProjectId As Integer, ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer, ByVal statusMessages As SwMessageCollection, ByVal qtProgress As VeltaLiaProgressForm) As String
    ''' <summary>
    ''' intItemCount is ByRef, so the item count comes back with the Long size. Only the download
    ''' total also needs the project id and the data transfer.
    ''' </summary>
    Function GetTotalUploadSize(ByVal messages As SwMessageCollection, ByRef intItemCount As Integer, Optional ByRef strError As String = "") As Long
    Function GetTotalDownloadSize(ByVal intProjectId As Integer, ByVal qtDataTransfer As VeltaLiaNetworkDataTransfer, ByVal messages As SwMessageCollection, ByRef intItemCount As Integer, Optional ByRef strError As String = "") As Long
End Interface
End Namespace
