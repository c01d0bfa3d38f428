' Builds Niagara station content for a GCM's ASD blocks and writes an Excel input sheet listing
' the GCM's calendar blocks. BuildGcmAsdLogicInUncStation drives the build in a fixed order: it
' loads the GCM, flags SIM input attributes that setpoints override, collects the page root
' blocks, optionally generates LCM, SGRP2 and disable-OSS objects, then handles one page root at a
' time before linking attributes over everything generated. The per-page work goes through the
' device helpers here or through the container and page logic helpers, all sharing one
' BuildGcmAsdLogicInUncStationParameters object. Its Unc is reassigned for each page, so every
' helper works in the station chosen for the page currently being handled. Results are recorded on
' each block as PmGen report codes and notes, and messages collect in a single
' SwMessageCollection.
Imports Microsoft.VisualBasic
Imports System
Imports System.Xml
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Aldenor.Lon
Imports Aldenor.Lon.Xif
Imports Aldenor.Office.SwVisio
Imports Aldenor.Types

Imports Aldenor.Windows.Forms
Imports Aldenor.Office.SwExcel
Imports Aldenor.Office.SwExcel.ManualReports
Imports Aldenor.Xml

Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Setpoints
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Asd.AsdPoints
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile
Imports Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile.Container
Imports Aldenor.Qt.Node.Devices.Lon
Imports Aldenor.Qt.Compiler.Common
Imports Aldenor.Qt.Compiler.VeltaLiaCompilerReportCodes

Namespace Compiler
Partial Public Class VeltaLiaCompilerAsdGcmToUnc

#Region " GENERATE GCM Calendars INPUT SHEET: GenerateGcmCalendarsInputSheet "

	''' <summary>
	''' Returns an error text, or an empty string on success. An empty string is also returned when
	''' the sheet was already done, and then boolInputSheetGenerated stays False. The flag becomes
	''' True only after the rows are written and the post-generation step succeeds.
	''' </summary>
	Public Shared Function GenerateGcmCalendarsInputSheet(ByVal qtGcm As VeltaLiaGcmDeviceNode, ByVal strFileName As String, ByVal boolOverwriteExisting As Boolean, _
	 ByRef boolInputSheetGenerated As Boolean) As String

		Dim boolSheetWasPreviouslyDone As Boolean
		Dim strResultError As String = String.Empty
		Dim inputSheet As VeltaLiaCompilerInputSheet
		Dim excelWorkbook As Excel.Workbook
		Dim excelWorksheet As Excel.Worksheet
		Dim intRowReport As Integer
		Dim intDisplayRow As Integer

		boolInputSheetGenerated = False

		' The nine column definitions are in the same order as the nine values written for each
		' row below, so adding or moving a column means changing both lists together.
		Dim columnDefinitionsCalendar As New ColumnDefinitionList
		columnDefinitionsCalendar.Add(New ColumnDefinition("CalendarName", "L", -1, 35, True))
		columnDefinitionsCalendar.Add(New ColumnDefinition("Generate", "C", -1, 35, True))
		columnDefinitionsCalendar.Add(New ColumnDefinition("CalendarType", "C", -1, -1, False))
		columnDefinitionsCalendar.Add(New ColumnDefinition("DisplayName", "C", -1, 35, True))
		columnDefinitionsCalendar.Add(New ColumnDefinition("UncDisplayOrder", "C", -1, 35, True))
		columnDefinitionsCalendar.Add(New ColumnDefinition("EsDisplayOrder", "C", -1, 35, True))
		columnDefinitionsCalendar.Add(New ColumnDefinition("GcmName", "C", -1, -1, False))
		columnDefinitionsCalendar.Add(New ColumnDefinition("GcmBlockType", "C", -1, -1, False))
		columnDefinitionsCalendar.Add(New ColumnDefinition("GcmBlockName", "C", -1, -1, False))
		inputSheet = New VeltaLiaCompilerInputSheet

		excelWorksheet = inputSheet.PreGenerateInputSheet(qtGcm, strFileName, columnDefinitionsCalendar, boolOverwriteExisting, boolSheetWasPreviouslyDone, strResultError)
		If strResultError <> String.Empty Then
			Return strResultError
		End If
		' A sheet that was already generated is left alone, and nothing is written into it.
		If boolSheetWasPreviouslyDone Then
			Return String.Empty
		End If

		excelWorkbook = Aldenor.Office.SwExcel.Worksheet.GetWorksheetParent(excelWorksheet)
		qtGcm.BlockManager().EnsureAllIsLoaded()
		' intRowReport is incremented before each write, so the first data row is 2. With no
		' matching blocks it stays 1 and is still passed to PostGenerateInputSheet as the last
		' row.
		intRowReport = 1
		intDisplayRow = 0

		' Each block returned by FindHoliBlocks produces exactly one sheet row.
		For Each pageRootBlock As VeltaLiaAsdBlockNode In qtGcm.BlockManager().BlockList.FindHoliBlocks()
			intDisplayRow += 1
			intRowReport += 1

			' The block name is written as a ="name" formula so Excel keeps it as text; for
			' example, a name 007 shows as 007, not 7. Generate gets "X" only when the block has a
			' graph page root block. Both display-order columns get the running count, so the
			' third block gets 3 in each.
			Dim strReportCalendar() As String = _
			 {VeltaLiaNiagaraXmlFile.Node.CleanNodeName(pageRootBlock.BlockType.Value & "_" & pageRootBlock.BlockName.Value, "X_"), _
			 SwString.IIf(pageRootBlock.GraphPageRootBlock IsNot Nothing, "X", ""), "GCM", "=""" & pageRootBlock.BlockName.Value & """", intDisplayRow.ToString, _
			 intDisplayRow.ToString, qtGcm.GcmName, pageRootBlock.BlockType.Value, "=""" & pageRootBlock.BlockName.Value & """"}
			Aldenor.Office.SwExcel.Cell.SetCellRowValues(excelWorksheet, intRowReport, 1, strReportCalendar)
		Next

		' The sheet name "Calendars" and the last written row are handed to the post-generation
		' step.
		strResultError = inputSheet.PostGenerateInputSheet("Calendars", intRowReport)
		If strResultError <> String.Empty Then
			Return strResultError
		End If

		boolInputSheetGenerated = True
		Return strResultError

	End Function


#End Region

#Region " BUILD GCM ASD LOGIC IN UNC STATION: GenerateGcmAsdStationBlocks "

	''' <summary>
	''' Returns every message from the build. The function stops early when loading or page
	''' collection reports errors, or when LCM generation returns a result text; that text is then
	''' reported as a warning at ExitFunction.
	''' </summary>
	Public Shared Function BuildGcmAsdLogicInUncStation(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal gcm As VeltaLiaGcmDeviceNode, ByVal intFlags As BuildGcmAsdLogicInUncStationFlags, _
	 ByVal pbStatus As ProgressBar) As SwMessageCollection

		Dim strResult As String = String.Empty
		Dim gen As BuildGcmAsdLogicInUncStationParameters
		Dim returnList As SwMessageCollection
		Dim messages As SwMessageCollection
		Dim listBlocksGenerated As VeltaLiaAsdBlockList
		Dim listPageBlocks As VeltaLiaAsdBlockList
		Dim listPageBlockMapped As VeltaLiaAsdBlockList
		Dim blockLayoutMessages As SwMessageCollection
		Dim qtUnc As VeltaLiaNiagaraDeviceNode
		Dim qtUncOrKmc As VeltaLiaNiagaraDeviceNode

		returnList = New SwMessageCollection

		' If attempt to build page layout fails for some reason, no harm in continuing, but don't silently pass!

		If Not gcm.IsLoadedForCompiler Then
			' The compiler data is loaded only when it is not already loaded. Load messages are
			' kept, and any error in them ends the build before anything is generated.
			messages = gcm.LoadForCompiler()
			returnList.AddList(messages)
			If messages.ErrorCount() > 0 Then
				GoTo ExitFunction
			End If

		End If

		' Runs before any page is generated, so the SIM input attributes are already flagged when
		' the device and page helpers read them.
		UpdateSimBlockInputOverrideSetpointAttributes(pmcParams, gcm)

		' GetListOfPageRootBlocksToGenerate adds its messages to returnList. The check counts
		' every error in the list, not only the new ones.
		listPageBlocks = GetListOfPageRootBlocksToGenerate(pmcParams, gcm, intFlags, returnList)
		If returnList.ErrorCount() > 0 Then
			GoTo ExitFunction
		End If

		' Find or Create the One-And-Only UNC!!!! for GCM to Unc Compiler
		' ---------------------------------------------------------------

		listBlocksGenerated = New VeltaLiaAsdBlockList(VeltaLiaAsdBlockFormat.Gcm)

		' Set the basic compiler parameters

		gen = New BuildGcmAsdLogicInUncStationParameters
		gen.PmcParams = pmcParams
		gen.Gcm = gcm
		gen.MessageList = returnList
		gen.Flags = intFlags
		gen.GenerateLcmBlocks = False

		' This starting station is the GCM's single destination. When none is found, strResult
		' receives the reason, which the LCM branch below reports.
		gen.Unc = gcm.PmGenDesitnationSingleUnc(strResult)

		' The destination UNC should have already been determined in the Compiler "pre-compile-by-type" CheckGcmReferencesForCustomObjects.Execute()

		' Determine if we generate LCM blocks or not
		'	- Only generate LCM blocks if we have valid objects in the GCM for them to generate.
		'	- Need a destination UNC to generate LCM blocks in; should have found a unique one in CheckGcmReferencesForCustomObjects.Execute()

		If GcmHasLcmReferences(gcm) Then
			' A missing destination is logged as an error, but the build continues.
			' GenerateLcmBlocks stays False, so RLCM pages are skipped in the loop. strResult is
			' cleared so the same reason is not added again as a warning at exit.
			If gen.Unc Is Nothing Then

				returnList.AddMessage("Unable to generate LCM objects in " & gcm.GcmName & ": " & strResult, SwMessageType.Error1)
				strResult = String.Empty

			Else
				gen.GenerateLcmBlocks = True
				' A non-empty result skips every page and the attribute linking, and ExitFunction
				' reports it as a warning.
				strResult = GenerateLcmObjectsInUnc(gen)
				If strResult <> String.Empty Then
					GoTo ExitFunction
				End If

			End If

		End If

		strResult = String.Empty
		GenerateSgrp2Blocks(gen, listBlocksGenerated)
		If strResult <> String.Empty Then
			GoTo ExitFunction
		End If

		' The disable-OSS object is generated only when a PMC container exists and its
		' PmcOssGenerateTrueOss value is set.
		If gen.PmcParams.PmcContainer IsNot Nothing AndAlso gen.PmcParams.PmcContainer.PmcOssGenerateTrueOss.Value Then
			GenerateDisableOssBO(gen)
		End If

		' The bar is sized to the page count and advanced once per page, including pages that are
		' skipped.
		SwProgressBar.Reset(pbStatus, listPageBlocks.Count)

		For Each pageBlock As VeltaLiaAsdBlockNode In listPageBlocks

			SwProgressBar.IncrementValue(pbStatus)

			' Device pages are dispatched by what the block is attached to: an ASD device, a LON
			' device, or neither for a SIM block. GetListOfPageRootBlocksToGenerate keeps SIM
			' blocks in the list even when no device is found for them.
			If pageBlock.IsDeviceBlock Then

				' When the GenerateDevices flag is clear, Continue For also skips the page logic
				' and layout, so none of a device page is generated.
				If (gen.Flags And BuildGcmAsdLogicInUncStationFlags.GenerateDevices) = 0 Then
					pageBlock.PmGenBlockReportCode = AsdBlockReportCode.ReviewNotGeneratingBlockByRequest
					pageBlock.PmGenBlockReportNote = "Not generating ANY devices from the GCM by request"
					Continue For
				End If

				If pageBlock.QtAsdDevice IsNot Nothing Then

					' Each ASD device supplies its own destination station, and gen.Unc is
					' switched to it so the page logic below lands in that station.
					qtUncOrKmc = pageBlock.QtAsdDevice.PmGenGenerateInUncDevice
					If qtUncOrKmc Is Nothing Then

						pageBlock.PmGenBlockReportCode = AsdBlockReportCode.ErrorDataNotFound
						pageBlock.PmGenBlockReportNote = "Unable to determine destination UNC for '" & pageBlock.BlockTypeAndName() & "'"
						Continue For
					End If

					Dim AsdDevice As VeltaLiaAsdDeviceNode = pageBlock.QtAsdDevice

					qtUnc = qtUncOrKmc
					gen.Unc = qtUnc
					GenerateAsdDeviceBlocks(gen, pmcParams, pageBlock, qtUnc, listBlocksGenerated)

				ElseIf pageBlock.QtLonDevice IsNot Nothing Then

					' LON devices always go to the GCM's single destination station. When it
					' cannot be found, the lookup's reason is added to the block note.
					qtUncOrKmc = gen.Gcm.PmGenDesitnationSingleUnc(strResult)
					If qtUncOrKmc Is Nothing Then
						pageBlock.PmGenBlockReportCode = AsdBlockReportCode.ErrorDataNotFound
						pageBlock.PmGenBlockReportNote = "Unable to determine destination UNC for '" & pageBlock.BlockTypeAndName() & "': " & strResult
						Continue For
					End If

					qtUnc = qtUncOrKmc
					gen.Unc = qtUnc
					GenerateSimLonDevice(pageBlock, qtUnc, listBlocksGenerated)

				ElseIf pageBlock.BlockType.Value = "SIM" Then

					' This might not be the best place to code for this, but it's a start.
					' Overriding the sim block just by name.

					gen.Unc = gcm.PmGenDestinationUncs(0)
					' A SIM block with no device is marked generated in the first destination UNC
					' before its page root container is created there.
					listBlocksGenerated.Add(pageBlock)
					pageBlock.PmGenWasGenerated = True
					pageBlock.PmGenStation = gen.Unc
					GenerateNonDevicePageRootContainer(pmcParams, pageBlock, gen.Unc, gen, listBlocksGenerated)

				End If

			ElseIf pageBlock.BlockType.Value = "RLCM" Then

				' Without LCM generation, the jump to ContinueFor skips the page logic and layout
				' for this RLCM page as well.
				If Not gen.GenerateLcmBlocks Then
					GoTo ContinueFor
				End If

				' RLCM pages use the single destination station. RNET, POLL and SGRP2 pages below
				' use the first entry of the destination list.
				gen.Unc = gcm.PmGenDesitnationSingleUnc(strResult)
				GenerateNonDevicePageRootContainer(pmcParams, pageBlock, gen.Unc, gen, listBlocksGenerated)

			ElseIf pageBlock.BlockType.Value = "RNET" Then

				gen.Unc = gcm.PmGenDestinationUncs(0)
				GenerateNonDevicePageRootContainer(pmcParams, pageBlock, gen.Unc, gen, listBlocksGenerated)

			ElseIf pageBlock.BlockType.Value = "POLL" Then

				gen.Unc = gcm.PmGenDestinationUncs(0)
				GenerateNonDevicePageRootContainer(pmcParams, pageBlock, gen.Unc, gen, listBlocksGenerated)

			ElseIf pageBlock.BlockType.Value = "SGRP2" Then

				gen.Unc = gcm.PmGenDestinationUncs(0)
				GenerateNonDevicePageRootContainer(pmcParams, pageBlock, gen.Unc, gen, listBlocksGenerated)

			End If

			' Layout the rest of the Page Root - Niagara Wires
			' ------------------------------------------------

			listPageBlockMapped = gcm.AsdBlockList.GetBlocksWithPageRoot(pageBlock, True)
			' The page's mapped blocks are generated with gen.Unc as set by the branch above.
			GeneratePageLogicBlocks(pmcParams, gcm, pageBlock, gen, listPageBlockMapped, listBlocksGenerated)

			' Layout messages are grouped under one Info heading per page and nested one level
			' below it.
			blockLayoutMessages = LayoutAsdNiagaraPage(listPageBlockMapped, pageBlock)
			If blockLayoutMessages.Count > 0 Then
				returnList.AddMessage("Laying out Asd Logic Page", SwMessageType.Info)
				returnList.AddList(blockLayoutMessages, 1)
			End If

ContinueFor:

		Next

		' Runs once over the blocks generated from all pages, not once per page.
		LinkBlockAttributes(pmcParams, gcm, listBlocksGenerated)

ExitFunction:

		' A non-empty strResult becomes a single warning message, whether it came from LCM
		' generation or is left over from a destination lookup.
		If strResult <> "" Then
			returnList.Add(New SwMessage(strResult, SwMessageType.Warning))
		End If

		Return returnList

	End Function

#End Region

#Region " UpdateSimBlockInputOverrideSetpointAttributes helper "

	''' <summary>
	''' Only setpoints of type GcmInputOverride that name this GCM and a SIM block are used. A
	''' setpoint whose attribute is not found in the block list is ignored without a message.
	''' </summary>
	Public Shared Sub UpdateSimBlockInputOverrideSetpointAttributes(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal gcm As VeltaLiaGcmDeviceNode)
		For Each setpoint As VeltaLiaSetpointNode In pmcParams.Setpoints
			If setpoint.SetpointType.Value = VeltaLiaSetpointType.GcmInputOverride AndAlso setpoint.GcmName = gcm.GcmName _
			 AndAlso setpoint.GcmBlockType.Value = "SIM" Then

				Dim SimBlockInputAttribute As VeltaLiaAsdBlockAttributeNode = gcm.AsdBlockList.FindAttributeByName(setpoint.GcmBlockType.Value, setpoint.GcmBlockName.Value, setpoint.GcmAttributeName.Value)

				If SimBlockInputAttribute IsNot Nothing Then
					SimBlockInputAttribute.PmGenIsInputLinkedToSetpoint = True
				End If
			End If
		Next
	End Sub
#End Region

#Region " GetListOfPageRootBlocksToGenerate helper "

	''' <summary>
	''' Device blocks come first, in device-list order, followed by the container page roots. Except
	''' for missing devices, rejected blocks get a report code and note instead of a message.
	''' </summary>
	Public Shared Function GetListOfPageRootBlocksToGenerate(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal gcm As VeltaLiaGcmDeviceNode, _
	 ByVal intFlags As BuildGcmAsdLogicInUncStationFlags, ByVal ml As SwMessageCollection) As VeltaLiaAsdBlockList

		Dim strResult As String = String.Empty

		Dim listPageBlocks As VeltaLiaAsdBlockList
		listPageBlocks = New VeltaLiaAsdBlockList(VeltaLiaAsdBlockFormat.Gcm)

		For Each blockDevice As VeltaLiaAsdBlockNode In gcm.AsdBlockList.GetDeviceBlocks

			Dim gcmSupersedeActionEntry As PmToBeMoved.Supersedes.SupersedesTableEntry = _
			 pmcParams.SupersedeTables.FindByGcmBlock(gcm.GcmName, blockDevice, "*")

			If gcmSupersedeActionEntry IsNot Nothing Then
				' Ignore Block is rejected for device blocks. Omit Device Page and unknown actions drop
				' the page. Omit Device Logic keeps the page and only flags the logic to be
				' omitted.
				Select Case gcmSupersedeActionEntry.Action()
					Case PmToBeMoved.Supersedes.SupersedeAction.IgnoreBlock
						blockDevice.PmGenBlockReportCode = AsdBlockReportCode.ErrorSupersedeActionUnexpected
						blockDevice.PmGenBlockReportNote = "'Ignore Block' Supersede Action not allowed for Device Blocks; use 'Omit Device Page' or 'Omit Device Logic' instead"
						Continue For
					Case PmToBeMoved.Supersedes.SupersedeAction.OmitDevicePage
						blockDevice.PmGenBlockReportCode = AsdBlockReportCode.ReviewNotGeneratingBlockByRequest
						blockDevice.PmGenBlockReportNote = "NOT generating entire Device Page based on Supersede Table (" & gcmSupersedeActionEntry.Note & ")"
						Continue For
					Case PmToBeMoved.Supersedes.SupersedeAction.OmitDeviceLogic
						' Omit Device Logic does not leave the loop, so the block still goes
						' through the device checks below and can keep its page.
						blockDevice.PmGenOmitDeviceLogic = True

					Case Else
						blockDevice.PmGenBlockReportCode = AsdBlockReportCode.ErrorSupersedeActionUnexpected
						blockDevice.PmGenBlockReportNote = "Unexpected Action Code for GCM Device Block: '" & gcmSupersedeActionEntry.ActionString & "' (" & gcmSupersedeActionEntry.Note & ")"
						Continue For
				End Select
			End If

			If blockDevice.QtAsdDevice Is Nothing AndAlso blockDevice.QtLonDevice Is Nothing Then

				blockDevice.PmGenBlockReportCode = AsdBlockReportCode.ErrorCannotFindDeviceObjectForDeviceBlock
				blockDevice.PmGenBlockReportNote = "Device for block '" & gcm.GcmName & ":" & blockDevice.BlockTypeAndName() & "' cannot be found in Network Tree"

				' A SIM block without a device is logged at Error1 level and is still added to the
				' list. Any other such block is logged as a warning and left out.
				If blockDevice.BlockType.Value = "SIM" Then
					ml.AddMessage("Device for block '" & gcm.GcmName & ":" & blockDevice.BlockTypeAndName() & "' cannot be found in Network Tree", SwMessageType.Error1, 1)
					listPageBlocks.Add(blockDevice)
				Else
					ml.AddMessage("Device for block '" & gcm.GcmName & ":" & blockDevice.BlockTypeAndName() & "' cannot be found in Network Tree", SwMessageType.Warning, 1)
				End If

			Else

				' A block is added only when its attached device is marked for generation. The ASD
				' device is checked before the LON device.
				If blockDevice.QtAsdDevice IsNot Nothing AndAlso blockDevice.QtAsdDevice.PmGenGenerate Then
					listPageBlocks.Add(blockDevice)
				ElseIf blockDevice.QtLonDevice IsNot Nothing AndAlso blockDevice.QtLonDevice.PmGenGenerate Then
					listPageBlocks.Add(blockDevice)
				End If

			End If

		Next

		' Only the RLCM, RNET, SGRP2 and POLL blocks that are page roots are added. They come
		' after all device blocks, so they are handled later in the loop.
		For Each containerBlock As VeltaLiaAsdBlockNode In gcm.AsdBlockList.FindByBlockTypes("RLCM", "RNET", "SGRP2", "POLL")
			If Not containerBlock.GraphIsPageRootBlock Then
				Continue For
			End If
			listPageBlocks.Add(containerBlock)
		Next

		Return listPageBlocks

	End Function

#End Region

#Region " GenerateAsdDeviceBlocks helper "

	''' <summary>
	''' Creates the device container in the station's ASD network for the device's service id, at
	''' the network cursor's current position. It then fills in the device's points and attributes
	''' and marks the block as generated.
	''' </summary>
	Public Shared Sub GenerateAsdDeviceBlocks(ByVal genParams As BuildGcmAsdLogicInUncStationParameters, ByVal pmcParams As VeltaLiaCompilerParameters, _
	 ByVal blockDevice As VeltaLiaAsdBlockNode, ByVal qtUnc As VeltaLiaNiagaraDeviceNode, ByVal listBlocksGenerated As VeltaLiaAsdBlockList)

		Dim cursorAsdDrop As SwCursor
		Dim qtAsdDevice As VeltaLiaAsdDeviceNode

		qtAsdDevice = blockDevice.QtAsdDevice
		Dim AsdServiceId As Integer = qtAsdDevice.PmGenAsdServiceId

		' The network for this service id is prepared before the cursor and XmlIbsAsdNetwork are
		' read for it.
		VeltaLiaNiagaraXmlFile.AsdDevices.PrepareAsdNetwork(qtUnc.StationManager, True, AsdServiceId)
		cursorAsdDrop = qtUnc.StationManager.AsdNetworkCursor(AsdServiceId)

		' Val reads leading digits only. For example, "12" gives 12, and text without leading
		' digits gives 0.
		Dim intAddress As Integer = CInt(Val(blockDevice.GetAttributeValue("ADDR")))
		' The device name is the GCM device name, then "_", then the ASD device's generated name.
		Dim strDeviceName As String = genParams.Gcm.DeviceName & "_" & blockDevice.QtAsdDevice.PmGenGenerateDeviceName
		Dim intAsdDeviceModificationId As Integer = 0
		Dim intAsdPointModificationId As Integer = 0

		blockDevice.PmGenXmlElement = VeltaLiaNiagaraXmlFile.AsdDevices.CreateAsdDeviceBlock(blockDevice.BlockType.Value, strDeviceName, _
		 qtUnc.StationManager.XmlIbsAsdNetwork(qtAsdDevice.PmGenAsdServiceId), cursorAsdDrop.XInt, cursorAsdDrop.YInt, _
		 intAddress, intAsdDeviceModificationId, intAsdPointModificationId)

		' On failure the block is not added to listBlocksGenerated and the cursor is not advanced,
		' so the next device takes this position.
		If blockDevice.PmGenXmlElement Is Nothing Then

			blockDevice.PmGenBlockReportCode = AsdBlockReportCode.SystemErrorMissingFunctionality
			blockDevice.PmGenBlockReportNote = "Unable to create Asd Device Container for '" & blockDevice.BlockTypeAndName

			GoTo ExitSub
		End If

		' The device container also serves as the page root container, so the page logic is placed
		' inside it.
		blockDevice.PmGenPageRootContainerXmlElement = blockDevice.PmGenXmlElement

		qtAsdDevice.PmGenUncDeviceXml = blockDevice.PmGenXmlElement
		' The recorded parent is the ASD network element that holds the new container.
		qtAsdDevice.PmGenUncDeviceParentSwid = VeltaLiaNiagaraXmlFile.Node.GetSwid(qtUnc.StationManager.XmlIbsAsdNetwork(qtAsdDevice.PmGenAsdServiceId))

		' Default input values are set before the template point list is taken and before the
		' attribute PmGen properties are filled in.
		SetDeviceDefaultInputValues(pmcParams, blockDevice, genParams.Gcm)
		qtAsdDevice.AsdPointList = pmcParams.GcmBlockAttributeTable.GetTemplateAsdPointList(qtAsdDevice)

		FillInAttributePmGenProperties(pmcParams, blockDevice, genParams.Gcm)
		listBlocksGenerated.Add(blockDevice)

		blockDevice.PmGenWasGenerated = True
		blockDevice.PmGenStation = qtUnc
		blockDevice.PmGenBlockReportCode = AsdBlockReportCode.NormalBlockGenerated
		blockDevice.PmGenBlockReportNote = "Block generated at " & blockDevice.PmGenSwid

		qtAsdDevice.PmGenReportNote = "Created Asd Device Container for GCM block " & genParams.Gcm.GcmName & ":" & blockDevice.BlockTypeAndName() _
		 & " with Address " & intAddress

		qtAsdDevice.PmGenReportNoteList.Add(qtAsdDevice.PmGenReportNote)
		qtAsdDevice.PmGenReportCode = DeviceReportCode.NormalGeneratedAsdFromGcm

		' The cursor is advanced only after a successful creation.
		cursorAsdDrop.MoveNext()

ExitSub:

		Return

	End Sub
#End Region

#Region " GenerateSimLonDevice helper "

	''' <summary>
	''' Makes sure the LonWorks service and trunk exist, then creates a container under the channel
	''' that matches the shadow template's parent, or under the trunk. The template is copied into
	''' that container, renamed, and the SIM attributes are mapped onto the copy.
	''' </summary>
	Public Shared Sub GenerateSimLonDevice(ByVal blockDevice As VeltaLiaAsdBlockNode, ByVal qtUnc As VeltaLiaNiagaraDeviceNode, ByVal listBlocksGenerated As VeltaLiaAsdBlockList)

		Dim cursorLon As SwCursor
		Dim qtLonDevice As VeltaLiaLonDeviceNode

		qtLonDevice = blockDevice.QtLonDevice
		VeltaLiaNiagaraXmlFile.Lon.FindOrCreateLonWorksService(qtUnc.StationManager.XmlStation)
		Dim lonTrunk As XmlElement = VeltaLiaNiagaraXmlFile.Lon.FindOrCreateLonTrunk(qtUnc.StationManager.XmlStation)

		Dim lonParentChannel As XmlElement = lonTrunk
		' A channel is used only when the template's parent is a LonChannel and a channel with the
		' same name exists in the station. Otherwise the trunk is used.
		If qtLonDevice.PmGenLonShadowObjectTemplateXml IsNot Nothing Then
			Dim lonParentBeforeCopy As XmlElement = SwXml.ParentElement(qtLonDevice.PmGenLonShadowObjectTemplateXml)
			If VeltaLiaNiagaraXmlFile.Node.GetClass(lonParentBeforeCopy) = "tridiumx.lonworks.containers.LonChannel" Then
				Dim lonParentChannelName As String = VeltaLiaNiagaraXmlFile.Node.GetName(lonParentBeforeCopy)
				For Each lcrChannel As XmlElement In qtUnc.StationManager.XmlLonChannelsAndRouters
					If VeltaLiaNiagaraXmlFile.Node.GetName(lcrChannel) = lonParentChannelName Then
						lonParentChannel = lcrChannel
						Exit For
					End If
				Next
			End If
		End If

		' Cursors are kept per parent container, so each channel places its devices separately.
		cursorLon = qtUnc.StationManager.ParentContainerCursors.GetCursor(lonParentChannel)

		Dim lonContainerParams As New VeltaLiaNiagaraXmlFile.Container.ContainerNodeParams _
		 (VeltaLiaNiagaraXmlFile.Node.CleanNodeName(qtLonDevice.DeviceName, "X_"), cursorLon.XInt, cursorLon.YInt, 1500, 1500)
		' The container is created, and the cursor advanced, before the template is checked. A
		' missing template or a failed copy therefore still leaves an empty container in place.
		Dim lonContainerXmlElement As XmlElement = CreateContainerNode(lonParentChannel, lonContainerParams)

		Dim lonShadowObjectCopy As XmlElement
		Dim errorNote As String = String.Empty

		cursorLon.MoveNext()

		' Without a template, only the error is recorded, and the block is not added to
		' listBlocksGenerated.
		If qtLonDevice.PmGenLonShadowObjectTemplateXml Is Nothing Then
			blockDevice.PmGenBlockReportCode = AsdBlockReportCode.ErrorCannotFindDeviceObjectForDeviceBlock
			blockDevice.PmGenBlockReportNote = "The existing LON shadow object was not found in the learned station for device '" &
			 blockDevice.QtLonDevice.DeviceName & "' (" & blockDevice.BlockTypeAndName & ")'"

		Else

			lonShadowObjectCopy = VeltaLiaNiagaraXmlFile.Node.CopyNodeToStation(lonContainerXmlElement, qtLonDevice.PmGenLonShadowObjectTemplateXml, True, errorNote)
			If lonShadowObjectCopy Is Nothing Then
				blockDevice.PmGenBlockReportCode = AsdBlockReportCode.ErrorCannotCreateContainer
				blockDevice.PmGenBlockReportNote = "Unable to copy Lon shadow object for '" & blockDevice.BlockTypeAndName & "': " & errorNote
			Else

				' The copy gets the same cleaned device name as its container.
				SwXml.SetAttributeValue(lonShadowObjectCopy, "name", VeltaLiaNiagaraXmlFile.Node.CleanNodeName(qtLonDevice.DeviceName, "X_"), False)

				' A mapping error leaves the container and the copy in place, but the block is not
				' marked as generated.
				errorNote = VeltaLiaCompilerAsdGcmToUnc.Lon.MapLonSimAttributesToShadowSnvts(blockDevice, qtLonDevice, lonShadowObjectCopy, qtUnc)
				If errorNote <> String.Empty Then
					blockDevice.PmGenBlockReportCode = AsdBlockReportCode.ErrorLonProfileNotSpecified
					blockDevice.PmGenBlockReportNote = errorNote
					GoTo ExitSub
				End If

				blockDevice.PmGenXmlElement = lonContainerXmlElement
				blockDevice.PmGenLonShadowObject = lonShadowObjectCopy
				blockDevice.PmGenPageRootContainerXmlElement = lonContainerXmlElement

				qtLonDevice.PmGenUncDeviceXml = blockDevice.PmGenXmlElement
				' The parent swid is derived from the container's own swid. The ASD helper instead
				' reads it from the network element.
				qtLonDevice.PmGenUncDeviceParentSwid = VeltaLiaNiagaraXmlFile.Swid.GetParentSwid(VeltaLiaNiagaraXmlFile.Node.GetSwid(blockDevice.PmGenXmlElement))

				listBlocksGenerated.Add(blockDevice)

				blockDevice.PmGenWasGenerated = True
				blockDevice.PmGenStation = qtUnc
				blockDevice.PmGenBlockReportCode = AsdBlockReportCode.NormalBlockGenerated
				blockDevice.PmGenBlockReportNote = "SIM Block generated as Lon Shadow object at " & VeltaLiaNiagaraXmlFile.Node.GetSwid(lonShadowObjectCopy)
			End If

		End If

ExitSub:

		Return

	End Sub
#End Region

End Class
End Namespace
