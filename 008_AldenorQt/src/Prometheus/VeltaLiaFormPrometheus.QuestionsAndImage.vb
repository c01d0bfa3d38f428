' Builds a configuration form's question list from a spreadsheet and renders a preview image of
' the configured equipment. ReadSystemQuestions walks the Properties sheet row by row, grouping
' questions into QuestionGroups and calling ParseDisplayParameters and GetEnableConditions for
' each group and question. The preview is drawn in one of two ways, chosen by radio buttons.
' RedrawBitmapHardcoded layers fixed bitmaps at fixed positions from symbol values.
' RedrawBitmapFromCommands runs GraphicImageCommands in order against a canvas it creates. Both
' read the same symbol values from GetSymbolValues and put the result in pbxPage1 and pbxPage2.
Imports Aldenor.Data
Imports Aldenor.Data.Expressions
Imports Aldenor.Drawing
Imports Aldenor.IO
Imports Aldenor.Office
Imports Aldenor.Types
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Namespace Prometheus
Partial Public Class VeltaLiaFormPrometheus
	Inherits System.Windows.Forms.Form

#Region " Question Properties "

	''' <summary>
	''' Groups are runs of consecutive rows with a non-blank QuestionType, and one blank
	''' QuestionType row ends the current group. On an invalid type, reading stops, strError is set,
	''' and the groups read so far are still returned.
	''' </summary>
	Public Function ReadSystemQuestions(ByVal strSystemID As String, ByRef strError As String) As QuestionGroupSet
		Dim QuestionGroupSet As New QuestionGroupSet

		Dim cnDb As New SwDbConnection(SystemDataXlsFile)

		Dim strSQL As String = "SELECT * FROM [Properties$]"

		' Read the properties sheet into a DataTable.
		Dim dtb As DataTable = cnDb.ExecuteDataTable(strSQL, "Properties", strError)
		If dtb IsNot Nothing Then

			' Counts the EnableConditionN columns, stopping at the first gap. Columns
			' EnableCondition, EnableCondition2 and EnableCondition3 give 3. A lone
			' EnableCondition column leaves the count at 1.
			Dim intEnableConditionCount As Integer = 1

			For intColumnIndex As Integer = 2 To 99
				If dtb.Columns.Contains("EnableCondition" & intColumnIndex) Then
					intEnableConditionCount = intColumnIndex
				Else
					Exit For
				End If
			Next

			Dim bNextGroup As Boolean
			Dim CurrentGroup As QuestionGroup = Nothing

			For intRowIndex As Integer = 0 To dtb.Rows.Count - 1
				' Keeps the row where this question began, because the ListBox branch can advance
				' intRowIndex past continuation rows.
				Dim intRowIndexForError As Integer = intRowIndex
				Dim dr As DataRow = dtb.Rows(intRowIndex)

				Dim strQuestionType As String = SwDataRow.GetStringValue(dr, "QuestionType", "", "").Trim
				If strQuestionType = String.Empty Then
					bNextGroup = False
					Continue For
				ElseIf bNextGroup = False Then
					CurrentGroup = New QuestionGroup

					CurrentGroup.Title = SwDataRow.GetStringValue(dr, "GroupCaption", "", "").Trim
					Dim strDisplayParameters As String = SwDataRow.GetStringValue(dr, "DisplayParameters", "", "").Trim
					ParseDisplayParameters(CurrentGroup, strDisplayParameters)

					CurrentGroup.Questions = New List(Of Question)

					QuestionGroupSet.Add(CurrentGroup)

					bNextGroup = True
				End If

				Dim Question As New Question

				Question.PropertyName = SwDataRow.GetStringValue(dr, "PropertyName", "", "").Trim
				Question.Caption = SwDataRow.GetStringValue(dr, "QuestionCaption", "", "").Trim
				Question.DefaultValue = SwDataRow.GetStringValue(dr, "DefaultValue", "", "").Trim
				Question.EnableConditions = GetEnableConditions(dr, intEnableConditionCount)

				CurrentGroup.Questions.Add(Question)

				Dim strParameter As String = String.Empty
				' Splits a parameterised type such as "Numeric(0,100)" into the type "Numeric" and
				' the parameter "0,100". The closing parenthesis is optional. InStr is 1-based, so
				' StrLeft with intParenIndex - 1 keeps exactly the text before "(".
				Dim intParenIndex As Integer = InStr(strQuestionType, "(")
				If intParenIndex > 0 Then
					strParameter = Mid(strQuestionType, intParenIndex + 1).Trim
					If strParameter.EndsWith(")") Then
						strParameter = SwString.StrLeft(strParameter, strParameter.Length - 1).Trim
					End If
					strQuestionType = SwString.StrLeft(strQuestionType, intParenIndex - 1).Trim
				End If

				Select Case strQuestionType.ToLower
					Case "listbox"
						' drChoices tracks the row currently supplying choice values, so values
						' from a continuation row take that row's enable conditions.
						Dim drChoices As DataRow = dr
						Question.QuestionType = QuestionTypes.ListBox

						Question.ChoiceValues = New List(Of QuestionChoiceValue)

						Dim astrPropertyValues() As String = SwDataRow.GetStringValue(dr, "PropertyValues", "", "").Trim.Split(";"c)

						Dim bAdditionalChoiceRowExists As Boolean = False
						' The flag ends the loop unless a continuation row was found and consumed
						' below. Such a row has an empty PropertyName and non-empty
						' PropertyValues.
						Do Until bAdditionalChoiceRowExists
							bAdditionalChoiceRowExists = True

							For Each strValueText As String In astrPropertyValues
								If strValueText.Trim <> String.Empty Then
									Dim QuestionChoiceValue As New QuestionChoiceValue

									' "High{3}" gives display "High" and value "3": "{" is at 5,
									' Mid starts at 6 and takes 7 - 5 - 1 = 1 character, dropping
									' the closing brace. Without braces, both texts are the
									' trimmed item.
									intParenIndex = InStr(strValueText, "{")
									If intParenIndex = 0 Then
										QuestionChoiceValue.DisplayText = strValueText.Trim
										QuestionChoiceValue.ValueText = strValueText.Trim
									Else
										QuestionChoiceValue.DisplayText = SwString.StrLeft(strValueText, intParenIndex - 1).Trim
										QuestionChoiceValue.ValueText = Mid(strValueText, intParenIndex + 1, strValueText.Length - intParenIndex - 1).Trim
									End If

									QuestionChoiceValue.EnableConditions = GetEnableConditions(drChoices, intEnableConditionCount)

									Question.ChoiceValues.Add(QuestionChoiceValue)
								End If
							Next

							If intRowIndex + 1 < dtb.Rows.Count Then
								Dim drNext As DataRow = dtb.Rows(intRowIndex + 1)

								drChoices = drNext

								Dim strNextPropertyName As String = SwDataRow.GetStringValue(drNext, "PropertyName", "", "").Trim
								Dim strNextPropertyValues As String = SwDataRow.GetStringValue(drNext, "PropertyValues", "", "").Trim
								If strNextPropertyName = String.Empty AndAlso strNextPropertyValues <> String.Empty Then
									astrPropertyValues = strNextPropertyValues.Split(";"c)
									bAdditionalChoiceRowExists = False
									' Advancing the For variable makes the outer loop skip the
									' consumed continuation row, so it is never read as a
									' question.
									intRowIndex += 1
								End If
							End If
						Loop

					Case "checkbox"
						Question.QuestionType = QuestionTypes.CheckBox

					Case "textbox"
						Question.QuestionType = QuestionTypes.TextBox

					Case "numeric"
						Question.QuestionType = QuestionTypes.Numeric
						If strParameter <> String.Empty Then
							' Min and max both come from strParameter through StrStripValue with
							' ",", and either defaults to 0.0 when it does not parse.
							Question.MinValue = SwDouble.Parse(SwString.StrStripValue(strParameter, ","), 0.0)
							Question.MaxValue = SwDouble.Parse(SwString.StrStripValue(strParameter, ","), 0.0)
						End If

					Case "label"
						Question.QuestionType = QuestionTypes.Label

					Case "variable"
						Question.QuestionType = QuestionTypes.Variable

					Case "call"
						Question.QuestionType = QuestionTypes.Call

					Case Else
						' Exit For leaves the row loop, not just the Select.
						strError = "Invalid question type '" & strQuestionType & "' on row " & (intRowIndexForError + 1).ToString
						Exit For
				End Select

			Next
		End If

		' Runs after every read, whether or not it succeeded.
		SwExcel.Application.KillAllDeadInstances()

		If strError <> String.Empty Then
			strError = "Unable to get read properties for System '" & strSystemID & "': " & strError
		End If

		Return QuestionGroupSet
	End Function
	''' <summary>
	''' Items are ";"-separated and matched case-insensitively, and unrecognised items are ignored.
	''' Values are clamped: "ColumnCount=0" gives 1 and "y=4" gives 10. PageTitle keeps the original
	''' casing of the text after "=".
	''' </summary>
	Private Sub ParseDisplayParameters(ByVal group As QuestionGroup, ByVal strDisplayParameters As String)

		For Each strItem As String In strDisplayParameters.Split(";"c)
			strItem = strItem.Trim

			If strItem.ToLower = "columnbreak" Then
				group.ColumnBreak = True
			ElseIf strItem.ToLower = "pagebreak" Then
				group.PageBreak = True
			ElseIf strItem.ToLower.StartsWith("columncount") Then
				group.ColumnCount = Math.Max(1, SwInteger.Parse(SwString.StrRightAfterString(strItem, "="), 0, ""))
			ElseIf strItem.ToLower.StartsWith("y=") Then
				group.LocationY = Math.Max(10, SwInteger.Parse(SwString.StrRightAfterString(strItem, "="), 0, ""))
			ElseIf strItem.ToLower.StartsWith("pagetitle=") Then
				group.PageTitle = SwString.StrRightAfterString(strItem, "=")
			End If
		Next

	End Sub
	''' <summary>
	''' Returns exactly intEnableConditionCount entries in column order, with index 0 from
	''' "EnableCondition" and the rest from EnableCondition2 upward. "NONE" in any case and missing
	''' values both become empty strings, so positions stay aligned across questions and choices.
	''' </summary>
	Public Function GetEnableConditions(ByVal dr As DataRow, ByVal intEnableConditionCount As Integer) As List(Of String)
		Dim EnableConditions As New List(Of String)

		Dim strEnableCondition As String = SwDataRow.GetStringValue(dr, "EnableCondition", "", "").Trim
		If strEnableCondition.ToUpper = "NONE" Then
			strEnableCondition = String.Empty
		End If
		EnableConditions.Add(strEnableCondition)

		For intIndex As Integer = 2 To intEnableConditionCount
			strEnableCondition = SwDataRow.GetStringValue(dr, "EnableCondition" & intIndex.ToString, "", "").Trim
			If strEnableCondition.ToUpper = "NONE" Then
				strEnableCondition = String.Empty
			End If
			EnableConditions.Add(strEnableCondition)
		Next

		Return EnableConditions
	End Function

#End Region

#Region " Generated Image "

	Private Sub optDrawImageOld_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDrawImageOld.CheckedChanged
		RedrawBitmap()
	End Sub

	Private Sub optDrawImageNew_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDrawImageNew.CheckedChanged
		RedrawBitmap()
	End Sub

	''' <summary>
	''' Does nothing and returns an empty string until ResourcesPath is set and at least one command
	''' is loaded, even when the hardcoded mode is selected. Any error is shown in lblRedrawError as
	''' well as returned.
	''' </summary>
	Public Function RedrawBitmap() As String
		Dim strError As String = String.Empty

		If ResourcesPath Is Nothing OrElse GraphicImageCommands.Count = 0 Then
			Return String.Empty
		End If

		If optDrawImageOld.Checked Then
			strError = RedrawBitmapHardcoded()
		Else
			strError = RedrawBitmapFromCommands()
		End If
		lblRedrawError.Text = strError

		Return strError
	End Function
	Public Function RedrawBitmapHardcoded() As String
		' Static, so the image set is built once, on the first call, with the ResourcesPath at
		' that time.
		Static Z As GraphicImages = New GraphicImages(ResourcesPath)

		Dim dateStart As DateTime = Now

		Dim EvaluateParameters As New SwExpressionEvaluateParameters
		EvaluateParameters.SymbolTableVariantCollection = GetSymbolValues()

		' Draws on a clone so the cached background stays unchanged between redraws.
		Dim background As Bitmap = CType(Z.BackgroundBitmap.Clone, Bitmap)

#Region " Add Supply Fans "
		' Symbol values are parsed to integers defaulting to 0, so a missing or non-numeric value
		' selects no Case and draws nothing.
		Dim intAddFans As Integer = SwInteger.Parse(EvaluateParameters.GetSymbolValue("FanConfiguration").ValString, 0, "")
		Select Case intAddFans
			Case 1
				DrawBitmapOn(background, Z.FanSeriesRightBitmap, 180, 12)

			Case 2
				DrawBitmapOn(background, Z.FanParallelBitmap, 147, 68)
				If EvaluateParameters.GetSymbolValue("MiscFilterHours").ValBoolean Then
					DrawBitmapOn(background, Z.FilterCleanBitmap, 149, 71)
				End If
		End Select
#End Region

#Region " Add Reheat "
		Dim intReheatHeatingType As Integer = SwInteger.Parse(EvaluateParameters.GetSymbolValue("ReheatHeatingType").ValString, 0, "")
		Select Case intReheatHeatingType
			' Heating types 1 to 3 and 6 get the electric heater. Types 4 and 5 get the coil plus
			' its pipes, elbow and valve.
			Case 1 To 3, 6
				DrawBitmapOn(background, Z.ElectricHeatBitmap, 350, 12)

			Case 4, 5
				DrawBitmapOn(background, Z.HeatingCoilBitmap, 350, 12)

				DrawBitmapOn(background, Z.VPipeBitmap, 352, 38)
				DrawBitmapOn(background, Z.VPipeBitmap, 352, 88)
				DrawBitmapOn(background, Z.HPipeBitmap, 244, 197)
				DrawBitmapOn(background, Z.HWEllBitmap, 342, 188)
				DrawBitmapOn(background, Z.Valve2WayBitmap, 285, 166)

		End Select
#End Region

#Region " Add Supply Air Temp Sensor "
		If EvaluateParameters.GetSymbolValue("MiscDaTemp").ValBoolean Then
			DrawBitmapOn(background, Z.SensorTempDuctBitmap, 400, 0)
		End If

		Dim intSupplyAirTempSensor As Integer = SwInteger.Parse(EvaluateParameters.GetSymbolValue("SupplyAirTempSensor").ValString, 0, "")
		If intSupplyAirTempSensor = 2 Then
			DrawBitmapOn(background, Z.SensorTempDuctBitmap, 43, 16)
		End If
#End Region

#Region " Add Zone Sensor(s) "
		' Zone sensors are collected first and then laid out in a row, so their positions depend
		' on how many are enabled.
		Dim SensorsToDraw As New List(Of Bitmap)
		Dim intZoneSensor As Integer = SwInteger.Parse(EvaluateParameters.GetSymbolValue("ZoneSensor").ValString, 0, "")
		Dim strSLinkSensor As String = EvaluateParameters.GetSymbolValue("SLinkSensor").ValString
		Select Case intZoneSensor
			Case 1
				SensorsToDraw.Add(Z.SensorTempRoomSmall)

			' Zone sensor type 2 adds no image.
			Case 2

			Case 3
				DrawBitmapOn(background, Z.DuctRoundSectionBitmap, 10, 120)
				DrawBitmapOn(background, Z.SensorTempDuctBitmap, 30, 99)
				DrawBitmapOn(background, Z.ArrowLeftBitmap, 79, 135)

			Case 4
				' An SLinkSensor value such as "S3" uses its second character as the index into
				' SensorSLinkSmallBitmap.
				If strSLinkSensor.StartsWith("S") Then
					Dim intSensorType As Integer = SwInteger.Parse(strSLinkSensor.Chars(1), 0, "")
					SensorsToDraw.Add(Z.SensorSLinkSmallBitmap(intSensorType))
				End If
		End Select

		Dim intSecondZoneSensor As Integer = SwInteger.Parse(EvaluateParameters.GetSymbolValue("SecondZoneSensor").ValString, 0, "")
		If intSecondZoneSensor = 1 Then
			SensorsToDraw.Add(Z.SensorTempRoomSmall)
		End If
		If EvaluateParameters.GetSymbolValue("MiscCO2Level").ValBoolean = True Then
			SensorsToDraw.Add(Z.SensorCO2Small)
		End If
		If EvaluateParameters.GetSymbolValue("ZoneOccupancySensor").ValBoolean = True Then
			SensorsToDraw.Add(Z.SensorOccupancySmall)
		End If

		' Sensors sit at y = 165 starting at x = 380, each 60 pixels right of the previous one, so
		' a third sensor lands at 500.
		Dim intZoneSensorX As Integer = 380
		For Each bmpSensorType As Bitmap In SensorsToDraw
			DrawBitmapOn(background, bmpSensorType, intZoneSensorX, 165)
			intZoneSensorX += 60
		Next
#End Region

#Region " Add Perimeter Heating "
		Dim intPerimeterHeatingType As Integer = SwInteger.Parse(EvaluateParameters.GetSymbolValue("PerimeterHeatingType").ValString, 0, "")
		Select Case intPerimeterHeatingType
			Case 1
				DrawBitmapOn(background, Z.FinRadiationElectricBitmap, 20, 210)

			Case 2 To 4
				DrawBitmapOn(background, Z.FinRadiationBitmap, 20, 210)

		End Select
#End Region

		' Assign the bitmap to the picturebox.
		pbxPage1.Image = background
		' Both picture boxes show the same Bitmap instance.
		pbxPage2.Image = background

		Return String.Empty
	End Function

	''' <summary>
	''' Draws bmpSource at its own size with its top-left corner at (intX, intY) on bmpDest. A
	''' Graphics object is created and disposed on each call.
	''' </summary>
	Public Sub DrawBitmapOn(ByVal bmpDest As System.Drawing.Bitmap, ByVal bmpSource As System.Drawing.Bitmap, ByVal intX As Integer, ByVal intY As Integer)
		Dim Graphics As Graphics = Graphics.FromImage(bmpDest)
		Graphics.DrawImage(bmpSource, intX, intY)
		Graphics.Dispose()
	End Sub

	Private Sub btnSaveImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveImage.Click
		' Saves whatever image pbxPage1 currently shows, from either drawing mode.
		Dim bmpBackground As Bitmap = pbxPage1.Image

		Dim strFileName As String = SwFile.GetFileSave(SwFile.ApplicationPathWithTrailingSlash & "Save", "GeneratedBackground.bmp", "Save Bitmap As...", "Bitmap (*.bmp)|*.bmp", "*.bmp")
		If strFileName <> String.Empty Then
			bmpBackground.Save(strFileName)
		End If
	End Sub

	Private Sub nudImageZoom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudImageZoom.ValueChanged
		' A zero original width means the unzoomed size has not been recorded yet, so there is
		' nothing to scale from.
		If PbxOriginalWidth = 0 Then Exit Sub

		' Scales from the recorded original size, not the current size, so repeated changes do not
		' compound. A width of 600 at 150 gives 900.
		pbxPage1.Width = PbxOriginalWidth * Convert.ToInt32(nudImageZoom.Value) / 100
		pbxPage1.Height = PbxOriginalHeight * Convert.ToInt32(nudImageZoom.Value) / 100
		pbxPage1.SizeMode = PictureBoxSizeMode.Zoom

		pbxPage2.Width = PbxOriginalWidth * Convert.ToInt32(nudImageZoom.Value) / 100
		pbxPage2.Height = PbxOriginalHeight * Convert.ToInt32(nudImageZoom.Value) / 100
		pbxPage2.SizeMode = PictureBoxSizeMode.Zoom
	End Sub

#End Region

	''' <summary>
	''' Commands run in list order, and a command whose condition is false is skipped. Processing
	''' stops at the first error, and that error is wrapped with the command's text.
	''' </summary>
	Public Function RedrawBitmapFromCommands() As String
		Dim strError As String = String.Empty

		Dim BackgroundBitmap As Bitmap = Nothing
		Dim graphicsImage As Graphics = Nothing

		Dim ListsOfImages As New Dictionary(Of String, List(Of Bitmap))

		' Removes and disposes the overlay picture boxes from the previous run, so DrawAnimated
		' images do not pile up across redraws.
		For Each pbx As PictureBox In PictureBoxes
			pbx.Parent.Controls.Remove(pbx)
			pbx.Dispose()
		Next
		PictureBoxes = New List(Of PictureBox)

		Dim EvaluateParameters As New SwExpressionEvaluateParameters
		EvaluateParameters.SymbolTableVariantCollection = GetSymbolValues()

		For Each cmd As GraphicImageCommand In GraphicImageCommands
			Dim bEvaluateExpression As Boolean = EvaluateConditionBoolean(cmd.Condition, EvaluateParameters, strError)
			If strError <> String.Empty Then
				strError = "Error evaluating condition: " & strError
			ElseIf bEvaluateExpression = False Then
				' Don't do anything
			Else
				Select Case cmd.Action.ToLower
					' Width and Height must both be positive. A later CreateBitmap disposes the
					' earlier canvas and graphics and starts a fresh white 24-bit one, discarding
					' earlier drawing.
					Case "createbitmap"
						Dim intWidth As Integer = cmd.ActionParameters.GetParameterInteger("Width", 0)
						If intWidth <= 0 Then
							strError = "The CreateBitmap 'Width' parameter is 0 or unspecified"
							Exit Select
						End If

						Dim intHeight As Integer = cmd.ActionParameters.GetParameterInteger("Height", 0)
						If intHeight <= 0 Then
							strError = "The CreateBitmap 'Height' parameter is 0 or unspecified"
							Exit Select
						End If

						If Not graphicsImage Is Nothing Then
							graphicsImage.Dispose()
						End If
						If Not BackgroundBitmap Is Nothing Then
							BackgroundBitmap.Dispose()
						End If
						BackgroundBitmap = SwBitmap.CreateBitmap(intWidth, intHeight, Color.White, System.Drawing.Imaging.PixelFormat.Format24bppRgb)

						graphicsImage = Graphics.FromImage(BackgroundBitmap)

					' Draw needs a canvas from an earlier CreateBitmap in this run.
					Case "draw"
						If cmd.Bitmap Is Nothing Then
							strError = "No bitmap was specified or loaded"
							Exit Select
						End If

						If graphicsImage Is Nothing Then
							strError = "There was no CreateBitmap command"
							Exit Select
						End If

						graphicsImage.DrawImage(cmd.Bitmap, cmd.LocationX, cmd.LocationY)

					' DrawAnimated does not draw on the canvas. It places a separate PictureBox
					' over pbxPage1 at the command's offset and loads the image from its file
					' path. Because of this it works without CreateBitmap.
					Case "drawanimated"
						If cmd.Bitmap Is Nothing Then
							strError = "No bitmap was specified or loaded"
							Exit Select
						End If

						Dim pbx As New PictureBox

						pbx.Width = cmd.Bitmap.Width
						pbx.Height = cmd.Bitmap.Height

						pbxPage1.Parent.Controls.Add(pbx)
						PictureBoxes.Add(pbx)

						pbx.Left = pbxPage1.Left + cmd.LocationX
						pbx.Top = pbxPage1.Top + cmd.LocationY

						pbx.ImageLocation = cmd.ImageFullPath
						pbx.BringToFront()

					Case "addtolist"
						Dim strListName As String = cmd.ActionParameters.GetParameterString("ListName", "").Trim
						If strListName = String.Empty Then
							strError = "The AddToList command's 'ListName' parameter was not specified"
							Exit Select
						End If

						If cmd.Bitmap Is Nothing Then
							strError = "No bitmap was specified or loaded"
							Exit Select
						End If

						Dim ListOfImages As List(Of Bitmap)
						' List names are stored lower-cased, so names match case-insensitively.
						' Images keep the order they were added.
						If Not ListsOfImages.ContainsKey(strListName.ToLower) Then
							ListOfImages = New List(Of Bitmap)
							ListsOfImages.Add(strListName.ToLower, ListOfImages)
						Else
							ListOfImages = ListsOfImages.Item(strListName.ToLower)
						End If

						ListOfImages.Add(cmd.Bitmap)

					Case "drawlist"
						Dim strListName As String = cmd.ActionParameters.GetParameterString("ListName", "").Trim
						If strListName = String.Empty Then
							strError = "The AddToList command's 'ListName' parameter was not specified"
							Exit Select
						End If

						' Drawing a list that was never filled skips the command silently rather
						' than reporting an error.
						If ListsOfImages.ContainsKey(strListName.ToLower) = False Then
							Continue For
						End If

						If graphicsImage Is Nothing Then
							strError = "There was no CreateBitmap command"
							Exit Select
						End If

						Dim ListOfImages As List(Of Bitmap) = ListsOfImages.Item(strListName.ToLower)

						Dim intDeltaX As Integer = cmd.ActionParameters.GetParameterInteger("DeltaX", 0)
						Dim intDeltaY As Integer = cmd.ActionParameters.GetParameterInteger("DeltaY", 0)

						Dim intLocationX As Integer = cmd.LocationX
						Dim intLocationY As Integer = cmd.LocationY

						' Each image is offset from the previous one by DeltaX and DeltaY.
						' Starting at x = 100 with DeltaX = 40, images land at 100, 140 and 180.
						For Each bmp As Bitmap In ListOfImages
							graphicsImage.DrawImage(bmp, intLocationX, intLocationY)
							intLocationX += intDeltaX
							intLocationY += intDeltaY
						Next

					Case Else
						strError = "Unknown action '" & cmd.Action & "'"
				End Select
			End If
			If strError <> String.Empty Then
				strError = "Error processing command '" & cmd.ToString & "': " & strError
				Exit For
			End If
		Next

		If Not graphicsImage Is Nothing Then
			graphicsImage.Dispose()
		End If

		' The canvas is shown even when an error stopped processing, so a partially drawn image
		' can appear. When no CreateBitmap ran, the picture boxes keep their previous image.
		If Not BackgroundBitmap Is Nothing Then
			' Assign the bitmap to the picturebox.
			pbxPage1.Image = BackgroundBitmap
			pbxPage2.Image = BackgroundBitmap
		End If

		Return strError
	End Function

End Class
End Namespace
