' Saves the question answers to an XML file and restores them, opens a Visio drawing for editing
' with VBA components added, and fills the configuration point grids as the user changes
' selection. LoadFile and SaveFile share the same file layout: a root element, then SaveFileData,
' then QuestionValues, with one QuestionValue element per PropertyName/PropertyValue pair. Before
' LoadFile applies any values, it rebuilds the question form. Nested helper types cover fixed
' graphics bitmaps, image commands read from a worksheet, shared layout margins, a group of
' satellite point controls and the setpoint grid columns. UpdateSetpointTableRowCount reads its
' table back from dgvSetpoints.DataSource, so it depends on that grid already being bound to a
' DataTable.
Imports System.Xml
Imports Aldenor.Qt.Classes

Imports Aldenor.Xml
Imports Aldenor.IO
Imports Aldenor.Data
Imports Aldenor.Drawing
Imports Aldenor.Types
Imports Aldenor.Utilities
Imports Aldenor.Windows.Forms
Imports Microsoft.Office.Interop

Namespace Prometheus
	Partial Public Class VeltaLiaFormPrometheus
		Inherits System.Windows.Forms.Form

		''' <summary>
		''' Returns an empty string on success or the error text on failure. The form's SystemID
		''' must already be set, because questions are rebuilt for that ID rather than for anything
		''' read from the file.
		''' </summary>
		Public Function LoadFile(Optional ByVal boolShowError As Boolean = False) As String
			Dim strError As String = String.Empty
			' No Return occurs before HourglassOff below, so each normal path turns the hourglass
			' back off.
			SwForm.HourglassOn(Me)
			Dim objReader As SwXmlReader = New SwXmlReader
			' Validates against the "SaveFile.xsd" schema in the executing assembly, and reports
			' problems through strError rather than by the return value.
			Dim doc As XmlDocument = objReader.LoadAndValidate(SaveFileFullPath, "SaveFile.xsd", System.Reflection.Assembly.GetExecutingAssembly(), strError)
			If strError <> "" Then
				strError = "Unable to load '" & SwFile.FileSpecFileName(SaveFileFullPath) & "': " & strError
			Else
				Dim dictValues As Dictionary(Of String, String) = New Dictionary(Of String, String)
				Dim elemRoot As XmlElement = doc.DocumentElement
				' If any of the expected elements is missing, the dictionary stays empty; the form
				' is still rebuilt, just with no saved values applied.
				If elemRoot IsNot Nothing Then
					Dim elemData As XmlElement = SwXml.FindChildElementByName(elemRoot, "SaveFileData", False)
					If elemData IsNot Nothing Then
						Dim elemValues As XmlElement = SwXml.FindChildElementByName(elemData, "QuestionValues", False)
						If elemValues IsNot Nothing Then
							For Each elemValue As XmlElement In SwXml.GetChildElements(elemValues)
								Dim strPropertyName As String = SwXml.GetAttributeValue(elemValue, "PropertyName", "")
								Dim strPropertyValue As String = SwXml.GetAttributeValue(elemValue, "PropertyValue", "")
								' Entries with a blank PropertyName are skipped. A name that
								' appears twice makes Dictionary.Add throw ArgumentException.
								If strPropertyName <> String.Empty Then dictValues.Add(strPropertyName, strPropertyValue)
							Next
						End If
					End If
				End If

				' With an empty SystemID nothing is rebuilt and no error is reported.
				If SystemID <> String.Empty Then
					strError = BuildQuestionForm(SystemID)
					If strError = "" Then
						' EnableRecalc is False while each value is set and goes back to True
						' before one explicit RecalculateQuestionControls call.
						EnableRecalc = False
						For Each objGroup As QuestionGroup In Me.QuestionGroupSet
							For Each objQuestion As Question In objGroup.Questions
								Dim strValue As String = String.Empty
								' A question with no saved entry keeps whatever value
								' BuildQuestionForm gave it.
								If dictValues.TryGetValue(objQuestion.PropertyName, strValue) Then objQuestion.SetPropertyValue(strValue)
							Next
						Next
						EnableRecalc = True
						RecalculateQuestionControls()
					End If
				End If
			End If

			SwForm.HourglassOff(Me)
			' The message box appears only when the caller asks for it; the text is returned
			' either way.
			If strError <> String.Empty AndAlso boolShowError Then
				MessageBox.Show(strError, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End If
			Return strError
		End Function

		''' <summary>
		''' Only questions for which IsVisibleQuestion is true are written, so hidden questions get
		''' no entry and keep their built values when LoadFile runs. The root's xmlns attribute
		''' names the same schema that LoadFile validates against.
		''' </summary>
		Private Function SaveFile(Optional ByVal boolShowError As Boolean = False) As String
			Dim strError As String = String.Empty
			Dim doc As XmlDocument = New XmlDocument
			Dim elemValues As XmlElement
			Dim elemRoot As XmlElement = doc.CreateElement("AldenorPrometheus")
			doc.AppendChild(elemRoot)
			SwXml.SetAttributeValue(elemRoot, "Version", "1", True)
			SwXml.SetAttributeValue(elemRoot, "xmlns", "SaveFile.xsd", True)

			Dim elemData As XmlElement = doc.CreateElement("SaveFileData")
			elemRoot.AppendChild(elemData)
			SwXml.SetAttributeValue(elemData, "SystemID", SystemID, True)

			elemValues = doc.CreateElement("QuestionValues")
			elemData.AppendChild(elemValues)

			For Each objGroup As QuestionGroup In Me.QuestionGroupSet
				For Each objQuestion As Question In objGroup.Questions
					If objQuestion.IsVisibleQuestion() Then
						Dim varValue As SwVariant = GetQuestionValue(objQuestion, Nothing)
						Dim elemValue As XmlElement = doc.CreateElement("QuestionValue")
						elemValues.AppendChild(elemValue)
						SwXml.SetAttributeValue(elemValue, "PropertyName", objQuestion.PropertyName, True)
						' Values are stored as text through SwVariant.ToString, and LoadFile hands
						' that text back unchanged to Question.SetPropertyValue.
						SwXml.SetAttributeValue(elemValue, "PropertyValue", varValue.ToString, True)
					End If
				Next
			Next

			' SwXml.Save returns error text instead of throwing, and the file name is added to
			' that text below.
			strError = SwXml.Save(doc, SaveFileFullPath)
			If strError <> String.Empty Then
				strError = "Unable to save to '" & SwFile.FileSpecFileName(SaveFileFullPath) & "': " & strError
			End If

			If strError <> String.Empty AndAlso boolShowError Then
				MessageBox.Show(strError, VeltaLiaGlobals.Current.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End If
			Return strError
		End Function

		''' <summary>
		''' Lets the user pick a .vsd file under ResourcesPath, opens it in a new Visio instance,
		''' adds three VBA components from ResourcesPath, runs CreateMenus and shows Visio
		''' maximized. If the user cancels the dialog, nothing is started.
		''' </summary>
		Private Sub modToolsEditVisioDrawing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
			Dim strFileName As String = SwFile.GetFileOpen(ResourcesPath, "*.vsd", "Select Visio Drawing File", "Visio Files (*.vsd)|*.vsd", True)
			If strFileName = "" Then Exit Sub

			Dim objVisioApp As Visio.Application = Nothing
			Dim objVisioDoc As Visio.Document
			Try
				objVisioApp = New Visio.ApplicationClass
				objVisioDoc = objVisioApp.Documents.Open(strFileName)
			Catch excr As Exception
				MessageBox.Show(excr.Message, "Unable to Open File", MessageBoxButtons.OK, MessageBoxIcon.Error)
				' If Visio itself could not be created, objVisioApp is still Nothing and nothing
				' is shown; if only the open failed, the empty Visio instance is made visible.
				GoTo ShowApplication
			End Try

			Office.SwVbe.LoadModule(objVisioDoc, "modSwTools", ResourcesPath)
			Office.SwVbe.LoadUserForm(objVisioDoc, "frmSwShapeProperties", ResourcesPath)
			Office.SwVbe.LoadClassModule(objVisioDoc, "SwUtilities", ResourcesPath)

			' Runs after the three components are loaded, so the document's VBA project already
			' contains them when this line executes.
			objVisioDoc.ExecuteLine("CreateMenus")

			Office.SwVisioApplication.Maximize(objVisioApp)

ShowApplication:
			If objVisioApp IsNot Nothing Then objVisioApp.Visible = True
		End Sub

		''' <summary>
		''' Selecting the first row clears the points grid. For any other row, the configuration is
		''' found by its Name column. A single Allocation fills the points grid directly and clears
		''' the SLink grid; otherwise, the Allocations are listed in dgvSLinks, and its own
		''' selection handler fills the points.
		''' </summary>
		Private Sub dgvConfigurations_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvConfigurations.SelectionChanged
			If dgvConfigurations.SelectedRows.Count = 0 Then Exit Sub
			Dim intRowIndex As Integer = dgvConfigurations.SelectedRows(0).Index
			If intRowIndex = 0 Then
				dgvConfigurationPoints.DataSource = Nothing
				Exit Sub
			End If
			Dim dr As DataRow = SwDataGridView.SelectedDataRow(dgvConfigurations)
			If dr Is Nothing Then
				Exit Sub
			End If
			Dim strConfigName As String = SwDataRow.GetStringValue(dr, "Name", "", "")

			Dim objConfig As ConfigurationInfo = Configurations.FindByConfigurationName(strConfigName)
			If objConfig.Allocation IsNot Nothing Then
				Dim dt As DataTable = objConfig.Allocation.PointsToDataTable
				dgvConfigurationPoints.DataSource = dt
				Windows.Forms.SwDataGridView.DisableColumnSorting(dgvConfigurationPoints)
				dgvSLinks.DataSource = Nothing
			ElseIf objConfig.Allocations IsNot Nothing Then
				dgvSLinks.DataSource = objConfig.Allocations.ToSLinkDataTable(SLinks)
			End If
		End Sub

		''' <summary>
		''' Finds the configuration again from dgvConfigurations, then uses the selected SLink row
		''' index as an index into Allocations. This depends on ToSLinkDataTable producing its rows
		''' in the same order as Allocations.
		''' </summary>
		Private Sub dgvSLinks_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgvSLinks.SelectionChanged
			If dgvConfigurations.SelectedRows.Count = 0 Then Exit Sub
			Dim intRowIndex As Integer = dgvConfigurations.SelectedRows(0).Index
			If intRowIndex = 0 Then
				dgvConfigurationPoints.DataSource = Nothing
				Exit Sub
			End If
			Dim dr As DataRow = SwDataGridView.SelectedDataRow(dgvConfigurations)
			If dr Is Nothing Then
				Exit Sub
			End If
			Dim strConfigName As String = SwDataRow.GetStringValue(dr, "Name", "", "")

			Dim objConfig As ConfigurationInfo = Configurations.FindByConfigurationName(strConfigName)
			If dgvSLinks.SelectedRows.Count > 0 Then
				Dim intLinkRowIndex As Integer = dgvSLinks.SelectedRows(0).Index
				Dim dt As DataTable = objConfig.Allocations.Item(intLinkRowIndex).PointsToDataTable
				dgvConfigurationPoints.DataSource = dt
				Windows.Forms.SwDataGridView.DisableColumnSorting(dgvConfigurationPoints)
			End If
		End Sub

		''' <summary>
		''' Loads a fixed set of bitmaps from the Graphics\Mine folder under the resources path,
		''' treating magenta as transparent for some of them. A missing file makes the Bitmap
		''' constructor throw.
		''' </summary>
		Public Class GraphicImages
			Public BackgroundBitmap As Bitmap
			Public FanParallelBitmap As Bitmap
			Public FanSeriesRightBitmap As Bitmap
			Public FilterCleanBitmap As Bitmap
			Public HeatingCoilBitmap As Bitmap
			Public ElectricHeatBitmap As Bitmap
			Public SensorTempDuctBitmap As Bitmap
			Public HPipeBitmap As Bitmap
			Public VPipeBitmap As Bitmap
			Public HWEllBitmap As Bitmap
			Public Valve2WayBitmap As Bitmap
			Public FinRadiationBitmap As Bitmap
			Public FinRadiationElectricBitmap As Bitmap
			Public DuctRoundSectionBitmap As Bitmap
			Public ArrowLeftBitmap As Bitmap
			Public SensorCO2Small As Bitmap
			Public SensorRHSmall As Bitmap
			Public SensorTempRoomSmall As Bitmap
			Public SensorOccupancySmall As Bitmap
			''' <summary>
			''' Declares elements 0 to 5, but only 1 to 5 are filled, so each index matches the S1
			''' to S5 file numbers and element 0 stays Nothing.
			''' </summary>
			Public SensorSLinkSmallBitmap(5) As Bitmap


			Public Sub New(ByVal strResourcesPath As String)
				Dim strDir As String = strResourcesPath & "\Graphics\Mine\"

				Dim clrTransparent As System.Drawing.Color = System.Drawing.Color.Magenta

				BackgroundBitmap = New Bitmap(strDir + "vavBackground.bmp")
				' Replaces the background with a copy that is 12 pixels taller: the image moves
				' down 12 pixels and the top strip is white.
				BackgroundBitmap = CopyBitmap2(BackgroundBitmap, 0, 12)

				FanParallelBitmap = New Bitmap(strDir + "fanParallel.bmp")

				FanSeriesRightBitmap = New Bitmap(strDir + "fanRight.bmp")
				FanSeriesRightBitmap.MakeTransparent(clrTransparent)

				FilterCleanBitmap = New Bitmap(strDir + "filterClean.bmp")
				FilterCleanBitmap.MakeTransparent(clrTransparent)

				HeatingCoilBitmap = New Bitmap(strDir + "CoilHeatingOn.bmp")
				HeatingCoilBitmap.MakeTransparent(clrTransparent)

				ElectricHeatBitmap = New Bitmap(strDir + "CoilElectricHeatOn.bmp")
				ElectricHeatBitmap.MakeTransparent(clrTransparent)

				SensorTempDuctBitmap = New Bitmap(strDir + "sensorTempDuctTop.bmp")
				SensorTempDuctBitmap.MakeTransparent(clrTransparent)

				HPipeBitmap = New Bitmap(strDir + "pipeHWX100.gif")
				HPipeBitmap.MakeTransparent(clrTransparent)

				' The clone is taken after MakeTransparent, so the vertical pipe is the
				' transparent horizontal pipe turned 90 degrees.
				VPipeBitmap = DirectCast(HPipeBitmap.Clone, Bitmap)
				VPipeBitmap.RotateFlip(System.Drawing.RotateFlipType.Rotate90FlipNone)

				HWEllBitmap = New Bitmap(strDir + "pipeHWEll.bmp")
				HWEllBitmap.RotateFlip(System.Drawing.RotateFlipType.RotateNoneFlipX)
				HWEllBitmap.MakeTransparent(clrTransparent)

				Valve2WayBitmap = New Bitmap(strDir + "valve2WayDuraDriveC.bmp")
				Valve2WayBitmap.MakeTransparent(clrTransparent)

				FinRadiationBitmap = New Bitmap(strDir + "finRadiation.gif")
				FinRadiationElectricBitmap = New Bitmap(strDir + "finRadiationElectric.gif")
				DuctRoundSectionBitmap = New Bitmap(strDir + "ductRoundSection.gif")

				ArrowLeftBitmap = New Bitmap(strDir + "arrowLeft.bmp")

				SensorCO2Small = New Bitmap(strDir + "sensorCO2Small.gif")
				SensorTempRoomSmall = New Bitmap(strDir + "sensorTempRoomSmall.bmp")
				SensorRHSmall = New Bitmap(strDir + "sensorRHSmall.bmp")
				SensorOccupancySmall = New Bitmap(strDir + "sensorOccupancySmall.bmp")

				SensorSLinkSmallBitmap(1) = New Bitmap(strDir + "sensorTempRoomSLink-S1Small.gif")
				SensorSLinkSmallBitmap(2) = New Bitmap(strDir + "sensorTempRoomSLink-S2Small.gif")
				SensorSLinkSmallBitmap(3) = New Bitmap(strDir + "sensorTempRoomSLink-S3Small.gif")
				SensorSLinkSmallBitmap(4) = New Bitmap(strDir + "sensorTempRoomSLink-S4Small.gif")
				SensorSLinkSmallBitmap(5) = New Bitmap(strDir + "sensorTempRoomSLink-S5Small.gif")
			End Sub

			''' <summary>
			''' Returns a new 24bpp bitmap enlarged by the offsets, with the source drawn at
			''' (intOffsetX, intOffsetY) and the uncovered top and left bands filled white. For
			''' example, a 100x50 source with offsets (0, 12) gives a 100x62 bitmap: rows 0 to 11
			''' are white, and the left band has zero width, so nothing is drawn there.
			''' </summary>
			Public Function CopyBitmap2(ByVal bmp As Bitmap, Optional ByVal intOffsetX As Integer = 0, Optional ByVal intOffsetY As Integer = 0) As Bitmap
				Dim bmSource As Bitmap = New Bitmap(bmp.Width + intOffsetX, bmp.Height + intOffsetY, Imaging.PixelFormat.Format24bppRgb)

				Dim g As Graphics = Graphics.FromImage(bmSource)
				g.DrawImage(bmp, New Point(intOffsetX, intOffsetY))

				g.FillRectangle(Brushes.White, 0, 0, bmSource.Width, intOffsetY)
				g.FillRectangle(Brushes.White, 0, 0, intOffsetX, bmSource.Height)

				g.Dispose()

				Return bmSource
			End Function
		End Class

		''' <summary>
		''' Holds one worksheet row describing an image command. The Action text is split two ways:
		''' Action() returns the part before the first ";" (or the whole text if there is none),
		''' while ActionParameters parses the whole text using ";" and "=" separators.
		''' </summary>
		Public Class GraphicImageCommand
			Public CommandName As String = String.Empty
			Public RowNumber As Integer = 0
			Public Condition As String = String.Empty
			Private ActionWithParameters As String = String.Empty
			Public ImageFileName As String = String.Empty
			Public ImageFullPath As String = String.Empty
			Public LocationX As Integer = 0
			Public LocationY As Integer = 0
			Public Animated As Boolean
			Public ColorTransparent As System.Drawing.Color = System.Drawing.Color.Empty
			Public RotateFlipType As System.Drawing.RotateFlipType = System.Drawing.RotateFlipType.RotateNoneFlipNone

			Public Bitmap As Bitmap = Nothing
			Public ActionParameters As SwParameterCollection

			Public Sub New(ByVal dr As DataRow, ByVal intRowNumber As Integer)
				CommandName = SwDataRow.GetStringValue(dr, "CommandName", "", "").Trim
				Condition = SwDataRow.GetStringValue(dr, "Condition", "", "").Trim
				ActionWithParameters = SwDataRow.GetStringValue(dr, "Action", "", "").Trim
				ImageFileName = SwDataRow.GetStringValue(dr, "ImageFileName", "", "").Trim
				LocationX = SwDataRow.GetIntegerValue(dr, "LocationX", 0, 0)
				LocationY = SwDataRow.GetIntegerValue(dr, "LocationY", 0, 0)
				Animated = SwBoolean.Parse(SwDataRow.GetStringValue(dr, "Animated", "", ""))

				Dim strColorTransparent As String = SwDataRow.GetStringValue(dr, "ColorTransparent", "", "").Trim
				ColorTransparent = SwColor.Parse(strColorTransparent)

				Dim strRotateFlipType As String = SwDataRow.GetStringValue(dr, "RotateFlipType", "", "").Trim
				RotateFlipType = SwEnum.Parse(strRotateFlipType, System.Drawing.RotateFlipType.RotateNoneFlipNone)

				' This is the spreadsheet row number supplied by the caller, and it is used only
				' to identify the command in messages.
				RowNumber = intRowNumber

				ActionParameters = SwParameterCollection.FromString(ActionWithParameters, ";", "=")
			End Sub

			''' <summary>
			''' Rows that lack a CommandName or a Condition are treated as invalid, and
			''' LoadFromSpreadsheet skips them without reporting an error.
			''' </summary>
			Public Function IsValid() As Boolean
				Return (Me.CommandName <> String.Empty AndAlso Me.Condition <> String.Empty)
			End Function

			Public Overrides Function ToString() As String
				' A command named Fan from row 5 reads "Fan (Row #5)".
				Return CommandName & " (Row #" & RowNumber.ToString & ")"
			End Function

			Public Function Action() As String
				Return SwString.StrLeftBeforeString(ActionWithParameters, ";", ActionWithParameters).Trim
			End Function

			''' <summary>
			''' With no ImageFileName, Bitmap stays Nothing and no error is returned. Otherwise the
			''' path is joined to the file name, and transparency is applied before any rotation or
			''' flip.
			''' </summary>
			Public Function LoadBitmap(ByVal strGraphicsPath As String) As String
				Dim strError As String = String.Empty

				If ImageFileName = String.Empty Then Return String.Empty
				strGraphicsPath = SwFile.FileSpecWithTrailingSlash(strGraphicsPath)
				ImageFullPath = strGraphicsPath & ImageFileName
				Bitmap = SwBitmap.LoadFromFile(ImageFullPath, strError)
				If Bitmap IsNot Nothing Then
					' Color.Empty, the default when the column parses to nothing, means no
					' transparent color is applied.
					If ColorTransparent <> System.Drawing.Color.Empty Then
						Bitmap.MakeTransparent(ColorTransparent)
					End If

					If RotateFlipType <> System.Drawing.RotateFlipType.RotateNoneFlipNone Then
						Bitmap.RotateFlip(RotateFlipType)
					End If
				End If

				If strError <> String.Empty Then
					strError = "Unable to load image '" & ImageFileName & "' for Graphics Image command '" & ToString() & "': " & strError
				End If
				Return strError
			End Function
		End Class

		Public Class GraphicImageCommandList
			Inherits List(Of GraphicImageCommand)

			''' <summary>
			''' Reads the worksheet as a table named "[Name$]", so "Sheet1" becomes "SELECT * FROM
			''' [Sheet1$]". Any "]" is removed so it cannot close the bracketed name early.
			''' </summary>
			Public Function LoadFromSpreadsheet(ByVal strWorkbookFileName As String, ByVal strWorksheetName As String, ByVal strGraphicsPath As String) As String
				Dim strError As String = String.Empty

				Dim con As SwDbConnection = New SwDbConnection(strWorkbookFileName)
				Dim strSql As String = "SELECT * FROM [" & Replace(strWorksheetName, "]", "") & "$]"
				Dim dt As DataTable = con.ExecuteDataTable(strSql, "Commands", strError)
				If dt Is Nothing Then
					strError = "Unable to load Graphic Image Command List from worksheet '" & strWorksheetName & "' in file '" & strWorkbookFileName & "': " & strError
					Return strError
				End If

				For i As Integer = 0 To dt.Rows.Count - 1
					' i + 2 turns the zero-based data index into the worksheet row number: row 1
					' holds the column names that the command reads by name, so data begins on row
					' 2.
					Dim cmd As GraphicImageCommand = New GraphicImageCommand(dt.Rows(i), i + 2)
					If Not cmd.IsValid Then Continue For
					' The first image that fails to load stops the loop. Earlier commands stay in
					' the list, the failing one is not added, and its error is returned; if every
					' image loads, the last empty result is returned.
					strError = cmd.LoadBitmap(strGraphicsPath)
					If strError <> String.Empty Then
						Exit For
					End If
					Me.Add(cmd)
				Next
				Return strError
			End Function
		End Class

		''' <summary>
		''' The margins are Shared fields, so changing one affects every use across the program.
		''' </summary>
		Public Class QuestionFormParams
			Public Class FormPageParams
				Public Shared LeftMargin As Integer = 10
				Public Shared TopMargin As Integer = 10
				Public Shared InterColumnMargin As Integer = 10
			End Class

			Public Class GroupBoxParams
				Public Shared LeftMargin As Integer = 6
				Public Shared InterColumnMargin As Integer = 4
				Public Shared RightMargin As Integer = 6
				Public Shared TopMargin As Integer = 18
				Public Shared InterRowMargin As Integer = 6
				Public Shared BottomMargin As Integer = 6
			End Class
		End Class

		''' <summary>
		''' Groups four controls so that MakeVisible shows or hides them together. Copies of this
		''' structure refer to the same controls, and all four fields must be assigned before
		''' MakeVisible is called.
		''' </summary>
		Public Structure SatellitePointControlSet
			Public Sub MakeVisible(ByVal boolVisible As Boolean)
				Me.PointNameLabel.Visible = boolVisible
				Me.EnabledTypeComboBox.Visible = boolVisible
				Me.PointNameTextBox.Visible = boolVisible
				Me.PointDescriptionTextBox.Visible = boolVisible
			End Sub

			Public PointNameLabel As Label
			Public EnabledTypeComboBox As ComboBox
			Public PointNameTextBox As TextBox
			Public PointDescriptionTextBox As TextBox
		End Structure

		Public Class SetpointTableDataGridViewWrapperClass
			Inherits SwDataGridViewSpreadsheetWrapper

			Public Sub New(ByVal dgv As DataGridView, ByVal dt As DataTable)
				MyBase.New(dgv, dt)
			End Sub

			''' <summary>
			''' The column order matters: InitalizeSetpointTable and UpdateSetpointTableRowCount add
			''' rows by position, so SystemName must stay first. The format strings use Chr(176),
			''' the degree sign.
			''' </summary>
			Public Overrides Sub DefineColumns()
				AutoCreatedDataTable = True
				AddColumnString("SystemName", "System\Name", DataGridViewContentAlignment.MiddleLeft)
				AddColumnDouble("OccTempSetPt", "Occ\Temp\Set Pt", "0.0 " & Chr(176) & "F")
				AddColumnDouble("UnoccHeatSetPt", "Unocc\Heat\Set Pt", "0.0 " & Chr(176) & "F")
				AddColumnDouble("UnoccCoolSetpt", "Unocc\Cool\Set Pt", "0.0 " & Chr(176) & "F")
				AddColumnDouble("HcDeadband", "H/C Deadband", "0.0 " & Chr(176) & "F")
				AddColumnDouble("PbOverrideTime", "Phus Button\Override Time", "0 Min")
				AddColumnDouble("MinCfmFlowSetPt", "Min CFM\Flow Set Pt", "0 CFM")
				AddColumnDouble("MaxCfmFlowSetPt", "Max CFM\Flow Set Pt", "0 CFM")
				AddColumnDouble("FlowCalibKFactor", "Flow Calibration\K Factor", "0")
				AddColumnDouble("UnoccMinCfmFlowSetPt", "Unocc Min CFM\Flow Set Pt", "0 CFM")
				AddColumnDouble("UnoccMaxCfmFlowSetPt", "Unocc Max CFM\Flow Set Pt", "0 CFM")
				AddColumnDouble("FanMinFlowSetPt", "Fan Min Flow\Set Pt", "0 CFM")
			End Sub
		End Class

		''' <summary>
		''' The sample row supplies 12 values, one for each column defined by the wrapper in order,
		''' so adding or reordering columns requires changing this row too.
		''' </summary>
		Public Sub InitalizeSetpointTable()
			Dim dt As DataTable = New DataTable
			dgvSetpoints.RowHeadersVisible = False

			dgvSetpoints.AllowUserToResizeRows = False
			dgvSetpoints.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)

			' The following must come BEFORE adding the rows
			Dim tdgvw As SetpointTableDataGridViewWrapperClass = New SetpointTableDataGridViewWrapperClass(dgvSetpoints, dt)

			' Add a row
			dt.Rows.Add("VAV1", 100, 200, 3.456, 4, 5, 6, 7, 8, 9, 10, 11)
		End Sub

		''' <summary>
		''' Grows the table by appending rows, or shrinks it by removing rows from the end. For
		''' example, with 3 rows, a count of 5 and the prefix "VAV", rows "VAV4" and "VAV5" are
		''' added; going from 5 rows to 2 removes indexes 4, 3 and 2. Existing rows are never
		''' renamed.
		''' </summary>
		Public Sub UpdateSetpointTableRowCount(ByVal intNewRowCount As Integer, ByVal strSystemIDPrefix As String)
			Dim dt As DataTable = CType(dgvSetpoints.DataSource, DataTable)
			Dim intCurrentRowCount As Integer = dt.Rows.Count
			If intNewRowCount = intCurrentRowCount Then Exit Sub
			If intNewRowCount > intCurrentRowCount Then
				For i As Integer = intCurrentRowCount + 1 To intNewRowCount
					' A single value fills only the first column, SystemName; the remaining
					' columns stay empty.
					dt.Rows.Add(strSystemIDPrefix & i.ToString)
				Next
			Else
				For i As Integer = intCurrentRowCount To intNewRowCount + 1 Step -1
					dt.Rows.RemoveAt(i - 1)
				Next
			End If
		End Sub

		Private Sub dgvSetpoints_CellValidated(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSetpoints.CellValidated
		End Sub

		''' <summary>
		''' Handling this event stops the grid from showing its default error dialog, so bad input
		''' only produces a beep.
		''' </summary>
		Private Sub dgvSetpoints_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgvSetpoints.DataError
			Beep()
		End Sub


		''' <summary>
		'''  Use Ctrl+D (like Microsoft Excel) to copy the first selected cell of each column range to the ones after it.
		''' </summary>
		Private Sub dgvSetpoints_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvSetpoints.KeyDown
			' Any key other than Ctrl+D is ignored.
			If Not (e.Control AndAlso e.KeyCode = Keys.D) Then Exit Sub

			Dim celllistlist As List(Of List(Of DataGridViewCell)) = SwDataGridView.GetSelectedCellsAsColumnRanges(dgvSetpoints)
			For Each celllist As List(Of DataGridViewCell) In celllistlist
				' Ranges with one cell have nothing to copy to. In longer ranges, the first cell's
				' value is written into every later cell of the same range.
				If celllist.Count <= 1 Then Continue For
				Dim cell As DataGridViewCell = celllist(0)
				For i As Integer = 1 To celllist.Count - 1
					celllist(i).Value = cell.Value
				Next
			Next
		End Sub

	End Class
End Namespace
