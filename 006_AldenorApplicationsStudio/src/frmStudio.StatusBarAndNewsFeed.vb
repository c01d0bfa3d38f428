' Runs the studio form's status bar and its embedded news-feed browser. A periodic tick
' reschedules a background connectivity check, runs the Visio OLE update step once a minute, and
' rebuilds the memory label from the working set, handle count and USER/GDI object counts.
' SetStatusBackgroundLabel moves label updates onto the thread that owns the status strip. The
' news-feed panel is built on first show, and a navigation failure sets a flag that keeps it
' hidden from then on. The remaining handlers connect the history back/forward buttons,
' Ctrl+O/Ctrl+N from the browser, and the connectivity, task scheduler and calendar forms.
Option Explicit On
Option Strict On

Imports Microsoft.Win32
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports SHDocVw
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports Aldenor.Data.SQLServer

Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Data
Imports Aldenor.Qt
Imports Aldenor.Qt.UI
Imports Aldenor.Qt.UI.Custom
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Studio.Addins
Imports Aldenor.Qt.Application
Imports Aldenor.Qt.Tz


Partial Public Class frmStudio
    Inherits System.Windows.Forms.Form
    Implements IVeltaLiaStudioForm

    Public Delegate Sub SetStatusBackgroundLabelDelegate(strMessage As String)

    Public Sub StatusBarTimer_Tick()
        Try
            Dim intInterval As Integer
            Dim TaskCheckConnectivity As Task

            ' The next check time is set before the task starts, so later ticks do not start
            ' another check while this one runs. With the default interval of 300 seconds, a check
            ' at 10:00:00 schedules the next one for 10:05:00.
            If Now > CheckConnectivityAt Then
                intInterval = VeltaLiaGlobals.Current.IniFile.ReadInteger("Application", "CheckConnectivityInterval", 300)

                Me.CheckConnectivityAt = Now.AddSeconds(intInterval)

                ' NetworkAvailable(True) runs on a pool thread so a slow probe does not block the
                ' tick. The continuation is queued to the synchronization context captured here,
                ' so UpdateNetworkStatusMessage touches controls on the thread that ran the tick.
                TaskCheckConnectivity = Task.Factory.StartNew(Sub()
                                                                  VeltaLiaGlobals.Current.NetworkAvailable(True)
                                                              End Sub)
                TaskCheckConnectivity.ContinueWith(Sub()
                                                       Me.UpdateNetworkStatusMessage()
                                                   End Sub, System.Threading.Tasks.TaskScheduler.FromCurrentSynchronizationContext)
            End If

            If Now > Me.CheckVisioOleUpdateAs Then
                VeltaLiaGlobals.Current.VisioOleUpdateProcess()
                Me.CheckVisioOleUpdateAs = Now.AddMinutes(1)
            End If

            ' Shows the state already known on every tick, without waiting for the background
            ' check to finish.
            Me.UpdateNetworkStatusMessage()

            ' The label is cleared and rebuilt on each tick, so the parts below must each add
            ' their own separator.
            Me.lblMemory.Text = String.Empty

            If VeltaLiaGlobals.Current.IniFile.ReadBoolean("Application", "ShowMemoryInStatusBar", False) Then
                ' Static keeps a single Process object across ticks, and Refresh reloads its
                ' counters before they are read.
                Static p As Process = Nothing

                If p Is Nothing Then
                    p = Process.GetCurrentProcess()
                End If

                p.Refresh()

                Me.lblMemory.Text &= "Mem: " & SwString.StrFormatByteCountKB(p.WorkingSet64) & "K"
                Me.lblMemory.Text &= ", Handles: " & p.HandleCount.ToString
            End If

            ' Either count function sets this flag when it fails, and nothing here clears it, so
            ' after one failure the USER/GDI counts stop appearing for the life of the form.
            If (Me.StatusBarObjectCountError = False) Then
                If (Me.lblMemory.Text <> String.Empty) Then
                    Me.lblMemory.Text &= ", "
                End If

                Me.lblMemory.Text &= "USER: " & GetUserObjectCount(False).ToString

                If (Me.StatusBarShowPeaks = True) Then
                    If SwString.StrVersionNumberBIsSameOrLaterThanA("6.1.0.0", My.Computer.Info.OSVersion) Then
                        Me.lblMemory.Text &= " (Peak=" & GetUserObjectCount(True).ToString & ")"
                    End If
                End If

                Me.lblMemory.Text &= ", GDI: " & GetGuiObjectCount(False).ToString

                If (Me.StatusBarShowPeaks = True) Then
                    If SwString.StrVersionNumberBIsSameOrLaterThanA("6.1.0.0", My.Computer.Info.OSVersion) Then
                        Me.lblMemory.Text &= " (Peak=" & GetGuiObjectCount(True).ToString & ")"
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the process's GDI object count (GetGuiResources flag 0) or its peak (flag 2). On
    ''' failure it returns 0 and sets StatusBarObjectCountError.
    ''' </summary>
    Public Function GetGuiObjectCount(ByVal boolPeak As Boolean) As Integer
        Dim intFlags As Integer
        Dim intRet As Integer

        Try
            intFlags = SwInteger.IIf(boolPeak = True, 2, 0)

            ' Using disposes the Process object after its handle has been passed to
            ' GetGuiResources.
            Using proc As Process = Process.GetCurrentProcess()
                intRet = GetGuiResources(proc.Handle, intFlags)
            End Using

            Return intRet
        Catch ex As Exception
            Me.StatusBarObjectCountError = True

            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Same as GetGuiObjectCount, but for USER objects: flag 1 gives the current count and flag 4
    ''' gives the peak.
    ''' </summary>
    Public Function GetUserObjectCount(ByVal boolPeak As Boolean) As Integer
        Dim intFlags As Integer
        Dim intRet As Integer

        Try
            intFlags = SwInteger.IIf(boolPeak = True, 4, 1)

            Using proc As Process = Process.GetCurrentProcess()
                intRet = GetGuiResources(proc.Handle, intFlags)
            End Using

            Return intRet
        Catch ex As Exception
            Me.StatusBarObjectCountError = True

            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The status label is not a Control, so InvokeRequired is checked on its parent strip. From
    ''' another thread, BeginInvoke queues the update and returns at once. On the owning thread, the
    ''' text is set directly and DoEvents lets the label repaint while the caller keeps that thread
    ''' busy. If the label has no parent, the call throws and the catch drops the message.
    ''' </summary>
    Public Sub SetStatusBackgroundLabel(ByVal strMessage As String) Implements IVeltaLiaStudioForm.SetStatusBackgroundLabel
        Dim setLabelAction As Action

        Try
            setLabelAction = New Action(Sub()
                                            Me.lblStatusBackground.Text = strMessage
                                        End Sub)

            If Me.lblStatusBackground.GetCurrentParent.InvokeRequired Then
                Me.lblStatusBackground.GetCurrentParent.BeginInvoke(setLabelAction)
            Else
                setLabelAction()

                System.Windows.Forms.Application.DoEvents()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnReconnect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConnection.Click
        Dim s As New VeltaLiaFormConnectivity

        s.Initialize()
        s.ShowDialog()

        ' Runs after the modal dialog closes, so the status reflects any change made in it.
        Me.UpdateNetworkStatusMessage()
    End Sub

    Private Sub TreeHistoryManager_HistoryChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Copies the history manager's state onto the buttons after each history change.
        Me.tsbBack.Enabled = Me.TreeHistoryManager.BackButtonEnabled
        Me.tsbForward.Enabled = Me.TreeHistoryManager.ForwardButtonEnabled
    End Sub

    Private Sub tsbBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbBack.Click
        Me.TreeHistoryManager.GoBack()
    End Sub

    Private Sub tsbForward_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbForward.Click
        Me.TreeHistoryManager.GoForward()
    End Sub

    Private Sub BackgroundNewsFeedWebBrowser_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs)
        'This allows the WebBrowser to steal the keyboard from the main form.
        'So we need to connect at least some of the events that are handled 
        'in the main form why the browser has focus.

        If e.KeyCode = Keys.O AndAlso (e.KeyData And Keys.Control) > 0 Then
            ' The masked test checks only the Control bit, so Ctrl+Shift+O also matches. The menu
            ' handler receives Nothing for both sender and args.
            Me.mnuFileOpenProject_Click(Nothing, Nothing)
        End If
        ' Same test for Ctrl+N, again passing Nothing for sender and args.
        If e.KeyCode = Keys.N AndAlso (e.KeyData And Keys.Control) > 0 Then
            Me.mnuFileNewProject_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub BackgroundNewsFeedWebBrowser_DocumentCompleted(ByVal sender As Object, ByVal e As WebBrowserDocumentCompletedEventArgs)
        ' A completed load with no document is treated as a navigation failure.
        If Me.BackgroundNewsFeedWebBrowser.Document Is Nothing Then
            Me.BackgroundNewsFeedNavigationError = True
            Me.HideNewsFeedWindow()
        End If
    End Sub

    Private Sub BackgroundNewsFeedWebBrowser_NavigateError(pDisp As Object, ByRef URL As Object, ByRef Frame As Object, ByRef StatusCode As Object, ByRef Cancel As Boolean)
        ' Sets the flag that makes ShowNewsFeedWindow return at once from now on, since nothing
        ' here clears it.
        Me.BackgroundNewsFeedNavigationError = True
        Me.HideNewsFeedWindow()
    End Sub

    Public Sub ShowNewsFeedWindow()
        ' After a navigation failure the panel is never shown again.
        If Me.BackgroundNewsFeedNavigationError Then Exit Sub

        ' The panel and browser are created and hooked up only once. Later calls reuse them.
        If Me.BackgroundNewsFeedPanel Is Nothing Then
            Me.BackgroundNewsFeedPanel = New Panel
            Me.BackgroundNewsFeedPanel.Location = New Point(40, 40)
            Me.BackgroundNewsFeedWebBrowser = New WebBrowser
            Me.BackgroundNewsFeedWebBrowser.Dock = DockStyle.Fill
            AddHandler Me.BackgroundNewsFeedWebBrowser.PreviewKeyDown, AddressOf BackgroundNewsFeedWebBrowser_PreviewKeyDown
            AddHandler Me.BackgroundNewsFeedWebBrowser.DocumentCompleted, AddressOf BackgroundNewsFeedWebBrowser_DocumentCompleted
            Me.BackgroundNewsFeedPanel.Controls.Add(Me.BackgroundNewsFeedWebBrowser)
            Me.ToolStripContainer.ContentPanel.Controls.Add(Me.BackgroundNewsFeedPanel)
        End If

        ' Resizes on each show so the panel matches the content area's current size.
        ResizeNewsFeedWindow()
        Me.BackgroundNewsFeedPanel.Visible = True
        Me.BackgroundNewsFeedPanel.BringToFront()
    End Sub

    Public Sub HideNewsFeedWindow() Implements IVeltaLiaStudioForm.HideNewsFeedWindow
        If Me.BackgroundNewsFeedPanel Is Nothing Then
            Exit Sub
        End If

        ' Only hides the panel, so the browser and its page stay loaded for the next show.
        Me.BackgroundNewsFeedPanel.Visible = False
    End Sub

    Private Sub ResizeNewsFeedWindow()
        Dim NewSize As Size

        If Me.BackgroundNewsFeedPanel Is Nothing Then
            Exit Sub
        End If

        ' Subtracting 80 pixels from each dimension, with the panel placed at (40, 40), leaves a
        ' 40-pixel margin on every side. A 1000x700 content panel gives a 920x620 news panel.
        NewSize = New Size(Me.ToolStripContainer.ContentPanel.Width - 80, Me.ToolStripContainer.ContentPanel.Height - 80)

        Me.BackgroundNewsFeedPanel.Size = NewSize
    End Sub

    Private Sub mnuDeveloperTaskScheduler_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDeveloperTaskScheduler.Click
        Me.OpenTaskScheduler()
    End Sub

    Private Sub mnuDeveloperLorvezaCalendar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDeveloperSteveCalendar.Click
        Dim strError As String
        Dim cn As SwDbConnection
        Dim connections As VeltaLiaTzConnections
        Dim formCalendar As VeltaLiaTzFormCalendar

        strError = String.Empty
        cn = VeltaLiaDatabase.GetConnection()
        ' The one connection from VeltaLiaDatabase is passed as both arguments.
        connections = New VeltaLiaTzConnections(cn, cn)
        formCalendar = New VeltaLiaTzFormCalendar

        formCalendar.Initialize(connections, strError)
        formCalendar.Show()

        ' strError, as filled by Initialize, is passed to ShowError after the calendar has already
        ' been shown, whatever Initialize put in it.
        VeltaLiaMessageBox.ShowError(strError, "", False, "")
    End Sub

End Class
