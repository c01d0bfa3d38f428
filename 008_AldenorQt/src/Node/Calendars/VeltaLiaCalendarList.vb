' Loads calendar nodes from the rows of a spreadsheet worksheet, keeps them as a list, gives
' re-ordered copies, and links GCM-type calendars to blocks on their devices. LoadFromDatabase
' fills the list first. MatchUpGcmBlocks then needs a device list whose block lists are already
' filled. It sets references that point both ways between each matched calendar and its block.
Imports Microsoft.VisualBasic
Imports Aldenor.Data
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Gcm
Imports System
Imports System.Collections.Generic
Imports System.Data

Namespace Node.Calendars
	Public Class VeltaLiaCalendarList
		Inherits List(Of VeltaLiaCalendarNode)
		Implements IVeltaLiaNodeList

		Public Sub New()
		End Sub

		Public Function LoadFromDatabase(ByVal strXlsFileName As String, ByVal strXlsWorksheetName As String) As String
			Dim dt As DataTable
			Dim strSql, msg As String
			Dim qtCalendar As VeltaLiaCalendarNode
			Dim dr As DataRow

			msg = String.Empty
			Dim sw As New SwDbConnection(strXlsFileName)
			' The 'Generate' column is used as a flag to indicate which rows should be included
			strSql = "SELECT * FROM [" + Replace(strXlsWorksheetName, "]", "") + "$] WHERE Generate <> ''"
			' Any error text comes back through msg. When no table is returned, nothing is added
			' and that text is passed on.
			dt = sw.ExecuteDataTable(strSql, "Calendars", msg)
			If dt Is Nothing Then
			Else
				For Each dr In dt.Rows
					qtCalendar = New VeltaLiaCalendarNode(dr)
					' Rows whose node has an empty calendar name are dropped. Rows are appended
					' without clearing, so a second load adds them again.
					If qtCalendar.CalendarName = String.Empty Then
					Else
						Add(qtCalendar)
					End If
				Next dr
			End If
			Return msg
		End Function

		Public Function SortByEsDisplayOrder() As VeltaLiaCalendarList
			Dim listSorted As List(Of VeltaLiaCalendarNode)
			Dim listCalendars As VeltaLiaCalendarList
			Dim qtCalendar As VeltaLiaCalendarNode

			' The result is a new list of this type, so callers keep the list methods; the same
			' node references are shared by both lists.
			listSorted = VeltaLiaNodeList.SortByProperty(Of VeltaLiaCalendarNode)(Me, "PmGenEsDisplayOrder")
			listCalendars = New VeltaLiaCalendarList

			For Each qtCalendar In listSorted
				listCalendars.Add(qtCalendar)
			Next qtCalendar

			Return listCalendars
		End Function

		Public Function SortByUncDisplayOrder() As VeltaLiaCalendarList
			Dim listSorted As List(Of VeltaLiaCalendarNode)
			Dim listCalendars As VeltaLiaCalendarList
			Dim qtCalendar As VeltaLiaCalendarNode

			listSorted = VeltaLiaNodeList.SortByProperty(Of VeltaLiaCalendarNode)(Me, "PmGenUncDisplayOrder")
			listCalendars = New VeltaLiaCalendarList

			For Each qtCalendar In listSorted
				listCalendars.Add(qtCalendar)
			Next qtCalendar

			Return listCalendars
		End Function

		Public Function MatchUpGcmBlocks(ByVal gcms As VeltaLiaGcmDeviceList) As String
			Dim qtGcm As VeltaLiaGcmDeviceNode
			Dim qtBlock As AsdBlocks.VeltaLiaAsdBlockNode
			Dim msg As String
			Dim qtCalendar As VeltaLiaCalendarNode

			msg = String.Empty
			For Each qtCalendar In Me
				' Only GCM-type calendars are matched. A calendar with no device of that name is
				' passed over without error.
				If qtCalendar.CalendarType.Value = VeltaLiaCalendarType.Gcm Then
					For Each qtGcm In gcms
						' Names are compared after ToLower, so "GCM1" matches "gcm1". The first
						' device with that name decides the result.
						If qtGcm.GcmName.ToLower = qtCalendar.GcmName.Value.ToLower Then
							qtBlock = qtGcm.AsdBlockList.FindByBlockTypeAndName(qtCalendar.GcmBlockType.Value, qtCalendar.GcmBlockName.Value)
							If qtBlock Is Nothing Then
								msg = "Unable to find block " + qtGcm.GcmName + ":" + qtCalendar.GcmBlockType.Value + ":" + qtCalendar.GcmBlockName.Value + " for Calendar " + qtCalendar.CalendarName
								' The method returns at the first missing block, so calendars
								' before it stay linked and later ones are left untouched.
								Return msg
							Else
								qtCalendar.AsdBlock = qtBlock
								qtCalendar.GcmDevice = qtGcm
								qtBlock.Calendar = qtCalendar
								Exit For
							End If
						End If
					Next qtGcm
				End If
			Next qtCalendar
			' An empty string means every GCM calendar that had a named device found its block.
			Return msg
		End Function

	End Class 'VeltaLiaCalendarList
End Namespace 'Calendars
