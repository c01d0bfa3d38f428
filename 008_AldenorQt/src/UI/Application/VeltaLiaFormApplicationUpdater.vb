' Offers the user a newer setup package, found either in a network folder or on a download server,
' and starts msiexec on a local copy of it. Both check paths compare the found version with the
' built-in current version, call Initialize to fill in the dialog, and show the form modally; a No
' result ends the check without installing. Initialize and the remind-later handler share
' MustUpdateByDate: an empty date means the user may defer freely, otherwise deferral is limited
' by a deadline stored in the INI file. Two shared functions copy a setup package from the local
' Temp folder to the network folder and remove the other packages there.
Namespace UI.Application
Public Class VeltaLiaFormApplicationUpdater

    Private Const SWT_URL As String = "https://downloads.example"
    Protected Property MsiFileInfo As Aldenor.IO.SwFileInfo
    Protected Property ProgressForm As VeltaLiaProgressForm
    Protected Property Server As Aldenor.Net.SwHttpDownloadServer
    ''' <summary>
    ''' An empty date means deferral has no limit; otherwise it is the deadline used to disable and
    ''' explain the remind-later button.
    ''' </summary>
    Protected Property MustUpdateByDate As Date

    ''' <summary>
    ''' Must run before ShowDialog. When deferment is not allowed and no deadline is stored yet, the
    ''' deadline is set to three days from now and written to the INI file, so later runs count down
    ''' from that same moment instead of restarting the period.
    ''' </summary>
    Private Sub Initialize(ByVal strNewVersionNumber As String, _
                           ByVal boolAllowDownloadDeferment As Boolean)

        lblCurrentVersion.Text = "Current Version: 1.0.171"
        lblNewVersion.Text = "Available Version: " & strNewVersionNumber
        pictureIcon.Image = My.Resources.Icons.SWIcon.ToBitmap
        If Not boolAllowDownloadDeferment Then
            btnRemindMeLater.Text = "Not Right Now"
            Dim IniFile As Aldenor.IO.SwIniFile = VeltaLiaGlobals.Current.IniFile
            Me.MustUpdateByDate = IniFile.ReadDate("Update", "MustUpdateBy", Aldenor.Types.SwDate.EmptyDate)
            If Aldenor.Types.SwDate.IsEmptyDate(MustUpdateByDate) Then
                Me.MustUpdateByDate = Now.AddDays(3)
                IniFile.WriteEntry("Update", "MustUpdateBy", MustUpdateByDate.ToString)
            End If
            If MustUpdateByDate < Now Then
                btnRemindMeLater.Enabled = False
            End If
        Else
            Me.MustUpdateByDate = Aldenor.Types.SwDate.EmptyDate
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when an installer process was started; a missing or empty folder path, no
    ''' matching package, a version that is not newer, a declined dialog or a failed copy all return
    ''' False.
    ''' </summary>
    Public Function CheckNetworkFolderForUpdates() As Boolean
        Dim strFolderPath As String = VeltaLiaGlobals.Current.NetworkSystemConfigPath

        If strFolderPath = String.Empty OrElse Not Aldenor.IO.SwDirectory.DirectoryExists(strFolderPath) Then
            Return False
        End If

        Dim strMsiFileFP As String = String.Empty
        Dim objFileVersion As System.Version = Nothing
        strMsiFileFP = Aldenor.IO.SwFile.FileFindLatestMsiVersion(strFolderPath, "Aldenor Studio Setup", objFileVersion)
        If strMsiFileFP = String.Empty Then
            Return False
        ElseIf objFileVersion.CompareTo(New Version("1.0.171")) <= 0 Then
            Return False
        End If
        ' Deferral is allowed when the global setting permits it or the current user is an IT
        ' admin; ToString(3) keeps only major.minor.build for display.
        Me.Initialize(objFileVersion.ToString(3), (VeltaLiaGlobals.Current.AllowDownloadDeferment OrElse VeltaLiaGlobals.Current.CurrentUser.IsITAdmin.Value))
        If ShowDialog() = Global.System.Windows.Forms.DialogResult.No Then
            Return False
        End If
        Aldenor.IO.SwDirectory.DirectoryEnsureExists(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Temp")
        ' The installer runs from a copy in the application's Temp folder, under the package's own
        ' file name.
        Dim strSourceMsiFP As String = Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Temp\" & Aldenor.IO.SwFile.FileSpecFileName(strMsiFileFP)
        Dim strFCError As String = String.Empty
        strFCError = Aldenor.IO.SwFile.FileCopy(strMsiFileFP, strSourceMsiFP, True)
        If strFCError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to download the latest setup file: " & strFCError)
            Return False
        Else
            Return InstallLatestMsi(strSourceMsiFP, objFileVersion.ToString(3), True)
        End If

    End Function

    ''' <summary>
    ''' Starts msiexec with /i and a log file named after the version, for example version 1.0.172
    ''' logs to Temp\installLog_v1.0.172.txt, and does not wait for the process. The stored deadline
    ''' is cleared only after the start succeeds, so a failed launch keeps it.
    ''' </summary>
    Private Function InstallLatestMsi(ByVal strMsiFileFP As String, _
                                      ByVal strVersionNumber As String, _
                                      Optional ByVal boolLogInstall As Boolean = True) As Boolean
        Aldenor.IO.SwDirectory.DirectoryEnsureExists(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Temp")
        Try
            If boolLogInstall Then
                Dim objPsi As New ProcessStartInfo("msiexec")
                Dim strLogFileFP As String = Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Temp\installLog_v" & strVersionNumber & ".txt"
                objPsi.Arguments = "/i """ & strMsiFileFP & """ /log """ & strLogFileFP & """"
                Process.Start(objPsi)
            Else
                Process.Start(strMsiFileFP)
            End If
        Catch ex As Exception
            VeltaLiaMessageBox.ShowError("Unable to start the install process: " & ex.Message)
            Return False
        End Try
        Dim objIniFile As Aldenor.IO.SwIniFile = VeltaLiaGlobals.Current.IniFile
        objIniFile.WriteEntry("Update", "MustUpdateBy", "")
        Return True
    End Function

    ''' <summary>
    ''' On this path deferral is always allowed, because Initialize receives True. Developer mode
    ''' asks the same server for a different product name.
    ''' </summary>
    Public Function CheckAldenorServerForUpdates() As Boolean

        Dim boolSuccess As Boolean = False

        If VeltaLiaGlobals.Current.DeveloperMode Then
            Server = New Aldenor.Net.SwHttpDownloadServer(SWT_URL, "Aldenor Studio Development")
        Else
            Server = New Aldenor.Net.SwHttpDownloadServer(SWT_URL, "Aldenor Studio")
        End If
        Dim strVersionNumber As String = String.Empty
        Dim strLocalSetupProgramFilePath As String = String.Empty
        MsiFileInfo = Server.CheckForUpdatedFileVersion("Aldenor Studio Setup", "msi", "1.0.171", strVersionNumber, strLocalSetupProgramFilePath)
        ' A Nothing result means no newer file was reported, so the dialog is never shown.
        If MsiFileInfo Is Nothing Then
            Return False
        End If
        Me.Initialize(strVersionNumber, True)
        If ShowDialog() = Global.System.Windows.Forms.DialogResult.No Then
            Return False
        End If
        'download msi to temp directory
        ProgressForm = New VeltaLiaProgressForm
        ProgressForm.Initialize(False)
        ProgressForm.Text = "Getting Latest Version..."
        ProgressForm.MainMessage = "Downloading Aldenor Studio.msi"
        ProgressForm.MainProgressMaximum = 100
        ProgressForm.ShowOnTop()
        Aldenor.IO.SwDirectory.DirectoryEnsureExists(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Temp")
        Dim strLocalMsiFP As String = Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "Temp\" & MsiFileInfo.FileName
        ' The result is read as an error text, with an empty string meaning the file arrived; the
        ' variable is reused for that purpose.
        strLocalSetupProgramFilePath = Server.DownloadBinaryFile(MsiFileInfo.FileName, strLocalMsiFP, AddressOf DownloadCallback, False)
        If strLocalSetupProgramFilePath <> "" Then
            VeltaLiaMessageBox.ShowError("Unable to download setup file: " & strLocalSetupProgramFilePath)
            ProgressForm.Close()
            boolSuccess = False
        Else
            If VeltaLiaMessageBox.ShowConfirmMessage("Aldenor Studio will now shut down and the Setup process will begin.  When the installation is complete, restart Aldenor Studio", _
                                                 MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = Global.System.Windows.Forms.DialogResult.Cancel Then

                ProgressForm.Close()
                boolSuccess = False
            Else
                boolSuccess = InstallLatestMsi(strLocalMsiFP, strVersionNumber, True)
                ProgressForm.Close()
            End If
        End If
        ' Reached on every path after the dialog was accepted, whether the install started or not.
        Me.Close()
        Return boolSuccess

    End Function

    ''' <summary>
    ''' Called during the download with the bytes read so far. It returns a non-empty message when
    ''' the progress form reports Abort, and an empty string otherwise. The percentage is bytes read
    ''' over file size times 100, e.g. 2,500,000 of 5,000,000 gives 50. DoEvents lets the progress
    ''' form repaint and react to its cancel control.
    ''' </summary>
    Private Function DownloadCallback(ByVal intBytesRead As Integer) As String
        If Me.ProgressForm IsNot Nothing Then
            If Me.ProgressForm.Abort Then
                Return "Download Canceled"
            Else
                Me.ProgressForm.pbMainProgress.Value = CInt((CDbl(intBytesRead) / CDbl(MsiFileInfo.FileSize)) * 100)
                System.Windows.Forms.Application.DoEvents()
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' True only when the newest package in Temp has exactly the current version; its path is then
    ''' handed back through the ByRef argument.
    ''' </summary>
    Public Shared Function NewVersionToPublish(ByRef strMsiFileFullPath As String) As Boolean
        Dim strFilePath As String = Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash & "temp"
        Dim objVersion As System.Version = Nothing
        Dim strLatestMsiFP As String = Aldenor.IO.SwFile.FileFindLatestMsiVersion(strFilePath, "Aldenor Studio Setup", objVersion)
        If strLatestMsiFP = String.Empty Then
            Return False
        ElseIf objVersion.CompareTo(New Version("1.0.171")) <> 0 Then
            Return False
        Else
            strMsiFileFullPath = strLatestMsiFP
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns an empty string on success, the copy error text, or "No new setup programs exist"
    ''' when the version taken from the text after "_v" in the file name is older than the current
    ''' one.
    ''' </summary>
    Public Shared Function PublishLatestVersionToNetwork(ByVal strLatestMsiFileFullPath As String) As String
        Dim strErrorMessage As String = String.Empty
        Dim objVersion As New System.Version(Aldenor.IO.SwFile.FileSpecVersionNumber(strLatestMsiFileFullPath, "_v"))
        If strLatestMsiFileFullPath = String.Empty OrElse objVersion.CompareTo(New Version("1.0.171")) < 0 Then
            strErrorMessage = "No new setup programs exist"
        Else
            Dim strNetworkFolder As String = VeltaLiaGlobals.Current.NetworkSystemConfigPath
            ' The listing is taken before the copy, so it holds only packages that were already in
            ' the network folder.
            Dim strExistingMsiFiles As String() = Aldenor.IO.SwDirectory.DirectoryGetFiles(strNetworkFolder, "Aldenor Studio Setup*.msi")
            Dim strMsiFP As String = Aldenor.IO.SwFile.FileSpecWithTrailingSlash(strNetworkFolder) & Aldenor.IO.SwFile.FileSpecFileName(strLatestMsiFileFullPath)
            strErrorMessage = Aldenor.IO.SwFile.FileCopy(strLatestMsiFileFullPath, strMsiFP, True)
            If strErrorMessage <> String.Empty Then
                Return strErrorMessage
            End If
            If strExistingMsiFiles IsNot Nothing Then
                For Each strFilename As String In strExistingMsiFiles
                    ' Names are compared case-insensitively so that a listed file with the same
                    ' name as the copy is kept while every other listed package is deleted.
                    If Not String.Equals(System.IO.Path.GetFileName(strFilename), System.IO.Path.GetFileName(strMsiFP), StringComparison.OrdinalIgnoreCase) Then
                        Aldenor.IO.SwFile.FileDelete(strFilename, False)
                    End If
                Next
            End If
        End If
        Return strErrorMessage

    End Function

    ''' <summary>
    ''' Hide rather than Close ends ShowDialog with DialogResult No while the caller keeps the form.
    ''' With a deadline, the warning states the remaining whole hours, rounded down, so 30.7 hours
    ''' left shows 30.
    ''' </summary>
    Private Sub btnRemindMeLater_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemindMeLater.Click
        If Aldenor.Types.SwDate.IsEmptyDate(Me.MustUpdateByDate) Then
            Me.DialogResult = Global.System.Windows.Forms.DialogResult.No
            Me.Hide()
        Else
            Dim intHours As Integer = CInt(Math.Floor((Me.MustUpdateByDate - Now).TotalHours))
            Dim strMessage As String = "It is very important that you update as soon as possible.  If you are connected to the network with a high-speed connection, we strongly recommend that you download this update now.  However, if you do not a fast connection at this time, you can put off this update for " & Aldenor.Types.SwString.StrPlural("more hour", intHours, "s") & ".  After that you will be required to update." & vbCrLf & vbCrLf & _
                                       "Are you sure you want to postpone the update?"
            If VeltaLiaMessageBox.ShowConfirmMessage(strMessage, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Global.System.Windows.Forms.DialogResult.No Then
                Return
            Else
                Me.DialogResult = Global.System.Windows.Forms.DialogResult.No
                Me.Hide()
            End If
        End If
    End Sub
End Class
End Namespace
