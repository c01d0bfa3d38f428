' Offers an available program update, found either on an HTTP server or in a network folder, then
' fetches and launches its MSI installer. Each CheckForUpdatedInstall overload stores the globals
' and download mode, looks for a newer MSI and sets MsiFileInfo, fills the version labels and
' shows the form modally. If no newer package is found, it returns an empty string without showing
' the form. The download button then uses the shared MsiFileInfo, DownloadMode and Server to place
' the package at Setup.msi in the temp folder, start it and exit the application. The remind
' buttons store the next check time in the INI file.
Imports System.Net
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.IO.SwFile
Imports Aldenor.Net

Public Class frmSwApplicationCheckForProgramUpdates
    Public Enum DownloadModeValues
        Http = 1
        NetworkFolder = 2
    End Enum

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The extension is stripped from strMsiFileName and "msi" is passed separately. intTimeout,
    ''' and strVersion and strReturn as locals, go to the server check. strReturn is what this
    ''' returns after the dialog closes.
    ''' </summary>
    Public Function CheckForUpdatedInstall(ByVal appGlobals As SwApplicationGlobals, ByVal strServerUrl As String, ByVal strServerFolder As String, ByVal strMsiFileName As String, Optional ByVal intTimeout As Integer = Integer.MinValue, Optional ByVal proxy As IWebProxy = Nothing) As String
        Dim strReturn As String = String.Empty

        Me.AppGlobals = appGlobals
        Url = strServerUrl
        DownloadMode = DownloadModeValues.Http

        Dim strVersion As String = String.Empty

        Me.Server = New SwHttpDownloadServer(strServerUrl, Me.AppGlobals.ApplicationTitle, proxy)
        Me.Server.FolderName = strServerFolder

        Me.MsiFileInfo = Server.CheckForUpdatedFileVersion(SwFile.FileSpecWithoutExt(strMsiFileName), "msi", Me.AppGlobals.VersionNumber, strVersion, strReturn, intTimeout)
        If Me.MsiFileInfo Is Nothing Then
            Return String.Empty
        Else
            Me.lblNewVersion.Text = "Available Version: " & strVersion
            Me.lblCurrentVersion.Text = "Current Version: " & Me.AppGlobals.VersionNumber

            ' UserMustUpdate is read only here, so it must be set before this call. Hiding both
            ' remind buttons and the control box leaves no postpone option on the form.
            If Me.UserMustUpdate Then
                Me.btnRemindMeInAWeek.Visible = False
                Me.btnRemindMeTomorrow.Visible = False
                Me.ControlBox = False
            End If

            ' ShowDialog blocks until the form is hidden or closed. The remind buttons end it by
            ' calling Hide.
            Me.ShowDialog()

            Return strReturn
        End If
    End Function


    ''' <summary>
    ''' Passed to the server download and called with the bytes read so far. A non-empty return,
    ''' sent once Canceled is set, is the cancel message.
    ''' </summary>
    Public Function DownloadCallback(ByVal intBytesRead As Integer) As String
        If Me.Canceled Then
            Return "Download Canceled"
        Else
            ' With no decimals, 250000 bytes read of a 1000000-byte file shows "25% done".
            ' FileSize is only set by the server check, so this relies on HTTP mode.
            sbStatusBar.Text = "Downloading " & Me.MsiFileInfo.FileName & "  (" & SwDouble.Format(intBytesRead / Me.MsiFileInfo.FileSize * 100, "0", False) & "% done)"

            ' Processes pending UI messages during the download, so the status text repaints and
            ' button clicks can still set Canceled.
            Application.DoEvents()

            Return String.Empty
        End If
    End Function


    Public Function CheckForUpdatedInstall(ByVal appGlobals As SwApplicationGlobals, ByVal strNetworkFolderPath As String, ByVal strMsiFileName As String) As String
        Dim strReturn As String = String.Empty

        Me.AppGlobals = appGlobals
        Me.DownloadMode = DownloadModeValues.NetworkFolder

        Dim strVersion As String = String.Empty

        Dim astrInstallFiles() As String = SwDirectory.DirectoryGetFiles_DEPRECATED(strNetworkFolderPath, strMsiFileName & "_v*.msi")
        If astrInstallFiles Is Nothing Then
            Return String.Empty
        End If

        ' strLatestVersion starts at the current version and is replaced by each later file
        ' version. A file is therefore kept only if it is later than the current version and every
        ' earlier pick.
        Dim strLatestVersion As String = appGlobals.VersionNumber
        For Each strFileSpec As String In astrInstallFiles
            Dim strFileVersion As String = SwFile.FileSpecVersionNumber(strFileSpec, "_v")
            If SwString.StrVersionNumberBIsLaterThanA(strLatestVersion, strFileVersion) Then
                strLatestVersion = strFileVersion
                strVersion = strFileVersion
                ' Only FileName, the full path returned by the folder listing, is set. It is what
                ' FileCopy reads as the source.
                Me.MsiFileInfo = New SwFileInfo With {
                    .FileName = strFileSpec
                }
            End If
        Next

        If Me.MsiFileInfo Is Nothing Then
            Return String.Empty
        Else
            Me.lblNewVersion.Text = "Available Version: " & strVersion
            Me.lblCurrentVersion.Text = "Current Version: " & Me.AppGlobals.VersionNumber

            If Me.UserMustUpdate Then
                Me.btnRemindMeInAWeek.Visible = False
                Me.btnRemindMeTomorrow.Visible = False
                Me.ControlBox = False
            End If

            Me.ShowDialog()

            ' strReturn is never assigned in this overload, so it returns an empty string here.
            Return strReturn
        End If
    End Function

    Private Sub btnDownloadAndInstall_Click(sender As System.Object, e As System.EventArgs) Handles btnDownloadAndInstall.Click

        Dim strDestFileSpec As String = SwFile.FileSpecWithTrailingSlash(AppGlobals.TempFilePath(False)) & "Setup.msi"
        Dim strReturn As String

        If Me.DownloadMode = DownloadModeValues.Http Then
            strReturn = Me.Server.DownloadBinaryFile(Me.MsiFileInfo.FileName, strDestFileSpec, AddressOf DownloadCallback, False)
            ' A non-empty result means failure and jumps to DownloadFailed, which clears the
            ' status bar and shows the message.
            If Not strReturn = "" Then GoTo DownloadFailed
        ElseIf Me.DownloadMode = DownloadModeValues.NetworkFolder Then
            strReturn = SwFile.FileCopy(Me.MsiFileInfo.FileName, strDestFileSpec, True)
            If Not strReturn = "" Then GoTo DownloadFailed
        Else
            Exit Sub
        End If

        ' Choosing Cancel leaves the copied Setup.msi in place and the dialog open.
        If MessageBox.Show("The Application will now shut down and the Setup process will begin.  When the installation is complete, restart the Application", "Starting Installation", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.Cancel Then Exit Sub

        Try
            ' Process.Start on an .msi path starts it through the shell's file association.
            System.Diagnostics.Process.Start(strDestFileSpec)
        Catch ex As System.Exception
            strReturn = "Unable to start '" & strDestFileSpec & "': " & ex.Message
        End Try

        If strReturn <> "" Then
            MessageBox.Show("Unable to launch setup program ':" & strReturn, AppGlobals.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Set before exiting so code that showed the dialog can tell the installer was started.
        Me.InstallerLaunched = True

        Application.Exit()
        Exit Sub

DownloadFailed:
        sbStatusBar.Text = ""
        MessageBox.Show(strReturn, "Unable to Download Update", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs)
        Me.Canceled = True
    End Sub

    Private Sub btnRemindMeTomorrow_Click(sender As System.Object, e As System.EventArgs) Handles btnRemindMeTomorrow.Click
        ' Stores now plus one day using the current culture's default date format.
        AppGlobals.IniFile.WriteEntry("Updates", "AutoUpdateCheckAfter", Now.AddDays(1).ToString)
        Me.Hide()
    End Sub

    Private Sub btnRemindMeInAWeek_Click(sender As System.Object, e As System.EventArgs) Handles btnRemindMeInAWeek.Click
        AppGlobals.IniFile.WriteEntry("Updates", "AutoUpdateCheckAfter", Now.AddDays(7).ToString)
        Me.Hide()
    End Sub

    Public Overridable Property AppGlobals As SwApplicationGlobals

    Public Property Url As String


    Public Overridable Property Server As SwHttpDownloadServer


    Public Property MsiFileInfo As SwFileInfo


    Public Property DownloadMode As DownloadModeValues


    Public Property UserMustUpdate As Boolean


    Public Property Canceled As Boolean


    ''' <summary>
    ''' Set only after the installer process starts successfully.
    ''' </summary>
    Public Property InstallerLaunched As Boolean

End Class
