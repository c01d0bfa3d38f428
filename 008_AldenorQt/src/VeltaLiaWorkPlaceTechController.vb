' Tracks a WorkPlace Tech session running in a Visio process outside this application. A control
' file in the current project's WorkPlace Tech folder marks a recapture as pending.
' WptProcessIsRunning matches the process ID and start ticks in that file against running VISIO
' processes, adopts the match and starts polling. The Exited event sets WtpExited, and a
' one-second UI timer sees the flag and shows the close form. Reset drops the process and close
' form and deletes the control file, which ends the pending state.
Imports Aldenor.IO
Imports Aldenor.Xml
Imports System.Xml
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.UI.Tools

Public Class VeltaLiaWorkPlaceTechController

    Private WithEvents mvarWtpProcess As Process
    Private WithEvents timerWptExited As System.Windows.Forms.Timer
    ''' <summary>
    ''' Process.Exited can be raised off the UI thread, so it only sets this flag, and the Forms
    ''' timer acts on it from the UI thread.
    ''' </summary>
    Public WtpExited As Boolean

    Public WptOpenForm As frmWorkPlaceTechOpen

    Public WptCloseForm As frmWorkPlaceTechClose

    Public Sub New()
        timerWptExited = New System.Windows.Forms.Timer
        WtpExited = False
    End Sub

    Public Function WorkPlaceTechFolder(Optional ByVal boolWithTrailingSlash As Boolean = True) As String

        Dim strWorkPlaceTechFolder As String

        strWorkPlaceTechFolder = VeltaLiaGlobals.Current.CurrentProject.FileManager.GetProjectRoot(True, True) + "WorkPlace Tech"
        ' The folder is created on every call, so even a check such as RecaptureIsPending creates
        ' it.
        SwDirectory.DirectoryEnsureExists(strWorkPlaceTechFolder)

        Return SwFile.FileSpecWithTrailingSlash(strWorkPlaceTechFolder, boolWithTrailingSlash)

    End Function

    Public Function WorkPlaceTechControlFileFullPath() As String
        Return WorkPlaceTechFolder() + "_~Wpt Control.xml"
    End Function

    Public Property WtpProcess() As Process
        Get
            Return mvarWtpProcess
        End Get
        Set(ByVal value As Process)
            mvarWtpProcess = value
        End Set
    End Property

    Public Sub WtpProcess_Exited(sender As Object, e As EventArgs)

        WtpExited = True

    End Sub

    Public Sub StartPollingForWptExit()

        If Not WtpProcess Is Nothing Then
            WtpExited = False
            ' Every call adds another handler; since the handler only sets a flag, a repeated
            ' handler has no further effect.
            AddHandler WtpProcess.Exited, AddressOf WtpProcess_Exited
            WtpProcess.EnableRaisingEvents = True
            ' This catches a process that ended before events were enabled, when Exited would not
            ' fire for it.
            If WtpProcess.HasExited Then WtpExited = True
            timerWptExited.Interval = 1000
            timerWptExited.Enabled = True
        End If

    End Sub

    Private Sub timerWptExited_Tick(sender As System.Object, e As System.EventArgs) Handles timerWptExited.Tick

        If WtpExited Then
            ' The timer is stopped before the modal form opens, because a Forms timer keeps
            ' ticking while ShowDialog pumps messages and would otherwise open more close forms.
            timerWptExited.Enabled = False
            Me.OnWtpProcessExited()
        End If

    End Sub

    Public Sub OnWtpProcessExited()
        ' Expects the WptControlFile and WptProcess to still be populated.
        WptCloseForm = New frmWorkPlaceTechClose
        ' ShowDialog blocks until the close form is dismissed; this method does not call Reset.
        WptCloseForm.ShowDialog()

    End Sub

    Public Sub Reset()

        Me.WtpProcess = Nothing
        WptCloseForm = Nothing
        SwFile.FileDelete(WorkPlaceTechControlFileFullPath, False)

    End Sub


    Public Function RecaptureIsPending() As Boolean

        Return SwFile.FileExists(WorkPlaceTechControlFileFullPath)

    End Function

    Public Function WptProcessIsRunning() As Boolean

        Dim strMessage As String
        Dim ProcessID As Integer
        Dim processStartTime As Long
        Dim xmlWorkPlace As XmlDocument
        Dim xmlRoot As XmlElement

        Dim vizProcess As Process
        Dim vizProcesses As Process()
        Dim dateProcessStartTime As DateTime

        ' With no control file there is no session to find, so the file is never parsed.
        If Not Me.RecaptureIsPending Then
            Return False

        ElseIf Not Me.WtpProcess Is Nothing AndAlso Not Me.WtpProcess.HasExited Then
            ' If we already know about the WorkPlace Tech session we are watching
            ' return true very quickly.
            Return True

        Else

            strMessage = String.Empty

            ' Determine if WorkPlace Tech is already running
            xmlWorkPlace = SwXml.Load(WorkPlaceTechControlFileFullPath, strMessage)

            ' If the control file cannot be loaded, the session counts as not running, and the
            ' load message is not used.
            If xmlWorkPlace Is Nothing Then
                Return False
            Else

                xmlRoot = xmlWorkPlace.DocumentElement
                ' A missing attribute reads as 0.
                ProcessID = SwXml.GetAttributeInteger(xmlRoot, "ProcessID", 0)
                processStartTime = SwXml.GetAttributeLong(xmlRoot, "StartTimeTicks", 0)

                ' GetProcessesByName takes the executable name without its extension, so only
                ' Visio instances are checked.
                vizProcesses = Process.GetProcessesByName("VISIO")

                For intIndex As Integer = 0 To vizProcesses.Length - 1

                    vizProcess = vizProcesses(intIndex)
                    If vizProcess.Id = ProcessID Then
                        ' In the rare event that Visio is closed and immediately reopened, the ProcessID
                        ' may be the same, so we double check the exact time it launched.
                        dateProcessStartTime = vizProcess.StartTime
                        ' The stored value must equal StartTime.Ticks exactly, so a recorded
                        ' 638000000000000000 matches only a process that started at that exact
                        ' tick.
                        If dateProcessStartTime.Ticks = processStartTime Then
                            ' Once the Visio Instance is launched, Start watching when it exits.
                            Me.WtpProcess = vizProcess
                            Me.StartPollingForWptExit()
                            Return True
                        End If
                    End If

                Next
                ' No matching process means the recorded session is gone; OnProjectOpen then shows
                ' the close form.
                Return False

            End If

        End If

    End Function

    ''' <summary>
    ''' Returns True only when a recorded session is still live and now watched. If the control file
    ''' exists but no matching Visio is found, the close form is shown at once and False is
    ''' returned. With no control file, False is returned and no form is shown.
    ''' </summary>
    Public Function OnProjectOpen() As Boolean

        Dim strMessage As String

        strMessage = String.Empty

        If Not Me.RecaptureIsPending Then
            Return False
        Else

            If Me.WptProcessIsRunning Then

                Return True

            Else

                Me.OnWtpProcessExited()
                Return False

            End If

        End If

    End Function

End Class
