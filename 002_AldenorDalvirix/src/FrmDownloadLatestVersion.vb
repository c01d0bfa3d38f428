''' <summary>
''' Shows an update dialog that asks the server for its download list and picks the newest version
''' later than the running one. The dialog then shows both version numbers and, on Download, hands
''' the file's URL, size, install path and proxy settings to an external updater. CheckForUpdates
''' must run first, because it fills FileInfo and LatestVersionNumber, and HttpFilePath and the
''' Download handler read both. Download also sets an INI flag, and a later UpdateUpdater call reads
''' it, copies the unpacked updater files into place and clears it.
''' </summary>
Public Class frmDownloadLatestVersion
    Private mvarLatestVersion As String
    Private mvarFileInfo As IO.SwFileInfo

    Public Property LatestVersionNumber As String
        Get
            Return mvarLatestVersion
        End Get
        Set(value As String)
            mvarLatestVersion = value
        End Set
    End Property

    Public Property FileInfo As IO.SwFileInfo
        Get
            Return mvarFileInfo
        End Get
        Set(value As IO.SwFileInfo)
            mvarFileInfo = value
        End Set
    End Property

    Public ReadOnly Property HttpFilePath As String
        Get
            ' With no file selected there is no URL, so the property returns an empty string.
            If FileInfo Is Nothing Then Return String.Empty
            ' Uses the same server base and Downloads folder as the file list page.
            Return IO.SwFile.AppSetting("DalvirixServerUrl", "") & "/Downloads/" & FileInfo.FileName
        End Get
    End Property

    Public Function CheckForUpdates() As Boolean
        pbIcon.Image = Image.FromFile((IO.SwFile.ApplicationPathWithTrailingSlash & "Resources\dalvirixIcon.png").Replace("\", "/"))

        Dim fileName As String = String.Empty

        FileInfo = CheckForUpdatedFileVersion()

        ' Returns False when no file on the server is newer than the running version.
        If FileInfo Is Nothing OrElse fileName <> String.Empty Then
            Return False
        End If

        lblCurrentVersion.Text = DalvirixGlobals.Current.VersionNumber
        lblLatestVersion.Text = LatestVersionNumber

        Return (Not FileInfo Is Nothing)

    End Function

    Private Function CheckForUpdatedFileVersion() As IO.SwFileInfo
        Dim urlServer As String = IO.SwFile.AppSetting("DalvirixServerUrl", "")
        Dim errorMessage As String = String.Empty
        Dim list As New List(Of IO.SwFileInfo)
        ' The response is expected as lines separated by "<br/>", each reading "name,size,date".
        Dim listString As String = Net.SwNet.DownloadFileAsString(urlServer & "/Downloads/FileList.aspx", errorMessage, Nothing, DalvirixGlobals.Current.GetProxy())
        For Each line As String In listString.Split(New String() {"<br/>"}, StringSplitOptions.RemoveEmptyEntries)
            Dim lineParts() As String = line.Split(","c)
            ' Lines with fewer than three comma-separated parts are skipped.
            If lineParts.Length > 2 Then
                Dim newFileInfo As New IO.SwFileInfo
                newFileInfo.FileName = IO.SwFile.FileSpecFileName(lineParts(0))
                newFileInfo.FileSize = Types.SwInteger.Parse(lineParts(1), 0, "")
                newFileInfo.LastModifiedDate = Types.SwDate.Parse(lineParts(2))
                list.Add(newFileInfo)
            End If
        Next

        Dim fileVersionInfo As IO.SwFileInfo = Nothing

        ' Find the latest version of the file
        Dim myVersion As String = DalvirixGlobals.Current.VersionNumber
        For Each fileItem As IO.SwFileInfo In list
            ' Only entries whose names start with "Dalvirix SelectPro" are considered.
            If Not fileItem.FileName.StartsWith("Dalvirix SelectPro") Then Continue For

            ' Check the version of the file
            Dim version As String = IO.SwFile.FileSpecVersionNumber(fileItem.FileName, " v.")

            ' If we are the same or later version, skip this one
            If Not Types.SwString.StrVersionNumberIsLater(myVersion, version) Then Continue For

            ' If we don't already have a later version, or if this one is later than the version already obtained, make this the fileVersionInfo object
            If fileVersionInfo Is Nothing OrElse Types.SwString.StrVersionNumberIsLater(LatestVersionNumber, version) Then
                ' The first newer candidate is taken without comparing it to LatestVersionNumber,
                ' which may hold an old value. After that, a candidate replaces the best only if
                ' it is later. For example, running 1.2 with v.1.3 then v.1.5 listed selects 1.3,
                ' then 1.5.
                fileVersionInfo = fileItem
                LatestVersionNumber = version
            End If

        Next

        ' Returns Nothing when no newer file was found, and LatestVersionNumber is then left
        ' unchanged.
        Return fileVersionInfo

    End Function

    Private Sub btnDownload_Click(sender As Object, e As EventArgs) Handles btnDownload.Click
        Dim updater As String = IO.SwFile.ApplicationPathWithTrailingSlash & "Updater\Dalvirix SelectPro Updater.exe"
        ' The arguments are the quoted URL, the size, the quoted install path, the quoted proxy
        ' host and the proxy port. FileInfo must already be set.
        Dim arguments As String = """" & HttpFilePath & """ " & FileInfo.FileSize & " """ & IO.SwFile.ApplicationPath(2) & """ """ & DalvirixGlobals.Current.ProxyHost & """ " & DalvirixGlobals.Current.ProxyPort
        Dim errorText As String = IO.SwFile.FileLaunch(updater, arguments)

        DialogResult = System.Windows.Forms.DialogResult.OK
        ' The flag tells a later UpdateUpdater call to copy the unpacked updater files.
        DalvirixGlobals.Current.IniFile.WriteEntry("Download", "NewVersionDownloaded", "true")
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub UpdateUpdater()
        If Not DalvirixGlobals.Current.IniFile.ReadBoolean("Download", "NewVersionDownloaded", False) Then Exit Sub

        Dim path As String = IO.SwFile.ApplicationPathWithTrailingSlash & "Updater\Unzipped\Dalvirix SelectPro\Updater"
        If IO.SwDirectory.DirectoryExists(path) Then
            Dim updaterPath As String = IO.SwFile.ApplicationPathWithTrailingSlash & "Updater"
            IO.SwDirectory.DirectoryCopy(path, updaterPath, False)
        End If

        ' The flag is cleared even when the folder is absent, so the copy is tried at most once
        ' per download.
        DalvirixGlobals.Current.IniFile.WriteEntry("Download", "NewVersionDownloaded", "false")

    End Sub

End Class
