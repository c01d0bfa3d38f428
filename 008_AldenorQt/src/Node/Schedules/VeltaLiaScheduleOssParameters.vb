Namespace Node.Schedules

    ''' <summary>
    ''' Provides an encapsulation for a daily schedule expression on
    ''' a per-day basis.
    ''' 
    ''' Either one of these methods may be used for intra-day scheduling
    ''' 
    '''     1) ASD OSS block
    '''     2) ASD WEEK block
    '''     3) ASD DAILY block
    '''     
    ''' </summary>
    ''' <remarks></remarks>
    Public Class VeltaLiaScheduleOssParameters

        ''' <summary>
        ''' Index 0-6 follows DayOfWeek (Sunday = 0) and index 7 is the holiday, the same order as
        ''' DayAbbreviations. A day's times are used only when DaySpecified is True, and OnAllDay
        ''' takes precedence over them.
        ''' </summary>
        Public OccTime(8) As Date
        Public VacTime(8) As Date
        Public DaySpecified(8) As Boolean
        Public OnAllDay(8) As Boolean

        ''' <summary>
        ''' Returns day abbreviations used in setting OSS parameters
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function DayAbbreviations() As String()
            ' ------------------ 0-based day of week ----
            Dim days As String() = {"SU", "MO", "TU", "WE", "TH", "FR", "SA", "HO"}

            ' Position is meaningful: every loader, the parser and ToString index the day arrays
            ' by position in this list, so "HO" must stay at 7. A new array is built on each call,
            ' so callers cannot alter the shared order.
            Return days
        End Function


        ''' <summary>
        ''' Creates empty OSS parameters.
        ''' This is the default constructor
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()

        End Sub


        ''' <summary>
        ''' Loads OSS parameters to mirror the specified daily schedule block
        ''' </summary>
        ''' <param name="block"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal block As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode)

            ' The block type comparison is case-sensitive. Any type other than OSS, WEEK or DAILY
            ' loads nothing, which leaves every day unspecified.
            Dim strBlockType As String = block.BlockType.Value

            If strBlockType = "OSS" Then
                LoadScheduleFromOssBlock(block)
            ElseIf strBlockType = "WEEK" Then
                LoadScheduleFromWeekBlock(block)
            ElseIf strBlockType = "DAILY" Then
                LoadScheduleFromDailyBlock(block)
            Else
                If Debugger.IsAttached Then Debugger.Break()
            End If

        End Sub


        ''' <summary>
        ''' Returns the schedule in an OSS block-like string, eg:
        ''' SU:OnAllDay; MO-FR:06:00-18:00; SA:OnAllDay
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>
        ''' DaySpecified designates days for which the arrays are loaded with a
        ''' scheduling expression.  If false for a given day, the day is not
        ''' part of the returned schedule.
        ''' </remarks>
        Public Overrides Function ToString() As String

            Dim iDay As Integer
            Dim strbSchedule As New System.Text.StringBuilder
            Dim days As String() = DayAbbreviations()
            ' Slot 7 holds the holiday text, so the grouping loop can read m_oDays(iLastDay + 1)
            ' at Saturday without going out of range.
            Dim m_oDays(7) As String

            iDay = 0


            iDay = 0
            Do
                If DaySpecified(iDay) = False Then
                    m_oDays(iDay) = String.Empty
                ElseIf OnAllDay(iDay) = True Then
                    m_oDays(iDay) = "OnAllDay"
                Else
                    m_oDays(iDay) = Global.Aldenor.Types.SwDate.Format(OccTime(iDay), "HH:mm") & "-" & Global.Aldenor.Types.SwDate.Format(VacTime(iDay), "HH:mm")
                End If
                iDay += 1
            Loop While iDay <= 7

            ' OnAllDay and time ranges never produce an empty string, so empty text means exactly
            ' that DaySpecified is False.
            Const strDAYS_OF_NO_OSS_ACTIVITY As String = ""

            iDay = 0
            Do
                If m_oDays(iDay) = strDAYS_OF_NO_OSS_ACTIVITY Then
                    ' Day is not involved in the schedule
                Else
                    Dim iLastDay As Integer
                    ' Consecutive days with identical text collapse into one range, e.g. MO-FR
                    ' 06:00-18:00 becomes "MO-FR:06:00-18:00". Days with the same text that are
                    ' not adjacent stay separate, and an unspecified day breaks a run.
                    For iLastDay = iDay To DayOfWeek.Saturday
                        ' At Saturday the next slot is the holiday. The Saturday test forces the
                        ' group to close there, so a run never extends into HO.
                        If m_oDays(iLastDay + 1) <> m_oDays(iDay) OrElse iLastDay = DayOfWeek.Saturday Then
                            ' See if we just ended a group of 1 or more consecutive days
                            ' or if it is Saturday and not part of a Saturday/Holiday weekend
                            If strbSchedule.Length > 0 Then strbSchedule.Append("; ")
                            If iLastDay = iDay Then
                                ' Single day of the specified schedule
                                strbSchedule.Append(days(iDay) & ":" & m_oDays(iDay))
                            Else
                                ' The last day is the end of a group of days with commonality
                                strbSchedule.Append(days(iDay) & "-" & days(iLastDay) & ":" & m_oDays(iDay))
                                ' Skipping to the group's last day means the iDay += 1 below
                                ' resumes just after the group.
                                iDay = iLastDay
                            End If
                            Exit For
                        End If
                    Next
                End If
                iDay += 1
            Loop While iDay <= DayOfWeek.Saturday

            ' The holiday is always written on its own and never merged into a weekday range. It
            ' is joined with ";" without a space, which the parser accepts because it trims each
            ' part.
            If m_oDays(DayOfWeek.Sunday + 7) <> strDAYS_OF_NO_OSS_ACTIVITY Then
                ' Holiday symbol is defined separately from SU:OnAllDay or other SU spec
                If strbSchedule.Length > 0 Then strbSchedule.Append(";")
                strbSchedule.Append(days(DayOfWeek.Sunday + 7) & ":" & m_oDays(DayOfWeek.Sunday + 7))
            End If

            Return strbSchedule.ToString
        End Function


#Region " Set the OSS parameters to mirror a schedule "

        Public Sub LoadScheduleFromOssBlock(ByVal blockOss As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode)

            Dim iDay As Integer
            Dim oAttr As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode
            Dim strAttr As String
            Dim oAttrVac As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode
            Dim strAttrVac As String
            Dim days As String() = DayAbbreviations()

            ' Attributes are named OCC/VAC plus the day code, e.g. OCCMO/VACMO or OCCHO. When the
            ' OCC attribute is absent, that day's entries are left unchanged.
            For iDay = 0 To 7
                strAttr = "OCC" & days(iDay)
                oAttr = blockOss.Attributes(strAttr)

                If Not oAttr Is Nothing Then
                    OccTime(iDay) = Global.Aldenor.Types.SwDate.Parse(oAttr.AttributeValue.Value)

                    strAttrVac = "VAC" & days(iDay)
                    oAttrVac = blockOss.Attributes(strAttrVac)

                    If Not oAttrVac Is Nothing Then
                        VacTime(iDay) = Global.Aldenor.Types.SwDate.Parse(oAttrVac.AttributeValue.Value)
                    Else
                        ' A missing VAC attribute means occupied until the end of the day.
                        VacTime(iDay) = Global.Aldenor.Types.SwDate.Parse("11:59pm")
                    End If

                    ' An overnight span is cut at midnight, e.g. OCC 10:00pm and VAC 6:00am become
                    ' 22:00-23:59. The early-morning hours are not carried over to the next day.
                    If VacTime(iDay).TimeOfDay < OccTime(iDay).TimeOfDay Then
                        VacTime(iDay) = Global.Aldenor.Types.SwDate.Parse("11:59pm")
                    End If

                    ' Equal occupied and vacant times give a zero-length period, so the day is
                    ' left out of the schedule.
                    If OccTime(iDay).TimeOfDay = VacTime(iDay).TimeOfDay Then
                        DaySpecified(iDay) = False
                    Else
                        DaySpecified(iDay) = True
                    End If
                End If
            Next iDay
        End Sub

        ''' <summary>
        ''' Converts daily day-of-week ONTIME/OFFTIME to days of week/OnOffTime
        ''' A typical Weekly block looks like this:
        '''     (WEEK)       DESCR             ACTDA     HOFDA      ONTIM    OFFTIM   HONTI    HOFTI
        '''     (WEEK        Supermarket 10    MO TU     HO         11:00am  10:00pm  12:00am  12:00am)
        ''' </summary>
        ''' <param name="blockWeek"></param>
        ''' <remarks></remarks>
        Public Sub LoadScheduleFromWeekBlock(ByVal blockWeek As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode)

            Dim datOnTim As Date
            Dim datOffTim As Date
            Dim datHonti As Date
            Dim datHofti As Date
            Dim strActDa As String
            Dim days As String() = DayAbbreviations()

            ' An empty ACTDA loads nothing, the same outcome as "ALL DAYS DISABLED", but it takes
            ' the fall-through path instead of exiting.
            strActDa = blockWeek.Attributes.GetAttributeValue("ACTDA", "").Trim

            If strActDa = String.Empty Then
                ' Do Nothing
            ElseIf strActDa.Contains("ALL DAYS DISABLED") Then
                ' Do nothing - the schedule is off
                Exit Sub
            Else

                ' Set the WEEK (non-holiday) times 
                datOnTim = Global.Aldenor.Types.SwDate.Parse(blockWeek.Attributes.GetAttributeValue("ONTIM", ""))
                datOffTim = Global.Aldenor.Types.SwDate.Parse(blockWeek.Attributes.GetAttributeValue("OFTIM", ""))

                ' Both times at midnight mean occupied around the clock, e.g. ONTIM 12:00am and
                ' OFTIM 12:00am.
                Dim bWeekOnAllday As Boolean = (datOnTim.TimeOfDay.Ticks = 0 AndAlso _
                                                             datOffTim.TimeOfDay.Ticks = 0)
                ' Equal times other than midnight, e.g. 11:00am/11:00am, would mean never
                ' occupied. No days are loaded in that case; the condition is only reported.
                Dim bWeekOffAllday As Boolean = (datOnTim.TimeOfDay.Ticks <> 0 AndAlso _
                                                             datOnTim.TimeOfDay.Ticks = datOffTim.TimeOfDay.Ticks)

                Dim attr As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode
                If bWeekOffAllday Then
                    ' Makes no sense to turn off the system - only report the condition
                    attr = blockWeek.Attributes("OFTIM")
                    If Not attr Is Nothing Then
                        attr.PmGenAttributeReportCode = Global.Aldenor.Qt.Compiler.VeltaLiaCompilerReportCodes.AsdAttributeReportCode.ErrorWeekBlockHasOnOffTimeEqual
                        attr.PmGenAttributeReportNote = "The ONTIM and OFFTIM parameters are the same (and not 12:00), " & _
                                                                "which is an ABNORMAL PARAMETER condition.  The generated schedule " & _
                                                                "was set as Always Off"
                    End If
                Else
                    Dim iDay As Integer
                    For iDay = 0 To 6
                        ' Day codes are found by substring search in ACTDA, e.g. "MO TU" selects
                        ' Monday and Tuesday. Only 0-6 are checked, so "HO" in ACTDA has no
                        ' effect; the holiday depends on HONTI/HOFTI.
                        If strActDa.Contains(days(iDay)) Then
                            DaySpecified(iDay) = True
                            OccTime(iDay) = datOnTim
                            VacTime(iDay) = datOffTim
                            OnAllDay(iDay) = bWeekOnAllday
                        End If
                    Next

                    ' Set the WEEK holiday times
                    datHonti = Global.Aldenor.Types.SwDate.Parse(blockWeek.Attributes.GetAttributeValue("HONTI", ""))
                    datHofti = Global.Aldenor.Types.SwDate.Parse(blockWeek.Attributes.GetAttributeValue("HOFTI", ""))

                    ' The holiday is loaded only when its times differ. The usual 12:00am/12:00am
                    ' pair leaves the holiday unspecified.
                    If datHonti.TimeOfDay <> datHofti.TimeOfDay Then
                        DaySpecified(7) = True
                        OccTime(7) = datHonti
                        VacTime(7) = datHofti
                        OnAllDay(7) = (datHonti.TimeOfDay.Ticks = 0 AndAlso datHofti.TimeOfDay.Ticks = 0)
                    End If

                End If
            End If
        End Sub


        ''' <summary>
        ''' Converts Daily ONTIME/OFFTIME to days of week/OnOffTime
        ''' A typical Daily block looks like this:
        '''    (DAILY     DESCR            ACTDA  HOFDA     ONTIM     OFFTIM    HONTI    HOFTI)
        '''    ( DAILY    Apartments 8     1MTWTFSH1      06:00am   10:00pm   12:00am  12:00am)
        ''' </summary>
        ''' <param name="blockDaily"></param>
        ''' <remarks></remarks>
        Public Sub LoadScheduleFromDailyBlock(ByVal blockDaily As Aldenor.Qt.Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockNode)

            Dim datOnTim As Date
            Dim datOffTim As Date

            Dim strOnTim As String = blockDaily.Attributes.GetAttributeValue("ONTIM", "")
            Dim strOffTim As String = blockDaily.Attributes.GetAttributeValue("OFTIM", "")

            If strOnTim <> String.Empty AndAlso _
               strOffTim <> String.Empty Then

                ' Set the DAILY (non-holiday) times 
                datOnTim = Global.Aldenor.Types.SwDate.Parse(strOnTim)
                datOffTim = Global.Aldenor.Types.SwDate.Parse(strOffTim)

                ' Unlike a WEEK block, a DAILY block with both times at midnight loads nothing
                ' instead of marking OnAllDay.
                If datOnTim.TimeOfDay.Ticks = 0 AndAlso _
                   datOffTim.TimeOfDay.Ticks = 0 Then
                    Exit Sub
                End If

                If datOnTim.TimeOfDay.Ticks = datOffTim.TimeOfDay.Ticks Then
                    ' Do nothing - makes no sense to turn off the system
                    Exit Sub
                End If

                ' In a Daily block time there is no HOLIDAY time supported or displayed or entered
                For iDay As Integer = 0 To 7
                    ' All eight slots, the holiday included, receive the same times. No overnight
                    ' cut is applied here, so OFTIM may come out earlier than ONTIM.
                    DaySpecified(iDay) = True
                    OccTime(iDay) = datOnTim
                    VacTime(iDay) = datOffTim
                Next

            End If
        End Sub

#End Region


        ''' <summary>
        ''' Loads the schedule information from an OSS-block-like string.
        ''' If the return value is empty, the string was successfully parsed.
        ''' If the return value is not empty, the string was malformed and
        ''' could not be parsed.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function LoadScheduleFromString(ByVal strSchedule As String) As String

            Dim iDay As Integer
            Dim iDayStart As Integer
            Dim iDayEnd As Integer
            Dim datOnTim As Date
            Dim datOffTim As Date
            Dim days As String() = DayAbbreviations()

            ' An empty result means success. On an error, the segments parsed before it have
            ' already been written into the arrays.
            LoadScheduleFromString = String.Empty

            ' Empty segments from a trailing or doubled ";" are skipped.
            For Each strDay As String In strSchedule.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)

                Dim iPos As Integer
                Dim strToken1 As String
                Dim strToken2 As String
                Dim strToken3 As String
                Dim strToken4 As String

                ' Only the first colon separates days from times, so the colons inside
                ' "06:00-18:00" stay in the time part.
                iPos = InStr(strDay, ":")
                If iPos = 0 Then
                    Return "Malformed schedule string near '" & strDay & "': no colon separator"
                End If

                strToken1 = Aldenor.Types.SwString.StrLeft(strDay, iPos - 1).Trim
                strDay = Mid(strDay, iPos + 1).Trim

                iPos = InStr(strToken1, "-")
                If iPos = 0 Then
                    ' Day codes must be upper case to match DayAbbreviations, while "OnAllDay"
                    ' matches in any case.
                    iDayStart = Array.IndexOf(days, strToken1)
                    If iDayStart = -1 Then
                        Return "Malformed schedule string near '" & strDay & "': invalid day code '" & strToken1 & "'"
                    End If
                    iDayEnd = iDayStart
                Else
                    strToken2 = Aldenor.Types.SwString.StrLeft(strToken1, iPos - 1).Trim
                    strToken3 = Mid(strToken1, iPos + 1).Trim
                    iDayStart = Array.IndexOf(days, strToken2)
                    If iDayStart = -1 Then
                        Return "Malformed schedule string near '" & strToken1 & "': invalid day code '" & strToken2 & "'"
                    End If
                    iDayEnd = Array.IndexOf(days, strToken3)
                    If iDayEnd = -1 Then
                        Return "Malformed schedule string near '" & strToken1 & "': invalid day code '" & strToken3 & "'"
                    End If
                    ' Ranges follow array order, so "SA-SU" is rejected and "FR-HO" covers Friday,
                    ' Saturday and the holiday.
                    If iDayStart > iDayEnd Then
                        Return "Malformed schedule string near '" & strToken1 & "': start day '" & strToken2 & "' is after end day '" & strToken3 & "'"
                    End If
                End If

                Dim bOnAllDay As Boolean = False

                If strDay.ToUpper.Trim = "ONALLDAY" Then
                    bOnAllDay = True
                Else

                    ' The first dash separates start and end time, e.g. "06:00-18:00".
                    iPos = InStr(strDay, "-")
                    If iPos = 0 Then
                        Return "Malformed schedule string near '" & strDay & "': no dash separator"
                    End If

                    strToken4 = Aldenor.Types.SwString.StrLeft(strDay, iPos - 1).Trim

                    datOnTim = Aldenor.Types.SwDate.Parse(strToken4)
                    ' A start time that SwDate.IsEmptyDate reports as empty is rejected as
                    ' unparseable.
                    If Aldenor.Types.SwDate.IsEmptyDate(datOnTim) Then
                        Return "Malformed schedule string near '" & strDay & "': invalid start time '" & strToken4 & "'"
                    End If

                    strToken4 = Mid(strDay, iPos + 1)
                    datOffTim = Aldenor.Types.SwDate.Parse(strToken4)
                    If Aldenor.Types.SwDate.IsEmptyDate(datOffTim) Then
                        Return "Malformed schedule string near '" & strDay & "': invalid end time '" & strToken4 & "'"
                    End If
                End If

                For iDay = iDayStart To iDayEnd
                    If bOnAllDay Then
                        OnAllDay(iDay) = bOnAllDay
                        DaySpecified(iDay) = True
                    Else
                        OccTime(iDay) = datOnTim
                        VacTime(iDay) = datOffTim

                        ' The same midnight cut and zero-length rule apply as for an OSS block.
                        If VacTime(iDay).TimeOfDay < OccTime(iDay).TimeOfDay Then
                            VacTime(iDay) = Aldenor.Types.SwDate.Parse("11:59pm")
                        End If

                        If OccTime(iDay).TimeOfDay = VacTime(iDay).TimeOfDay Then
                            DaySpecified(iDay) = False
                        Else
                            DaySpecified(iDay) = True
                        End If

                    End If

                Next iDay
            Next strDay

        End Function

    End Class
End Namespace
