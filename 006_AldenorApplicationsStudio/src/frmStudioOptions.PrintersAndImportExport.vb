' Handles the Designer Suite, printer, estimating-template, WorkPlace Tech cleanup and settings
' import and export parts of the options dialog. DesignerTab_OnSave writes the Designer Suite
' controls to the application INI file, using the parallel combobox and template-type arrays that
' DesignerTab_Initialize builds. The printer helpers hide an install button once Ghostscript or
' the CutePDF printer is detected, and they refill the PostScript printer list whose selection
' btnOK_Click later saves. Import and export move a subset of the dialog's controls to and from a
' separate INI file, so the section and key names must match in both directions. Import only fills
' the controls, and nothing is stored until OK is clicked.
Option Strict On

Imports Aldenor.IO
Imports Aldenor.Net
Imports Aldenor.Qt
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Types
Imports Aldenor.Windows.Forms

Partial Public Class frmStudioOptions
    Inherits Form

    'Designer Suite
    Private Sub DesignerTab_OnSave()

        'Save the templates.
        VeltaLiaTemplateFileManager.SetTemplateIniFileEntry(VeltaLiaGlobals.Current.IniFile, _
                                                        "OverrideCompany", _
                                                        chkDsTemplateOverrideCompany.Checked.ToString)
        ' DsTemplatesComboboxes and DsTemplateFileTypes are assigned in DesignerTab_Initialize, so
        ' this loop depends on that having run. The bound comes from the combobox array, so the
        ' type array must be at least as long and in the same order.
        For z = 0 To DsTemplatesComboboxes.Length - 1
            ' Entry z of the combobox array is saved with entry z of the type array, the same
            ' pairing InitializeDsTemplateComboboxes uses when loading them.
            VeltaLiaTemplateFileManager.SaveTemplateCombobox(DsTemplatesComboboxes(z), DsTemplateFileTypes(z))
        Next z

        'Save the update on open setting.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Designer Suite", "UpdateVbaOnOpen", chkDsUpdateVbaCodeOnOpen.Checked.ToString)

        'Save DontRemoveStencilPathOnExit.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Designer Suite", "DontRemoveStencilPathOnExit", (Not chkDsRemoveStencilPathOnExit.Checked).ToString)

        'Save the always browse setting.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Designer Suite", "AlwaysBrowsePartsForSmartClones", chkDsAlwaysBrowsePartsForSmartClones.Checked.ToString)

        'Save ShowSensorPointTabFirst.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Designer Suite", "ShowSensorPointTabFirst", chkDsShowSensorPointTabFirst.Checked.ToString)

        'Save CleanDocumentStencilOnSave.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Designer Suite", "CleanDocumentStencilOnSave", chkDsCleanDocumentStencilOnSave.Checked.ToString)

        'Save DontLoadDefaultShapeMenu.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Designer Suite", "DontLoadDefaultShapeMenu", chkDsDontLoadDefaultShapeMenu.Checked.ToString)

        'Save DontLoadEnterpriseShapeMenu.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Designer Suite", "DontLoadEnterpriseShapeMenu", chkDsDontLoadEnterpriseShapeMenu.Checked.ToString)

        'Save DontOverrideShapeDescriptions.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Designer Suite", "DontOverrideShapeDescriptions", chkDsDontOverrideShapeDescriptions.Checked.ToString)

        'Save AutoUpdatesAutoInsert.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Designer Suite", "DsAutoUpdatesAutoInsert", chkDsAutoUpdatesAutoInsert.Checked.ToString)
        'Save AutoUpdatesBomShapes.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Designer Suite", "DsAutoUpdatesBomShapes", chkDsAutoUpdatesBomShapes.Checked.ToString)
        'Save AutoUpdatesPanels.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Designer Suite", "DsAutoUpdatesPanels", chkDsAutoUpdatesPanels.Checked.ToString)
        'Save AutoUpdatesUpgradeShapes.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Designer Suite", "DsAutoUpdatesUpgradeShapes", chkDsAutoUpdatesUpgradeShapes.Checked.ToString)
        'Save AutoUpdatesScheduleShapes.
        VeltaLiaGlobals.Current.IniFile.WriteEntry("Designer Suite", "DsAutoUpdatesScheduleShapes", chkDsAutoUpdatesScheduleShapes.Checked.ToString)
    End Sub

    Private Sub lblAppDataCustomTemplates_Click(sender As Object, e As EventArgs) Handles lblAppDataCustomTemplates.Click
        ' OpenFolder creates the custom templates folder before opening it, so this works even
        ' before any custom template exists.
        OpenFolder(VeltaLiaGlobals.Current.CustomTemplatesPath(True))
    End Sub

    ''' <summary>
    ''' Enabled is set the same way on every template combobox. Both the override checkbox handler
    ''' and InitializeDsTemplateComboboxes drive it.
    ''' </summary>
    Private Sub EnableDisableDsComboBoxes(boolEnabled As Boolean)
        For Each cbx In DsTemplatesComboboxes
            cbx.Enabled = boolEnabled
        Next cbx
    End Sub

    Private Sub chkDsTemplateOverrideCompany_CheckedChanged(sender As Object, e As EventArgs) Handles chkDsTemplateOverrideCompany.CheckedChanged
        EnableDisableDsComboBoxes(chkDsTemplateOverrideCompany.Checked)
        ' Checking the override only enables the comboboxes and keeps their current selections,
        ' while unchecking also resets them.
        If Not chkDsTemplateOverrideCompany.Checked Then
            For Each cbx In DsTemplatesComboboxes
                ' Index 1 needs at least two items in each combobox by this point, or the
                ' assignment throws ArgumentOutOfRangeException.
                cbx.SelectedIndex = 1
            Next cbx
        End If
    End Sub

    Private Sub lnkCustomTemplates_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkCustomTemplates.LinkClicked

        ' The path is fetched once, so the folder that is created and the folder that is opened
        ' are the same.
        Dim strFolder As String = VeltaLiaGlobals.Current.CustomTemplatesPath(True)
        ' Creating the folder first gives the shell an existing folder to open.
        SwDirectory.DirectoryEnsureExists(strFolder)

        Try
            Process.Start(strFolder)

        Catch ex As Exception
            ' A failure to open is shown as a message instead of propagating out of the event
            ' handler.
            VeltaLiaMessageBox.ShowError("Unable to open folder: " & ex.Message, "", False, "")
        End Try
    End Sub

    ''' <summary>
    ''' When Ghostscript is found, the install button is hidden and the label changes. Nothing here
    ''' shows the button again, so if Ghostscript is not found the controls keep their current
    ''' state.
    ''' </summary>
    Private Sub UpdateGhostscriptSettings()

        If SwGhostscript.IsGhostscriptInstalled Then
            btnGhostscriptInstall.Visible = False
            lblGhostscriptInstall.Text = "Ghostscript 8.64 is installed on your computer"
        End If
    End Sub

    Private Sub UpdateCutePdfSettings()

        ' The loop stops at the first installed printer whose name is exactly "CutePDF Writer",
        ' case included.
        For Each printer In SwPrinter.GetInstalledPrinters
            If printer = "CutePDF Writer" Then
                btnCutePdfInstall.Visible = False
                lblCutePdfInstall.Text = "CutePDF Writer is installed on your computer"
                Exit For
            End If
        Next printer

    End Sub

    Private Sub PopulatePostscriptPrinterDrivers()
        ' The list is cleared first, so pressing refresh does not duplicate entries.
        cbxPostscriptPrinter.Items.Clear()
        ' The leading empty item lets the user choose no printer. btnOK_Click then saves an empty
        ' PostscriptPrinterName.
        cbxPostscriptPrinter.Items.Add(String.Empty)
        For Each printer In SwPrinter.GetInstalledPrinters
            cbxPostscriptPrinter.Items.Add(printer)
        Next printer
    End Sub

    Private Sub btnGhostscriptInstall_Click(sender As Object, e As EventArgs) Handles btnGhostscriptInstall.Click
        Dim frmInstall As New frmGhostscriptInstall
        Call frmInstall.Initialize(VeltaLiaGlobals.Current.TempFilePath(False))
        ' ShowDialog blocks until the install form closes, so the check on the next line sees the
        ' result of the install.
        Call frmInstall.ShowDialog()
        UpdateGhostscriptSettings()
    End Sub

    Private Sub btnCutePdfInstall_Click(sender As Object, e As EventArgs) Handles btnCutePdfInstall.Click

        Dim strError As String = String.Empty
        Dim strUri As String = "https://downloads.example/Public/CuteWriter.exe"
        Dim strFile As String = VeltaLiaGlobals.Current.TempFilePath(True) & "CuteWriter.exe"

        Dim params As New SwWebRequestParameters(strUri, _
                                                 String.Empty, _
                                                 String.Empty, _
                                                 60000, _
                                                 strFile, _
            Nothing, VeltaLiaGlobals.Current.GetProxy(), False)

        ' The failure branch below skips the next HourglassOff, but the code at _Exit_Sub turns
        ' the hourglass off. Every path therefore ends with the hourglass off.
        SwForm.HourglassOn(Me)
        ' Failure is reported through the return value, and the text goes into strError, which is
        ' shown at _Exit_Sub.
        If Not SwWebRequest.MakeWebRequestToBinaryFile(params, strError) Then
            GoTo _Exit_Sub
        End If
        SwForm.HourglassOff(Me, False)

        Try
            Dim p As Process = Process.Start(strFile)
            ' WaitForExit keeps the dialog blocked until the installer process ends, so the
            ' printer check below runs after installation.
            p.WaitForExit()

        Catch ex As Exception
            strError = "Unable to run CutePDF Writer installer: " & ex.Message
            GoTo _Exit_Sub
        End Try

        'Set active printer driver
        UpdateCutePdfSettings()
        ' The list is refilled after UpdateCutePdfSettings. That method hides the install button
        ' only when the printer is found, and the hidden button is the signal used here to
        ' preselect CutePDF Writer.
        PopulatePostscriptPrinterDrivers()
        If Not btnCutePdfInstall.Visible Then
            'This combobox will still contain a default, but since tha last installed printer was
            'CutePDF, set it to that default.
            SwComboBox.SetText(cbxPostscriptPrinter, "CutePDF Writer")
        End If

' The success path also falls through to this label, so ShowError is called on that path with
' strError still empty.
_Exit_Sub:
        SwForm.HourglassOff(Me, False)
        SwMessageBox.ShowError(strError)

    End Sub

    Private Sub btnAddPrinter_Click(sender As Object, e As EventArgs) Handles btnAddPrinter.Click
        Dim frmAddPrinter As New frmStudioOptionsAddPrinter
        ' The helper form is modeless and set to stay on top, so it remains visible beside the
        ' Windows add-printer wizard.
        frmAddPrinter.Show()
        SwForm.SetAlwaysOnTop(frmAddPrinter, True)
        Try
            'Use the windows installer
            Dim strCommand As String
            strCommand = "rundll32 printui.dll,PrintUIEntry /il"
            ' Shell returns without waiting for the wizard, so this handler ends while the wizard
            ' is still open.
            Shell(strCommand, AppWinStyle.NormalFocus)
        Catch ex As Exception
            VeltaLiaMessageBox.ShowError(ex.Message, "", False, "")
        End Try
    End Sub

    Private Sub btnPostscriptPrinterRefreshList_Click(sender As Object, e As EventArgs) Handles btnPostscriptPrinterRefreshList.Click
        PopulatePostscriptPrinterDrivers()
    End Sub

    ''' <summary>
    ''' Fills the combobox with an empty first item, then the names SwFile.FileSpecFileName returns
    ''' for each file in the reports Service Tasks folder that matches strFilter. It then selects
    ''' the value saved under the Estimating section. btnOK_Click writes each combobox's Text back
    ''' under TaskSheetTemplate or TaskSheetRules, so strEntryName must be one of those keys for a
    ''' choice to survive a save. Items are never cleared here, so calling this twice on one
    ''' combobox lists every file twice.
    ''' </summary>
    Private Sub LoadEstTemplateCombobox(cbxTemplate As ComboBox, strFilter As String, strEntryName As String)
        Dim strSavedTemplate As String

        Dim error_ As String = String.Empty
        Dim iniSettings As SwIniFile = VeltaLiaTemplateFileManager.WorkstationTemplateSettingsIniFile
        cbxTemplate.Items.Add("")

        'Load files
        Dim strTemplatePath As String = VeltaLiaGlobals.Current.ReportsPath(True) & _
                                        "Service Tasks"
        Dim templateFiles As List(Of String) = SwDirectory.DirectoryGetFilesAsList( _
                strTemplatePath, strFilter, error_)

        For Each tmplate As String In templateFiles
            cbxTemplate.Items.Add(SwFile.FileSpecFileName(tmplate))
        Next

        'Get the saved seleciton and then select the stored template in the combobox; otherwise, add the
        'saved template to the top of the list

        strSavedTemplate = VeltaLiaGlobals.Current.IniFile.ReadEntry("Estimating", strEntryName, "", False)
        SwComboBox.SetSelectedStringValue(cbxTemplate, strSavedTemplate, True)

    End Sub

    Private Sub lblReportsServiceTasks_Click(sender As Object, e As EventArgs) Handles lblReportsServiceTasks.Click
        ' This uses the same folder that LoadEstTemplateCombobox lists, so relocating that folder
        ' means changing both places.
        OpenFolder(VeltaLiaGlobals.Current.ReportsPath(True) & "Service Tasks")
    End Sub

    Private Sub lblRecommedPdfEditorLink_Click(sender As Object, e As EventArgs) Handles lblRecommedPdfEditorLink.Click
        Try
            ' The label's own text is what gets opened, so editing the label in the designer
            ' changes the target.
            Process.Start(lblRecommedPdfEditorLink.Text)

        Catch ex As Exception
            VeltaLiaMessageBox.ShowError("Unable to open: " & ex.Message, "", False, "")
        End Try
    End Sub

    Private Sub btnWptCleanTempFiles_Click(sender As Object, e As EventArgs) Handles btnWptCleanTempFiles.Click
        Dim error_ As String = String.Empty

        If VeltaLiaMessageBox.ShowConfirmMessage("Do you want to delete all temporary WorkPlace Tech files stored with your local files?" & vbNewLine & vbNewLine & _
                                             "These files are kept around as backups in case of a problem uploading the changed WPT application files to your local folder and then the server.  If you are certain that you do not need any of these, you can free up the space that they are taking up on your hard drive.", _
                                             MessageBoxButtons.OKCancel, MessageBoxIcon.Question, False, "") = DialogResult.Cancel Then
            ' Only Cancel stops here. Any other result goes on to delete folders.
            Return
        End If

        ' The project list comes from the server. If error_ comes back non-empty, the loop never
        ' runs and the text is shown at _Exit_Sub.
        Dim projects As VeltaLiaProjectList = VeltaLiaProjectList.GetServerProjectList(error_, Nothing)

        If error_ <> String.Empty Then
            GoTo _Exit_Sub
        End If

        Dim count As Integer = 0
        Dim totalSpaceCleared As Long = 0
        For Each proj As VeltaLiaProject In projects
            ' Projects that do not allow cleanup are skipped and are not included in the count or
            ' the byte total.
            If Not proj.CanCleanupLocalProjectFolder Then
                Continue For
            End If

            ' The folder checked is the WorkPlace Tech folder under each project's local root, as
            ' returned by GetProjectRoot.
            Dim wptPath As String = proj.FileManager.GetProjectRoot(False, True) & "WorkPlace Tech"
            If Not SwDirectory.DirectoryExists(wptPath) Then
                Continue For
            End If

            ' The size is added before the delete because the files are gone afterward. The
            ' message reports this total in bytes.
            totalSpaceCleared += SwDirectory.DirectoryGetTotalFileSize(wptPath, True, "")
            SwDirectory.DirectoryDelete(wptPath, True)
            ' The count and total are both updated after the DirectoryDelete call, so each folder
            ' handed to it is counted once.
            count += 1
        Next proj

        Dim message As String = "Deleted a total of " & totalSpaceCleared.ToString & _
               " bytes in " & SwString.StrPlural("folder", count, "s")
        VeltaLiaMessageBox.ShowMessage(message, False, "")

' Both the error path and the normal path reach this label, and on the normal path ShowError
' receives an empty error_.
_Exit_Sub:
        VeltaLiaMessageBox.ShowError(error_, "", False, "")
    End Sub

    Private Sub btnLoadOfficeDefaults_Click(sender As Object, e As EventArgs) Handles btnLoadOfficeDefaults.Click
        Dim strUserSettingsPath As String
        ' The office defaults are a User Settings.ini in the network system configuration folder.
        ' That file is loaded by the same ImportSettings used for a file the user picks.
        strUserSettingsPath = VeltaLiaGlobals.Current.NetworkSystemConfigPath & "\User Settings.ini"

        If Not SwFile.FileExists(strUserSettingsPath) Then
            VeltaLiaMessageBox.ShowError("The file was not found:" & vbNewLine & strUserSettingsPath, "", False, "")
            Exit Sub
        End If

        ImportSettings(strUserSettingsPath)
    End Sub

    Private Sub btnImportOptions_Click(sender As Object, e As EventArgs) Handles btnImportOptions.Click
        Dim name As String = SwFile.GetFileOpen(VeltaLiaGlobals.Current.TempFilePath(False), _
                                           "User Settings.ini", "Load User Settings", _
                                           "INI Files (*.ini)|*.ini", True)
        ' An empty name means the file dialog was cancelled.
        If name = String.Empty Then
            Exit Sub
        End If

        ImportSettings(name)
    End Sub

    ''' <summary>
    ''' Each entry is applied only when it exists in the file, so a partial file changes only those
    ''' controls and leaves the rest as they are. The section and key names belong to the export
    ''' format used by btnExportOptions_Click and differ from the sections btnOK_Click writes to the
    ''' application INI file.
    ''' </summary>
    Private Sub ImportSettings(strFileFullPath As String)

        Dim iniSettings As New SwIniFile(strFileFullPath)

        'Workstation Settings
        ImportSettingIfFound(Me.chkShowOpenProjectOnStartup, iniSettings, "Workstation Settings", "ShowOpenProjectOnStartup")
        ' The ImportSettingIfFound overload is chosen at compile time from the control's declared
        ' type, so each control kind is read with its own parser.
        ImportSettingIfFound(Me.nudMruProjectCount, iniSettings, "Workstation Settings", "MruProjectCount")
        ImportSettingIfFound(Me.nudAutosave, iniSettings, "Workstation Settings", "Autosave")
        ImportSettingIfFound(Me.chkHideTreeToolTips, iniSettings, "Workstation Settings", "HideTreeToolTips")
        ImportSettingIfFound(Me.chkTitleBarJobQuoteNumberFirst, iniSettings, "Workstation Settings", "TitleBarJobQuoteNumberFirst")
        ImportSettingIfFound(Me.chkAutoSyncFilesTab, iniSettings, "Workstation Settings", "AutoSyncFilesTab")
        ImportSettingIfFound(Me.nudAutoSyncFilesTabFrequency, iniSettings, "Workstation Settings", "AutoSyncFilesTabFrequency")

        'Server Settings
        ImportSettingIfFound(Me.chkEnableProxy, iniSettings, "Server Settings", "EnableProxy")
        ImportSettingIfFound(Me.txtProxyHost, iniSettings, "Server Settings", "ProxyHost")
        ImportSettingIfFound(Me.nudProxyPort, iniSettings, "Server Settings", "ProxyPort")
        ImportSettingIfFound(Me.chkPromptForUserLogin, iniSettings, "Server Settings", "PromptForUserLogin")

        'Connectivity Settings
        ImportSettingIfFound(Me.chkCustomFileServerTimeout, iniSettings, "Connectivity", "CustomFileServerTimeout")
        ImportSettingIfFound(Me.nudFileServerTimeoutSeconds, iniSettings, "Connectivity", "FileServerTimeoutSeconds")
        ImportSettingIfFound(Me.chkCustomSqlServerTimeout, iniSettings, "Connectivity", "CustomSqlServerTimeout")
        ImportSettingIfFound(Me.nudSqlServerTimeoutSeconds, iniSettings, "Connectivity", "SqlServerTimeoutSeconds")
        ImportSettingIfFound(Me.chkCustomPmServerTimeout, iniSettings, "Connectivity", "CustomPmServerTimeout")
        ImportSettingIfFound(Me.nudPmServerTimeoutSeconds, iniSettings, "Connectivity", "PmServerTimeoutSeconds")
        ImportSettingIfFound(Me.chkCustomProjectUploadTimeout, iniSettings, "Connectivity", "CustomProjectUploadTimeout")
        ImportSettingIfFound(Me.nudProjectUploadTimeoutSeconds, iniSettings, "Connectivity", "ProjectUploadTimeoutSeconds")
        ImportSettingIfFound(Me.nudMinimumNetworkSpeedForHighInK, iniSettings, "Connectivity", "MinimumNetworkSpeedForHighInK")

        'Parts Database
        ImportSettingIfFound(Me.chkTopParts, iniSettings, "Parts Database", "TopParts")
        ImportSettingIfFound(Me.chkTestedParts, iniSettings, "Parts Database", "TestedParts")
        ImportSettingIfFound(Me.chkPzBrowserShowSeRating, iniSettings, "Parts Database", "PzBrowserShowSeRating")

        'Designer Module Settings
        ImportSettingIfFound(Me.chkDsDontLoadDefaultShapeMenu, iniSettings, "Designer Module Settings", "DsDontLoadDefaultShapeMenu")
        ImportSettingIfFound(Me.chkDsDontLoadEnterpriseShapeMenu, iniSettings, "Designer Module Settings", "DsDontLoadEnterpriseShapeMenu")

        'PDF Files
        ImportSettingIfFound(Me.fnbPdfFolder2, iniSettings, "PDF Files", "PdfFolder2")
        ImportSettingIfFound(Me.fnbPdfFolder3, iniSettings, "PDF Files", "PdfFolder3")
        ImportSettingIfFound(Me.fnbPdfFolder4, iniSettings, "PDF Files", "PdfFolder4")
        ImportSettingIfFound(Me.chkPdfSearchCustomFirst, iniSettings, "PDF Files", "PdfSearchCustomFirst")

        ' Only the controls have changed at this point. Closing with Cancel discards the imported
        ' values.
        VeltaLiaMessageBox.ShowMessage("The settings have been loaded into the form.  Remember to click OK to save them.", False, "")

    End Sub

    Private Shared Sub ImportSettingIfFound(chk As CheckBox, iniSettings As SwIniFile,
                                            strSection As String, strEntry As String)
        ' A missing key leaves the checkbox as it was instead of unchecking it through the False
        ' default.
        If iniSettings.EntryExists(strSection, strEntry) Then chk.Checked = iniSettings.ReadBoolean(strSection, strEntry, False)
    End Sub

    Private Shared Sub ImportSettingIfFound(nud As NumericUpDown, iniSettings As SwIniFile,
                                            strSection As String, strEntry As String)
        ' A missing key leaves the control's value unchanged instead of setting it to the 0.0
        ' default. A present key goes through SwNumericUpDown.SetValue rather than straight to
        ' Value.
        If iniSettings.EntryExists(strSection, strEntry) Then SwNumericUpDown.SetValue(nud, iniSettings.ReadDouble(strSection, strEntry, 0.0))
    End Sub

    Private Shared Sub ImportSettingIfFound(txt As TextBox, iniSettings As SwIniFile,
                                            strSection As String, strEntry As String)
        If iniSettings.EntryExists(strSection, strEntry) Then
            ' The text is taken as stored, with no trimming. btnOK_Click trims the proxy host only
            ' when it saves.
            txt.Text = iniSettings.ReadEntry(strSection, strEntry, "", False)
        End If
    End Sub

    Private Shared Sub ImportSettingIfFound(fnb As FolderNameBrowser, iniSettings As SwIniFile,
                                            strSection As String, strEntry As String)
        If iniSettings.EntryExists(strSection, strEntry) Then
            ' If a PdfFolder key is absent, the browser keeps its current folder.
            fnb.FolderName = iniSettings.ReadEntry(strSection, strEntry, "", False)
        End If
    End Sub

    ''' <summary>
    ''' Writes the same sections and keys that ImportSettings reads, so an exported file can be
    ''' imported back. Values come from the controls as they currently stand, including unsaved
    ''' edits, not from the application INI file.
    ''' </summary>
    Private Sub btnExportOptions_Click(sender As Object, e As EventArgs) Handles btnExportOptions.Click
        Dim name As String = SwFile.GetFileSave(VeltaLiaGlobals.Current.TempFilePath(False), "User Settings",
                                                "Save User Settings", "INI Files (*.ini)|*.ini", ".ini")
        If name = String.Empty Then
            Exit Sub
        End If

        Dim iniSettings As New SwIniFile(name)

        'Workstation Settings
        iniSettings.WriteEntry("Workstation Settings", "ShowOpenProjectOnStartup", Me.chkShowOpenProjectOnStartup.Checked.ToString)
        ' Decimal.ToString uses the current culture, so a fractional value such as 2.5 would be
        ' written as "2,5" under a comma-decimal culture.
        iniSettings.WriteEntry("Workstation Settings", "MruProjectCount", Me.nudMruProjectCount.Value.ToString)
        iniSettings.WriteEntry("Workstation Settings", "Autosave", Me.nudAutosave.Value.ToString)
        iniSettings.WriteEntry("Workstation Settings", "HideTreeToolTips", Me.chkHideTreeToolTips.Checked.ToString)
        iniSettings.WriteEntry("Workstation Settings", "TitleBarJobQuoteNumberFirst", Me.chkTitleBarJobQuoteNumberFirst.Checked.ToString)
        iniSettings.WriteEntry("Workstation Settings", "AutoSyncFilesTab", Me.chkAutoSyncFilesTab.Checked.ToString)
        iniSettings.WriteEntry("Workstation Settings", "AutoSyncFilesTabFrequency", Me.nudAutoSyncFilesTabFrequency.Value.ToString)

        'Server Settings
        iniSettings.WriteEntry("Server Settings", "EnableProxy", Me.chkEnableProxy.Checked.ToString)
        ' The proxy host is written untrimmed, exactly as it appears in the text box.
        iniSettings.WriteEntry("Server Settings", "ProxyHost", Me.txtProxyHost.Text)
        iniSettings.WriteEntry("Server Settings", "ProxyPort", Me.nudProxyPort.Value.ToString)
        iniSettings.WriteEntry("Server Settings", "PromptForUserLogin", Me.chkPromptForUserLogin.Checked.ToString)

        'Connectivity Settings
        iniSettings.WriteEntry("Connectivity", "CustomFileServerTimeout", Me.chkCustomFileServerTimeout.Checked.ToString)
        iniSettings.WriteEntry("Connectivity", "FileServerTimeoutSeconds", Me.nudFileServerTimeoutSeconds.Value.ToString)
        iniSettings.WriteEntry("Connectivity", "CustomSqlServerTimeout", Me.chkCustomSqlServerTimeout.Checked.ToString)
        iniSettings.WriteEntry("Connectivity", "SqlServerTimeoutSeconds", Me.nudSqlServerTimeoutSeconds.Value.ToString)
        iniSettings.WriteEntry("Connectivity", "CustomPmServerTimeout", Me.chkCustomPmServerTimeout.Checked.ToString)
        iniSettings.WriteEntry("Connectivity", "PmServerTimeoutSeconds", Me.nudPmServerTimeoutSeconds.Value.ToString)
        iniSettings.WriteEntry("Connectivity", "CustomProjectUploadTimeout", Me.chkCustomProjectUploadTimeout.Checked.ToString)
        iniSettings.WriteEntry("Connectivity", "ProjectUploadTimeoutSeconds", Me.nudProjectUploadTimeoutSeconds.Value.ToString)
        iniSettings.WriteEntry("Connectivity", "MinimumNetworkSpeedForHighInK", Me.nudMinimumNetworkSpeedForHighInK.Value.ToString)

        'Parts Database
        iniSettings.WriteEntry("Parts Database", "TopParts", Me.chkTopParts.Checked.ToString)
        iniSettings.WriteEntry("Parts Database", "TestedParts", Me.chkTestedParts.Checked.ToString)
        iniSettings.WriteEntry("Parts Database", "PzBrowserShowSeRating", Me.chkPzBrowserShowSeRating.Checked.ToString)

        'Designer Module Settings
        iniSettings.WriteEntry("Designer Module Settings", "DsDontLoadDefaultShapeMenu", Me.chkDsDontLoadDefaultShapeMenu.Checked.ToString)
        iniSettings.WriteEntry("Designer Module Settings", "DsDontLoadEnterpriseShapeMenu", Me.chkDsDontLoadEnterpriseShapeMenu.Checked.ToString)

        'PDF Files
        iniSettings.WriteEntry("PDF Files", "PdfFolder2", Me.fnbPdfFolder2.FolderName)
        iniSettings.WriteEntry("PDF Files", "PdfFolder3", Me.fnbPdfFolder3.FolderName)
        iniSettings.WriteEntry("PDF Files", "PdfFolder4", Me.fnbPdfFolder4.FolderName)
        ' PdfSearchCustomFirst is exported under the PDF Files section, while btnOK_Click stores
        ' it under PdfFiles as SearchCustomFirst.
        iniSettings.WriteEntry("PDF Files", "PdfSearchCustomFirst", Me.chkPdfSearchCustomFirst.Checked.ToString())

        ' Once the file is written, the folder holding it is opened so the user can find the
        ' export.
        SwDirectory.OpenFolderInWindowsExplorer(SwFile.FileSpecPath(name, True))

    End Sub

End Class
