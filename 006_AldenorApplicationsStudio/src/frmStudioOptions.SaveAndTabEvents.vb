' Saves the options dialog and handles its per-tab events. btnOK_Click copies control values into
' the shared INI file (reached both as VeltaLiaGlobals.Current.IniFile and as the local alias
' cIniLocal) and into properties of VeltaLiaGlobals.Current, VeltaLiaPz and the connectivity
' helper, then resets the system catalog. The other handlers enable dependent inputs as checkboxes
' toggle, owner-draw the tab headers, test connections, open folders and run recovery, sync and
' download forms. Moving the local project folder calls btnOK_Click to store the whole form before
' the application restarts. The Designer Suite region pairs a combobox array with a template-type
' array by index, so both arrays must exist before InitializeDsTemplateComboboxes runs.
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Qt
Imports Aldenor.Qt.Pz
Imports Aldenor.Qt.Prometheus
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.Fire
Imports Aldenor.Windows.Forms
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class frmStudioOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes every option from the form's controls. btnMoveLocalFilesFolder_Click also calls it
    ''' directly with Nothing for sender and e, so the body must not rely on either argument.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        Dim strValue As String
        ' This is the same object as VeltaLiaGlobals.Current.IniFile. Writes through either name go to
        ' the same INI file, and only the section names differ.
        Dim cIniLocal As SwIniFile = VeltaLiaGlobals.Current.IniFile

        ' The checkbox is stored inverted: a checked "show on startup" box writes
        ' DoNotShowOpenProject=False.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Application", "DoNotShowOpenProject", (Not chkShowOpenProjectOnStartup.Checked).ToString)

        VeltaLiaGlobals.Current.IniFile.WriteEntry("Application", "HideTreeToolTips", chkHideTreeToolTips.Checked.ToString)
        VeltaLiaGlobals.Current.SetShowTreeToolTips()

        VeltaLiaGlobals.Current.IniFile.WriteEntry("Application", "TitleBarJobQuoteNumberFirst", chkTitleBarJobQuoteNumberFirst.Checked.ToString)

        ' Convert.ToInt32 rounds the Decimal to the nearest even integer on a tie, so 7.5 is
        ' written as "8" and 6.5 as "6".
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Application", "ShowMruProjectCount", Convert.ToInt32(nudMruProjectCount.Value).ToString)

        'Save Autosave timeout.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Application", "AutosaveTimeout", nudAutosave.Value.ToString)
        ' The INI gets the Decimal's own text, while the in-memory property gets the rounded
        ' integer. The two agree while the control shows no decimal places.
        VeltaLiaGlobals.Current.AutosaveTimeoutInMin = Convert.ToInt32(nudAutosave.Value)

        'Local drive low space in gb
        cIniLocal.WriteEntry("Settings", "LocalFileAlertGb", nudLocalFileAlertGb.Value.ToString)
        ' The key is spelled AutoSynchFilesTab, unlike the control name, and any code that reads
        ' this setting back must use that exact key.
        cIniLocal.WriteEntry("Settings", "AutoSynchFilesTab", chkAutoSyncFilesTab.Checked.ToString)
        cIniLocal.WriteEntry("Settings", "AutoSynchFilesTabFrequency", nudAutoSyncFilesTabFrequency.Value.ToString)

        'Proxy settings
        VeltaLiaGlobals.Current.ProxyEnabled = chkEnableProxy.Checked
        ' The host is trimmed, so surrounding spaces never reach the property. An empty box gives
        ' an empty host.
        VeltaLiaGlobals.Current.ProxyHost = txtProxyHost.Text.Trim
        VeltaLiaGlobals.Current.ProxyPort = Convert.ToInt32(nudProxyPort.Value)

        'Presenter mode.
        cIniLocal.WriteEntry("Application", "PresenterMode", chkPromptForUserLogin.Checked.ToString)

        'Timeout values.
        VeltaLiaConnectivity.SaveTimeoutValues(chkCustomFileServerTimeout, nudFileServerTimeoutSeconds, chkCustomSqlServerTimeout, nudSqlServerTimeoutSeconds, chkCustomPmServerTimeout, nudPmServerTimeoutSeconds)
        ' Convert.ToInt64 rounds the value the same way as the Int32 conversions above.
        VeltaLiaGlobals.Current.MinimumNetworkSpeedForHighInK = Convert.ToInt64(nudMinimumNetworkSpeedForHighInK.Value)
        ' Seconds are stored as milliseconds: 30 becomes Convert.ToInt32(30 * 1000) = "30000".
        ' When the box is unchecked, an empty value is written, so no custom timeout number
        ' remains in the entry.
        If chkCustomProjectUploadTimeout.Checked Then
            VeltaLiaGlobals.Current.IniFile.WriteEntry("Application", "ProjectUploadTimeout", Convert.ToInt32(nudProjectUploadTimeoutSeconds.Value * 1000).ToString)
        Else
            VeltaLiaGlobals.Current.IniFile.WriteEntry("Application", "ProjectUploadTimeout", "")
        End If

        'Designer Suite tab.
        DesignerTab_OnSave()
        ' These two entries are written after DesignerTab_OnSave in the "Designer Suite" section.
        ' The SE rating flag on the next line goes to "Settings" instead.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Designer Suite", "ShowTopParts", chkTopParts.Checked.ToString)
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Designer Suite", "ShowTestedPartsOnly", chkTestedParts.Checked.ToString)
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Settings", "PzBrowserShowSeRating", chkPzBrowserShowSeRating.Checked.ToString)
        ' The parts database location is changed only in developer mode. Otherwise
        ' PzConnectionLocation keeps its current value.
        If VeltaLiaGlobals.Current.DeveloperMode Then
            If optPartsDatabaseUseCache.Checked Then
                VeltaLiaPz.PzConnectionLocation = PzLocale.Cache
            Else
                VeltaLiaPz.PzConnectionLocation = PzLocale.FileServerFtp
            End If
        End If

        'PDF folders.
        VeltaLiaGlobals.Current.PdfFolder2 = fnbPdfFolder2.FolderName
        ' The properties are set first so that the INI writes below can read them back.
        VeltaLiaGlobals.Current.PdfFolder3 = fnbPdfFolder3.FolderName
        VeltaLiaGlobals.Current.PdfFolder4 = fnbPdfFolder4.FolderName

        VeltaLiaGlobals.Current.IniFile.WriteEntry("PdfFiles", "DontEverCheck", chkPdfDontEverCheck.Checked.ToString)
        VeltaLiaGlobals.Current.IniFile.WriteEntry("PdfFiles", "SearchCustomFirst", chkPdfSearchCustomFirst.Checked.ToString)
        ' These writes take the properties rather than the controls, which keeps the INI and the
        ' in-memory folders identical.
        cIniLocal.WriteEntry("PdfFiles", "PdfFolder2", VeltaLiaGlobals.Current.PdfFolder2)
        cIniLocal.WriteEntry("PdfFiles", "PdfFolder3", VeltaLiaGlobals.Current.PdfFolder3)
        cIniLocal.WriteEntry("PdfFiles", "PdfFolder4", VeltaLiaGlobals.Current.PdfFolder4)

        'Security Estimator tab.
        '----------------------

        If VeltaLiaGlobals.Current.HasModuleSsEstimator Then
            ' Template edits are saved only when the estimator module is present. The task sheet
            ' entries below are written in every case.
            uctEstimateTemplates.SaveChanges()
        End If
        ' Text is used rather than SelectedItem, so a typed value that is not in the list is saved
        ' as well.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Estimating", "TaskSheetTemplate", cbxEstTaskSheetTemplate.Text)
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Estimating", "TaskSheetRules", cbxEstTaskSheetRules.Text)

        'Write settings.
        strValue = "" : If Me.cbxPostscriptPrinter.SelectedItem IsNot Nothing Then strValue = Me.cbxPostscriptPrinter.SelectedItem.ToString
        ' With no printer selected, strValue stays empty, and an empty name goes to both the
        ' property and the INI.
        VeltaLiaGlobals.Current.PostscriptPrinterName = strValue
        cIniLocal.WriteEntry("PdfGenerator", "PostscriptPrinterName", strValue)

        VeltaLiaGlobals.Current.IniFile.WriteEntry("WorkPlace Tech", "OpenWtpTimeout", nudWptTimeout.Value.ToString)
        VeltaLiaGlobals.Current.IniFile.WriteEntry("WorkPlace Tech", "DontHideStencils", chkWptDontHideStencils.Checked.ToString)
        ' FileName and FolderName are written exactly as the browsers hold them, with no trimming,
        ' unlike the XPSI executable text.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("WorkPlace Tech", "TemplateFilePath", fnbWptBlank.FileName)
        VeltaLiaGlobals.Current.IniFile.WriteEntry("XPSI", "RootFolder", fnbXpsiFolder.FolderName)
        VeltaLiaGlobals.Current.IniFile.WriteEntry("XPSI", "ExeFileName", txtXpsiExe.Text.Trim)

        VeltaLiaGlobals.Current.IniFile.WriteEntry("Settings", "OpenVsdWithVisioViewer", chkOpenVsdWithVisioViewer.Checked.ToString)
        ' The PDF editor path shares the "PdfFiles" section with the folder entries above.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("PdfFiles", "PdfEditor", fnbPdfEditor.FileName)

        'Clear system catalog so that changes take place currently.
        VeltaLiaPrometheus.ResetSystemCatalog()

    End Sub


    ''' <summary>
    ''' Closes without writing anything, so only btnOK_Click stores settings.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Owner-draws each tab header with a lighter fill for the selected tab. The text sits 6 pixels
    ''' from the left edge and is centred vertically.
    ''' </summary>
    Private Sub tcOptions_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles tcOptions.DrawItem

        Dim oRectangle As RectangleF = New RectangleF(e.Bounds.X, e.Bounds.Y + 2, e.Bounds.Width, e.Bounds.Height - 2)

        Dim oTc As TabControl = CType(sender, TabControl)
        Dim oGraphics As Graphics = e.Graphics
        Dim oTextSize As SizeF
        Dim strText As String
        Dim intX As Integer
        Dim intY As Integer

        strText = oTc.TabPages(e.Index).Text
        oTextSize = oGraphics.MeasureString(strText, oTc.Font)
        intX = e.Bounds.Left + 6
        ' Example: a height of 22 and a text height of 13.6 give CInt(8.4) = 8, then 8 \ 2 = 4, so
        ' the text is drawn 4 pixels below the top.
        intY = e.Bounds.Top + (CInt(e.Bounds.Height - oTextSize.Height) \ 2)

        ' The handler is attached only to tcOptions, so oTc and tcOptions are the same control.
        If (tcOptions.SelectedIndex = e.Index) Then
            oGraphics.FillRectangle(SystemBrushes.ControlLightLight, e.Bounds)
        Else
            oGraphics.FillRectangle(SystemBrushes.ControlLight, e.Bounds)
        End If
        ' The text is always black, whether or not the tab is selected.
        oGraphics.DrawString(strText, oTc.Font, Brushes.Black, intX, intY)
    End Sub


    Private Sub btnClipboardApply_Click(sender As Object, e As EventArgs) Handles btnClipboardApply.Click
        Dim strReport As String = String.Empty

        ' Colons are stripped before storing, so "K:" is written as "K".
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Settings", "ClipboardDriveLetter", cbxClipboardDriveLetters.Text.Replace(":", ""))

        ' The clipboard is shown only when a drive letter is entered. strReport starts empty and
        ' is handed to ShowClipboard, and whatever it holds afterwards is passed to ShowError.
        If cbxClipboardDriveLetters.Text <> String.Empty Then
            frmStudio.ShowClipboard(strReport)
        End If

        VeltaLiaMessageBox.ShowError(strReport)

    End Sub


    Private Sub chkAutoSynchFilesTab_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoSyncFilesTab.CheckedChanged
        ' The frequency can be edited only while auto-sync is checked.
        nudAutoSyncFilesTabFrequency.Enabled = chkAutoSyncFilesTab.Checked
    End Sub


    Private Sub btnTestSqlConnection_Click(sender As Object, e As EventArgs) Handles btnTestSqlConnection.Click
        Dim oDbConnection = VeltaLiaDatabase.GetConnection
        Dim strError As String = String.Empty

        ' Runs SELECT GetDate() as a single round trip. Success is judged only by whether strError
        ' comes back non-empty, and the returned date is discarded.
        oDbConnection.ExecuteScalarDate("SELECT GetDate()", strError)
        If strError <> String.Empty Then
            VeltaLiaMessageBox.ShowError("Unable to connect to the SQL Server: " & vbNewLine & vbNewLine & strError)
        Else
            VeltaLiaMessageBox.ShowMessage("Connected to SQL Server Successfully")
        End If
    End Sub


    Private Sub btnRecoverFileInfo_Click(sender As Object, e As EventArgs) Handles btnRecoverFileInfo.Click
        ' The hourglass wraps a long-running export. All three recovery buttons report into the
        ' same progress bar.
        SwForm.HourglassOn(Me)
        VeltaLiaFormServerEmergencyRecover.LocalFileListToCsv(Me.pbStatusCollectServerFiles)
        SwForm.HourglassOff(Me)
    End Sub

    Private Sub btnRecoverFileInfo2_Click(sender As Object, e As EventArgs) Handles btnRecoverFileInfo2.Click
        SwForm.HourglassOn(Me)
        VeltaLiaFormServerEmergencyRecover2.LocalFileListToCsv(Me.pbStatusCollectServerFiles)
        SwForm.HourglassOff(Me)
    End Sub

    Private Sub btnCopyLocalFilesToServer_Click(sender As Object, e As EventArgs) Handles btnCopyLocalFilesToServer.Click
        SwForm.HourglassOn(Me)
        ' Uses the second recovery class to copy files listed in a CSV back to the server, with
        ' the same progress bar and hourglass.
        VeltaLiaFormServerEmergencyRecover2.CopyLocalFilesFromCsv(Me.pbStatusCollectServerFiles)
        SwForm.HourglassOff(Me)
    End Sub


    Private Sub chkEnableProxy_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableProxy.CheckedChanged
        ' Host and port can be edited only while the proxy is enabled.
        txtProxyHost.Enabled = chkEnableProxy.Checked
        nudProxyPort.Enabled = chkEnableProxy.Checked
    End Sub


    Private Sub btnCheckConnectivity_Click(sender As Object, e As EventArgs) Handles btnCheckConnectivity.Click
        Dim oForm As VeltaLiaFormConnectivity

        ' Timeouts are saved before the connectivity form opens, so it works with the values
        ' currently on screen. Afterwards they are reloaded into the controls, so the controls
        ' show whatever is stored once the dialog closes.
        VeltaLiaConnectivity.SaveTimeoutValues(chkCustomFileServerTimeout, nudFileServerTimeoutSeconds, chkCustomSqlServerTimeout, nudSqlServerTimeoutSeconds, chkCustomPmServerTimeout, nudPmServerTimeoutSeconds)
        oForm = New VeltaLiaFormConnectivity
        oForm.Initialize()
        oForm.ShowDialog()

        VeltaLiaConnectivity.LoadTimeoutControls(chkCustomFileServerTimeout, nudFileServerTimeoutSeconds, chkCustomSqlServerTimeout, nudSqlServerTimeoutSeconds, chkCustomPmServerTimeout, nudPmServerTimeoutSeconds)

    End Sub

    Private Sub chkCustomProjectUploadTimeout_CheckedChanged(sender As Object, e As EventArgs) Handles chkCustomProjectUploadTimeout.CheckedChanged
        nudProjectUploadTimeoutSeconds.Enabled = chkCustomProjectUploadTimeout.Checked
    End Sub


    Private Sub txtLocalProjectPath_Resize(sender As Object, e As EventArgs) Handles txtLocalProjectPath.Resize
        ' The displayed text is recomputed from mvarLocalProjectPath on every resize to fit the
        ' box width. The field holds the full path, and the box shows only a fitted form of it.
        txtLocalProjectPath.Text = SwFile.FileSpecFitControlWidth(mvarLocalProjectPath, txtLocalProjectPath)
    End Sub


    Private Sub btnMoveLocalFilesFolder_Click(sender As Object, e As EventArgs) Handles btnMoveLocalFilesFolder.Click
        Dim oForm As New VeltaLiaFormChangeLocalFolderPath()
        Dim strDestinationPath As String
        Dim boolMoveFiles As Boolean
        Dim strReport As String, strOriginalPath As String

        oForm.Icon = Me.Icon
        oForm.Initialize()
        ' Cancel leaves the path and the files untouched.
        If oForm.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        'Get user selected details.
        strDestinationPath = oForm.LocalFolderPath
        strOriginalPath = VeltaLiaGlobals.Current.LocalProjectPath
        ' The string comparison is exact, so a path that differs only in letter case counts as a
        ' new path.
        If strDestinationPath = VeltaLiaGlobals.Current.LocalProjectPath Then
            'User has selected the same path.
            Exit Sub
        End If
        boolMoveFiles = oForm.MoveFiles

        'Move files.
        If boolMoveFiles Then
            strReport = String.Empty
            ' An existing destination folder is deleted recursively so the move can create it. Any
            ' non-empty report aborts before the project path setting changes.
            If SwDirectory.DirectoryExists(strDestinationPath) Then
                strReport = SwDirectory.DirectoryDelete(strDestinationPath, True)
                If strReport <> String.Empty Then
                    VeltaLiaMessageBox.ShowError("Unable to move files: " & strReport)
                    Exit Sub
                End If
            End If
            ' A non-empty string means the move failed, and the stored path is then left as it
            ' was.
            strReport = SwDirectory.DirectoryMove(strOriginalPath, strDestinationPath)
            If strReport <> String.Empty Then
                VeltaLiaMessageBox.ShowError("Unable to move files: " & strReport)
                Exit Sub
            End If

            'Modify pdf paths to point at the new folder.
            Dim oPdfControls As FolderNameBrowser() = {fnbPdfFolder2, fnbPdfFolder3, fnbPdfFolder4}
            ' PDF folders under the old path are rebased onto the new one. For example, with
            ' original "C:\Proj", destination "D:\Work" and folder "C:\Proj\Pdf", the match is
            ' made on "c:\proj\pdf", giving "D:\Work\pdf" with the remainder lowercased.
            For Each fnbControl In oPdfControls
                If fnbControl.FolderName.ToLower.Contains(strOriginalPath.ToLower) Then
                    fnbControl.FolderName = fnbControl.FolderName.ToLower.Replace(strOriginalPath.ToLower, strDestinationPath)
                End If
            Next
        End If

        ' Runs whether or not files were moved. When MoveFiles is false, only the stored path
        ' changes.
        VeltaLiaGlobals.Current.SetLocalProjectPath(strDestinationPath)
        VeltaLiaMessageBox.ShowMessage("The application needs to restart for the changes to take effect")

        ' Stores the rest of the form, including the PDF folders just rebased, before the restart.
        btnOK_Click(Nothing, Nothing)

        Try
            ' Any exception from Restart is caught and ignored, so the method still returns
            ' normally.
            Application.Restart()
        Catch oEx As Exception
        End Try

    End Sub


    Private Sub lblApplicationDataFolder_Click(ByVal sender As Object, e As EventArgs) Handles lblApplicationDataFolder.Click
        OpenFolder(VeltaLiaGlobals.Current.AppDataPath(True))
    End Sub

    ''' <summary>
    ''' The method name differs from the button it handles, btnDownloadOptions.
    ''' </summary>
    Private Sub btnOptions_Click(sender As Object, e As EventArgs) Handles btnDownloadOptions.Click
        Dim oForm = New VeltaLiaFormBackgroundUpdaterOptions
        oForm.Initialize()
        oForm.ShowDialog()
    End Sub

#Region "   Pdf    "

    ''' <summary>
    ''' Creates the folder first, so Process.Start opens a folder that exists. A failure to start is
    ''' shown in a message instead of being thrown.
    ''' </summary>
    Private Sub OpenFolder(strPath As String)
        SwDirectory.DirectoryEnsureExists(strPath)
        Try
            System.Diagnostics.Process.Start(strPath)
        Catch ex As Exception
            VeltaLiaMessageBox.ShowError("Unable to open folder: " & ex.Message)
        End Try
    End Sub

    Private Sub lnkLocalLibrary_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkLocalLibrary.LinkClicked
        OpenFolder(VeltaLiaGlobals.Current.SystemLibraryPath(True))
    End Sub

    Private Sub PdfEnableDisableControls()
        ' Downloading is allowed only while the file server reports itself available.
        btnPdfDownloadLatest.Enabled = VeltaLiaGlobals.Current.FileServerAvailable(False)
    End Sub

    Private Sub lnkLocalPdfFolder_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkLocalPdfFolder.LinkClicked
        OpenFolder(VeltaLiaGlobals.Current.PdfFilesPath(True))
    End Sub

    ''' <summary>
    ''' Refreshes the PDF count and the download button together whenever the folder changes.
    ''' </summary>
    Private Sub fnbPdfFolder1_FolderNameChanged(sender As Object, e As EventArgs)
        UpdatePdfFileCount()
        PdfEnableDisableControls()
    End Sub

    Private Sub UpdatePdfFileCount()
        txtPdfFileCount.Text = GetPdfFileCount().ToString
    End Sub

    Private Function GetPdfFileCount() As Integer
        Dim listFiles As List(Of String)
        ' Counts *.pdf files recursively under the local PDF folder, so files in subfolders are
        ' included.
        listFiles = SwDirectory.DirectoryGetFilesRecursive(VeltaLiaGlobals.Current.PdfFilesPath(True), "*.pdf")
        Return listFiles.Count
    End Function

    Private Sub btnPdfDownloadLatest_Click(sender As Object, e As EventArgs) Handles btnPdfDownloadLatest.Click
        Dim strErrorMessage As String = String.Empty
        Dim oForm As VeltaLiaFormPzPdfFileSychToCompanyServer

        SwForm.HourglassOn(Me)
        oForm = New VeltaLiaFormPzPdfFileSychToCompanyServer
        ' A non-empty return means the form has already shown its errors. The dialog opens only on
        ' an empty return, and the count is refreshed afterwards because the dialog works on that
        ' folder.
        strErrorMessage = oForm.Initialize(VeltaLiaGlobals.Current.PdfFilesPath(True), True, False)
        SwForm.HourglassOff(Me)

        If strErrorMessage <> String.Empty Then
            'Form already displays all the errors it found.
        Else
            oForm.ShowDialog()
            UpdatePdfFileCount()
        End If

    End Sub

#End Region

#Region "   Designer Suite tab.  "

    Private Sub DesignerTab_Initialize()
        Dim oIni As SwIniFile = VeltaLiaGlobals.Current.IniFile

        ' The template group is enabled only for the Designer Suite module, and the diagnostic
        ' group is visible only in developer mode.
        grpDsTemplateFiles.Enabled = VeltaLiaGlobals.Current.HasModuleDs

        grpDsDiagnostic.Visible = VeltaLiaGlobals.Current.DeveloperMode
        chkDsRemoveStencilPathOnExit.Enabled = VeltaLiaGlobals.Current.DeveloperMode

        chkDsUpdateVbaCodeOnOpen.Checked = oIni.ReadBoolean("Designer Suite", "UpdateVbaOnOpen", True)
        ' Stored inverted: DontRemoveStencilPathOnExit=False shows as a checked box. The default
        ' of False leaves the box checked.
        chkDsRemoveStencilPathOnExit.Checked = Not oIni.ReadBoolean("Designer Suite", "DontRemoveStencilPathOnExit", False)

        ' Both arrays have seven entries matched by index, such as cbxDsTemplateToc with DsToc.
        ' Adding a combobox requires adding its type at the same position.
        DsTemplatesComboboxes = New ComboBox() {cbxDsTemplateBlankDrawing, cbxDsTemplateToc, cbxDsTemplateValveSchedule, cbxDsTemplateDamperSchedule, cbxDsTemplateAirFlowSchedule, cbxDsTemplateValveLegend, cbxDsTemplateDetailsDrawing}
        DsTemplateFileTypes = New VeltaLiaTemplateFileType() {VeltaLiaTemplateFileType.DsVisioDrawings, VeltaLiaTemplateFileType.DsToc, VeltaLiaTemplateFileType.DsValveSchedule, _
                                                          VeltaLiaTemplateFileType.DsDamperSchedule, VeltaLiaTemplateFileType.DsAirFlowSchedule, VeltaLiaTemplateFileType.DsValveLegend, VeltaLiaTemplateFileType.DsDetailsDrawing}
        InitializeDsTemplateComboboxes()

        chkDsAlwaysBrowsePartsForSmartClones.Checked = VeltaLiaGlobals.Current.IniFile.ReadBoolean("Designer Suite", "AlwaysBrowsePartsForSmartClones", False)
        chkDsShowSensorPointTabFirst.Checked = VeltaLiaGlobals.Current.IniFile.ReadBoolean("Designer Suite", "ShowSensorPointTabFirst", False)
        chkDsCleanDocumentStencilOnSave.Checked = VeltaLiaGlobals.Current.IniFile.ReadBoolean("Designer Suite", "CleanDocumentStencilOnSave", True)
        chkDsDontLoadDefaultShapeMenu.Checked = VeltaLiaGlobals.Current.IniFile.ReadBoolean("Designer Suite", "DontLoadDefaultShapeMenu", False)
        chkDsDontLoadEnterpriseShapeMenu.Checked = VeltaLiaGlobals.Current.IniFile.ReadBoolean("Designer Suite", "DontLoadEnterpriseShapeMenu", False)
        ' The enterprise shape menu option appears only when AccountFamilyNumber is above zero.
        chkDsDontLoadEnterpriseShapeMenu.Visible = VeltaLiaGlobals.Current.AccountFamilyNumber > 0
        chkDsDontOverrideShapeDescriptions.Checked = VeltaLiaGlobals.Current.IniFile.ReadBoolean("Designer Suite", "DontOverrideShapeDescriptions", False)


        ' The auto-update flags are read from VeltaLiaGlobals properties rather than directly from
        ' the INI.
        chkDsAutoUpdatesAutoInsert.Checked = VeltaLiaGlobals.Current.DsAutoUpdatesAutoInsert
        chkDsAutoUpdatesBomShapes.Checked = VeltaLiaGlobals.Current.DsAutoUpdatesBomShapes
        chkDsAutoUpdatesPanels.Checked = VeltaLiaGlobals.Current.DsAutoUpdatesPanels
        chkDsAutoUpdatesUpgradeShapes.Checked = VeltaLiaGlobals.Current.DsAutoUpdatesUpgradeShapes
        chkDsAutoUpdatesScheduleShapes.Checked = VeltaLiaGlobals.Current.DsAutoUpdatesScheduleShapes

    End Sub


    Private Sub InitializeDsTemplateComboboxes()
        Dim boolIsCompanyOverriden As Boolean, boolEnable As Boolean

        ' Fills boolIsCompanyOverriden and boolEnable, which every combobox load below then uses.
        VeltaLiaTemplateFileManager.InitializeTemplateOverrideControls(chkDsTemplateOverrideCompany, lblDsTemplatesIndicateDefault, boolIsCompanyOverriden, boolEnable)
        For intI = 0 To DsTemplatesComboboxes.Length - 1
            VeltaLiaTemplateFileManager.LoadTemplateCombobox(DsTemplatesComboboxes(intI), DsTemplateFileTypes(intI), boolIsCompanyOverriden, boolEnable)
        Next
        ' Combos are enabled when the company has no template override, or when the user has
        ' checked the override box.
        EnableDisableDsComboBoxes(Not boolIsCompanyOverriden OrElse chkDsTemplateOverrideCompany.Checked) 'Outline what templates would be used.

    End Sub


#End Region

End Class
