' Loads an XML schedule of console scripts, validates it against a schema, and then polls on a
' half-second timer to run each script whose next run time has passed. Initialize must be called
' first: it creates the parameter and event collections, fills the list box and starts the pulse
' timer. Each tick calls CheckScheduledEvents, which stops the timer, runs the due script through
' RunScheduledEvent, moves its next run time forward, refreshes the list and restarts the timer.
' Script messages are appended to a text box log with time stamps. The log can be saved to a file
' under the application path, and it is emailed when the script's parameters name both a sender
' and a recipient.
Imports Aldenor.Applications.Console.SwConsoleScheduleEvent
Imports C1.C1Zip
Imports Aldenor.IO
Imports Aldenor.Net
Imports Aldenor.Xml
Imports Aldenor.Types

Namespace Aldenor.Applications.Console
Public Class SwConsoleForm

    ''' <summary>
    ''' Holds events in the same order as the list box rows, which cmdRunEvent_Click relies on when
    ''' mapping a selected row back to an event.
    ''' </summary>
    Private mcollScheduledEvents As SwConsoleScheduleEventCollection
    ''' <summary>
    ''' Passed to every script run through ParameterObjects; Initialize replaces it with an empty
    ''' collection.
    ''' </summary>
    Private mcollParameterObjects As Collection
    ''' <summary>
    ''' Set to True by the Abort button.
    ''' </summary>
    Private mboolAbort As Boolean

    Property ParameterObjects() As Collection
        Get
            Return mcollParameterObjects
        End Get
        Set(ByVal Value As Collection)
            mcollParameterObjects = Value
        End Set
    End Property


    ''' <summary>
    ''' Returns an empty string on success or the first error message. When the schedule or schema
    ''' file cannot be found, or validation fails, the list is not refreshed and the timer is not
    ''' started.
    ''' </summary>
    Function Initialize(ByVal strXmlScheduleFileName As String, ByVal strPathList As String) As String

        Dim xmlReader As SwXmlReader
        Dim xmlDoc As System.Xml.XmlDocument
        Dim strError As String = String.Empty
        Dim strScheduleSchemaFile As String
        Dim xmlEvent As System.Xml.XmlElement
        Dim scheduleEvent As SwConsoleScheduleEvent
        Dim strTempPath As String
        Dim xmlScheduleElement As System.Xml.XmlElement
        Dim xmlRoot As System.Xml.XmlElement

        'Create Empty Parameter Object Collection
        mcollParameterObjects = New Collection

        'Create Empty Schedule Collection
        mcollScheduledEvents = New SwConsoleScheduleEventCollection

        'Find the XML Schedule File in the PathList
        strTempPath = Aldenor.IO.SwFile.PathListFindFile(strXmlScheduleFileName, strPathList, False)
        ' PathListFindFile returns an empty string when the file is not on any listed path.
        If strTempPath = String.Empty Then
            strError = "Unable to find Schedule File '" & strXmlScheduleFileName & "'"
        Else
            'Adds the Path if the Schedule File to the Pathlist
            strPathList = Aldenor.IO.SwFile.PathListAddPath(strPathList, System.IO.Path.GetDirectoryName(strTempPath), False)

            'Find Schedule Schema
            strScheduleSchemaFile = Aldenor.IO.SwFile.PathListFindFile("SwConsoleScript.xsd", strPathList, False)
            ' The schedule file's own folder was just added to the path list, so a schema placed
            ' beside the schedule file is found even if the caller's list lacks that folder.
            If strScheduleSchemaFile = String.Empty Then
                strError = "Unable to find Schema File 'ConsoleScript.xsd'"
            Else
                'Load and Validate Schedule File
                xmlReader = New SwXmlReader
                xmlDoc = xmlReader.LoadAndValidate(strTempPath, strScheduleSchemaFile, strError)

                ' LoadAndValidate reports failure through strError, so a non-empty value here
                ' means the document must not be used.
                If strError <> "" Then
                    Return strError
                End If

                'Read and Parse Event
                xmlRoot = xmlDoc.DocumentElement
                ' A missing schedule element is not an error: the list is shown empty and the
                ' timer still starts.
                xmlScheduleElement = SwXml.FindChildElementByName(xmlRoot, "schedule", False)
                If Not xmlScheduleElement Is Nothing Then
                    For Each xmlNode As System.Xml.XmlNode In xmlScheduleElement.ChildNodes
                        ' Skips comments, text and whitespace nodes so that only elements are
                        ' treated as events.
                        If Not TypeOf xmlNode Is System.Xml.XmlElement Then Continue For
                        xmlEvent = CType(xmlNode, System.Xml.XmlElement)
                        ' Matching is case-insensitive, and elements with any other name are
                        ' ignored without a log line.
                        Select Case xmlEvent.Name.ToLower
                            Case "runconsolescript"
                                scheduleEvent = New SwConsoleScheduleEvent
                                Dim strTemp As String = SwXml.GetAttributeValue(xmlEvent, "filename", "")
                                scheduleEvent.ConsoleScriptFileName = Aldenor.IO.SwFile.PathListFindFile(strTemp, strPathList, False)

                                ' An unresolved script is logged and skipped while the rest of the
                                ' schedule still loads.
                                If scheduleEvent.ConsoleScriptFileName = "" Then
                                    OutputLogWrite("Unable to locate console script '" & strTemp & "'")

                                    Continue For

                                End If


                                ' day of week if specified
                                Dim strDayOfWeek As String = SwXml.GetAttributeValue(xmlEvent, "day", "")
                                If strDayOfWeek <> "" Then
                                    If Not scheduleEvent.SetDayOfWeek(strDayOfWeek) Then
                                        OutputLogWrite("Invalid day of week for console script '" & strTemp & "'")
                                        Continue For
                                    End If
                                End If

                                ' frequency
                                Dim strFrequency As String = SwXml.GetAttributeValue(xmlEvent, "frequency", "")
                                ' With no frequency given, the default is the weekly string when a
                                ' day is set and the daily string otherwise; both strings then
                                ' pass through SetFrequency like user input.
                                If strFrequency = "" Then
                                    If strDayOfWeek <> "" Then
                                        strFrequency = "7.0:0:0"
                                    Else
                                        strFrequency = "1.0:0:0"
                                    End If
                                End If
                                If Not scheduleEvent.SetFrequency(strFrequency) Then
                                    OutputLogWrite("Invalid frequency for console script '" & strTemp & "'")
                                    Continue For
                                End If

                                ' start time
                                Dim strTime As String = SwXml.GetAttributeValue(xmlEvent, "time", "")
                                ' Without a time attribute, the current time of day in short
                                ' format is used as the start time.
                                If strTime = "" Then
                                    strTime = Now.ToShortTimeString
                                End If
                                If scheduleEvent.SetRunAtNext(strTime) = False Then
                                    OutputLogWrite("Invalid time value for console script '" & strTemp & "'")
                                    Continue For
                                End If
                                ' Events are added only after every check passes, so rejected
                                ' entries never appear in the list or get run.
                                mcollScheduledEvents.Add(scheduleEvent)

                                ' write output
                                OutputLogWrite("Console script '" & scheduleEvent.ConsoleScriptFileName & "' scheduled to run at " & scheduleEvent.RunAtNext)

                        End Select
                    Next
                End If

                ' update display and start pulse
                EventDisplayUpdate()
                PulseStart()

            End If
        End If

        Return strError

    End Function

    Private Sub cmdClearOutputLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClearOutputLog.Click
        OutputLogClear()
    End Sub

    Private Sub cmdSaveOutputLog_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSaveOutputLog.Click
        Dim strFileName As String = OutputLogSave()
        MsgBox("Log written to " & strFileName, MsgBoxStyle.Information + MsgBoxStyle.OKOnly)
    End Sub

    Private Sub cmdRunEvent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRunEvent.Click

        'If an event is selected, run it.
        If lbxEventDisplay.SelectedIndex >= 0 Then
            ' SelectedIndex counts from 0, while the collection is indexed from 1 here, hence the
            ' added one.
            RunScheduledEvent(mcollScheduledEvents(lbxEventDisplay.SelectedIndex + 1))
        End If

    End Sub

    ''' <summary>
    ''' Cancel keeps the form open. OK writes a final line and saves the log before the form closes.
    ''' </summary>
    Private Sub frmSwConsoleForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        'Verify that the user wants to close the Console
        If MessageBox.Show("Are you sure you want to close the Console", "Aldenor Console", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Global.System.Windows.Forms.DialogResult.Cancel Then
            e.Cancel = True
        Else
            'Shut down the Console
            OutputLogWrite("Application Shut Down by User")
            OutputLogSave()
        End If

    End Sub

    Private Sub cmdAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbort.Click
        'Set the abort flag to indicate the user wants to stop execution of the current console script
        mboolAbort = True
    End Sub

    Private Sub EventDisplayUpdate()

        Dim objScheduleEvent As SwConsoleScheduleEvent
        Dim strListItem As String

        'Clear the Listbox
        lbxEventDisplay.Items.Clear()

        For Each objScheduleEvent In mcollScheduledEvents
            ' Each row shows the next run time, a tab, and the script's file name without its
            ' folder.
            strListItem = CStr(objScheduleEvent.RunAtNext) & vbTab & System.IO.Path.GetFileName(objScheduleEvent.ConsoleScriptFileName)
            lbxEventDisplay.Items.Add(strListItem)
        Next

    End Sub

    Private Sub CheckScheduledEvents()

        Dim objScheduleEvent As SwConsoleScheduleEvent

        ' After a run, RunAtNext moves forward by whole Frequency steps until it is back in the
        ' future, so an event several periods overdue runs only once.
        For Each objScheduleEvent In mcollScheduledEvents
            'Is it time for Event to run?
            If objScheduleEvent.RunAtNext < Now Then
                'Stop second tick while scripts are running
                PulseStop()
                ' The log is cleared before each run, so the text that is later emailed or saved
                ' holds only this run's output. Earlier lines that were not saved are discarded.
                OutputLogClear()


                'Run the Scheduled Console Script File
                RunScheduledEvent(objScheduleEvent)

                'Increment the Run at Next time by the frequency
                Do
                    ' Example: with a one-day frequency, a 08:00 Monday slot checked at 10:00
                    ' Wednesday steps to Tuesday 08:00, then Wednesday 08:00, then Thursday 08:00,
                    ' and stops there. With a zero frequency, the body adds nothing once and
                    ' exits, so the event stays due and runs again on the next tick.
                    objScheduleEvent.RunAtNext = objScheduleEvent.RunAtNext.Add(objScheduleEvent.Frequency)
                Loop While objScheduleEvent.RunAtNext < Now AndAlso objScheduleEvent.Frequency > TimeSpan.Zero

                'Update Display
                EventDisplayUpdate()

                'Start Timer Second Tick Again
                PulseStart()
            End If

        Next

    End Sub

    ''' <summary>
    ''' Runs one event's script, logs its messages and may email the log. It returns an empty string
    ''' on every path; email failures are only written to the log.
    ''' </summary>
    Private Function RunScheduledEvent(ByVal swEvent As SwConsoleScheduleEvent) As String

        Dim strError As String = String.Empty
        Dim objScript As SwConsoleScript
        Dim messages As SwMessageCollection
        Dim strEmailLogTo As String
        Dim strEmailLogFrom As String

        If swEvent Is Nothing Then
            Return String.Empty
        End If

        objScript = Nothing
        ' The same ApplicationPath(2) base folder is used by OutputLogSave for its Log Files
        ' folder.
        messages = SwConsoleScript.ExecuteScript(swEvent.ConsoleScriptFileName, SwFile.ApplicationPath(2), ParameterObjects, False, objScript)

        'Write Messages to Output Log
        If (messages.Flags And SwMessageCollectionFlags.DontLog) = 0 Then

            ' Messages with empty text are left out of the log.
            For Each objMessage As SwMessage In messages
                ' don't log empty lines
                If objMessage.Message <> "" Then
                    OutputLogWrite(objMessage)
                End If
            Next

            'Email Log
            strEmailLogTo = objScript.Parameters.GetParameterValue("EmailLogTo", "")
            ' EmailLogTo always wins. EmailLogIfErrorsTo is used only when EmailLogTo is empty and
            ' at least one error was reported.
            If strEmailLogTo = String.Empty AndAlso messages.ErrorCount() > 0 Then
                strEmailLogTo = objScript.Parameters.GetParameterValue("EmailLogIfErrorsTo", "")
            End If
            strEmailLogFrom = objScript.Parameters.GetParameterValue("EmailLogFrom", "")

            ' Mail is sent only when both a recipient and a sender are known.
            If strEmailLogTo <> "" And strEmailLogFrom <> "" Then

                'Create Email
                Dim strSubject As String
                Dim strBodyHTML As String
                Dim strAppName As String

                'Create Subject And HTML Body
                strAppName = objScript.Parameters.GetParameterValue("EmailLogAppName", "")
                ' Falls back to the default application name for the subject and body when
                ' EmailLogAppName is empty.
                If strAppName = "" Then
                    strAppName = "Aldenor Console"
                End If

                strSubject = "Administrative Batch Report from the " & strAppName

                strBodyHTML = "The following is the log from the " & strAppName & ":<br/><br/>"
                ' The body is the entire log text box, HTML-encoded and wrapped in a font element
                ' whose style comes from StrHtmlStyleString.
                strBodyHTML &= "<font style=" & """" & Aldenor.Types.SwString.StrHtmlStyleString("c9") & """" & ">"
                strBodyHTML &= Aldenor.Types.SwString.StrHtmlEncode(txtOutputLog.Text, True, False)
                strBodyHTML &= "</font>"

                'Send the Error and Log Email
                strError = SwMail.SendMail(strEmailLogFrom, strEmailLogTo, "", strSubject, strBodyHTML.ToString, True, Nothing, "")
                ' On failure the log stays in the text box with the error appended. On success it
                ' is saved to a file and then cleared.
                If strError <> "" Then
                    OutputLogWrite(New SwMessage("Unable to Email Console Script Log to '" & strEmailLogTo & "': " & strError, SwMessageType.Error, 0))

                Else

                    'Log Output
                    OutputLogSave()
                    OutputLogClear()

                End If

            End If
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' Every log write ends here, so the whole Text string is rebuilt on each append and grows with
    ''' the log.
    ''' </summary>
    Sub OutputLogAppendText(ByVal strAppendText As String)

        txtOutputLog.Text &= strAppendText

    End Sub

    ''' <summary>
    ''' Builds the line as date, long time, four spaces per indent level, the message type prefix,
    ''' then the text; for example, an indent level of 2 gives eight spaces.
    ''' </summary>
    Sub OutputLogWrite(ByVal msg As SwMessage)

        ' write the time stamp
        Dim strMessage As String = msg.TimeStamp.ToShortDateString & " " & msg.TimeStamp.ToLongTimeString & ": " & Aldenor.Types.SwString.StrRepeat("    ", msg.IndentLevel) & msg.MessageTypePrefix

        ' write the message
        strMessage &= msg.Message

        ' output the whole thing
        OutputLogAppendText(strMessage & vbCrLf)

    End Sub

    ''' <summary>
    ''' Stamps the line with the current time, not a time carried by a message.
    ''' </summary>
    Sub OutputLogWrite(ByVal strMessage As String)

        Dim strTimeStamp As String

        'Create Final Line With Time Stamp
        strTimeStamp = Now.ToShortDateString & " " & Now.ToLongTimeString & ": "
        OutputLogAppendText(strTimeStamp & strMessage & vbCrLf)

    End Sub

    Private Sub OutputLogWriteFileEvent(ByVal strMessage As String)

        ' File events reach the log only while the checkbox is ticked.
        If chkLogFileEvents.Checked Then
            OutputLogWrite(strMessage)
        End If

    End Sub

    Private Sub OutputLogClear()

        'Reset Output Log
        txtOutputLog.Text = ""

    End Sub

    ''' <summary>
    ''' Returns the written path, or an empty string when the file could not be written. The format
    ''' string starts with a hyphen, so the name has two hyphens after ConsoleLog, and two saves in
    ''' the same second use the same name.
    ''' </summary>
    Private Function OutputLogSave() As String

        Dim strOutputFile As String
        Dim objStreamWriter As System.IO.StreamWriter = Nothing

        'Log Output
        strOutputFile = SwFile.ApplicationPath(2) & "\Log Files\" & "ConsoleLog-" & Format(Now, "-MMddyy-HHmmss") & ".txt"
        Try
            objStreamWriter = New System.IO.StreamWriter(strOutputFile)
            objStreamWriter.Write(txtOutputLog.Text)
            objStreamWriter.Close()
        Catch e As Exception

            ' release the file even when the write failed part way
            If objStreamWriter IsNot Nothing Then
                Try
                    objStreamWriter.Dispose()
                Catch
                End Try
            End If

            ' error
            OutputLogWrite("ERROR: Unable to create log file " & strOutputFile & ": " & e.Message)
            ' The failure is logged to the text box, so the error line survives for the next save.
            Return String.Empty

        End Try

        ' output message
        OutputLogWrite("Log written to " & strOutputFile)

        ' return the file name that was written
        Return strOutputFile

    End Function

    ''' <summary>
    ''' A 500 ms interval means a due event starts within about half a second of its time. Each
    ''' start also appends a log line, including the restart after every scheduled run.
    ''' </summary>
    Private Sub PulseStart()
        'Start the timer
        Pulse.Interval = 500
        Pulse.Enabled = True
        cmdPulse.Text = "Stop Pulse"
        OutputLogWrite("Pulse Started")
    End Sub

    Private Sub PulseStop()
        'Stop the Times
        Pulse.Enabled = False
        cmdPulse.Text = "Start Pulse"
        OutputLogWrite("Pulse Stopped")
    End Sub


    ''' <summary>
    ''' Toggles the timer, and the button caption always names the opposite action.
    ''' </summary>
    Private Sub cmdPulse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPulse.Click

        If Not Pulse.Enabled Then
            PulseStart()
        Else
            PulseStop()
        End If

    End Sub

    Private Sub Pulse_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pulse.Tick
        ' All schedule checks start from this tick, so while the timer is stopped nothing runs
        ' automatically.
        CheckScheduledEvents()
    End Sub

End Class
End Namespace
