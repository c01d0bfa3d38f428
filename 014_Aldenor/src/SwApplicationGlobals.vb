' Holds application-wide state for a Windows Forms program: title, version, admin and
' exception-trapping flags, database connections, the main form and the logged-in employee. The
' constructor fixes the application path before it builds the INI file name. The INI file, status
' bar and temp folder are derived on demand from that path or from MainForm. The INI file also
' holds the update-check settings and a cache of the last resolved user ID and employee ID.
' GetLoggedInEmployeeID reads and writes that cache, and LoginUser uses it to fill the two
' logged-in properties. OperatingSystemVersion maps Environment.OSVersion onto the nested
' SwOperatingSystemVersion enum.
Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Types
Imports Aldenor.Windows.Forms

Public Class SwApplicationGlobals
   Private mvarApplicationTitle As String
   Private mvarVersionNumber As String

   Private mvarIniFileName As String
   Private mvarIniFile As SwIniFile

   Private mvarMainForm As Form

   Private mvarStatusBar As StatusBar

   Private mvarAdminMode As Boolean

   Private mvarDatabaseConnections As SwDbConnectionCollection

   Private mvarLoggedInEmployeeID As Int32
   ''' <summary>
   ''' Filled by LoginUser from GetLoggedInEmployeeID, so it is 0 after a failed user lookup.
   ''' </summary>
   Public Overridable Property LoggedInEmployeeID() As Int32
      Get
         Return mvarLoggedInEmployeeID
      End Get
      Set(ByVal Value As Int32)
         mvarLoggedInEmployeeID = Value
      End Set
   End Property


   Private mvarLoggedInUser As SwUser
   Public Overridable Property LoggedInUser() As SwUser
      Get
         Return mvarLoggedInUser
      End Get
      Set(ByVal Value As SwUser)
         mvarLoggedInUser = Value
      End Set
   End Property

   Private mvarTrapExceptions As Boolean = True

   ''' <summary>
   ''' When boolSetAppPath is True, the application path is first set from SwFile.ApplicationPath(1)
   ''' and then replaced by the ApplicationPath app setting if that setting is non-empty.
   ''' </summary>
   Public Sub New(ByVal boolSetAppPath As Boolean, ByVal strIniFileName As String)
      If boolSetAppPath Then
         SwFile.ApplicationPathSet(SwFile.ApplicationPath(1))

         Dim strDebugPath As String = SwFile.AppSetting("ApplicationPath", "")

         If strDebugPath <> "" Then
            SwFile.ApplicationPathSet(strDebugPath)
         End If
      End If

      ' Runs after any path change above, so the INI name follows the final path, e.g. a path of
      ' C:\App and Main.ini give C:\App\Main.ini. With boolSetAppPath False it uses whatever path
      ' SwFile already holds.
      Me.IniFileName = SwFile.ApplicationPathWithTrailingSlash + strIniFileName
   End Sub

   Public Property ApplicationTitle() As String
      Get
         Return mvarApplicationTitle
      End Get
      Set(ByVal Value As String)
         mvarApplicationTitle = Value
      End Set
   End Property

   Public Property VersionNumber() As String
      Get
         Return mvarVersionNumber
      End Get
      Set(ByVal Value As String)
         mvarVersionNumber = Value
      End Set
   End Property

   Public Property IniFileName() As String
      Get
         Return mvarIniFileName
      End Get
      Set(ByVal Value As String)
         mvarIniFileName = Value
      End Set
   End Property

   ''' <summary>
   ''' Created from IniFileName on first read and then cached. Changing IniFileName afterwards does
   ''' not replace the cached instance unless IniFile is first set to Nothing.
   ''' </summary>
   Public Property IniFile() As SwIniFile
      Get
         If mvarIniFile Is Nothing Then
            mvarIniFile = New SwIniFile(Me.IniFileName)
         End If
         Return mvarIniFile
      End Get
      Set(ByVal Value As SwIniFile)
         mvarIniFile = Value
      End Set
   End Property

   Public Overridable Property MainForm() As Form
      Get
         Return mvarMainForm
      End Get
      Set(ByVal Value As Form)
         mvarMainForm = Value
      End Set
   End Property

   ''' <summary>
   ''' If none was assigned, searches MainForm and all nested controls for one named StatusBar1. It
   ''' keeps the match only if its type is exactly StatusBar, so a subclass is rejected. While
   ''' nothing is found the search repeats on every read, so a status bar added later is still
   ''' picked up.
   ''' </summary>
   Public Overridable Property StatusBar() As StatusBar
      Get
         If mvarStatusBar Is Nothing Then
            If Me.MainForm IsNot Nothing Then
               Dim ctrls() As Control = Me.MainForm.Controls.Find("StatusBar1", True)

               If ctrls.Length > 0 Then
                  If ctrls(0).GetType Is GetType(StatusBar) Then
                     mvarStatusBar = CType(ctrls(0), StatusBar)
                  End If
               End If
            End If
         End If

         Return mvarStatusBar
      End Get
      Set(ByVal Value As StatusBar)
         mvarStatusBar = Value
      End Set
   End Property

   ''' <summary>
   ''' Uses the first panel only, so the status bar needs at least one panel. With no status bar the
   ''' getter returns an empty string and the setter does nothing.
   ''' </summary>
   Public Property StatusBarMessage() As String
      Get
         If Me.StatusBar IsNot Nothing Then
            Return Me.StatusBar.Panels(0).Text
         Else
            Return String.Empty
         End If
      End Get
      Set(ByVal Value As String)
         If Me.StatusBar IsNot Nothing Then
            Me.StatusBar.Panels(0).Text = Value
         End If
      End Set
   End Property

   Public Property AdminMode() As Boolean
      Get
         Return mvarAdminMode
      End Get
      Set(ByVal Value As Boolean)
         mvarAdminMode = Value
      End Set
   End Property

   Public Property TrapExceptions() As Boolean
      Get
         Return mvarTrapExceptions
      End Get
      Set(ByVal Value As Boolean)
         mvarTrapExceptions = Value
      End Set
   End Property

   Public Property DatabaseConnections() As SwDbConnectionCollection
      Get
         Return mvarDatabaseConnections
      End Get
      Set(ByVal Value As SwDbConnectionCollection)
         mvarDatabaseConnections = Value
      End Set
   End Property

   ''' <summary>
   ''' The Temp folder directly under the application path, with or without a trailing slash as
   ''' requested.
   ''' </summary>
   Public Overridable Function TempFilePath( _
                     Optional ByVal boolWithTrailingSlash As Boolean = False) As String
      Return SwFile.FileSpecWithTrailingSlash( _
                           SwFile.ApplicationPathWithTrailingSlash + "Temp", _
                           boolWithTrailingSlash)
   End Function

   Public Function TempFileGetName( _
                     ByVal strFilePrefix As String, _
                     Optional ByVal strSuffix As String = "") _
                     As String
      ' Passes the folder without a trailing slash, because TempFilePath is called with its
      ' default.
      Return SwFile.TempFileGetName(Me.TempFilePath, strFilePrefix, strSuffix)
   End Function

   ''' <summary>
   ''' Server URL overload. Unless boolAlwaysCheck is True, the Updates/AutoUpdate INI flag (default
   ''' False) must be set. A check then runs only when Updates/AutoUpdateCheckAfter is missing or
   ''' earlier than now, so a future date suppresses it. Returns the form's result, or an empty
   ''' string when no check ran.
   ''' </summary>
   Public Function CheckForApplicationUpdate( _
                     ByVal strServerUrl As String, _
                     ByVal strServerFolder As String, _
                     ByVal strMsiFileName As String, _
                     ByVal boolAlwaysCheck As Boolean, _
                     Optional ByVal frm As frmSwApplicationCheckForProgramUpdates = Nothing) _
                     As String
      Dim boolCheck As Boolean

      If boolAlwaysCheck = False Then
         boolCheck = Me.IniFile.ReadBoolean("Updates", "AutoUpdate", False)
      Else
         boolCheck = True
      End If

      If boolCheck Then
         ' Get last time AutoUpdate was checked; only do this if it's not been checked today.
         Dim boolCheckForUpdate As Boolean

         If Me.IniFile.EntryExists("Updates", "AutoUpdateCheckAfter") Then
            If Me.IniFile.ReadDate( _
                              "Updates", _
                              "AutoUpdateCheckAfter", _
                              DateTime.MinValue) < Now Then
               boolCheckForUpdate = True
            End If
         Else
            boolCheckForUpdate = True
         End If

         If boolCheckForUpdate Then
            Dim form As frmSwApplicationCheckForProgramUpdates

            If frm Is Nothing Then
               form = New frmSwApplicationCheckForProgramUpdates
            Else
               form = frm
            End If

            Dim strReturn As String = form.CheckForUpdatedInstall(Me, _
                                                   strServerUrl, _
                                                   strServerFolder, _
                                                   strMsiFileName, _
                                                   Int32.MinValue, _
                                                   Nothing)

            ' The form is disposed here even when the caller supplied it through frm, so a
            ' passed-in form cannot be used after this call.
            form.Dispose()

            Return strReturn
         End If
      End If

      Return String.Empty
   End Function

   ''' <summary>
   ''' Network-folder overload with the same INI gating as the URL version. It also hands
   ''' boolUserMustUpdate to the form before the check starts.
   ''' </summary>
   Public Function CheckForApplicationUpdate( _
                     ByVal strNetworkFolderPath As String, _
                     ByVal strMsiFileName As String, _
                     ByVal boolAlwaysCheck As Boolean, _
                     Optional ByVal frm As frmSwApplicationCheckForProgramUpdates = Nothing, _
                     Optional ByVal boolUserMustUpdate As Boolean = False) _
                     As String
      Dim boolCheck As Boolean

      If boolAlwaysCheck = False Then
         boolCheck = Me.IniFile.ReadBoolean("Updates", "AutoUpdate", False)
      Else
         boolCheck = True
      End If

      If boolCheck Then
         ' Get last time AutoUpdate was checked; only do this if it's not been checked today.
         Dim boolCheckForUpdate As Boolean

         If Me.IniFile.EntryExists("Updates", "AutoUpdateCheckAfter") Then
            If Me.IniFile.ReadDate( _
                              "Updates", _
                              "AutoUpdateCheckAfter", _
                              DateTime.MinValue) < Now Then
               boolCheckForUpdate = True
            End If
         Else
            boolCheckForUpdate = True
         End If

         If boolCheckForUpdate Then
            Dim form As frmSwApplicationCheckForProgramUpdates

            If frm Is Nothing Then
               form = New frmSwApplicationCheckForProgramUpdates
            Else
               form = frm
            End If

            form.UserMustUpdate = boolUserMustUpdate

            Dim strReturn As String = form.CheckForUpdatedInstall(Me, _
                                                   strNetworkFolderPath, _
                                                   strMsiFileName)

            form.Dispose()

            Return strReturn
         End If
      End If

      Return String.Empty
   End Function

   ''' <summary>
   ''' A non-empty Main/OverrideUserID INI entry supplies the user ID; otherwise the current Windows
   ''' account does. If that ID equals the cached Main/UserID and the cached Main/EmployeeID is
   ''' non-zero, the cached number is returned without touching utUsers. Otherwise the table is
   ''' searched: a miss sets strError and returns 0, and a hit rewrites both INI entries. strError
   ''' is left unchanged on success.
   ''' </summary>
   Public Overridable Function GetLoggedInEmployeeID( _
                     ByVal utUsers As SwUserTable, _
                     ByRef strError As String) _
                     As Int32
      Dim strUserID As String = String.Empty

      Dim strOverrideUserID As String = Me.IniFile.ReadEntry("Main", "OverrideUserID", "", False)

      If strOverrideUserID <> String.Empty Then
         strUserID = strOverrideUserID
      Else
         Dim idWindows As System.Security.Principal.WindowsIdentity = _
                  System.Security.Principal.WindowsIdentity.GetCurrent()


         ' The account name is reduced by SwFile.FileSpecFileName and lowercased before the fixed
         ' remappings below.
         strUserID = SwFile.FileSpecFileName(idWindows.Name).ToLower


         ' Each of these independent checks maps one specific account to the same fixed user ID.
         ' The first three test the reduced name and the later ones test the full lowercased
         ' account name.
         If strUserID = "pc01" Then
            strUserID = "jdoe"
         End If

         If strUserID = "pc02" Then
            strUserID = "jdoe"
         End If

         If strUserID = "pc03" Then
            strUserID = "jdoe"
         End If

         If idWindows.Name.ToLower = "pc04\administrator" Then
            strUserID = "jdoe"
         End If

         If idWindows.Name.ToLower = "pc05\administrator" Then
            strUserID = "jdoe"
         End If

         If idWindows.Name.ToLower = "pc03\administrator" Then
            strUserID = "jdoe"
         End If

         If idWindows.Name.ToLower = "pc03" Then
            strUserID = "jdoe"
         End If
      End If

      ' Both conditions must hold: the stored UserID must match exactly and the stored EmployeeID
      ' must be non-zero. A cached 0 therefore forces a fresh table lookup.
      If Me.IniFile.ReadEntry("Main", "UserID", "", False) = strUserID Then
         Dim intEmployeeID As Int32 = Me.IniFile.ReadInteger("Main", "EmployeeID", 0)

         If intEmployeeID <> 0 Then
            Return intEmployeeID
         End If
      End If

      Dim usr As SwUser = utUsers.GetByUserID(strUserID)

      If usr Is Nothing Then
         strError = "Unknown User '" + strUserID + "'"
         Return 0
      Else
         Dim intReturnedEmployeeID As Int32 = usr.EmployeeID

         ' Caches the pair so the next call for the same user skips the table lookup.
         Me.IniFile.WriteEntry("Main", "UserID", strUserID)
         Me.IniFile.WriteEntry("Main", "EmployeeID", intReturnedEmployeeID.ToString)

         Return intReturnedEmployeeID
      End If
   End Function

   ''' <summary>
   ''' Stores the ID from GetLoggedInEmployeeID, then looks up LoggedInUser by that ID even when the
   ''' ID is 0 after a failed lookup. The returned string is empty on success and holds the error
   ''' text otherwise.
   ''' </summary>
   Public Overridable Function LoginUser( _
                     ByVal utUsers As SwUserTable) _
                     As String
      Dim strError As String = String.Empty

      Me.LoggedInEmployeeID = Me.GetLoggedInEmployeeID(utUsers, strError)

      '  Check for presence of error.
      If strError <> String.Empty Then
         ' Do nothing, not ready to finalize this method.
      End If

      Me.LoggedInUser = utUsers.Item(Me.LoggedInEmployeeID)

      Return strError
   End Function

   ''' <summary>
   ''' Chooses by Platform first, then by version numbers with Select Case True, where the first
   ''' true case wins. Paths that reach no Return end the function and yield the enum's default,
   ''' Unknown (0). Examples are Win32NT with major 6 or higher, and Win32Windows with major below
   ''' 4.
   ''' </summary>
   Public Shared Function OperatingSystemVersion() As SwOperatingSystemVersion
      Dim soi As OperatingSystem = Environment.OSVersion
      Dim v As Version = soi.Version

      Select Case soi.Platform
         Case PlatformID.Win32S
            Return SwOperatingSystemVersion.Win32S

         Case PlatformID.Win32Windows
            Select Case True
               Case v.Major < 4
                  ' Invalid version number?

               Case v.Minor = 0
                  Return SwOperatingSystemVersion.Win95

               ' Reached only for non-zero minors, e.g. 4.10 gives Win98, while 4.90 fails this
               ' test and falls to WinME.
               Case 0 <= v.Minor And v.Minor < 90
                  Return SwOperatingSystemVersion.Win98

               Case 0 <= v.Minor And 90 <= v.Minor
                  Return SwOperatingSystemVersion.WinME

               Case Else
                  Return SwOperatingSystemVersion.Win32

            End Select

         Case PlatformID.Win32NT
            Select Case True
               ' NT 4.0 and earlier is WinNT. Version 5.0 is Win2K, and 5.1 or 5.2 is WinXP.
               Case v.Major <= 4
                  Return SwOperatingSystemVersion.WinNT

               Case v.Major = 5
                  Select Case True
                     Case v.Minor = 0
                        Return SwOperatingSystemVersion.Win2K

                     Case v.Minor > 0
                        Return SwOperatingSystemVersion.WinXP

                     Case Else
                        ' Do nothing.

                  End Select

               Case Else
                  ' Do nothing.

            End Select

         Case PlatformID.WinCE
            Return SwOperatingSystemVersion.WinCE

         Case PlatformID.Unix
            Return SwOperatingSystemVersion.Unix

         Case Else
            ' Do nothing

      End Select
   End Function

   ''' <summary>
   ''' Values are explicit and leave gaps between groups, so they are not consecutive numbers.
   ''' </summary>
   Public Enum SwOperatingSystemVersion
      Unknown = 0

      Win32S = 1
      Win32 = 2

      Win95 = 3
      Win98 = 4
      WinME = 5

      WinNT = 6
      Win2K = 7
      WinXP = 8

      WinCE = 15

      Unix = 30
   End Enum
End Class
