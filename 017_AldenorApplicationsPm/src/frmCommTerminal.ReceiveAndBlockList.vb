' Talks to a controller over a text terminal: it cleans incoming bytes, finds prompts, drives
' menus, reads the block list into a project database, and runs the whole collection. ReceiveBytes
' is the one consumer of incoming text: it strips cursor codes, joins lines split across reads,
' and sets TerminalState from each prompt it sees. ReturnToMainMenu, WaitForTerminalState and
' PauseForCommRead poll TerminalState, LastByteReadAt and Abort while pumping messages, so
' commands go out one screen at a time. GetBlockList turns on CaptureLines around the report so
' AnalyzeBlockList can parse CapturedLines. btnGetBlockData_Click then gets the block list, block
' data and VEO data in that order, marking progress flags in the Parameters table.
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Data
Imports Aldenor.Types

Partial Public Class frmCommTerminal
    Inherits System.Windows.Forms.Form

#Region "Class-Level Declarations"

    ''' <summary>
    ''' Written into the Parameters table at the start of every collection run.
    ''' </summary>
    Private Const VersionCommUtility As Integer = 232

#End Region

#Region "Connect and Disconnect"

    ''' <summary>
    ''' Can be called with any fragment of the stream, so a line may arrive in pieces; the static
    ''' buffer carries an unfinished trailing line into the next call.
    ''' </summary>
    Private Sub ReceiveBytes(ByVal strBytesRead As String)
        ' Keeps its value between calls and is shared by every call on every form instance,
        ' because a Static local in a class method lives per instance but is not reset per call.
        Static sBuffer As String = String.Empty

        'Display what the PMB sent
        If chkLogToHexDump.Checked Then
            ' The hex dump and VT100 view get the raw fragment, before buffering or escape
            ' stripping.
            lvHexOutput.AddBytes(strBytesRead)
        End If
        lvVt100.WriteBytes(strBytesRead)

        Dim charByte As Char

        'Capture incoming bytes for later use
        If CaptureBytes Then
            ' Each char's code is stored as one byte, so the capture keeps the stream before any
            ' clean-up.
            For Each charByte In strBytesRead.ToCharArray 'EXPENSIVE
                CapturedBytes.Add(CByte(Asc(charByte)))
            Next
        End If

        ' Prepending the held partial line comes before stripping and normalising, so an escape
        ' code or line ending split across two reads is joined first and then handled.
        If sBuffer <> String.Empty Then
            strBytesRead = sBuffer & strBytesRead
            sBuffer = String.Empty
        End If

        ' Removes the clear screen, cursor home, cursor down, cursor up and erase line sequences,
        ' and the bell, so prompts start at column 0 for the StartsWith tests below.
        strBytesRead = strBytesRead.Replace(Chr(27) & "[2J", String.Empty)
        strBytesRead = strBytesRead.Replace(Chr(27) & "[H", String.Empty)
        strBytesRead = strBytesRead.Replace(Chr(27) & "[B", String.Empty)
        strBytesRead = strBytesRead.Replace(Chr(27) & "[A", String.Empty)
        strBytesRead = strBytesRead.Replace(Chr(27) & "[0K", String.Empty)
        strBytesRead = strBytesRead.Replace(CStr(Chr(7)), String.Empty)

        'Normalize on CRLF format
        strBytesRead = strBytesRead.Replace(vbCrLf, CStr(Chr(254)))
        ' Chr(254) marks every break before the final swap back to CRLF. CRLF and LFCR pairs are
        ' matched before lone CR or LF, so a pair yields one break, not two. For example, "A" CR
        ' LF CR "B" becomes "A" CRLF CRLF "B". A real Chr(254) in the input would also become a
        ' line break.
        strBytesRead = strBytesRead.Replace(vbLf & vbCr, CStr(Chr(254)))
        strBytesRead = strBytesRead.Replace(vbCr, CStr(Chr(254)))
        strBytesRead = strBytesRead.Replace(vbLf, CStr(Chr(254)))
        strBytesRead = strBytesRead.Replace(CStr(Chr(254)), vbCrLf)

        ' When the text has no CRLF at all, crLfPosn is 0 and nothing is buffered, so a fragment
        ' with no line break is passed on whole.
        If Not strBytesRead.EndsWith(vbCrLf) Then
            'Unless we have a complete line, always leave the trailing partial line in the buffer
            Dim crLfPosn As Integer
            crLfPosn = InStrRev(strBytesRead, vbCrLf)
            If crLfPosn > 0 Then
                'Remove the trailing line from the string
                sBuffer = Mid(strBytesRead, crLfPosn + 2)
                ' This prompt is sent with no line ending, so it would otherwise wait in the
                ' buffer until more bytes came. Adding CRLF lets the state parser see it at once.
                If sBuffer = "PRESS <ESC> TO CONT" Then
                    'Special case - do not hold this line in the buffer or else need additional user input
                    strBytesRead = strBytesRead & vbCrLf
                    sBuffer = String.Empty
                Else
                    ' Keeps everything up to and including the last CRLF (crLfPosn + 1 is the LF),
                    ' while the text after it waits in sBuffer.
                    strBytesRead = StrLeft(strBytesRead, crLfPosn + 1)
                End If
            End If
        End If

        If TabControl1.TabPages.Contains(tbpTerminal) Then
            ' Caps the terminal text box. Once it passes 30000 characters only the last 20000 are
            ' kept, so appends stay cheap during long reports.
            If txtTerminal.TextLength > 30000 Then
                txtTerminal.Text = StrRight(txtTerminal.Text, 20000)
            End If
            AppendText(txtTerminal, strBytesRead)
        End If

        'Figure out the current state of the machine
        Dim arrLines() As String
        arrLines = SplitLines(strBytesRead, True)

        Dim intTerminalState As TerminalStateValue
        Dim strLine As String
        ' Each non-empty line is tested in the order shown and the first match wins. Lines that
        ' match nothing leave TerminalState as it was, and the last recognised line in a fragment
        ' sets the final state.
        For Each strLine In arrLines
            If strLine <> String.Empty Then
                intTerminalState = TerminalStateValue.Unknown

                If strLine.StartsWith("USER NAME:") Then
                    intTerminalState = TerminalStateValue.UserNamePrompt
                ElseIf strLine.StartsWith("PASSWORD:") Then
                    intTerminalState = TerminalStateValue.PasswordPrompt
                ElseIf strLine.StartsWith("MAIN MENU") Then
                    intTerminalState = TerminalStateValue.MainMenu
                ElseIf strLine.StartsWith("REPORTS MENU") Then
                    intTerminalState = TerminalStateValue.ReportsMenu
                ElseIf strLine.StartsWith("SEND REPORT") Then
                    intTerminalState = TerminalStateValue.SendReportPrompt
                ElseIf strLine.StartsWith("SEL BLOCK TO REPORT") Then
                    intTerminalState = TerminalStateValue.SelectBlockToReportPrompt
                ElseIf strLine.StartsWith("PRESS <ESC> TO CONT") Then
                    intTerminalState = TerminalStateValue.PressEscPrompt
                ElseIf strLine.EndsWith("LOGGED OFF") Then
                    intTerminalState = TerminalStateValue.LoggedOff
                ElseIf strLine.StartsWith("CONNECT ") Then
                    intTerminalState = TerminalStateValue.ModemConnected
                ElseIf strLine.StartsWith("SYSTEM MENU") Then
                    intTerminalState = TerminalStateValue.SystemMenu
                ElseIf strLine.StartsWith("DATA BASE MENU") Then
                    intTerminalState = TerminalStateValue.DataBaseMenu
                ElseIf strLine.StartsWith("SELECT VEO GROUP") Then
                    intTerminalState = TerminalStateValue.SelectVeoGroupPrompt
                ElseIf strLine.StartsWith("VIEW EDIT DATA") Then
                    intTerminalState = TerminalStateValue.LcmViewEditDataPrompt
                ElseIf strLine.StartsWith("PG DOWN") Then
                    intTerminalState = TerminalStateValue.LcmPgDownPrompt
                ElseIf strLine.StartsWith("PG UP") Then
                    intTerminalState = TerminalStateValue.LcmPgUpPrompt
                ElseIf strLine.StartsWith("WHAT?") Then
                    intTerminalState = TerminalStateValue.WhatPrompt
                End If

                ' The closing ESC prompt is left out of CapturedLines, so the captured report ends
                ' with its last data line.
                If CaptureLines AndAlso intTerminalState <> TerminalStateValue.PressEscPrompt Then
                    CapturedLines.Add(strLine)
                End If

                If intTerminalState <> TerminalStateValue.Unknown Then
                    AppendText(txtActionLog, "Terminal State: " & intTerminalState.ToString & vbCrLf)
                    TerminalState = intTerminalState
                End If
            End If
        Next
    End Sub

#End Region

#Region " Executable Commands "

    ''' <summary>
    ''' Returns only after a quiet period: the deadline starts intSeconds from now and keeps moving
    ''' to intSeconds after the most recent byte. For example, with 1 second, a call at 10:00:00 and
    ''' a byte at 10:00:00.8, it returns at 10:00:01.8 or later. It does not test Abort itself.
    ''' </summary>
    Private Sub PauseForCommRead(Optional ByVal intSeconds As Integer = 1)
        'Wait until all bytes have been recieved AND
        ' intSeconds has elapsed since the last byte was received
        Dim timeDone As Date
        'Set an arbitraty minimum time
        timeDone = Now.AddSeconds(intSeconds)
        Do Until Now >= timeDone
            ' Pumps queued window messages so the form stays responsive while this loop runs.
            Application.DoEvents()
            timeDone = SwDate.Max(timeDone, LastByteReadAt.AddSeconds(intSeconds))
        Loop
    End Sub

    ''' <summary>
    ''' Drives the terminal back to the main menu from whatever state it is in. It takes one step
    ''' per pass (escape out, log in, or confirm), then waits for the reply, all within a 20 second
    ''' overall limit. It returns False on timeout, on Abort, or when a send fails.
    ''' </summary>
    Public Function ReturnToMainMenu() As Boolean
        Dim blnMainMenuFound As Boolean = False
        Dim timeDone As Date = Now.AddSeconds(20)

        ' A MainMenu state may be stale, so it is cleared and one ESC is sent. The loop is then
        ' entered at the one-second wait, and it returns True only after a fresh main menu line
        ' arrives.
        If TerminalState = TerminalStateValue.MainMenu Then
            'Case where murmuring, do not get out of sync
            TerminalState = TerminalStateValue.Unknown
            If Not SendByte(27) Then Return False
            GoTo WaitOneSecond
        End If

        ' The 20 second limit is fixed at entry and is not extended by incoming bytes, unlike the
        ' waits in PauseForCommRead and WaitForTerminalState.
        Do Until blnMainMenuFound
            If Now > timeDone Then
                MessageBox.Show("Unable to synchronize back to the Main Menu.  Refer to the Terminal Output for more detail.", ApplicationName, MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)
                Return False
            End If

            'Very important to allow bytes to be read -- also important to only allow
            ' one login exchange at a time or terminal will be many pages out of sync
            PauseForCommRead()
            If Abort Then Return False

            Select Case TerminalState
                ' With the screen unknown, four ESCs back out of any nesting and two CRs prompt
                ' the controller to redraw. The CR sends ignore their result.
                Case TerminalStateValue.Unknown
                    If Not SendByte(27) Then Return False
                    If Not SendByte(27) Then Return False
                    If Not SendByte(27) Then Return False
                    If Not SendByte(27) Then Return False
                    SendByte(13) ' CR
                    SendByte(13)
                Case TerminalStateValue.LoggedOff
                    If Not SendByte(27) Then Return False
                    If Not SendByte(27) Then Return False
                    SendByte(13)
                    SendByte(13)
                ' The password and user name come from the form's text boxes as they stand at that
                ' moment, and each is sent as one line.
                Case TerminalStateValue.PasswordPrompt
                    If Not SendLine(txtPassword.Text) Then Return False
                Case TerminalStateValue.UserNamePrompt
                    If Not SendLine(txtUserName.Text) Then Return False
                Case TerminalStateValue.MainMenu
                    AppendText(txtActionLog, "-- FOUND THE MAIN MENU --" & vbCrLf)
                    Return True
                Case TerminalStateValue.ReportsMenu
                    If Not SendByte(27) Then Return False
                Case TerminalStateValue.SelectBlockToReportPrompt
                    If Not SendByte(27) Then Return False
                Case TerminalStateValue.SendReportPrompt
                    If Not SendByte(27) Then Return False
                Case TerminalStateValue.PressEscPrompt
                    If Not SendByte(27) Then Return False
                Case TerminalStateValue.SystemMenu
                    If Not SendByte(27) Then Return False
                Case TerminalStateValue.DataBaseMenu
                    If Not SendByte(27) Then Return False
                Case TerminalStateValue.SelectVeoGroupPrompt
                    If Not SendByte(27) Then Return False
                ' These deeper screens get four ESCs in one pass. The single-level menus and
                ' prompts above get one ESC and rely on later passes.
                Case TerminalStateValue.LcmViewEditDataPrompt
                    If Not SendByte(27) Then Return False
                    If Not SendByte(27) Then Return False
                    If Not SendByte(27) Then Return False
                    If Not SendByte(27) Then Return False
                Case TerminalStateValue.WhatPrompt
                    If Not SendByte(27) Then Return False
                    If Not SendByte(27) Then Return False
                    If Not SendByte(27) Then Return False
                    If Not SendByte(27) Then Return False
                Case TerminalStateValue.LcmPgUpPrompt
                    If Not SendByte(27) Then Return False
                Case TerminalStateValue.LcmPgDownPrompt
                    If Not SendByte(27) Then Return False


            End Select


' Each pass ends with one second of message pumping that checks Abort. This spaces out the login
' exchanges so only one is in flight at a time.
WaitOneSecond:
            Dim timeNext As Date
            timeNext = Now.AddSeconds(1)
            Do Until Now >= timeNext
                'Very important to allow bytes to be read -- also important to only allow
                ' one login exchange at a time or terminal will be many pages out of sync
                If Abort Then Return False
                Application.DoEvents()
            Loop

        Loop
    End Function

    ''' <summary>
    ''' Returns True once TerminalState equals the target, after letting the rest of that screen
    ''' arrive. Returns False on Abort or when no byte has come for intTimeoutSecondsAfterLastRead
    ''' seconds. TerminalState is not cleared here, so the call succeeds at once if the state
    ''' already matches.
    ''' </summary>
    Private Function WaitForTerminalState(ByVal intTerminalState As TerminalStateValue, ByVal intTimeoutSecondsAfterLastRead As Integer) As Boolean
        Dim timeDone As Date
        'Set an arbitraty minimum time
        timeDone = Now.AddSeconds(intTimeoutSecondsAfterLastRead)
        Do Until Now >= timeDone
            If TerminalState = intTerminalState Then
                If Abort Then Return False
                ' Waits for a quiet second after the match, so the rest of the screen is read
                ' before the caller sends its next command.
                PauseForCommRead()
                Return True
            End If

            'Give a second to get more data 
            Dim timeNext As Date = Now.AddSeconds(1)
            Do Until Now >= timeNext
                If Abort Then Return False
                Application.DoEvents()
            Loop


            ' The timeout is counted from the later of the start and the last received byte, so a
            ' long report that keeps streaming does not time out.
            timeDone = SwDate.Max(timeDone, LastByteReadAt.AddSeconds(intTimeoutSecondsAfterLastRead))
            If Abort Then Return False
        Loop

        Return False
    End Function

    ''' <summary>
    ''' Runs REPORTS, then BLOCK LIST, then TO LOCAL TERMINAL, and records the report between the
    ''' send-report prompt and the ESC prompt. The lines are parsed, and on success the Blocks and
    ''' BlockAttributes tables are rewritten. It returns Nothing if a send fails; otherwise it
    ''' returns the parsed info, with IsValid False on any error.
    ''' </summary>
    Private Function GetBlockList() As PmAsdBlockLogInfo
        Dim strError As String = String.Empty
        Dim logInfoDetail As New PmAsdBlockLogInfo
        Dim smCnProject As SwDbConnection = Nothing
        ' Clearing Abort here means a Stop pressed before this run does not end it early.
        Abort = False

        AppendText(txtCaptureLog, "Getting Block List..." & vbCrLf)

        If Not ReturnToMainMenu() Then Return Nothing

        If Not SendLine("REPORTS") Then Return Nothing
        If Not WaitForTerminalState(TerminalStateValue.ReportsMenu, 10) Then
            ' On Abort the jump happens with strError empty, so no message is shown or logged.
            If Abort Then GoTo DisplayError
            strError = "Unable to synchronize to Reports Menu.  See Terminal Output for more detail."
            GoTo DisplayError
        End If

        If Not SendLine("BLOCK LIST") Then Return Nothing
        If Not WaitForTerminalState(TerminalStateValue.SendReportPrompt, 10) Then
            If Abort Then GoTo DisplayError
            strError = "Unable to synchronize to Send Report Prompt.  See Terminal Output for more detail."
            GoTo DisplayError
        End If

        ' Capture starts only after the send-report prompt, so earlier menu lines are not parsed.
        ' It is switched off again on every path that reaches DisplayError.
        CapturedLines.Clear()
        CaptureLines = True
        If Not SendLine("TO LOCAL TERMINAL") Then CaptureLines = False : Return Nothing
        If Not WaitForTerminalState(TerminalStateValue.PressEscPrompt, 10) Then
            If Abort Then GoTo DisplayError
            strError = "Did not get complete Block List.  See Terminal Output for more detail."
            GoTo DisplayError
        End If
        CaptureLines = False
        ' ESC answers the prompt that ended the report.
        SendByte(27)

        logInfoDetail = AnalyzeBlockList()

        If logInfoDetail.IsValid Then
            smCnProject = New SwDbConnection(SwDbNetProvider.AccessOleDb, "<JET_DATABASE_PASSWORD>")
            smCnProject.FileName = Me.SaveFileFullPath
            Dim smCmProject As SwDbCommand
            Dim strSql As String
            smCmProject = smCnProject.Open(strError)
            If strError <> String.Empty Then
                strError = "Unable to open project file '" & SaveFileFullPath & "': " & strError
                GoTo DisplayError
            End If

            ' Both tables are emptied before the insert, so a second run replaces the earlier
            ' block list rather than adding to it.
            strSql = "DELETE * FROM Blocks"
            smCmProject.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then
                strError = StrSqlErrorMsg("Unable to Clear Block Table in Database", strError, strSql)
                GoTo DisplayError
            End If

            strSql = "DELETE * FROM BlockAttributes"
            smCmProject.ExecuteNonQuery(strSql, strError)
            If strError <> String.Empty Then
                strError = StrSqlErrorMsg("Unable to Clear Block Attrbiute Table in Database", strError, strSql)
                GoTo DisplayError
            End If

            Dim intBlockID As Integer = 0
            With logInfoDetail
                Dim veltaLiaBlock As VeltaLiaAsdBlockNode
                For Each veltaLiaBlock In .Blocks
                    ' IDs are renumbered from 1 in list order and written back to each block, so
                    ' the database IDs and the in-memory IDs match.
                    intBlockID += 1
                    veltaLiaBlock.BlockID.Value = intBlockID
                    strSql = "INSERT INTO Blocks (BlockID, BlockType, BlockName) VALUES (" _
                        & StrSqlParam(intBlockID, False) _
                        & StrSqlParam(veltaLiaBlock.BlockType.Value, False) _
                        & StrSqlParam(veltaLiaBlock.BlockName.Value, True) _
                        & ")"
                    smCmProject.ExecuteNonQuery(strSql, strError)
                    If strError <> String.Empty Then
                        strError = StrSqlErrorMsg("Unable to Insert Block into Database", strError, strSql)
                        GoTo DisplayError
                    End If
                Next

                'Save Out Additional Data
                strSql = "UPDATE [Parameters] SET DeviceNumber = " _
                    & StrSqlParam(.DeviceNumber, False) _
                    & "DeviceType = " & StrSqlParam(.DeviceType, False) _
                    & "NetworkName = " & StrSqlParam(.NetworkName, True)
                smCmProject.ExecuteNonQuery(strSql, strError)
                If strError <> String.Empty Then
                    strError = StrSqlErrorMsg("Unable to Update Device Information in Database", strError, strSql)
                    GoTo DisplayError
                End If

                ' BlockCountFound equals the number inserted here, because AnalyzeBlockList adds
                ' one for each block it appends.
                AppendText(txtCaptureLog, "Found " & .BlockCountFound.ToString & " Blocks" & vbCrLf)
            End With
        Else
            strError = logInfoDetail.ErrorMessage
        End If

' Shared exit for success and failure: it stops capture and closes the connection if one was
' created. On error it logs, shows the message, and marks the result invalid.
DisplayError:
        CaptureLines = False
        If Not smCnProject Is Nothing Then smCnProject.Close()

        If strError <> String.Empty Then
            AppendText(txtCaptureLog, strError & vbCrLf)
            MessageBox.Show(strError, ApplicationName, MessageBoxButtons.OK, _
                MessageBoxIcon.Exclamation)
            logInfoDetail.IsValid = False
        End If

        Return logInfoDetail
    End Function

    ''' <summary>
    ''' A state machine over CapturedLines that looks for the BLOCK LIST heading, then the device
    ''' line, then the block count line, then reads block cells. It returns invalid with
    ''' ErrorMessage set if a parse fails, if no count was found, or if the number of blocks read
    ''' differs from the count.
    ''' </summary>
    Private Function AnalyzeBlockList() As PmAsdBlockLogInfo
        Dim strError As String = String.Empty
        Dim logInfoDetail As New PmAsdBlockLogInfo
        Dim intState As AnalyzeBlockListState

        intState = AnalyzeBlockListState.LookingForBlockListHeading

        For Each strLine As String In CapturedLines
            Select Case intState
                Case AnalyzeBlockListState.LookingForBlockListHeading
                    If strLine.StartsWith("BLOCK LIST") Then
                        intState = AnalyzeBlockListState.LookingForDeviceNameHeading
                    End If
                Case AnalyzeBlockListState.LookingForDeviceNameHeading
                    ' Lines that parse with neither an error nor a valid result are skipped, and
                    ' the search for the device line goes on.
                    With PmAsdBlockParser.ParseNetworkDeviceLine(strLine)
                        If .ErrorMessage <> String.Empty Then
                            strError = .ErrorMessage
                            GoTo DisplayError
                        End If

                        If .IsValid Then
                            logInfoDetail.DeviceType = .DeviceType
                            logInfoDetail.DeviceNumber = .DeviceNumber
                            logInfoDetail.NetworkName = .NetworkName
                            intState = AnalyzeBlockListState.LookingForBlockCount
                        End If
                    End With
                Case AnalyzeBlockListState.LookingForBlockCount
                    ' Expects a line such as "42 BLOCKS". Split on single spaces this gives "42"
                    ' and "BLOCKS", so the expected count is 42. A count that parses to 0 ends the
                    ' analysis with an error.
                    If strLine.Contains("BLOCKS") Then
                        Dim strItemList() As String
                        strItemList = strLine.Split(" "c)

                        If strItemList.Length >= 2 AndAlso strItemList(1).StartsWith("BLOCK") Then
                            logInfoDetail.BlockCountExpected = SwInteger.Parse(strItemList(0), 0, "")
                            If logInfoDetail.BlockCountExpected = 0 Then
                                strError = "Block Count is 0 or malformed; found " & strLine
                                GoTo DisplayError
                            End If
                            intState = AnalyzeBlockListState.ReadingBlockNames
                        End If
                    End If
                ' Once reached, this state holds for every remaining captured line.
                Case AnalyzeBlockListState.ReadingBlockNames
                    Dim strExtraData As String
                    Dim strThisBlock As String
                    Dim intColonPosn As Integer
                    strExtraData = strLine
                    'Has up to three (3) blocks per line
                    Do Until strExtraData = String.Empty
                        ' Cells are fixed 18-character columns. For example, "LABEL:ALPHA" padded
                        ' to 18, then "PID:LOOP1", gives the cell "LABEL:ALPHA", and the rest from
                        ' character 19 gives "PID:LOOP1". Text before the colon is the block type
                        ' and text after it is the block name.
                        strThisBlock = StrLeft(strExtraData, 18).Trim
                        strExtraData = Mid(strExtraData, 19)
                        If strThisBlock <> String.Empty Then
                            intColonPosn = InStr(strThisBlock, ":")
                            ' Cells without a colon are skipped without error.
                            If intColonPosn > 0 Then
                                Dim strBlockType As String
                                Dim strBlockName As String
                                strBlockName = StrLeft(strThisBlock, intColonPosn - 1)
                                strBlockType = Mid(strThisBlock, intColonPosn + 1)
                                ' The type text must exist in the BlockType column of the standard
                                ' block table, or the whole analysis stops.
                                If PmAsdBlockParser.GcmStandardBlockTable.FindRow("BlockType", strBlockName, strError) Is Nothing Then
                                    strError = "Unknown Block Type '" & strBlockName & "' in line " & strLine
                                    GoTo DisplayError
                                End If
                                logInfoDetail.BlockCountFound += 1
                                Dim VeltaLiaAsdBlock As New VeltaLiaAsdBlockNode
                                VeltaLiaAsdBlock.BlockID.Value = logInfoDetail.BlockCountFound
                                VeltaLiaAsdBlock.BlockType.Value = strBlockName
                                VeltaLiaAsdBlock.BlockName.Value = strBlockType
                                logInfoDetail.Blocks.Add(VeltaLiaAsdBlock)
                            End If
                        End If

                    Loop
                Case AnalyzeBlockListState.Done
                    'Intentionally ignored
            End Select
        Next

        ' For example, expected 42 and found 41 gives "Expecting 42 blocks; found 41". Only an
        ' exact match sets IsValid.
        If logInfoDetail.BlockCountExpected = 0 Then
            strError = "Unable to find Block List"
        ElseIf logInfoDetail.BlockCountExpected <> logInfoDetail.BlockCountFound Then
            strError = "Expecting " & logInfoDetail.BlockCountExpected.ToString & " blocks; found " & logInfoDetail.BlockCountFound.ToString
        Else
            logInfoDetail.IsValid = True
        End If

DisplayError:
        If strError <> String.Empty Then
            logInfoDetail.ErrorMessage = strError
            logInfoDetail.IsValid = False
        End If

        Return logInfoDetail
    End Function

    ''' <summary>
    ''' Runs the full collection. It stamps the version, gets the block list if none is held, reads
    ''' each block's data, marks IsBlocksComplete, reads the VEO data, then marks IsComplete. Every
    ''' exit goes through DisplayError, which re-enables the controls and reports the outcome.
    ''' </summary>
    Private Sub btnGetBlockData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetBlockData.Click
        Dim strSql As String
        Dim strError As String = String.Empty

        Abort = False
        btnStopMain.Enabled = True
        btnStopTerminal.Enabled = True
        IsRunning = True

        AppendText(txtCaptureLog, "Starting Collection..." & vbCrLf)

        Dim smCn As SwDbConnection
        smCn = New SwDbConnection(SwDbNetProvider.AccessOleDb, "<JET_DATABASE_PASSWORD>")
        smCn.FileName = Me.SaveFileFullPath

        strSql = "UPDATE [Parameters] SET VersionCommUtility = " & VersionCommUtility.ToString
        smCn.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then
            strError = StrSqlErrorMsg("Unable to Mark Database Version", strError, strSql)
            GoTo DisplayError
        End If

        ' Turning off the hex dump keeps ReceiveBytes from adding to it during the run.
        chkLogToHexDump.Checked = False

        TimeStart = Now

        UpdateControls()

        ' The block list is fetched only when none is held yet. A later run reuses BlockLogInfo
        ' and resumes from it.
        If BlockLogInfo.BlockCountFound = 0 Then
            'Collect Block Log Information
            Dim logInfo As PmAsdBlockLogInfo
            logInfo = GetBlockList()
            ' GetBlockList returns Nothing when a send fails and an invalid object on other
            ' errors, so both are checked.
            If logInfo Is Nothing OrElse Not logInfo.IsValid Then
                strError = "Unable to get Block List"
                GoTo DisplayError
            End If

            BlockLogInfo = logInfo

            UpdateControls()
        End If

        pbBlocks.Value = 0
        pbBlocks.Maximum = BlockLogInfo.BlockCountFound
        UpdateControls()

        strError = GetBlockData(BlockLogInfo)

        If strError <> String.Empty Then
            GoTo DisplayError
        End If

        ' After Abort the run jumps to cleanup with no error, so no message is shown and the
        ' completion flags are not written.
        If Abort Then GoTo DisplayError

        strSql = "UPDATE [Parameters] SET IsBlocksComplete = True"
        smCn.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then
            strError = StrSqlErrorMsg("Unable to Mark Database as IsBlocksComplete", strError, strSql)
            GoTo DisplayError
        End If

        strError = GetVeoData()

        If strError <> String.Empty Then
            GoTo DisplayError
        End If

        If Abort Then GoTo DisplayError

        strSql = "UPDATE [Parameters] SET IsComplete = True, IsVeoGroupsComplete = True"
        smCn.ExecuteNonQuery(strSql, strError)
        If strError <> String.Empty Then
            strError = StrSqlErrorMsg("Unable to Mark Database as Complete", strError, strSql)
            GoTo DisplayError
        End If




DisplayError:
        ' Cleanup runs on success, error and abort alike. Disconnecting first, when asked, leaves
        ' the port closed before the controls are refreshed.
        If chkDisconnectWhenDone.Checked Then btnClosePort_Click(Nothing, Nothing)

        btnStopMain.Enabled = False
        btnStopTerminal.Enabled = False
        IsRunning = False
        lblTimeRemaining.Text = String.Empty
        UpdateControls()

        If strError <> String.Empty Then
            MessageBox.Show(strError, ApplicationName, MessageBoxButtons.OK, _
                MessageBoxIcon.Exclamation)
            AppendText(txtCaptureLog, "ERROR: " & strError & vbCrLf)
        ElseIf Not Me.Abort AndAlso BlockLogInfo.BlockCountScanned = BlockLogInfo.BlockCountFound Then
            AppendText(txtCaptureLog, "Capture Complete." & vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Steps through the block list, fetching data for each block whose LayoutFlag is clear through
    ''' the two-argument overload, with up to five attempts. It updates the progress bar and
    ''' remaining-time estimate as it goes. It returns the first lasting error, or an empty string.
    ''' </summary>
    Private Function GetBlockData(ByVal logInfo As PmAsdBlockLogInfo) As String
        Dim strError As String = String.Empty

        If Not logInfo.IsValid Then Return logInfo.ErrorMessage

        Dim intCountCompleted, intSecondsCompleted As Integer
        intCountCompleted = 0
        intSecondsCompleted = 0

        pbBlocks.Value = 0

        Dim veltaLiaBlock As VeltaLiaAsdBlockNode
        For Each veltaLiaBlock In logInfo.Blocks
            ' The progress bar value is the running count of blocks visited, and it is later
            ' copied into BlockCountScanned.
            pbBlocks.Value += 1

            ' Blocks whose LayoutFlag is already set are passed over, so a resumed run fetches
            ' only the blocks not done yet.
            If Not veltaLiaBlock.LayoutFlag Then
                ' With this admin option on, non-LABEL blocks go straight to Skip and still count
                ' as scanned.
                If AdminCollectOnlyLabelBlocks AndAlso veltaLiaBlock.BlockType.Value <> "LABEL" Then
                    GoTo Skip
                End If

                AppendText(txtCaptureLog, "Getting Block Data for " & veltaLiaBlock.BlockTypeAndName & "..." & vbCrLf)

                Dim timeBlockStart, timeDone As Date
                timeBlockStart = Now

                For intTry As Integer = 1 To 5
                    strError = GetBlockData(veltaLiaBlock, logInfo)
                    ' An empty error ends the retries. After the fifth failure, LayoutFlag decides
                    ' the outcome below.
                    If strError = String.Empty Then Exit For
                    Dim strMsg As String
                    strMsg = "    Request #" & intTry.ToString & " failed: " & strError
                    If intTry < 5 Then
                        strMsg &= " (Retrying)"
                    Else
                        strMsg &= " (Giving up)"
                    End If
                    AppendText(txtCaptureLog, strMsg & vbCrLf)
                Next
                timeDone = Now

                Dim IntervalElapsed As TimeSpan = timeDone.Subtract(timeBlockStart)
                intSecondsCompleted += CInt(IntervalElapsed.TotalSeconds)

                intCountCompleted += 1

                Dim intCountRemaining As Integer
                ' BlockCountScanned is updated only at Skip, so the remaining count still includes
                ' the block just fetched.
                intCountRemaining = logInfo.BlockCountFound - logInfo.BlockCountScanned

                Dim intSecondsRemaining As Integer
                ' Average seconds per fetched block times the blocks left. For example, 90 seconds
                ' over 3 blocks with 10 left gives 30 × 10 = 300 seconds, shown as 00:05:00.
                intSecondsRemaining = CInt(intSecondsCompleted / intCountCompleted * intCountRemaining)
                lblTimeRemaining.Text = New TimeSpan(0, 0, intSecondsRemaining).ToString

                If Abort Then
                    GoTo DoneLooping
                End If
            End If

            ' A block still without LayoutFlag after the retries stops the whole loop and wraps
            ' the last error with the block's name.
            If Not veltaLiaBlock.LayoutFlag Then
                ' Was not able to sync a new Firmware Value, so Quit Syncing
                strError = "Unable to retrieve Block Data for " & veltaLiaBlock.ToString & ": " & strError
                GoTo DoneLooping
            End If

Skip:
            BlockLogInfo.BlockCountScanned = pbBlocks.Value
            UpdateControls()
        Next

        ' Reached only when the loop runs to the end, so an abort or a failed block leaves both
        ' completion flags as they were.
        BlockLogInfo.IsBlockDataComplete = (BlockLogInfo.BlockCountScanned = BlockLogInfo.BlockCountFound)

        IsBlocksComplete = BlockLogInfo.IsBlockDataComplete

DoneLooping:
        If strError <> String.Empty Then
            logInfo.ErrorMessage = strError
        End If

        Return strError
    End Function

    ''' <summary>
    ''' Every wait loop of a run checks Abort, so the run stops at its next wait.
    ''' </summary>
    Private Sub btnStopMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStopMain.Click, btnStopTerminal.Click
        Abort = True
    End Sub

    ''' <summary>
    ''' Logs in with the user name and password when the controller asks for them, and stops at the
    ''' main menu.
    ''' </summary>
    Private Sub btnReturnToMainMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReturnToMainMenu.Click, btnGetUserPass.Click
        ' A Stop pressed earlier leaves Abort set, which would end ReturnToMainMenu at its first
        ' check.
        Abort = False
        ReturnToMainMenu()
    End Sub

    Private Sub btnLogOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogOff.Click
        Abort = False
        If Not ReturnToMainMenu() Then Exit Sub
        If Not SendLine("LOG OFF") Then Exit Sub
        ' A timeout shows a message, but an abort by the user does not.
        If Not WaitForTerminalState(TerminalStateValue.LoggedOff, 10) AndAlso Not Abort Then
            MessageBox.Show("Unable to Log Off.  See Terminal Output for more detail.", ApplicationName, MessageBoxButtons.OK, _
                MessageBoxIcon.Exclamation)
        End If
    End Sub

#End Region

#Region " Component Designer Variable Declarations "

#End Region

End Class
