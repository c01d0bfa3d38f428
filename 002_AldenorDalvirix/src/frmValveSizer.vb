Imports System.IO
Imports System.Xml
Imports Aldenor.Data
Imports Aldenor.Utilities
Imports Aldenor.Windows.Forms
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Xml
Imports Aldenor.Dalvirix.Data
Imports Aldenor.Office

''' <summary>
''' Main form: project header fields, a panel that shows one part selector at a time, and the
''' schedule control below it.
''' </summary>
Public Class frmValveSizer

    'Diagnostic information form
    Private mvarDiagnosticForm As frmDiagnostic

    Private mvarWaterAssemblyPartSelector As uctWaterAssemblyPartSelection
    Private mvarDamperActuatorPartSelector As uctDamperActuatorPartSelection
    Private mvarDamperActuatorRetrofitPartSelector As uctDamperActuatorRetrofitPartSelection
    ''' <summary>
    ''' Nothing until ChangePartSelection runs; edit and clear requests do nothing while it is
    ''' Nothing.
    ''' </summary>
    Private mvarActivePartSelector As DalvirixPartSelector

#Region " Public Properties "

    'Property: DiagnosticForm
    '
    'Description: Gets or Sets the value of DiagnosticForm property
    Public Property DiagnosticForm() As frmDiagnostic
        Get
            Return mvarDiagnosticForm
        End Get
        Set(ByVal value As frmDiagnostic)
            mvarDiagnosticForm = value
        End Set
    End Property

    'Property: ProjectName
    '
    'Description: Gets or sets the project name in the form.
    Public Property ProjectName() As String
        Get
            ' Backed by the textbox itself, so the value is whatever is currently typed.
            Return Me.txtProjectName.Text
        End Get
        Set(ByVal value As String)
            Me.txtProjectName.Text = value
        End Set
    End Property

    'Property: ProjectReference
    '
    'Description: Gets or sets the project reference in the form.
    Public Property ProjectReference() As String
        Get
            Return Me.txtProjectReference.Text
        End Get
        Set(ByVal value As String)
            Me.txtProjectReference.Text = value
        End Set
    End Property

    'Property: ProjectCreatedBy
    '
    'Description: Gets or sets the project creator in the form.
    Public Property ProjectCreatedBy() As String
        Get
            Return Me.txtProjectCreatedBy.Text
        End Get
        Set(ByVal value As String)
            Me.txtProjectCreatedBy.Text = value
        End Set
    End Property

    'Property: DamperActuatorPartSelector
    '
    'Description: Gets or Sets the value of DamperActuatorPartSelector property
    Public Property DamperActuatorPartSelector() As uctDamperActuatorPartSelection
        Get
            Return mvarDamperActuatorPartSelector
        End Get
        Set(ByVal value As uctDamperActuatorPartSelection)
            mvarDamperActuatorPartSelector = value
        End Set
    End Property

    'Property: DamperActuatorRetrofitPartSelector
    '
    'Description: Gets or Sets the value of DamperActuatorRetrofitPartSelector property
    Public Property DamperActuatorRetrofitPartSelector() As uctDamperActuatorRetrofitPartSelection
        Get
            Return mvarDamperActuatorRetrofitPartSelector
        End Get
        Set(ByVal value As uctDamperActuatorRetrofitPartSelection)
            mvarDamperActuatorRetrofitPartSelector = value
        End Set
    End Property

    'Property: WaterAssemblyPartSelector
    '
    'Description: Gets or Sets the value of WaterAssemblyPartSelector property
    Public Property WaterAssemblyPartSelector() As uctWaterAssemblyPartSelection
        Get
            Return mvarWaterAssemblyPartSelector
        End Get
        Set(ByVal value As uctWaterAssemblyPartSelection)
            mvarWaterAssemblyPartSelector = value
        End Set
    End Property

    'Property: ActivePartSelector
    '
    'Description: Gets or Sets the value of ActivePartSelector property
    'This is set whenever the control in the panel is changed, and
    'when it's not set, it's Nothing
    Public Property ActivePartSelector() As DalvirixPartSelector
        Get
            Return mvarActivePartSelector
        End Get
        Set(ByVal value As DalvirixPartSelector)
            mvarActivePartSelector = value
        End Set
    End Property

#End Region

#Region " Overriden Methods "

    'Method: frmValveSizer_Load
    '
    'Description: Handles form specific initialization at load.
    Private Sub frmValveSizer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs once at load; region and language changes take effect only through the restart in
        ' the Extras menu handlers.
        LoadRegion()
        'Set visibility of developer menu.
        Me.mnuDeveloper.Visible = DalvirixGlobals.Current.DeveloperMode
    End Sub

    ''' <summary>
    ''' Lookup tables load first because the schedule and selectors initialize after them; the
    ''' schedule is initialized before the selectors, which receive it; ChangePartSelection runs
    ''' last so the water assembly selector is active at start.
    ''' </summary>
    Public Sub Initialize()
        'Note: Most initialization is done in frmSplash, but a minimal amount must
        'be done here as well.

        'Load look up table dictionary
        LookUpTableDictionary.LoadLookUpTables(DalvirixGlobals.Current.DalvirixConnection)

        ' The schedule receives this form so it can call back into EditScheduleRow and
        ' CancelEditScheduleRow.
        uctDalvirixSchedule.Initialize(Me)

        WaterAssemblyPartSelector = New uctWaterAssemblyPartSelection()
        WaterAssemblyPartSelector.Initialize(Me, uctDalvirixSchedule)
        DamperActuatorPartSelector = New uctDamperActuatorPartSelection()
        DamperActuatorPartSelector.Initialize(Me, uctDalvirixSchedule)
        DamperActuatorRetrofitPartSelector = New uctDamperActuatorRetrofitPartSelection()
        DamperActuatorRetrofitPartSelector.Initialize(Me, uctDalvirixSchedule)

        'Internationalize and load all desired text translations for form
        DalvirixTextTranslations.LoadTextTranslationsForControl(Me, "")

        'Show the water assembly part selector in the panel
        ChangePartSelection(DalvirixPartSelectionType.WaterAssembly)

    End Sub

    'Method: AdjustControlPositioning
    '
    'Description: Places the ctlLeft control directly to the left of ctlRight.
    'Requires ctlLeft to have already been sized to final size.
    Public Sub AdjustControlPositioning(ByVal ctlLeft As Control, ByVal ctlRight As Control)
        ' For example, ctlRight at X = 300 and ctlLeft 120 wide puts ctlLeft at X = 174, leaving a
        ' 6 pixel gap; Y is unchanged.
        ctlLeft.Location = New Point(ctlRight.Location.X - (ctlLeft.Width + 6), ctlLeft.Location.Y)
    End Sub

    'Method: ResetFormAndSchedules
    '
    'Description: Resets the form to default state and clears the schedules.
    'Does NOT prompt user to save current schedules. This should be done ahead
    'of time, if desired.
    Private Sub ResetFormAndSchedules()

        ' Does nothing while no part selector is active.
        ClearFormFilters()

        'Clear data tables in schedule window
        uctDalvirixSchedule.ClearScheduleTables()

        'Clear project properties
        '***NOTE: For now, these aren't autoclearing when setting the property value,
        'since it causes bugs with setting new form title
        txtProjectName.Text = String.Empty
        txtProjectReference.Text = String.Empty
        txtProjectCreatedBy.Text = String.Empty

        'Clear filename for save, and set dirty bit to false
        DalvirixGlobals.Current.SaveAsFullPath = String.Empty
        ' With no path and no dirty flag, the next Save must go through Save As and no save prompt
        ' appears.
        DalvirixGlobals.Current.ProjectIsDirty = False
    End Sub

    'Method: FormatDataGridView
    '
    'Description: Sets the DataGridView properties for optimal representation.
    Public Sub FormatDataGridView(ByVal dgv As DataGridView)

        'Set general format for dgvSchedule
        SwDataGridView.FormatForReadOnlyTable(dgv, True, True)
        ' Only the designer columns, bound through DataPropertyName, are shown; other properties
        ' of the data source stay hidden.
        dgv.AutoGenerateColumns = False

        'Keeps the text black when a row is selected
        dgv.DefaultCellStyle.SelectionForeColor = Color.Black

    End Sub

    'Method: LoadRegion
    '
    'Description: Enables/disables the controls based on the region.  This only
    'needs to be called once after the region has been set (eg. at load).
    Private Sub LoadRegion()

        'Set controls visible / hidden
        mnuExtrasCalculationUnits.Visible = (DalvirixGlobals.Current.Region = DalvirixRegion.EU)

    End Sub
#End Region

    'sets the visible properties of specific controls on the current frame
    Public Sub SetControlsVisible(ByVal controls() As Control, ByVal boolVisible As Boolean)
        Dim tempControl As Control
        ' An empty array changes nothing; a Nothing array throws.
        For Each tempControl In controls
            tempControl.Visible = boolVisible
        Next
    End Sub

    Public Sub EditScheduleRow(ByVal sRow As ScheduleRow)
        ' Edit requests are ignored while no part selector is active.
        If ActivePartSelector Is Nothing Then
            Return
        End If
        ActivePartSelector.EditScheduleRow(sRow)
    End Sub

    Public Sub CancelEditScheduleRow()
        If ActivePartSelector Is Nothing Then
            Return
        End If
        ActivePartSelector.CancelEditScheduleRow()
    End Sub

    Private Sub txtProject_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProjectName.TextChanged, txtProjectReference.TextChanged, txtProjectCreatedBy.TextChanged
        DalvirixGlobals.Current.ProjectIsDirty = True
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearForm.Click
        ClearFormFilters()
    End Sub

    Private Sub ClearFormFilters()
        If ActivePartSelector Is Nothing Then
            Return
        End If
        'This can take a couple of seconds at times, so set the hourglass
        SwForm.HourglassOn(Me)
        ActivePartSelector.ClearFormFilters()
        SwForm.HourglassOff(Me)
    End Sub


#Region " Main Menu Handlers "

    'Event: mnuFile_DropDownOpening
    '
    'Description: Specifies the state for the individual options on the File menu while
    'the File menu drop down is opening.
    Private Sub mnuFile_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFile.DropDownOpening

        'Enable/disable appropriate menu options based on state
        mnuFileSave.Enabled = (DalvirixGlobals.Current.SaveAsFullPath <> String.Empty)
        ' Print All PDFs is offered only in the AM region and enabled only when the schedule has
        ' PDFs to print.
        mnuFilePrintAllPdfs.Visible = (DalvirixGlobals.Current.Region = DalvirixRegion.AM)
        mnuFilePrintAllPdfs.Enabled = uctDalvirixSchedule.HasPdfsToPrint()

    End Sub

    'Method: mnuFileNew_Click
    '
    'Description: Clears the form and schedules and sets everything to the default state.
    Private Sub mnuFileNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileNew.Click

        'Prompt to save existing changes if necessary.
        If Not PromptAndSaveIfDirty() Then Exit Sub

        'Clear form and set everything to default state.
        ResetFormAndSchedules()

        'Make sure to update the prices
        uctDalvirixSchedule.UpdatePrices()

    End Sub

    'Method: mnuFileOpen_Click
    '
    'Description: Prompts user to save schedule if necessary.  If the user does
    'not cancel, then opens an existing schedule from file.
    Private Sub mnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpen.Click

        'Prompt to save existing changes if necessary.
        If Not PromptAndSaveIfDirty() Then Exit Sub

        'Prompt user for filename
        Dim strFilename As String
        Dim strInitialDir As String = DalvirixGlobals.Current.CurrentSchedulesFolder(False)
        strFilename = SwFile.GetFileOpen(strInitialDir, "*.bel", DalvirixTextTranslations.GetText("mnuFileOpen", ""), "Dalvirix Files (*.bel)|*.bel", True)
        If strFilename = String.Empty Then Exit Sub

        ' Reset happens only after a file was chosen, so cancelling the dialog keeps the current
        ' schedule; the reset also clears the path and the dirty flag before loading.
        ResetFormAndSchedules()

        LoadBelFile(strFilename)

        ' LoadBelFile sets SaveAsFullPath only when the file loads, so a plain Save then targets the opened file.
        mnuFileSave.Enabled = (DalvirixGlobals.Current.SaveAsFullPath <> String.Empty)
    End Sub

    'Method: mnuFileSave_Click
    '
    'Description: Saves the valve schedule to the current file.
    Private Sub mnuFileSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSave.Click
        ' Save is enabled only when SaveAsFullPath is set (see mnuFile_DropDownOpening), and the
        ' existing file is replaced without a prompt.
        Dim boolSaved As Boolean
        Dim strSaveAsFullPath As String = DalvirixGlobals.Current.SaveAsFullPath
        boolSaved = SaveBelFile(strSaveAsFullPath, False)
    End Sub

    'Method: mnuFileSaveAs_Click
    '
    'Description: Prompts the user to specify a filename and save the valve schedule to it.
    Private Sub mnuFileSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveAs.Click
        Dim boolSaved As Boolean
        Dim strFilename As String = GetSaveAsFileNameFromUser()

        If strFilename = String.Empty Then Exit Sub

        DalvirixGlobals.Current.SaveAsFullPath = strFilename
        boolSaved = SaveBelFile(strFilename, False)

        ' Save stays usable only when the file was actually written.
        mnuFileSave.Enabled = boolSaved

    End Sub

    'Method: mnuFileExportToExcel_Click
    '
    'Description: Prompts the user to specify a filename and save to it the contents
    'of the Dalvirix schedule.  The extension will be .xls or .csv, depending on whether
    'a recent enough version of Excel is installed.
    Private Sub mnuFileExportToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExportToExcel.Click
        Dim boolSaved As Boolean
        Dim strFileName As String = String.Empty
        Dim boolUseExcel As Boolean = True

        'If Excel is too old, save as comma-separated file instead
        If SwExcel.Application.DetermineInstalledVersion() < 9 Then
            Dim strMessage As String = "Excel 2002 or later is not installed on this machine.  A comma-separated text file will be created instead."
            MessageBox.Show(strMessage, DalvirixGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' False selects the .csv extension and filter in GetExportFileNameFromUser and CSV
            ' output in SaveToExcel.
            boolUseExcel = False
        End If

        'Prompt user for filename
        strFileName = GetExportFileNameFromUser(boolUseExcel)
        If strFileName = String.Empty Then Exit Sub

        boolSaved = SaveExportFile(strFileName, boolUseExcel)

    End Sub

    'Method: mnuFilePrint_Click
    '
    'Description: Shows the report preview, from which the user can print
    Private Sub mnuFilePrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrint.Click
        Dim strReport As String = String.Empty
        'Added report as string, then assigned report to web browser for printing
        Dim strPrintReport As String = uctDalvirixSchedule.GenerateHtmlReport(strReport, ScheduleColumnSets.Technical)
        'Launch preview window containing web browser
        Dim frmPreview As New frmReportPreview
        ' The HTML is handed to the browser as a string, so no report file is written.
        frmPreview.WebBrowser1.DocumentText = strPrintReport
        ' Shown modeless, so the main form stays usable while the preview is open.
        frmPreview.Show()

    End Sub

    'Method: mnuFilePrintAllPdfs_Click
    '
    'Description: Prints all the available customer cutsheets of the schedule.
    Private Sub mnuFilePrintAllPdfs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrintAllPdfs.Click
        uctDalvirixSchedule.PrintPdfs()
    End Sub

    'Event: mnuFileExit_Click
    '
    'Description: Closes the Application.
    Private Sub mnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileExit.Click
        ' The application closes only once unsaved changes have been saved or discarded.
        If Not PromptAndSaveIfDirty() Then
            Exit Sub          'The user cancelled.
        End If
        System.Windows.Forms.Application.Exit()
    End Sub
    'Event:mnuFileDownPdfs_Click
    '
    'Description: Displays the file download dialog
    Private Sub mnuFileDownPdfs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFileDownloadPdfs.Click
        Dim strMessage As String = String.Empty
        Dim diaDownload As New frmPdfDownload
        ' Initialize returns False both on error and when nothing needs downloading; a non-empty
        ' strMessage marks the error case.
        If Not diaDownload.Initialize("CheckAfterDate", "Download PDF Cutsheets", strMessage, True) Then
            If strMessage <> String.Empty Then
                DalvirixMessageBox.ShowError(strMessage)
            Else
                DalvirixMessageBox.ShowMessage("There are no additional PDFs that need to be downloaded.")
            End If
        Else
            'Shows the Customer Download form
            diaDownload.ShowDialog()
            diaDownload.Close()
        End If
        diaDownload.Dispose()

   End Sub

#End Region

#Region " Save and Load Functions "

    'Method: PromptAndSaveIfDirty
    '
    'Description: If project is dirty, determines whether to save or not save new changes.
    'If user selects Yes ('Save'), then it forces the user to save, so will fail to
    'return if it cannot save.  Returns False if action is cancelled or for some other reason
    'can't be completed.
    Private Function PromptAndSaveIfDirty() As Boolean

        Dim strMessage As String
        Dim boolSaved As Boolean

        'Make sure there is not unsaved data.
        If Not DalvirixGlobals.Current.ProjectIsDirty Then Return True   'no worries.

        'Prompt user to save work first, displaying different message text depending on
        'whether filename has been supplied for this schedule.
        If DalvirixGlobals.Current.SaveAsFullPath = String.Empty Then
            strMessage = "Do you want to save the changes you made to the current schedule?"
        Else
            ' Only the file name part of the path is shown in the prompt.
            strMessage = "Do you want to save the changes you made to '" & SwFile.FileSpecFileName(DalvirixGlobals.Current.SaveAsFullPath) & "'?"
        End If
        ' MessageBox.Show returns a DialogResult, compared here against MsgBoxResult; Yes (6), No
        ' (7) and Cancel (2) have the same values in both enums.
        Select Case MessageBox.Show(strMessage, DalvirixGlobals.Current.ApplicationTitle, _
                                    MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
            ' Returns True after a successful save or on No, and False on Cancel, on a cancelled
            ' file dialog or on a failed save, so callers abort their action.
            Case MsgBoxResult.Yes
                'Force saving, even if we have to ask where!
                Dim strFileName = DalvirixGlobals.Current.SaveAsFullPath

                'If the file has not yet been named, prompt for filename.
                If strFileName = String.Empty Then
                    strFileName = GetSaveAsFileNameFromUser()
                    ' SaveAsFullPath stays unchanged when the dialog is cancelled.
                    If strFileName = String.Empty Then Return False   'User cancelled operation.
                    'Save the filename.
                    DalvirixGlobals.Current.SaveAsFullPath = strFileName
                End If

                'Save the file in .bel format.
                boolSaved = SaveBelFile(strFileName, False)
                ' The dirty flag is left set, so the caller's action is abandoned with the changes
                ' still unsaved.
                If Not boolSaved Then Return False  'Could not save valve schedules.

            Case MsgBoxResult.No
                Return True
            Case MsgBoxResult.Cancel
                Return False

        End Select

        ' Reached only after Yes and a successful save.
        Return True
    End Function

    'Method: GetSaveAsFileNameFromUser
    '
    'Description: Gets the filename and filepath of the .bel (Dalvirix schedule) file
    'based on the input from FileSaveDialog.
    Private Function GetSaveAsFileNameFromUser() As String

        'Default directory is the current schedules folder
        Dim strInitialDir As String = DalvirixGlobals.Current.CurrentSchedulesFolder(False)

        ' When the folder does not exist, the number stays 1 and the default is Schedule1.bel.
        Dim intFileNum As Integer = 1
        If SwDirectory.DirectoryExists(strInitialDir) Then
            'Find first unused schedule name, going through Schedule1.bel, Schedule2.bel, etc
            For intFileNum = 1 To 10000
                ' For example, if Schedule1.bel and Schedule2.bel exist, the loop stops at 3 and
                ' suggests Schedule3.bel; if all 10000 exist, the loop ends at 10001.
                If Not SwFile.FileExists(strInitialDir & "\Schedule" & intFileNum.ToString() & ".bel") Then Exit For
            Next
        End If
        Return SwFile.GetFileSave(strInitialDir, "Schedule" & intFileNum.ToString() & ".bel", _
            DalvirixTextTranslations.GetText("mnuFileSaveAs", ""), "Dalvirix Files (*.bel)|*.bel", ".bel")

    End Function

    'Method: SaveBelFile
    '
    'Description: Saves the schedule(s) to a .bel file specified.  Disregards the SaveAsFullPath
    'property of DalvirixGlobals.Current.
    Private Function SaveBelFile(ByVal strSaveAsFullPath As String, Optional ByVal boolConfirmOverwrite As Boolean = True) As Boolean

        Dim strErrorMessage As String = String.Empty
        Dim strMessage As String

        ' Assembly configuration is checked only in the AM region.
        If DalvirixGlobals.Current.Region = DalvirixRegion.AM Then

            'Confirm proper configuration of assemblies
            strErrorMessage = uctDalvirixSchedule.ValidateAssembliesForSaving()

            ' With boolConfirmOverwrite False, as every call in this form passes, this prompt is
            ' skipped and the save goes ahead even if assemblies are not fully configured.
            If strErrorMessage <> String.Empty AndAlso boolConfirmOverwrite Then
                If DalvirixMessageBox.ShowConfirmMessage("The following items have not been fully configured: " & vbCrLf & vbCrLf & strErrorMessage & vbCrLf & "This will prevent the web order import from working correctly. Do you still want to save this schedule?", _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Cancel Then Return False
                strErrorMessage = String.Empty
            End If
        End If

        'Create the bel xml
        Dim xmlBel As XmlDocument = uctDalvirixSchedule.CreateBelXmlDocument()

        ' The replace prompt also depends on boolConfirmOverwrite, so saves from this form
        ' overwrite without asking.
        If boolConfirmOverwrite AndAlso SwFile.FileExists(strSaveAsFullPath) Then
            strMessage = "The file " & SwFile.FileSpecFileName(strSaveAsFullPath) _
                & " already exists.  Do you want to replace the existing file?"
            If System.Windows.Forms.MessageBox.Show(strMessage, DalvirixGlobals.Current.ApplicationTitle, _
                MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = MsgBoxResult.No Then Return False
        End If

        'Save the xml.
        strErrorMessage = SwXml.Save(xmlBel, strSaveAsFullPath)

        ' SwXml.Save returns an empty string on success.
        If strErrorMessage <> String.Empty Then
            Dim strError As String = "Cannot save the file '" & SwFile.FileSpecFileName(strSaveAsFullPath) _
                & "': " & strErrorMessage
            MessageBox.Show(strError, DalvirixGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' The dirty flag is cleared only on success, so a failed save still counts as unsaved.
            Return False
        Else
            'Everything is saved
            DalvirixGlobals.Current.ProjectIsDirty = False
            Return True
        End If

    End Function

    'Method: LoadBelFile
    '
    'Description: Loads the project properties and schedules from a .bel file.  If the
    'discount multipliers differ from the current ones, asks the user which to keep.
    Public Sub LoadBelFile(ByVal strFileFullPath As String)
        Dim strErrorMessage As String = String.Empty

        ' Paired with HourglassOff at FunctionExit; every path out of this method goes through
        ' that label.
        SwForm.HourglassOn(Me)

        'Open the xml document
        Dim xmlDoc As XmlDocument = SwXml.Load(strFileFullPath, strErrorMessage)

        'Make sure the document loaded
        If xmlDoc Is Nothing Then
            strErrorMessage = "Cannot open the file '" & SwFile.FileSpecFileName(strFileFullPath) & "': " & strErrorMessage
            ' Any early exit must jump to FunctionExit so the hourglass turned on above is
            ' switched off and the error is shown.
            GoTo FunctionExit
        End If

        'Load the properties.
        Dim elmProperties As XmlElement = SwXml.FindChildElementByName(xmlDoc.DocumentElement, "Properties", False)
        If Not elmProperties Is Nothing Then
            'Load properties information from xml
            txtProjectName.Text = SwXml.GetChildNodeText(elmProperties, "ProjectName", "")
            txtProjectReference.Text = SwXml.GetChildNodeText(elmProperties, "ProjectReference", "")
            txtProjectCreatedBy.Text = SwXml.GetChildNodeText(elmProperties, "CreatedBy", "")

            'Confirm that the discount multipliers are the same as those in the .bel file being opened
            Dim dblScheduleWaterDiscount As Double = SwXml.GetChildNodeTextAsDouble(elmProperties, "WaterDiscountMultiplier", 0)
            ' A missing element reads as 0, which differs from any nonzero current multiplier and
            ' so triggers the prompt below.
            Dim dblScheduleAirDiscount As Double = SwXml.GetChildNodeTextAsDouble(elmProperties, "AirDiscountMultiplier", 0)

            'Determine if any discount multipliers are different
            If dblScheduleWaterDiscount <> DalvirixGlobals.Current.WaterDiscountMultiplier OrElse dblScheduleAirDiscount <> DalvirixGlobals.Current.AirDiscountMultiplier Then
                'Inform user of schedule/current discount multiplier discrepency, and ask which should be kept
                Dim strMessage As String = "The discount multipliers used for this schedule are different from the currently set discount multipliers. " & vbCrLf & vbCrLf
                ' PadRight(33) plus a tab lines up the two labels so the values sit in one column;
                ' "0.000" shows 0.45 as "0.450".
                strMessage &= "Schedule Discount Multipliers".PadRight(33) _
                    & vbTab & "Water: " & dblScheduleWaterDiscount.ToString("0.000") _
                    & vbTab & "Air: " & dblScheduleAirDiscount.ToString("0.000") & vbCrLf

                strMessage &= "Current Discount Multipliers".PadRight(33) _
                    & vbTab & "Water: " & DalvirixGlobals.Current.WaterDiscountMultiplier.ToString("0.000") _
                    & vbTab & "Air: " & DalvirixGlobals.Current.AirDiscountMultiplier.ToString("0.000") & vbCrLf _
                    & vbCrLf
                strMessage &= "If you keep the current multiplier, the schedule will be updated to use the current multiplier. Do you want to keep the current multiplier?" & vbCrLf
                ' Answering No makes the schedule's multipliers the current ones; answering
                ' Yes keeps the current one, and UpdateDiscountMultipliers below reprices the
                ' schedule with it.
                If SwMessageBox.ShowConfirmMessage(strMessage, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    DalvirixGlobals.Current.WaterDiscountMultiplier = dblScheduleWaterDiscount
                    DalvirixGlobals.Current.AirDiscountMultiplier = dblScheduleAirDiscount
                End If
            End If
        End If

        'Load the schedules.
        strErrorMessage = uctDalvirixSchedule.LoadSchedulesFromXml(WaterAssemblyPartSelector.Valves, xmlDoc, DalvirixGlobals.Current.Region)
        ' Prices are updated and the file rewritten only when the schedules loaded without error;
        ' otherwise the message falls through to the display after FunctionExit.
        If strErrorMessage = String.Empty Then
            UpdateDiscountMultipliers()
            ' Rewrites the file just opened, with the net prices repriced above; passing False
            ' skips both the overwrite prompt and the assembly check prompt in SaveBelFile.
            SaveBelFile(strFileFullPath, False)
            DalvirixGlobals.Current.ProjectIsDirty = False
        End If

FunctionExit:
        SwForm.HourglassOff(Me)

        'If an error occurred, show the error message.
        If strErrorMessage <> String.Empty Then
            MessageBox.Show(strErrorMessage, DalvirixGlobals.Current.ApplicationTitle, _
                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        'Add file to saveas folder (enables Save instead of only Save As)
        If strErrorMessage = String.Empty Then DalvirixGlobals.Current.SaveAsFullPath = strFileFullPath
        DalvirixGlobals.Current.ProjectIsDirty = False
    End Sub


#End Region

#Region " Price Update Functions "
    'Method: UpdateDiscountMultipliers
    '
    'Description: Updates the net prices of the schedule.
    Private Sub UpdateDiscountMultipliers()

        'Update prices 
        uctDalvirixSchedule.UpdateNetPrices()
    End Sub

#End Region

#Region "Export Functions"


    'Method: GetExportFileNameFromUser
    '
    'Description: Gets the filename and filepath of the export file based on the user's
    'input.
    Private Function GetExportFileNameFromUser(ByVal boolUseExcel As Boolean) As String

        'Determine initial directory, extension, and filetype
        Dim strInitialDir As String = DalvirixGlobals.Current.ExportFolder(False)
        Dim strExtension As String = SwString.IIf(boolUseExcel, "xls", "csv")
        Dim strFileType As String = SwString.IIf(boolUseExcel, "Microsoft Excel Workbook (*.xls)|*.xls", "CSV (Comma Separated) (*.csv)|*.csv")

        'Find the default filename as the first unused schedule name
        Dim intFileNum As Integer = 1
        ' Same numbering as for .bel files: with Schedule1.csv present the default is
        ' Schedule2.csv; a missing folder gives Schedule1.
        If SwDirectory.DirectoryExists(strInitialDir) Then
            'Find first unused schedule name, going through Schedule1.xls, Schedule2.xls, etc
            For intFileNum = 1 To 10000
                If Not SwFile.FileExists(strInitialDir & "\Schedule" & intFileNum.ToString() & "." & strExtension) Then Exit For
            Next
        End If

        Return SwFile.GetFileSave(strInitialDir, "Schedule" & intFileNum.ToString() & "." & strExtension, "Save As", strFileType, strExtension)

    End Function

    'Method: SaveExportFile
    '
    'Description: Saves the Dalvirix schedule to a .xls or .csv file specified by the user.
    Private Function SaveExportFile(ByVal strSaveAsFileName As String, ByVal boolUseExcel As Boolean) As Boolean
        Dim strErrorMessage As String = uctDalvirixSchedule.SaveToExcel(strSaveAsFileName, boolUseExcel)
        If strErrorMessage <> String.Empty Then
            MessageBox.Show(strErrorMessage, DalvirixGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Else
            'it saved OK.
            Return True
        End If
    End Function

#End Region

#Region " Option Menu Functions "

    'Event: mnuExtrasCustomerInformation_Click
    '
    'Description: Shows the customer information form and updates the discount multipliers afterwards
    Private Sub mnuExtrasCustomerInformation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim frmNewDialogBox As New frmCustomerInformation
        frmNewDialogBox.ShowDialog()

        UpdateDiscountMultipliers()

    End Sub

    'Method: mnuExtrasLanguage_Click
    '
    'Description: Called when the language menu item is clicked by the
    'user, prompts user before exiting current schedule, shows form to select
    'new region and language, and restarts the program if the user clicked 'OK'.
    Private Sub mnuExtrasLanguage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuExtrasLanguage.Click

        'This form is going to mess with the open Schedule schedule, so make sure unsaved info is dealt with first
        If Not PromptAndSaveIfDirty() Then Exit Sub

        'Ask the user to change languages
        Dim frmNewDialogBox As New frmSelectRegionLanguage
        frmNewDialogBox.Initialize(False)
        If frmNewDialogBox.ShowDialog() = DialogResult.OK Then
            'The user wants to change languages. Change the actual setting.
            MessageBox.Show("The program must now restart for these changes to take effect.", _
                DalvirixGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Restart runs only after the save prompt above, so unsaved changes were already saved
            ' or discarded.
            System.Windows.Forms.Application.Restart()
        End If

    End Sub

    'Method: mnuExtrasCalculationUnits_Click
    '
    'Description: Called when the calculation units menu item is clicked by the
    'user. This opens up a dialog and allows the user to switch between SI and
    'US units.
    Private Sub mnuExtrasCalculationUnits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExtrasCalculationUnits.Click

        'This form is going to mess with the open Schedule schedule, so make sure unsaved info is dealt with first
        If Not PromptAndSaveIfDirty() Then Exit Sub

        'Ask the user to change units
        Dim frmNewDialogBox As New frmSelectUnits
        If frmNewDialogBox.ShowDialog() = DialogResult.OK Then
            'The user wants to change units. Change the actual setting.
            MessageBox.Show("The program must now restart for these changes to take effect.", DalvirixGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            ' Restart runs only after the save prompt above, so unsaved changes were already saved
            ' or discarded.
            System.Windows.Forms.Application.Restart()
        End If

    End Sub


#End Region
    Private Sub mnuExtrasOptions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuExtrasOptions.Click
        Dim frmOptions As New frmOptions
        frmOptions.Initialize()
        frmOptions.ShowDialog()
    End Sub

    'Event: mnuCustomerInformation_Click
    '
    'Description: Update the customer information and adjust the user spreadsheet based
    'on the new information
    Private Sub mnuCustomerInformation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCustomerInformation.Click
        Dim frmNewDialogBox As New frmCustomerInformation
        frmNewDialogBox.ShowDialog()

        'Update discount multipliers based on new information
        UpdateDiscountMultipliers()
    End Sub
#Region " Help Menu Handlers "

    'Event: mnuHelp_DropDownOpening
    '
    'Description: Specifies the state for the individual options on the Help menu while
    'the Help menu drop down is opening.
    Private Sub mnuHelp_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelp.DropDownOpening

        'Enable/disable the region specific modules
        Dim boolEnableAM As Boolean = (DalvirixGlobals.Current.Region = DalvirixRegion.AM)
        ' The EU manual is shown outside the AM region; all other help items only inside it.
        mnuHelpEuSelectProManual.Visible = Not boolEnableAM
        mnuHelpInstructions.Visible = boolEnableAM
        mnuHelpTerminology.Visible = boolEnableAM
        mnuHelpFirstSeperator.Visible = boolEnableAM
        mnuHelpNonSpringNomenclature.Visible = boolEnableAM
        mnuHelpSecondSeperator.Visible = boolEnableAM
        mnuHelpSpringNomenclature.Visible = boolEnableAM
        mnuHelpValveSizingRules.Visible = boolEnableAM

    End Sub

    'Event: mnuHelpAbout_Click
    '
    'Description: Displays the about form.
    '
    'Note: Added the Using block around the call to ShowDialog() to automatically call Dispose()
    'after closing.
    Private Sub mnuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click
        ' The Using block disposes the modal form after it closes.
        Using frmAbout As New frmAbout
            frmAbout.Initialize()
            frmAbout.ShowDialog()
        End Using
    End Sub
    'Event: mnuHelpEuSelectProManual_Click
    '
    'Description: Displays the EU manual PDF, in English or German depending on the language.
    Private Sub mnuHelpEuSelectProManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpEuSelectProManual.Click
        ' Any language other than EN opens the German manual.
        If DalvirixGlobals.Current.Language = DalvirixLanguage.EN Then
            ' Help PDFs are resolved relative to the application folder.
            SwFile.FileLaunch(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash() & "Resources\Help\Dalvirix SelectPro Manual_en.pdf", "")
        Else
            SwFile.FileLaunch(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash() & "Resources\Help\Dalvirix SelectPro Anleitung_de.pdf", "")
        End If
    End Sub

    'Event: mnuHelpInstructions_Click
    '
    'Description: Displays the Instructions PDF.
    Private Sub mnuHelpInstructions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpInstructions.Click
        SwFile.FileLaunch(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash() & "Resources\Help\SelectPro_Instructions.pdf", "")
    End Sub
    'Event: mnuHelpTerminology_Click
    '
    'Description: Displays the Terminology PDF.  
    Private Sub mnuHelpTerminology_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpTerminology.Click
        SwFile.FileLaunch(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash() & "Resources\Help\Terminology_SelectPro.pdf", "")
    End Sub

    'Event: mnuHelpSpringNomenclature_Click
    '
    'Description: Displays the Industry Standard Naming Convention PDF. Spring only.
    Private Sub mnuHelpSpringNomenclature_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpSpringNomenclature.Click
        SwFile.FileLaunch(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash() & "Resources\Help\ACT_Nomen_Spring_Return.pdf", "")
    End Sub
    'Event: mnuHelpNonSpringNomenclature_Click
    '
    'Description: Displays the Dalvirix Standard Naming Convention PDF. Non spring only.
    Private Sub mnuHelpNonSpringNomenclature_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpNonSpringNomenclature.Click
        SwFile.FileLaunch(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash() & "Resources\Help\ACT_Nomen_Non-Spring_Return.pdf", "")
    End Sub

    'Event: mnuHelpValveSizingRules_Click
    '
    'Description: Displays the Valve Sizing PDF.  
    Private Sub mnuHelpValveSizingRules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpValveSizingRules.Click
        SwFile.FileLaunch(Aldenor.IO.SwFile.ApplicationPathWithTrailingSlash() & "Resources\Help\Valve_Sizing.pdf", "")
    End Sub

#End Region

#Region "Developer Related functions"

    ''' <summary>
    ''' Returns Nothing for any type not mapped here.
    ''' </summary>
    Private Function GetPartSelectionControl(ByVal intPartSelectionType As DalvirixPartSelectionType) As DalvirixPartSelector
        Select Case intPartSelectionType
            Case DalvirixPartSelectionType.WaterAssembly
                Return WaterAssemblyPartSelector
            Case DalvirixPartSelectionType.DamperActuator
                Return DamperActuatorPartSelector
            Case DalvirixPartSelectionType.RetroFit
                Return DamperActuatorRetrofitPartSelector
            Case Else
                Return Nothing
        End Select
    End Function

    'Subroutine to change active control shown
    Private Sub ChangePartSelection(ByVal intPartSelectionType As DalvirixPartSelectionType)
        ' An unmapped type returns Nothing and leaves the current selector in the panel.
        Dim ctlPartSelection As DalvirixPartSelector = GetPartSelectionControl(intPartSelectionType)

        'If the selection didn't map to a control, then leave.
        If ctlPartSelection Is Nothing Then Exit Sub

        'Clear panel and active control
        pnlPartSelection.Controls.Clear()
        ' Set before ClearFormFilters so the filters of the newly shown selector are cleared, not
        ' those of the previous one.
        ActivePartSelector = ctlPartSelection
        ClearFormFilters()

        'Add control
        pnlPartSelection.Controls.Add(ctlPartSelection)
        ' Controls.Clear above removes but does not dispose the previous selector; all three stay
        ' held in their fields and are reused with their state when shown again.
        ctlPartSelection.Dock = DockStyle.Fill
    End Sub

    'Event for Actuator
    Private Sub mnuPartsDamperActuator_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPartsDamperActuator.CheckedChanged
        ' Checking one item unchecks the other two, so the three act as a radio group; the
        ' CheckedChanged events raised by unchecking do nothing, because those items are then
        ' unchecked.
        If CType(sender, ToolStripMenuItem).Checked Then
            Me.mnuPartsWaterAssembly.Checked = False
            Me.mnuPartsDamperActuatorRetrofit.Checked = False
        End If

        ' With CheckOnClick, clicking the checked item unchecks it; then nothing changes and the
        ' current selector stays in the panel.
        If mnuPartsDamperActuator.Checked Then
            ChangePartSelection(DalvirixPartSelectionType.DamperActuator)
        End If
    End Sub

    Private Sub mnuPartsDamperActuatorRetrofit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPartsDamperActuatorRetrofit.CheckedChanged
        ' Same radio group behaviour as the damper actuator item.
        If CType(sender, ToolStripMenuItem).Checked Then
            Me.mnuPartsDamperActuator.Checked = False
            Me.mnuPartsWaterAssembly.Checked = False
        End If

        If mnuPartsDamperActuatorRetrofit.Checked Then
            ChangePartSelection(DalvirixPartSelectionType.RetroFit)
        End If
    End Sub

    Private Sub mnuPartsWaterAssembly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPartsWaterAssembly.CheckedChanged
        ' Same radio group behaviour as the damper actuator item.
        If CType(sender, ToolStripMenuItem).Checked Then
            Me.mnuPartsDamperActuator.Checked = False
            Me.mnuPartsDamperActuatorRetrofit.Checked = False
        End If

        If mnuPartsWaterAssembly.Checked Then
            ChangePartSelection(DalvirixPartSelectionType.WaterAssembly)
        End If
    End Sub

#End Region

    Private Sub mnuPartsDamperActuatorRetrofit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If CType(sender, ToolStripMenuItem).Checked Then
            Me.mnuPartsWaterAssembly.Checked = False
            Me.mnuPartsDamperActuator.Checked = False
        End If

        If Me.mnuPartsDamperActuatorRetrofit.Checked Then
            ChangePartSelection(DalvirixPartSelectionType.RetroFit)
        End If

    End Sub

End Class
