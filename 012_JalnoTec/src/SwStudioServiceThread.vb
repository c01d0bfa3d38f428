' Base class for a worker thread run by a Windows service. A subclass supplies a thread name and
' an Execute body. Start runs Execute once on a new thread. The service steers that thread through
' DoStop, DoPause and DoContinue, which update lock-guarded flags and signal manual-reset events
' that Execute can wait on. RunStudio launches the application's executable and returns its output
' and errors through ByRef strings, and HandleError can turn those errors into exceptions.
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows.Forms
Imports Aldenor.Windows
Imports Aldenor.Qt
Imports Aldenor.IO

Public MustInherit Class SwStudioServiceThread
   Private _ProcessingThread As Thread = Nothing

   Protected MustOverride ReadOnly Property ThreadName As String
   Protected MustOverride Sub Execute()

   Private Property ProcessingThread As Thread
      Set(value As Thread)
         _ProcessingThread = value
      End Set

      Get
         Return _ProcessingThread
      End Get
   End Property

   Private ReadOnly mvarPauseEvent As New ManualResetEvent(False)

   Protected ReadOnly Property PauseEvent As ManualResetEvent
      Get
         Return mvarPauseEvent
      End Get
   End Property


   Private ReadOnly mvarStopEvent As New ManualResetEvent(False)

   Protected ReadOnly Property StopEvent As ManualResetEvent
      Get
         Return mvarStopEvent
      End Get
   End Property

   Private ReadOnly mvarContinueEvent As New ManualResetEvent(False)

   Protected ReadOnly Property ContinueEvent As ManualResetEvent
      Get
         Return mvarContinueEvent
      End Get
   End Property

   Private ReadOnly mvarStudioService As AldenorWindowsService

   Protected ReadOnly Property StudioService As AldenorWindowsService
      Get
         Return mvarStudioService
      End Get
   End Property

   ''' <summary>
   ''' A null service is rejected here, so StudioService is set for the object's whole life.
   ''' </summary>
   Protected Sub New(studioService As AldenorWindowsService)
      MyBase.New
      If studioService Is Nothing Then
         Throw New ArgumentException("parameter cannot be null", NameOf(studioService))
      End If
      mvarStudioService = studioService
   End Sub

   Private Property StopLock As New Object
   Private mvarStopped As Boolean = False

   Protected ReadOnly Property Stopped As Boolean
      Get
         SyncLock StopLock
            Return mvarStopped
         End SyncLock
      End Get
   End Property
   ''' <summary>
   ''' Only the first call logs and signals. StopEvent is never reset by this class, so a stop
   ''' cannot be undone.
   ''' </summary>
   Public Sub DoStop()
      SyncLock StopLock
         If Not mvarStopped Then
            LogEntry("Stop requested by service")
            mvarStopped = True
            LogEntry("Notifiying thread of stop request")

            StopEvent.Set()
         End If
      End SyncLock
   End Sub

   Private Property PauseLock As New Object
   Private mvarPaused As Boolean = False

   Protected ReadOnly Property Paused As Boolean
      Get
         SyncLock PauseLock
            Return mvarPaused
         End SyncLock
      End Get
   End Property

   ''' <summary>
   ''' Repeated pause requests are ignored while already paused, so PauseEvent is set once per
   ''' pause.
   ''' </summary>
   Public Sub DoPause()
      SyncLock PauseLock
         If Not mvarPaused Then
            LogEntry("Pause requested by service")
            mvarPaused = True
            LogEntry("Notifiying thread of pause request")

            PauseEvent.Set()
         End If
      End SyncLock
   End Sub
   ''' <summary>
   ''' PauseEvent is cleared before ContinueEvent is signalled. This class never resets
   ''' ContinueEvent, so it stays signalled after the first continue unless Execute resets it.
   ''' </summary>
   Public Sub DoContinue()
      SyncLock PauseLock
         If mvarPaused Then
            LogEntry("Continue requested by service")
            mvarPaused = False
            LogEntry("Notifying thread of continue request")

            PauseEvent.Reset()
            ContinueEvent.Set()
         End If
      End SyncLock
   End Sub

   Private Property IsRunningLock As New Object
   Private mvarIsRunning As Boolean = False
   Public Property IsRunning As Boolean
      Private Set(value As Boolean)
         SyncLock IsRunningLock
            mvarIsRunning = value
         End SyncLock
      End Set

      Get
         SyncLock IsRunningLock
            Return mvarIsRunning
         End SyncLock
      End Get
   End Property

   Protected Sub LogEntry(strMsg As String)
      StudioService.WriteToLog(ThreadName & ": " & strMsg)
   End Sub

   ''' <summary>
   ''' The Finally block clears IsRunning even when Execute throws. An escaping exception is only
   ''' logged by message and ends the thread quietly.
   ''' </summary>
   Private Sub DoExecute()
      Try
         IsRunning = True
         Execute()
      Catch ex As Exception
         LogEntry(ex.Message)
      Finally
         IsRunning = False
      End Try
   End Sub

   ''' <summary>
   ''' Only the first call creates a thread. Later calls do nothing, even after Execute has
   ''' finished, so a finished instance cannot be restarted.
   ''' </summary>
   Public Sub Start()
      If ProcessingThread Is Nothing Then
         LogEntry("Creating thread")
         ProcessingThread = New Thread(AddressOf DoExecute)
         ProcessingThread.Name = ThreadName

         LogEntry("Starting thread")
         ProcessingThread.Start()
         LogEntry("Thread started")
      End If
   End Sub


   ''' <summary>
   ''' Start must be called first, since ProcessingThread stays Nothing until then. A timeout of
   ''' zero or less waits without limit and returns True. A positive timeout returns False if the
   ''' thread is still running when it expires.
   ''' </summary>
   Public Function WaitForCompletion(Optional intTimeoutMs As Integer = 0) As Boolean
      If intTimeoutMs > 0 Then
         Return ProcessingThread.Join(intTimeoutMs)
      Else
         ProcessingThread.Join()
         Return True
      End If
   End Function

   Protected Sub RunStudio(ByVal strLaunchCommandsFilePath As String, ByRef strStdOutput As String, ByRef strStdError As String, Optional ByVal intTimeoutSec As Integer = 0)
      strStdOutput = String.Empty
      strStdError = String.Empty
      ' The executable is named after the application title. It is looked for in the application
      ' folder first, then in that folder's parent.
      Dim strExePath As String = SwFile.FileSpecWithTrailingSlash(SwFile.ApplicationPath) & VeltaLiaGlobals.Current.ApplicationTitle & ".exe"
      If Not (SwFile.FileExists(strExePath)) Then
         strExePath = (SwFile.FileSpecGetParent(SwFile.ApplicationPath, 1, True) & VeltaLiaGlobals.Current.ApplicationTitle & ".exe")
         If Not SwFile.FileExists(strExePath) Then
            strStdError = "Cannot find " & VeltaLiaGlobals.Current.ApplicationTitle
            Return
         End If
      End If

      ' Integer.MaxValue \ 1000 = 2147483 seconds, which is the largest count that still fits in
      ' Integer milliseconds.
      If intTimeoutSec = 0 Then intTimeoutSec = Integer.MaxValue \ 1000      'Cannot exceed approx 2,147,483 seconds as process.waitForExit specifies milliseconds 
      Dim intResultCode As Integer = SwShell.RunProcess(strExePath, """" & strLaunchCommandsFilePath & """", intTimeoutSec, strStdOutput, strStdError)

      ' A nonzero exit code is reported only when the process wrote nothing to standard error. For
      ' example, exit code 3 with empty error output produces "... returned with an error code:
      ' 3".
      If String.IsNullOrEmpty(strStdError) Then
         If intResultCode <> 0 Then
            strStdError = VeltaLiaGlobals.Current.ApplicationTitle & " returned with an error code: " & intResultCode.ToString
         End If
      End If
   End Sub

   Protected Sub ProcessException(ex As Exception)
      'Log this error
      If StudioService IsNot Nothing Then
         StudioService.ProcessError("Error in " & ThreadName & " thread: " & ex.Message)
      End If
   End Sub

   Protected Sub ProcessError(strError As String)
      If StudioService IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(strError) Then
         StudioService.ProcessError("Error in " & ThreadName & " thread: " & strError)
      End If
   End Sub

   ''' <summary>
   ''' Blank or whitespace text is ignored. Other text becomes an ApplicationException, which, if
   ''' raised inside Execute and not caught there, reaches DoExecute and is logged.
   ''' </summary>
   Protected Shared Sub HandleError(strError As String)
      If Not String.IsNullOrWhiteSpace(strError) Then
         Throw New ApplicationException(strError)
      End If
   End Sub
End Class

''' <summary>
''' Each member carries a Description attribute, and the values run from 0 to 2.
''' </summary>
Public Enum Test
   <Description("Value 1")> Val1 = 0
   <Description("Value 2")> Val2 = 1
   <Description("Value 3")> Val3 = 2

End Enum
