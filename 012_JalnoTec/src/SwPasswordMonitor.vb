Imports System.Threading
Imports Aldenor.Data
Imports Aldenor.Qt.Server

''' <summary>
''' Once an hour, reports the active device passwords that still belong to users who are no longer
''' active, so that they can be changed.
''' </summary>
Public Class SwPasswordMonitor
    Inherits SwStudioServiceThread

    Public Sub New(studioService As AldenorWindowsService)
        MyBase.New(studioService)
    End Sub

    Protected Overrides ReadOnly Property ThreadName As String
        Get
            Return "Password Monitor"
        End Get
    End Property

    Private Sub CheckPasswords()
        Dim strError As String = String.Empty
        Dim conn As SwDbConnection = VeltaLiaDatabase.GetConnection()
        Dim intCount As Integer = conn.ExecuteScalarInteger("SELECT COUNT(*) FROM VeltaLiaPasswordUsers AS USERS INNER JOIN VeltaLiaPasswords AS PASS ON USERS.PasswordUserId = PASS.PasswordUserId WHERE PASS.Active = 1 AND USERS.ActiveUser = 0", strError)
        HandleError(strError)
        If intCount > 0 Then ProcessError(intCount & " active password(s) belong to users who are no longer active")
    End Sub

    Protected Overrides Sub Execute()
        While Not Stopped
            Try
                CheckPasswords()
            Catch ex As Exception
                ProcessException(ex)
            End Try

            If WaitHandle.WaitAny(New WaitHandle() {StopEvent, PauseEvent}, 3600000) = 1 Then
                If WaitHandle.WaitAny(New WaitHandle() {StopEvent, ContinueEvent}) = 1 Then ContinueEvent.Reset()
            End If
        End While
    End Sub
End Class
