' Drives the controller's menu-driven terminal to collect one block's attribute report and the VEO
' group data, checks what the screen shows against expected values, and stores the results in the
' project's database file. GetBlockData reaches the block report and captures its lines,
' AnalyzeBlockData walks them as a state machine, and AnalyzeBlockDataAttributes parses the
' attribute rows with ParseBlockDataAttributeLine. GetVeoData sizes VeoInfo and preloads it from
' the project file. It then reads each unread group through the two GetGcmVeoGroupData overloads,
' or through the older-revision pair when the controller answers with the What prompt, and reads
' group 0 last in GetCurrentStatusData. Steps return an error message, where empty means success,
' and check the shared Abort flag after failed waits. The terminal state, CapturedLines, the
' lvVt100 screen and the pbBlocks bar are shared by all of them and are used in this order.
Imports System.Text.RegularExpressions

Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Qt.PmToBeMoved
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks

Partial Public Class frmCommTerminal
    Inherits System.Windows.Forms.Form

    ''' <summary>The error a step returns when a line cannot be sent on the way to a screen.</summary>
    Private Const SendFailedMessage As String = "Unable to send to the controller.  See Terminal Output for more detail."

#Region " Private Methods "
    ''' <summary>
    ''' Collects one block's BLOCK DATA report and replaces its stored attributes. It sends the
    ''' block's type and name at the Select Block to Report prompt and captures the report until the
    ''' Press Esc prompt. It then rewrites the block's rows in BlockAttributes and marks the block
    ''' complete in memory (LayoutFlag) and in the Blocks table. It returns an error message, which
    ''' is empty on success and on abort, or Nothing when a line cannot be sent.
    ''' </summary>
    Private Function GetBlockData(ByVal block As VeltaLiaAsdBlockNode, ByVal logInfo As PmAsdBlockLogInfo) As String
        Dim strError As String = String.Empty
        Dim cmd As SwDbCommand
        Dim cn As SwDbConnection = Nothing
        Dim attr As VeltaLiaAsdBlockAttributeNode

        'First we'll Collect the Block Data

        '=== Send Report BLOCK DATA
        If Not WaitForTerminalState(TerminalStateValue.SelectBlockToReportPrompt, 3) Then
            ' Reaching here means the Select Block to Report prompt did not show within the short
            ' wait, so the menu path is replayed from the main menu through REPORTS and BLOCK
            ' DATA.
            If Abort Then GoTo Done
            If Not ReturnToMainMenu() Then Return Nothing
            If Not SendLine("REPORTS") Then Return Nothing
            If Not WaitForTerminalState(TerminalStateValue.ReportsMenu, 10) Then
                If Abort Then GoTo Done
                Return "Unable to synchronize to Reports Menu.  See Terminal Output for more detail."
            End If

            If Not SendLine("BLOCK DATA") Then Return Nothing
            If Not WaitForTerminalState(TerminalStateValue.SelectBlockToReportPrompt, 10) Then
                If Abort Then GoTo Done
                Return "Unable to synchronize to Select Block to Report Prompt.  See Terminal Output for more detail."
            End If
        End If

        ' An abort stops before anything is sent for this block; Done then returns the still-empty
        ' message with no connection to close.
        If Abort Then GoTo Done

        '=== Send the Command
        If Not SendLine(block.BlockTypeAndName()) Then Return Nothing

        ' The same prompt is expected again after the block name is accepted, before TO LOCAL
        ' TERMINAL is sent.
        If Not WaitForTerminalState(TerminalStateValue.SelectBlockToReportPrompt, 10) Then
            If Abort Then GoTo Done
            Return "Unable to synchronize to Select Block to Report Prompt.  See Terminal Output for more detail."
        End If

        '=== Change State to Captur Data
        CapturedLines.Clear()
        ' Capture starts just before the report is requested, so CapturedLines holds only this
        ' block's output; AnalyzeBlockData skips everything before the BLOCK DATA heading.
        CaptureLines = True

        '=== Um... TO LOCAL TERMINAL doesn't really select to the local Terminal does it?
        If Not SendLine("TO LOCAL TERMINAL") Then Return Nothing
        ' The whole report has to arrive before the Press Esc prompt appears, so this wait uses 30
        ' rather than the 10 used for menu prompts.
        If Not WaitForTerminalState(TerminalStateValue.PressEscPrompt, 30) Then
            If Abort Then GoTo Done
            Return "Did not get complete Block Data.  See Terminal Output for more detail."
        End If

        '=== Change State to Analyze Data
        CaptureLines = False

        '=== Return to Main Menu
        SendByte(27)

        ' AnalyzeBlockData fills block.Attributes from the captured lines; any error jumps to Done
        ' before the connection exists, so nothing is written and Done closes nothing.
        strError = AnalyzeBlockData(block, logInfo)
        If strError <> String.Empty Then GoTo Done

        '=== Save the Data
        'Open Database Connection
        cn = New SwDbConnection(SwDbNetProvider.AccessOleDb, "")
        cn.FileName = SaveFileFullPath
        ' Open reports failure through strError, which is checked before cmd is used.
        cmd = cn.Open(strError)
        If strError <> String.Empty Then
            strError = "Unable to open project file '" + SaveFileFullPath + "': " + strError
            GoTo Done
        End If

        '=== Delete all existing attributes
        Dim strSqlToExecute = "DELETE * FROM BlockAttributes WHERE BlockID = " + block.BlockID.ToString()
        ' Existing rows for this BlockID are deleted first, so rereading a block replaces its
        ' attributes instead of adding a second set.
        cmd.ExecuteNonQuery(strSqlToExecute, strError)
        If strError <> String.Empty Then
            strError = StrSqlErrorMsg("Unable to Clear Block Attribiutes in Database", strError, strSqlToExecute)
            GoTo Done
        End If

        '=== Save each attribute
        For Each attr In block.Attributes
            ' Each attribute gets its own INSERT. A failure on any one stops the loop, keeps the
            ' rows inserted so far and leaves the block not marked complete in the table.
            strSqlToExecute = "INSERT INTO BlockAttributes " & _
                                "(BlockID, AttributeName, AttributeType, AttributeValue) " & _
                                "VALUES (" & _
                                StrSqlParam(block.BlockID.Value, False) & _
                                StrSqlParam(attr.AttributeName.Value, False) & _
                                StrSqlParam(attr.AttributeType.Value, False) & _
                                StrSqlParam(attr.AttributeValue.Value, True) & _
                                ")"
            cmd.ExecuteNonQuery(strSqlToExecute, strError)
            If strError <> String.Empty Then
                strError = StrSqlErrorMsg("Unable to Insert Block Attribute into Database", strError, strSqlToExecute)
                GoTo Done
            End If
        Next
        ' The count logged is the size of the parsed list, which equals the number of rows just
        ' inserted.
        AppendText(txtCaptureLog, "    Read " + block.Attributes.Count.ToString + " Attributes" + vbNewLine)

        '=== Mark the Block as Complete
        block.LayoutFlag = True
        ' Blocks.IsComplete is set only after every attribute row is written, while LayoutFlag was
        ' set in memory just before, even if this update then fails.
        strSqlToExecute = "UPDATE Blocks SET IsComplete = True " & _
                                "WHERE BlockID = " + block.BlockID.ToString()
        cmd.ExecuteNonQuery(strSqlToExecute, strError)
        If strError <> String.Empty Then
            strError = StrSqlErrorMsg("Unable to Mark Block as Complete in Database", strError, strSqlToExecute)
            GoTo Done
        Else
        End If

' Every path after the connection is created ends here, so the connection is closed once whether
' or not an error occurred.
Done:
        If cn IsNot Nothing Then cn.Close()
        Return strError
    End Function


    ''' <summary>
    ''' Walks the captured lines once. It first skips to the line starting with BLOCK DATA. The next
    ''' non-blank line is checked as the device heading against logInfo, and the next non-blank line
    ''' must equal the block's type and name. Every line after that, up to the one before the first
    ''' RESET: line, is an attribute line. It returns the first error found, or empty. If the lines
    ''' run out before RESET: appears, no attributes are parsed and the result is still empty.
    ''' </summary>
    Private Function AnalyzeBlockData(ByVal block As VeltaLiaAsdBlockNode, ByVal logInfo As PmAsdBlockLogInfo) As String
        Dim strError As String = String.Empty
        Dim state As AnalyzeBlockDataState = AnalyzeBlockDataState.LookingForBlockDataHeading
        ' Zero means the attribute start is not yet set; index 0 can never be an attribute line
        ' because at least three heading lines come before it.
        Dim intAttrStartLine As Integer = 0
        Dim intAttrEndLine As Integer = 0

        For n As Integer = 0 To CapturedLines.Count - 1
            ' Lines are trimmed here so the heading comparisons ignore surrounding spaces; the
            ' attribute parser later reads the untrimmed CapturedLines because it relies on column
            ' positions.
            Dim strLine As String = CapturedLines(n).Trim

            Select Case state
                Case AnalyzeBlockDataState.LookingForBlockDataHeading
                    If strLine.StartsWith("BLOCK DATA") Then
                        state = AnalyzeBlockDataState.LookingForDeviceNameHeading
                    End If

                Case AnalyzeBlockDataState.LookingForDeviceNameHeading
                    ' Blank lines between headings are skipped in this state and the next; the
                    ' first non-blank line must be the device heading.
                    If strLine.Trim <> String.Empty Then
                        ' The parser can fail in two ways, with its own ErrorMessage or by
                        ' returning a result that is not valid; either stops the analysis.
                        Dim attrInfo As PmAsdBlockLogInfo = PmAsdBlockParser.ParseNetworkDeviceLine(strLine)

                        If attrInfo.ErrorMessage <> String.Empty Then
                            strError = attrInfo.ErrorMessage
                            GoTo Done
                        End If

                        If Not attrInfo.IsValid Then
                            strError = "Expected Block Data Device Name Heading; found " & strLine
                            GoTo Done
                        End If

                        ' The device type, device number and network name in the report must equal
                        ' those already held in logInfo; the first mismatch is returned and the
                        ' rest are not checked.
                        If logInfo.DeviceType <> attrInfo.DeviceType Then
                            strError = "Mismatch in Block Data header on Device Type (header=" & logInfo.DeviceType & _
                                        "; block data=" & attrInfo.DeviceType

                            GoTo Done
                        End If

                        If logInfo.DeviceNumber <> attrInfo.DeviceNumber Then
                            strError = "Mismatch in Block Data header on Device Number (header=" & logInfo.DeviceNumber & _
                                        "; block data=" & attrInfo.DeviceNumber

                            GoTo Done
                        End If

                        If logInfo.NetworkName <> attrInfo.NetworkName Then
                            strError = "Mismatch in Block Data header on Network Name (header=" & logInfo.NetworkName & _
                                        "; block data=" & attrInfo.NetworkName

                            GoTo Done
                        End If
                        state = AnalyzeBlockDataState.LookingForBlockName
                    End If

                Case AnalyzeBlockDataState.LookingForBlockName
                    If strLine <> String.Empty Then
                        ' The name line must equal exactly the string GetBlockData sent, which
                        ' confirms the report belongs to the requested block.
                        If strLine = block.BlockTypeAndName() Then
                            state = AnalyzeBlockDataState.ReadingAttributes
                        Else
                            'This should NOT happen
                            strError = "Expecting Block Name (" & block.BlockTypeAndName() & "); found '" & strLine & "'"
                            GoTo Done
                        End If
                    End If

                Case AnalyzeBlockDataState.ReadingAttributes
                    'wait for a line that starts with "RESET:" 
                    If intAttrStartLine = 0 Then intAttrStartLine = n
                    ' The first line in this state, blank or not, becomes the attribute start, and
                    ' the RESET: line ends the range just before itself. Example: name at index 5
                    ' and RESET: at 15 give the range 6 to 14. If RESET: follows the name
                    ' directly, the start exceeds the end and the block gets an empty attribute
                    ' list.
                    If strLine.StartsWith("RESET:") Then
                        intAttrEndLine = n - 1

                        strError = AnalyzeBlockDataAttributes(block, logInfo, intAttrStartLine, intAttrEndLine)

                        If strError <> String.Empty Then GoTo Done

                        state = AnalyzeBlockDataState.Done
                    End If

                ' Once the attributes are parsed, the next line exits the loop, so any later
                ' RESET: line is ignored.
                Case AnalyzeBlockDataState.Done
                    Exit For
            End Select
        Next

Done:
        Return strError
    End Function

    ''' <summary>
    ''' Replaces block.Attributes with a new list built from CapturedLines intLineStart to
    ''' intLineEnd inclusive, one attribute per non-blank line. It stops at the first line that
    ''' fails to parse and returns that error prefixed with the line. Attributes parsed before it
    ''' stay in the list and the failing one is not added.
    ''' </summary>
    Private Function AnalyzeBlockDataAttributes(ByVal block As VeltaLiaAsdBlockNode, _
                                                ByVal logInfo As PmAsdBlockLogInfo, _
                                                ByVal intLineStart As Integer, _
                                                ByVal intLineEnd As Integer) As String

        Dim strError As String = String.Empty
        ' These names may wrap onto the next line even when their value is short; they are matched
        ' exactly against the trimmed five-character name.
        Dim arrCheckForMultiLineValue() As String = {"TITLE", "MESSG"}

        ' The list is replaced rather than cleared, so after an error the block holds only what
        ' parsed before it, and GetBlockData then writes nothing.
        block.Attributes = New VeltaLiaAsdBlockAttributeList

        For n As Integer = intLineStart To intLineEnd
            Dim strLine As String = CapturedLines(n)
            ' Empty lines are skipped here because the parser would return Nothing for them
            ' without setting a message.
            If strLine = String.Empty Then Continue For

            Dim attr As VeltaLiaAsdBlockAttributeNode = _
                ParseBlockDataAttributeLine(strLine, block, strError)

            ' strError is passed by reference and is always empty before each call, since an
            ' earlier error has already left the loop.
            If strError <> String.Empty Then
                strError = "Error in Attribute Line '" & strLine & "': " & strError
                Exit For
            End If

            ' A value longer than 35 characters, or a TITLE or MESSG value, may continue on the
            ' next line; n < intLineEnd keeps the look-ahead inside the range. Example: a
            ' 40-character value on line n, where line n+1 does not parse, gets line n+1 appended
            ' directly with no separator.
            If n < intLineEnd AndAlso _
               (attr.AttributeValue.Value.Length > 35 OrElse _
                Array.IndexOf(arrCheckForMultiLineValue, attr.AttributeName.Value) >= 0) Then

                'This attribute can contain multiple lines
                Dim strNextError As String = String.Empty
                ' The look-ahead uses its own error variable, so a failed parse there does not end
                ' the loop. Any failure, including a blank line or an unknown name, makes the line
                ' a continuation.
                Dim nextAttr As VeltaLiaAsdBlockAttributeNode = _
                    ParseBlockDataAttributeLine(CapturedLines(n + 1), block, strNextError)
                If nextAttr Is Nothing Then
                    attr.AttributeValue.Value &= CapturedLines(n + 1)
                    ' Changing the For variable inside the loop makes the next pass skip the
                    ' consumed line; at most one continuation line is joined to each attribute.
                    n += 1
                End If
            End If

            block.Attributes.Add(attr)
        Next
        Return strError
    End Function

    ''' <summary>
    ''' Parses one fixed-column line using 1-based Mid positions. Characters 1 to 5 hold the name, 6
    ''' and 7 must be spaces, character 29 (when present) must be a space, and the value starts at
    ''' character 30. The name must be a standard attribute for the block's type, whose
    ''' AttributeType is copied from the row returned. It returns Nothing for an empty line with
    ''' strError unchanged, and Nothing with strError set on any error.
    ''' </summary>
    Private Function ParseBlockDataAttributeLine(ByVal strLine As String, _
                                                 ByVal block As VeltaLiaAsdBlockNode, _
                                                 ByRef strError As String) As VeltaLiaAsdBlockAttributeNode
        Dim attr As New VeltaLiaAsdBlockAttributeNode

        If strLine <> String.Empty Then
            '=== First let's consider the first column
            ' The first two characters have to be space (Break bewtween Col 1 & 2)
            If Mid(strLine, 6, 2) <> "  " Then
                ' A line shorter than seven characters always fails here, because Mid then returns
                ' fewer than two characters.
                strError = "Characters in first column break"
                Return Nothing
            End If

            '=== Second let's consider the right side
            'Offset 29 (Index 28) has to be a Break (Space) before characters start
            If strLine.Length >= 29 AndAlso _
               Mid(strLine, 29, 1) <> " " Then
                ' Lines shorter than 29 characters skip this check, so a line holding only a name
                ' still parses.
                strError = "Characters in second column break"
                Return Nothing
            End If

            '=== Everything is of the form required to process the attibutes
            attr.AttributeName.Value = StrLeft(strLine, 5).Trim
            ' The lookup also takes strError by reference; when it returns no row, any message it
            ' set is replaced by the invalid-attribute text.
            Dim row As DataRow = PmAsdBlockParser.GetStandardGcmAttribute(block.BlockType.Value, attr.AttributeName.Value, strError)
            If row Is Nothing Then
                strError = "Attribute '" & attr.AttributeName.Value & _
                            "' is not valid for for Block Type '" & block.BlockType.Value & "'"
            Else
                attr.AttributeType.Value = SwDataRow.GetStringValue(row, "AttributeType", "", "")
                ' Mid returns an empty string for a line of 29 characters or fewer, so such a line
                ' gives an empty value; the value is not trimmed, so the 35-character test counts
                ' any trailing spaces.
                attr.AttributeValue.Value = Mid(strLine, 30)
            End If
        Else
            'If the line is blank, let's just ignore it
            Return Nothing
        End If

        ' This catches an error set by the lookup even when it also returned a row.
        If strError <> String.Empty Then
            Return Nothing
        End If

        Return attr
    End Function


#End Region

#Region " VEO Information Data Collection "

    ''' <summary>
    ''' Collects the VEO data for the controller in BlockLogInfo, creating VeoInfo with a count of 1
    ''' for an LCM device type and 10 otherwise. Groups already stored in the project file are
    ''' loaded first, so only unread groups are requested from the controller. IsComplete and
    ''' IsVeoGroupsComplete are set only when both collection stages return no error and Abort is
    ''' not set.
    ''' </summary>
    Private Function GetVeoData() As String
        'Figure out how many VEO's based on device type
        Dim intVeoCount As Integer

        ' Set the VEO Count Based on Network/Device Type
        intVeoCount = SwInteger.IIf(BlockLogInfo.DeviceType = "LCM", 1, 10)
        ' A fresh VeoInfo replaces any earlier one on each run, and the two loads below fill it
        ' from the project file before the controller is contacted.
        BlockLogInfo.VeoInfo = New VeoInfo(intVeoCount)

        ' Let' get information already available from a Block Attribute Table
        Dim errMsg As String = BlockLogInfo.VeoInfo.PreLoadFromBlockAttributeTable(SaveFileFullPath)

        ' Either load failing stops the collection before anything is sent to the controller.
        If errMsg <> String.Empty Then Return errMsg

        '=== Set up the Progress Bar
        errMsg = BlockLogInfo.VeoInfo.LoadFromDatabaseVeoTables(SaveFileFullPath, True)

        If errMsg <> String.Empty Then Return errMsg

        '### We can't figure out how many tasks are left (ie load/configure) until we
        ' cycle through the sections and see what's been loaded and what hasn't ###
        pbBlocks.Value = 0
        ' Each group takes 20 progress steps, one per attribute; with 10 groups the maximum is
        ' 200.
        pbBlocks.Maximum = Me.BlockLogInfo.VeoInfo.VeoGroupCount * 20

        UpdateControls()

        '=== Start the VEO Collection Process
        errMsg = GetGcmVeoGroupData(BlockLogInfo)

        If errMsg <> String.Empty Then Return errMsg

        ' After an abort the returned message is empty, so this check is what stops the next
        ' stage.
        If Abort Then Return errMsg

        AppendText(txtCaptureLog, "VEO Group Information Collection Complete" + vbNewLine)

        errMsg = GetCurrentStatusData(BlockLogInfo)

        If errMsg <> String.Empty Then Return errMsg

        If Abort Then Return errMsg

        Me.IsComplete = True
        Me.IsVeoGroupsComplete = True

        Return errMsg
    End Function

    ''' <summary>
    ''' Reads every group from 1 to VeoGroupCount that is not yet read, moving right across the
    ''' Select VEO Group screen one group at a time. It returns an empty message at once when all
    ''' groups are already read. Each unread group gets up to five tries, and the first group still
    ''' unread after them stops the walk. Errors reached through Done are also stored in
    ''' logInfo.ErrorMessage; those returned directly on a send or main-menu failure are not.
    ''' </summary>
    Private Function GetGcmVeoGroupData(ByVal logInfo As PmAsdBlockLogInfo) As String

        Dim errormsg As String = String.Empty
        Dim blnAllLoaded As Boolean = True
        Dim intCompleteCounter As Integer = 0
        Dim intSecondsToCompleteCounters As Integer = 0
        Dim intVeoCounter As Integer

        ' An invalid logInfo returns its existing error, which also stops GetVeoData.
        If Not logInfo.IsValid Then Return logInfo.ErrorMessage

        AppendText(txtCaptureLog, "Starting VEO Group Information Collection" + vbNewLine)

        '### Before we do anything let see if we can skip
        For intVeoCounter = 1 To logInfo.VeoInfo.VeoGroupCount
            ' One unread group is enough to need the controller, so the scan stops at the first.
            If Not logInfo.VeoInfo.VeoGroups(intVeoCounter).WasReadComplete Then
                blnAllLoaded = False
                Exit For
            End If
        Next

        If blnAllLoaded Then Return String.Empty

        '###If we got here, then we have some reading to do
        intCompleteCounter = 0
        intSecondsToCompleteCounters = 0
        pbBlocks.Value = 0

        '### Let's get started
        '=== Return to MAIN menu
        If Not ReturnToMainMenu() Then Return "Unable to return to Main Menu"
        If Not SendLine("SYSTEM") Then Return SendFailedMessage
        If Not WaitForTerminalState(TerminalStateValue.SystemMenu, 10) Then
            If Abort Then GoTo Done
            errormsg = "Unable to synchronize to System Menu.  See Terminal Output for more detail."
            GoTo Done
        End If

        If Not SendLine("DATA BASE") Then Return SendFailedMessage
        If Not WaitForTerminalState(TerminalStateValue.DataBaseMenu, 10) Then
            If Abort Then GoTo Done
            errormsg = "Unable to synchronize to Data Base Menu.  See Terminal Output for more detail."
            GoTo Done
        End If

        If Not SendLine("VIEW/EDIT/OVRD DATA") Then Return SendFailedMessage
        If Not WaitForTerminalState(TerminalStateValue.SelectVeoGroupPrompt, 10) Then

            If Abort Then GoTo Done

            ' The older path reads groups 0 through VeoGroupCount, so GetCurrentStatusData later
            ' finds group 0 already read and only returns to the main menu.
            If Me.TerminalState = TerminalStateValue.WhatPrompt Then
                errormsg = GetOlderRevVeoData(logInfo)
            Else
                errormsg = "Unable to synchronize to Select VEO Group Prompt.  See Terminal Output for more detail."
            End If

            GoTo Done
        End If

        ' The walk only moves right, once per group, so it assumes the prompt opens on group 1;
        ' the title check below catches a group out of step when a title is stored.
        For intVeoCounter = 1 To logInfo.VeoInfo.VeoGroupCount
            Dim veoGroup As VeoGroupInfo = logInfo.VeoInfo.VeoGroups(intVeoCounter)
            Dim strTitle As String = lvVt100.GetLine(4)

            If veoGroup.Title <> String.Empty AndAlso _
               strTitle <> veoGroup.Title AndAlso _
               Not veoGroup.Title.StartsWith("VEO GROUP") Then

                'This isn't right
                errormsg = "The Title for VEO Group is mismatched.  Found '" & _
                            strTitle & "'; expecting '" & veoGroup.Title & "'"
                GoTo Done
            End If

            ' A group already read still advances the bar by its 20 steps, and the walk still
            ' moves right past it.
            If veoGroup.WasReadComplete Then
                'Already Collected
                pbBlocks.Value += 20
            Else
                Dim intRetryCounter As Integer
                Dim tspDuration As TimeSpan

                AppendText(txtCaptureLog, "Getting VEO Data for " & SwString.IIf(veoGroup.Title <> String.Empty, veoGroup.Title, "VEO GROUP " & veoGroup.VeoGroupNumber.ToString) & "..." + vbNewLine)
                Dim dtmStart As DateTime = Now
                ' Up to five attempts per group. Each attempt starts by pressing Enter on the
                ' group selection screen, and the bar back at the start of the group's 20 steps.
                For intRetryCounter = 1 To 5
                    ' The bar is reset to the group's start on every try because the per-group
                    ' read adds one step per attribute; group 3, for example, starts each try at
                    ' 40.
                    pbBlocks.Value = (intVeoCounter - 1) * 20
                    errormsg = GetGcmVeoGroupData(veoGroup, logInfo)

                    ' A failed try is logged and retried until the fifth, while an abort leaves at
                    ' once.
                    If errormsg = String.Empty Then
                        Exit For
                    ElseIf Abort Then
                        GoTo Done
                    Else
                        Dim strErrorMessage As String = "    Request #" & intRetryCounter.ToString & " failed: " & errormsg
                        If intRetryCounter < 5 Then
                            strErrorMessage += " (Retrying)"
                        Else
                            strErrorMessage += " (Giving up)"
                        End If
                        AppendText(txtCaptureLog, strErrorMessage + vbNewLine)
                    End If
                Next

                Dim dtmStop As DateTime = Now
                tspDuration = dtmStop.Subtract(dtmStart)
                intSecondsToCompleteCounters += CInt(tspDuration.TotalSeconds)
                intCompleteCounter += 1

                Dim intCntrsRemaining As Integer = logInfo.VeoInfo.VeoGroupCount - intVeoCounter
                ' The estimate is the average seconds per group read so far, times the groups
                ' left. Example: two groups took 30 and 50 seconds and the walk is at group 2 of
                ' 10, so 80 / 2 * 8 = 320, shown as 00:05:20.
                Dim intSecondsToCompleteRemaining As Integer = intSecondsToCompleteCounters / intCompleteCounter * intCntrsRemaining
                lblTimeRemaining.Text = (New TimeSpan(0, 0, intSecondsToCompleteRemaining)).ToString
            End If

            If Abort Then GoTo Done

            'Before we can go to the next one, move to the next one
            If Not SendBytes(ChrW(27) & "[C", errormsg) Then GoTo Done
            ' The VT100 cursor-right sequence moves the selection to the next group; it is sent
            ' even after the group's read failed, before the check below stops the walk.
            PauseForCommRead(1)

            ' A group that failed all five tries ends the walk here with its last error.
            If Not veoGroup.WasReadComplete Then
                errormsg = "Unable to retrieve Data for VEO Group #" & veoGroup.VeoGroupNumber.ToString & ": " & errormsg
                GoTo Done
            End If

            UpdateControls()
        Next
Done:
        ' Only a non-empty message overwrites logInfo.ErrorMessage, so an earlier error stays when
        ' this run ends by abort.
        If errormsg <> String.Empty Then
            logInfo.ErrorMessage = errormsg
        End If
        Return errormsg
    End Function

    Private Function GetGcmVeoGroupData(ByVal veoGroup As VeoGroupInfo, _
                                            ByVal logInfo As PmAsdBlockLogInfo) As String
        Dim errormsg As String = String.Empty
        Dim title As String

        '=== Show the Current VEO Group
        If Not SendByte(13) Then Return Nothing
        PauseForCommRead(3)

        title = lvVt100.GetLine(1)

        ' The first read of a group stores its title, and later reads and the walk in the other
        ' overload must then find the same one.
        If veoGroup.Title = String.Empty Then
            veoGroup.Title = title
        ElseIf veoGroup.Title <> title Then
            errormsg = "The Title for the VEO Group is mismatched.  Found '" & _
                        title & "'; expecting '" & veoGroup.Title & "'"
            GoTo Done
        End If

        ' Attributes are indexed 1 to 20, and the loop reads exactly that many, testing the index
        ' after each step.
        Dim intIndex As Integer = 1
        Dim attr As VeoGroupAttributeInfo
        Dim tempDescription As String
        Dim tempGroupAttrib As String
        Dim mtchGroupAttrib As Match
        Dim tempWorking As String

        Do
            ' The step is counted before the checks, so a failing attribute still advances the
            ' bar.
            pbBlocks.Value += 1

            attr = veoGroup.Attributes(intIndex)
            tempDescription = lvVt100.GetLine(2)

            If attr.Description <> tempDescription Then
                errormsg = "The Description for the VEO Attribute is mismatched.  Found '" & _
                            tempDescription & "'; expecting '" & attr.Description & "'"
                GoTo LeaveScreen
            End If

            tempGroupAttrib = lvVt100.GetLine(3)

            ' Example: 'GROUP:3  ATTRIB:12' matches with GroupNumber 3 and AttributeNumber 12; the
            ' numbers are then compared as text with the expected ones.
            mtchGroupAttrib = Regex.Match(tempGroupAttrib, _
                                            "^GROUP:(?<GroupNumber>\d+)\s+ATTRIB:(?<AttributeNumber>\d+)$")

            If Not mtchGroupAttrib.Success Then
                errormsg = "The GROUP/ATTRIB Line is malformed: " & tempGroupAttrib
                GoTo LeaveScreen
            ElseIf mtchGroupAttrib.Groups("GroupNumber").Value <> veoGroup.VeoGroupNumber.ToString Then
                errormsg = "The GROUP Number is incorrect.  Found " & mtchGroupAttrib.Groups("GroupNumber").Value & _
                            "'; expecting " & veoGroup.VeoGroupNumber.ToString

                GoTo LeaveScreen
            ElseIf mtchGroupAttrib.Groups("AttributeNumber").Value <> attr.AttributeNumber.ToString Then
                errormsg = "The ATTRIB Number is incorrect.  Found " & mtchGroupAttrib.Groups("AttributeNumber").Value & _
                            "'; expecting " & attr.AttributeNumber.ToString

                GoTo LeaveScreen
            Else
                tempWorking = lvVt100.GetLine(4)
                ' NOT DEFINED is accepted as it stands; any other text must pass ValueIsPointer
                ' for the VeoGroups format and is stored exactly as shown.
                If tempWorking = "NOT DEFINED" OrElse _
                    VeltaLiaAsdBlockAttributeNode.ValueIsPointer(tempWorking, VeltaLiaAsdBlockFormat.VeoGroups) Then

                Else
                    errormsg = "The value '" & tempWorking & "' is not valid."
                    GoTo LeaveScreen
                End If
            End If

            ' The value is written into the group's attribute object at once, so a later failure
            ' leaves earlier values changed in memory while WasReadComplete stays false.
            attr.AttributeValue = tempWorking

            '=== Quit if an Abort command was issued
            If Abort Then GoTo Done

            '=== Go to the Next Veo Attribute
            If Not SendBytes(ChrW(27) & "[B", errormsg) Then GoTo Done
            ' Cursor-down moves to the next attribute, and it is sent after the 20th attribute
            ' too, before the ESC below.
            PauseForCommRead(1)

            intIndex += 1
        Loop While intIndex <= 20

        '### Let's leave the VEO Group configuration screen
        SendByte(27)
        ' The selection prompt must be back before saving, and the caller's cursor-right then
        ' moves on from there.
        If Not WaitForTerminalState(TerminalStateValue.SelectVeoGroupPrompt, 10) Then
            If Abort Then GoTo Done
            errormsg = "Unable to synchronize to Select VEO Group Prompt.  See Terminal Output for more detail."
            GoTo Done
        End If

        ' SaveVeoGroupData sets WasReadComplete, which is what the callers test to judge success.
        errormsg = SaveVeoGroupData(veoGroup)

Done:
        Return errormsg

LeaveScreen:
        ' Two ESC bytes are sent with no wait for a prompt afterwards, and the error then returns
        ' through Done.
        SendByte(27)
        SendByte(27)
        GoTo Done
    End Function

    ''' <summary>
    ''' Replaces the group's VeoGroups row and its 20 VeoGroupAttributes rows with the values read,
    ''' and marks the group read.
    ''' </summary>
    Private Function SaveVeoGroupData(ByVal veoGroup As VeoGroupInfo) As String
        Dim errormsg As String = String.Empty
        Dim cmd As SwDbCommand
        Dim cn As SwDbConnection = Nothing
        Dim strSqlToExecute As String = String.Empty
        Dim intIndex As Integer

        'Open Database Connection
        cn = New SwDbConnection(SwDbNetProvider.AccessOleDb, "")
        cn.FileName = SaveFileFullPath
        cmd = cn.Open(errormsg)
        If errormsg <> String.Empty Then
            errormsg = "Unable to open project file '" + SaveFileFullPath + "': " + errormsg
            GoTo Done
        End If

        '=== Delete All Attributes found
        strSqlToExecute = "DELETE FROM VeoGroups" & _
                            " WHERE VeoGroupNumber = " & veoGroup.VeoGroupNumber.ToString
        ' Deleting the group's row first turns the INSERT below into a replace, leaving one
        ' VeoGroups row per group number.
        cmd.ExecuteNonQuery(strSqlToExecute, errormsg)
        If errormsg <> String.Empty Then
            errormsg = StrSqlErrorMsg("Unable to DELETE VeoGroup Record in Database", errormsg, strSqlToExecute)
            GoTo Done
        End If

        '==== Now Insert the VEO Group record
        strSqlToExecute = "INSERT INTO VeoGroups " & _
            "(VeoGroupNumber, ViewLevel, ChangeLevel, Title) " & _
            "VALUES (" & _
            StrSqlParam(veoGroup.VeoGroupNumber.ToString, False) & _
            StrSqlParam(veoGroup.ViewLevel.ToString, False) & _
            StrSqlParam(veoGroup.ChangeLevel.ToString, False) & _
            StrSqlParam(veoGroup.Title.ToString, True) & _
            ")"
        cmd.ExecuteNonQuery(strSqlToExecute, errormsg)
        If errormsg <> String.Empty Then
            errormsg = StrSqlErrorMsg("Unable to INSERT VeoGroup Record in Database", errormsg, strSqlToExecute)
            GoTo Done
        End If

        '=== Delete All Attributes found
        strSqlToExecute = "DELETE * FROM VeoGroupAttributes" & _
                            " WHERE VeoGroupNumber = " & veoGroup.VeoGroupNumber.ToString
        ' All stored attributes for the group are removed before the 20 are written again, so a
        ' reread never duplicates rows.
        cmd.ExecuteNonQuery(strSqlToExecute, errormsg)
        If errormsg <> String.Empty Then
            errormsg = StrSqlErrorMsg("Unable to Clear VEO Group Attribiutes in Database", errormsg, strSqlToExecute)
            GoTo Done
        End If

        '==== Now Insert the VEO Group Attributes
        For intIndex = 1 To 20
            ' The attribute number written is the loop index 1 to 20, not a value taken from the
            ' attribute object.
            Dim veoGroupAttrib As VeoGroupAttributeInfo = veoGroup.Attributes(intIndex)

            strSqlToExecute = "INSERT INTO VeoGroupAttributes " & _
                "(VeoGroupNumber, VeoAttributeNumber, Description, AttributeValue) " & _
                "VALUES (" & _
                StrSqlParam(veoGroup.VeoGroupNumber, False) & _
                StrSqlParam(intIndex, False) & _
                StrSqlParam(veoGroupAttrib.Description, False) & _
                StrSqlParam(veoGroupAttrib.AttributeValue, True) & _
                ")"

            cmd.ExecuteNonQuery(strSqlToExecute, errormsg)

            If errormsg <> String.Empty Then
                errormsg = StrSqlErrorMsg("Unable to INSERT VEO Group Attribute into Database", errormsg, strSqlToExecute)
                GoTo Done
            End If
        Next

        '=== Lastly, update the IsComplete Field
        veoGroup.WasReadComplete = True

' Any failed statement skips the WasReadComplete flag, so the group counts as unread and the
' caller's retry loop tries it again.
Done:
        If cn IsNot Nothing Then cn.Close()
        Return errormsg
    End Function

    ''' <summary>
    ''' A controller of an older revision answers VIEW/EDIT/OVRD DATA with "WHAT?" and stays at its Data
    ''' Base Menu. Its VIEW EDIT DATA screen asks for a group number and shows the group on two pages
    ''' of ten attributes. Every group not yet read is read here, group 0 (the current status data)
    ''' included.
    ''' </summary>
    Private Function GetOlderRevVeoData(ByVal logInfo As PmAsdBlockLogInfo) As String
        Dim errormsg As String = String.Empty

        If Not SendLine("VIEW EDIT DATA") Then Return SendFailedMessage
        If Not WaitForTerminalState(TerminalStateValue.LcmViewEditDataPrompt, 10) Then
            If Abort Then Return errormsg
            Return "Unable to synchronize to View Edit Data Prompt.  See Terminal Output for more detail."
        End If

        pbBlocks.Value = 0
        ' Groups 0 through VeoGroupCount are read here, one more than on the current-revision
        ' path; with 10 groups the maximum is 220.
        pbBlocks.Maximum = (logInfo.VeoInfo.VeoGroupCount + 1) * 20

        For intVeoCounter As Integer = 0 To logInfo.VeoInfo.VeoGroupCount
            Dim veoGroup As VeoGroupInfo = logInfo.VeoInfo.VeoGroups(intVeoCounter)

            If Not veoGroup.WasReadComplete Then
                AppendText(txtCaptureLog, "Getting VEO Data for VEO GROUP " & veoGroup.VeoGroupNumber.ToString & "..." + vbNewLine)
                ' Each try starts from the View Edit Data prompt. The bar moves only per group
                ' here, by 20 steps after each group, whether it was read now or earlier.
                For intRetryCounter As Integer = 1 To 5
                    errormsg = GetOlderRevVeoGroupData(veoGroup)
                    If errormsg = String.Empty OrElse Abort Then Exit For
                    AppendText(txtCaptureLog, "    Request #" & intRetryCounter.ToString & " failed: " & errormsg & _
                               SwString.IIf(intRetryCounter < 5, " (Retrying)", " (Giving up)") + vbNewLine)
                Next

                ' An abort returns an empty message, which both callers pass on unchanged.
                If Abort Then Return String.Empty
                If Not veoGroup.WasReadComplete Then
                    Return "Unable to retrieve Data for VEO Group #" & veoGroup.VeoGroupNumber.ToString & ": " & errormsg
                End If
            End If

            pbBlocks.Value += 20
            UpdateControls()
        Next

        Return String.Empty
    End Function

    ''' <summary>
    ''' Reads the two pages of one group and stores the group. Each page shows the title on line 1,
    ''' "GROUP:n PAGE:p" on line 2, and on lines 3 to 12 one attribute each: its two-digit number,
    ''' its value and its description. Expects to start at the View Edit Data prompt and returns to it.
    ''' </summary>
    Private Function GetOlderRevVeoGroupData(ByVal veoGroup As VeoGroupInfo) As String
        Dim errormsg As String = String.Empty
        Dim title As String
        Dim mtchAttribute As Match

        '=== Show the first page of the group
        If Not SendLine(veoGroup.VeoGroupNumber.ToString) Then Return Nothing

        For intPage As Integer = 1 To 2
            ' Page 1 ends at a Pg Down prompt and page 2 at a Pg Up prompt, so each wait also
            ' confirms which page is showing.
            If Not WaitForTerminalState(If(intPage = 1, TerminalStateValue.LcmPgDownPrompt, TerminalStateValue.LcmPgUpPrompt), 10) Then
                If Abort Then GoTo LeaveScreen
                errormsg = "Unable to synchronize to page " & intPage.ToString & " of VEO Group #" & veoGroup.VeoGroupNumber.ToString & _
                           ".  See Terminal Output for more detail."
                GoTo LeaveScreen
            End If

            title = lvVt100.GetLine(1)
            If veoGroup.Title = String.Empty Then
                veoGroup.Title = title
            ElseIf veoGroup.Title <> title Then
                errormsg = "The Title for the VEO Group is mismatched.  Found '" & _
                            title & "'; expecting '" & veoGroup.Title & "'"
                GoTo LeaveScreen
            End If

            ' Example: page 2 of group 4 must show exactly 'GROUP:4 PAGE:2', with a single space.
            If lvVt100.GetLine(2) <> "GROUP:" & veoGroup.VeoGroupNumber.ToString & " PAGE:" & intPage.ToString Then
                errormsg = "The GROUP/PAGE Line is incorrect: " & lvVt100.GetLine(2)
                GoTo LeaveScreen
            End If

            For intLine As Integer = 3 To 12
                Dim attr As VeoGroupAttributeInfo = veoGroup.Attributes(intPage * 10 + intLine - 12)

                ' Example: '07  NOT DEFINED  FAN' gives number 07, value NOT DEFINED and
                ' description FAN. Any other value is a single run of non-space characters, and
                ' exactly two spaces must follow the number.
                mtchAttribute = Regex.Match(lvVt100.GetLine(intLine), _
                                            "^(?<AttributeNumber>\d\d)  (?<Value>NOT DEFINED|\S+)\s*(?<Description>.*)$")
                ' OrElse converts the number only after the match succeeded, and the integer
                ' comparison makes 07 equal attribute 7.
                If Not mtchAttribute.Success OrElse CInt(mtchAttribute.Groups("AttributeNumber").Value) <> attr.AttributeNumber Then
                    errormsg = "The line of VEO Attribute #" & attr.AttributeNumber.ToString & " is malformed: " & lvVt100.GetLine(intLine)
                    GoTo LeaveScreen
                ElseIf attr.Description <> mtchAttribute.Groups("Description").Value Then
                    errormsg = "The Description for the VEO Attribute is mismatched.  Found '" & _
                                mtchAttribute.Groups("Description").Value & "'; expecting '" & attr.Description & "'"
                    GoTo LeaveScreen
                ElseIf mtchAttribute.Groups("Value").Value <> "NOT DEFINED" AndAlso _
                    Not VeltaLiaAsdBlockAttributeNode.ValueIsPointer(mtchAttribute.Groups("Value").Value, VeltaLiaAsdBlockFormat.VeoGroups) Then
                    errormsg = "The value '" & mtchAttribute.Groups("Value").Value & "' is not valid."
                    GoTo LeaveScreen
                End If

                attr.AttributeValue = mtchAttribute.Groups("Value").Value
            Next

            ' An abort also leaves the page through LeaveScreen, after all ten lines of this page
            ' have been stored.
            If Abort Then GoTo LeaveScreen

            '=== Down shows the second page
            If intPage = 1 AndAlso Not SendBytes(ChrW(27) & "[B", errormsg) Then Return errormsg
        Next

        '=== Back to the View Edit Data prompt
        SendByte(27)
        ' The group is saved, and so marked read, only after the View Edit Data prompt is back.
        If Not WaitForTerminalState(TerminalStateValue.LcmViewEditDataPrompt, 10) Then
            If Abort Then Return errormsg
            Return "Unable to synchronize to View Edit Data Prompt.  See Terminal Output for more detail."
        End If

        Return SaveVeoGroupData(veoGroup)

' A page that does not read right is left, so the next try starts at the View Edit Data prompt.
LeaveScreen:
        SendByte(27)
        PauseForCommRead(1)
        Return errormsg
    End Function

    ''' <summary>
    ''' The current status data is VEO group 0. On the current revision its screen is one step left
    ''' of the first group on the Select VEO Group screen, and it is read as the other groups are; an
    ''' older revision shows it as group 0 of its VIEW EDIT DATA screen. The controller is then left at
    ''' its main menu.
    ''' </summary>
    Private Function GetCurrentStatusData(ByVal logInfo As PmAsdBlockLogInfo) As String
        Dim errormsg As String = String.Empty
        ' Group 0 comes from the same VeoGroups collection; if it was read earlier, here or by
        ' GetOlderRevVeoData, only the return to the main menu is done.
        Dim veoGroup As VeoGroupInfo = logInfo.VeoInfo.VeoGroups(0)

        If Not veoGroup.WasReadComplete Then
            AppendText(txtCaptureLog, "Getting Current Status Data..." + vbNewLine)
            pbBlocks.Value = 0
            pbBlocks.Maximum = 20

            If Not ReturnToMainMenu() Then Return "Unable to return to Main Menu"
            If Not SendLine("SYSTEM") Then Return SendFailedMessage
            If Not WaitForTerminalState(TerminalStateValue.SystemMenu, 10) Then
                If Abort Then Return errormsg
                Return "Unable to synchronize to System Menu.  See Terminal Output for more detail."
            End If

            If Not SendLine("DATA BASE") Then Return SendFailedMessage
            If Not WaitForTerminalState(TerminalStateValue.DataBaseMenu, 10) Then
                If Abort Then Return errormsg
                Return "Unable to synchronize to Data Base Menu.  See Terminal Output for more detail."
            End If

            If Not SendLine("VIEW/EDIT/OVRD DATA") Then Return SendFailedMessage
            If WaitForTerminalState(TerminalStateValue.SelectVeoGroupPrompt, 10) Then
                '=== Left of the first group is the current status screen
                If Not SendBytes(ChrW(27) & "[D", errormsg) Then Return errormsg
                PauseForCommRead(1)

                For intRetryCounter As Integer = 1 To 5
                    ' The bar's maximum is 20 for this stage, so every try starts again from 0.
                    pbBlocks.Value = 0
                    errormsg = GetGcmVeoGroupData(veoGroup, logInfo)
                    If errormsg = String.Empty OrElse Abort Then Exit For
                    AppendText(txtCaptureLog, "    Request #" & intRetryCounter.ToString & " failed: " & errormsg & _
                               SwString.IIf(intRetryCounter < 5, " (Retrying)", " (Giving up)") + vbNewLine)
                Next
            ElseIf Abort Then
                Return errormsg
            ElseIf Me.TerminalState = TerminalStateValue.WhatPrompt Then
                ' At this point GetOlderRevVeoData reads every group still unread, which includes
                ' group 0.
                errormsg = GetOlderRevVeoData(logInfo)
            Else
                Return "Unable to synchronize to Select VEO Group Prompt.  See Terminal Output for more detail."
            End If

            If Abort Then Return String.Empty
            ' Success is judged by WasReadComplete rather than by errormsg, so the reason given is
            ' the last try's message.
            If Not veoGroup.WasReadComplete Then Return "Unable to retrieve Current Status Data: " & errormsg
        End If

        ' The return to the main menu runs whether group 0 was read now or earlier; its failure is
        ' not reported when Abort is set.
        If Not ReturnToMainMenu() AndAlso Not Abort Then Return "Unable to return to Main Menu"
        Return String.Empty
    End Function



#End Region

End Class
