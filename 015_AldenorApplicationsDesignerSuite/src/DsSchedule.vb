''' <summary>
''' Opens schedule workbooks in a manager form and scans their first worksheet into a
''' DsScheduleScanData. OpenSchedule picks the form by schedule class name. ScanSchedule reads the
''' property table, maps field names to column numbers and collects one part for each row that has a
''' manufacturer part number.
''' </summary>
Public Class DsSchedule

	Public Shared Function OpenSchedule(ByVal dsGlobals As DsGlobals, ByVal strFileName As String, ByVal strScheduleClassName As String) As String
		Dim frm As frmDsScheduleManager
      ' Only the valve schedule class gets its own form; any other name, including an empty one,
      ' uses the generic manager.
      Select Case strScheduleClassName
         Case "Ds.Schedule.ValveSchedule"
            Dim frmValves As New frmDsScheduleManagerValves
            frmValves.Initialize(dsGlobals)
            frm = frmValves
         Case Else
            frm = New frmDsScheduleManagerGeneric
            frm.Initialize(dsGlobals)
      End Select

      Dim strError As String = frm.OpenSchedule(strFileName)
      ' The form is shown only when opening reported no error and the form asks to be shown; the
      ' error text is returned either way.
      If strError <> "" Then
      Else
         If frm.ShowScheduleManagerForm Then
            frm.Show()
         End If
		End If
		Return strError
   End Function

	Public Shared Function ScanSchedule(ByVal xlBook As Microsoft.Office.Interop.Excel.Workbook, ByRef strError As String) As DsScheduleScanData
		Dim dsData As New DsScheduleScanData
		dsData.ScheduleProperties = New DsScheduleProperties
		' On a property table error the function exits and returns Nothing, with the message left
		' in strError.
		strError = dsData.ScheduleProperties.LoadPropertyTable(xlBook)
		If strError <> "" Then
			Exit Function
		End If

		Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet = CType(xlBook.Worksheets.Item(1), Microsoft.Office.Interop.Excel.Worksheet)
		dsData.WorksheetName = xlSheet.Name

		' A column number of 0 means the field is not defined; every field except MfgPartNumber is
		' optional and is skipped when its column is 0.
		Dim lPartNumberColumn As Integer = dsData.ScheduleProperties.Fields.GetFieldColumnNumber("MfgPartNumber")
		Dim lTagColumn As Integer = dsData.ScheduleProperties.Fields.GetFieldColumnNumber("BomTag")
		Dim lQuantityColumn As Integer = dsData.ScheduleProperties.Fields.GetFieldColumnNumber("Quantity")
		Dim lSystemColumn As Integer = dsData.ScheduleProperties.Fields.GetFieldColumnNumber("System")
		Dim lValvePipingDetailColumn As Integer = dsData.ScheduleProperties.Fields.GetFieldColumnNumber("ValvePipingDetail")
		Dim lValvePartActuatorColumn As Integer = dsData.ScheduleProperties.Fields.GetFieldColumnNumber("ValvePartActuator")
		Dim lManufacturerColumn As Integer = dsData.ScheduleProperties.Fields.GetFieldColumnNumber("MfgName")
		Dim lDescriptionColumn As Integer = dsData.ScheduleProperties.Fields.GetFieldColumnNumber("Description")

		If lPartNumberColumn = 0 Then
			strError = "There is no MfgPartNumber column defined"
			Exit Function
		End If

		Dim rcUsed As System.Drawing.Rectangle = Office.SwExcel.Worksheet.GetUsedArea(xlSheet)
		Dim l As Integer
		Dim lMaxEmptyRows As Integer
		' Each row with a part number resets the blank-row counter, and ten blank part numbers in
		' a row end the scan early. For example, with parts through row 20 and blanks in rows 21
		' to 30, the scan stops at row 30.
		For l = dsData.ScheduleProperties.DataFirstRowNumber To rcUsed.Bottom
			Dim strPartNumber As String = Office.SwExcel.Cell.GetCellStringValue(xlSheet, l, lPartNumberColumn).Trim
			If strPartNumber <> "" Then
				Dim dsPart As New DsScheduleScanPart
				dsPart.PartNumber = strPartNumber
				If lTagColumn <> 0 Then dsPart.BomTag = Office.SwExcel.Cell.GetCellStringValue(xlSheet, l, lTagColumn).Trim
				If lSystemColumn <> 0 Then dsPart.System = Office.SwExcel.Cell.GetCellStringValue(xlSheet, l, lSystemColumn).Trim
				If lQuantityColumn <> 0 Then dsPart.Quantity = Office.SwExcel.Cell.GetCellDoubleValue(xlSheet, l, lQuantityColumn)
				If lManufacturerColumn <> 0 Then dsPart.MfgName = Office.SwExcel.Cell.GetCellStringValue(xlSheet, l, lManufacturerColumn).Trim
				If lDescriptionColumn <> 0 Then dsPart.Description = Office.SwExcel.Cell.GetCellStringValue(xlSheet, l, lDescriptionColumn).Trim
				If lValvePipingDetailColumn <> 0 Then dsPart.ValvePipingDetail = Office.SwExcel.Cell.GetCellStringValue(xlSheet, l, lValvePipingDetailColumn).Trim
				If lValvePartActuatorColumn <> 0 Then dsPart.ValvePartActuator = Office.SwExcel.Cell.GetCellStringValue(xlSheet, l, lValvePartActuatorColumn).Trim

				dsData.ScanParts.Add(dsPart)
				' Systems collects each non-empty System value once.
				If dsPart.System <> "" Then Types.SwArrayList.AddUnique(dsData.Systems, dsPart.System, -1)
				lMaxEmptyRows = 0
			Else
				lMaxEmptyRows = lMaxEmptyRows + 1
				If lMaxEmptyRows = 10 Then
					Exit For
				End If
			End If
		Next l
		If strError <> "" Then Return Nothing
		Return dsData
	End Function

End Class

''' <summary>
''' Result of ScanSchedule: the property table, the first worksheet's name, the scanned parts as
''' DsScheduleScanPart items and the distinct System values.
''' </summary>
Public Class DsScheduleScanData
	Public Property ScheduleProperties As DsScheduleProperties
	Public Property WorksheetName As String
	Public Property ScanParts As ArrayList = New ArrayList
	Public Property Systems As ArrayList = New ArrayList
End Class
