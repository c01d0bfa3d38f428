' Holds schedule nodes read from an Excel worksheet and links them to GCM devices, ASD blocks and
' calendars. LoadFromDatabase queries the sheet through SwDbConnection, keeping rows with a
' non-empty Generate cell and a schedule name. MatchUpGcmBlocks and MatchUpCustomCalendars run
' afterwards against device and calendar lists, and each returns at its first error. The sort
' methods build new lists and leave this one in its original order. VeltaLiaDxScheduleType is an
' empty subclass that binds VeltaLiaDxEnum to VeltaLiaScheduleType.
Option Explicit On
Option Strict On
Imports System.Data
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Data
Imports Aldenor.Qt.Node.Devices.Gcm
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Calendars
Imports Aldenor.Qt.Dx

Namespace Node.Schedules
  Public Class VeltaLiaScheduleList
    Inherits List(Of VeltaLiaScheduleNode)
    Implements IVeltaLiaNodeList

#Region "Public functions"
    Public Function LoadFromDatabase(strXlsFileName As String, strXlsWorksheetName As String) As String
      Dim sqlConnection As SwDbConnection
      Dim dtSchedules As DataTable
      Dim strSqlCommand As String
      Dim strError As String = String.Empty
      Dim drSchedule As DataRow
      Dim qtSchedule As VeltaLiaScheduleNode

      sqlConnection = New SwDbConnection(strXlsFileName)
      ' "]" is removed so the sheet name cannot close the bracket early; for example, "Sched]1"
      ' becomes [Sched1$].
      strSqlCommand = "SELECT * FROM [" & Replace(strXlsWorksheetName, "]", "") & "$] WHERE Generate <> ''"
      dtSchedules = sqlConnection.ExecuteDataTable(strSqlCommand, "Schedules", strError)
      ' A null table signals failure, and the error from ExecuteDataTable is passed back.
      If dtSchedules Is Nothing Then
        Return strError
      End If

      For Each drSchedule In dtSchedules.Rows
        qtSchedule = New VeltaLiaScheduleNode(drSchedule)
        ' Rows that yield an empty ScheduleName are skipped without an error.
        If qtSchedule.ScheduleName = String.Empty Then
          Continue For
        Else
          Add(qtSchedule)
        End If
      Next

      Return strError
    End Function

    Public Function FindByScheduleName(strScheduleName As String) As VeltaLiaScheduleNode
      Dim qtSchedule As VeltaLiaScheduleNode

      ' The search name is lowercased once, so matching is case-insensitive and returns the first
      ' hit.
      strScheduleName = strScheduleName.ToLower
      For Each qtSchedule In Me
        If qtSchedule.ScheduleName.ToLower = strScheduleName Then
          Return qtSchedule
        End If
      Next

      Return Nothing

    End Function

    Public Function SortByEsDisplayOrder() As VeltaLiaScheduleList
      Dim listSorted As List(Of VeltaLiaScheduleNode)
      Dim scheduleResult As New VeltaLiaScheduleList
      Dim qtSchedule As VeltaLiaScheduleNode

      ' Sorts by the property given by its name as a string, then copies the result into a new
      ' VeltaLiaScheduleList so the list type is kept.
      listSorted = VeltaLiaNodeList.SortByProperty(Me, "PmGenEsDisplayOrder")
      For Each qtSchedule In listSorted
        scheduleResult.Add(qtSchedule)
      Next

      Return scheduleResult
    End Function

    Public Function SortByUncDisplayOrder() As VeltaLiaScheduleList
      Dim listSorted As List(Of VeltaLiaScheduleNode)
      Dim scheduleResult As New VeltaLiaScheduleList
      Dim qtSchedule As VeltaLiaScheduleNode

      listSorted = VeltaLiaNodeList.SortByProperty(Me, "PmGenUncDisplayOrder")
      For Each qtSchedule In listSorted
        scheduleResult.Add(qtSchedule)
      Next

      Return scheduleResult
    End Function

    Public Function MatchUpGcmBlocks(gcms As VeltaLiaGcmDeviceList) As String
      Dim strError As String = String.Empty
      Dim gcmDevice As VeltaLiaGcmDeviceNode
      Dim asdBlock As VeltaLiaAsdBlockNode

      For Each schedNode As VeltaLiaScheduleNode In Me
        ' Only Gcm schedules are linked; a Gcm schedule with no device of the same name stays
        ' unlinked and produces no error.
        If Not schedNode.ScheduleType.Value = VeltaLiaScheduleType.Gcm Then
          Continue For
        End If

        For Each gcmDevice In gcms
          If Not gcmDevice.GcmName.ToLower = schedNode.GcmName.Value.ToLower Then
            Continue For
          End If

          asdBlock = gcmDevice.AsdBlockList.FindByBlockTypeAndName(schedNode.GcmBlockType.Value, schedNode.GcmBlockName.Value)
          ' A missing block aborts the whole pass; schedules linked earlier keep their links.
          If asdBlock Is Nothing Then
            strError = "Unable to find block " & gcmDevice.GcmName & ":" & schedNode.GcmBlockType.Value & ":" & schedNode.GcmBlockName.Value & " for Schedule " & schedNode.ScheduleName
            Return strError
          End If

          ' Links run both ways: the schedule points to its block and device, and the block points
          ' back to the schedule.
          schedNode.AsdBlock = asdBlock
          schedNode.GcmDevice = gcmDevice

          asdBlock.Schedule = schedNode
          ' Only the first device with a matching name is used.
          Exit For
        Next

      Next

      Return strError
    End Function

    Public Function MatchUpCustomCalendars(listCalendars As VeltaLiaCalendarList) As String
      Dim strError As String = String.Empty

      For Each schedNode As VeltaLiaScheduleNode In Me
        ' FindCalendar fills strError, and the first schedule whose calendar is not found ends the
        ' pass.
        If schedNode.FindCalendar(listCalendars, strError) Is Nothing Then
          Return strError
        End If
      Next

      Return strError
    End Function

#End Region

  End Class

  Public Class VeltaLiaDxScheduleType
    Inherits VeltaLiaDxEnum(Of VeltaLiaScheduleType)

  End Class
End Namespace
