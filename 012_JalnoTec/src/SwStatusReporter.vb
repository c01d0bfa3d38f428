Imports System.Threading

''' <summary>
''' Counts the e-mail monitor's work and writes the totals to the service log once an hour,
''' together with the file notification counts when that processor runs.
''' </summary>
Public Class SwStatusReporter
    Inherits SwStudioServiceThread

    Private mvarNumberOfFolderScans As Integer
    Private mvarNumberOfFilesProcessed As Integer
    Private mvarFilesRejected As Integer

    Public Sub New(studioService As AldenorWindowsService)
        MyBase.New(studioService)
    End Sub

    Protected Overrides ReadOnly Property ThreadName As String
        Get
            Return "Status Reporter"
        End Get
    End Property

    Public Sub IncrementNumberOfFolderScans()
        Interlocked.Increment(mvarNumberOfFolderScans)
    End Sub

    Public Sub IncrementNumberOfFilesProcessed()
        Interlocked.Increment(mvarNumberOfFilesProcessed)
    End Sub

    Public Sub IncrementFilesRejected()
        Interlocked.Increment(mvarFilesRejected)
    End Sub

    Private Sub ReportStatus()
        Dim strStatus As String = $"Folder scans: {mvarNumberOfFolderScans}, files processed: {mvarNumberOfFilesProcessed}, files rejected: {mvarFilesRejected}"
        Dim counts As SwFileNotificationCounts = StudioService.FileNotificationProcessor?.Counts
        If counts IsNot Nothing Then
            strStatus &= $", users with subscriptions: {counts.NumberOfUsersWithSubscriptions}, file subscriptions: {counts.NumberOfFileSubscriptions}, folder subscriptions: {counts.NumberOfFolderSubscriptions}"
        End If
        LogEntry(strStatus)
    End Sub

    Protected Overrides Sub Execute()
        While Not Stopped
            ' A timeout reports; a pause waits for continue or stop; a stop ends the loop.
            If WaitHandle.WaitAny(New WaitHandle() {StopEvent, PauseEvent}, 3600000) = WaitHandle.WaitTimeout Then
                ReportStatus()
            ElseIf Paused Then
                If WaitHandle.WaitAny(New WaitHandle() {StopEvent, ContinueEvent}) = 1 Then ContinueEvent.Reset()
            End If
        End While
        ReportStatus()
    End Sub
End Class
