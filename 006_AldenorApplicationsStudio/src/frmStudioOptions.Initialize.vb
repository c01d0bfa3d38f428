' Fills the options form from the INI file and the application's global settings before the form
' is shown. Initialize first runs the shared Qt form setup and writes the application and module
' titles into captions that contain a "%" placeholder. It then loads each area in order: general,
' clipboard drive, server and proxy, Prometheus, PDF, estimating and designer settings. Tabs for
' modules the installation lacks, and the server tab in local-only mode, are removed from
' tcOptions rather than hidden. Helper methods of the form are called partway through, after the
' controls they sit beside have been loaded.
Option Explicit On
Option Infer On
Option Strict On

Imports Aldenor.IO
Imports Aldenor.Qt
Imports Aldenor.Qt.Server
Imports Aldenor.Types
Imports Aldenor.Windows.Forms

Partial Public Class frmStudioOptions
    Inherits System.Windows.Forms.Form

#Region " Initialize "

    Public Sub Initialize()

        Call VeltaLiaGlobals.InitializeQtForm(Me)

        Dim lobjIniFile As SwIniFile = VeltaLiaGlobals.Current.IniFile

        Me.Text = VeltaLiaGlobals.Current.ApplicationTitle & " Options"

        ' Replace swaps every "%" in the designer caption for the title, so a second call to
        ' Initialize would find no placeholder left and change nothing.
        lblConnectivity.Text = lblConnectivity.Text.Replace("%", VeltaLiaGlobals.Current.ApplicationTitle)
        lblHighSpeedConnection.Text = lblHighSpeedConnection.Text.Replace("%", VeltaLiaGlobals.Current.ApplicationTitle)

        lblQuota.Text = lblQuota.Text.Replace("%", VeltaLiaGlobals.Current.ApplicationTitle)

        grpDsTemplateFiles.Text = grpDsTemplateFiles.Text.Replace("%", VeltaLiaGlobals.Current.DsModuleTitle)
        tbpDesignerSuite.Text = VeltaLiaGlobals.Current.DsModuleTitle & " Module"
        lblDsTabTitle.Text = VeltaLiaGlobals.Current.DsModuleTitle & " Module Settings"
        lblTemplateFilesTitle.Text = lblTemplateFilesTitle.Text.Replace("%", VeltaLiaGlobals.Current.DsModuleTitle)
        chkOpenVsdWithVisioViewer.Text = chkOpenVsdWithVisioViewer.Text.Replace("%", VeltaLiaGlobals.Current.DsModuleTitle)

        ' The INI key stores the negated flag, so a missing key (default False) leaves the
        ' checkbox checked.
        chkShowOpenProjectOnStartup.Checked = Not lobjIniFile.ReadBoolean("Application", "DoNotShowOpenProject", False)

        chkHideTreeToolTips.Checked = lobjIniFile.ReadBoolean("Application", "HideTreeToolTips", False)
        chkTitleBarJobQuoteNumberFirst.Checked = lobjIniFile.ReadBoolean("Application", "TitleBarJobQuoteNumberFirst", False)

        Dim lintCount As Integer = 0

        ' The Maximum is raised to 50 before the stored count is applied, so saved counts up to 50
        ' fit the control.
        nudMruProjectCount.Maximum = 50
        SwNumericUpDown.SetValue(nudMruProjectCount, lobjIniFile.ReadInteger("Application", "ShowMruProjectCount", 8))

        lintCount = lobjIniFile.ReadInteger("Application", "AutosaveTimeout", 2)
        ' The value is assigned directly rather than through SwNumericUpDown.SetValue, so the
        ' stored timeout must lie within the control's Minimum and Maximum.
        nudAutosave.Value = lintCount

        Dim lstrClipboardDriveLetter As String
        Dim lstrDrive As String
        Dim larrSubsts() As String
        Dim lintPos As Integer

        ' The leading blank entry lets the user choose no clipboard drive.
        cbxClipboardDriveLetters.Items.Add(String.Empty)
        lstrClipboardDriveLetter = VeltaLiaGlobals.Current.IniFile.ReadEntry("Settings", "ClipboardDriveLetter", "", False)

        lstrDrive = String.Empty
        larrSubsts = SwDriveMappings.GetSubstMappings(lstrDrive)

        ' Each position from 1 to 26 maps to a letter through Chr(lintPos + 64): 1 gives "A" and
        ' 26 gives "Z". The saved letter is always listed, even if it is now taken. Other letters
        ' are skipped when the drive is in use or when larrSubsts holds a mapping at that same
        ' 1-based index.
        For lintPos = 1 To 26
            If lstrClipboardDriveLetter = Chr(lintPos + 64) Then
                'already in the list
                cbxClipboardDriveLetters.Items.Add(Chr(lintPos + 64) & ":")
            Else
                If SwDriveMappings.DriveInUse(lintPos) Then Continue For
                If larrSubsts IsNot Nothing Then
                    If larrSubsts(lintPos) <> String.Empty Then Continue For
                End If

                cbxClipboardDriveLetters.Items.Add(Chr(lintPos + 64) & ":")
            End If
        Next

        ' The letter is stored without a colon, so ":" is added to match the "X:" items; an empty
        ' value stays empty and matches the blank entry.
        If lstrClipboardDriveLetter <> String.Empty Then
            lstrClipboardDriveLetter = lstrClipboardDriveLetter & ":"
        End If

        SwComboBox.SetText(cbxClipboardDriveLetters, lstrClipboardDriveLetter)

        chkAutoSyncFilesTab.Checked = lobjIniFile.ReadBoolean("Settings", "AutoSynchFilesTab", False)
        SwNumericUpDown.SetValue(nudAutoSyncFilesTabFrequency, lobjIniFile.ReadInteger("Settings", "AutoSynchFilesTabFrequency", 0))

#Region " Server tab "

        ' In local-only mode the whole server tab is removed, and its controls are left unloaded.
        If VeltaLiaGlobals.Current.LocalOnly = True Then
            tcOptions.TabPages.Remove(tbpServer)
        Else
            txtServerFilePath.Text = VeltaLiaGlobals.Current.NetworkRootPath(False)

            Dim lstrSqlServerConnectionString As String
            Dim lobjParms As SwParameterCollection

            lstrSqlServerConnectionString = VeltaLiaGlobals.Current.SqlServerConnectionString
            If lstrSqlServerConnectionString <> String.Empty Then
                ' The connection string is split on ";" and "=", so "Data Source=SRV1;Initial
                ' Catalog=Main" puts "SRV1" in txtSqlServer.
                lobjParms = SwParameterCollection.FromString(lstrSqlServerConnectionString, ";", "=")
                If lobjParms.ParameterExists("Data Source") = True Then
                    txtSqlServer.Text = lobjParms.Item("Data Source").ParameterValue
                End If

                ' The database version is queried only when the network is available; otherwise
                ' the label is cleared. ToString(3) shows three components, such as 5.2.14.
                If VeltaLiaGlobals.Current.NetworkAvailable(False) = False Then
                    lblDatabaseVersion.Text = String.Empty
                Else
                    Dim lobjDatabaseVersion As Version = Nothing
                    Dim lobjFileVersion As New Version

                    Call VeltaLiaDatabase.GetDatabaseVersionInfo(lobjDatabaseVersion, lobjFileVersion)
                    lblDatabaseVersion.Text = "Database Version: " & lobjDatabaseVersion.ToString(3)
                End If
            End If

        End If

        ' Proxy settings are loaded whether or not the server tab was removed above.
        chkEnableProxy.Checked = VeltaLiaGlobals.Current.ProxyEnabled
        SwNumericUpDown.SetValue(nudProxyPort, VeltaLiaGlobals.Current.ProxyPort)

        ' A host made only of whitespace is trimmed to nothing and shown as an empty box.
        If VeltaLiaGlobals.Current.ProxyHost.Trim <> String.Empty Then
            txtProxyHost.Text = VeltaLiaGlobals.Current.ProxyHost.Trim
        Else
            txtProxyHost.Text = String.Empty
        End If

        ' Setting Checked to its current value raises no CheckedChanged event, so the handler is
        ' called directly to apply the state that depends on the checkbox.
        chkEnableProxy_CheckedChanged(Nothing, Nothing)

        chkPromptForUserLogin.Checked = lobjIniFile.ReadBoolean("Application", "PresenterMode", False)

        VeltaLiaConnectivity.LoadTimeoutControls(chkCustomFileServerTimeout,
                                          nudFileServerTimeoutSeconds,
                                          chkCustomSqlServerTimeout,
                                          nudSqlServerTimeoutSeconds,
                                          chkCustomPmServerTimeout,
                                          nudPmServerTimeoutSeconds)

        SwNumericUpDown.SetValue(nudMinimumNetworkSpeedForHighInK, VeltaLiaGlobals.Current.MinimumNetworkSpeedForHighInK)

        Dim lintUploadTimeoutMilliseconds As Integer

        ' -9999 marks a missing key: the custom timeout is then off, and the disabled spin box
        ' shows 5 seconds. A stored value is in milliseconds and is shown in seconds, so 7500
        ' becomes 7.5.
        lintUploadTimeoutMilliseconds = lobjIniFile.ReadInteger("Application", "ProjectUploadTimeout", -9999)
        If lintUploadTimeoutMilliseconds = -9999 Then
            chkCustomProjectUploadTimeout.Checked = False
            SwNumericUpDown.SetValue(nudProjectUploadTimeoutSeconds, 5)
            nudProjectUploadTimeoutSeconds.Enabled = False
        Else
            chkCustomProjectUploadTimeout.Checked = True
            SwNumericUpDown.SetValue(nudProjectUploadTimeoutSeconds, lintUploadTimeoutMilliseconds / 1000.0)
            nudProjectUploadTimeoutSeconds.Enabled = True
        End If

        mvarLocalProjectPath = lobjIniFile.ReadEntry("Settings", "LocalProjectPath", "", False)
        ' The full path is kept in mvarLocalProjectPath, while the textbox shows a form shortened
        ' to fit its width.
        txtLocalProjectPath.Text = SwFile.FileSpecFitControlWidth(mvarLocalProjectPath, txtLocalProjectPath, "", -1)

        Dim ldblAvailableFreeSpace As Double = 0
        ' Any failure, such as an empty or unknown path, leaves the free space at 0 and the space
        ' labels unchanged. Bytes are divided by 1024^3 to give gigabytes, so 53687091200 bytes
        ' shows as 50.0.
        Try
            Dim lstrDriveName As String = SwFile.FileSpecDrive(mvarLocalProjectPath)
            Dim lobjCurrentDrive As System.IO.DriveInfo = My.Computer.FileSystem.GetDriveInfo(lstrDriveName)
            ldblAvailableFreeSpace = lobjCurrentDrive.AvailableFreeSpace / 1024 ^ 3
            txtSpaceOnDrive.Text = SwDouble.Format(ldblAvailableFreeSpace, "0.0", False)
            lblSpaceOnDrive.Text = "Current space available on " & lstrDriveName & ":\ Drive:"
        Catch lobjException As Exception
        End Try

        Dim ldblCurrentLimitGb As Double = lobjIniFile.ReadDouble("Settings", "LocalFileAlertGb", 0)
        ' The Maximum is the larger of the saved limit and the free space, so the saved value
        ' always fits. A saved 120 with 80.5 free gives a maximum of 120, and if the drive lookup
        ' failed the maximum is the saved limit.
        nudLocalFileAlertGb.Maximum = CDec(Math.Max(ldblCurrentLimitGb, ldblAvailableFreeSpace))
        SwNumericUpDown.SetValue(nudLocalFileAlertGb, ldblCurrentLimitGb)


        ' Download options are available only when the file server can be reached.
        btnDownloadOptions.Enabled = VeltaLiaGlobals.Current.FileServerAvailable(False)

#End Region ' Server tab

#Region " Prometheus tab "

        If VeltaLiaGlobals.Current.HasModuleSsPrometheus = False Then
            tcOptions.TabPages.Remove(tbpPrometheus)
        Else

        End If

        ' Developer-group visibility is set even when the Prometheus tab has been removed.
        grpPartsDatabaseDeveloper.Visible = VeltaLiaGlobals.Current.DeveloperMode

#End Region ' Prometheus tab

#Region " PDF tab "

        fnbPdfFolder2.FolderName = VeltaLiaGlobals.Current.PdfFolder2
        fnbPdfFolder3.FolderName = VeltaLiaGlobals.Current.PdfFolder3
        fnbPdfFolder4.FolderName = VeltaLiaGlobals.Current.PdfFolder4

        chkPdfDontEverCheck.Checked = VeltaLiaGlobals.Current.IniFile.ReadBoolean("PdfFiles", "DontEverCheck", False)
        chkPdfSearchCustomFirst.Checked = VeltaLiaGlobals.Current.IniFile.ReadBoolean("PdfFiles", "SearchCustomFirst", False)
        UpdatePdfFileCount()

        ' These helpers run after the two PDF checkboxes and the file count have been loaded.
        PdfEnableDisableControls()

        UpdateGhostscriptSettings()
        UpdateCutePdfSettings()

        ' The printer list is filled before SetText, so the saved printer name can match an entry.
        PopulatePostscriptPrinterDrivers()
        SwComboBox.SetText(cbxPostscriptPrinter, VeltaLiaGlobals.Current.PostscriptPrinterName)


#End Region ' PDF tab

#Region " Estimating module "

        ' Without the estimator module the tab is removed, but the two template combos below are
        ' still loaded.
        If VeltaLiaGlobals.Current.HasModuleSsEstimator = False Then
            tcOptions.TabPages.Remove(tbpEstimating)
        Else
            uctEstimateTemplates.Initialize(False)
        End If

        LoadEstTemplateCombobox(cbxEstTaskSheetTemplate, "*.doc", "TaskSheetTemplate")
        LoadEstTemplateCombobox(cbxEstTaskSheetRules, "*.xls", "TaskSheetRules")

#End Region ' Estimating module

#Region " Designer Suite module "

        chkTopParts.Checked = lobjIniFile.ReadBoolean("Designer Suite", "ShowTopParts", False)
        chkTestedParts.Checked = lobjIniFile.ReadBoolean("Designer Suite", "ShowTestedPartsOnly", False)

        ' On the SE branch the rating column is forced on and locked, and the INI value is
        ' ignored.
        If VeltaLiaGlobals.Current.IsSeBranch = True Then
            'show both field
            chkPzBrowserShowSeRating.Checked = True
            chkPzBrowserShowSeRating.Enabled = False
        Else
            chkPzBrowserShowSeRating.Checked = lobjIniFile.ReadBoolean("Settings", "PzBrowserShowSeRating", False)

        End If

        ' DesignerTab_Initialize runs after the top, tested and SE rating checkboxes have been
        ' set.
        DesignerTab_Initialize()

        SwNumericUpDown.SetValue(nudWptTimeout, lobjIniFile.ReadInteger("WorkPlace Tech", "OpenWtpTimeout", 30))
        chkWptDontHideStencils.Checked = lobjIniFile.ReadBoolean("WorkPlace Tech", "DontHideStencils", False)
        fnbWptBlank.FileName = VeltaLiaWorkPlaceTechController.GetBlankWpt5ApplicationFullPath()

        ' When the XPSI keys are absent, the defaults C:\PSI and XPSI.EXE are used.
        fnbXpsiFolder.FolderName = lobjIniFile.ReadEntry("XPSI", "RootFolder", "C:\PSI", False)
        txtXpsiExe.Text = lobjIniFile.ReadEntry("XPSI", "ExeFileName", "XPSI.EXE", False)

        chkOpenVsdWithVisioViewer.Checked = VeltaLiaGlobals.Current.IniFile.ReadBoolean("Settings", "OpenVsdWithVisioViewer", False)

        fnbPdfEditor.FileName = VeltaLiaGlobals.Current.IniFile.ReadEntry("PdfFiles", "PdfEditor", "", False)

#End Region ' Designer Suite module

    End Sub

#End Region ' Initialize


End Class
