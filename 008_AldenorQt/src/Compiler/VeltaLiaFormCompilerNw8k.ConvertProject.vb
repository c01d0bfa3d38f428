' Converts the current project into generated Niagara station files in stages. It loads the extra
' schedule, calendar and setpoint tables, prepares the UNC and ES devices, loads GCMs and the
' Signal system, then generates schedules, ASD logic, setpoints, images, Gx pages and links. It
' saves the station XML, block databases and reports at the end. Each stage adds to the form-level
' PmcParams object, which later stages read. Most failures set strError or add error messages and
' jump to one exit label, which restores the cursor, reports the error count and fills the message
' and marker text boxes. The remaining routines zip a station's files folder and dispose of
' flowchart controls and arrow shapes.
Imports Microsoft.VisualBasic.PowerPacks
Imports Aldenor.Generic.SwAsd
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Lcm
Imports Aldenor.Qt.Node.Devices.Signal
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Schedules
Imports Aldenor.Qt.Node.Calendars
Imports Aldenor.Qt.Node.Setpoints
Imports Aldenor.Windows.Forms
Imports Aldenor.Xml
Imports Aldenor.Qt.Compiler.VeltaLiaCompilerAsdGcmToUnc

Namespace Compiler

Partial Public Class VeltaLiaFormCompilerNw8k
	Inherits System.Windows.Forms.Form

	'Nw8k Compiler specific variables and classes

	Private Sub ConvertProject(ByVal paramsConvert As ConvertProjectParameters)
		' Holds the reason from whichever step failed; at the exit label any non-empty value is
		' added to objMessages as an error, so it alone is enough to raise the error message box.
		Dim strError As String = String.Empty
		Dim strBriefMessage As String = String.Empty
		' objMessages gathers results and problems for the user, while objMarkers records the
		' start and end of each stage through StatusMessageStart and StatusMessageEnd; both end up
		' in their own text boxes.
		Dim objMessages As New SwMessageCollection()
		Dim objMarkers As New SwMessageCollection()

		' The hourglass is only switched off at the exit label, which both the normal path and
		' every GoTo reach, because this routine has no Return statement.
		Call SwForm.HourglassOn(Me)
		txtMessages.Clear()
		txtMarkers.Clear()

		' Fixed at True, so every saved UNC and ES configuration file is passed through
		' CleanXmlFile right after it is written.
		Dim fCreateBackupsDeleteAfterExport As Boolean = True								'Defaulted on

		Dim fForceGenerationAllAnalogSignalImages As Boolean = False						'Defaulted off
		Dim fGenerateSetpointReport As Boolean			 = chkGenerateSetpointReport.Checked
		Dim fForceRegenerateAllSignalImages As Boolean	 = chkForceRegenerationOfImages.Checked

		' A new parameters object is built on every run, so a previous conversion's schedules,
		' setpoints, UNCs and GCMs are not carried into this one.
		PmcParams = New VeltaLiaCompilerParameters(Nothing)
		PmcParams.PmcContainer = PmcContainer
		PmcParams.AldenorStudioVersion = VeltaLiaGlobals.Current.VersionNumber
		PmcParams.ProgressBar = pbStatus
		PmcParams.ProjectType = PmcContainer.PmcProjectType.Value
		PmcParams.SetpointStyle.ShowTimerCyclesOn = 2
		PmcParams.SetpointStyle.ShowTimerCyclesTotal = 6
		PmcParams.CreateLogsForSignalScreens = PmcContainer.PmcCreateLogsForSignalScreens.Value
		PmcParams.LogArchiveParams = Me.GetLogParamsFromNetworkContainer()
		PmcParams.AlarmParams.NotificationClass = PmcContainer.PmcAlarmNotificationClass.Value
		PmcParams.CreateTrendBlockLogs = PmcContainer.PmcCreateTrendBlockLogs.Value
		PmcParams.TrendLogArchiveParams = Me.GetTrendLogArchiveParamsFromNetworkContainer()
		PmcParams.CreateDailyBlockSchedules = PmcContainer.PmcCreateDailyBlockSchedules.Value
		PmcParams.GenerateGcmAsSerial = PmcContainer.PmcGcmAsSerial.Value
		PmcParams.PmcStyle = VeltaLiaCompilerStyle.GetStyle(PmcContainer.PmcStyleNumber.Value)

		Dim objProject As VeltaLiaProjectGraph = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph
		Dim objQtNode As VeltaLiaGraphNode = Me.QtNode

		Dim objScheduleList As VeltaLiaScheduleList

		' Each stage is wrapped in a StatusMessageStart/StatusMessageEnd pair; when a GoTo skips
		' the matching End, the call at the exit label still runs.
		Call StatusMessageStart("Loading Schedules and Calendars", objMarkers)

		For Each objDef As ConvertProjectTableDefinition In paramsConvert.ExtraScheduleTables
			' A Nothing result means loading failed, with the reason in strError; lists from
			' successive tables are appended in the order the tables are given.
			objScheduleList = LoadScheduleList(objQtNode, objDef.WorkbookFileName, objDef.WorksheetName, strError)
			If objScheduleList Is Nothing Then
				GoTo ConvertProjectErrorExit
			Else
				PmcParams.Schedules.AddRange(objScheduleList)
			End If
		Next

		Dim objCalendarList As VeltaLiaCalendarList

		For Each objDef As ConvertProjectTableDefinition In paramsConvert.ExtraCalendarTables
			objCalendarList = LoadCalendarList(objQtNode, objDef.WorkbookFileName, objDef.WorksheetName, strError)
			If objCalendarList Is Nothing Then
				GoTo ConvertProjectErrorExit
			Else
				PmcParams.Calendars.AddRange(objCalendarList)
			End If
		Next

		' Runs only after both loops, so schedules are matched against the calendars from every
		' table; any non-empty string returned is the error.
		strError = PmcParams.Schedules.MatchUpCustomCalendars(PmcParams.Calendars)
		If strError <> String.Empty Then
			GoTo ConvertProjectErrorExit
		End If

		Call StatusMessageEnd(objMarkers)

		'Load Setpoint List - this belongs to the main project and all UNCs
		Call StatusMessageStart("Loading Extra Setpoint Lists", objMarkers)

		For Each objDef As ConvertProjectTableDefinition In paramsConvert.ExtraSetpointTables

			' A table with bad setpoints does not stop the loop: every table is loaded and its
			' errors collected, and the run stops once afterwards if any error was found.
			Dim objSetpointList As VeltaLiaSetpointList = LoadSetpointList(objQtNode, objDef.WorkbookFileName, objDef.WorksheetName, strError)
			If objSetpointList Is Nothing Then
				GoTo ConvertProjectErrorExit
			Else

				Dim objErrors As SwMessageCollection = objSetpointList.GetSetpointErrorMessages
				If objErrors.Count > 0 Then
					objMessages.AddMessage("There are errors in Setpoint Table '" & objDef.DisplayName & "'", SwMessageType.SwmError)
					' Indent level 1 shows the table's errors under its heading message.
					objMessages.AddList(objErrors, 1)
				End If

				PmcParams.Setpoints.AddRange(objSetpointList)

			End If
		Next

		If objMessages.ErrorCount > 0 Then GoTo ConvertProjectErrorExit
		Call StatusMessageEnd(objMarkers)

		'Load UNCs and link them to the tree of objects.  For now, we are only supporting ONE UNC
		Select Case (PmcContainer.PmcProjectType.Value)
			' In a Full project each UNC is also assigned as Es, so with several UNCs the last one
			' in the list becomes the ES, unless a separate ES device is given: that one is loaded
			' after this Select and replaces it. The UNC template is used for all of them.
			Case Aldenor.Qt.Node.Containers.VeltaLiaPmcProjectType.Full

				For Each objDef As ConvertProjectNiagaraDevice In paramsConvert.Uncs
					Call StatusMessageStart("Loading Loaded-UNC Project UNC '" & objDef.NiagaraDevice.DeviceName & "'", objMarkers)
					Dim objQtNiagara As VeltaLiaNiagaraDeviceNode = objDef.NiagaraDevice
					' An empty string means the device was prepared; any text aborts the whole
					' conversion.
					strError = PrepareNiagaraDevice(paramsConvert, objQtNiagara, paramsConvert.Template.UncTemplateXmlFileName)
					If strError <> String.Empty Then GoTo ConvertProjectErrorExit

					'Same as loaded UNCs
					PmcParams.Uncs.Add(objQtNiagara)
					PmcParams.Es = objQtNiagara
					objQtNiagara.PmGenRelativePathForImages = paramsConvert.Template.EsStationRelativePathForImages

					Call StatusMessageEnd(objMarkers)
				Next

			' Unknown is handled exactly like LoadedUncs, and neither of them sets PmcParams.Es.
			Case Aldenor.Qt.Node.Containers.VeltaLiaPmcProjectType.Unknown, Aldenor.Qt.Node.Containers.VeltaLiaPmcProjectType.LoadedUncs

				For Each objDef As ConvertProjectNiagaraDevice In paramsConvert.Uncs
					Call StatusMessageStart("Loading UNC '" & objDef.NiagaraDevice.DeviceName & "'", objMarkers)
					Dim objQtNiagara As VeltaLiaNiagaraDeviceNode = objDef.NiagaraDevice
					strError = PrepareNiagaraDevice(paramsConvert, objQtNiagara, paramsConvert.Template.UncTemplateXmlFileName)
					If strError <> String.Empty Then GoTo ConvertProjectErrorExit
					PmcParams.Uncs.Add(objQtNiagara)
					Call StatusMessageEnd(objMarkers)
				Next

		End Select

		If PmcContainer.PmcProjectType.Value = Aldenor.Qt.Node.Containers.VeltaLiaPmcProjectType.Full AndAlso paramsConvert.Es IsNot Nothing Then
			Call StatusMessageStart("Loading ES '" & paramsConvert.Es.NiagaraDevice.DeviceName & "'", objMarkers)
			Dim objQtNiagara As VeltaLiaNiagaraDeviceNode = paramsConvert.Es.NiagaraDevice

			If PmcContainer.PmcProjectType.Value = Aldenor.Qt.Node.Containers.VeltaLiaPmcProjectType.Full Then
				' Unlike the UNCs, the separate ES is prepared from the ES template file.
				strError = PrepareNiagaraDevice(paramsConvert, objQtNiagara, paramsConvert.Template.EsTemplateXmlFileName)
				If strError <> String.Empty Then GoTo ConvertProjectErrorExit
			End If

			objQtNiagara.PmGenRelativePathForImages = paramsConvert.Template.EsStationRelativePathForImages
			PmcParams.Es = objQtNiagara
			Call StatusMessageEnd(objMarkers)
		End If

		'Load GCMs and link them to the devices
		For Each objDef As ConvertProjectGcm In paramsConvert.Gcms
			Call StatusMessageStart("Loading GCM '" & objDef.GcmDevice.DeviceName & "'", objMarkers)

			Dim objGcm As VeltaLiaGcmDeviceNode = objDef.GcmDevice
			' A GCM with no destination UNCs only gets a warning and is never added to
			' PmcParams.Gcms, so every later stage skips it.
			If objGcm.PmGenDestinationUncs.Count = 0 Then
				objMessages.AddMessage("There are no destination UNCs specified for GCM '" & objGcm.DeviceName & "'.  It will be ignored", SwMessageType.SwmWarning)
				Call StatusMessageEnd(objMarkers)
			Else

				PmcParams.Gcms.Add(objGcm)
				' All messages from LoadForCompiler are kept at indent 0, but only errors from
				' this call stop the run here; warnings carry on.
				Dim objError As SwMessageCollection = objGcm.LoadForCompiler()
				objMessages.AddList(objError, 0)
				If objError.ErrorCount > 0 Then GoTo ConvertProjectErrorExit
				' Runs after PmcParams.Uncs and Es are filled and writes its findings into
				' objMessages, whose error count is checked after the GCM loop.
				Call objGcm.FindDevicesForRootBlocks(PmcParams, objMessages)

				Call StatusMessageEnd(objMarkers)

				'Open the GCM input workbooks now
				strError = PrepareGcmDeviceInputSheets(objGcm, objMessages, objMarkers)
				If strError <> String.Empty Then
					GoTo ConvertProjectErrorExit
				End If

				If objGcm.GcmDeviceType.Value = VeltaLiaGcmDeviceType.LNC Then
					strError = PrepareGcmDeviceLonDevices(objGcm, objMessages, objMarkers)
					If strError <> String.Empty Then
						objMessages.AddMessage("Unable to find Lon Device information for LNC '" & objGcm.DeviceName & "': " & strError, SwMessageType.SwmWarning, 1)
					End If
				End If

			End If 'no destination UNCs are present

		Next

		' Catches errors that FindDevicesForRootBlocks and the sheet preparation put into
		' objMessages without setting strError.
		If objMessages.ErrorCount > 0 Then GoTo ConvertProjectErrorExit

		'====================================================================================================================================================================

		'Generate Gcm objects inside UNC(s) to make it easier on computing power for the actual station.
		'We have to do this one GCM at a time because we are generating the serials from one serial type
		If PmcContainer.PmcGcmAsSerial.Value Then
			' In serial mode the schedule, ASD logic and setpoint stages further down are all
			' skipped, because they only run when PmcGcmAsSerial is False.
			strError = GcmSerial.GenerateGcmSerialDevicesInUncs(PmcParams)
			If strError <> String.Empty Then GoTo ConvertProjectErrorExit
		End If

		'Connect the Signals to its device lists and point lists
		If paramsConvert.Signal IsNot Nothing Then
			Dim objSignalSystem As VeltaLiaSignalSystemNode = paramsConvert.Signal.SignalDevice
			' Assigned before preparation, so the Signal checks below depend only on
			' paramsConvert.Signal having been given, not on this call succeeding.
			PmcParams.Signal = objSignalSystem
			strError = PrepareSignalSystem(objSignalSystem, objMessages, objMarkers)
			If strError <> String.Empty Then GoTo ConvertProjectErrorExit
		End If

		' Images are only generated when both a Signal system and an ES exist; in a LoadedUncs or
		' Unknown project the ES is never set, so this step is skipped there.
		If PmcParams.Signal IsNot Nothing AndAlso PmcParams.Es IsNot Nothing Then

			'Generate all signal background images for analog and digital objects
			Call StatusMessageStart("Generating Signal Background Images for '" & PmcParams.Signal.DeviceName & "'", objMarkers)
			objMessages.AddMessage("Generating Signal Background Images", SwMessageType.SwmInformation)

			Dim strSourceImagesFolder As String = PmcParams.Es.PmGenStationFolderAbsolutePath
			' The force-regeneration checkbox value is passed through to decide whether existing
			' images are rebuilt.
			Dim objErrors As SwMessageCollection = VeltaLiaCompilerAsdGcmToUnc.Signal.GenerateSignalBackgroundImageFiles(PmcParams, PmcParams.Signal, fForceRegenerateAllSignalImages)
			objMessages.AddList(objErrors, 1)
			If objMessages.ErrorCount > 0 Then GoTo ConvertProjectErrorExit

			Call StatusMessageEnd(objMarkers)

		End If

		'============================================================================================================================
		'Generate the schedules and calendars inside UNCs, optionally GCM
		If chkGenerateStations.Checked = False Then
			objMessages.AddMessage("Not generating stations by request.", SwMessageType.SwmWarning)
		Else

			If PmcContainer.PmcGcmAsSerial.Value = False Then

				Call StatusMessageStart("Creating Schedules in stations", objMarkers)
				strError = Schedules.CreateSchedulesAndCalendarsInEsAndUncs(PmcParams, 1)
				If strError <> String.Empty Then GoTo ConvertProjectErrorExit
				Call StatusMessageEnd(objMarkers)

				'Generate the ASD graphic representation inside the UNC only
				For Each objGcm As VeltaLiaGcmDeviceNode In PmcParams.Gcms
					Call StatusMessageStart("Bulding Asd Logic in UNCs for GCM '" & objGcm.DeviceName & "'", objMarkers)
					objMessages.AddMessage("Generating Asd Logic in UNCs for GCM '" & objGcm.DeviceName & "'", SwMessageType.SwmInformation)
					Dim objErrors As SwMessageCollection = BuildGcmAsdLogicInUncStation(PmcParams, objGcm, BuildGcmAsdLogicInUncStationFlags.All, pbStatus)
					objMessages.AddList(objErrors, 0)
					Call StatusMessageEnd(objMarkers)
					If objMessages.ErrorCount > 0 Then GoTo ConvertProjectErrorExit
				Next
			End If

			'Generate the setpoints inside the destination GPL station(s)
			If PmcContainer.PmcGcmAsSerial.Value = False Then

				' A Full project with an ES writes setpoints once into the ES with no GCM given; a
				' LoadedUncs project writes them per GCM; an Unknown project generates none.
				If PmcParams.ProjectType = Aldenor.Qt.Node.Containers.VeltaLiaPmcProjectType.Full AndAlso PmcParams.Es IsNot Nothing Then

					'If the Es station is our destination just loaded it here
					Dim objQtNiagara As VeltaLiaNiagaraDeviceNode = PmcParams.Es
					Call StatusMessageStart("Generating Setpoints in Graphics Station for '" & objQtNiagara.DeviceName & "'", objMarkers)
					objMessages.AddMessage("Generating Setpoints in Graphics Station for '" & objQtNiagara.DeviceName & "'", SwMessageType.SwmInformation)
					strError = Setpoints.GenerateSetpointsInGxStation(PmcParams, objQtNiagara, Nothing)
					If strError <> String.Empty Then GoTo ConvertProjectErrorExit

					Call StatusMessageEnd(objMarkers)

				ElseIf PmcParams.ProjectType = Aldenor.Qt.Node.Containers.VeltaLiaPmcProjectType.LoadedUncs Then

					'Find the UNC to write the setpoints to
					For Each objGcm As VeltaLiaGcmDeviceNode In PmcParams.Gcms

						Call StatusMessageStart("Generating Setpoints in Loaded UNC Station for GCM '" & objGcm.DeviceName & "'", objMarkers)
						objMessages.AddMessage("Generating Setpoints in Loaded UNC Station for GCM '" & objGcm.DeviceName & "'", SwMessageType.SwmInformation)

						' Every GCM in PmcParams.Gcms had at least one destination UNC when it was
						' loaded above, so this branch only trips if that list becomes empty
						' later.
						If objGcm.PmGenDestinationUncs.Count = 0 Then
							strError = "Unable to determine destination UNC for GCM '" & objGcm.DeviceName & "'"
							GoTo ConvertProjectErrorExit

						Else
							' Only the first destination is used; a GCM with destinations A and B
							' gets its setpoints in A only.
							Dim objDestUnc As VeltaLiaNiagaraDeviceNode = objGcm.PmGenDestinationUncs(0)
							strError = Setpoints.GenerateSetpointsInGxStation(PmcParams, objDestUnc, objGcm)
							If strError <> String.Empty Then GoTo ConvertProjectErrorExit
							Call StatusMessageEnd(objMarkers)
						End If

					Next

				End If

			End If

			'Generate the Gx pages inside the destination GPL station(s)
			If PmcParams.Signal IsNot Nothing AndAlso PmcParams.Es IsNot Nothing Then

				' Reads paramsConvert.Signal, which is the same node that was stored in
				' PmcParams.Signal, so the node is always present when this branch runs.
				Dim objSignalSystem As VeltaLiaSignalSystemNode = paramsConvert.Signal.SignalDevice

				Call StatusMessageStart("Generating GxPages from Signal '" & PmcParams.Signal.DeviceName & "'", objMarkers)
				objMessages.AddMessage("Generating GxPages from Signal", SwMessageType.SwmInformation)
				Dim objErrors As SwMessageCollection = VeltaLiaCompilerAsdGcmToUnc.Signal.GenerateSignalGxPages(PmcParams, objSignalSystem, paramsConvert.Template.EsStationGxPageRelativeSwid)

				objMessages.AddList(objErrors, 1)
				If objMessages.ErrorCount > 0 Then GoTo ConvertProjectErrorExit
				Call StatusMessageEnd(objMarkers)

				'Update the block database with the symbol being pointed to. Mayber this whole step, and others
				'should move to the generate GxPages function
				If chkUpdateSignalBlockDatabase.Checked Then

					Call StatusMessageStart("Updating Signal Block Database", objMarkers)
					objMessages.AddMessage("Updating Signal Block Database", SwMessageType.SwmInformation)

					' Only the monitor screens selected for generation are passed in, and a
					' non-empty result aborts.
					strError = objSignalSystem.SignalSystemManager.UpdateMonitorFileBlockDatabasePmGenFields(objSignalSystem.SignalSystemManager.MonitorScreens.GetScreensToGenerate, PmcParams.ProgressBar)
					If strError <> String.Empty Then GoTo ConvertProjectErrorExit

					Call StatusMessageEnd(objMarkers)

				End If

			End If

			objMarkers.AddMessage("Generating GCM/LCM Send/Receive Block Links - Start", SwMessageType.SwmInformation)
			' No result is checked here, so this stage cannot stop the run.
			VeltaLiaCompilerAsdGcmToUnc.GcmBlocks.GenerateReceiveBlockLinks(PmcParams)
			objMarkers.AddMessage("Generating GCM/LCM Send/Receive Block Links - End", SwMessageType.SwmInformation)

			If PmcParams.Signal IsNot Nothing Then

				'This section "Copies Digital bitmaps" into the Gx images folder.  This could be better done in the final image
				'location by modifying the AsRef on every GxSymbol (digital bitmap symbol) to point to the ALDENOR generic image
				'location through a customized image set.  Right now, 5000+ hard-coded pointers to images is a PITA.

				'If the destination GPL station device is a graphical station image folder, then just grab the image filespec
				'param, and if the destination GPL station device is a full UNC, then grab image filespec param
				If PmcParams.ProjectType = Aldenor.Qt.Node.Containers.VeltaLiaPmcProjectType.Full Then

					' In a Full project the bitmaps go to the ES image folder once; in a
					' LoadedUncs project they are copied into each UNC's folder; Unknown projects
					' get none.
					strError = PmcParams.DigitalBitmapImageList.GenerateDigitalBitmapImages(PmcParams.Signal.SignalSystemManager.DigiBmpFolderWithTrailingSlash, PmcParams.Es.PmGenImageFolderFullPath(False))
					If strError <> String.Empty Then GoTo ConvertProjectErrorExit


				ElseIf PmcParams.ProjectType = Aldenor.Qt.Node.Containers.VeltaLiaPmcProjectType.LoadedUncs Then
					For Each qtUnc As VeltaLiaNiagaraDeviceNode In PmcParams.Uncs

						strError = PmcParams.DigitalBitmapImageList.GenerateDigitalBitmapImages(PmcParams.Signal.SignalSystemManager.DigiBmpFolderWithTrailingSlash, qtUnc.PmGenImageFolderFullPath(False))
						If strError <> String.Empty Then GoTo ConvertProjectErrorExit

					Next

				End If

			End If

			Call StatusMessageStart("Generating Additional Links", objMarkers)

			' Runs after all the generation stages above; any link messages are logged under a
			' warning heading and do not stop the saving that follows.
			Dim objLinkMessages As SwMessageCollection = PmcParams.DeferredLinks.GenerateLinks(PmcParams)
			If objLinkMessages.Count > 0 Then
				objMessages.AddMessage("There were linking errors:", SwMessageType.SwmWarning)
				objMessages.AddList(objLinkMessages, 1)
			End If

			Call StatusMessageEnd(objMarkers)

			'Save UNC XML document(s) to destination LoadedUnc Station directory
			Call StatusMessageStart("Saving UNCs", objMarkers)

			For Each objUnc As VeltaLiaNiagaraDeviceNode In PmcParams.Uncs
				' The saved message is added before strError is checked, so it also appears when
				' the save failed.
				strError = SwXml.Save(objUnc.StationManager.XmlDocument, objUnc.PmGenConfigXmlDestinationFullPath)
				objMessages.AddMessage("UNC Station file saved to " & objUnc.PmGenConfigXmlDestinationFullPath, SwMessageType.SwmInformation)
				If strError <> "" Then GoTo ConvertProjectErrorExit

				If fCreateBackupsDeleteAfterExport Then
					strError = VeltaLiaNiagaraXmlFile.File.CleanXmlFile(objUnc.PmGenConfigXmlDestinationFullPath, "")
					If Not strError = "" Then GoTo ConvertProjectErrorExit
				End If

				'Copy the config.xml file back to where it came from for now
				Call SwFile.FileCopy(objUnc.PmGenConfigXmlDestinationFullPath, objUnc.FileManager.GetNodeManagedFile("config.xml", True), True)

			Next

			Call StatusMessageEnd(objMarkers)

			'Save ES XML document to destination Graphical Station directory
			If PmcParams.ProjectType = Aldenor.Qt.Node.Containers.VeltaLiaPmcProjectType.Full AndAlso PmcParams.Es IsNot Nothing Then

				Call StatusMessageStart("Saving ES station", objMarkers)
				Dim objEs As VeltaLiaNiagaraDeviceNode = PmcParams.Es

				' In a Full project without a separate ES device, the ES is the last UNC, so its
				' document is saved once in the UNC loop above and again here.
				strError = SwXml.Save(objEs.StationManager.XmlDocument, objEs.PmGenConfigXmlDestinationFullPath)
				objMessages.AddMessage("ES File saved to " & objEs.PmGenConfigXmlDestinationFullPath, SwMessageType.SwmInformation)
				If strError <> "" Then
					GoTo ConvertProjectErrorExit
				End If
				Call StatusMessageEnd(objMarkers)

				If fCreateBackupsDeleteAfterExport Then
					strError = VeltaLiaNiagaraXmlFile.File.CleanXmlFile(objEs.PmGenConfigXmlDestinationFullPath, "")
					If Not strError = "" Then GoTo ConvertProjectErrorExit
				End If

				'Copy the config.xml file back to where it came from for now
				Call SwFile.FileCopy(objEs.PmGenConfigXmlDestinationFullPath, objEs.FileManager.GetNodeManagedFile("config.xml", True), True)
			End If

			'Update the block database with the symbol being pointed to
			If chkSaveAsdBlockDatabases.Checked Then

				For Each objGcm As VeltaLiaGcmDeviceNode In PmcParams.Gcms
					Call StatusMessageStart("Saving Compiler generated data to Block database for GCM '" & objGcm.DeviceName & "'", objMarkers)
					' Each GCM's database is saved in turn, and the first failure stops the
					' remaining ones.
					strError = objGcm.SavePmGenFieldsToBlockDatabase(pbStatus)
					Call StatusMessageEnd(objMarkers)
					If strError <> String.Empty Then GoTo ConvertProjectErrorExit
				Next

			End If

			'Generate the SetpointReport
			If fGenerateSetpointReport Then
				Call StatusMessageStart("Generating Setpoint Report", objMarkers)
				' The report is written into the managed files of the form's node, not into any
				' station folder.
				Dim strReportFullPath As String = objQtNode.GetManagedFileFullPath("Setpoints Generated Report.xls", True)
				PmcParams.Setpoints.GenerateSetpointReport(True, strReportFullPath, 0, Nothing)
				Call StatusMessageEnd(objMarkers)
			End If

			'Generate the Signal Lcm Point Report
			If chkGenerateSignalLcmPointReport.Checked AndAlso PmcParams.Signal IsNot Nothing Then
				Call StatusMessageStart("Generating Signal LCM Point Report", objMarkers)
				Dim strReportFullPath As String = PmcParams.Signal.GetManagedFileFullPath("Signal LCM Points Report.xls", True)
				' Uses the LCM points collected in PmcParams.SignalLcmPoints during the earlier
				' Signal stages.
				VeltaLiaCompilerAsdGcmToUnc.Signal.GenerateSignalLcmPointReport(PmcParams.SignalLcmPoints, True, strReportFullPath, pbStatus)
				Call StatusMessageEnd(objMarkers)
			End If

		End If

' Reached both by falling through after a normal run and by every GoTo on failure, so the cleanup
' below always runs.
ConvertProjectErrorExit:

		'============================================================================================================================

		'Send the status to the processing output window, include the markers, too
		Call StatusMessageEnd(Nothing)
		SwForm.HourglassOff(Me)

		' Example: if PrepareNiagaraDevice fails while objMessages holds no errors, this adds one
		' error, so the box below reports one error.
		If strError <> "" Then objMessages.Add(New SwMessage(strError, SwMessageType.SwmError))

		If objMessages.ErrorCount > 0 Then
			MessageBox.Show("There " & SwString.StrWasWere(objMessages.ErrorCount) & " " & SwString.StrPlural("error", objMessages.ErrorCount) & " during the conversion." & vbCrLf & vbCrLf & "Refer to the output log for more information.", VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
		End If

		' Both logs are shown on success as well as on failure, including any warnings gathered
		' along the way.
		txtMessages.Text = objMessages.GetMessageLog(True)
		txtMarkers.Text = objMarkers.GetMessageLog(True)
	End Sub

	'======================================================================================================================================================

	Private Function ZipUpStationFilesFolder(ByVal paramsConvert As ConvertProjectParameters, ByVal qtNiagara As VeltaLiaNiagaraDeviceNode, ByVal ml As SwMessageCollection) As String
		Dim listEms As ArrayList
		Dim strError As String = String.Empty
		Dim strStationFilesFolderName As String = paramsConvert.Template.EsStationFilesFolderName
		' The files folder sits inside the station folder, and the zip is named after that folder
		' with a .zip extension and stored among the node's managed files.
		Dim strStationFilesFolderAbsolutePath As String = SwFile.FileSpecWithTrailingSlash(qtNiagara.PmGenStationFolderAbsolutePath) & strStationFilesFolderName
		Dim strZipFileName As String = qtNiagara.FileManager.GetNodeManagedFile(strStationFilesFolderName & ".zip", True)
		Dim objZip As New SwZipFile()

		strError = objZip.ZipCreate(strZipFileName)
		' If the zip cannot be created, the routine returns at once and no message is logged.
		If strError <> String.Empty Then Return strError
		listEms = New ArrayList()
		strError = objZip.ZipAddDirectory(strStationFilesFolderAbsolutePath, "*.*", True, listEms)
		' The zip is closed whether or not adding the directory succeeded, before the result is
		' returned.
		objZip.Close()

		' This message is logged whatever ZipAddDirectory returned, and its result is passed
		' back.
		ml.AddMessage("Compressed station files for '" & qtNiagara.DeviceName & "' into '" & SwFile.FileSpecFileName(strZipFileName) & "'", SwMessageType.SwmInformation)

		Return strError
	End Function

	''' <summary>
	''' Each device's control is taken off the panel and disposed, and the reference is set to
	''' Nothing so a later rebuild must create new controls.
	''' </summary>
	Private Sub FlowchartClear()
		For Each qtDevice As VeltaLiaDeviceNode In FlowchartSourceDeviceList
			pnlFlowchart.Controls.Remove(qtDevice.PmGenFormControl)
			If qtDevice.PmGenFormControl IsNot Nothing Then
				qtDevice.PmGenFormControl.Dispose()
				qtDevice.PmGenFormControl = Nothing
			End If
		Next
		' The list is replaced with a new instance rather than cleared, so no removed device stays
		' reachable through it.
		FlowchartSourceDeviceList = New VeltaLiaDeviceList

		For Each qtDevice As VeltaLiaDeviceNode In FlowchartDestDeviceList
			pnlFlowchart.Controls.Remove(qtDevice.PmGenFormControl)
			If qtDevice.PmGenFormControl IsNot Nothing Then
				qtDevice.PmGenFormControl.Dispose()
				qtDevice.PmGenFormControl = Nothing
			End If
			qtDevice.PmGenFormControl = Nothing
		Next
		FlowchartDestDeviceList = New VeltaLiaDeviceList

		' Links are cleared last, after both device lists have been reset.
		FlowchartClearLinks()
	End Sub

	Private Sub FlowchartClearLinks()
		For Each objLink As FlowchartLink In FlowchartLinks
			' Each arrow's shapes are deleted before the list is emptied, because once the list is
			' cleared those arrows can no longer be reached from here.
			objLink.Arrow.DeleteShapes()
		Next
		FlowchartLinks.Clear()

		' Called after the link list is empty, so the source devices are updated to reflect that
		' no links remain.
		FlowchartUpdateLinksInSourceDevices()

		'Repaint the screen
		Me.Refresh()
	End Sub

End Class

End Namespace
