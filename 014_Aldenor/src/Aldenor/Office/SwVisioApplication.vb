' Wraps a Visio COM Application so the program can start or reuse Visio, open drawings and
' stencils in it, show or hide its window, and shut it down. The instance side keeps one
' Application in a field, and several of its methods delegate to shared twins that work on any
' Application passed in. The instance OpenDrawing reuses the running application and lets an
' optional callback veto closing the current document before another is opened. Errors are mostly
' swallowed and reported through ErrorMessage, a ByRef error string or a Nothing result. A
' lock-guarded list of process ids shields Visio processes in use from KillAllDeadInstances, and
' registry helpers rewrite StencilPath for each version in VisioVersionNumbers.
Imports System.Threading
Imports Microsoft.Office.Interop.Visio
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports Aldenor.Types
Imports Aldenor.IO
Imports Aldenor.Data
Imports System.Diagnostics

Namespace Aldenor.Office
  ''' <summary>
  ''' One instance drives at most one Application at a time, held in mvarApplication and read
  ''' through the probing Application property.
  ''' </summary>
  Public Class SwVisioApplication

#Region "Class Level Constants & Variables"

    ''' <summary>
    ''' Cached COM Application; the Application property resets it to Nothing once the Visio behind
    ''' it stops answering.
    ''' </summary>
    Private mvarApplication As Application
    Private mvarErrorMessage As String
    ''' <summary>
    ''' Called with the active document before that document is closed or the application quits. A
    ''' non-empty returned string becomes ErrorMessage, and in OpenDrawing it also stops the switch
    ''' to another file.
    ''' </summary>
    Private mvarOnCloseDrawingCallback As OnCloseDrawingDelegate
    ''' <summary>
    ''' True keeps Visio hidden. It is applied at once to a running application, and to a new one
    ''' when OpenDrawing or OpenStencil starts Visio.
    ''' </summary>
    Private mvarInvisibleApp As Boolean

    ''' <summary>
    ''' Returns an error text; an empty string means the document may be closed.
    ''' </summary>
    Public Delegate Function OnCloseDrawingDelegate(ByVal visDoc As Document) As String

#End Region

#Region "Properties"


    Public Property Application() As Application
      Get
        ' Reading WindowHandle32 works as a liveness probe. If the COM call throws, for example
        ' after Visio was closed or killed, the stale reference is dropped so callers that test
        ' for Nothing start a new instance.
        If mvarApplication IsNot Nothing Then
          Try
            Dim i As Int32 = mvarApplication.WindowHandle32
          Catch ex As Exception
            mvarApplication = Nothing
          End Try
        End If
        Return mvarApplication
      End Get
      Set(ByVal value As Application)
        mvarApplication = value
      End Set
    End Property

    Public Property InvisibleApp() As Boolean
      Get
        Return mvarInvisibleApp
      End Get
      Set(ByVal value As Boolean)
        mvarInvisibleApp = value
        ' Goes through the probing getter, so a dead application is dropped here instead of
        ' throwing on Visible.
        If Application IsNot Nothing Then Application.Visible = Not value
      End Set
    End Property
    Public Property ErrorMessage() As String
      Get
        Return mvarErrorMessage
      End Get
      Set(ByVal value As String)
        mvarErrorMessage = value
      End Set
    End Property

    Public Property OnCloseDrawingCallback() As OnCloseDrawingDelegate
      Get
        Return mvarOnCloseDrawingCallback
      End Get
      Set(ByVal value As OnCloseDrawingDelegate)
        mvarOnCloseDrawingCallback = value
      End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New()
      ' The field is still Nothing here, so only the flag is stored and no COM call is made.
      InvisibleApp = True
    End Sub

    Public Sub New(ByVal boolInvisibleApp As Boolean, ByVal callbackOnCloseDrawing As OnCloseDrawingDelegate)
      InvisibleApp = boolInvisibleApp
      OnCloseDrawingCallback = callbackOnCloseDrawing
    End Sub

#End Region

#Region "Private PInvoke Methods"

    ''' <summary>
    ''' The two overloads differ only in the ByRef parameter type; GetProcess passes an Int32 and so
    ''' binds to the Integer one.
    ''' </summary>
    Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hWnd As Integer, ByRef lpdwProcessId As IntPtr) As IntPtr
    Private Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
    Private Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As Integer, ByRef lpdwProcessId As Integer) As Integer

#End Region

#Region "KillDeadInstances Methods - Public/Private Shared Module Methods"

    '''<summary>Ids of Visio processes controlled by this code, which KillAllDeadInstances must not kill</summary>
    Private Shared KillAllDeadInstancesExceptionProcIds As New List(Of Int32)
    ' lock for threadsafe access
    Private Shared KillDeadInstancesListLock As New Object()

    ''' <summary>Add to a unique list of Visio ProcessIds currently controlled by VBCode, do not kill</summary>
    Public Shared Sub AddToKillDeadInstanceExceptionList(ByVal intProcId As Int32)
      ' All three list helpers take the same lock, so KillAllDeadInstances on another thread sees
      ' the list either before or after this change, never half-updated.
      SyncLock KillDeadInstancesListLock
        KillAllDeadInstancesExceptionProcIds.AddIfAbsent(intProcId)
      End SyncLock
    End Sub

    ''' <summary>Remove from the list of Visio ProcessIds currently controlled by VBCode</summary>
    Public Shared Sub RemoveFromKillDeadInstanceExceptionList(ByVal intProcId As Int32)
      SyncLock KillDeadInstancesListLock
        KillAllDeadInstancesExceptionProcIds.Remove(intProcId)
      End SyncLock
    End Sub

    ''' <summary>Checks whether list contains the value</summary>
    Private Shared Function KillDeadInstanceListContainsProcId(ByVal intProcId As Int32) As Boolean
      SyncLock KillDeadInstancesListLock
        ' The answer can be stale by the time KillAllDeadInstances acts on it, since the lock is
        ' released on return.
        Return KillAllDeadInstancesExceptionProcIds.Contains(intProcId)
      End SyncLock
    End Function

    ''' <summary>Kills all Visio processes without a main window that are not in the exception list</summary>
    Public Shared Sub KillAllDeadInstances()
      Dim visPros() As Process
      Try
        ' Any failure to enumerate processes ends the sweep quietly.
        visPros = Process.GetProcessesByName("VISIO")
      Catch ex As Exception
        Exit Sub
      End Try
      If visPros Is Nothing Then Exit Sub
      For Each visPro As Process In visPros

        ' Registered ids are skipped even when they have no main window, which is the case for any
        ' Visio this class has hidden.
        If KillDeadInstanceListContainsProcId(visPro.Id) Then Continue For

        Try
          ' A process with no main window handle counts as dead, whether it is a hidden or a hung
          ' instance. Errors on Kill are swallowed and the sweep moves on, such as a process that
          ' exited between the check and the kill, or access denied.
          If (Not visPro.HasExited) AndAlso (visPro.MainWindowHandle.ToInt32 = 0) Then
            visPro.Kill()
          End If
        Catch ex As Exception
        End Try
      Next
    End Sub

#End Region

#Region "Shutdown Methods - Instance/Shared Module Methods"

    Public Sub Quit()
      If Application Is Nothing Then Exit Sub
      ' The callback sees the active document while it is still open. Its result overwrites
      ' ErrorMessage but does not stop the shutdown.
      If OnCloseDrawingCallback IsNot Nothing Then ErrorMessage = mvarOnCloseDrawingCallback(Application.ActiveDocument)

      ' The property is passed ByRef, so Shutdown's closing assignment of Nothing is written back
      ' through the setter.
      Shutdown(Application)
      Application = Nothing
    End Sub

    Public Shared Sub Quit(ByVal visApp As Application)
      If visApp Is Nothing Then Exit Sub
      Try
        ' Sets AlertResponse to 0 and quits directly, without closing each document or calling
        ' FinalReleaseComObject as Shutdown does; a failure is ignored.
        visApp.AlertResponse = 0
        visApp.Quit()
      Catch ex As Exception

      End Try
    End Sub

    Public Shared Sub Shutdown(ByRef visDoc As Document)
      ' Only an open document leads to its application being shut down; the caller's document
      ' variable is cleared either way.
      If SwVisioDocument.DocumentIsOpen(visDoc) Then
        Shutdown(visDoc.Application)
      End If
      visDoc = Nothing
    End Sub

    Public Shared Sub Shutdown(ByRef visApp As Application)
      If visApp Is Nothing Then Exit Sub

      Try
        ' A non-zero AlertResponse makes Visio answer its alerts itself instead of showing them,
        ' so closing documents below does not wait on a prompt.
        visApp.AlertResponse = 7
        ' Documents are closed one by one before Quit. An exception at any step skips the rest,
        ' including the COM release, yet the caller's variable still ends as Nothing.
        For Each visDoc As Document In visApp.Documents
          visDoc.Close()
        Next
        visApp.Quit()
        ' Releases every runtime callable wrapper reference .NET holds on this COM object.
        Marshal.FinalReleaseComObject(visApp)

      Catch ex As Exception

      End Try

      visApp = Nothing
    End Sub

#End Region

#Region "Create/Start Visio Application"

    ''' <summary>Starts Visio if not running, opens the Visio file unless it is already the active document</summary>
    ''' <returns>Active Document or Nothing on error (see ErrorMessage)</returns>
    Public Function OpenDrawing(ByVal strVsdFullPath As String, Optional ByVal intOpenExFlags As Int16 = 0) As Document
      Try ' Catch any error while Visio app starts
        ' Reset so any message read after this call belongs to it.
        ErrorMessage = ""
        If IsVisioNotInstalled() Then
          ErrorMessage = "Unable to Start Visio: Visio has not been installed"
          Return Nothing
        End If

        ' The property getter has already turned a dead application into Nothing, so this branch
        ' also restarts Visio after a crash.
        If Application Is Nothing Then
          ' If we need to start Visio, start it
          Try
            ' Create new instance of Microsoft Visio
            Application = New Application
            Application.Visible = Not InvisibleApp
          Catch ex As Exception
            ErrorMessage = "Unable to Start Visio: " & ex.Message
            Return Nothing
          End Try
        End If

        Dim boolOpenDrawing As Boolean = False
        ' Pumps pending Windows messages before ActiveDocument is read.
        Global.System.Windows.Forms.Application.DoEvents()
        ' There are three cases. With no document open, the file is opened. With a different file
        ' active, that file is closed first. With the same file active, compared
        ' case-insensitively, it is reused: an active "C:\Plans\A.VSD" matches a request for
        ' "c:\plans\a.vsd" and nothing is reopened.
        If Application.ActiveDocument Is Nothing Then
          boolOpenDrawing = True

        ElseIf Application.ActiveDocument.FullName.ToLower <> strVsdFullPath.ToLower Then

          ' A non-empty answer from the callback leaves the current document open and returns
          ' Nothing, so at most one drawing is open in this application.
          If OnCloseDrawingCallback IsNot Nothing Then
            ErrorMessage = mvarOnCloseDrawingCallback(Application.ActiveDocument)
            If ErrorMessage <> "" Then
              ' Do Not Open More Than One File In A Visio Application
              ' Because of potential conflict for combined Visio File
              Return Nothing
            End If
          End If

          ' The active document is closed whether or not a callback is set.
          SwVisioDocument.Close(Application.ActiveDocument)
          boolOpenDrawing = True
        Else
          boolOpenDrawing = False
        End If

        ' Open Drawing (if none opened)
        Dim intAlertResponse As Short
        If boolOpenDrawing Then
          ' The current AlertResponse is saved so it can be restored after the open. Only a hidden
          ' Visio gets the fixed response 7, so no alert waits on an invisible instance.
          intAlertResponse = Application.AlertResponse
          If Application.Visible = False Then SetAlertResponse(Application, 7)
          Try
            ' Zero means a plain Open; any other value is passed on as OpenEx flags.
            If intOpenExFlags = 0 Then
              Application.Documents.Open(strVsdFullPath)
            Else : Application.Documents.OpenEx(strVsdFullPath, intOpenExFlags)
            End If
          Catch ex2 As Exception
            ErrorMessage = "Unable to open '" & strVsdFullPath & ": " & ex2.Message.Trim()
            ' On failure the application is hidden but left running for the next call.
            If Application IsNot Nothing Then Application.Visible = False
            Return Nothing
          End Try
          SetAlertResponse(Application, intAlertResponse)
        End If
        Global.System.Windows.Forms.Application.DoEvents()
        If Application Is Nothing Then Return Nothing
        ' The result is whatever document Visio reports as active after the open, not the object
        ' returned by Open or OpenEx.
        Return Application.ActiveDocument
      Catch ex As Exception
        ErrorMessage = "Unable to Start Visio: " & ex.Message
        Return Nothing
      End Try
    End Function

#End Region

#Region "Create/Start Visio Application"

    Public Shared Function IsVisioNotInstalled() As Boolean
      Try
        ' Visio counts as installed when HKEY_CLASSES_ROOT has this key. An exception while
        ' reading it also yields False, that is, installed.
        Using VisioRegKey As RegistryKey = Registry.ClassesRoot.OpenSubKey("Visio.Application\\CurVer")
          If VisioRegKey Is Nothing Then Return True
        End Using
      Catch ex As Exception
      End Try

      Return False
    End Function

    ''' <summary>Start Visio Application. Return Visio App (if successful) or null and errormessage</summary>
    Public Shared Function CreateApplication(ByVal boolVisible As Boolean, ByRef strError As String) As Application
      strError = String.Empty
      Dim VisioApp As Application = Nothing
      If IsVisioNotInstalled() Then
        strError = "Unable to Start Visio: Visio has not been installed"
        Return Nothing
      End If

      Try
        ' Create new instance of Microsoft Visio
        VisioApp = New Application
      Catch ex As Exception
        strError = "Unable to Start Visio: " & ex.Message
        Return Nothing
      End Try

      'Verify that VBA scripts are enabled
      If Not VisioApp.VBAEnabled Then
        strError = "VBA access needs to be enabled."
        Shutdown(VisioApp)
        Return Nothing
      End If

      ' Set visibility of Visio Application
      If boolVisible Then Return VisioApp

      'Make sure the application is visible before minimizing windows
      For intValue As Int32 = 1 To 1000
        ' Waits at most 1000 checks of 10 ms, about 10 seconds, for the new instance to report
        ' Visible.
        If VisioApp.Visible Then Exit For
        Thread.Sleep(10)
      Next

      VisioApp.Visible = False

      ' Make sure the application is invisible before setting screen update
      For intValue As Int32 = 1 To 1000
        ' This second wait also runs about 10 seconds at most. Each pass that still finds the
        ' window visible sets Visible to boolVisible again, which is False on this path.
        If VisioApp.Visible = False Then Exit For
        Thread.Sleep(10)
        VisioApp.Visible = boolVisible
      Next

      ' If either wait runs out, the application is still returned and may still be visible.
      Return VisioApp
    End Function

#End Region

#Region "Get Open Visio Application"

    Public Shared Function GetOpenApplication() As Application
      Try
        ' GetObject with an omitted path attaches to a Visio already running in the session; when
        ' none is running, the exception turns into Nothing.
        Return GetObject(, "Visio.Application")
      Catch ex As Exception
      End Try
      Return Nothing
    End Function

#End Region

#Region "Create/Start Visio Application & Open Drawing"

    ''' <summary>Open Visio App and Drawing, errormessage is empty and app is left open or errormessage is not empty and app is closed</summary>
    Public Shared Function OpenDrawing(ByVal strVsdFullPath As String, ByVal boolVisible As Boolean, ByRef strError As String) As Document
      ' A visible app opens the file normally, while a hidden one uses visOpenDontList so the file
      ' is not added to Visio's recent-files list.
      Dim intOpenExFlags As VisOpenSaveArgs = VisOpenSaveArgs.visSavePrevNone
      If Not boolVisible Then intOpenExFlags = VisOpenSaveArgs.visOpenDontList
      Return OpenDrawing(strVsdFullPath, boolVisible, intOpenExFlags, strError)
    End Function

    ''' <summary>Open Visio App and Drawing, errormessage is empty and app is left open or errormessage is not empty and app is closed</summary>
    Public Shared Function OpenDrawing(ByVal strVsdFullPath As String, ByVal boolVisible As Boolean, ByVal intOpenExFlags As VisOpenSaveArgs, ByRef strError As String) As Document
      strError = String.Empty
      Dim visDoc As Document = Nothing
      Dim visApp As Application = CreateApplication(boolVisible, strError)
      ' Exit Function returns the default Nothing, and strError already holds CreateApplication's
      ' message.
      If strError <> String.Empty Then Exit Function
      ' The ByRef overload keeps this freshly created instance, because it is available and so is
      ' not replaced.
      visDoc = OpenDrawing(strVsdFullPath, visApp, intOpenExFlags, strError)
      ' Since this overload created the application, the caller gets either a document in a
      ' running Visio or Nothing with strError set.
      If visDoc Is Nothing Then
        ' Error could not open Visio Document
        ' Shut Down Application keep error message
        Shutdown(visApp)
      End If
      Return visDoc
    End Function

    ''' <summary>Open Visio App and Drawing, errormessage is empty and app is left open or errormessage is not empty and app is left open</summary>
    Public Shared Function OpenDrawing(ByVal strVsdFullPath As String, ByRef visApp As Application, ByRef strError As String) As Document
      Dim intOpenExFlags As VisOpenSaveArgs = VisOpenSaveArgs.visSavePrevNone
      ' A missing or hidden application gets visOpenDontList, which matches the hidden Visio the
      ' next overload starts when visApp is unusable.
      If (visApp Is Nothing) OrElse (Not visApp.Visible) Then intOpenExFlags = VisOpenSaveArgs.visOpenDontList
      Return OpenDrawing(strVsdFullPath, visApp, intOpenExFlags, strError)
    End Function

    ''' <summary>Open Visio App and Drawing, errormessage is empty and app is left open or errormessage is not empty and app is left open</summary>
    Public Shared Function OpenDrawing(ByVal strVsdFullPath As String, ByRef visApp As Application, ByVal intOpenExFlags As VisOpenSaveArgs, ByRef strError As String) As Document
      strError = String.Empty
      Dim visDoc As Document = Nothing
      ' An unavailable application, including Nothing, is replaced by a new hidden one and handed
      ' back through the ByRef parameter.
      If Not ApplicationIsAvailable(visApp) Then
        visApp = CreateApplication(False, strError)
        If strError <> String.Empty Then Exit Function
      End If

      ' Open Visio Document
      Dim intAlertResponse As Short = visApp.AlertResponse
      ' Uses the same save, auto-answer and restore pattern as the instance OpenDrawing, but
      ' always opens through OpenEx.
      If visApp.Visible = False Then SetAlertResponse(visApp, 7)
      Try
        visDoc = visApp.Documents.OpenEx(strVsdFullPath, intOpenExFlags)
      Catch e As Exception
        strError = "Unable to open '" & strVsdFullPath & ": " & e.Message
        ' If the failed open leaves no documents, Shutdown ends Visio and sets the caller's visApp
        ' to Nothing. Otherwise the application is made visible with its other documents still
        ' open.
        If ApplicationIsAvailable(visApp) Then
          If visApp.Documents.Count = 0 Then
            ' We started the app just for this file open. Shutdown.
            Shutdown(visApp)
          Else
            visApp.Visible = True
          End If
        End If
      End Try
      ' After a shutdown visApp is Nothing, so ApplicationIsAvailable fails and this restore does
      ' nothing.
      SetAlertResponse(visApp, intAlertResponse)
      Return visDoc
    End Function

#End Region

#Region "Open Drawing Pages- Visio Application"

    Public Function OpenDrawingPage(ByVal strVsdFullPath As String, ByVal strVisioPageName As String) As Page
      ' Goes through the instance OpenDrawing, so the current drawing may be closed first, or the
      ' callback may veto the switch and leave ErrorMessage set.
      Dim visDoc As Document = Me.OpenDrawing(strVsdFullPath)
      If visDoc Is Nothing Then Return Nothing
      Try
        ' Indexing Pages by name throws when no page matches; that becomes Nothing and a message
        ' naming the active document.
        Return visDoc.Pages(strVisioPageName)
      Catch ex As Exception
        ErrorMessage = "Can't find page '" & strVisioPageName & "' in '" & Application.ActiveDocument.FullName & "'"
        Return Nothing
      End Try
    End Function

    Public Function OpenDrawingPage(ByVal strVsdFullPath As String, ByVal intVisioPageID As Int32, Optional ByVal intOpenExFlags As System.Int16 = 0) As Page
      Dim visDoc As Document = Me.OpenDrawing(strVsdFullPath, intOpenExFlags)
      If visDoc Is Nothing Then Return Nothing
      Try
        ' ItemFromID finds the page by its Visio ID rather than its position, and throws for an
        ' unknown ID.
        Return visDoc.Pages.ItemFromID(intVisioPageID)
      Catch ex As Exception
        ErrorMessage = "Can't find page (ID=" & intVisioPageID & ") in '" & Application.ActiveDocument.FullName & "'"
        Return Nothing
      End Try
    End Function

#End Region

#Region "Get Open Visio Documents"

    Public Function ActiveDocument() As Document
      Return GetActiveDocument(Application)
    End Function

    ''' <summary>
    ''' Returns Nothing both for an unusable application and when reading ActiveDocument throws.
    ''' </summary>
    Public Shared Function GetActiveDocument(ByVal visApp As Application) As Document
      'check for Activation of Visio and Exit with error condition if not active
      If Not ApplicationIsAvailable(visApp) Then Return Nothing

      Try
        Return visApp.ActiveDocument
      Catch
      End Try
      Return Nothing
    End Function

#End Region


#Region "Save Visio Document"
    ''' <summary>
    ''' An empty result means either saved or no active document. Only a failed Save returns text,
    ''' namely the exception message.
    ''' </summary>
    Public Function SaveActiveDocument() As String
      Dim doc As Document = ActiveDocument()
      If doc Is Nothing Then Return String.Empty
      Try

        doc.Save()
        Return String.Empty
      Catch ex As Exception
        Return ex.Message
      End Try

    End Function
#End Region

#Region "Set Alert Response"

    ''' <summary>
    ''' Does nothing for an unusable application and ignores a failed assignment, so callers can
    ''' restore a saved value unconditionally.
    ''' </summary>
    Public Shared Sub SetAlertResponse(ByVal visApp As Application, ByVal intAlertResponse As Short)
      If Not ApplicationIsAvailable(visApp) Then Exit Sub
      Try
        visApp.AlertResponse = intAlertResponse
      Catch
      End Try
    End Sub

#End Region

#Region "Check if Visio App is Stable and not nothing"

    ''' <summary>
    ''' True only when visApp is not Nothing, Stat can be read, and Stat equals 0. A disconnected
    ''' COM object throws and yields False.
    ''' </summary>
    Public Shared Function ApplicationIsAvailable(ByVal visApp As Application) As Boolean
      'check for Activation of Visio and Exit with false if not active
      If visApp Is Nothing Then Return False
      Try
        Return (visApp.Stat = 0)
      Catch
      End Try
      Return False
    End Function

#End Region

#Region "Get Active Window"

    ''' <summary>
    ''' Returns Nothing for an unusable application or when reading ActiveWindow throws.
    ''' </summary>
    Public Shared Function GetActiveWindow(ByVal visApp As Application) As Window
      'check for Activation of Visio and Exit with false if not active
      If Not ApplicationIsAvailable(visApp) Then Return Nothing
      Try
        Return visApp.ActiveWindow
      Catch

      End Try
      Return Nothing
    End Function
#End Region

#Region "Stencil Methods - Instance/Shared Module Methods"

    ''' <summary>
    ''' Starts Visio the same way OpenDrawing does, then opens the stencil even if a document of
    ''' that name is already loaded. Any error leaves Nothing and ErrorMessage.
    ''' </summary>
    Public Function OpenStencil(ByVal strStencilName As String) As Document
      Try
        If Application Is Nothing Then
          ' If we need to start Visio, start it
          Try
            ' Create new instance of Microsoft Visio
            Application = New Application
            Application.Visible = Not InvisibleApp
          Catch ex As Exception
            ErrorMessage = "Unable to Start Visio: " & ex.Message
            Return Nothing
          End Try
        End If

        Return Application.Documents.Open(strStencilName)
      Catch ex As Exception
        ErrorMessage = "Unable to load stencil '" & strStencilName & "': " & ex.Message
        Return Nothing
      End Try
    End Function

    ''' <summary>
    ''' A loaded document whose Name matches strStencilName case-insensitively is returned instead
    ''' of a second copy. Name carries no folder, so a full path matches only when it equals a bare
    ''' file name, and otherwise it is opened by path.
    ''' </summary>
    Public Shared Function OpenStencil(ByVal visApp As Application, ByVal strStencilName As String, Optional ByRef strError As String = "") As Document
      Try
        For Each visDoc As Document In visApp.Documents
          If visDoc.Name.ToLower = strStencilName.ToLower Then
            Return visDoc
          End If
        Next
        Return visApp.Documents.Open(strStencilName)
      Catch ex As Exception
        strError = "Unable to load stencil '" & strStencilName & "': " & ex.Message
        Return Nothing
      End Try
    End Function

    ''' <summary>
    ''' Same lookup as OpenStencil, then OpenEx with the caller's flags for a stencil not yet
    ''' loaded; the flags play no part when a loaded match is found.
    ''' </summary>
    Public Shared Function OpenStencilEx(ByVal visApp As Application, ByVal strStencilName As String, ByVal intFlags As VisOpenSaveArgs, Optional ByRef strError As String = "") As Document
      Try
        For Each visDoc As Document In visApp.Documents
          If visDoc.Name.ToLower = strStencilName.ToLower Then
            Return visDoc
          End If
        Next
        Return visApp.Documents.OpenEx(strStencilName, intFlags)
      Catch ex As Exception
        strError = "Unable to load stencil '" & strStencilName & "': " & ex.Message
        Return Nothing
      End Try
    End Function

    ''' <summary>
    ''' Calls OpenEx without first looking for a loaded copy; on failure strError is set and Nothing
    ''' is returned.
    ''' </summary>
    Public Shared Function ReopenStencilEx(ByVal visApp As Application, ByVal strStencilName As String, ByVal intFlags As VisOpenSaveArgs, Optional ByRef strError As String = "") As Document
      Dim visDoc2 As Document = Nothing
      Try
        visDoc2 = visApp.Documents.OpenEx(strStencilName, intFlags)

      Catch ex As Exception
        strError = "Unable to load stencil '" & strStencilName & "': " & ex.Message
      End Try
      Return visDoc2

    End Function

    ''' <summary>
    ''' Case-insensitive name lookup only: returns Nothing instead of opening, and a COM error here
    ''' is not caught.
    ''' </summary>
    Public Shared Function GetLoadedStencil(ByVal visApp As Application, ByVal strStencilName As String) As Document
      For Each visDoc As Document In visApp.Documents
        If visDoc.Name.ToLower = strStencilName.ToLower Then
          Return visDoc
        End If
      Next

      Return Nothing
    End Function

#End Region

#Region "Set Visio Modality"

    Public Shared Sub SetVisioModality(ByVal visApp As Application, ByVal boolModal As Boolean)
      ' set modal flags to prevent modal dialogs in visio
      If visApp Is Nothing Then Exit Sub
      Const flags As VisOnComponentEnterCodes = CType(&H80001, VisOnComponentEnterCodes)
      Try
        ' Errors from the version parse or the COM calls end the method silently.
        Dim dblVersion As Double = SwDouble.Parse(visApp.Version, 0, False)
        If dblVersion < 12 Then Exit Sub ' OnComponentEnterState not used before version 12
        ' boolModal is passed straight through as the enter state, so the same call both sets and
        ' clears the flags.
        visApp.OnComponentEnterState(flags, boolModal)

      Catch ex As Exception
      End Try
    End Sub

#End Region

#Region "Bring Visio to Front"

    Public Sub BringToFront()
      BringToFront(Application)
    End Sub

    Public Shared Sub BringToFront(ByVal visApp As Application)
      If visApp Is Nothing Then Exit Sub

      ' GetVersion yields an empty string when the version cannot be read.
      Dim strVersion As String = GetVersion(visApp)
      ' The flag, computed against "15.0", selects the longer window sequence below.
      Dim boolActAsActivateVisio As Boolean = SwString.StrVersionNumberBIsSameOrLaterThanA("15.0", strVersion)

      Try
        ' For flagged versions the window goes through hide, minimized, maximized and hidden via
        ' Visible, then after a 500 ms pause is minimized. Every version then ends visible and
        ' maximized.
        ShowWindow(visApp.WindowHandle32, SW_SHOWMINIMIZED)
        If boolActAsActivateVisio Then
          ShowWindow(visApp.WindowHandle32, SW_HIDE)
          ShowWindow(visApp.WindowHandle32, SW_SHOWMINIMIZED)
          ShowWindow(visApp.WindowHandle32, SW_SHOWMAXIMIZED)
          visApp.Visible = False
          Thread.Sleep(500)
          ShowWindow(visApp.WindowHandle32, SW_MINIMIZE)
        End If
        visApp.Visible = True
        ShowWindow(visApp.WindowHandle32, SW_SHOWMAXIMIZED)
      Catch
      End Try
    End Sub

    Private Const SW_SHOWNORMAL As Integer = 1
    Private Const SW_SHOWMINIMIZED As Integer = 2
    Private Const SW_SHOWMAXIMIZED As Integer = 3
    Private Const SW_SHOW As Integer = 5
    Private Const SW_MINIMIZE As Integer = 6
    Private Const SW_HIDE As Integer = 0

    ''' <summary>
    ''' Finds the Visio process from its main window: GetWindowThreadProcessId fills wndID with the
    ''' owning process id, and its return value is ignored. Any failure, including a dead
    ''' application, gives Nothing.
    ''' </summary>
    Public Shared Function GetProcess(ByVal visApp As Application) As Process
      If visApp Is Nothing Then Return Nothing
      Dim Proc As Process
      Dim wndID As Int32
      Try
        Call GetWindowThreadProcessId(visApp.WindowHandle32, wndID)
        Proc = Process.GetProcessById(wndID)
        Return Proc
      Catch
      End Try
      Return Nothing
    End Function

#Region "Minimize and Maximize Visio"

    Public Sub Minimize()
      Minimize(Application)
    End Sub

    Public Shared Sub Minimize(ByVal visApp As Application)
      If visApp Is Nothing Then Exit Sub
      Try
        ShowWindow(visApp.WindowHandle32, SW_SHOWMINIMIZED)
      Catch
      End Try
    End Sub

    Public Sub Maximize()
      Maximize(Application)
    End Sub

    Public Shared Sub Maximize(ByVal visApp As Application)
      If visApp Is Nothing Then Exit Sub
      Try
        ShowWindow(visApp.WindowHandle32, SW_SHOWMAXIMIZED)
      Catch
      End Try
    End Sub
#End Region

#End Region

#Region "Set Visio Screen Updating"

    Public Shared Sub SetVisioScreenUpdating(ByVal visApp As Application, ByVal boolScreenUpdating As Boolean)
      If visApp Is Nothing Then Exit Sub
      Try
        ' CShort turns True into -1 and False into 0, and that value is written to ScreenUpdating.
        visApp.ScreenUpdating = CShort(boolScreenUpdating)
      Catch
      End Try

    End Sub

#End Region

#Region "GetVersion --- AVAILABLE VERSIONS = 11.0, 12.0, 14.0, 15.0, 16.0  (VIS10 NEVER EXISTED)"

    ''' <summary>
    ''' The registry loops in this class visit these versions in this order.
    ''' </summary>
    Public Shared Function VisioVersionNumbers() As String()
      Return New String() {"11.0", "12.0", "14.0", "15.0", "16.0"}
    End Function

    Public Shared Function IsVersion2013OrHigher(ByVal strVersion As String) As Boolean
      Try
        ' The string is parsed as a number and compared with 14.5, so "15.0" and "16.0" give True
        ' and "14.0" gives False. A parse exception also gives False.
        Return SwDouble.Parse(strVersion, 0, False) > 14.5
      Catch
        Return False
      End Try
    End Function

    Public Shared Function GetVersion(ByVal visApp As Application) As String
      If visApp Is Nothing Then Return String.Empty
      Try
        Return visApp.Version
      Catch
      End Try
      Return String.Empty
    End Function

#End Region

#Region "Read Stencil Path List from Registry"

    Public Shared Function GetStencilPathList(ByVal strVisioVersion As String, ByRef strError As String) As List(Of String)
      Dim listReturn As New List(Of String)()
      Try
        ' The key is opened writable even for reading. A missing key, for example for a version
        ' not installed, yields an empty list and no error.
        Using imkVisioRegKey As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\" & strVisioVersion & "\Visio\Application", True)
          If imkVisioRegKey Is Nothing Then Return listReturn

          Dim strCurrentStencilPath As String = imkVisioRegKey.GetValue("StencilPath", String.Empty).ToString()
          ' The value is split on semicolons with empty entries removed. Each entry then goes
          ' through FileSpecWithoutTrailingSlash, the same normalization applied to paths being
          ' added or removed, so comparisons line up.
          Dim listStencilPaths As List(Of String) = SwString.StrSplitToList(strCurrentStencilPath, New String() {";"}, Nothing, StringSplitOptions.RemoveEmptyEntries, True)
          For Each strOneStencilPath As String In listStencilPaths
            listReturn.Add(SwFile.FileSpecWithoutTrailingSlash(strOneStencilPath))
          Next
        End Using
      Catch ex As Exception
        ' On an exception the paths collected so far are still returned along with the message.
        strError = ex.Message
      End Try

      Return listReturn
    End Function

#End Region

#Region "Add Stencil Path to List in Registry"

    Public Shared Function SetStencilPathList(ByVal strVisioVersion As String, ByVal listStencilPaths As List(Of String)) As String
      Return SetStencilPathList(strVisioVersion, SwList.Join(listStencilPaths, ";", "", ""))
    End Function

    Public Shared Function SetStencilPathList(ByVal strVisioVersion As String, ByVal strNewPathList As String) As String
      Try
        Using imkVisioRegKey As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Microsoft\Office\" & strVisioVersion & "\Visio\Application", True)
          ' A missing key returns success without writing anything.
          If imkVisioRegKey Is Nothing Then Return String.Empty

          ' Replaces the whole value as a plain string, so the list passed in must already hold
          ' every path to keep.
          imkVisioRegKey.SetValue("StencilPath", strNewPathList, RegistryValueKind.String)
        End Using
      Catch ex As Exception
        Return ex.Message
      End Try
      Return String.Empty
    End Function

    Public Shared Function AddStencilPathToList(ByVal strStencilPathToAdd As String) As String
      strStencilPathToAdd = SwFile.FileSpecWithoutTrailingSlash(strStencilPathToAdd)
      ' Stops at the first version that reports an error; versions earlier in the list keep their
      ' change.
      For Each strOneVersion As String In VisioVersionNumbers()
        Dim strErrorMessage As String = AddStencilPathToList(strOneVersion, strStencilPathToAdd)
        If strErrorMessage <> String.Empty Then Return strErrorMessage
      Next
      Return String.Empty
    End Function

    Private Shared Function AddStencilPathToList(ByVal strVisioVersion As String, ByVal strStencilPathToAdd As String) As String
      Dim strErrorMessage As String = String.Empty
      strStencilPathToAdd = SwFile.FileSpecWithoutTrailingSlash(strStencilPathToAdd)
      Dim listStencilPaths As List(Of String) = GetStencilPathList(strVisioVersion, strErrorMessage)
      If strErrorMessage <> String.Empty Then Return strErrorMessage
      ' Membership is checked case-insensitively, so adding "c:\stencils" when "C:\Stencils" is
      ' listed leaves the registry untouched.
      If SwList.ContainsCaseInsensitive(listStencilPaths, strStencilPathToAdd) Then Return String.Empty

      ' not in stencil list, add it
      Dim strNewStencilPath As String = SwList.Join(listStencilPaths, ";", "", "") & ";" & strStencilPathToAdd
      strErrorMessage = SetStencilPathList(strVisioVersion, strNewStencilPath)
      If strErrorMessage <> String.Empty Then
      End If
      Return strErrorMessage
    End Function

#End Region

#Region "Remove Stencil Path from List in Registry"

    ''' <summary>
    ''' Uses the same version loop and first-error stop as AddStencilPathToList.
    ''' </summary>
    Public Shared Function RemoveStencilPathFromList(ByVal strStencilPathToRemove As String) As String
      strStencilPathToRemove = SwFile.FileSpecWithoutTrailingSlash(strStencilPathToRemove)
      For Each strOneVersion As String In VisioVersionNumbers()
        Dim strErrorMessage As String = RemoveStencilPathFromList(strOneVersion, strStencilPathToRemove)
        If strErrorMessage <> String.Empty Then Return strErrorMessage
      Next
      Return String.Empty
    End Function
    Private Shared Function RemoveStencilPathFromList(ByVal strVisioVersion As String, ByVal strStencilPathToRemove As String) As String
      Dim strErrorMessage As String = String.Empty
      strStencilPathToRemove = SwFile.FileSpecWithoutTrailingSlash(strStencilPathToRemove)

      ' For a version whose key is missing, the list is empty, and the rewrite below then finds no
      ' key and writes nothing.
      Dim listStencilPaths As List(Of String) = GetStencilPathList(strVisioVersion, strErrorMessage)
      If strErrorMessage <> String.Empty Then Return strErrorMessage

      ' remove old path from array of stencil paths
      Dim listReworked As New List(Of String)
      For Each strOneStencilPath As String In listStencilPaths
        strOneStencilPath = SwFile.FileSpecWithoutTrailingSlash(strOneStencilPath)
        ' Blank entries are dropped while rebuilding the list.
        If strOneStencilPath.Trim() = String.Empty Then
          Continue For
        End If

        ' Matching is case-insensitive, so "C:\Stencils" removes "c:\STENCILS"; every matching
        ' entry is dropped, not just the first.
        If strOneStencilPath.ToLower = strStencilPathToRemove.ToLower Then Continue For

        ' add persisted stencil path
        listReworked.Add(strOneStencilPath)
      Next

      ' rewrite stencil path list without to be removed path
      strErrorMessage = SetStencilPathList(strVisioVersion, listReworked)
      If strErrorMessage <> String.Empty Then
      End If
      Return strErrorMessage
    End Function

#End Region

  End Class
End Namespace
