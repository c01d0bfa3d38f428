' Runs a loop that repeats a notification pass until it is stopped. Each pass first replaces
' Counts with fresh subscription totals. It then queries the changed files and sends one mail per
' address. LastNotified is stamped on that address's subscriptions only after its mail has been
' sent. A pause request suspends the loop between passes.
Imports System.Threading
Imports Aldenor.Data
Imports Aldenor.Qt
Imports Aldenor.Qt.Server

''' <summary>
''' Every 5 minutes, mails each user who subscribed to a file (or to a folder, FileId empty) the
''' files changed since the last notice (deleted files left out), then records the notice.
''' </summary>
Public Class SwFileNotificationProcessor
    Inherits SwStudioServiceThread

    Public Property Counts As New SwFileNotificationCounts

    Public Sub New(studioService As AldenorWindowsService)
        MyBase.New(studioService)
    End Sub

    Protected Overrides ReadOnly Property ThreadName As String
        Get
            Return "File Notification Processor"
        End Get
    End Property

    Private Sub ProcessNotifications()
        Dim strError As String = String.Empty
        Dim conn As SwDbConnection = VeltaLiaDatabase.GetConnection()

        ' COUNT(FileId) skips NULLs, so it counts only file subscriptions, while the CASE sum
        ' counts folder subscriptions. For example, rows (user 1, file 7), (user 1, NULL) and
        ' (user 2, file 7) give Users 2, Files 2, Folders 1.
        Dim drCounts As DataRow = conn.ExecuteDataRow("SELECT COUNT(DISTINCT UserId) AS Users, COUNT(FileId) AS Files, SUM(CASE WHEN FileId IS NULL THEN 1 ELSE 0 END) AS Folders FROM VeltaLiaFileSubscriptions", strError)
        HandleError(strError)
        Counts = New SwFileNotificationCounts With {.NumberOfUsersWithSubscriptions = SwDataRow.GetIntegerValue(drCounts, "Users", 0, 0),
                                                    .NumberOfFileSubscriptions = SwDataRow.GetIntegerValue(drCounts, "Files", 0, 0),
                                                    .NumberOfFolderSubscriptions = SwDataRow.GetIntegerValue(drCounts, "Folders", 0, 0)}

        ' A folder subscription matches every file with the same NodeId and ProjectId. A NULL
        ' LastNotified means the subscription was never notified, so all of its non-deleted files
        ' qualify.
        Dim dt As DataTable = conn.ExecuteDataTable("SELECT s.SubscriptionId, u.EmailAddress, f.FileName FROM VeltaLiaFileSubscriptions s" &
                                                    " INNER JOIN VeltaLiaUsers u ON u.UserId = s.UserId" &
                                                    " INNER JOIN VeltaLiaFiles f ON (f.FileId = s.FileId OR (s.FileId IS NULL AND f.NodeId = s.NodeId AND f.ProjectId = s.ProjectId))" &
                                                    " WHERE (f.LastUpdated > s.LastNotified OR s.LastNotified IS NULL) AND f.Status <> 'Deleted'", strError)
        HandleError(strError)

        ' Distinct lists a file once even when both a file subscription and a folder subscription
        ' matched it.
        For Each userRows In dt.Rows.Cast(Of DataRow).GroupBy(Function(dr) SwDataRow.GetStringValue(dr, "EmailAddress", "", ""))
            Dim strBody As String = "These files have changed:" & vbCrLf & String.Join(vbCrLf, userRows.Select(Function(dr) vbTab & SwDataRow.GetStringValue(dr, "FileName", "", "")).Distinct)
            StudioService.ServiceSettings.SmtpServer.SendMail(StudioService.ServiceSettings.FromEmail, userRows.Key, String.Empty, VeltaLiaGlobals.Current.ApplicationTitle & " file notification", strBody, False, Nothing, strError)
            ' After a failed send, LastNotified is not changed, so the same files are reported
            ' again on the next pass.
            If strError <> String.Empty Then ProcessError(strError) : Continue For
            ' Distinct is needed because a folder subscription yields one row per changed file.
            For Each intId As Integer In userRows.Select(Function(dr) SwDataRow.GetIntegerValue(dr, "SubscriptionId", 0, 0)).Distinct
                ProcessError(VeltaLiaStudioSql.ExecuteNonQuery(conn, "UPDATE VeltaLiaFileSubscriptions SET LastNotified = GetDate() WHERE SubscriptionId = ?", intId))
            Next
        Next
    End Sub

    Protected Overrides Sub Execute()
        While Not Stopped
            Try
                ProcessNotifications()
            Catch ex As Exception
                ProcessException(ex)
            End Try

            ' WaitAny returns 0 for Stop, 1 for Pause, or a timeout after 300000 ms, which starts
            ' the next pass. On Pause it blocks until Stop or Continue is set, and it resets
            ' Continue so that a later pause waits again.
            If WaitHandle.WaitAny(New WaitHandle() {StopEvent, PauseEvent}, 300000) = 1 Then
                If WaitHandle.WaitAny(New WaitHandle() {StopEvent, ContinueEvent}) = 1 Then ContinueEvent.Reset()
            End If
        End While
    End Sub
End Class
