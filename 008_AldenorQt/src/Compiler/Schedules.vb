' Builds the Niagara calendar and schedule nodes of a compiled project as XML: in the ES station
' or in loaded UNC stations, each with a Gx status page, and then in every GCM's destination UNCs.
' CreateSchedulesAndCalendarsInEsAndUncs is the entry point. It first matches schedules and
' calendars to GCM blocks, then runs the ES or loaded-UNC pass that the project type selects, and
' then always runs the per-GCM UNC pass. Each pass builds calendars before schedules, because
' every built node is stored back on its calendar or schedule object and later links read those
' stored nodes. Errors come back as a message string, empty on success, and the first error ends
' the run with the nodes made so far left in the XML.
Imports Aldenor.Data, _
  Aldenor.Qt.Node.Calendars, _
  Aldenor.Qt.Node.Containers, _
  Aldenor.Qt.Node.Devices.Asd.AsdBlocks, _
  Aldenor.Qt.Node.Devices.Gcm, _
  Aldenor.Qt.Node.Devices.Hci, _
  Aldenor.Qt.Node.Devices.Niagara, _
  Aldenor.Qt.Node.Devices.Slv, _
  Aldenor.Qt.Node.Schedules, _
  Aldenor.Types, _
  Aldenor.Xml, _
  Aldenor.Qt.Compiler, _
  Aldenor.Qt.Node.Devices.Niagara.VeltaLiaNiagaraXmlFile
Imports System.Xml

Namespace Compiler
  ''' <summary>
  ''' Stateless: every member is Shared, and all layout state lives in local cursors or in the UNC,
  ''' calendar and schedule objects that are passed in.
  ''' </summary>
  Public Class Schedules
#Region "Create Niagara Nodes..."
    ''' <summary>
    ''' Wraps the node factory with the calendar node type and the coreRuntime module; xmlProperties
    ''' is passed ByRef straight through, so the caller gets back whatever properties element the
    ''' factory leaves in it.
    ''' </summary>
    Public Shared Function CreateCalendarNode(ByVal strNodeName As String, ByVal xmlParent As XmlElement, _
        ByVal intX As Integer, ByVal intY As Integer, _
        Optional ByRef xmlProperties As XmlElement = Nothing) As XmlElement
      Return VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlParent, strNodeName, "tridium.apps.CalendarNode", "coreRuntime", intX, intY, String.Empty, xmlProperties)
    End Function
    ''' <summary>
    ''' Creates a schedule node and, when OSS parameters are given, appends day event lists under
    ''' xmlProperties as the factory leaves it: one element for each weekday index from 0 to 6, then
    ''' holidaySchedule/dailySchedule/eventList for index 7. When paramsOss is Nothing, the node is
    ''' returned with no day lists.
    ''' </summary>
    Public Shared Function CreateScheduleNode(ByVal strNodeName As String, ByVal xmlParent As XmlElement, _
      ByVal intX As Integer, ByVal intY As Integer, _
      ByVal paramsOss As VeltaLiaScheduleOssParameters, _
      Optional ByRef xmlProperties As XmlElement = Nothing) As XmlElement
      Dim xmlSchedule As XmlElement = VeltaLiaNiagaraXmlFile.Node.CreateNode(xmlParent, strNodeName, "tridium.apps.ScheduleNode", "coreRuntime", intX, intY, String.Empty, xmlProperties)
      Dim xmlEventListElement As XmlElement = Nothing
      Dim xmlDailyScheduleElement As XmlElement = Nothing
      Dim xmlProperty As XmlElement
      Dim xmlChild As XmlElement
      Dim strDayOfWeek As String
      If Not (paramsOss Is Nothing) Then
        For intDay As Integer = 0 To 6
          ' The standard day list is read at intDay + 1, so indices 0 to 6 map to list entries 1
          ' to 7; the lower-cased name becomes the element name.
          strDayOfWeek = SwString.StandardListOf(SwString.StandardListNames.DayOfWeek)(intDay + 1).ToLower
          ' Each day element holds one eventList, which the entry writer fills.
          xmlProperty = SwXml.CreateChildElementNode(xmlProperties, strDayOfWeek)
          xmlEventListElement = SwXml.CreateChildElementNode(xmlProperty, "eventList")
          CreateScheduleNodeEntryTimes(paramsOss, xmlEventListElement, intDay)
        Next
        ' The holiday schedule sits one level deeper than the weekdays and uses day index 7, so
        ' the parameters object must answer for eight indices.
        xmlProperty = SwXml.CreateChildElementNode(xmlProperties, "holidaySchedule")
        xmlDailyScheduleElement = SwXml.CreateChildElementNode(xmlProperty, "dailySchedule")
        xmlChild = SwXml.CreateChildElementNode(xmlDailyScheduleElement, "eventList")
        CreateScheduleNodeEntryTimes(paramsOss, xmlChild, 7)
      End If
      Return xmlSchedule
    End Function
    ''' <summary>
    ''' Writes one day's occupancy as BooleanTimeValueType entries, each a time and a true/false
    ''' value, in ascending time order. The branches decide whether the day opens occupied at
    ''' midnight and in which order the two transitions fall.
    ''' </summary>
    Private Shared Sub CreateScheduleNodeEntryTimes(ByVal paramsOss As VeltaLiaScheduleOssParameters, ByVal xmlEventList As XmlElement, ByVal intDay As Integer)
      Dim xmlEntry, xmlEntryFalse, xmlEntryTrue, xmlEntry2False, xmlEntry2True As XmlElement

      ' An unspecified day becomes a single unoccupied entry at midnight, and an all-day one
      ' becomes a single occupied entry at midnight; neither branch writes the occupancy or vacate
      ' time.
      If Not paramsOss.DaySpecified(intDay) Then
        xmlEntry = SwXml.CreateChildElementNode(xmlEventList, "BooleanTimeValueType")
        SwXml.SetChildNodeText(xmlEntry, "time", "00:00", True)
        SwXml.SetChildNodeText(xmlEntry, "value", "false", True)

      ElseIf paramsOss.OnAllDay(intDay) Then
        xmlEntry = SwXml.CreateChildElementNode(xmlEventList, "BooleanTimeValueType")
        SwXml.SetChildNodeText(xmlEntry, "time", "00:00", True)
        SwXml.SetChildNodeText(xmlEntry, "value", "true", True)

      Else
        ' Occupancy later than vacate means the occupied period wraps past midnight. This test
        ' compares the full DateTime values, while the midnight checks below use only TimeOfDay.
        ' Equal times take the Else branch.
        If paramsOss.OccTime(intDay) > paramsOss.VacTime(intDay) Then

          ' Example: occupy at 22:00 and vacate at 06:00 give true at 00:00, false at 06:00 and
          ' true at 22:00. If vacate is exactly midnight, the leading entry is not written, since
          ' the false entry at the vacate time already sits at 00:00.
          If paramsOss.VacTime(intDay).TimeOfDay.Ticks > 0 Then
            xmlEntry = SwXml.CreateChildElementNode(xmlEventList, "BooleanTimeValueType")
            SwXml.SetChildNodeText(xmlEntry, "time", "00:00", True)
            SwXml.SetChildNodeText(xmlEntry, "value", "true", True)
          End If

          xmlEntryFalse = SwXml.CreateChildElementNode(xmlEventList, "BooleanTimeValueType")
          ' In the wrap-around case the vacate entry comes before the occupancy entry, which keeps
          ' the list in time order.
          SwXml.SetChildNodeText(xmlEntryFalse, "time", SwDate.Format(paramsOss.VacTime(intDay), "hh:mm"), True)
          SwXml.SetChildNodeText(xmlEntryFalse, "value", "false", True)

          xmlEntryTrue = SwXml.CreateChildElementNode(xmlEventList, "BooleanTimeValueType")
          SwXml.SetChildNodeText(xmlEntryTrue, "time", SwDate.Format(paramsOss.OccTime(intDay), "hh:mm"), True)
          SwXml.SetChildNodeText(xmlEntryTrue, "value", "true", True)

        Else
          ' Example: occupy at 07:00 and vacate at 18:00 give false at 00:00, true at 07:00 and
          ' false at 18:00. With occupancy at midnight no leading false is written, and equal
          ' times give a true and then a false at the same time.
          If paramsOss.OccTime(intDay).TimeOfDay.Ticks > 0 Then
            xmlEntry = SwXml.CreateChildElementNode(xmlEventList, "BooleanTimeValueType")
            SwXml.SetChildNodeText(xmlEntry, "time", "00:00", True)
            SwXml.SetChildNodeText(xmlEntry, "value", "false", True)
          End If

          ' Here occupancy comes first, because it is the earlier time.
          xmlEntry2True = SwXml.CreateChildElementNode(xmlEventList, "BooleanTimeValueType")
          SwXml.SetChildNodeText(xmlEntry2True, "time", SwDate.Format(paramsOss.OccTime(intDay), "hh:mm"), True)
          SwXml.SetChildNodeText(xmlEntry2True, "value", "true", True)

          xmlEntry2False = SwXml.CreateChildElementNode(xmlEventList, "BooleanTimeValueType")
          SwXml.SetChildNodeText(xmlEntry2False, "time", SwDate.Format(paramsOss.VacTime(intDay), "hh:mm"), True)
          SwXml.SetChildNodeText(xmlEntry2False, "value", "false", True)

        End If
      End If
    End Sub
#End Region

    ''' <summary>
    ''' Runs the whole schedule step and returns the first error message, or an empty string.
    ''' </summary>
    Public Shared Function CreateSchedulesAndCalendarsInEsAndUncs(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal intGxPageRowsToSkip As Integer) As String
      Dim strError As String = String.Empty
      Dim msgs As New SwMessageCollection

      ' Schedules are matched before calendars; either error is returned unchanged before any node
      ' is built.
      strError = pmcParams.Schedules.MatchUpGcmBlocks(pmcParams.Gcms)
      If strError <> String.Empty Then Return strError

      strError = pmcParams.Calendars.MatchUpGcmBlocks(pmcParams.Gcms)
      If strError <> String.Empty Then Return strError

      ' Only LoadedEs and LoadedUncs build anything here; Full, like any other project type, goes
      ' straight on to the UNC pass below.
      Select Case pmcParams.ProjectType
        Case VeltaLiaPmcProjectType.LoadedEs
          strError = CreateSchedulesAndCalendarsInEs(pmcParams, intGxPageRowsToSkip)
          If strError <> String.Empty Then Return strError

        Case VeltaLiaPmcProjectType.LoadedUncs
          ' Each loaded UNC gets its own pass, and the first failing UNC ends the run before later
          ' UNCs are built.
          For Each qtUnc As VeltaLiaNiagaraDeviceNode In pmcParams.Uncs
            strError = CreateSchedulesAndCalendarsInLoadedUnc(pmcParams, qtUnc, intGxPageRowsToSkip)
            If strError <> String.Empty Then Return strError
          Next

        Case VeltaLiaPmcProjectType.Full

      End Select

      ' The per-GCM UNC pass runs for every project type. In LoadedUncs mode it adds no nodes, but
      ' it still checks calendar blocks and still rejects Custom calendars.
      strError = CreateSchedulesAndCalendarsInUncs(pmcParams)
      If strError <> String.Empty Then Return strError

      Return strError
    End Function

    ''' <summary>
    ''' Lays out calendars and then schedules in the ES station, each with an indicator and label on
    ''' a Gx_Schedules page in the same container, and stores every built node on its calendar or
    ''' schedule object.
    ''' </summary>
    Private Shared Function CreateSchedulesAndCalendarsInEs(ByVal pmcParams As VeltaLiaCompilerParameters, _
      ByVal intGxPageRowsToSkip As Integer) As String
      Dim strError As String = String.Empty
      Dim qtStation As VeltaLiaNiagaraDeviceNode = pmcParams.Es
      Dim listPaths As New List(Of String)
      Dim intCount As Integer

      ' The code builds either one shared container or one container per GCM. The per-GCM paths
      ' are added in pmcParams.Gcms order, so the index that FindIndexByGcmName returns below is
      ' also the slot of that GCM's container, page and cursors.
      If Not pmcParams.SeparateSchedulesInEsByGcm Then
        listPaths.Add(qtStation.StationName.Value & "/Schedules")
      Else
        For Each qtGcm As VeltaLiaGcmDeviceNode In pmcParams.Gcms
          listPaths.Add(qtStation.StationName.Value & "/Schedules_" & VeltaLiaNiagaraXmlFile.Node.CleanNodeName(qtGcm.GcmName, "X_"))
        Next
      End If
      intCount = listPaths.Count
      ' Four parallel arrays with one slot per path; slot i of each belongs to listPaths(i).
      Dim xmlSchedContainer(intCount - 1) As XmlElement
      Dim xmlGxSchedulesPage(intCount - 1) As XmlElement
      Dim cursorScheds(intCount - 1) As SwCursor
      Dim cursorSchedGxs(intCount - 1) As SwCursor

      For intIdx As Integer = 0 To intCount - 1
        ' A missing container is created, and a Nothing result ends the pass with the path in the
        ' message.
        xmlSchedContainer(intIdx) = VeltaLiaNiagaraXmlFile.Container.GetContainerNodeAndEnsureExists(qtStation.StationManager.XmlStation, listPaths(intIdx), qtStation.StationManager.ParentContainerCursors)
        If xmlSchedContainer(intIdx) Is Nothing Then
          strError = "Unable to find or create schedule container in ES: '" & listPaths(intIdx) & "'"
          GoTo ExitSub
        End If
        VeltaLiaNiagaraXmlFile.Node.SetSize(xmlSchedContainer(intIdx), 1500, 1500)

        ' Each container has two cursors: cursorScheds places the Gx page and the calendar and
        ' schedule nodes, and cursorSchedGxs places indicators inside the page. Both restart from
        ' the same values in every container.
        cursorScheds(intIdx) = New SwCursor(64, 16, 900, 916 + 454 + 20, 160, 112)
        cursorSchedGxs(intIdx) = New SwCursor(0, 16, 672, 888 + 512, 144, 112)

        ' The Gx page takes the node cursor's first position in the container.
        Dim paramsGxPage As New Gx.GxPageNodeParams(qtStation.StationManager, "Gx_Schedules", cursorScheds(intIdx).XInt, cursorScheds(intIdx).YInt, 800, 1500)
        xmlGxSchedulesPage(intIdx) = Gx.CreateGxPage(xmlSchedContainer(intIdx), paramsGxPage)

        ' Moving past the page keeps the first calendar from landing on it.
        cursorScheds(intIdx).MoveNextRowOrColumn(True)

        VeltaLiaNiagaraXmlFile.Node.SetSize(xmlGxSchedulesPage(intIdx), 800, 1500)
        ' Leaves intGxPageRowsToSkip empty rows at the top of the page: with 2 the Gx cursor moves
        ' twice before the first indicator, and with zero or less it does not move at all.
        For intPageRow As Integer = 1 To intGxPageRowsToSkip
          cursorSchedGxs(intIdx).MoveNextRowOrColumn(True)
        Next
      Next

      ' Calendars go before schedules, because each schedule's holidayOverride link below reads
      ' the PmGenXmlCalendarEs set in this loop.
      For Each qtCalendar As VeltaLiaCalendarNode In pmcParams.Calendars.SortByEsDisplayOrder
        ' Without per-GCM containers, every calendar goes to slot 0.
        Dim intGcmIndex As Integer = SwInteger.IIf(pmcParams.SeparateSchedulesInEsByGcm, pmcParams.Gcms.FindIndexByGcmName(qtCalendar.GcmName.Value), 0)
        Dim xmlCalendar As XmlElement = Nothing

        ' Create Niagara Schedule node in ES
        Dim strCalendarName As String = VeltaLiaNiagaraXmlFile.Node.CleanNodeName("Calendar_" & qtCalendar.CalendarName, "X_")
        xmlCalendar = CreateCalendarNode(strCalendarName, xmlSchedContainer(intGcmIndex), cursorScheds(intGcmIndex).XInt, cursorScheds(intGcmIndex).YInt)
        cursorScheds(intGcmIndex).MoveNext()

        ' Create Gx indicators in GxPage
        Dim cursorGxs As SwCursor = cursorSchedGxs(intGcmIndex)
        Dim strSchedulesIcons As String = "/tridiumx/images/boolean/"
        Dim xmlProperty As XmlElement = Nothing
        ' The indicator sits 32 units right of the cursor and its label 64 units down, so one
        ' cursor step holds both. The properties element comes back ByRef and gets
        ' hyperlinkOnClick set to binding.
        Dim xmlScheduleGxBoolean As XmlElement = VeltaLiaNiagaraXmlFile.Gx.CreateGxBooleanObject(xmlGxSchedulesPage(intGcmIndex), "GxBoolean_" & strCalendarName & "_Sched", _
          cursorGxs.XInt + 32, cursorGxs.YInt, 64, 66, strSchedulesIcons & "scheduleOn.gif", strSchedulesIcons & "scheduleOff.gif", _
          xmlProperty)
        SwXml.SetChildNodeText(xmlProperty, "hyperlinkOnClick", "binding", True)
        Dim xmlScheduleGxText As XmlElement = VeltaLiaNiagaraXmlFile.Gx.CreateGxTextObject(xmlGxSchedulesPage(intGcmIndex), "GxText_" & strCalendarName & "_Sched", _
          cursorGxs.XInt, cursorGxs.YInt + 64, 128, _
          20, qtCalendar.DisplayName.Value)
        cursorGxs.MoveNext()

        ' Link Schedule to its Gx elements
        Links.AddUiLink(xmlCalendar, "statusOutput", xmlScheduleGxBoolean, "binding")
        ' Stored for the schedule links below and, in a Full compile, for the UNC subscription
        ' links made later.
        qtCalendar.PmGenXmlCalendarEs = xmlCalendar
      Next

      ' After the last calendar, both cursors of every container start a new row or column, so
      ' schedules begin apart from calendars, even in containers that received no calendar.
      For intIdx As Integer = 0 To intCount - 1
        cursorScheds(intIdx).MoveNextRowOrColumn(False)
        cursorSchedGxs(intIdx).MoveNextRowOrColumn(False)
      Next

      ' Schedules are validated as they are built, so an invalid one ends the pass after the
      ' earlier schedules have already been added to the XML.
      For Each qtSchedule As VeltaLiaScheduleNode In pmcParams.Schedules.SortByEsDisplayOrder
        Dim intGcmIndex As Integer = SwInteger.IIf(pmcParams.SeparateSchedulesInEsByGcm, pmcParams.Gcms.FindIndexByGcmName(qtSchedule.GcmName.Value), 0)
        Select Case qtSchedule.ScheduleType.Value
          Case VeltaLiaScheduleType.Gcm
            ' Gcm schedules keep whatever OssParameters they already hold; only their block
            ' is checked here.
            If qtSchedule.AsdBlock IsNot Nothing AndAlso qtSchedule.AsdBlock.GraphPageRootBlock IsNot Nothing Then
              ' We're good

            Else
              strError = "Cannot find GCM block for Schedule '" & qtSchedule.ScheduleName & "'"
              GoTo ExitSub
            End If

          ' A Custom schedule always gets a fresh parameters object parsed from the
          ' CustomScheduleTimes column, replacing anything it held; a parse error is returned with
          ' the schedule name in front.
          Case VeltaLiaScheduleType.Custom
            Dim strOssString As String = SwDataRow.GetStringValue(qtSchedule.DataRow, "CustomScheduleTimes", "", "")
            qtSchedule.OssParameters = New VeltaLiaScheduleOssParameters
            strError = qtSchedule.OssParameters.LoadScheduleFromString(strOssString)
            If strError <> String.Empty Then
              strError = "Invalid Custom Schedule for '" & qtSchedule.ScheduleName & "': " & strError
              GoTo ExitSub
            End If

          Case Else
            ' The message shows the raw ScheduleType column text rather than the enum value.
            strError = "Unknown Schedule type '" & SwDataRow.GetStringValue(qtSchedule.DataRow, "ScheduleType", "", "") & "' for schedule '" & qtSchedule.ScheduleName & "'"
            GoTo ExitSub

        End Select

        ' The schedule name is cleaned with the X_ replacement and then prefixed with Sched_ for
        ' the node name; the Gx names use the cleaned name too.
        Dim strScheduleName As String = VeltaLiaNiagaraXmlFile.Node.CleanNodeName(qtSchedule.ScheduleName, "X_")

        ' Create Niagara Schedule node in ES
        Dim xmlSchedule As XmlElement = CreateScheduleNode("Sched_" & strScheduleName, xmlSchedContainer(intGcmIndex), cursorScheds(intGcmIndex).XInt, cursorScheds(intGcmIndex).YInt, qtSchedule.OssParameters)
        cursorScheds(intGcmIndex).MoveNext()

        ' Cretae links (Calendar --> Schedule.holidayOverride)
        If qtSchedule.Calendar IsNot Nothing Then
          ' Feeds the calendar node built in the loop above into this schedule's holidayOverride
          ' input.
          Links.AddSmartLink(xmlSchedule, "holidayOverride", qtSchedule.Calendar.PmGenXmlCalendarEs, "statusOutput")
        End If

        ' Create Gx indicators in GxPage
        Dim cursorGxs As SwCursor = cursorSchedGxs(intGcmIndex)
        Dim strSchedulesIcons As String = "/tridiumx/images/boolean/"
        Dim xmlProperty As XmlElement = Nothing
        Dim xmlScheduleGxBoolean As XmlElement = VeltaLiaNiagaraXmlFile.Gx.CreateGxBooleanObject(xmlGxSchedulesPage(intGcmIndex), "GxBoolean_" & strScheduleName & "_Sched", _
          cursorGxs.XInt + 32, cursorGxs.YInt, 64, 66, strSchedulesIcons & "scheduleOn.gif", strSchedulesIcons & "scheduleOff.gif", _
          xmlProperty)
        SwXml.SetChildNodeText(xmlProperty, "hyperlinkOnClick", "binding", True)
        Dim xmlScheduleGxText1 As XmlElement = VeltaLiaNiagaraXmlFile.Gx.CreateGxTextObject(xmlGxSchedulesPage(intGcmIndex), "GxText_" & strScheduleName & "_Sched_1", _
          cursorGxs.XInt, cursorGxs.YInt + 64, 128, _
          20, qtSchedule.DisplayName.Value)
        Dim xmlScheduleGxText2 As XmlElement = Nothing
        ' A second label, 16 units lower at y + 80, is added only when DisplayLocation has text.
        If qtSchedule.DisplayLocation.Value <> String.Empty Then
          xmlScheduleGxText2 = VeltaLiaNiagaraXmlFile.Gx.CreateGxTextObject(xmlGxSchedulesPage(intGcmIndex), "GxText_" & strScheduleName & "_Sched_2", _
          cursorGxs.XInt, cursorGxs.YInt + 80, 128, _
          20, qtSchedule.DisplayLocation.Value)
        End If
        cursorGxs.MoveNext()

        ' Link Schedule to its Gx elements
        Links.AddUiLink(xmlSchedule, "statusOutput", xmlScheduleGxBoolean, "binding")
        ' In a Full compile this is read later as the master end of the UNC subscription link.
        qtSchedule.PmGenXmlScheduleEs = xmlSchedule
      Next
' Every early exit lands here with its message; on success strError is still empty.
ExitSub:
      Return strError
    End Function

    ''' <summary>
    ''' Uses the same layout as the ES pass, but inside one loaded UNC station and only for
    ''' calendars and schedules whose GCM sends to that UNC. Each node is recorded both as the ES
    ''' node and as this UNC's node, so the later per-GCM pass, which skips loaded UNCs, finds it
    ''' already in place.
    ''' </summary>
    Private Shared Function CreateSchedulesAndCalendarsInLoadedUnc(ByVal pmcParams As VeltaLiaCompilerParameters, _
      ByVal qtUnc As VeltaLiaNiagaraDeviceNode, ByVal intGxPageRowsToSkip As Integer) As String
      Dim strError As String = String.Empty
      Dim listPaths As New List(Of String)
      Dim intCount As Integer
      ' Holds the GCMs that got a container, in the same order as listPaths. Indices are looked up
      ' here and not in pmcParams.Gcms, since GCMs that do not target this UNC have no slot.
      Dim qtGcms As New VeltaLiaGcmDeviceList

      If Not pmcParams.SeparateSchedulesInEsByGcm Then
        listPaths.Add(qtUnc.StationName.Value & "/Schedules")
      Else
        For Each qtGcm As VeltaLiaGcmDeviceNode In pmcParams.Gcms
          ' Only GCMs whose destination UNCs include this one get a container.
          If qtGcm.PmGenDestinationUncs.Contains(qtUnc) Then
            listPaths.Add(qtUnc.StationName.Value & "/Schedules_" & VeltaLiaNiagaraXmlFile.Node.CleanNodeName(qtGcm.GcmName, "X_"))
            qtGcms.Add(qtGcm)
          End If
        Next
      End If
      intCount = listPaths.Count
      Dim xmlSchedContainer(intCount - 1) As XmlElement
      Dim xmlGxSchedulesPage(intCount - 1) As XmlElement
      Dim cursorScheds(intCount - 1) As SwCursor
      Dim cursorSchedGxs(intCount - 1) As SwCursor

      For intIdx As Integer = 0 To intCount - 1
        xmlSchedContainer(intIdx) = VeltaLiaNiagaraXmlFile.Container.GetContainerNodeAndEnsureExists(qtUnc.StationManager.XmlStation, listPaths(intIdx), qtUnc.StationManager.ParentContainerCursors)
        If xmlSchedContainer(intIdx) Is Nothing Then
          strError = "Unable to find or create schedule container in ES: '" & listPaths(intIdx) & "'"
          GoTo ExitSub
        End If
        VeltaLiaNiagaraXmlFile.Node.SetSize(xmlSchedContainer(intIdx), 1500, 1500)

        ' These are the same starting cursors and page size as in the ES pass, so every station's
        ' schedule containers share one layout.
        cursorScheds(intIdx) = New SwCursor(64, 16, 900, 916 + 454 + 20, 160, 112)
        cursorSchedGxs(intIdx) = New SwCursor(0, 16, 672, 888 + 512, 144, 112)

        Dim paramsGxPage As New Gx.GxPageNodeParams(qtUnc.StationManager, "Gx_Schedules", cursorScheds(intIdx).XInt, cursorScheds(intIdx).YInt, 800, 1500)
        xmlGxSchedulesPage(intIdx) = Gx.CreateGxPage(xmlSchedContainer(intIdx), paramsGxPage)

        cursorScheds(intIdx).MoveNextRowOrColumn(True)

        VeltaLiaNiagaraXmlFile.Node.SetSize(xmlGxSchedulesPage(intIdx), 800, 1500)
        For intPageRow As Integer = 1 To intGxPageRowsToSkip
          cursorSchedGxs(intIdx).MoveNextRowOrColumn(True)
        Next
      Next

      For Each qtCalendar As VeltaLiaCalendarNode In pmcParams.Calendars.SortByEsDisplayOrder
        ' A calendar whose GCM does not send to this UNC is left to the pass of a UNC it does
        ' target.
        If Not (qtCalendar.GcmDevice.PmGenDestinationUncs.Contains(qtUnc)) Then Continue For

        ' Without per-GCM containers qtGcms stays empty, and every item uses slot 0.
        Dim intGcmIndex As Integer = SwInteger.IIf(pmcParams.SeparateSchedulesInEsByGcm, qtGcms.FindIndexByGcmName(qtCalendar.GcmName.Value), 0)
        Dim xmlCalendar As XmlElement = Nothing

        ' Create Niagara Schedule node in ES
        Dim strCalendarName As String = VeltaLiaNiagaraXmlFile.Node.CleanNodeName("Calendar_" & qtCalendar.CalendarName, "X_")
        xmlCalendar = CreateCalendarNode(strCalendarName, xmlSchedContainer(intGcmIndex), cursorScheds(intGcmIndex).XInt, cursorScheds(intGcmIndex).YInt)
        cursorScheds(intGcmIndex).MoveNext()

        ' Create Gx indicators in GxPage
        Dim cursorGxs As SwCursor = cursorSchedGxs(intGcmIndex)
        Dim strSchedulesIcons As String = "/tridiumx/images/boolean/"
        Dim xmlProperty As XmlElement = Nothing
        Dim xmlScheduleGxBoolean As XmlElement = VeltaLiaNiagaraXmlFile.Gx.CreateGxBooleanObject(xmlGxSchedulesPage(intGcmIndex), "GxBoolean_" & strCalendarName & "_Sched", _
          cursorGxs.XInt + 32, cursorGxs.YInt, 64, 66, strSchedulesIcons & "scheduleOn.gif", strSchedulesIcons & "scheduleOff.gif", _
          xmlProperty)
        SwXml.SetChildNodeText(xmlProperty, "hyperlinkOnClick", "binding", True)
        Dim xmlScheduleGxText As XmlElement = VeltaLiaNiagaraXmlFile.Gx.CreateGxTextObject(xmlGxSchedulesPage(intGcmIndex), "GxText_" & strCalendarName & "_Sched", _
          cursorGxs.XInt, cursorGxs.YInt + 64, 128, 20, qtCalendar.DisplayName.Value)
        cursorGxs.MoveNext()

        ' Link Schedule to its Gx elements
        Links.AddUiLink(xmlCalendar, "statusOutput", xmlScheduleGxBoolean, "binding")
        ' PmGenXmlCalendarEs is overwritten on every UNC pass, so the holidayOverride link below
        ' reads the node from the latest pass that built that calendar.
        qtCalendar.PmGenXmlCalendarEs = xmlCalendar
        ' This per-UNC map entry is what a loaded-UNC project keeps as the UNC's own node.
        qtCalendar.PmGenXmlCalendarUnc.Item(qtUnc) = xmlCalendar

      Next

      For intIdx As Integer = 0 To intCount - 1
        cursorScheds(intIdx).MoveNextRowOrColumn(False)
        cursorSchedGxs(intIdx).MoveNextRowOrColumn(False)
      Next

      For Each qtSchedule As VeltaLiaScheduleNode In pmcParams.Schedules.SortByEsDisplayOrder
        ' Uses the same destination-UNC filter as the calendars.
        If Not (qtSchedule.GcmDevice.PmGenDestinationUncs.Contains(qtUnc)) Then Continue For

        Dim intGcmIndex As Integer = SwInteger.IIf(pmcParams.SeparateSchedulesInEsByGcm, qtGcms.FindIndexByGcmName(qtSchedule.GcmName.Value), 0)

        ' The type checks, Custom parsing and error texts match the ES pass, and a Custom schedule
        ' is parsed again in each UNC it is built in.
        Select Case qtSchedule.ScheduleType.Value
          Case VeltaLiaScheduleType.Gcm
            If qtSchedule.AsdBlock IsNot Nothing AndAlso qtSchedule.AsdBlock.GraphPageRootBlock IsNot Nothing Then
              ' We're good

            Else
              strError = "Cannot find GCM block for Schedule '" & qtSchedule.ScheduleName & "'"
              GoTo ExitSub
            End If

          Case VeltaLiaScheduleType.Custom
            Dim strOssString As String = SwDataRow.GetStringValue(qtSchedule.DataRow, "CustomScheduleTimes", "", "")
            qtSchedule.OssParameters = New VeltaLiaScheduleOssParameters
            strError = qtSchedule.OssParameters.LoadScheduleFromString(strOssString)
            If strError <> String.Empty Then
              strError = "Invalid Custom Schedule for '" & qtSchedule.ScheduleName & "': " & strError
              GoTo ExitSub
            End If

          Case Else
            strError = "Unknown Schedule type '" & SwDataRow.GetStringValue(qtSchedule.DataRow, "ScheduleType", "", "") & "' for schedule '" & qtSchedule.ScheduleName & "'"
            GoTo ExitSub

        End Select

        Dim strScheduleName As String = VeltaLiaNiagaraXmlFile.Node.CleanNodeName(qtSchedule.ScheduleName, "X_")

        ' Create Niagara Schedule node in ES
        Dim xmlSchedule As XmlElement = CreateScheduleNode("Sched_" & strScheduleName, xmlSchedContainer(intGcmIndex), cursorScheds(intGcmIndex).XInt, cursorScheds(intGcmIndex).YInt, qtSchedule.OssParameters)
        cursorScheds(intGcmIndex).MoveNext()

        ' Cretae links (Calendar --> Schedule.holidayOverride)
        If qtSchedule.Calendar IsNot Nothing Then
          ' Links to the node in PmGenXmlCalendarEs, which this UNC's calendar loop set when it
          ' built that calendar.
          Links.AddSmartLink(xmlSchedule, "holidayOverride", qtSchedule.Calendar.PmGenXmlCalendarEs, "statusOutput")
        End If

        ' Create Gx indicators in GxPage
        Dim cursorGxs As SwCursor = cursorSchedGxs(intGcmIndex)
        Dim strSchedulesIcons As String = "/tridiumx/images/boolean/"
        Dim xmlProperty As XmlElement = Nothing
        Dim xmlScheduleGxBoolean As XmlElement = VeltaLiaNiagaraXmlFile.Gx.CreateGxBooleanObject(xmlGxSchedulesPage(intGcmIndex), "GxBoolean_" & strScheduleName & "_Sched", _
          cursorGxs.XInt + 32, cursorGxs.YInt, 64, 66, strSchedulesIcons & "scheduleOn.gif", strSchedulesIcons & "scheduleOff.gif", _
          xmlProperty)
        SwXml.SetChildNodeText(xmlProperty, "hyperlinkOnClick", "binding", True)
        Dim xmlScheduleGxText1 As XmlElement = VeltaLiaNiagaraXmlFile.Gx.CreateGxTextObject(xmlGxSchedulesPage(intGcmIndex), "GxText_" & strScheduleName & "_Sched_1", _
          cursorGxs.XInt, cursorGxs.YInt + 64, 128, _
          20, qtSchedule.DisplayName.Value)
        Dim xmlScheduleGxText2 As XmlElement = Nothing
        If qtSchedule.DisplayLocation.Value <> String.Empty Then
          xmlScheduleGxText2 = VeltaLiaNiagaraXmlFile.Gx.CreateGxTextObject(xmlGxSchedulesPage(intGcmIndex), "GxText_" & strScheduleName & "_Sched_2", _
          cursorGxs.XInt, cursorGxs.YInt + 80, 128, _
          20, qtSchedule.DisplayLocation.Value)
        End If
        cursorGxs.MoveNext()

        ' Link Schedule to its Gx elements
        Links.AddUiLink(xmlSchedule, "statusOutput", xmlScheduleGxBoolean, "binding")
        ' Both references point to the node in this UNC; as with calendars, the ES reference ends
        ' up holding the node from the last UNC built.
        qtSchedule.PmGenXmlScheduleEs = xmlSchedule
        qtSchedule.PmGenXmlScheduleUnc.Item(qtUnc) = xmlSchedule
      Next
ExitSub:
      Return strError
    End Function

    ''' <summary>
    ''' Per-GCM pass over the destination UNCs. For each GCM it prepares every destination UNC's
    ''' container and cursor, places calendars, moves each cursor to a new row and then places
    ''' schedules. The two helpers read the container and cursor from the UNC object, so this order
    ''' is required.
    ''' </summary>
    Private Shared Function CreateSchedulesAndCalendarsInUncs(ByVal pmcParams As VeltaLiaCompilerParameters) As String
      Dim strError As String = String.Empty

      For Each qtGcm As VeltaLiaGcmDeviceNode In pmcParams.Gcms
        ' Loaded UNCs keep the containers their own pass made: their container and cursor fields
        ' are not set here, and the helpers skip them as well.
        If Not (pmcParams.ProjectType = VeltaLiaPmcProjectType.LoadedUncs) Then
          ' Create or find the UNC Program container to hold the program
          For Each qtUnc As VeltaLiaNiagaraDeviceNode In qtGcm.PmGenDestinationUncs
            ' UNCs always use a per-GCM container, even when the ES shares a single Schedules
            ' container.
            Dim strSchedulesContainerPath As String = qtUnc.StationName.Value & "/Schedules_" & VeltaLiaNiagaraXmlFile.Node.CleanNodeName(qtGcm.GcmName, "X_")

            Dim xmlContainer As XmlElement = VeltaLiaNiagaraXmlFile.Container.GetContainerNodeAndEnsureExists(qtUnc.StationManager.XmlStation, strSchedulesContainerPath, qtUnc.StationManager.ParentContainerCursors)
            If xmlContainer Is Nothing Then
              strError = "Unable to find or create container '" & strSchedulesContainerPath & "' in UNC '" & qtUnc.DeviceName & "'."
              GoTo ExitSub
            End If
            VeltaLiaNiagaraXmlFile.Node.SetSize(xmlContainer, 640, 1500)
            ' A UNC that receives several GCMs has its container and cursor replaced for each one,
            ' so they always refer to the GCM being processed.
            qtUnc.UncSchedulesContainer = xmlContainer
            qtUnc.UncSchedulesCursor = New SwCursor(10, 10, 480 + 58, 454 + 916 + 30, 144, 96)
          Next
        End If

        ' A calendar error ends the pass before this GCM's schedules and before any later GCM.
        strError = CreateCalendarsInUncs(pmcParams, qtGcm)
        If strError <> String.Empty Then GoTo ExitSub

        If Not (pmcParams.ProjectType = VeltaLiaPmcProjectType.LoadedUncs) Then
          ' Move to next row for each Gcm
          For Each qtUnc As VeltaLiaNiagaraDeviceNode In qtGcm.PmGenDestinationUncs
            ' Starts this GCM's schedules on a fresh row below its calendars.
            qtUnc.UncSchedulesCursor.MoveNextRowOrColumn(False)
          Next
        End If

        strError = CreateSchedulesInUncs(pmcParams, qtGcm)
        If strError <> String.Empty Then GoTo ExitSub
      Next
ExitSub:
      Return strError
    End Function


    ''' <summary>
    ''' Places one GCM's Gcm-type calendars in each of its destination UNCs. In a Full compile the
    ''' ES calendar node must already be set, because it is the master end of each subscription
    ''' link.
    ''' </summary>
    Private Shared Function CreateCalendarsInUncs(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal qtGcm As VeltaLiaGcmDeviceNode) As String
      Dim strError As String = String.Empty
      Dim xmlCalendar As XmlElement = Nothing

      For Each qtCalendar As VeltaLiaCalendarNode In pmcParams.Calendars.SortByUncDisplayOrder
        Dim strCalendarName As String = VeltaLiaNiagaraXmlFile.Node.CleanNodeName(qtCalendar.CalendarName, "X_")
        xmlCalendar = Nothing
        Select Case qtCalendar.CalendarType.Value
          Case VeltaLiaCalendarType.Gcm
            ' Only Gcm calendars of this GCM are placed, and the name test ignores case.
            If qtCalendar.GcmName.Value.ToLower <> qtGcm.GcmName.ToLower Then Continue For

            Dim qtAsdBlock As VeltaLiaAsdBlockNode = qtCalendar.AsdBlock
            ' This block check runs before the loaded-UNC skip below, so it applies to every
            ' project type.
            If qtAsdBlock.GraphPageRootBlock Is Nothing Then
              strError = "Block " & qtAsdBlock.BlockTypeAndName & " in Calendar " & qtCalendar.DisplayName.Value & " appears to be unused on the MISC page"
              GoTo ExitSub
            End If

            For Each qtUnc As VeltaLiaNiagaraDeviceNode In qtGcm.PmGenDestinationUncs
              ' Loaded UNCs get no new node. The node already built in this station was recorded
              ' as the UNC copy when it was built.
              If pmcParams.ProjectType = VeltaLiaPmcProjectType.LoadedUncs Then
                Continue For
              End If

              ' Add Calendar to UNC Program folder
              Dim cursorCalendars As SwCursor = qtUnc.UncSchedulesCursor
              ' Unlike the ES pass, only the calendar name is cleaned here, and the Calendar_
              ' prefix is added afterwards.
              Dim strCalendarNameUnc As String = "Calendar_" & strCalendarName
              xmlCalendar = CreateCalendarNode(strCalendarNameUnc, qtUnc.UncSchedulesContainer, _
                cursorCalendars.XInt, cursorCalendars.YInt)
              ' Recorded per UNC, so one calendar can hold a separate node for each destination
              ' UNC.
              qtCalendar.PmGenXmlCalendarUnc.Item(qtUnc) = xmlCalendar

              ' Move to next row
              cursorCalendars.MoveNext()

              ' If Full Compile, Link Calendar in UNC to Calendar in ES
              If pmcParams.ProjectType = VeltaLiaPmcProjectType.Full Then
                ' The link goes into the UNC station's links element, and it feeds the UNC node's
                ' slaveIn from the ES node's masterOut.
                Links.AddSubscriptionLink(qtUnc.StationManager.XmlLinks, xmlCalendar, _
        "slaveIn", qtCalendar.PmGenXmlCalendarEs, "masterOut")
              End If
            Next

          ' A Custom calendar ends the run for every project type, including LoadedUncs.
          Case VeltaLiaCalendarType.Custom
            strError = "Custom Calendars are not yet supported"
            GoTo ExitSub

          Case Else
            ' Any other calendar type sets no error, and the loop goes on with the next calendar.
            Debugger.Break()

        End Select
      Next
ExitSub:
      Return strError
    End Function

    ''' <summary>
    ''' Mirrors the calendar step for schedules. The UNC nodes take their day lists from the
    ''' AsdBlock's parameters, not from the schedule's own OssParameters used in the ES, and no
    ''' GraphPageRootBlock check is made here.
    ''' </summary>
    Private Shared Function CreateSchedulesInUncs(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal qtGcm As VeltaLiaGcmDeviceNode) As String
      Dim strError As String = String.Empty
      Dim xmlSchedule As XmlElement = Nothing

      For Each qtSchedule As VeltaLiaScheduleNode In pmcParams.Schedules.SortByUncDisplayOrder
        Dim strScheduleName As String = VeltaLiaNiagaraXmlFile.Node.CleanNodeName(qtSchedule.ScheduleName, "X_")
        xmlSchedule = Nothing
        Select Case qtSchedule.ScheduleType.Value
          Case VeltaLiaScheduleType.Gcm
            ' The match ignores case, as for calendars; a schedule of another GCM waits for its
            ' own GCM's call.
            If qtSchedule.GcmName.Value.ToLower <> qtGcm.GcmName.ToLower Then Continue For

            Dim qtAsdBlock As VeltaLiaAsdBlockNode = qtSchedule.AsdBlock
            For Each qtUnc As VeltaLiaNiagaraDeviceNode In qtGcm.PmGenDestinationUncs
              If pmcParams.ProjectType = VeltaLiaPmcProjectType.LoadedUncs Then
                Continue For
              End If

              ' Add Schedule to UNC Program folder
              Dim cursorSchedules As SwCursor = qtUnc.UncSchedulesCursor
              Dim strScheduleNameUnc As String = "Sched_" & strScheduleName
              xmlSchedule = CreateScheduleNode(strScheduleNameUnc, qtUnc.UncSchedulesContainer, _
                cursorSchedules.XInt, cursorSchedules.YInt, qtAsdBlock.OssParameters)
              qtSchedule.PmGenXmlScheduleUnc.Item(qtUnc) = xmlSchedule

              ' Move to next row
              cursorSchedules.MoveNext()

              ' If Full Compile, Link Schedule in UNC to Schedule in ES
              If pmcParams.ProjectType = VeltaLiaPmcProjectType.Full Then
                ' Follows the same subscription pattern as calendars: the UNC node's slaveIn is
                ' fed by the ES schedule's masterOut, in the UNC's links element.
                Links.AddSubscriptionLink(qtUnc.StationManager.XmlLinks, xmlSchedule, _
        "slaveIn", qtSchedule.PmGenXmlScheduleEs, "masterOut")
              End If

            Next

          Case VeltaLiaScheduleType.Custom
            ' Custom schedules stop the run here, even though the ES pass accepts them.
            ' A loaded UNC already holds the custom schedule its own pass built.
            If pmcParams.ProjectType = VeltaLiaPmcProjectType.LoadedUncs Then Continue For
            strError = "Custom Schedules are not yet supported"
            GoTo ExitSub

          Case Else
            ' As with calendars, an unknown type sets no error, and the next schedule follows.
            Debugger.Break()
        End Select

      Next
' Returns the first error, or an empty string when every schedule of this GCM was handled.
ExitSub:
      Return strError
    End Function

  End Class
End Namespace
