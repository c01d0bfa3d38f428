Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Math

Imports Aldenor.Dx
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Calendars
Imports Aldenor.Qt.Compiler
Imports Aldenor.Qt.Dx

Namespace Node.Schedules
    Partial Public Class VeltaLiaScheduleNode
        Inherits VeltaLiaGraphNode

        ''' <summary>
        ''' Shared by every schedule node and built only once, on the first read of
        ''' NodePropertyDefinitions, so any change made in InitializePropertyDefinitions applies to
        ''' all instances.
        ''' </summary>
        Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

        'Fields -----------------------------------------------------------------------------------
        Public PmGenXmlScheduleEs As System.Xml.XmlElement
        ''' <summary>
        ''' Each constructor creates this dictionary, so it is never Nothing once a node exists.
        ''' </summary>
        Public PmGenXmlScheduleUnc As VeltaLiaXmlElementByUncDictionary
        ''' <summary>
        ''' Set only by the AsdBlock setter for OSS, WEEK and DAILY blocks; for any other node it
        ''' stays Nothing.
        ''' </summary>
        Public OssParameters As VeltaLiaScheduleOssParameters

        'Properties -------------------------------------------------------------------------------
        Private mvarScheduleType As VeltaLiaDxScheduleType
        ''' <summary>
        ''' These backing fields start as Nothing, and each is created on the first read of its
        ''' read-only property, so callers always get an object whose Value they can read or set.
        ''' </summary>
        Private mvarDisplayName As VeltaLiaDxString
        Private mvarDisplayLocation As VeltaLiaDxString
        Private mvarGcmName As VeltaLiaDxString
        Private mvarGcmBlockType As VeltaLiaDxString
        Private mvarGcmBlockName As VeltaLiaDxString
        Private mvarCalendarName As VeltaLiaDxString
        Private mvarScheduledTimes As VeltaLiaDxString
        Private mvarPmGenGenerate As VeltaLiaDxBoolean
        Private mvarPmGenUncDisplayOrder As VeltaLiaDxInteger
        Private mvarPmGenEsDisplayOrder As VeltaLiaDxInteger

        'Methods ----------------------------------------------------------------------------------
        Public Sub New()
            ' No project is passed to the base here, unlike the constructor that takes a
            ' VeltaLiaProject.
            MyBase.New(Nothing)
            mvarCalendar = Nothing

            PmGenXmlScheduleUnc = New VeltaLiaXmlElementByUncDictionary
        End Sub

        Public Sub New(ByVal qtProject As VeltaLiaProject)
            MyBase.New(qtProject)
            mvarCalendar = Nothing

            PmGenXmlScheduleUnc = New VeltaLiaXmlElementByUncDictionary
        End Sub

        Public Sub New(ByVal dr As DataRow)
            MyBase.New(Nothing)
            mvarCalendar = Nothing

            PmGenXmlScheduleUnc = New VeltaLiaXmlElementByUncDictionary
            ' LoadFromDataRow runs last, after the calendar and dictionary fields are initialized,
            ' so the row's values are applied to a fully constructed node.
            LoadFromDataRow(dr)
        End Sub

        'Mandatory Interface Overrides ------------------------------------------------------------
        Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
            Get
                ' The first caller builds the shared list, and every later caller gets the same
                ' instance.
                If mvarNodePropertyDefinitions Is Nothing Then
                    mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList
                    InitializePropertyDefinitions(mvarNodePropertyDefinitions)
                End If
                Return mvarNodePropertyDefinitions
            End Get
        End Property

        Public Overrides Sub InitializePropertyDefinitions( _
            ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)

            With listDefinitions
                ' The base definitions go in first, so the Name entry changed at the end of this
                ' method already exists. This method never adds a Name entry itself.
                MyBase.InitializePropertyDefinitions(listDefinitions)

                .AddPropertyDefinition("ScheduleType", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
                .AddPropertyDefinition("DisplayName", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
                .AddPropertyDefinition("DisplayLocation", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")

                .AddPropertyDefinition("GcmName", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
                .AddPropertyDefinition("GcmBlockType", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
                .AddPropertyDefinition("GcmBlockName", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")

                .AddPropertyDefinition("CalendarName", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
                .AddPropertyDefinition("ScheduledTimes", "", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")

                .AddPropertyDefinition("PmGenGenerate", "", VeltaLiaNodePropertyFlags.InDatabase, "Generate", "", "")
                .AddPropertyDefinition("PmGenUncDisplayOrder", "", VeltaLiaNodePropertyFlags.InDatabase, "UncDisplayOrder", "", "")
                .AddPropertyDefinition("PmGenEsDisplayOrder", "", VeltaLiaNodePropertyFlags.InDatabase, "EsDisplayOrder", "", "")

                'Override the Name property definition
                With listDefinitions.FindByPropertyName("Name")
                    ' Because the list is shared, this redirection of Name to the ScheduleName
                    ' column and its relabelling hold for every schedule node.
                    .LoadFromDatabase = True
                    .DatabaseFieldName = "ScheduleName"
                    .ColumnHeading = "Schedule Name"
                    .PropertyLabel = "Schedule Name"
                End With
            End With
        End Sub

        Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyTabPageAutoGenerated)

            ' The base properties are placed first; the schedule fields then follow in the Details
            ' group in the order listed here.
            MyBase.PopulateAutoGenerateTab(tabAutoGenerate)

            With tabAutoGenerate
                .AddProperty(NodeProperties("ScheduleType"), "Details")
                .AddProperty(NodeProperties("DisplayName"), "Details")
                .AddProperty(NodeProperties("DisplayLocation"), "Details")
                .AddProperty(NodeProperties("GcmName"), "Details")
                .AddProperty(NodeProperties("GcmBlockType"), "Details")
                .AddProperty(NodeProperties("GcmBlockName"), "Details")
                .AddProperty(NodeProperties("CalendarName"), "Details")
                .AddProperty(NodeProperties("ScheduledTimes"), "Details")

                .AddProperty(NodeProperties("PmGenGenerate"), "Details")
                .AddProperty(NodeProperties("PmGenUncDisplayOrder"), "Details")
                .AddProperty(NodeProperties("PmGenEsDisplayOrder"), "Details")
                .AddProperty(NodeProperties("PmGenEsParentSwid"), "Details")
            End With

        End Sub

        'Data Members -----------------------------------------------------------------------------
        Public ReadOnly Property ScheduleType() As VeltaLiaDxScheduleType
            Get
                If mvarScheduleType Is Nothing Then mvarScheduleType = New VeltaLiaDxScheduleType
                Return mvarScheduleType
            End Get
        End Property
        Public ReadOnly Property DisplayName() As VeltaLiaDxString
            Get
                If mvarDisplayName Is Nothing Then mvarDisplayName = New VeltaLiaDxString
                Return mvarDisplayName
            End Get
        End Property
        Public ReadOnly Property DisplayLocation() As VeltaLiaDxString
            Get
                If mvarDisplayLocation Is Nothing Then mvarDisplayLocation = New VeltaLiaDxString
                Return mvarDisplayLocation
            End Get
        End Property
        Public ReadOnly Property GcmName() As VeltaLiaDxString
            Get
                If mvarGcmName Is Nothing Then mvarGcmName = New VeltaLiaDxString
                Return mvarGcmName
            End Get
        End Property
        Public ReadOnly Property GcmBlockType() As VeltaLiaDxString
            Get
                If mvarGcmBlockType Is Nothing Then mvarGcmBlockType = New VeltaLiaDxString
                Return mvarGcmBlockType
            End Get
        End Property
        Public ReadOnly Property GcmBlockName() As VeltaLiaDxString
            Get
                If mvarGcmBlockName Is Nothing Then mvarGcmBlockName = New VeltaLiaDxString
                Return mvarGcmBlockName
            End Get
        End Property
        Public ReadOnly Property CalendarName() As VeltaLiaDxString
            Get
                If mvarCalendarName Is Nothing Then mvarCalendarName = New VeltaLiaDxString
                Return mvarCalendarName
            End Get
        End Property
        Public ReadOnly Property ScheduledTimes() As VeltaLiaDxString
            Get
                If mvarScheduledTimes Is Nothing Then mvarScheduledTimes = New VeltaLiaDxString
                Return mvarScheduledTimes
            End Get
        End Property
        Public ReadOnly Property PmGenGenerate() As VeltaLiaDxBoolean
            Get
                If mvarPmGenGenerate Is Nothing Then mvarPmGenGenerate = New VeltaLiaDxBoolean
                Return mvarPmGenGenerate
            End Get
        End Property
        Public ReadOnly Property PmGenUncDisplayOrder() As VeltaLiaDxInteger
            Get
                If mvarPmGenUncDisplayOrder Is Nothing Then mvarPmGenUncDisplayOrder = New VeltaLiaDxInteger
                Return mvarPmGenUncDisplayOrder
            End Get
        End Property

        Public ReadOnly Property PmGenEsDisplayOrder() As VeltaLiaDxInteger
            Get
                If mvarPmGenEsDisplayOrder Is Nothing Then mvarPmGenEsDisplayOrder = New VeltaLiaDxInteger
                Return mvarPmGenEsDisplayOrder
            End Get
        End Property


        ''' <summary>
        ''' This wraps the inherited Name, so it reads and writes the same value that the Name
        ''' definition loads from the ScheduleName column.
        ''' </summary>
        Public Property ScheduleName() As String
            Get
                Return Name.Value
            End Get
            Set(ByVal value As String)
                Name.Value = value
            End Set
        End Property

        Private mvarCalendar As Aldenor.Qt.Node.Calendars.VeltaLiaCalendarNode
        ''' <summary>
        ''' Set by FindCalendar when a calendar name matches; each constructor starts it as Nothing.
        ''' </summary>
        Public Property Calendar() As Aldenor.Qt.Node.Calendars.VeltaLiaCalendarNode
            Get
                Return mvarCalendar
            End Get
            Set(ByVal value As Aldenor.Qt.Node.Calendars.VeltaLiaCalendarNode)
                mvarCalendar = value
            End Set
        End Property

        Private mvarGcmDevice As Aldenor.Qt.Node.Devices.Gcm.VeltaLiaGcmDeviceNode
        Public Property GcmDevice() As Aldenor.Qt.Node.Devices.Gcm.VeltaLiaGcmDeviceNode
            Get
                Return mvarGcmDevice
            End Get
            Set(ByVal value As Aldenor.Qt.Node.Devices.Gcm.VeltaLiaGcmDeviceNode)
                mvarGcmDevice = value
            End Set
        End Property

        Private mvarAsdBlock As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode
        Public Property AsdBlock() As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode
            Get
                Return mvarAsdBlock
            End Get
            Set(ByVal value As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode)
                ' The setter does more than store the block: it rebuilds the OSS parameters from
                ' the block's attributes each time it is assigned.
                mvarAsdBlock = value

                ' For example, a block whose BlockType is "WEEK" gets a new parameter set filled
                ' by LoadScheduleFromPmWeekBlock. That set is stored on this node and on the
                ' block, and the schedule type becomes Gcm.
                Select Case mvarAsdBlock.BlockType.Value
                    Case "OSS"
                        OssParameters = New VeltaLiaScheduleOssParameters
                        LoadScheduleFromPmOssBlock(OssParameters, mvarAsdBlock)
                        mvarAsdBlock.OssParameters = OssParameters
                        ScheduleType.Value = VeltaLiaScheduleType.Gcm
                    Case "WEEK"
                        OssParameters = New VeltaLiaScheduleOssParameters
                        LoadScheduleFromPmWeekBlock(OssParameters, mvarAsdBlock)
                        mvarAsdBlock.OssParameters = OssParameters
                        ScheduleType.Value = VeltaLiaScheduleType.Gcm
                    Case "DAILY"
                        OssParameters = New VeltaLiaScheduleOssParameters
                        LoadScheduleFromPmDailyBlock(OssParameters, mvarAsdBlock)
                        mvarAsdBlock.OssParameters = OssParameters
                        ScheduleType.Value = VeltaLiaScheduleType.Gcm
                    Case Else
                        ' For any other block type, execution stops here only if a debugger is
                        ' attached. Either way the block stays assigned, while OssParameters and
                        ' ScheduleType keep their earlier values.
                        If System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
                End Select
            End Set
        End Property

        Public Sub LoadScheduleFromPmOssBlock(ByVal ossParams As VeltaLiaScheduleOssParameters, _
                                              ByVal blockOss As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode)

            ' Attribute suffixes in slot order; HO at index 7 is the holiday slot.
            Dim strDay() As String = New String() {"SU", "MO", "TU", "WE", "TH", "FR", "SA", "HO"}
            Dim attOccTime As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode
            ' All eight slots are checked, holiday included.
            For intI As Integer = 0 To 7
                Dim ossOccAttrName As String = "OCC" & strDay(intI)
                ' Slot 1, for example, reads the attribute OCCMO. If that attribute is absent, the
                ' whole slot is left as it was.
                attOccTime = blockOss.Attributes(ossOccAttrName)
                If Not attOccTime Is Nothing Then
                    'The OCC defines the beginning of the day
                    ossParams.OccTime(intI) = Aldenor.Types.SwDate.Parse(attOccTime.AttributeValue.Value)

                    Dim ossVacAttrName As String = "VAC" & strDay(intI)
                    Dim attVacTime As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode
                    attVacTime = blockOss.Attributes(ossVacAttrName)
                    If Not attVacTime Is Nothing Then
                        ossParams.VacTime(intI) = Aldenor.Types.SwDate.Parse(attVacTime.AttributeValue.Value)
                    Else
                        ' With no VAC attribute for the day, the vacate time defaults to 11:59pm,
                        ' the end of that day.
                        ossParams.VacTime(intI) = Aldenor.Types.SwDate.Parse("11:59pm")
                    End If

                    'Check for beginning time being 8am and the end being 2am
                    '-----------------------------------------------------
                    If ossParams.VacTime(intI).TimeOfDay < ossParams.OccTime(intI).TimeOfDay Then
                        ' A vacate time earlier than the occupy time is clamped to 11:59pm, so the
                        ' interval stays within one day. For example, OCC 8:00am with VAC 2:00am
                        ' becomes 8:00am to 11:59pm.
                        ossParams.VacTime(intI) = Aldenor.Types.SwDate.Parse("11:59pm")
                    End If

                    ' A zero-length interval marks the day as unspecified. For example, OCC
                    ' 11:59pm with no VAC attribute gives equal times, so the day is off.
                    If ossParams.OccTime(intI).TimeOfDay = ossParams.VacTime(intI).TimeOfDay Then
                        ossParams.DaySpecified(intI) = False
                    Else
                        ossParams.DaySpecified(intI) = True
                    End If

                End If

            Next intI
        End Sub

        Public Sub LoadScheduleFromPmWeekBlock(ByVal ossParams As VeltaLiaScheduleOssParameters, _
                                     ByVal blockWeek As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode)


            Dim strDay() As String = New String() {"SU", "MO", "TU", "WE", "TH", "FR", "SA", "HO"}
            Dim timeOn As Date, timeOff As Date
            Dim blnAllOn As Boolean, blnAllOff As Boolean
            ' A missing ACTDA attribute reads as an empty string and leaves every slot as it was.
            Dim strActiveDays As String = blockWeek.Attributes.GetAttributeValue("ACTDA", "").Trim
            If strActiveDays = String.Empty Then
                Exit Sub
            End If

            If strActiveDays.Contains("ALL DAYS DISABLED") Then
                Exit Sub
            End If

            timeOn = Aldenor.Types.SwDate.Parse(blockWeek.Attributes.GetAttributeValue("ONTIM", ""))
            timeOff = Aldenor.Types.SwDate.Parse(blockWeek.Attributes.GetAttributeValue("OFTIM", ""))
            ' Both times at midnight (TimeOfDay equal to zero) means on all day. Equal
            ' non-midnight times, such as 7:00am and 7:00am, mean always off. The two flags cannot
            ' both be true.
            blnAllOn = timeOn.TimeOfDay = Nothing AndAlso timeOff.TimeOfDay = Nothing
            blnAllOff = timeOn.TimeOfDay <> Nothing AndAlso timeOn.TimeOfDay = timeOff.TimeOfDay

            'Equal on and off times (not midnight): report the block and leave the schedule always off
            '-----------------------
            If blnAllOff Then
                Dim attVacTime As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode
                ' The report is attached to the OFTIM attribute; if the block has none, no report
                ' is made. Either way no slot is set.
                attVacTime = blockWeek.Attributes("OFTIM")
                If Not attVacTime Is Nothing Then
                    attVacTime.PmGenAttributeReportCode = VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorWeekBlockHasOnOffTimeEqual
                    attVacTime.PmGenAttributeReportNote = "The ONTIM and OFFTIM parameters are the same (and not 12:00), which is an ABNORMAL PARAMETER condition.  The generated schedule was set as Always Off"
                End If
            Else
                ' Only the weekday slots 0 to 6 are filled here; the holiday slot is handled from
                ' its own HONTI and HOFTI attributes below.
                For intI As Integer = 0 To 6
                    ' A substring test on ACTDA: for example, "MO TU WE" sets slots 1, 2 and 3 and
                    ' leaves the rest as they were.
                    If strActiveDays.Contains(strDay(intI)) Then
                        ossParams.DaySpecified(intI) = True
                        ossParams.OccTime(intI) = timeOn
                        ossParams.VacTime(intI) = timeOff
                        ' OnAllDay lets a midnight-to-midnight pair count as a full day instead of
                        ' an empty interval.
                        ossParams.OnAllDay(intI) = blnAllOn
                    End If
                Next

                Dim timeHoOn As Date
                Dim timeHoOff As Date
                timeHoOn = Aldenor.Types.SwDate.Parse(blockWeek.Attributes.GetAttributeValue("HONTI", ""))
                timeHoOff = Aldenor.Types.SwDate.Parse(blockWeek.Attributes.GetAttributeValue("HOFTI", ""))
                ' The holiday slot is only filled when HONTI and HOFTI give different times of
                ' day. Its OnAllDay stays off, since its own on and off times then apply.
                If timeHoOn.TimeOfDay <> timeHoOff.TimeOfDay Then
                    ossParams.DaySpecified(7) = True
                    ossParams.OccTime(7) = timeHoOn
                    ossParams.VacTime(7) = timeHoOff
                    ossParams.OnAllDay(7) = False
                End If
            End If

        End Sub

        Public Sub LoadScheduleFromPmDailyBlock(ByVal ossParams As VeltaLiaScheduleOssParameters, _
                                        ByVal blockDaily As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode)

            Dim timeOn As Date
            Dim timeOff As Date
            Dim strOnTime As String = blockDaily.Attributes.GetAttributeValue("ONTIM", "")
            Dim strOffTime As String = blockDaily.Attributes.GetAttributeValue("OFTIM", "")
            ' Both ONTIM and OFTIM must be non-empty; otherwise no slot is touched.
            If strOnTime <> String.Empty AndAlso strOffTime <> String.Empty Then
            Else
                Exit Sub
            End If

            timeOn = Aldenor.Types.SwDate.Parse(strOnTime)
            timeOff = Aldenor.Types.SwDate.Parse(strOffTime)
            ' Unlike the week block, two midnight times here set nothing at all, not an all-day
            ' schedule.
            If timeOn.TimeOfDay = Nothing AndAlso timeOff.TimeOfDay = Nothing Then
                Exit Sub
            End If

            'Equal on and off times (not midnight) set no days
            '-----------------------
            If timeOn.TimeOfDay = timeOff.TimeOfDay Then
                Exit Sub
            End If

            ' Every slot, including holiday, gets the same pair of times, and OnAllDay is never
            ' set by this loader.
            For intI As Integer = 0 To 7  'sunday=0, monday=1, tuesday=2, ..., saturday=6, holiday=7
                ossParams.DaySpecified(intI) = True
                ossParams.OccTime(intI) = timeOn
                ossParams.VacTime(intI) = timeOff
            Next

        End Sub

        Public Function FindCalendar(ByVal listCalendars As VeltaLiaCalendarList,
                                     ByRef strError As String) As Calendars.VeltaLiaCalendarNode
            ' With no calendar name, this returns Nothing without changing Calendar or strError.
            If CalendarName.Value = String.Empty Then
                Return Nothing
            End If

            ' The first calendar whose name matches, ignoring case, wins: "Main" matches "MAIN".
            ' It is also stored in Calendar.
            For Each nodeCalendar As VeltaLiaCalendarNode In listCalendars
                If nodeCalendar.CalendarName.ToLower = CalendarName.Value.ToLower Then
                    Calendar = nodeCalendar
                    Return nodeCalendar
                End If
            Next
            ' strError is only assigned when no calendar matches, and Calendar then keeps whatever
            ' value it had before.
            strError = "Unable to find Calendar '" & CalendarName.Value & "' for Schedule '" & ScheduleName & "'"

            Return Nothing
        End Function

    End Class

End Namespace
