' Downloads a zip archive to temp.zip in the application folder, checks its size, extracts it to
' an "Unzipped" folder and copies the extracted tree into a destination folder, then starts the
' first .exe found there. Each step returns an error string, where empty means success, and any
' other value jumps to the single exit label that reports it. The Abort flag set by the Cancel
' button is checked between steps. It can take effect during the work because the progress
' callback and the status updates call DoEvents. CopyDirectories recurses through subfolders and
' skips any target under a folder taken from the application path.
Imports Aldenor.IO
Imports Aldenor.Net
Imports Aldenor.Types
Imports Aldenor.Windows.Forms

Public Class frmSelectProUpdater
    Private mvarFileToDownLoad As String
    Private mvarFileSize As Integer
    Private mvarAbort As Boolean

    Public Sub DownloadFile(ByVal strFileToDownload As String, ByVal intFileSize As Integer, ByVal strDestinationFolder As String)
        Me.FileToDownLoad = strFileToDownload
        Me.FileSize = intFileSize
        Dim strError As String = String.Empty
        'Download
        Dim strCopyFromFolder As String
        Dim strTempDownloadFile As String = SwFile.ApplicationPathWithTrailingSlash() & "temp.zip"
        Me.lblStatus.Text = "Downloading file ..."
        Me.pbStatus.Maximum = Me.FileSize
        strError = SwNet.DownloadBinaryFile(strFileToDownload, strTempDownloadFile, AddressOf DownloadFile_Progress)
        ' The size check runs only if the download itself reported no error, so a 998-byte file
        ' against an expected 1000 is still rejected.
        If strError = String.Empty AndAlso SwFile.FileSize(strTempDownloadFile) <> Me.FileSize Then strError = "The downloaded file is not the expected size of " & Me.FileSize & " bytes."
        If strError <> String.Empty Then GoTo ExitFunction
        If Me.Abort = True Then GoTo ExitFunction
        'Unzip
        Dim strUnZipFolder As String = SwFile.ApplicationPathWithTrailingSlash() & "Unzipped"
        ' Clearing and recreating the folder keeps files left by an earlier run out of this copy.
        SwDirectory.DirectoryDelete(strUnZipFolder, True)
        SwDirectory.DirectoryEnsureExists(strUnZipFolder)
        Me.lblStatus.Text = "Unzipping file"
        SwForm.DoEvents()
        Dim objZip As New SwZipFile
        strError = objZip.ZipExtractToFolder(strTempDownloadFile, strUnZipFolder)
        If strError <> String.Empty Then GoTo ExitFunction
        If Me.Abort = True Then GoTo ExitFunction
        'Copy
        Me.lblStatus.Text = "Copying files"
        SwForm.DoEvents()
        Dim astrSubFolders As String() = SwDirectory.DirectoryGetDirectories(strUnZipFolder)
        strCopyFromFolder = strUnZipFolder
        ' If the archive has exactly one top-level folder, its contents are copied instead, so
        ' they land directly in the destination rather than one level deeper.
        If astrSubFolders IsNot Nothing AndAlso astrSubFolders.Length = 1 Then
            strCopyFromFolder = astrSubFolders(0)
        End If
        strError = CopyDirectories(strCopyFromFolder, strDestinationFolder)
        If strError <> String.Empty Then GoTo ExitFunction
        If Me.Abort = True Then GoTo ExitFunction
        ' Only the first .exe in the returned list is launched.
        Dim astrFiles As String() = SwDirectory.DirectoryGetFiles(strDestinationFolder, "*.exe")
        If astrFiles IsNot Nothing AndAlso astrFiles.Length > 0 Then
            SwMessageBox.ShowMessage("The application has been updated, and will now be started.")
            strError = SwFile.FileLaunch(astrFiles(0), "")
            ' A launch failure is shown here and then cleared so the exit label does not report it
            ' a second time.
            If strError <> String.Empty Then
                SwMessageBox.ShowError("Unable to launch the application: " & strError)
                strError = String.Empty
            End If
            ' Closing after the launch lets the updater end while the updated application runs.
            Me.Close()
        Else
            SwMessageBox.ShowMessage("The application has been updated.")
        End If
' This is the single exit point for every step. The message appears only when the error string is
' non-empty, so a user abort with no error ends silently.
ExitFunction:
        If strError <> String.Empty Then SwMessageBox.ShowError("There was an error updating the application: " & strError)
    End Sub

    Private Function CopyDirectories(ByVal strCopyFrom As String, ByVal strCopyTo As String) As String
        'This function is recursive
        Dim strError As String
        Dim strExcludeDirectory As String
        ' Any target whose lowercased path starts with this lowercased path is skipped along with
        ' its subtree and treated as success.
        strExcludeDirectory = SwFile.ApplicationPath(2) 'app is running from bin folder
        strExcludeDirectory = strExcludeDirectory.ToLower()
        If strCopyTo.ToLower().StartsWith(strExcludeDirectory) Then
            Return String.Empty
        End If
        ' Each level copies only its own files; the loop below handles the subfolders by
        ' recursion.
        strError = SwDirectory.DirectoryCopy(strCopyFrom, strCopyTo, False)
        If strError <> String.Empty Then Return strError
        Dim astrSubDirectories As String() = SwDirectory.DirectoryGetDirectories(strCopyFrom)
        Dim intIndex As Integer
        Dim strThisSubDir As String
        For intIndex = 0 To astrSubDirectories.Length - 1
            strThisSubDir = astrSubDirectories(intIndex)
            ' The child target is the current target plus a trailing slash plus the subfolder's
            ' name. The first failing child stops the walk.
            strError = CopyDirectories(strThisSubDir, SwFile.FileSpecWithTrailingSlash(strCopyTo) & SwDirectory.DirectoryGetFolderName(strThisSubDir))
            If strError <> String.Empty Then Return strError
        Next
        Return strError
    End Function

    Private Function DownloadFile_Progress(ByVal intBytesRead As Integer) As String
        ' The bar value is updated only while it stays within the expected size set as Maximum, so
        ' bytes beyond that leave the bar full.
        If Me.pbStatus.Maximum >= intBytesRead Then
            Me.pbStatus.Value = intBytesRead
        End If
        SwForm.DoEvents()
        Return String.Empty
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' DownloadFile sees this flag at its next check and jumps to the exit label.
        Me.Abort = True
        Me.Close()
    End Sub

#Region " Properties "
    Public Property FileSize() As Integer
        Get
            Return mvarFileSize
        End Get
        Set(ByVal Value As Integer)
            mvarFileSize = Value
        End Set
    End Property

    Public Property FileToDownLoad() As String
        Get
            Return mvarFileToDownLoad
        End Get
        Set(ByVal Value As String)
            mvarFileToDownLoad = Value
        End Set
    End Property

    Public Property Abort() As Boolean
        Get
            Return mvarAbort
        End Get
        Set(ByVal value As Boolean)
            mvarAbort = value
        End Set
    End Property
#End Region
End Class
