' Runs a terminal form that talks to a device through a port object created as a TcpSerialPort. It
' can send typed lines, single bytes, VT100 arrow sequences and a modem dial command. OpenPort is
' the gate for traffic: SendLine, SendByte and the byte-array SendBytes call it before writing,
' and the string SendBytes reaches it through SendByte. It returns an empty string on success or
' an error message, and a fresh open starts Timer1, whose ticks poll the port and pass received
' text to ReceiveBytes. Status properties such as IsRunning, IsBlocksComplete and
' IsVeoGroupsComplete drive which controls are enabled and the coloured status labels. The port
' stays open between sends until the close button or a form close shuts it.
Option Explicit On
Option Strict On

Imports System.Text
Imports System.IO
Imports System.IO.Ports
Imports Aldenor.Classes
Imports Aldenor.Error
Imports Aldenor.Types
Imports Aldenor.IO

Partial Public Class frmCommTerminal
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblDeviceType As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblTimeRemaining As System.Windows.Forms.Label
    Friend WithEvents lblTimeElapsed As System.Windows.Forms.Label
    Friend WithEvents grpTime As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptionsSepAdmin As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOptionsAdmin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkDisconnectWhenDone As System.Windows.Forms.CheckBox
    Friend WithEvents grpStatus As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' In this file these three labels are written by Load (blank or placeholder text), by the
    ''' IsBlocksComplete and IsVeoGroupsComplete setters, and by UpdateStatusFileIsReady.
    ''' </summary>
    Friend WithEvents lblStatusVeoGroupsComplete As System.Windows.Forms.Label
    Friend WithEvents lblStatusBlocksComplete As System.Windows.Forms.Label
    Friend WithEvents lblStatusFileIsReady As System.Windows.Forms.Label
    Friend WithEvents mnuHelpUsersGuide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator

    '*******************************************************************************************
    '*******************************************************************************************
    Private Sub frmCommTerminal_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    '*******************************************************************************************
    '*******************************************************************************************
        If e.CloseReason = CloseReason.UserClosing Then
            ' Only a close the user starts is confirmed; closes for other reasons, such as a
            ' Windows shutdown or an Application.Exit call, skip the prompt. Cancelling sets
            ' e.Cancel and returns before the port is touched, so the connection stays up.
            If MessageBox.Show("Are you sure you want to close the Terminal?", ApplicationName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
                e.Cancel = True
                Exit Sub
            End If
        End If
        ' The click handler ignores its sender and arguments, so passing Nothing reuses its
        ' close-and-log steps; it does nothing if the port is already closed.
        btnClosePort_Click(Nothing, Nothing)
    End Sub

    '*******************************************************************************************
    '*******************************************************************************************
    Private Sub frmCommTerminal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    '*******************************************************************************************
    '*******************************************************************************************

        Dim objSettings As New SwIniFile(SwFile.ApplicationPathWithTrailingSlash & "Settings.ini")
        ' The settings file is read from the application folder, and False is passed as the
        ' default for the Misc/AdminMode entry.
        AdminMode = objSettings.ReadBoolean("Misc", "AdminMode", False)

        ' Created here, before anything reads SerialPort1; FormClosing, the timer poll and the
        ' send routines all dereference it.
        SerialPort1 = New TcpSerialPort

        lvVt100.Initialize()
        lvVt100.DebugLog = txtCaptureLog
        btnSendLeftArrow.Text = Chr(223)
        btnSendRightArrow.Text = Chr(224)
        btnSendUpArrow.Text = Chr(225)
        btnSendDownArrow.Text = Chr(226)

        'Tab Control 1
        TabControl1.TabPages.Remove(tbpHexDump)
        ' The hex dump, action log and terminal pages start hidden. While tbpTerminal is absent,
        ' SendLine, SendByte and SendBytes skip their '>>' echo to txtTerminal, though OpenPort
        ' and the close handler still append to that box.
        TabControl1.TabPages.Remove(tbpActionLog)
        TabControl1.TabPages.Remove(tbpTerminal)

        lblTimeElapsed.Text = String.Empty
        lblTimeRemaining.Text = String.Empty
        lblStatusBlocksComplete.Text = "No file is open."
        lblStatusVeoGroupsComplete.Text = String.Empty
        lblStatusFileIsReady.Text = String.Empty

        ' The SavePath setter passes this through SwFile.FileSpecWithoutTrailingSlash before
        ' storing it.
        SavePath = SwFile.ApplicationPathWithTrailingSlash() & "Save"

    End Sub

    '*******************************************************************************************
    '*******************************************************************************************
    Private Sub frmCommTerminal_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    '*******************************************************************************************
    '*******************************************************************************************

        Select Case e.KeyCode
            ' key <Up>
            Case Keys.Up, Keys.KeyCode And Keys.Up
                ' Each arrow key is acted on only while the VT100 page is selected. It goes
                ' through the same click handler as its on-screen button, so it is sent as that
                ' handler's escape sequence.
                If (TabControl1.SelectedTab Is tbpVt100) = True Then btnSendUpArrow_Click(Nothing, Nothing)
            ' key <Dwn>
            Case Keys.Down, Keys.KeyCode And Keys.Down
                If (TabControl1.SelectedTab Is tbpVt100) = True Then btnSendDownArrow_Click(Nothing, Nothing)
            ' key <Lft>
            Case Keys.Left, Keys.KeyCode And Keys.Left
                If (TabControl1.SelectedTab Is tbpVt100) = True Then btnSendLeftArrow_Click(Nothing, Nothing)
            ' key <Rght>
            Case Keys.Right, Keys.KeyCode And Keys.Right
                If (TabControl1.SelectedTab Is tbpVt100) = True Then btnSendRightArrow_Click(Nothing, Nothing)
            ' key <CR>
            Case Keys.Enter, Keys.KeyCode And Keys.Enter
                If (TabControl1.SelectedTab Is tbpVt100) = True Then
                    ' Focus() tries to move focus to txtSend and returns whether that worked; a CR
                    ' is sent only when the attempt fails, otherwise Enter just leaves the caret
                    ' in the send box.
                    If txtSend.Focus() = False Then
                        btnSendCR_Click(Nothing, Nothing)
                    End If
                End If
            ' key <ESC>
            Case Keys.Escape, Keys.KeyCode And Keys.Escape
                ' Escape goes out as the single byte 27 through SendByte.
                If (TabControl1.SelectedTab Is tbpVt100) = True Then btnSendEsc_Click(Nothing, Nothing)
        End Select

    End Sub

    '*******************************************************************************************
    '*******************************************************************************************
    Private Sub UpdateControls()
    '*******************************************************************************************
    '*******************************************************************************************

        TabControl1.Visible = (SaveFileFullPath <> String.Empty)
        ' The title shows only the file-name part of the save path; when no save file is set, the
        ' tab control is hidden and the title is left as it was.
        If SaveFileFullPath <> String.Empty Then Me.Text = "Aldenor Technologies' NW8000 Communications Terminal - [" & SwFile.FileSpecFileName(SaveFileFullPath) & "]"

        ' This must come before the IsRunning block, which ANDs this value with blnCanChangeModes;
        ' in the reverse order this line would overwrite that result, and the dial button would be
        ' enabled during a run on a modem connection.
        btnModemDial.Enabled = (SerialPortParameters.ConnectionType = SwSerialPortParameters.SerialConnectionType.Modem)

        ' A zero count means the device total is not known yet, so "TBD" is shown instead of 0.
        If BlockLogInfo.BlockCountFound > 0 Then
            lblTotalBlockCount.Text = BlockLogInfo.BlockCountFound.ToString
        Else
            lblTotalBlockCount.Text = "TBD"
        End If
        lblCollectedBlockCount.Text = BlockLogInfo.BlockCountScanned.ToString
        lblDeviceType.Text = BlockLogInfo.DeviceType
        lblDeviceNumber.Text = BlockLogInfo.DeviceNumber.ToString
        lblNetworkName.Text = BlockLogInfo.NetworkName

        ' While IsRunning is True, each control below is disabled, so the user can't open, close,
        ' dial or send by hand during a run.
        Dim blnCanChangeModes As Boolean = Not IsRunning
        btnOpenPort.Enabled = blnCanChangeModes
        btnClosePort.Enabled = blnCanChangeModes
        btnModemDial.Enabled = (btnModemDial.Enabled And blnCanChangeModes)
        txtUserName.Enabled = blnCanChangeModes
        txtPassword.Enabled = blnCanChangeModes
        btnGetBlockData.Enabled = blnCanChangeModes
        txtSend.Enabled = blnCanChangeModes
        btnSend.Enabled = blnCanChangeModes
        btnSendCR.Enabled = blnCanChangeModes
        btnSendEsc.Enabled = blnCanChangeModes
        btnSendUpArrow.Enabled = blnCanChangeModes
        btnSendDownArrow.Enabled = blnCanChangeModes
        btnSendLeftArrow.Enabled = blnCanChangeModes
        btnSendRightArrow.Enabled = blnCanChangeModes
        btnSendPlus.Enabled = blnCanChangeModes
        btnSendByte.Enabled = blnCanChangeModes
        btnLogOff.Enabled = blnCanChangeModes

        ' DoEvents lets the form repaint the new enabled states and labels before control returns
        ' to the caller.
        Application.DoEvents()

    End Sub

    '*******************************************************************************************
    '*******************************************************************************************
    Private Sub AppendText(ByVal txt As TextBox, ByVal strText As String)
    '*******************************************************************************************
    '*******************************************************************************************

        If txt.TextLength + strText.Length > 30000 Then
            ' Once the combined length would pass 30000 characters, the box is trimmed with
            ' SwString.StrRight(…, 20000) before appending. Example: 29,990 existing characters
            ' plus a 20-character line gives 30,010, so the trim runs first.
            txt.Text = SwString.StrRight(txt.Text, 20000)
        End If

        ' Only capture-log entries get a time prefix. The prefix is added after the size check, so
        ' the box can end up a few characters past the limit the check used.
        If txt Is txtCaptureLog Then strText = SwDate.Format(Now, "hh:mm:ss") & "  " & strText

        txt.AppendText(strText)

    End Sub

    '*******************************************************************************************
    '*******************************************************************************************
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        '*******************************************************************************************
        '*******************************************************************************************

        SerialPort1OnTimerTick()

        ' Polling runs first on every tick, whether or not a run is active; the elapsed-time label
        ' is cleared whenever IsRunning is False.
        If IsRunning Then
            ' CInt rounds the elapsed seconds to a whole number, and TimeSpan carries the excess
            ' seconds into minutes and hours. For example, 3725.6 seconds becomes 3726 and shows
            ' as 01:02:06.
            lblTimeElapsed.Text = New TimeSpan(0, 0, CInt((Now - TimeStart).TotalSeconds)).ToString()
        Else
            lblTimeElapsed.Text = String.Empty
        End If

    End Sub

#Region "Commands..."

    '*******************************************************************************************
    '*******************************************************************************************
    '*** Getters

    Public Property ApplicationName() As String
        Get
            ' Supplies the caption of each message box this file shows.
            Return mvarApplicationName
        End Get
        Set(ByVal value As String)
            mvarApplicationName = value
        End Set
    End Property

    Public Property HelpAboutForm() As System.Windows.Forms.Form
        Get
            Return mvarHelpAboutForm
        End Get
        Set(ByVal value As System.Windows.Forms.Form)
            mvarHelpAboutForm = value
        End Set
    End Property

    ''' <summary>
    ''' Must be assigned before OpenPort, SendLine, btnModemDial_Click or UpdateControls run,
    ''' because all of them dereference it without a null check.
    ''' </summary>
    Public Property SerialPortParameters() As SwSerialPortParameters
        Get
            Return mvarSerialPortParameters
        End Get
        Set(ByVal value As SwSerialPortParameters)
            mvarSerialPortParameters = value
        End Set
    End Property

    Public Property SavePath() As String
        Get
            Return mvarSavePath
        End Get
        Set(ByVal value As String)
            ' Values go through SwFile.FileSpecWithoutTrailingSlash before being stored, so the
            ' getter may not return exactly the string that was set.
            mvarSavePath = SwFile.FileSpecWithoutTrailingSlash(value)
        End Set
    End Property

    Public Property SaveFileFullPath() As String
        Get
            Return mvarSaveFileFullPath
        End Get
        Set(ByVal value As String)
            ' UpdateControls treats an empty value as "no file open" and hides the tab control.
            mvarSaveFileFullPath = value
        End Set
    End Property

    Public Property AdminMode() As Boolean
        Get
            Return mvarAdminMode
        End Get
        Set(ByVal value As Boolean)
            mvarAdminMode = value
        End Set
    End Property

    Public Property AdminCollectOnlyLabelBlocks() As Boolean
        Get
            Return mvarAdminCollectOnlyLabelBlocks
        End Get
        Set(ByVal value As Boolean)
            mvarAdminCollectOnlyLabelBlocks = value
        End Set
    End Property

    Public Property TerminalState() As TerminalStateValue
        Get
            Return mvarTerminalState
        End Get
        Set(ByVal value As TerminalStateValue)
            mvarTerminalState = value
        End Set
    End Property

    Public Property LastByteReadAt() As DateTime
        Get
            ' SerialPort1OnTimerTick sets this just before each read attempt, so it holds the time
            ' of the latest poll that found bytes waiting.
            Return mvarLastByteReadAt
        End Get
        Set(ByVal value As DateTime)
            mvarLastByteReadAt = value
        End Set
    End Property

    Public Property CaptureLines() As Boolean
        Get
            Return mvarCaptureLines
        End Get
        Set(ByVal value As Boolean)
            mvarCaptureLines = value
        End Set
    End Property

    Public Property CapturedLines() As List(Of String)
        Get
            Return mvarCapturedLines
        End Get
        Set(ByVal value As List(Of String))
            mvarCapturedLines = value
        End Set
    End Property

    Public Property CaptureBytes() As Boolean
        Get
            Return mvarCaptureBytes
        End Get
        Set(ByVal value As Boolean)
            mvarCaptureBytes = value
        End Set
    End Property

    Public Property CapturedBytes() As ArrayList
        Get
            Return mvarCapturedBytes
        End Get
        Set(ByVal value As ArrayList)
            mvarCapturedBytes = value
        End Set
    End Property

    Public Property BlockLogInfo() As PmAsdBlockLogInfo
        Get
            Return mvarBlockLogInfo
        End Get
        Set(ByVal value As PmAsdBlockLogInfo)
            mvarBlockLogInfo = value
        End Set
    End Property

    Public Property IsRunning() As Boolean
        Get
            ' UpdateControls and the elapsed-time display both read this, but setting it does not
            ' refresh the controls; UpdateControls has to be called afterwards.
            Return mvarIsRunning
        End Get
        Set(ByVal value As Boolean)
            mvarIsRunning = value
        End Set
    End Property

    Public Property Abort() As Boolean
        Get
            ' btnModemDial_Click clears this before dialing and reads it after a failed wait, to
            ' tell a cancel apart from a failed connection.
            Return mvarAbort
        End Get
        Set(ByVal value As Boolean)
            mvarAbort = value
        End Set
    End Property

    Public Property TimeStart() As DateTime
        Get
            ' Start of the current run; Timer1_Tick measures elapsed time from it while IsRunning
            ' is True.
            Return mvarTimeStart
        End Get
        Set(ByVal value As DateTime)
            mvarTimeStart = value
        End Set
    End Property

    Public Property IsComplete() As Boolean
        Get
            Return mvarIsComplete
        End Get
        Set(ByVal value As Boolean)
            ' Unlike the plain properties above, this setter and the two below refresh the status
            ' labels as a side effect, so assigning the same value again still repaints them.
            mvarIsComplete = value
            UpdateStatusFileIsReady()
        End Set
    End Property

    Public Property IsBlocksComplete() As Boolean
        Get
            Return mvarIsBlocksComplete
        End Get
        Set(ByVal value As Boolean)
            mvarIsBlocksComplete = value
            ' True shows a green COMPLETE message and False a red NOT COMPLETE one; the overall
            ' readiness label is then recomputed from all three flags.
            If value Then
                lblStatusBlocksComplete.Text = "Block Collection is COMPLETE"
                lblStatusBlocksComplete.ForeColor = Color.Green
            Else
                lblStatusBlocksComplete.Text = "Block Collection is NOT COMPLETE"
                lblStatusBlocksComplete.ForeColor = Color.Red
            End If
            UpdateStatusFileIsReady()
        End Set
    End Property

    Public Property IsVeoGroupsComplete() As Boolean
        Get
            Return mvarIsVeoGroupsComplete
        End Get
        Set(ByVal value As Boolean)
            mvarIsVeoGroupsComplete = value
            ' Same pattern as IsBlocksComplete: green for True, red for False, then the readiness
            ' label is recomputed.
            If value Then
                lblStatusVeoGroupsComplete.Text = "VEO Group/Current Status Data Collection is COMPLETE"
                lblStatusVeoGroupsComplete.ForeColor = Color.Green
            Else
                lblStatusVeoGroupsComplete.Text = "VEO Group/Current Status Data Collection is NOT COMPLETE"
                lblStatusVeoGroupsComplete.ForeColor = Color.Red
            End If
            UpdateStatusFileIsReady()
        End Set
    End Property

    '*******************************************************************************************
    '*******************************************************************************************
    Private Sub UpdateStatusFileIsReady()
    '*******************************************************************************************
    '*******************************************************************************************

        If IsComplete OrElse (IsBlocksComplete AndAlso IsVeoGroupsComplete) Then
            ' IsComplete alone gives the green message. With IsComplete False, IsBlocksComplete
            ' True and IsVeoGroupsComplete False, the blue partial message shows. With both
            ' IsComplete and IsBlocksComplete False, the red message shows whatever the VEO flag
            ' is.
            lblStatusFileIsReady.Text = "You can now upload this file to the Aldenor Automated Services web site"
            lblStatusFileIsReady.ForeColor = Color.Green
        ElseIf IsBlocksComplete Then
            lblStatusFileIsReady.Text = "You can upload this file to the Aldenor Automated Services web site, but the VEO Group/Current Status Data won't be available"
            lblStatusFileIsReady.ForeColor = Color.Blue
        Else
            lblStatusFileIsReady.Text = "You must finish collecting the Block Data before you can upload this file to the Aldenor Automated Services web site"
            lblStatusFileIsReady.ForeColor = Color.Red
        End If

        ' DoEvents repaints the label straight away.
        Application.DoEvents()

    End Sub

    '*******************************************************************************************
    '*******************************************************************************************
    ' OpenPort
    '
    ' [Returns]
    ' "" = OK
    ' <string> = Error Message
    '*******************************************************************************************
    '*******************************************************************************************
    Private Function OpenPort() As String
        ' An empty string means success; any other text is the error that callers show or log.
        Dim strError As String = String.Empty

        ' A port that is already open returns success without reapplying parameters or restarting
        ' the timer, which is what lets each send routine call this before every write.
        If SerialPort1.IsOpen = True Then Return String.Empty

        Try
            ' ApplyToSerialPort runs first, so the ASCII encoding and 10000 ms write timeout set
            ' next are the final values, whatever it set.
            SerialPortParameters.ApplyToSerialPort(SerialPort1)
            SerialPort1.Encoding = System.Text.Encoding.ASCII
            SerialPort1.WriteTimeout = 10000
            SerialPort1.Open()
        Catch ex As System.Exception
            ' The message combines the port name with the exception text; the success logging and
            ' the timer start below are then skipped.
            strError = "Unable to Open " & SerialPortParameters.PortName & ": " & ex.Message
        End Try

        If strError = String.Empty Then
            AppendText(txtCaptureLog, "Port " & SerialPortParameters.PortName & " Opened Successfully" & vbCrLf)
            AppendText(txtTerminal, "Port " & SerialPortParameters.PortName & " Opened Successfully" & vbCrLf)
            lvVt100.WriteBytes("Port " & SerialPortParameters.PortName & " Opened Successfully" & vbCrLf)
            ' Polling starts only after a successful open: every 500 ms Timer1_Tick calls
            ' SerialPort1OnTimerTick to drain received text.
            Timer1.Interval = 500
            Timer1.Start()
        End If

        ' Failures are also written to the terminal box, on top of whatever the caller does with
        ' the returned text.
        If strError <> String.Empty Then AppendText(txtTerminal, strError & vbCrLf)

        Return strError
    End Function

    '*******************************************************************************************
    '*******************************************************************************************
    Private Sub btnOpenPort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenPort.Click
        '*******************************************************************************************
        '*******************************************************************************************
        Dim strError As String = String.Empty

        strError = OpenPort()

        If strError <> String.Empty Then
            ' OpenPort has already logged the failure to txtTerminal; this adds the dialog.
            MessageBox.Show(strError, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

    End Sub

    '*******************************************************************************************
    '*******************************************************************************************
    Private Sub btnClosePort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClosePort.Click
        '*******************************************************************************************
        '*******************************************************************************************
        If SerialPort1.IsOpen = True Then
            ' Timer1 keeps running after the close; its poll returns at once while the port is
            ' closed, and a later OpenPort restarts it at the same interval.
            SerialPort1.Close()
            AppendText(txtCaptureLog, "Port Closed." & vbCrLf)
            AppendText(txtTerminal, "Port Closed." & vbCrLf)
            lvVt100.WriteBytes("Port Closed." & vbCrLf)

        End If
    End Sub

    '*******************************************************************************************
    '*******************************************************************************************
    Private Sub btnModemDial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModemDial.Click
        '*******************************************************************************************
        '*******************************************************************************************
        Dim strError As String = String.Empty

        ' Abort is cleared first so a cancel left from an earlier dial is not read as one for this
        ' attempt.
        Abort = False
        strError = OpenPort()
        ' The empty branch leaves OpenPort's message in strError for the dialog at the end.
        If strError <> String.Empty Then
        Else
            AppendText(txtCaptureLog, "Dialing " & SerialPortParameters.PhoneNumber & "..." & vbCrLf)
            AppendText(txtTerminal, "Dialing " & SerialPortParameters.PhoneNumber & "..." & vbCrLf)
            lvVt100.WriteBytes("Dialing " & SerialPortParameters.PhoneNumber & "..." & vbCrLf)
            ' ATDT is the Hayes tone-dial command; SendLine ends it with the configured line
            ' terminator.
            SendLine("ATDT" & SerialPortParameters.PhoneNumber)

            ' The wait is given ModemConnected and 60. A False result is reported as a cancel when
            ' Abort is True, and otherwise as no connection.
            If WaitForTerminalState(TerminalStateValue.ModemConnected, 60) = False Then
                If Abort = True Then
                    strError = "Connection Cancelled"
                Else
                    strError = "Modem Did Not Connect"
                End If
            Else
                ' On success, only the capture log records the connection; no dialog is shown.
                AppendText(txtCaptureLog, "Connected" & vbCrLf)
            End If
        End If

        If strError <> String.Empty Then MessageBox.Show(strError, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

    End Sub

    '*******************************************************************************************
    '*******************************************************************************************
    Private Function SendLine(ByVal strLine As String) As Boolean
        '*******************************************************************************************
        '*******************************************************************************************
        Dim strError As String = String.Empty

        ' Once we connect, the port is already open, so this only opens it if needed.
        strError = OpenPort()
        If strError <> String.Empty Then
            ' When the open fails, the terminal box gets two entries: OpenPort's own message and
            ' the ERROR line appended below.
            MessageBox.Show(strError, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            ' The terminator is copied from the parameters on every send, so WriteLine ends each
            ' line with the currently configured NewLine.
            SerialPort1.NewLine = SerialPortParameters.NewLine
            Try
                SerialPort1.WriteLine(strLine)
            Catch ex As System.Exception
                ' A write failure shows its dialog here. The closing block below then adds only
                ' the ERROR log line, so the user sees one dialog.
                strError = "Unable to send text: " & ex.Message
                MessageBox.Show(strError, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            If strError = String.Empty AndAlso TabControl1.TabPages.Contains(tbpTerminal) Then
                AppendText(txtTerminal, ">> " & strLine & vbCrLf)
            End If
        End If

        ' Don't close to port

        If strError <> String.Empty Then
            AppendText(txtTerminal, "ERROR: " & strError & vbCrLf)
            Return False
        Else
            Return True
        End If
    End Function

    '*******************************************************************************************
    '*******************************************************************************************
    Private Function SendByte(ByVal intByte As Integer) As Boolean
    '*******************************************************************************************
    '*******************************************************************************************

        Dim strError As String = String.Empty
        Dim strDerived As String

        ' Once we connect, the port is already open, so this only opens it if needed.
        strError = OpenPort()
        If strError <> String.Empty Then
            MessageBox.Show(strError, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' A failed open returns at once after one dialog, skipping the ERROR line that the
            ' write-failure path appends.
            Return False
        Else
            Try
                ' Chr turns the code into a single character, which is written as a one-character
                ' string.
                SerialPort1.Write((Chr(intByte)))
            Catch ex As System.Exception
                ' Unlike SendLine, this method defers the failure dialog to the closing block
                ' below.
                strError = "Unable to send text: " & ex.Message
            End Try
            ' The echo label names ESC, CR and LF; any other code is shown by number, so 65 echoes
            ' as "CHR(65)".
            If intByte = 27 Then
                strDerived = "<ESC>"
            ElseIf intByte = 13 Then
                strDerived = "<CR>"
            ElseIf intByte = 10 Then
                strDerived = "<LF>"
            Else
                strDerived = "CHR(" & intByte & ")"
            End If
            ' The echo appears only after a successful write, and only while the terminal page is
            ' in the tab control.
            If strError = String.Empty AndAlso TabControl1.TabPages.Contains(tbpTerminal) Then
                AppendText(txtTerminal, ">> " & strDerived & vbCrLf)
            End If
        End If

        ' Don't close to port

        If strError <> String.Empty Then
            MessageBox.Show(strError, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            AppendText(txtTerminal, "ERROR: " & strError & vbCrLf)
            Return False
        Else
            Return True
        End If

    End Function

    '*******************************************************************************************
    '*******************************************************************************************
    Private Function SendBytes(ByVal bytBytes() As Byte) As Boolean
    '*******************************************************************************************
    '*******************************************************************************************
        Dim strError As String = String.Empty

        ' This private overload takes raw bytes; text from the public string overload goes out one
        ' character at a time through SendByte instead.
        strError = OpenPort()
        If strError <> String.Empty Then
            MessageBox.Show(strError, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Else
            Try
                ' The whole array is written in one call and echoed as a single count line, so a
                ' 12-byte array logs ">> 12 Bytes Binary".
                SerialPort1.Write(bytBytes, 0, bytBytes.Length)
            Catch ex As System.Exception
                strError = "Unable to send bytes: " & ex.Message
            End Try

            If strError = String.Empty AndAlso TabControl1.TabPages.Contains(tbpTerminal) Then AppendText(txtTerminal, ">> " & bytBytes.Length.ToString & " Bytes Binary" & vbCrLf)
        End If

        ' Don't close to port

        If strError <> String.Empty Then
            MessageBox.Show(strError, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            AppendText(txtTerminal, "ERROR: " & strError & vbCrLf)
            Return False
        Else
            Return True
        End If

    End Function

    '*******************************************************************************************
    '*******************************************************************************************
    Public Function SendBytes(ByVal strBytes As String, Optional ByRef strError As String = "") As Boolean
    '*******************************************************************************************
    '*******************************************************************************************

        For Each c As Char In strBytes.ToCharArray
            ' Each character goes through SendByte on its own, so each byte gets its own OpenPort
            ' check, write and echo: ESC[A logs "<ESC>", "CHR(91)" and "CHR(65)". The loop stops
            ' at the first failure, leaving earlier bytes already sent. An empty string returns
            ' True without touching the port, and CByte throws for a code above 255.
            If Not SendByte(CByte(Asc(c))) Then
                strError = "Unable to Write to Comm Port"
                Return False
            End If
        Next c

        Return True

    End Function

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        SendLine(txtSend.Text)
    End Sub

    Private Sub btnSendByte_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendByte.Click
        ' The typed value is parsed by SwInteger.Parse and sent as one character through SendByte.
        SendByte(SwInteger.Parse(txtByteToSend.Text))
    End Sub

    Private Sub btnSendCR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendCR.Click
        SendByte(13)
    End Sub

    Private Sub btnSendEsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendEsc.Click
        SendByte(27)
    End Sub

    Private Sub btnSendPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendPlus.Click
        ' 43 is the ASCII code for '+'.
        SendByte(43)
    End Sub

    ' The arrow keys go out as VT100 cursor sequences: ESC[A up, ESC[B down, ESC[C right, ESC[D left.
    Private Sub btnSendUpArrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendUpArrow.Click
        SendBytes(ChrW(27) & "[A")
    End Sub

    Private Sub btnSendDownArrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendDownArrow.Click
        SendBytes(ChrW(27) & "[B")
    End Sub

    Private Sub btnSendRightArrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendRightArrow.Click
        SendBytes(ChrW(27) & "[C")
    End Sub

    Private Sub btnSendLeftArrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendLeftArrow.Click
        SendBytes(ChrW(27) & "[D")
    End Sub

    Private Sub btnClearTerminalLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearTerminalLog.Click
        ' Only the terminal box is cleared; the capture log and the VT100 view keep their
        ' contents.
        txtTerminal.Clear()
    End Sub

#End Region

    '*******************************************************************************************
    '*******************************************************************************************
    Private Sub SerialPort1_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs)
    '*******************************************************************************************
    '*******************************************************************************************
        AppendText(txtTerminal, "ERROR: _ErrorReceived event received" & vbCrLf)
    End Sub

    '*******************************************************************************************
    '*******************************************************************************************
    Private Sub SerialPort1OnTimerTick()
    '*******************************************************************************************
    '*******************************************************************************************
        Dim strError As String = String.Empty
        Dim strRead As String

        ' The timer keeps firing after the port closes, and this early exit is what keeps those
        ' ticks from touching it.
        If SerialPort1.IsOpen = False Then Exit Sub

        strRead = String.Empty
        ' All waiting data is drained in one tick by looping until BytesToRead is zero, which also
        ' picks up text that arrives during the loop. Exceptions from a read are discarded, and
        ' the loop checks BytesToRead again.
        Do While SerialPort1.BytesToRead > 0
            Try
                LastByteReadAt = Now()
                strRead += SerialPort1.ReadExisting()
            Catch ex As System.Exception
            End Try
        Loop

        ' Everything collected in this tick reaches ReceiveBytes as one string, so a single device
        ' message may be split across two ticks, or two messages may arrive joined.
        If strRead.Length > 0 Then ReceiveBytes(strRead)

    End Sub

End Class
