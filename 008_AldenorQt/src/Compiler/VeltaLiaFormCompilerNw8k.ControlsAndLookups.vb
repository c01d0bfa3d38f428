' Backs a project-conversion form. Its controls are tied to the PMC container held in QtNode: the
' template combo and the project-type radio buttons are loaded from that container, and the user's
' choices are written back to it. Changing the type also reloads the flowchart. The file also has
' helpers that load schedule, calendar and setpoint lists from workbook worksheets and look up
' UNC, Enterprise Server and GCM devices by name. Other helpers apply an ASD device table, show
' progress and prepare a Niagara station before loading it into its station manager. Errors travel
' as strings, where empty means success. PmcContainer is a cast of QtNode, so QtNode must be
' assigned before any code that reads the container.
Option Strict On
Option Explicit On

Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.IO

Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.UI.Application


Namespace Compiler
Partial Public Class VeltaLiaFormCompilerNw8k
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds the folder name of each subfolder of the template path to the combo, appending to any
    ''' items it already holds. It then selects the template name saved in the container. If the
    ''' directory listing returns Nothing, the combo stays empty and nothing is selected.
    ''' </summary>
    Private Sub PopulateProjectTemplateCombobox()
        Dim templateDirectories As String() = SwDirectory.DirectoryGetDirectories(VeltaLiaGlobals.Current.Nw8kProjectTemplatesPath(False), "*.") 'list all folders
        If templateDirectories Is Nothing Then Exit Sub
        For Each strFullPath As String In templateDirectories
            Me.cbxTemplateName.Items.Add(SwFile.FileSpecFileName(strFullPath))
        Next
        Dim strTemplateName As String = PmcContainer.PmcProjectTemplateName.Value
        ' If this changes the selected index, cbxTemplateName_SelectedIndexChanged runs, writes
        ' the name back into the container and updates the Convert button.
        Aldenor.Windows.Forms.SwComboBox.SetSelectedStringValue(Me.cbxTemplateName, strTemplateName)
    End Sub

    ''' <summary>
    ''' Checks the radio button for the container's type. A value outside the three cases leaves the
    ''' buttons as they are. Checking a button raises its CheckedChanged handler, which writes the
    ''' type back and calls LoadFlowchart.
    ''' </summary>
    Private Sub SetProjectType()
        Select Case Me.PmcContainer.PmcProjectType.Value
            Case Node.Containers.VeltaLiaPmcProjectType.Full : Me.optConvertTypeFull.Checked = True
            Case Node.Containers.VeltaLiaPmcProjectType.LoadedUncs : Me.optConvertTypeLoadedUnc.Checked = True
            Case Node.Containers.VeltaLiaPmcProjectType.GcmsOnly : Me.optConvertTypeGcmsOnly.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if attached at run time. It closes this form when the
    ''' project form is closing.
    ''' </summary>
    Private Sub StudioForm_ProjectClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Me.Close()
    End Sub

    Private Sub StudioForm_ProjectClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
    End Sub

    ''' <summary>
    ''' The graph node the form works on. PmcContainer re-reads it on every access.
    ''' </summary>
    Public Property QtNode() As VeltaLiaGraphNode
        Get
            Return mvarQtNode
        End Get
        Set(ByVal Value As VeltaLiaGraphNode)
            mvarQtNode = Value
        End Set
    End Property

    Public ReadOnly Property PmcContainer() As Node.Containers.VeltaLiaPmcContainerNode
        Get
            ' CType returns Nothing when QtNode is Nothing, which the radio handlers test for. It
            ' throws InvalidCastException when QtNode is some other node type.
            Return CType(Me.QtNode, Node.Containers.VeltaLiaPmcContainerNode)
        End Get
    End Property

    Public Property NiagaraInstalled() As Boolean
        Get
            Return mvarNiagaraInstalled
        End Get
        Set(ByVal Value As Boolean)
            mvarNiagaraInstalled = Value
        End Set
    End Property

    Private Sub EnableDisableControls()
        ' Converting needs a template. For example, selecting "Basic" enables the button, and an
        ' empty name disables it.
        Me.btnConvertProject.Enabled = (Me.PmcContainer.PmcProjectTemplateName.Value <> String.Empty)
    End Sub

    Private Sub cbxTemplateName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxTemplateName.SelectedIndexChanged
        ' If the selection is cleared, SelectedItem is Nothing and so is the stored name. VB
        ' compares Nothing as equal to String.Empty, so EnableDisableControls then disables the
        ' button.
        Me.PmcContainer.PmcProjectTemplateName.Value = CType(Me.cbxTemplateName.SelectedItem, String)
        Me.EnableDisableControls()
    End Sub

    Private Sub optConvertTypeFull_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optConvertTypeFull.CheckedChanged
        ' Returns early while no container is attached, for example when Checked is set before
        ' QtNode is assigned.
        If Me.PmcContainer Is Nothing Then Exit Sub
        Me.PmcContainer.PmcProjectType.Value = Node.Containers.VeltaLiaPmcProjectType.Full
        Me.LoadFlowchart()
    End Sub

    Private Sub optConvertTypeLoadedUnc_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optConvertTypeLoadedUnc.CheckedChanged
        If Me.PmcContainer Is Nothing Then Exit Sub
        Me.PmcContainer.PmcProjectType.Value = Node.Containers.VeltaLiaPmcProjectType.LoadedUncs
        Me.LoadFlowchart()
    End Sub

    ''' <summary>
    ''' The handler's name differs from its control, but it handles optConvertTypeGcmsOnly and
    ''' stores GcmsOnly.
    ''' </summary>
    Private Sub optConvertTypeNoGraphics_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optConvertTypeGcmsOnly.CheckedChanged
        If Me.PmcContainer Is Nothing Then Exit Sub
        Me.PmcContainer.PmcProjectType.Value = Node.Containers.VeltaLiaPmcProjectType.GcmsOnly
        Me.LoadFlowchart()
    End Sub

    Private Sub btnClearLogs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearLogs.Click
        Me.txtMessages.Text = String.Empty
        Me.txtMarkers.Text = String.Empty
    End Sub

    Private Sub btnLogToNotepad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogToNotepad.Click
        ' Writes the markers, then a blank line, then the messages to Temp\Messages.txt under the
        ' application folder.
        Dim strPath As String = SwFile.ApplicationPathWithTrailingSlash() & "Temp\Messages.txt"
        SwFile.FileWriteAll(strPath, Me.txtMarkers.Text & vbNewLine & vbNewLine & Me.txtMessages.Text)
        ' Only launching Notepad is guarded, and a failure there is shown in an error box.
        Try
            System.Diagnostics.Process.Start("notepad.exe", strPath)
        Catch ex As Exception
            VeltaLiaMessageBox.ShowError(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the workbook through the node's FileManager at its latest version, then loads the
    ''' named worksheet into a new list. On any failure it returns Nothing and wraps the cause. For
    ''' example, workbook "Sched.xls", sheet "Main" and cause "X" give "Unable to load Schedules
    ''' from 'Sched.xls'[Main] : X".
    ''' </summary>
    Private Function LoadScheduleList(ByVal qtNode As VeltaLiaGraphNode, ByVal strWorkbookFileName As String, ByVal strWorksheetName As String, ByRef strError As String) As Node.Schedules.VeltaLiaScheduleList
        Dim file As Node.Files.VeltaLiaFileNode = qtNode.FileManager.FindFileByNameAndEnsureLatestVersion(strWorkbookFileName, strError)
        ' When the file lookup fails, strError already holds the lookup's message, and LoadFailed
        ' prefixes it.
        If file Is Nothing Then GoTo LoadFailed
        Dim list As Node.Schedules.VeltaLiaScheduleList = New Node.Schedules.VeltaLiaScheduleList
        strError = list.LoadFromDatabase(file.FileFullPath, strWorksheetName)
        ' LoadFromDatabase returns its error text, and an empty string is the only success signal.
        If strError <> String.Empty Then GoTo LoadFailed
        Return list

LoadFailed:
        strError = "Unable to load Schedules from '" & strWorkbookFileName & "'[" & strWorksheetName & "] : " & strError
        Return Nothing
    End Function

    ''' <summary>
    ''' Follows the same lookup, load and wrapped-error steps as LoadScheduleList, for calendars.
    ''' </summary>
    Private Function LoadCalendarList(ByVal qtNode As VeltaLiaGraphNode, ByVal strWorkbookFileName As String, ByVal strWorksheetName As String, ByRef strError As String) As Node.Calendars.VeltaLiaCalendarList
        Dim file As Node.Files.VeltaLiaFileNode = qtNode.FileManager.FindFileByNameAndEnsureLatestVersion(strWorkbookFileName, strError)
        If file Is Nothing Then GoTo LoadFailed
        Dim list As Node.Calendars.VeltaLiaCalendarList = New Node.Calendars.VeltaLiaCalendarList
        strError = list.LoadFromDatabase(file.FileFullPath, strWorksheetName)
        If strError <> String.Empty Then GoTo LoadFailed
        Return list

LoadFailed:
        strError = "Unable to load Calendars from '" & strWorkbookFileName & "'[" & strWorksheetName & "] : " & strError
        Return Nothing
    End Function

    ''' <summary>
    ''' Same steps as LoadScheduleList, except the loader also receives PmcParams.
    ''' </summary>
    Private Function LoadSetpointList(ByVal qtNode As VeltaLiaGraphNode, ByVal strWorkbookFileName As String, ByVal strWorksheetName As String, ByRef strError As String) As Node.Setpoints.VeltaLiaSetpointList
        Dim file As Node.Files.VeltaLiaFileNode = qtNode.FileManager.FindFileByNameAndEnsureLatestVersion(strWorkbookFileName, strError)
        If file Is Nothing Then GoTo LoadFailed
        Dim list As Node.Setpoints.VeltaLiaSetpointList = New Node.Setpoints.VeltaLiaSetpointList
        strError = list.LoadFromDatabase(file.FileFullPath, strWorksheetName, Me.PmcParams)
        If strError <> String.Empty Then GoTo LoadFailed
        ' Runs only after a successful load and only when the style flag is set. It rewrites each
        ' setpoint's active and inactive text through StrInitCaps.
        If Me.PmcParams.PmcStyle.PmcActiveInactiveTextInitialCaps Then
            For Each spx As Node.Setpoints.VeltaLiaSetpointNode In list
                spx.ActiveText.Value = SwString.StrInitCaps(spx.ActiveText.Value)
                spx.InactiveText.Value = SwString.StrInitCaps(spx.InactiveText.Value)
            Next
        End If
        Return list

LoadFailed:
        strError = "Unable to load Setpoints from '" & strWorkbookFileName & "'[" & strWorksheetName & "] : " & strError
        Return Nothing
    End Function

    ''' <summary>
    ''' Searches under qtRootToSearch for a device node with this name. The callers treat a Nothing
    ''' result as "not found".
    ''' </summary>
    Private Function FindDeviceNode(ByVal qtRootToSearch As VeltaLiaGraphNode, ByVal strDeviceName As String) As Node.Devices.VeltaLiaDeviceNode
        Return qtRootToSearch.FindNodeByNameAndType(Of Node.Devices.VeltaLiaDeviceNode)(strDeviceName, False)
    End Function

    ''' <summary>
    ''' Checks in order that the device exists, is a Niagara device and has type UNC. Each failed
    ''' check sets its own message and returns Nothing, and strError is left untouched on success.
    ''' </summary>
    Private Function FindNiagaraUncNode(ByVal qtRootToSearch As VeltaLiaGraphNode, ByVal strDeviceName As String, ByRef strError As String) As Node.Devices.Niagara.VeltaLiaNiagaraDeviceNode
        Dim dev As Node.Devices.VeltaLiaDeviceNode = FindDeviceNode(qtRootToSearch, strDeviceName)
        If dev Is Nothing Then strError = "Unable to find UNC '" & strDeviceName & "'." : Return Nothing
        If Not dev.IsNiagaraDevice Then strError = "Device '" & strDeviceName & "' is not a Niagara Device." : Return Nothing
        Dim unc As Node.Devices.Niagara.VeltaLiaNiagaraDeviceNode = dev.CastToNiagaraDevice()
        If unc.NiagaraDeviceType.Value <> Node.Devices.Niagara.VeltaLiaNiagaraDeviceType.UNC Then strError = "Niagara Device '" & strDeviceName & "' is not a UNC." : Return Nothing
        Return unc
    End Function

    ''' <summary>
    ''' Same checks as FindNiagaraUncNode, but the required Niagara type is ES.
    ''' </summary>
    Private Function FindNiagaraEsNode(ByVal qtRootToSearch As VeltaLiaGraphNode, ByVal strDeviceName As String, ByRef strError As String) As Node.Devices.Niagara.VeltaLiaNiagaraDeviceNode
        Dim dev As Node.Devices.VeltaLiaDeviceNode = FindDeviceNode(qtRootToSearch, strDeviceName)
        If dev Is Nothing Then strError = "Unable to find Enterprise Server '" & strDeviceName & "'." : Return Nothing
        If Not dev.IsNiagaraDevice Then strError = "Device '" & strDeviceName & "' is not a Niagara Device." : Return Nothing
        Dim es As Node.Devices.Niagara.VeltaLiaNiagaraDeviceNode = dev.CastToNiagaraDevice()
        If es.NiagaraDeviceType.Value <> Node.Devices.Niagara.VeltaLiaNiagaraDeviceType.ES Then strError = "Niagara Device '" & strDeviceName & "' is not an Enterprise Server station." : Return Nothing
        Return es
    End Function

    ''' <summary>
    ''' Has only two checks, existence and GCM kind, before the cast.
    ''' </summary>
    Private Function FindGcmNode(ByVal qtRootToSearch As VeltaLiaGraphNode, ByVal strDeviceName As String, ByRef strError As String) As Node.Devices.Gcm.VeltaLiaGcmDeviceNode
        Dim dev As Node.Devices.VeltaLiaDeviceNode = FindDeviceNode(qtRootToSearch, strDeviceName)
        If dev Is Nothing Then strError = "Unable to find GCM device '" & strDeviceName & "'." : Return Nothing
        If Not dev.IsGcmDevice Then strError = "Device '" & strDeviceName & "' is not a GCM Device." : Return Nothing
        Return dev.CastToGcmDevice()
    End Function

    ''' <summary>
    ''' Reads each worksheet row with a GcmName and finds that GCM in pmcParams.Gcms. It then finds
    ''' the ASD device on it by name and block type and copies the row's generation fields onto the
    ''' device. For devices marked Generate, it resolves the target UNC from pmcParams.Uncs.
    ''' pmcParams.Gcms and pmcParams.Uncs must be filled beforehand. The first problem stops
    ''' processing and returns its message.
    ''' </summary>
    Private Function LoadAsdDeviceExtensionTable(ByVal pmcParams As VeltaLiaCompilerParameters, _
                                                 ByVal qtNode As VeltaLiaGraphNode, ByVal strWorkbookFileName As String, ByVal strWorksheetName As String) As String

        Dim strError As String = String.Empty
        Dim fileTable As Node.Files.VeltaLiaFileNode = qtNode.FileManager.FindFileByNameAndEnsureLatestVersion(strWorkbookFileName, strError)
        If fileTable Is Nothing Then Return strError
        Dim db As SwDbConnection = New SwDbConnection(fileTable.FileFullPath)
        ' Removes any "]" so the sheet name cannot close the bracketed table name early. The "$"
        ' suffix addresses the worksheet as a table. For example, sheet "Dev]ices" gives SELECT *
        ' FROM [Devices$] WHERE GcmName <> ''.
        Dim strSQL As String = "SELECT * FROM [" & Replace(strWorksheetName, "]", "") & "$] WHERE GcmName <> ''"
        Dim dTable As DataTable = db.ExecuteDataTable(strSQL, "Devices", strError)
        If dTable Is Nothing Then Return strError
        Dim strGcmName As String
        Dim strDeviceName As String
        Dim strGenerateToUncName As String
        Dim gcm As Node.Devices.Gcm.VeltaLiaGcmDeviceNode
        Dim dev As Node.Devices.Asd.VeltaLiaAsdDeviceNode
        For Each drw As DataRow In dTable.Rows
            strGcmName = SwDataRow.GetStringValue(drw, "GcmName", "", "")
            ' Second guard in case a row's value reads back as the "" default.
            If strGcmName = String.Empty Then Continue For
            gcm = pmcParams.Gcms.FindByGcmName(strGcmName)
            ' A GCM name that is not in pmcParams.Gcms aborts the whole table, not just the row.
            If gcm Is Nothing Then strError = "Unable to find GCM '" & strGcmName & "' referenced in Device Table '" & strWorkbookFileName & "'[" & strWorksheetName & "]" : Return strError
            strDeviceName = SwDataRow.GetStringValue(drw, "DeviceName", "", "")
            ' A row without DeviceName is skipped silently, after its GCM has already been
            ' checked.
            If strDeviceName = String.Empty Then Continue For
            ' A match needs the device name, the ASD node type and a GcmBlockType property equal
            ' to the row's "(GcmBlockType)" column.
            dev = gcm.FindNodeByNameTypeAndPropertyValue(Of Node.Devices.Asd.VeltaLiaAsdDeviceNode)(strDeviceName, _
                                                                        "GcmBlockType", _
                                                                        New Dx.VeltaLiaDxString(SwDataRow.GetStringValue(drw, "(GcmBlockType)", "", "")), _
                                                                        False)
            If dev Is Nothing Then strError = "Unable to find Device '" & strDeviceName & "' on GCM '" & strGcmName & "' as referenced in Asd Device Table '" & strWorkbookFileName & "'[" & strWorksheetName & "]" : Return strError

            ' These fields are set before the Generate test, so devices that are not generated
            ' still receive them. Blank integer cells become 0.
            dev.PmGenGenerateDeviceName = SwDataRow.GetStringValue(drw, "GenerateDeviceName", "", "")
            dev.PmGenGenerate = SwBoolean.Parse(SwDataRow.GetStringValue(drw, "Generate", "", ""))
            dev.PmGenAsdServiceId = SwDataRow.GetIntegerValue(drw, "GenerateToAsdServiceId", 0, 0)
            dev.PmGenUncDisplayOrder = SwDataRow.GetIntegerValue(drw, "UncDisplayOrder", 0, 0)
            dev.PmGenEsDisplayOrder = SwDataRow.GetIntegerValue(drw, "EsDisplayOrder", 0, 0)

            ' Only generated devices need a target UNC, so the rest stop here.
            If Not dev.PmGenGenerate Then Continue For

            strGenerateToUncName = SwDataRow.GetStringValue(drw, "GenerateToUncName", "", "")
            If strGenerateToUncName = String.Empty Then strError = "Unc Name not specified for device '" & strDeviceName & "' on GCM '" & strGcmName & "' in Asd Device Table '" & strWorkbookFileName & "'[" & strWorksheetName & "]" : Return strError

            ' The target is looked up in pmcParams.Uncs by device name, not in the graph.
            dev.PmGenGenerateInUncDevice = pmcParams.Uncs.FindByDeviceName(strGenerateToUncName)
            If dev.PmGenGenerateInUncDevice Is Nothing Then strError = "Unable to find UNC '" & strGenerateToUncName & " referenced by device '" & strDeviceName & "' on GCM '" & strGcmName & "' in Asd Device Table '" & strWorkbookFileName & "'[" & strWorksheetName & "]" : Return strError

        Next
        ' Reached only when every row passed. strError holds whatever the query step left in it,
        ' and callers treat empty as success.
        Return strError
    End Function

    ''' <summary>
    ''' Records a Start marker, shows the text with "..." on a green background, and calls DoEvents.
    ''' DoEvents repaints the form during long synchronous work and also lets other queued UI events
    ''' run.
    ''' </summary>
    Private Sub StatusMessageStart(ByVal strMessage As String, ByVal mlMarkers As SwMessageCollection)
        mlMarkers.AddMarker(strMessage, SwMessageCollection.MarkerType.Start, SwMessageType.Information, 0, 0)
        txtStatusMessage.Text = strMessage & "..."
        txtStatusMessage.BackColor = System.Drawing.Color.Chartreuse
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub StatusMessageEnd(ByVal mlMarkers As SwMessageCollection)
        If Not mlMarkers Is Nothing Then
            ' Reads the most recent entry, indexed by Count, and logs its text with " - Start"
            ' replaced by " - End". If other messages were added after the start marker, the last
            ' of those is used instead.
            mlMarkers.AddMessage(mlMarkers(mlMarkers.Count).Message.Replace(" - Start", " - End"), SwMessageType.Information, 0, 0)
        End If
        txtStatusMessage.Text = String.Empty
        Me.txtStatusMessage.BackColor = System.Drawing.Color.Empty
        ' Also clears the progress bar so the next step starts from 0.
        Me.pbStatus.Value = 0
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Makes sure the device has a station name and a station folder. For ES devices, or in a
    ''' LoadedUncs project, it copies the ES station files. It copies the device's own template XML,
    ''' or the default one, to the node-managed file "_~config-Template.xml". It then loads that
    ''' file into the station manager and renames the station. It returns the first error, or empty.
    ''' </summary>
    Private Function PrepareNiagaraDevice(ByVal paramsConvert As ConvertProjectParameters, ByVal qtNiagara As Node.Devices.Niagara.VeltaLiaNiagaraDeviceNode, ByVal strDefaultTemplateFileName As String) As String
        Dim strError As String = String.Empty

        'Prepare physical Station
        If qtNiagara.StationName.Value.Trim = String.Empty Then qtNiagara.StationName.Value = Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Node.CleanNodeName(qtNiagara.DeviceName, "X_")
        ' An explicit local folder wins, with its trailing slash removed. Otherwise the path comes
        ' from the selected release, which cbxRelease must have. For example, release "R" and
        ' station "S" give C:\Niagara\R\stations\S.
        If qtNiagara.StationLocalFolderAbsolutePath.Value <> String.Empty Then
            qtNiagara.PmGenStationFolderAbsolutePath = SwFile.FileSpecWithoutTrailingSlash(qtNiagara.StationLocalFolderAbsolutePath.Value)
        Else
            qtNiagara.PmGenStationFolderAbsolutePath = "C:\Niagara\" & cbxRelease.SelectedItem.ToString & "\stations\" & qtNiagara.StationName.Value
        End If
        If Not SwDirectory.DirectoryExists(qtNiagara.PmGenStationFolderAbsolutePath) Then
            ' Only the last folder level is created here. For C:\Niagara\R\stations\S, the folder
            ' C:\Niagara\R\stations must already exist, or an error is returned.
            Dim strParent As String = SwFile.FileSpecGetParent(qtNiagara.PmGenStationFolderAbsolutePath, 1, False)
            If Not SwDirectory.DirectoryExists(strParent) Then
                Return "Cannot create destination station folder for '" & qtNiagara.DeviceName & "': Part of the path '" & qtNiagara.PmGenStationFolderAbsolutePath & "' does not exist."
            Else
                strError = SwDirectory.DirectoryCreate(qtNiagara.PmGenStationFolderAbsolutePath)
                If strError <> String.Empty Then Return "Cannot create destination station folder for '" & qtNiagara.DeviceName & "': " & strError
            End If
        End If
        ' ES stations, and every Niagara device in a LoadedUncs project, receive the template's ES
        ' station files folder.
        If qtNiagara.NiagaraDeviceType.Value = Node.Devices.Niagara.VeltaLiaNiagaraDeviceType.ES OrElse Me.PmcContainer.PmcProjectType.Value = Node.Containers.VeltaLiaPmcProjectType.LoadedUncs Then
            Dim strEsStationFilesFolder As String = SwFile.FileSpecWithTrailingSlash(qtNiagara.PmGenStationFolderAbsolutePath) & paramsConvert.Template.EsStationFilesFolderName
            ' The folder is copied only when it is missing, so an existing folder's contents are
            ' kept.
            If Not SwDirectory.DirectoryExists(strEsStationFilesFolder) Then
                Dim strSource As String = paramsConvert.Template.TemplateLocalFilePathWithTrailingSlash & paramsConvert.Template.EsStationFilesFolderName
                strError = SwDirectory.DirectoryCopy(strSource, strEsStationFilesFolder, True)
                If strError <> String.Empty Then Return "Cannot copy Graphics station files from '" & strSource & "' to '" & strEsStationFilesFolder & "': " & strError
            End If
        End If

        'Copy Station Tplt file

        If qtNiagara.StationTemplateXmlFileName.Value <> String.Empty Then
            ' A device-specific template is found at its latest version through the node's
            ' FileManager, then copied to the managed name.
            qtNiagara.PmGenTemplateXmlFileName = qtNiagara.StationTemplateXmlFileName.Value
            Dim fileStationTplt As Node.Files.VeltaLiaFileNode = qtNiagara.FileManager.FindFileByNameAndEnsureLatestVersion(qtNiagara.PmGenTemplateXmlFileName, strError)
            If fileStationTplt Is Nothing Then Return "Unable to find station template file '" & qtNiagara.PmGenTemplateXmlFileName & "' for '" & qtNiagara.DeviceName & "'"
            strError = SwFile.FileCopy(fileStationTplt.FileFullPath, fileStationTplt.FileManager.GetNodeManagedFile("_~config-Template.xml", False), True)
            If strError <> String.Empty Then Return "Unable to copy station template file '" & qtNiagara.PmGenTemplateXmlFileName & "' for '" & qtNiagara.DeviceName & "': " & strError
        Else
            ' With no device template, the default file is taken from the local folder of the
            ' conversion template.
            Dim strSource As String = paramsConvert.Template.TemplateLocalFilePathWithTrailingSlash & strDefaultTemplateFileName
            Dim strDest As String = qtNiagara.FileManager.GetNodeManagedFile("_~config-Template.xml", True)
            strError = SwFile.FileCopy(strSource, strDest, True)
            If strError <> String.Empty Then Return "Unable to copy station template file '" & strSource & "' for '" & qtNiagara.DeviceName & "': " & strError
        End If

        'Once copied, Load Station Tplt in Mngr
        qtNiagara.StationManager.UnloadStation()
        ' The UnloadStation call just before this makes the load replace any station already held
        ' by the manager.
        strError = qtNiagara.StationManager.LoadStation("_~config-Template.xml")
        If strError <> String.Empty Then Return strError

        'Rename in Mngr
        qtNiagara.StationManager.PmGenReset()
        ' After PmGenReset, the loaded template station takes the device's station name.
        strError = qtNiagara.StationManager.RenameStation(qtNiagara.StationName.Value)
        If strError <> String.Empty Then Return strError
        ' Refreshes the file list so it includes the newly copied managed file.
        qtNiagara.FileManager.RefreshList()

        ' Every earlier failure has already returned, so this is empty when reached.
        Return strError

    End Function

End Class
End Namespace
