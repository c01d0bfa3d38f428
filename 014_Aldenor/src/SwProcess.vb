' Opens files, folders and URLs by handing them to the shell through Process.Start. It can also
' launch a file and wait for it to exit, either blocking or while pumping UI messages. Errors come
' back in the ByRef strError rather than as exceptions. The three-argument Start does the actual
' launch, and the other launch methods route through it. GetProcess maps a window handle to the
' process that owns it through a user32 call.
Imports Aldenor.IO

Public Class SwProcess

#Region " public Methods "

    Public Shared Function OpenFile(ByVal strFileName As String,
                                    ByRef strError As String) As Process

        ' Only OpenFile checks that the file exists. Start accepts URLs and other shell targets
        ' that would fail this check.
        If Not SwFile.FileExists(strFileName) Then
            strError = String.Format("File {0} does not exist.",
                                    strFileName)
            Return Nothing
        End If
        Dim proc As Process
        proc = SwProcess.Start(strFileName, strError)

        Return proc

    End Function

    Public Shared Function OpenFile(ByVal strFileName As String,
                                    ByVal strArguments As String,
                                    ByRef strError As String) As Process

        If Not SwFile.FileExists(strFileName) Then
            strError = String.Format("File {0} does not exist.",
                                    strFileName)
            Return Nothing
        End If
        Dim proc As Process
        proc = SwProcess.Start(strFileName, strArguments, strError)

        Return proc

    End Function

    Public Shared Sub OpenFolder(ByVal strFolderName As String,
                                ByRef strError As String)

        ' strError is not touched here, so the caller keeps whatever value it passed in.
        SwDirectory.OpenFolderInWindowsExplorer(strFolderName)

    End Sub

    ' The default browsers on a system may differ, and may not be all the same.
    Public Shared Sub OpenUrl(ByVal strUrl As String,
                                ByRef strError As String)

        ' Skips the existence check so the URL string reaches the shell unchanged.
        Call SwProcess.Start(strUrl, strError)

    End Sub

    Public Shared Function Start(ByVal strFileName As String,
                                    ByRef strError As String) As Process

        Return SwProcess.Start(strFileName,
                               String.Empty,
                                strError)

    End Function

    Public Shared Function Start(ByVal strFileName As String,
                                    ByVal strArguments As String,
                                    ByRef strError As String) As Process

        Dim proc As Process
        ' Cleared first so an empty strError after the call means the launch raised no error.
        strError = String.Empty

        Try
            If strArguments = String.Empty Then
                proc = Process.Start(strFileName)
            Else
                proc = Process.Start(strFileName,
                                        strArguments)
            End If

        Catch ex As Exception
            strError = ex.Message
            Return Nothing
        End Try

        ' Process.Start returns Nothing when no new process is started, with strError still empty.
        ' In that case WaitForExit in LaunchAndWaitForClose throws, and the message ends up in
        ' strError.
        Return proc

    End Function

    Public Shared Sub LaunchAndWaitForClose(ByVal strFileName As String,
                                            ByRef strError As String)

        Dim proc As Process
        strError = String.Empty

        ' A non-empty strError here means Start failed and proc is Nothing.
        proc = SwProcess.Start(strFileName, strError)
        If strError <> String.Empty Then
            Exit Sub
        End If

        Try
            proc.WaitForExit()
        Catch ex As Exception
            strError = ex.Message
        Finally
            If proc IsNot Nothing Then proc.Dispose()
        End Try

    End Sub

    Public Shared Sub LaunchAndBusyWaitForClose(ByVal strFileName As String,
                                                ByRef strError As String)

        Dim strLaunchError As String = String.Empty
        Dim taskLaunch As Threading.Tasks.Task
        ' The blocking wait runs on a thread-pool thread. A VB lambda cannot capture a ByRef
        ' parameter, so the error goes through the local strLaunchError.
        taskLaunch = Threading.Tasks.Task.Run(Sub() SwProcess.LaunchAndWaitForClose(strFileName, strLaunchError))
        Do Until taskLaunch.IsCompleted
            ' Spins while pumping messages so the UI keeps repainting. Other UI event handlers can
            ' run re-entrantly during the wait.
            Application.DoEvents()
        Loop
        ' Read only after the task has completed, so the value is final.
        strError = strLaunchError
    End Sub

    Public Shared Function GetProcess(ByVal intWindowHandle32 As Integer) As Process

        Dim intProcessId As Integer

        Try
            Call GetWindowThreadProcessId(intWindowHandle32,
                                            intProcessId)
            ' The call fills intProcessId through ByRef, and 0 means the handle matched no window.
            If intProcessId = 0 Then Return Nothing
            Return Process.GetProcessById(intProcessId)

        Catch ex As Exception
            ' Covers GetProcessById throwing when the process has already exited.
            Return Nothing
        End Try

    End Function

#End Region

#Region " private and Protected Methods "

    Private Declare Ansi Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As Integer, ByRef lpdwProcessId As Integer) As Integer

#End Region

End Class
