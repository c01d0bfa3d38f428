Imports Aldenor.Data
Imports Aldenor.Drawing
Imports Aldenor.IO
Imports Aldenor.Office.SwExcel
Imports Aldenor.Office.SwExcel.ManualReports
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Devices.Signal
Imports Aldenor.Qt.Node.Screens
Imports Aldenor.Qt.Node.Setpoints
Imports Aldenor.Qt.Types
Imports Aldenor.Types
Imports Aldenor.Windows.Forms
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml

Imports Excel = Microsoft.Office.Interop.Excel

Namespace Compiler
Partial Public Class VeltaLiaCompilerAsdGcmToUnc
	Partial Public Class Signal

		Public Shared Function GenerateSignalLcmPointReport(ByVal listLcmPoints As SignalLcmPointInfoList, ByVal boolMakeVisible As Boolean, ByVal strSaveAsExcelFileName As String, ByVal pbStatus As ProgressBar) As String
			Dim strFile As String = String.Empty

			If pbStatus IsNot Nothing Then
				pbStatus.Value = 0
				pbStatus.Maximum = listLcmPoints.Count
			End If

			Dim cols As New Office.SwExcel.ManualReports.ColumnDefinitionList()
			cols.AddColumn("IsValid", "C", -1)
			cols.AddColumn("PointDescriptor", "L", -1)
			cols.AddColumn("PanelAddress", "C", -1)
			cols.AddColumn("GcmName", "C", -1)
			cols.AddColumn("LcmNumber", "C", -1)
			cols.AddColumn("AttributeType", "C", -1)
			cols.AddColumn("BlockType", "C", -1)
			cols.AddColumn("BlockName", "C", -1)
			cols.AddColumn("AttributeName", "C", -1)
			cols.AddColumn("CreateLog", "C", -1)
			cols.AddColumn("PollType", "C", -1)
			cols.AddColumn("Swid", "L", -1)
			cols.AddColumn("Exception", "L", -1)
			cols.SetColumnNumbers(1)

			Dim sb As New StringBuilder
			Dim values(cols.Count) As String
			CsvEmitHeadings(sb, cols)

			Dim intCounter As Integer = 1
			For Each lcmPoint As SignalLcmPointInfo In listLcmPoints
				SwProgressBar.IncrementValue(pbStatus)
				intCounter += 1
				Dim strGcmName As String = String.Empty
				If lcmPoint.Gcm IsNot Nothing Then
					strGcmName = lcmPoint.Gcm.GcmName
				End If

				Dim strType As String = String.Empty
				If lcmPoint.AttributeTableEntry IsNot Nothing Then
					strType = lcmPoint.AttributeTableEntry.AttributeType()
				End If

				Dim strSwid As String = String.Empty
				If lcmPoint.XmlLcmBlock IsNot Nothing Then
					strSwid = VeltaLiaNiagaraXmlFile.Node.GetSwid(lcmPoint.XmlLcmBlock)
				End If

				Dim strValues(13) As String
				strValues(0) = String.Empty
				strValues(1) = SwString.IIf(lcmPoint.IsValid, "X", "")
				strValues(2) = lcmPoint.PointInfo.PointDescriptor
				strValues(3) = lcmPoint.PanelInfo.PanelAddress
				strValues(4) = strGcmName
				strValues(5) = lcmPoint.LcmNumber.ToString()
				strValues(6) = strType
				strValues(7) = lcmPoint.PointInfo.PointType
				strValues(8) = lcmPoint.PointInfo.PointPhysicalName
				strValues(9) = lcmPoint.PointInfo.PointAttribute
				strValues(10) = SwString.IIf(lcmPoint.CreateLog, "X", "")
				strValues(11) = lcmPoint.PollType.ToString()
				strValues(12) = strSwid
				strValues(13) = lcmPoint.Exception
				CsvEmitRow(sb, cols, strValues)
			Next

			Dim app As Excel.Workbook = Office.SwExcel.Application.OpenCsvFromString(sb.ToString(), SwFile.ApplicationPathWithTrailingSlash() + "Temp\Signal Block Report.csv", strFile)
			Dim ws As Excel.Worksheet = Workbook.GetActiveWorksheet(app)

			If ws IsNot Nothing Then
				CsvBoldHeadingRow(ws, 1, True)
				SetColumnFormats(ws, cols, False, -1)
				SetPageSetup(ws, Excel.XlPageOrientation.xlLandscape)

				If boolMakeVisible Then
					ws.Application.Visible = True
				End If

				If strSaveAsExcelFileName <> String.Empty Then
					strFile = Workbook.SaveAs(app, strSaveAsExcelFileName, True, Excel.XlFileFormat.xlWorkbookNormal)

					If strFile = String.Empty Then
						If boolMakeVisible = False Then
							app.Application.DisplayAlerts = False
							Dim appSheet As Excel.Application = app.Application
							app.Close()
							Office.SwExcel.Application.ShutdownApplication(appSheet)
						End If
					End If
				End If
			End If

			Office.SwExcel.Application.KillAllDeadInstances()

			Return strFile
		End Function

		Public Shared Function GenerateSignalLcmPointList(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal qtSignal As VeltaLiaSignalSystemNode, ByRef strError As String) As SignalLcmPointInfoList
			Dim listPoints As New SignalLcmPointInfoList()
			Dim sigManager As VeltaLiaSignalSystemManager = qtSignal.SignalSystemManager
			Dim listProcessedBlocks As New List(Of String)
			Dim lookupGcmMonitor As SwLookupTable = qtSignal.SignalSystemManager.PmGenMonitorPointsLookupTable

			For Each qtScreen As VeltaLiaScreenNode In qtSignal.GetScreenContainer().GetChildScreens()
				' Just get the .ssf block attributes...
				qtScreen.SignalSystemNode = qtSignal
				strError = qtScreen.LoadSignalSsfFile(qtSignal.SourceScreenWidth.Value, 800)

				If strError <> String.Empty Then
					Exit For
				End If

				For Each lssfBlock As VeltaLiaSignalSsfBlock In qtScreen.SignalSsfFile.Blocks
					Dim boolIsValid As Boolean = False
					Dim strValidError As String = String.Empty
					Dim strGcmName As String = String.Empty
					Dim oEntry As PmCompilerAsdBlockAttributeTableEntry = Nothing

					If lssfBlock.BlockIsPoint = False Then
						Continue For
					End If

					' do stuff with the block
					Dim ptInfo As VeltaLiaSignalProjectTree.PointInfo = sigManager.ProjectTree.FindPointInfoByDescriptor(lssfBlock.PointDescriptor, strError)

					If ptInfo Is Nothing Then
						Continue For
					End If

					Dim panInfo As VeltaLiaSignalProjectTree.PanelInfo = ptInfo.GetPanelInfo(sigManager.ProjectTree)
					If panInfo Is Nothing Then
						Continue For
					End If

					Dim intLcmNumber As Integer = panInfo.PanelAddressLcmNumber(String.Empty)
					If intLcmNumber <= 0 Then
						Continue For
					End If

					Dim gcm As VeltaLiaGcmDeviceNode = FindGcmByPoint(pmcParams, ptInfo, strError)
					If gcm Is Nothing Then
						strValidError = "Cannot find GCM for point '" + ptInfo.PointPhysicalFullName() + "'"
					Else
						strGcmName = gcm.DeviceName
						boolIsValid = True

						Dim strLcmBlock As String = gcm.GcmName + ":" + intLcmNumber.ToString + ":" + ptInfo.BlockType + ":" + ptInfo.BlockName + ":" + ptInfo.BlockAttribute
						If listProcessedBlocks.Contains(strLcmBlock) Then
							Continue For
						End If

						oEntry = pmcParams.GcmBlockAttributeTable.GetEntry(ptInfo.BlockType, ptInfo.BlockAttribute, strError)
						If oEntry Is Nothing Then
							Continue For
						End If

						listProcessedBlocks.Add(strLcmBlock)
					End If

					Dim boolCreateLog As Boolean = False
					' Check for GCM Log in table
					If lookupGcmMonitor IsNot Nothing Then
						Dim drMonTableEntry As DataRow = lookupGcmMonitor.FindRow("PointDescriptor", ptInfo.PointDescriptor, String.Empty)

						If drMonTableEntry IsNot Nothing Then
							boolCreateLog = SwBoolean.Parse(SwDataRow.GetStringValue(drMonTableEntry, "LcmCreateLog", "", ""))
						End If
					End If

					' check the automatic trend logging
					If pmcParams.PmcStyle.PmcLcmLogAllOutputs Then
						If oEntry IsNot Nothing Then
							If oEntry.AttributeType() = "O" Then
								boolCreateLog = True
							End If
						End If
					End If

					Dim lcmPoint As New SignalLcmPointInfo()
					lcmPoint.PointInfo = ptInfo
					lcmPoint.PanelInfo = panInfo
					lcmPoint.AttributeTableEntry = oEntry
					lcmPoint.Gcm = gcm
					lcmPoint.LcmNumber = intLcmNumber
					lcmPoint.IsValid = boolIsValid
					lcmPoint.Exception = strValidError
					lcmPoint.CreateLog = boolCreateLog

					If boolCreateLog Then
						lcmPoint.PollType = VeltaLiaPollType.PollAlways
					End If

					listPoints.Add(lcmPoint)
				Next

				strError = String.Empty
			Next

			Return listPoints
		End Function

		'************************************************************************************************
		'* Generate Signal Screen Backgrounds
		'************************************************************************************************
		Public Shared Function GenerateSignalBackgroundImageFiles(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal qtSignal As VeltaLiaSignalSystemNode, ByVal boolForceGenerate As Boolean) As SwMessageCollection
			Dim strError As String = String.Empty
			Dim msgs As New SwMessageCollection

			Dim sigMonitorScreens As VeltaLiaSignalMonitorScreenList
			sigMonitorScreens = qtSignal.SignalSystemManager.MonitorScreens.GetScreensToGenerate()

			SwProgressBar.Reset(pmcParams.ProgressBar, sigMonitorScreens.Count)

			pmcParams.ScreenGenerator = New VeltaLiaScreenGeneratorParameters(False, True, True, False)

			' Open connection to Signal Database
			Dim dbParm As New SwDbConnection(qtSignal.SignalSystemManager.SignalDatabaseFullPath)
			Dim db As SwDbCommand
			db = dbParm.Open(strError)

			If db IsNot Nothing Then
				'*** Remove all existing MonitorFileBlocks
				Dim strSQL As String
				strSQL = "DELETE * FROM MonitorFileBlocks"
				db.ExecuteNonQuery(strSQL, strError)

				For Each sigMonitorScreen As VeltaLiaSignalMonitorScreen In sigMonitorScreens
					Aldenor.Windows.Forms.SwProgressBar.IncrementValue(pmcParams.ProgressBar)

					Dim qtScreen As VeltaLiaScreenNode = sigMonitorScreen.QtScreen
					Dim strImageFileFullPath As String = qtScreen.GetManagedFileFullPath("_~Background Image.gif", True)

					qtScreen.SignalSystemNode = qtSignal

					'*** Have screen read in the background image
					strError = qtScreen.LoadSignalSsfFile(qtSignal.SourceScreenWidth.Value, pmcParams.ScreenGenerator.GeneratedScreenWidth)
					If strError <> String.Empty Then
						Exit For
					End If

					If qtScreen.ChildElements.Count = 0 Then
						strError = qtScreen.CreateShadowElementsFromSignalSsfFile()
						If strError <> String.Empty Then
							Exit For
						End If
					End If

					Dim niagaraDevice As VeltaLiaNiagaraDeviceNode = sigMonitorScreen.GenerateToNiagaraDevice(pmcParams, strError)
					If niagaraDevice Is Nothing Then
						Exit For
					End If

					'*** If it hasn't been generated, or we're forced to regenerate...
					If SwFile.FileExists(strImageFileFullPath) = False OrElse boolForceGenerate Then
						' Generate a new image of the screen
						Dim bmpResult As Bitmap = qtScreen.GenerateImage(pmcParams, strError)
						If bmpResult Is Nothing Then
							Exit For
						End If

						' Save the generated image to a GIF file
						strError = SwDrawingCs.SaveBitmapToGif(bmpResult, strImageFileFullPath)
						bmpResult.Dispose()
						If strError <> String.Empty Then
							strError = "Unable to save to '" + strImageFileFullPath + "': " + strError
							Exit For
						End If

						' Copy the GIF to the Projects\Project\@Generated\ImagesCacheDirectory
						Dim strDestFileFullPath As String
						strDestFileFullPath = niagaraDevice.PmGenImageFolderFullPath(True) + sigMonitorScreen.GenerateImageFileName()
						SwFile.FileCopy(strImageFileFullPath, strDestFileFullPath, True)
					End If

					strError = qtScreen.ExportSsfBlocksToSignalDatabase(db)
					If strError <> String.Empty Then
						Exit For
					End If
				Next
			End If

			If dbParm IsNot Nothing Then
				dbParm.Close()
			End If

			If strError <> String.Empty Then
				msgs.AddMessage(strError, SwMessageType.mtError, 0, 0)
			End If

			Return msgs
		End Function

		Public Shared Function GenerateSignalGxPages(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal qtSignal As VeltaLiaSignalSystemNode, ByVal strGxPageRelativeSwid As String) As SwMessageCollection
			Dim strError As String = String.Empty
			Dim msgs As New SwMessageCollection

			Dim sigMonitorScreens As VeltaLiaSignalMonitorScreenList
			sigMonitorScreens = qtSignal.SignalSystemManager.MonitorScreens.GetScreensToGenerate()

			SwProgressBar.Reset(pmcParams.ProgressBar, sigMonitorScreens.Count)

			pmcParams.ScreenGenerator = New VeltaLiaScreenGeneratorParameters(False, True, True, False)

			For Each sigMonitorScreen As VeltaLiaSignalMonitorScreen In sigMonitorScreens
				Aldenor.Windows.Forms.SwProgressBar.IncrementValue(pmcParams.ProgressBar)

				' Get/Create GX page
				Dim station As VeltaLiaNiagaraDeviceNode = sigMonitorScreen.GenerateToNiagaraDevice(pmcParams, strError)
				If station Is Nothing Then
					Exit For
				End If

				pmcParams.ScreenGenerator = New VeltaLiaScreenGeneratorParameters(False, True, True, False)
				pmcParams.ScreenGenerator.Station = station.StationManager
				pmcParams.ScreenGenerator.GxPageParentSwid = station.StationName.Value + "/" + strGxPageRelativeSwid
				pmcParams.ScreenGenerator.GxTextFontSize = SwInteger.IIf(sigMonitorScreen.GxTextFontSize > 0, sigMonitorScreen.GxTextFontSize, 12)
				Dim qtScreen As VeltaLiaScreenNode = sigMonitorScreen.QtScreen
				qtScreen.GxPageName.Value = sigMonitorScreen.GenerateGxPageName()
				qtScreen.GxLogicContainerName.Value = sigMonitorScreen.GenerateGxLogicContainerName()
				qtScreen.PmGenGxPageBackgroundImageFileName = sigMonitorScreen.GenerateImageFileName()

				Dim gxPage As XmlElement = qtScreen.GenerateGxPage(pmcParams, strError)
				If gxPage Is Nothing Then
					Exit For
				End If
			Next

			If strError <> String.Empty Then
				msgs.AddMessage(strError, SwMessageType.mtError, 0, 0)
			End If

			Return msgs
		End Function

		'************************************************************************************************
		'* Find GCM based on Signal Point Descriptor...
		'************************************************************************************************
		Public Shared Function FindGcmByPoint(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal ptInfo As VeltaLiaSignalProjectTree.PointInfo, ByRef strError As String) As VeltaLiaGcmDeviceNode
			Dim gcm As VeltaLiaGcmDeviceNode

			'*** First, try to find the GCM via descriptor prefix
			gcm = pmcParams.Gcms.FindBySignalPointDescriptorPrefix(ptInfo.PointDescriptor)
			If gcm IsNot Nothing Then
				Return gcm
			End If

			'*** Try to find the GCM via net and number
			Dim drPanel As DataRow
			drPanel = pmcParams.Signal.SignalSystemManager.ProjectTree.FindPanel(ptInfo, strError)
			If drPanel Is Nothing Then
				strError = "Unable to find panel for point '" + ptInfo.PointDescriptor + "': " + strError
			Else
				Dim oPanel As New VeltaLiaSignalProjectTree.PanelInfo(drPanel)
				gcm = pmcParams.Gcms.FindByNetworkAndGcmNumber(oPanel.PanelAddressNetNumber(String.Empty), oPanel.PanelAddressGcmNumber(String.Empty))
				If gcm IsNot Nothing Then
					Return gcm
				End If
			End If

			strError = "Unable to find GCM for point descriptor '" + ptInfo.PointDescriptor + "'"
			Return Nothing
		End Function

		Public Shared Function FindGcmAttributeBySignalPointDataRow(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal drSignalPointDataRow As DataRow, ByRef strError As String) As VeltaLiaAsdBlockAttributeNode
			Dim ptInfo As New VeltaLiaSignalProjectTree.PointInfo(drSignalPointDataRow)

			If ptInfo.ErrorMessage <> String.Empty Then
				strError = ptInfo.ErrorMessage
				Return Nothing
			End If

			Return FindGcmAttributeBySignalPoint(pmcParams, ptInfo, strError)
		End Function

		Public Shared Function FindGcmAttributeBySignalPoint(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal ptInfo As VeltaLiaSignalProjectTree.PointInfo, ByRef strError As String) As VeltaLiaAsdBlockAttributeNode
			'*** Find the GCM for the point
			Dim gcm As VeltaLiaGcmDeviceNode
			gcm = FindGcmByPoint(pmcParams, ptInfo, strError)
			If gcm Is Nothing Then
				Exit Function
			End If

			Dim asdBlock As VeltaLiaAsdBlockNode
			asdBlock = gcm.AsdBlockList.FindByBlockTypeAndName(ptInfo.BlockType, ptInfo.BlockName)

			If asdBlock Is Nothing Then
				strError = "Unable to find block " + ptInfo.BlockType + ":" + ptInfo.BlockName
				Exit Function
			End If

			Dim gcmAttribute As VeltaLiaAsdBlockAttributeNode = asdBlock.Attributes(ptInfo.BlockAttribute)
			If gcmAttribute Is Nothing Then
				strError = "Unable to find attribute '" + ptInfo.BlockAttribute + " on GCM block " + asdBlock.BlockTypeAndName()
				Dim strTableError As String = asdBlock.MissingAttributeMessage(ptInfo.BlockAttribute)
				If strTableError <> String.Empty Then
					strError = strError + ": " + strTableError
				End If
			Else
				Return gcmAttribute
			End If

			Return Nothing
		End Function

		Public Shared Function GetLinkablePointFromSignalSsfBlock(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal block As VeltaLiaSignalSsfBlock, ByVal sigMonitorFile As VeltaLiaSignalMonitorScreen) As VeltaLiaCompilerLinkablePoints.LinkablePoint
			Dim strError As String = String.Empty

			Dim link As New VeltaLiaCompilerLinkablePoints.LinkablePoint()
			link.LinkType = VeltaLiaCompilerLinkablePoints.LinkablePointLinkTypes.SignalSsfBlock
			link.SignalSsfBlock = block

			Dim ptInfo As VeltaLiaSignalProjectTree.PointInfo = pmcParams.Signal.SignalSystemManager.ProjectTree.FindPointInfoByDescriptor(block.PointDescriptor, strError)
			link.SignalPointInfo = ptInfo

			If ptInfo Is Nothing Then
				link.DataType(pmcParams) = VeltaLiaEngineeringPointDataType.Analog
				link.PmGenReportCode = VeltaLiaCompilerReportCodes.LinkablePointReportCode.ErrorSignalPointInfoNotFound
				link.PmGenReportNote = "Point Descriptor '" + block.PointDescriptor + "' not found"
			Else
				Dim panInfo As VeltaLiaSignalProjectTree.PanelInfo = ptInfo.GetPanelInfo(pmcParams.Signal.SignalSystemManager.ProjectTree)
				If panInfo Is Nothing Then
					link.PmGenReportCode = VeltaLiaCompilerReportCodes.LinkablePointReportCode.ErrorUnableToFindSignalPanel
					link.PmGenReportNote = "Unable to find Signal Panel '" + ptInfo.PanelID + "' for PointDescriptor '" + block.PointDescriptor + "'"
				Else
					'*** First, try to find the GCM via descriptor prefix, then via net and number
					Dim gcm As VeltaLiaGcmDeviceNode = pmcParams.Gcms.FindBySignalPointDescriptorPrefix(ptInfo.PointDescriptor)
					If gcm Is Nothing Then
						gcm = pmcParams.Gcms.FindByNetworkAndGcmNumber(panInfo.PanelAddressNetNumber(String.Empty), panInfo.PanelAddressGcmNumber(String.Empty))
						If gcm Is Nothing Then
							link.PmGenReportNote = "Unable to find referenced GCM " + CStr(panInfo.PanelAddressGcmNumber("")) + " (Network " + CStr(panInfo.PanelAddressNetNumber("")) + ") for PointDescriptor '" + block.PointDescriptor + "'"
							link.PmGenReportCode = VeltaLiaCompilerReportCodes.LinkablePointReportCode.ErrorUnableToFindGcmByNetAndNumber
							Return link
						End If
					End If

					If pmcParams.GenerateGcmAsSerial Then
						Dim boolResult As Boolean = GcmSerial.GenerateGcmSerialLinkablePoint(pmcParams, link, gcm)
					Else
						Dim qtSetpoint As VeltaLiaSetpointNode = pmcParams.Setpoints.FindByGcmBlock(gcm.GcmName, ptInfo.BlockType, ptInfo.BlockName, ptInfo.BlockAttribute)
						If qtSetpoint IsNot Nothing Then
							link = New VeltaLiaCompilerLinkablePoints.LinkablePoint(qtSetpoint)
						Else
							link.FormatInfo = VeltaLiaCompilerLinkablePoints.LinkablePointFormatInfo.FromSignalPoint(ptInfo, pmcParams.Signal.SignalSystemManager.ProjectTree.CustomUnitsSuffix)
							link.GcmBlockAttribute = FindGcmAttributeBySignalPoint(pmcParams, ptInfo, strError)

							If link.GcmBlockAttribute Is Nothing Then
								If ptInfo.PanelLcmNumber(pmcParams.Signal.SignalSystemManager.ProjectTree, String.Empty) <= 0 Then
									link.PmGenReportCode = VeltaLiaCompilerReportCodes.LinkablePointReportCode.ErrorUnableToFindGcmAttribute
									link.PmGenReportNote = strError
								End If

								If Not link.FormatInfo.IsLoaded() Then
									Dim oEntry As PmCompilerAsdBlockAttributeTableEntry = pmcParams.GcmBlockAttributeTable.GetEntry(ptInfo, strError)
									If oEntry IsNot Nothing Then
										link.FormatInfo.LoadFromAsdBlockAttributeTableEntry(pmcParams, oEntry, Nothing)
									End If
								End If
							Else
								If Not link.FormatInfo.IsLoaded() Then
									link.FormatInfo.LoadFromGcmAttribute(pmcParams, link.GcmBlockAttribute)
								End If

								If pmcParams.PmcStyle.PmcActiveInactiveTextInitialCaps Then
									link.FormatInfo.ActiveText = SwString.StrInitCaps(link.FormatInfo.ActiveText)
									link.FormatInfo.InactiveText = SwString.StrInitCaps(link.FormatInfo.InactiveText)
								End If

								link.PmGenReportCode = VeltaLiaCompilerReportCodes.LinkablePointReportCode.NormalLinkedToGcmAttribute
								link.PmGenReportNote = "Point linked to attribute '" + link.GcmBlockAttribute.AttributeFullName(True) + "' based on Signal Project Point"
							End If
						End If
					End If
				End If
			End If

			Return link
		End Function
	End Class
End Class
End Namespace
