' Offers to download the PDF files that the shared server list reports as needed, and runs those
' downloads. Initialize must be called first: it fetches the server list into the shared globals,
' decides from a reminder date in the INI file whether to check again, picks the files, fills the
' messages and returns whether the dialog should be shown. Changing the folder recomputes the
' selection. The reminder buttons store a future check date under the entry name given to
' Initialize. The download loop runs on the UI thread and polls Abort, which Cancel sets, between
' files.
Imports Aldenor.IO

Public Class frmPdfDownload
    ''' <summary>
    ''' Name of the entry in the "PDF Downloads" INI section that holds the next check date; the
    ''' reminder buttons write to it.
    ''' </summary>
    Public IniFileCheckAfterEntry As String = String.Empty

    Private mvarFilesToDownload As PdfFileList
    Public Property PdfFilesToDownload() As PdfFileList
        Get
            Return mvarFilesToDownload
        End Get
        Set(ByVal value As PdfFileList)
            mvarFilesToDownload = value
        End Set
    End Property

    ''' <summary>
    ''' True only while the download loop runs; btnCancel uses it to choose between hiding the form
    ''' and asking the loop to stop.
    ''' </summary>
    Private mvarDownloading As Boolean
    Public Property Downloading() As Boolean
        Get
            Return mvarDownloading
        End Get
        Set(ByVal value As Boolean)
            mvarDownloading = value
        End Set
    End Property

    ''' <summary>
    ''' Checked before each file, so a file already being fetched finishes before the loop stops.
    ''' </summary>
    Private mvarAbort As Boolean
    Public Property Abort() As Boolean
        Get
            Return mvarAbort
        End Get
        Set(ByVal value As Boolean)
            mvarAbort = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False when no check is due, the server list is empty or nothing needs downloading;
    ''' strError is never assigned here.
    ''' </summary>
    Public Function Initialize(ByVal strIniFileCheckAfterEntry As String, ByVal strFormTitle As String, ByRef strError As String, Optional ByVal boolUserInitiated As Boolean = False) As Boolean
        'Set Labels and Tooltips from DB
        DalvirixTextTranslations.LoadTextTranslationsForControl(Me, "")
        fnbPdfPath.LabelText = DalvirixTextTranslations.GetText("lblPdfFileFolder", "")
        fnbPdfPath.OpenDialogTitle = DalvirixTextTranslations.GetText("lblSelectAFolder", "")

        IniFileCheckAfterEntry = strIniFileCheckAfterEntry

        'Set form title
        Me.Text = strFormTitle

        'Set path
        fnbPdfPath.FolderName = SwFile.FileSpecWithoutTrailingSlash(DalvirixGlobals.Current.PdfFilesFolder)

        ' The server list is stored in the globals before the due check, so it is refreshed even
        ' when the dialog is not shown.
        DalvirixGlobals.Current.PdfFileList = PdfFileList.GetServerFileList()


        Dim boolDoRecheck As Boolean = False
        ' An automatic call with a stored entry checks again only once that date has passed; for
        ' example, an entry for tomorrow returns False today. A missing entry or a user request
        ' always checks, and a user request also blanks the stored reminder.
        If boolUserInitiated = False AndAlso DalvirixGlobals.Current.IniFile.EntryExists("PDF Downloads", strIniFileCheckAfterEntry) Then
            If DalvirixGlobals.Current.IniFile.ReadDate("PDF Downloads", strIniFileCheckAfterEntry, Nothing) < Now Then
                boolDoRecheck = True
            Else
                boolDoRecheck = False
            End If
        Else
            boolDoRecheck = True
            If boolUserInitiated Then DalvirixGlobals.Current.IniFile.WriteEntry("PDF Downloads", strIniFileCheckAfterEntry, "")
        End If

        If Not boolDoRecheck Then Return False


        If DalvirixGlobals.Current.PdfFileList.Count = 0 Then Return False

        PdfFilesToDownload = DalvirixGlobals.Current.PdfFileList.FilesToDownload()
        If PdfFilesToDownload.Count = 0 Then Return False

        UpdateDownloadMessage()
        UpdateAvailableSpaceMessage()

        ' Reminder buttons are hidden when the user opened the dialog on purpose.
        btnRemindMeInAWeek.Visible = Not boolUserInitiated
        btnRemindMeTomorrow.Visible = Not boolUserInitiated

        Return True
    End Function

    Private Function UpdateDownloadMessage() As Boolean
        Dim strMessage As String = DalvirixTextTranslations.GetText("lblPdfDownloadMessage", "") & DalvirixTextTranslations.GetText("lblPdfDownloadMessage2", "")
        strMessage = strMessage.Replace("%1", PdfFilesToDownload.Count.ToString)
        ' The size is rounded up to whole MB, e.g. 5,500,000 bytes / 1,048,576 ≈ 5.25 gives "6
        ' MB".
        strMessage = strMessage.Replace("%2", Math.Ceiling(PdfFilesToDownload.TotalFileSize / (1024 * 1024)).ToString & " MB")

        lblPdfDownloadMessage.Text = strMessage
    End Function

    Private Sub UpdateAvailableSpaceMessage()
        ' Reports free space on the drive holding the PDF folder in whole MB, e.g. 2,147,483,648
        ' bytes shows as 2,048 MB.
        Dim info As System.IO.DriveInfo = My.Computer.FileSystem.GetDriveInfo(SwFile.FileSpecDrive(DalvirixGlobals.Current.PdfFilesFolder))
        lblAvailableSpace.Text = DalvirixTextTranslations.GetText("lblAvailableSpace", "") & ": " & FormatNumber((info.AvailableFreeSpace / (1024 * 1024)), 0) & " MB"
    End Sub

    Private Sub fnbPdfPath_FolderNameChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles fnbPdfPath.FolderNameChanged
        DalvirixGlobals.Current.PdfFilesFolder = Me.fnbPdfPath.FolderName
        ' Local file dates are refreshed first so the selection compares against the new folder's
        ' contents.
        DalvirixGlobals.Current.PdfFileList.UpdateLocalFileDates()
        PdfFilesToDownload = DalvirixGlobals.Current.PdfFileList.FilesToDownload()
        UpdateDownloadMessage()
        UpdateAvailableSpaceMessage()
    End Sub

    Private Sub btnRemindMeTomorrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemindMeTomorrow.Click
        ' A date one day ahead makes automatic Initialize calls return False until it has passed.
        DalvirixGlobals.Current.IniFile.WriteEntry("PDF Downloads", IniFileCheckAfterEntry, Now.AddDays(1).ToString)

        Me.Hide()
    End Sub

    Private Sub btnRemindMeInAWeek_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemindMeInAWeek.Click
        DalvirixGlobals.Current.IniFile.WriteEntry("PDF Downloads", IniFileCheckAfterEntry, Now.AddDays(7).ToString)

        Me.Hide()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        If Downloading = False Then
            Me.Hide()
        Else
            ' The running loop stops before its next file; disabling the button blocks further
            ' presses.
            Abort = True
            btnCancel.Enabled = False
        End If
    End Sub

    Private Sub btnDownloadAndInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownloadAndInstall.Click
        Dim strError As String = String.Empty

        Abort = False
        Downloading = True

        btnDownloadAndInstall.Enabled = False
        btnRemindMeInAWeek.Enabled = False
        btnRemindMeTomorrow.Enabled = False

        ProgressBar1.Value = 0
        ' The value rises at the start of each file, so the bar counts the file in progress as
        ' well as those finished.
        ProgressBar1.Maximum = PdfFilesToDownload.Count

        lblStatus.Text = "Starting Download..."
        lblStatus.Visible = True
        ' Lets the label repaint and a Cancel click be handled, since the loop blocks the UI
        ' thread.
        Application.DoEvents()

        Dim PdfFolder As String = SwFile.FileSpecWithTrailingSlash(DalvirixGlobals.Current.PdfFilesFolder)
        SwDirectory.DirectoryEnsureExists(PdfFolder)

        Dim SwTimer As New Stopwatch()
        SwTimer.Start()
        Dim lngSize As Long = 0

        For Each oPdfFilesToDownload As PdfFileListEntry In PdfFilesToDownload
            ProgressBar1.Value += 1

            lblStatus.Text = "Downloading " & oPdfFilesToDownload.PdfFileName & "..."
            Application.DoEvents()

            If Abort Then
                GoTo FinishDownload
            End If

            strError = oPdfFilesToDownload.DownloadBinaryFile
            ' Adds the size listed for the file, not the bytes actually received.
            lngSize += oPdfFilesToDownload.PdfFileSize

            ' The first failure stops the remaining files and marks the dialog result as Abort.
            If strError <> String.Empty Then
                MessageBox.Show("Unable to download PDF File: " & strError, DalvirixGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
                GoTo FinishDownload
            End If
        Next
        SwTimer.Stop()


        ' Speed is bytes / (1,000,000 × seconds), e.g. 20,000,000 bytes in 8 s gives 2.5
        ' megabytes/second.
        If DalvirixGlobals.Current.IniFile.ReadBoolean("PDF Downloads", "ShowDownloadTime", False) Then
            Aldenor.Windows.Forms.SwMessageBox.ShowMessage("Total Download time: " & Math.Round(SwTimer.Elapsed.TotalSeconds, 2) & " seconds" & vbCrLf & vbCrLf & "Totoal Download size: " & lngSize & " bytes" & vbCrLf & vbCrLf & "Download Speed: " & Math.Round((lngSize / (1000000 * SwTimer.Elapsed.TotalSeconds)), 3) & " megabytes/second")
        End If

        MessageBox.Show(Types.SwString.StrPlural("File", PdfFilesToDownload.Count, "s") & " Downloaded Successfully.", DalvirixGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

' Shared exit for success, abort and error; it restores the buttons and clears Downloading so the
' form can run again.
FinishDownload:
        Me.Hide()

        btnDownloadAndInstall.Enabled = True
        btnRemindMeInAWeek.Enabled = True
        btnRemindMeTomorrow.Enabled = True
        Downloading = False
    End Sub

End Class
