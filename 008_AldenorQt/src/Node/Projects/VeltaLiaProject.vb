' Holds one project's identity, checkout state and sync timestamps, and moves its data between
' three places: a per-project ini file, an XML project file (.ssp) in the local project folder,
' and the server. Initialization comes either from a local folder (ini only) or from a server data
' row that is then matched against the list of local projects. The project graph and task sets are
' loaded lazily from the .ssp, through EnsureGraphIsLoaded, LoadSspFile or ReloadProject, and
' saved back by SaveSspFile, an auto-save timer and CloseProject. Checkout, check-in, undo and
' override wrap calls to the network transfer object around local saves, backups and downloads.
' ProjectLocale decides which of the three stores each member may touch.
Imports System.IO
Imports System.Xml
Imports Aldenor.Xml
Imports Aldenor.IO
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.Projects
Imports Aldenor.Qt.UI.Application

Namespace Node.Projects

''' <summary>
''' One instance per project; most operations report failure by returning an error string, where an
''' empty string means success.
''' </summary>
Public Class VeltaLiaProject
  '-- Constants --'
  Public Const SspFileVersionNumber As Integer = 2 'Sspp File Version used to save the project file
  '---------------------------------------------------------
  Private mvarProjectID As Integer
  ''' <summary>
  ''' Filled from the server row's Status column; nothing in this class reads it back.
  ''' </summary>
  Private mvarProjectStatus As String = "Normal"
  ''' <summary>
  ''' Decides which stores are touched: LocalOnly projects never talk to the server, ServerOnly
  ''' projects have no local folder or ini, and LocalAndServer use both.
  ''' </summary>
  Private mvarProjectLocale As VeltaLiaProjectLocale = VeltaLiaProjectLocale.Unknown
  ''' <summary>
  ''' True only while ParseSspXmlDocument runs, and reset on each of its return paths, so other code
  ''' can tell a load apart from a user edit.
  ''' </summary>
  Private mvarIsInitializing As Boolean = False
  ''' <summary>
  ''' Read through WorkConnected, which hides this value for LocalOnly projects.
  ''' </summary>
  Private mvarWorkConnected As Boolean = False
  Private mvarProjectGraph As VeltaLiaProjectGraph
  ''' <summary>
  ''' Created lazily by the IniFile getter once the file manager has a project root, and dropped by
  ''' CloseProject.
  ''' </summary>
  Private mvarIniFile As SwIniFile
  Private mvarNodeImageList As ImageList
  ''' <summary>
  ''' Created with the project, so LoadFromXml and SaveToXml always have an instance to work on.
  ''' </summary>
  Private mvarTaskSetManager As New VeltaLiaTaskSetManager

  ''' <summary>
  ''' Filled only by InitializeFromServer, and only with parents found in the local project list.
  ''' </summary>
  Private mvarParentProjects As VeltaLiaProjectList
  Private mvarProjectName As String = String.Empty
  Private mvarCustomerName As String = String.Empty
  '-- Job Specific Values --'
  Private mvarProjectManager As String = String.Empty
  Private mvarJobNumber As String = String.Empty
  '-- Estimate Specific Values --'
  Private mvarQuoteNumber As String = String.Empty
  '-- Project Type Attributes --'
  Private mvarProjectType As VeltaLiaProjectType

  '-- Server Version --'
  Private mvarCheckoutStatus As VeltaLiaProjectCheckoutStatus = VeltaLiaProjectCheckoutStatus.Unknown
  ''' <summary>
  ''' The checkout fields below are filled by InitializeFromServer or from the ini's CheckoutInfo
  ''' section, and are cleared locally by UndoCheckout.
  ''' </summary>
  Private mvarCheckoutDate As DateTime
  Private mvarCheckoutLastCheckInDate As DateTime
  Private mvarCheckoutUserName As String = String.Empty
  Private mvarCheckoutUserId As Integer = 0
  Private mvarCheckoutComputerName As String = String.Empty
  ''' <summary>
  ''' Cached server values; the check-in date is also the fallback used by ServerLastCheckInDate
  ''' when the database can't be queried.
  ''' </summary>
  Private mvarServerLastModifiedNodeDate As DateTime
  Private mvarServerLastCheckInDate As DateTime

  '-- Sync Engine --'
  Private mvarNeedsUploading As Boolean
  ''' <summary>
  ''' Plain flags with no logic in this class; they are only stored and returned.
  ''' </summary>
  Private mvarNeedsDownloading As Boolean

  ''' <summary>
  ''' Exists only between AutoSaveStart and AutoSaveStop; Nothing means auto-save is off.
  ''' </summary>
  Private mvarTimerAutoSave As Timer
  ''' <summary>
  ''' Set by BackupSsp, because the public overload returns nothing; DownloadSspFromServer reads it
  ''' straight after the call.
  ''' </summary>
  Private mvarBackupError As String = String.Empty
  ''' <summary>
  ''' True only while DownloadSspFromServer reloads a freshly downloaded file, so the saves inside
  ''' ReloadProject don't overwrite it with the old in-memory graph.
  ''' </summary>
  Private mvarSkipGraphSave As Boolean = False
  '-- File System --'
  Private mvarFileSystem As VeltaLiaProjectFileManager

  '-- Form Devices --'
  Public WorkPlaceTechController As New VeltaLiaWorkPlaceTechController


  ''' <summary>
  ''' The designer controller, the graph and the file manager are all built in the constructor with
  ''' a reference back to this project.
  ''' </summary>
  Public DesignerSuiteController As VeltaLiaDesignerSuiteController

  ''' <summary>
  ''' Public backing field for DeviceFormatStringGenerator, which fills it on first use.
  ''' </summary>
  Public mvarDeviceFormatStringGenerator As VeltaLiaFormDeviceFormatStrings

  ''' <summary>
  ''' Raised at the start and at the successful end of ReloadProject; ProjectReloaded is not raised
  ''' when the reload fails.
  ''' </summary>
  Public Event ProjectReloading(sender As Object, e As EventArgs)
  Public Event ProjectReloaded(sender As Object, e As EventArgs)
  ''' <summary>
  ''' Raised by ParseSspXmlDocument only after the graph XML has loaded without error.
  ''' </summary>
  Public Event ProjectGraphLoaded(sender As Object, e As EventArgs)

  ''' <summary>
  ''' The graph and file manager exist from construction on, so later code can test
  ''' ProjectGraph.IsGraphLoaded and FileManager.ProjectRoot without null checks.
  ''' </summary>
  Public Sub New()
    DesignerSuiteController = New VeltaLiaDesignerSuiteController(Me)
    ProjectGraph = New VeltaLiaProjectGraph(Me)
    mvarFileSystem = New VeltaLiaProjectFileManager(Me)
  End Sub

  ''' <summary>
  ''' Built and initialized once, on first read, then reused.
  ''' </summary>
  Public ReadOnly Property DeviceFormatStringGenerator() As VeltaLiaFormDeviceFormatStrings
    Get
      If mvarDeviceFormatStringGenerator Is Nothing Then
        mvarDeviceFormatStringGenerator = New VeltaLiaFormDeviceFormatStrings
        mvarDeviceFormatStringGenerator.Initialize(Me)
      End If
      Return mvarDeviceFormatStringGenerator
    End Get
  End Property
  ''' <summary>
  ''' File and folder names kept inside every project folder; IsProjectFolder treats a folder as a
  ''' project only if both the ini and the .ssp are present.
  ''' </summary>
  Public Class ManagedFileNames
    Public Shared IniFileName As String = "_~Project Info.ini"
    Public Shared ProjectFileName As String = "_~Project.ssp"
    Public Shared ProjectTempFileName As String = "_~temp.ssp"
    Public Shared FileSystemFolder As String = "File System"
  End Class

  Public Property NodeImageList() As ImageList
    Get
      Return mvarNodeImageList
    End Get
    Set(ByVal newValue As ImageList)
      mvarNodeImageList = newValue
    End Set
  End Property

  Public Property ProjectGraph() As VeltaLiaProjectGraph
    Get
      Return mvarProjectGraph
    End Get
    Set(ByVal newValue As VeltaLiaProjectGraph)
      mvarProjectGraph = newValue
    End Set
  End Property

  Public Property ProjectID() As Integer
    Get
      Return mvarProjectID
    End Get
    Set(ByVal newValue As Integer)
      mvarProjectID = newValue
    End Set
  End Property

  ''' <summary>
  ''' Setting a new name also renames the graph's root node, which keeps the two names in step.
  ''' </summary>
  Public Property ProjectName() As String
    Get
      Return mvarProjectName
    End Get
    Set(ByVal strNewValue As String)
      ' Same-value assignments are ignored, so a value fed back from the root Name change handler
      ' doesn't push the graph again.
      If Not (mvarProjectName = strNewValue) Then
        ' Before a graph exists, or before it has a root, only the field changes.
        If Not (ProjectGraph Is Nothing OrElse ProjectGraph.RootProject Is Nothing) Then
          ProjectGraph.RootProject.Name.Value = strNewValue
        End If
        mvarProjectName = strNewValue
      End If
    End Set
  End Property

  Public Property ProjectManager() As String
    Get
      Return mvarProjectManager
    End Get
    Set(ByVal newValue As String)
      mvarProjectManager = newValue
    End Set
  End Property

  Public Property JobNumber() As String
    Get
      Return mvarJobNumber
    End Get
    Set(ByVal newValue As String)
      mvarJobNumber = newValue
    End Set
  End Property

  Public Property QuoteNumber() As String
    Get
      Return mvarQuoteNumber
    End Get
    Set(ByVal newValue As String)
      mvarQuoteNumber = newValue
    End Set
  End Property

  Public Property ProjectType() As VeltaLiaProjectType
    Get
      Return mvarProjectType
    End Get
    Set(ByVal newValue As VeltaLiaProjectType)
      mvarProjectType = newValue
    End Set
  End Property

  Public Property ProjectLocale() As VeltaLiaProjectLocale
    Get
      Return mvarProjectLocale
    End Get
    Set(ByVal newValue As VeltaLiaProjectLocale)
      mvarProjectLocale = newValue
    End Set
  End Property
  Public Property ProjectStatus() As String
    Get
      Return mvarProjectStatus
    End Get
    Set(ByVal newValue As String)
      mvarProjectStatus = newValue
    End Set
  End Property
  ''' <summary>
  ''' For a LocalOnly project this always reads False, whatever value was stored.
  ''' </summary>
  Public Property WorkConnected() As Boolean
    Get
      If ProjectLocale = VeltaLiaProjectLocale.LocalOnly Then
        Return False
      Else
        Return mvarWorkConnected
      End If
    End Get
    Set(ByVal newValue As Boolean)
      mvarWorkConnected = newValue
    End Set
  End Property

  Public Property FileManager() As VeltaLiaProjectFileManager
    Get
      Return mvarFileSystem
    End Get
    Set(ByVal newValue As VeltaLiaProjectFileManager)
      mvarFileSystem = newValue
    End Set
  End Property
  Public Property ParentProjects() As VeltaLiaProjectList
    Get
      Return mvarParentProjects
    End Get
    Set(ByVal newValue As VeltaLiaProjectList)
      mvarParentProjects = newValue
    End Set
  End Property

  Public Property CustomerName() As String
    Get
      Return mvarCustomerName
    End Get
    Set(ByVal newValue As String)
      mvarCustomerName = newValue
    End Set
  End Property

  ''' <summary>
  ''' Reads the write time of the local .ssp, or SwDate.EmptyDate when no such file exists, for
  ''' example for a project that exists only on the server.
  ''' </summary>
  Public ReadOnly Property LocalSspFileModifiedDate() As DateTime
    Get
      If SwFile.FileExists(GetSspFileFullPath()) Then
        Return SwFile.FileGetLastWriteTime(GetSspFileFullPath())
      Else
        Return SwDate.EmptyDate()
      End If
    End Get
  End Property

  ''' <summary>
  ''' This and the sync timestamps below live in the project ini; ServerOnly projects have no local
  ''' folder, so reads return SwDate.EmptyDate and writes are dropped.
  ''' </summary>
  Public Property LastOpenedLT() As DateTime
    Get
      If ProjectLocale = VeltaLiaProjectLocale.ServerOnly Then
        Return SwDate.EmptyDate()
      Else
        Return IniFile.ReadDate("ProjectData", "LastOpenedLT")
      End If
    End Get
    Set(ByVal newValue As DateTime)
      If ProjectLocale = VeltaLiaProjectLocale.ServerOnly Then
      Else
        IniFile.WriteEntry("ProjectData", "LastOpenedLT", newValue.ToString())
      End If
    End Set
  End Property
  ''' <summary>
  ''' Suffix ST marks server-time stamps kept in the SynchData section; LastDownloadedSspST is
  ''' compared with the server check-in date in SspNeedsDownload.
  ''' </summary>
  Public Property LastDownloadedIndexesST() As DateTime
    Get
      If ProjectLocale = VeltaLiaProjectLocale.ServerOnly Then
        Return SwDate.EmptyDate()
      Else
        Return IniFile.ReadDate("SynchData", "LastDownloadedIndexesST")
      End If
    End Get
    Set(ByVal newValue As DateTime)
      If ProjectLocale = VeltaLiaProjectLocale.ServerOnly Then
      Else
        IniFile.WriteEntry("SynchData", "LastDownloadedIndexesST", newValue.ToString())
      End If
    End Set
  End Property

  Public Property LastDownloadedDataST() As DateTime
    Get
      If ProjectLocale = VeltaLiaProjectLocale.ServerOnly Then
        Return SwDate.EmptyDate()
      Else
        Return IniFile.ReadDate("SynchData", "LastDownloadedDataST")
      End If
    End Get
    Set(ByVal newValue As DateTime)
      If ProjectLocale = VeltaLiaProjectLocale.ServerOnly Then
      Else
        IniFile.WriteEntry("SynchData", "LastDownloadedDataST", newValue.ToString())
      End If
    End Set
  End Property

  Public Property LastDownloadedSspST() As DateTime
    Get
      If ProjectLocale = VeltaLiaProjectLocale.ServerOnly Then
        Return SwDate.EmptyDate()
      Else
        Return IniFile.ReadDate("SynchData", "LastDownloadedSspST")
      End If
    End Get
    Set(ByVal newValue As DateTime)
      If ProjectLocale = VeltaLiaProjectLocale.ServerOnly Then
      Else
        IniFile.WriteEntry("SynchData", "LastDownloadedSspST", newValue.ToString())
      End If
    End Set
  End Property

  Public Property LastUploadedDataST() As DateTime
    Get
      If ProjectLocale = VeltaLiaProjectLocale.ServerOnly Then
        Return SwDate.EmptyDate()
      Else
        Return IniFile.ReadDate("SynchData", "LastUploadedDataST")
      End If
    End Get
    Set(ByVal newValue As DateTime)
      If ProjectLocale = VeltaLiaProjectLocale.ServerOnly Then
      Else
        IniFile.WriteEntry("SynchData", "LastUploadedDataST", newValue.ToString())
      End If
    End Set
  End Property

  ''' <summary>
  ''' Prefers a live value: the latest CheckInDate in the checkout history table for this ProjectID.
  ''' </summary>
  Public Property ServerLastCheckInDate() As DateTime
    Get
      Dim dtmLastCheckinDate As DateTime
      Dim strError As String

      ' When offline, or when the query reports an error, the getter falls back to the value
      ' cached by InitializeFromServer or by the setter.
      If VeltaLiaGlobals.Current.NetworkAvailable Then
        Dim strSql = "SELECT Max(CheckInDate) FROM VeltaLiaProjectCheckoutHistory WHERE ProjectId = " & ProjectID
        strError = String.Empty
        dtmLastCheckinDate = VeltaLiaDatabase.GetConnection().ExecuteScalarDate(strSql, strError, DateTime.MinValue)
        If strError = String.Empty Then Return dtmLastCheckinDate
      End If
      Return mvarServerLastCheckInDate

    End Get
    Set(ByVal newValue As DateTime)
      mvarServerLastCheckInDate = newValue
    End Set
  End Property

  Public Property ServerLastModifiedNodeDate() As DateTime
    Get
      Return mvarServerLastModifiedNodeDate
    End Get
    Set(ByVal newValue As DateTime)
      mvarServerLastModifiedNodeDate = newValue
    End Set
  End Property


  Public Property IsInitializing() As Boolean
    Get
      Return mvarIsInitializing

    End Get
    Set(ByVal boolNewValue As Boolean)
      mvarIsInitializing = boolNewValue
    End Set
  End Property
  ''' <summary>
  ''' Returns Nothing until the file manager has a project root, so callers such as
  ''' LoadProjectIniData and TotalLocalFileSize check for Nothing first.
  ''' </summary>
  Public Property IniFile() As SwIniFile
    Get
      If (FileManager.ProjectRoot = String.Empty) Then
        Return Nothing
      End If
      ' Created once per root; CloseProject sets it to Nothing so the next access opens the ini at
      ' the current root, which matters after a folder rename.
      If mvarIniFile Is Nothing Then
        mvarIniFile = New SwIniFile(GetManagedFilePath(ManagedFileNames.IniFileName))
      End If
      Return mvarIniFile
    End Get
    Set(ByVal newValue As SwIniFile)
      mvarIniFile = newValue
    End Set
  End Property


  Public Property CheckoutStatus() As VeltaLiaProjectCheckoutStatus
    Get
      Return mvarCheckoutStatus
    End Get
    Set(ByVal newValue As VeltaLiaProjectCheckoutStatus)
      mvarCheckoutStatus = newValue
    End Set
  End Property
  Public Property CheckoutDate() As DateTime
    Get
      Return mvarCheckoutDate
    End Get
    Set(ByVal newValue As DateTime)
      mvarCheckoutDate = newValue
    End Set
  End Property
  Public Property CheckoutLastCheckInDate() As DateTime
    Get
      Return mvarCheckoutLastCheckInDate
    End Get
    Set(ByVal newValue As DateTime)
      mvarCheckoutLastCheckInDate = newValue
    End Set
  End Property
  Public Property CheckoutUserName() As String
    Get
      Return mvarCheckoutUserName
    End Get
    Set(ByVal newValue As String)
      mvarCheckoutUserName = newValue
    End Set
  End Property
  Public Property CheckoutUserId() As Integer
    Get
      Return mvarCheckoutUserId
    End Get
    Set(ByVal newValue As Integer)
      mvarCheckoutUserId = newValue
    End Set
  End Property
  Public Property CheckoutComputerName() As String
    Get
      Return mvarCheckoutComputerName
    End Get
    Set(ByVal newValue As String)
      mvarCheckoutComputerName = newValue
    End Set
  End Property
  Public Property NeedsUploading() As Boolean
    Get
      Return mvarNeedsUploading
    End Get
    Set(ByVal newValue As Boolean)
      mvarNeedsUploading = newValue
    End Set
  End Property

  Public Property NeedsDownloading() As Boolean
    Get
      Return mvarNeedsDownloading
    End Get
    Set(ByVal newValue As Boolean)
      mvarNeedsDownloading = newValue
    End Set
  End Property

  Public Property TaskSetManager() As VeltaLiaTaskSetManager
    Get
      Return mvarTaskSetManager

    End Get
    Set(ByVal newValue As VeltaLiaTaskSetManager)
      mvarTaskSetManager = newValue
    End Set
  End Property

  ''' <summary>
  ''' Chooses the tree icon key; only CustomerSite icons depend on locale and checkout state.
  ''' </summary>
  Public ReadOnly Property DisplayImageName() As String
    Get
      Select Case ProjectType
        Case VeltaLiaProjectType.CustomerSite
          If ProjectLocale = VeltaLiaProjectLocale.LocalOnly Then
            Return "Project_Normal"
          Else
            ' A CustomerSite whose status is Unknown matches no case and falls through to the
            ' default Project_Normal below.
            Select Case CheckoutStatus
              Case VeltaLiaProjectCheckoutStatus.CheckedOutMe
                Return "ProjectEdit_Normal"
              Case VeltaLiaProjectCheckoutStatus.CheckedOutOther
                Return "ProjectLocked_Normal"
              Case VeltaLiaProjectCheckoutStatus.NotCheckedOut
                Return "ProjectOpen_Normal"
              Case VeltaLiaProjectCheckoutStatus.NotCheckedOutNeedsUpdate
                Return "ProjectOpen_Normal"
            End Select
          End If
        Case VeltaLiaProjectType.Job
          Return "Job_Normal"
        Case VeltaLiaProjectType.Estimate
          Return "Estimate_Normal"
        Case VeltaLiaProjectType.Library
          Return "Library_Normal"
      End Select
      Return "Project_Normal" 'Default
    End Get
  End Property


  ''' <summary>
  ''' Handler hooked to the root node's Name value in CreateNewLocalProject, so renaming the root in
  ''' the graph renames the project.
  ''' </summary>
  Private Sub ProjectName_Changed(ByVal sender As Object, ByVal e As Aldenor.Qt.Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
    Dim dxString As Qt.Dx.VeltaLiaDxString = CType(sender, Dx.VeltaLiaDxString)
    ProjectName = dxString.Value

  End Sub
  ''' <summary>
  ''' Same pattern as ProjectName_Changed: copies an edited Dx string value into the matching
  ''' property.
  ''' </summary>
  Private Sub ProjectManager_Changed(ByVal sender As Object, ByVal e As Aldenor.Qt.Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
    Dim dxString As Qt.Dx.VeltaLiaDxString = CType(sender, Dx.VeltaLiaDxString)
    ProjectManager = dxString.Value
  End Sub

  Private Sub QuoteNumberChanged_Changed(ByVal sender As Object, ByVal e As Aldenor.Qt.Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
    Dim dxString As Qt.Dx.VeltaLiaDxString = CType(sender, Dx.VeltaLiaDxString)
    QuoteNumber = dxString.Value
  End Sub

  ''' <summary>
  ''' Editable only when the project never goes to the server, or when this user on this machine
  ''' holds the checkout; every other locale and status is read-only.
  ''' </summary>
  Public Function IsReadOnly() As Boolean
    If ProjectLocale = VeltaLiaProjectLocale.LocalOnly OrElse
          CheckoutStatus = VeltaLiaProjectCheckoutStatus.CheckedOutMe Then
      Return False
    Else
      Return True
    End If
  End Function

  ''' <summary>
  ''' Builds a LocalOnly project from the new-project form, creates its folder and a default graph;
  ''' the returned project has no server ID.
  ''' </summary>
  Public Shared Function CreateNewLocalProject(ByVal frmNewProject As VeltaLiaFormNewProject) As VeltaLiaProject
    Dim project As New VeltaLiaProject
    ' Locale must be set before GetProjectFolderName runs, so the folder name gets no " {ID}"
    ' suffix.
    project.ProjectLocale = VeltaLiaProjectLocale.LocalOnly
    project.ProjectName = frmNewProject.ProjectName
    project.ProjectID = 0

    ' Only the fields that belong to the chosen type are copied from the form; for example, a Job
    ' gets a job number and project manager but no customer name.
    project.ProjectType = frmNewProject.SelectedProjectType
    Select Case frmNewProject.SelectedProjectType
      Case VeltaLiaProjectType.CustomerSite
        project.CustomerName = frmNewProject.CustomerName
      Case VeltaLiaProjectType.Job
        project.JobNumber = frmNewProject.JobNumber
        project.ProjectManager = frmNewProject.ProjectManager
      Case VeltaLiaProjectType.Estimate
        project.QuoteNumber = frmNewProject.QuoteNumber
    End Select

    ' Folder first, then graph, then the handler: the default graph is created under the project
    ' name, and only then can the root Name be linked back to ProjectName.
    project.FileManager.CreateLocalProjectFolder(project.GetProjectFolderName(True), True)
    project.ProjectGraph.CreateDefaultGraph(project.ProjectName, project.ProjectType)
    project.ProjectGraph.RootProject.Name.AddValueChangedHandler(AddressOf project.ProjectName_Changed)
    Return project
  End Function

  ''' <summary>
  ''' Reads identity and locale from the ini's ProjectData section; it does nothing when no project
  ''' root is set yet.
  ''' </summary>
  Private Sub LoadProjectIniData()
    If IniFile Is Nothing Then
      Exit Sub
    End If
    ProjectName = IniFile.ReadEntry("ProjectData", "ProjectName", "", False)
    CustomerName = IniFile.ReadEntry("ProjectData", "CustomerName", "", False)
    JobNumber = IniFile.ReadEntry("ProjectData", "JobNumber", "", False)
    QuoteNumber = IniFile.ReadEntry("ProjectData", "QuoteNumber", "", False)
    ' An empty or unparsable type passes CustomerSite as the fallback; ProjectManager is not part
    ' of the ini data and keeps its current value.
    ProjectType = SwEnum.Parse(Of VeltaLiaProjectType)(IniFile.ReadEntry("ProjectData", "ProjectType", "", False), VeltaLiaProjectType.CustomerSite)
    ProjectID = IniFile.ReadInteger("ProjectData", "ProjectId", 0)
    ' A missing LocalOnly entry defaults to True, so an ini without it loads as a local-only
    ' project.
    If (IniFile.ReadBoolean("ProjectData", "LocalOnly", True)) Then
      ProjectLocale = VeltaLiaProjectLocale.LocalOnly
    Else
      ProjectLocale = VeltaLiaProjectLocale.LocalAndServer
    End If
  End Sub

  '-- Save Project Info in the ini --'
  Public Sub SaveProjectIniData()
    ' Writes the same ProjectData keys that LoadProjectIniData reads, with locale reduced to a
    ' LocalOnly True or False flag; it does nothing without a project root.
    If IniFile Is Nothing Then
      Exit Sub
    End If
    IniFile.WriteEntry("ProjectData", "ProjectName", ProjectName)
    IniFile.WriteEntry("ProjectData", "CustomerName", CustomerName)
    IniFile.WriteEntry("ProjectData", "JobNumber", JobNumber)
    IniFile.WriteEntry("ProjectData", "QuoteNumber", QuoteNumber)
    IniFile.WriteEntry("ProjectData", "ProjectType", ProjectType.ToString())
    IniFile.WriteEntry("ProjectData", "ProjectId", ProjectID.ToString())
    If ProjectLocale = VeltaLiaProjectLocale.LocalOnly Then
      IniFile.WriteEntry("ProjectData", "LocalOnly", "True")
    Else
      IniFile.WriteEntry("ProjectData", "LocalOnly", "False")

    End If

  End Sub
  ''' <summary>
  ''' The root must be set first, because IniFile returns Nothing until FileManager.ProjectRoot is
  ''' filled.
  ''' </summary>
  Public Sub InitializeFromLocalFolder(ByVal strProjectPath As String)
    FileManager.SetProjectRoot(strProjectPath)
    LoadProjectIniData()
  End Sub

  ''' <summary>
  ''' Convenience overload: matches against the LocalAndServer projects found locally and records no
  ''' parent projects.
  ''' </summary>
  Public Sub InitializeFromServer(ByVal dr As DataRow)
    InitializeFromServer(dr, VeltaLiaProjectList.GetLocalProjectList(VeltaLiaProjectLocale.LocalAndServer), Nothing)
  End Sub
  ''' <summary>
  ''' Fills the project from a server row, works out who holds the checkout, then links to a local
  ''' copy with the same ID when one exists.
  ''' </summary>
  Public Sub InitializeFromServer(ByVal dr As DataRow,
                                            ByVal listServerLocalProjects As VeltaLiaProjectList,
                                            ByVal drParentProjects() As DataRow)
    ProjectName = SwDataRow.GetStringValue(dr, "ProjectName", ProjectName, ProjectName)
    CustomerName = SwDataRow.GetStringValue(dr, "CustomerName")
    ProjectManager = SwDataRow.GetStringValue(dr, "ProjectManager")
    JobNumber = SwDataRow.GetStringValue(dr, "JobNumber")
    QuoteNumber = SwDataRow.GetStringValue(dr, "QuoteNumber")
    ProjectType = SwEnum.Parse(Of VeltaLiaProjectType)(SwDataRow.GetStringValue(dr, "ProjectType"), VeltaLiaProjectType.CustomerSite)
    ProjectID = SwDataRow.GetIntegerValue(dr, "ProjectId")
    ProjectStatus = SwDataRow.GetStringValue(dr, "Status")
    IsNewProjectTemplate = SwDataRow.GetBooleanValue(dr, "IsNewProjectTemplate")
    WorkConnected = True 'Coming from the server, must be shared.
    ServerLastModifiedNodeDate = SwDataRow.GetDateValue(dr, "LastModifiedNodeDate")
    ServerLastCheckInDate = SwDataRow.GetDateValue(dr, "CheckInDate")

    ' The checkout owner is looked up in the global user list; if the row's UserId is not found
    ' there, the status becomes NotCheckedOut even though the row says checked out.
    Dim boolIsCheckedOut As Boolean = SwDataRow.GetBooleanValue(dr, "IsCheckedOut")
    If boolIsCheckedOut Then
      CheckoutComputerName = SwDataRow.GetStringValue(dr, "ComputerName")
      Dim intUserId = SwDataRow.GetIntegerValue(dr, "UserId")
      Dim userOwner = VeltaLiaGlobals.Current.UserList.FindByUserId(intUserId)
      If Not userOwner Is Nothing Then
        CheckoutDate = SwDataRow.GetDateValue(dr, "CheckOutDate")
        CheckoutUserName = userOwner.FirstName.Value & " " & userOwner.LastName.Value
        CheckoutUserId = intUserId

        Dim usercurrentuser = Global.Aldenor.Qt.VeltaLiaGlobals.Current.CurrentUser
        ' CheckedOutMe needs both the same user and the same computer name; the same user on
        ' another computer gets CheckedOutOther.
        If userOwner.UserId.Value = usercurrentuser.UserId.Value AndAlso
            CheckoutComputerName = My.Computer.Name Then
          CheckoutStatus = VeltaLiaProjectCheckoutStatus.CheckedOutMe
        Else
          CheckoutStatus = VeltaLiaProjectCheckoutStatus.CheckedOutOther
        End If
      Else
        CheckoutStatus = VeltaLiaProjectCheckoutStatus.NotCheckedOut
      End If
    Else
      CheckoutStatus = VeltaLiaProjectCheckoutStatus.NotCheckedOut
      CheckoutUserName = String.Empty
      CheckoutUserId = 0
      CheckoutDate = SwDate.EmptyDate()
    End If

    ' A local copy with a matching ID turns this into a LocalAndServer project that shares that
    ' copy's folder; with no match it stays ServerOnly.
    Dim projectLocal = listServerLocalProjects.FindProjectById(ProjectID)
    If Not projectLocal Is Nothing Then
      ProjectLocale = VeltaLiaProjectLocale.LocalAndServer
      FileManager.SetProjectRoot(projectLocal.FileManager.ProjectRoot)
      ' The server's checkout view is written into the local ini, and only when this machine holds
      ' the checkout are the local ini values reloaded over the server row's values.
      SaveCheckoutInfoToIniFile()
      If CheckoutStatus = VeltaLiaProjectCheckoutStatus.CheckedOutMe Then
        LoadProjectIniData()
      End If
    Else
      ProjectLocale = VeltaLiaProjectLocale.ServerOnly
    End If

    ' Parent rows whose ParentProjectId has no local project are skipped, so ParentProjects can be
    ' shorter than drParentProjects.
    If Not drParentProjects Is Nothing Then
      ParentProjects = New VeltaLiaProjectList
      For Each drParent In drParentProjects
        Dim parentProject = listServerLocalProjects.FindProjectById(SwDataRow.GetIntegerValue(drParent, "ParentProjectId"))
        If parentProject Is Nothing Then
        Else
          ParentProjects.Add(parentProject)
        End If
      Next
    End If

  End Sub

  ''' <summary>
  ''' Used when no server row is available: the project is treated as LocalAndServer and its
  ''' checkout state comes from the last values saved to the ini.
  ''' </summary>
  Public Sub InitializeServerAsLocal()
    ProjectLocale = VeltaLiaProjectLocale.LocalAndServer
    LoadCheckoutInfoFromIniFile()

  End Sub
  ''' <summary>
  ''' Persists checkout state to the CheckoutInfo section so InitializeServerAsLocal can restore it;
  ''' the user ID is not saved.
  ''' </summary>
  Public Sub SaveCheckoutInfoToIniFile()
    Me.IniFile.WriteEntry("CheckoutInfo", "CheckoutStatus", Me.CheckoutStatus.ToString())
    Me.IniFile.WriteEntry("CheckoutInfo", "CheckoutUserName", Me.CheckoutUserName)
    Me.IniFile.WriteEntry("CheckoutInfo", "CheckoutDate", Me.CheckoutDate.ToString())
    Me.IniFile.WriteEntry("CheckoutInfo", "CheckoutComputerName", Me.CheckoutComputerName.ToString())
  End Sub

  ''' <summary>
  ''' An unreadable status falls back to Unknown, which for a CustomerSite shows the default icon
  ''' and makes IsReadOnly return True.
  ''' </summary>
  Public Sub LoadCheckoutInfoFromIniFile()
    Me.CheckoutStatus = SwEnum.Parse(Of VeltaLiaProjectCheckoutStatus)(Me.IniFile.ReadEntry("CheckoutInfo", "CheckoutStatus"), VeltaLiaProjectCheckoutStatus.Unknown)
    Me.CheckoutUserName = Me.IniFile.ReadEntry("CheckoutInfo", "CheckoutUserName")
    Me.CheckoutDate = Me.IniFile.ReadDate("CheckoutInfo", "CheckoutDate")
    Me.CheckoutComputerName = Me.IniFile.ReadEntry("CheckoutInfo", "CheckoutComputerName")
  End Sub

  ''' <summary>
  ''' Loads the graph if needed, then makes this the global current project and starts auto-save; on
  ''' a load error neither of those happens.
  ''' </summary>
  Public Function OpenLocalProject() As String
    Dim strError As String = String.Empty
    strError = EnsureGraphIsLoaded()
    If strError <> String.Empty Then
      Return strError
    End If
    VeltaLiaGlobals.Current.CurrentProject = Me
    AutoSaveStart()
    Return String.Empty

  End Function
  ''' <summary>
  ''' True when the server has a check-in newer than the last .ssp download recorded in the ini;
  ''' each call may query the database through ServerLastCheckInDate.
  ''' </summary>
  Public Function SspNeedsDownload() As Boolean
    Return LastDownloadedSspST < Me.ServerLastCheckInDate
  End Function

  ''' <summary>
  ''' Brings the server's .ssp into the local folder, backing up the existing file first, then
  ''' reloads or loads it into memory.
  ''' </summary>
  Public Function DownloadSspFromServer() As String
    Dim strError As String = String.Empty
    Dim dataTransfer As VeltaLiaNetworkDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer()

    ' A ServerOnly project first gets a local folder, so the download has somewhere to land.
    If ProjectLocale = VeltaLiaProjectLocale.ServerOnly Then
      FileManager.CreateLocalProjectFolder(GetProjectFolderName(True), False)
    End If
    Dim boolDownloaded As Boolean = False
    ' The holder of the checkout keeps the local file, because it may carry unsent edits; everyone
    ' else, or a holder with no local file, downloads.
    If CheckoutStatus <> VeltaLiaProjectCheckoutStatus.CheckedOutMe Or Not SwFile.FileExists(GetSspFileFullPath()) Then
      BackupSsp() 'Backup the project
      ' The backup must succeed before the download is allowed to overwrite the local .ssp.
      If mvarBackupError <> String.Empty Then Return "Unable to back up the project:  " & mvarBackupError
      strError = dataTransfer.DownloadSspFile(Me)
      If strError <> String.Empty Then
        Return strError
      End If
      boolDownloaded = True
    End If
    ' After any successful download, or when the holder keeps its file, the project counts as
    ' existing both locally and on the server, and the ini records that.
    ProjectLocale = VeltaLiaProjectLocale.LocalAndServer
    SaveProjectIniData()
    If ProjectGraph.IsGraphLoaded Then
      ' Only a real download sets the skip flag; the Finally block clears it even if ReloadProject
      ' throws, so later saves are not suppressed.
      mvarSkipGraphSave = boolDownloaded
      Try
        strError = ReloadProject()
      Finally
        mvarSkipGraphSave = False
      End Try
    Else
      strError = LoadSspFile()
    End If
    If strError <> String.Empty Then
      Return "Unable to open the project:  " & strError
    Else
      Return String.Empty
    End If

  End Function
  ''' <summary>
  ''' Backs up the project's own .ssp into its project root folder.
  ''' </summary>
  Private Sub BackupSsp()
    BackupSsp(GetSspFileFullPath(), FileManager.GetProjectRoot(False, True))
  End Sub
  ''' <summary>
  ''' Keeps up to five rotating zip backups in the folder, Project1.zip being the newest; it stores
  ''' any error in mvarBackupError instead of returning it.
  ''' </summary>
  Public Sub BackupSsp(ByVal strSspFileFP As String, ByVal strProjectFolderFP As String)
    Dim strError As String = String.Empty
    Dim strBackupFile As String
    mvarBackupError = String.Empty
    ' With no .ssp there is nothing to back up, and mvarBackupError stays empty, so the caller
    ' goes ahead.
    If Not SwFile.FileExists(strSspFileFP) Then 'THIS OCCURES FOR OLD SERVER ONLY PROJECTS
      Exit Sub
    End If
    strProjectFolderFP = SwFile.FileSpecWithTrailingSlash(strProjectFolderFP)

    ' Rotation runs from the highest index down, so each file is copied before it is overwritten.
    ' With Project1 to Project3 present, Project3 goes to Project4, Project2 to Project3 and
    ' Project1 to Project2; an existing Project5 is overwritten by Project4.
    Dim intBackupIndex As Integer = 4
    Dim strNewBackupFile As String

    Do
      strBackupFile = strProjectFolderFP & "Project" & intBackupIndex & ".zip"
      If SwFile.FileExists(strBackupFile) Then
        strNewBackupFile = strProjectFolderFP & "Project" & (intBackupIndex + 1) & ".zip"
        SwFile.FileCopy(strBackupFile, strNewBackupFile, True)
      End If
      intBackupIndex -= 1
    Loop While intBackupIndex >= 1

    '-- Create the Zip File --'
    strBackupFile = strProjectFolderFP & "Project" & 1 & ".zip"
    ' The old Project1.zip was already copied to Project2.zip, so the new backup can take its
    ' name.
    Dim zip As New SwZipFile

    ' The file is added only if the zip was created; Close runs either way, and the first error
    ' reached becomes mvarBackupError.
    strError = zip.ZipCreate(strBackupFile)
    If strError = String.Empty Then strError = zip.ZipAddFile(strSspFileFP)

    zip.Close()
    mvarBackupError = strError
  End Sub

  ''' <summary>
  ''' Saves locally, then sends the .ssp to the server and re-saves the ini; ServerOnly projects are
  ''' refused because they have no local file.
  ''' </summary>
  Public Function UploadSspToServer() As String
    Dim strError As String = String.Empty
    Dim dataTransfer As VeltaLiaNetworkDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer()
    If ProjectLocale = VeltaLiaProjectLocale.ServerOnly Then
      strError = "This project only exists on the server.  It cannot be uploaded"
      Return strError
    End If
    ' The local save runs even when no upload follows, so local edits are on disk in every case.
    strError = SaveProjectToLocalFolder()
    If strError <> String.Empty Then Return strError
    ' Without the checkout, the method returns the empty string after the local save, so callers
    ' see success although nothing was sent.
    If CheckoutStatus <> VeltaLiaProjectCheckoutStatus.CheckedOutMe Then Return strError
    '--------------
    strError = dataTransfer.UploadExistingSsp(GetSspFileFullPath(), ProjectID)


    ' The ini is re-saved only after a successful upload.
    If strError <> String.Empty Then Return strError
    '--------------
    SaveProjectIniData()
    Return strError

  End Function
  ''' <summary>
  ''' Writes the graph to the .ssp only when it is loaded and the skip flag is off; the ini is saved
  ''' in every case that gets past the .ssp write.
  ''' </summary>
  Public Function SaveProjectToLocalFolder(Optional ByVal listQtnidExpanded As List(Of Integer) = Nothing) As String
    Dim strError As String = String.Empty
    If ProjectGraph.IsGraphLoaded AndAlso Not mvarSkipGraphSave Then
      strError = SaveSspFile(GetSspFileFullPath())
      If strError <> String.Empty Then
        Return strError
      End If
    End If
    SaveProjectIniData()
    Return strError

  End Function
  ''' <summary>
  ''' Auto-save stops first, so the timer can't write the .ssp while it is being closed.
  ''' </summary>
  Public Sub CloseProject()
    AutoSaveStop()
    ' A ServerOnly project has no local folder, so nothing is saved and the graph is not closed.
    If ProjectLocale = VeltaLiaProjectLocale.ServerOnly Then
      Exit Sub
    End If
    Call SaveProjectToLocalFolder()
    ProjectGraph.CloseGraph()
    ' Run after the graph is closed and saved, so a name change can be applied to the folder on
    ' disk.
    FileManager.CheckForRenamedProject(GetProjectFolderName)
    ' Forces the cached folder size in the ini to be recalculated; any error from it is ignored
    ' here.
    TotalLocalFileSize(True, True, String.Empty)

    IniFile = Nothing

  End Sub
  ''' <summary>
  ''' Saves, closes, refreshes the server data, then loads the .ssp again; any failed step returns
  ''' at once and leaves auto-save off and ProjectReloaded unraised.
  ''' </summary>
  Public Function ReloadProject() As String
    Dim strError As String = String.Empty
    RaiseEvent ProjectReloading(Me, New EventArgs)
    strError = SaveProjectToLocalFolder()
    If strError <> String.Empty Then
      Return strError

    End If
    ' CloseProject saves again; while DownloadSspFromServer has set the skip flag, both saves
    ' leave the downloaded .ssp untouched.
    CloseProject()

    strError = VeltaLiaProjectManager.RefreshServerProject(Me)
    If strError <> String.Empty Then
      Return strError
    End If
    strError = LoadSspFile(GetSspFileFullPath)
    If strError <> String.Empty Then
      Return strError
    End If
    AutoSaveStart()
    RaiseEvent ProjectReloaded(Me, New EventArgs)
    Return String.Empty

  End Function
  ''' <summary>
  ''' Loads the .ssp only when the graph isn't in memory yet, so repeated calls are cheap.
  ''' </summary>
  Public Function EnsureGraphIsLoaded() As String
    Dim strError As String = String.Empty

    If Not ProjectGraph.IsGraphLoaded Then
      strError = LoadSspFile(GetSspFileFullPath)
      If strError <> String.Empty Then
        Return strError
      End If

    End If
    Return strError

  End Function

  ''' <summary>
  ''' Gives a path to this project's folder through a mapped location. It uses the configured mapped
  ''' path when that differs from the real one, and otherwise maps a free drive letter onto the
  ''' local project path.
  ''' </summary>
  Private Function GetMappedFolderRoot(ByRef strDriveLetter As String, ByRef strError As String) As String
    Dim strMappedFolderRoot As String = String.Empty
    Dim strFolderName As String = SwFile.FileSpecFileName(GetProjectFolderName(False))
    ' In this branch strDriveLetter stays untouched, so callers have no drive to remove.
    If VeltaLiaGlobals.Current.LocalProjectPath <> VeltaLiaGlobals.Current.MappedLocalProjectPath Then
      strMappedFolderRoot = VeltaLiaGlobals.Current.MappedLocalProjectPath & strFolderName
    Else

      ' Once a letter is returned it is passed back even if later steps fail, so callers must
      ' remove the substitute drive in every case.
      strDriveLetter = SwDriveMappings.FindLastAvailableDriveLetter()
      If strDriveLetter = String.Empty Then
        strError = "No drive mappings available"
      Else
        SwDriveMappings.AddSubstDrive(strDriveLetter, VeltaLiaGlobals.Current.LocalProjectPath, strError)
        If strError <> String.Empty Then
          Return strMappedFolderRoot
        End If
        ' For example, with letter Z and folder "Plant {57}" the result is "Z:\Plant {57}".
        strMappedFolderRoot = strDriveLetter & ":\" & strFolderName
        If Not SwDirectory.DirectoryExists(strMappedFolderRoot) Then
          strError = "The directory to delete does not exist: " & strMappedFolderRoot
        End If
      End If
    End If
    Return strMappedFolderRoot
  End Function
  ''' <summary>
  ''' Cleanup needs a server copy to fall back on, a known cached size above 1, and no local
  ''' checkout; the size is not calculated here, so a never-measured folder (-1) or a missing ini
  ''' (-2) never qualifies.
  ''' </summary>
  Public Function CanCleanupLocalProjectFolder() As Boolean
    If ProjectLocale <> VeltaLiaProjectLocale.LocalOnly AndAlso
        (TotalLocalFileSize(False, False, String.Empty) > 1 AndAlso
      CheckoutStatus <> VeltaLiaProjectCheckoutStatus.CheckedOutMe) Then
      Return True
    Else
      Return False
    End If

  End Function
  ''' <summary>
  ''' Deletes the local project folder through the mapped path and asks the user to close locked
  ''' files between retries; any drive mapped for this is removed at the end.
  ''' </summary>
  Public Function DeleteLocalProjectFolder() As String
    Dim strError As String = String.Empty
    Dim strDriveLetterOut As String = String.Empty

    Dim strFolder As String = GetMappedFolderRoot(strDriveLetterOut, strError)
    If strError = String.Empty Then
      If SwDirectory.DirectoryExists(strFolder) Then
        strError = SwDirectory.DirectoryDelete(strFolder, True)
        ' Retries only while the error names a file in use; any other error ends the loop and is
        ' returned.
        Do While strError <> String.Empty
          Dim strSearch As String = "The process cannot access the file"
          If strError.Contains(strSearch) Then
            ' The file name is cut from the error text after the search phrase, from the first to
            ' the last single quote, quotes included. For example, "... file 'C:\a.dwg' because
            ' ..." gives "'C:\a.dwg'".
            Dim strAfterSearch As String = strError.Substring(strError.IndexOf(strSearch) + strSearch.Length)
            Dim intFirstQuote As Integer = strAfterSearch.IndexOf("'"c)
            Dim intLastQuote As Integer = strAfterSearch.LastIndexOf("'"c)
            Dim strOpenFile As String = strAfterSearch.Substring(intFirstQuote, intLastQuote - (intFirstQuote - 1))
            If VeltaLiaMessageBox.ShowConfirmMessage("The file " & strOpenFile & " is in use and cannot be deleted. Close the file to continue.", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
              ' Cancel clears the error, so the caller gets success although the folder may still
              ' exist.
              strError = String.Empty
              Exit Do
            Else
              strError = SwDirectory.DirectoryDelete(strFolder, True)
            End If
          Else
            Exit Do
          End If
        Loop
      End If
    End If
    ' Runs on every path, because GetMappedFolderRoot may have mapped a drive even when it
    ' reported an error.
    If strDriveLetterOut <> String.Empty Then
      SwDriveMappings.RemoveSubstDrive(strDriveLetterOut, String.Empty)
    End If
    Return strError
  End Function


  ''' <summary>
  ''' Refuses a checkout held by someone else or one tried while offline, and fills strReason with a
  ''' message for the user.
  ''' </summary>
  Public Function CanCheckout(ByRef strReason As String) As Boolean

    If CheckoutStatus = VeltaLiaProjectCheckoutStatus.CheckedOutOther Then
      strReason = "The project is currently Checked Out to " & CheckoutUserName.ToUpper & " on " & CheckoutComputerName & "."
      Return False
    End If
    If Not VeltaLiaGlobals.Current.NetworkAvailable() Then
      strReason = "Aldenor Studio is currently operating in disconnected mode and does not allow project Check Outs."
      Return False
    End If
    Return True

  End Function
  ''' <summary>
  ''' Downloads first if the server copy is newer, then asks the server to record the checkout for
  ''' this user and machine.
  ''' </summary>
  Public Function CheckOutProject() As String
    Dim strError As String = String.Empty
    Dim dataTransfer As VeltaLiaNetworkDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer()

    '-- Get the Folder Name from server
    Dim strMyProjectFolder As String = VeltaLiaServerSynch.GetProjectFolder(Me.ProjectID, strError)
    If strError <> String.Empty Then
      Return strError
    End If

    strMyProjectFolder = SwFile.FileSpecWithTrailingSlash(strMyProjectFolder) & "_~Project.ssp"

    ' Downloading before checkout matters: once the status becomes CheckedOutMe,
    ' DownloadSspFromServer would keep the stale local file.
    If SspNeedsDownload() Then
      strError = DownloadSspFromServer()
      If strError <> String.Empty Then Return strError
    End If

    Dim strMachine As String = My.Computer.Name
    ' The status fields here are not set locally; the following refresh from the server is what
    ' brings them up to date.
    strError = dataTransfer.CheckOutProject(Me, VeltaLiaGlobals.Current.CurrentUser.UserId.Value, strMachine)
    If strError <> String.Empty Then
      Return strError
    End If

    ' This refresh runs only when no newer .ssp is waiting, and the root node is redrawn only when
    ' a graph is in memory.
    If Not SspNeedsDownload() Then 'The ServerLastCheckInDate potenially needs to be refreshed
      strError = VeltaLiaProjectManager.RefreshServerProject(Me)
      If strError <> String.Empty Then
        Return strError
      End If
      If ProjectGraph.IsGraphLoaded Then
        ProjectGraph.RootProject.Refresh()
      End If
    End If

    Return strError

  End Function
  ''' <summary>
  ''' The order matters: recycling is purged first, the upload needs the checkout still held, and
  ''' only after that is the server told about the check-in.
  ''' </summary>
  Public Function CheckInProject() As String
    Dim strError As String = String.Empty
    strError = VeltaLiaProjectManager.PurgeRecycling(Me)
    If strError <> String.Empty Then
      Return strError
    End If
    ' UploadSspToServer returns success without uploading when the project isn't CheckedOutMe, and
    ' the server call below still runs.
    strError = UploadSspToServer()
    If strError <> String.Empty Then Return strError
    '-- Inform the Server --'
    Dim dataTransfer As VeltaLiaNetworkDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer()
    strError = dataTransfer.CheckInProject(Me, VeltaLiaGlobals.Current.CurrentUser.UserId.Value)
    If strError <> String.Empty Then Return strError
    Return strError

  End Function
  ''' <summary>
  ''' Tells the server first; only on success is local checkout state cleared.
  ''' </summary>
  Public Function UndoCheckout() As String
    Dim strError As String = String.Empty

    Dim dataTransfer As VeltaLiaNetworkDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer()

    '-- Inform the Server --'
    strError = dataTransfer.UndoCheckout(Me, VeltaLiaGlobals.Current.CurrentUser.UserId.Value)
    If strError <> String.Empty Then Return strError

    ' With the status no longer CheckedOutMe, the download below always replaces the local .ssp
    ' (after a backup), which throws away local edits.
    CheckoutStatus = VeltaLiaProjectCheckoutStatus.NotCheckedOut
    CheckoutUserId = 0
    CheckoutUserName = String.Empty

    strError = DownloadSspFromServer()
    If strError <> String.Empty Then Return strError
    Return strError

  End Function
  ''' <summary>
  ''' Downloads the current server copy before taking over the checkout on the server; local
  ''' checkout fields are not changed here.
  ''' </summary>
  Public Function OverrideCheckout() As String
    Dim strError As String = String.Empty
    Dim dataTransfer As VeltaLiaNetworkDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer()
    strError = DownloadSspFromServer()
    If strError <> String.Empty Then Return strError


    '-- Inform the Server --'
    strError = dataTransfer.OverrideCheckout(Me, VeltaLiaGlobals.Current.CurrentUser.UserId.Value)
    If strError <> String.Empty Then Return strError
    Return strError
  End Function
  ''' <summary>
  ''' Thin wrappers over the project ini; they need a project root, because IniFile is Nothing
  ''' without one.
  ''' </summary>
  Public Sub WriteIniEntry(ByVal strSection As String, ByVal strEntry As String, ByVal strValue As String)
    IniFile.WriteEntry(strSection, strEntry, strValue)


  End Sub
  Public Function ReadIniEntry(ByVal strSection As String, ByVal strEntry As String, Optional ByVal strDefault As String = "") As String
    Return IniFile.ReadEntry(strSection, strEntry, strDefault)
  End Function

  ''' <summary>
  ''' Full path of the .ssp inside the current project root, as given by the file manager.
  ''' </summary>
  Public Function GetSspFileFullPath() As String
    Return GetManagedFilePath(GetSspFileName())
  End Function
  Public Function GetSspFileName() As String
    Return ManagedFileNames.ProjectFileName
  End Function

  ''' <summary>
  ''' Writes the current in-memory state to the .ssp path or the given path; the returned string is
  ''' the save error, if any.
  ''' </summary>
  Public Function SaveSspFile(Optional ByVal strSspFileNameFullPath As String = "") As String
    Dim strError As String = String.Empty
    If strSspFileNameFullPath = String.Empty Then
      strSspFileNameFullPath = GetSspFileFullPath()
    End If

    Dim xmlDoc As XmlDocument
    xmlDoc = ToSspXmlDocument()

    strError = SwXml.Save(xmlDoc, strSspFileNameFullPath)
    Return strError
  End Function

  ''' <summary>
  ''' Builds the whole XML tree in memory; only SaveSspFile writes it to disk.
  ''' </summary>
  Private Function ToSspXmlDocument() As XmlDocument

    Dim xmlDocParent As New XmlDocument

    Dim xmlChild As XmlElement
    Dim xmlNode As XmlElement

    ' File layout: AldenorStudioData (FileType, Version) contains Project (ID), which holds
    ' ProjectProperties, then the graph, then the task sets.
    xmlChild = xmlDocParent.CreateElement("AldenorStudioData")
    SwXml.SetAttributeValue(xmlChild, "FileType", "Project", True)
    ' The Version attribute is what ParseSspXmlDocument reads to decide whether a loaded file
    ' needs converting.
    SwXml.SetAttributeValue(xmlChild, "Version", SspFileVersionNumber.ToString, True)

    '-- Project --'
    xmlNode = SwXml.CreateChildElementNode(xmlChild, "Project")
    SwXml.SetAttributeValue(xmlNode, "ID", ProjectID.ToString, True)

    '-- Project Properties --'
    Dim xmlProps As XmlElement = SwXml.CreateChildElementNode(xmlNode, "ProjectProperties")
    SwXml.SetChildNodeText(xmlProps, "ProjectName", ProjectName, True)
    SwXml.SetChildNodeText(xmlProps, "ProjectManager", ProjectManager, True)
    SwXml.SetChildNodeText(xmlProps, "CustomerName", CustomerName, True)
    SwXml.SetChildNodeText(xmlProps, "JobNumber", JobNumber, True)
    SwXml.SetChildNodeText(xmlProps, "QuoteNumber", QuoteNumber, True)
    SwXml.SetChildNodeText(xmlProps, "ProjectType", ProjectType.ToString(), True)

    '-- Project Graph --'
    ProjectGraph.SaveToXml(xmlNode)

    ' The root is attached before the task sets are added, but the order inside Project is kept,
    ' because both writers append under the same Project element.
    xmlDocParent.AppendChild(xmlChild)

    '-- Task Set Manager --'
    TaskSetManager.SaveToXml(xmlNode)

    Return xmlDocParent

  End Function

  ''' <summary>
  ''' Reads the XML and fills the project from it; a read failure gets the "Unable to Load Project"
  ''' prefix, while parse errors come back as ParseSspXmlDocument words them.
  ''' </summary>
  Public Function LoadSspFile(Optional ByVal strSspFileNameFullPath As String = "") As String
    Dim strError As String = String.Empty

    If strSspFileNameFullPath = String.Empty Then
      strSspFileNameFullPath = GetSspFileFullPath()
    End If

    Dim xmlDoc As XmlDocument


    xmlDoc = SwXml.Load(strSspFileNameFullPath, strError)
    If xmlDoc Is Nothing Then
      strError = "Unable to Load Project: " & strError
    Else
      strError = ParseSspXmlDocument(xmlDoc)
    End If
    Return strError
  End Function

  ''' <summary>
  ''' Converts old formats up to the current version in memory, then loads properties, graph and
  ''' task sets from the Project element.
  ''' </summary>
  Private Function ParseSspXmlDocument(ByVal xmlDoc As XmlDocument) As String

    Dim strError As String = String.Empty
    ' Each return path below sets this back to False, so a failed load does not leave the project
    ' marked as initializing.
    IsInitializing = True

    Dim xmlAldenorStudioData As XmlElement = DirectCast(xmlDoc.SelectSingleNode("//AldenorStudioData"), XmlElement)
    Dim intVersion As Integer = SwXml.GetAttributeInteger(xmlAldenorStudioData, "Version")
    '-- Convert the file if necessary --'
    If intVersion < 2 Then
      ' Conversion changes only the in-memory document; the file on disk keeps its old version
      ' until the next save.
      strError = ConvertSspFile(xmlDoc, intVersion)
      If strError <> String.Empty Then
        IsInitializing = False
        Return "Unable to load project: " & strError
      End If

    End If

    '-- Project --'
    Dim xmlProject As XmlElement = DirectCast(xmlDoc.SelectSingleNode("//Project"), XmlElement)

    ' A missing Project element is an error, but the flag is still cleared and the graph stays
    ' unloaded.
    If xmlProject Is Nothing Then
      strError = "Unable to load project: Cannot find <Project> node"
    Else


      '-- Project Properties --'
      Dim xmlProjectProperties = SwXml.FindChildElementByName(xmlProject, "ProjectProperties")
      ' A missing ProjectProperties element keeps all current values; missing single fields keep
      ' theirs too, except ProjectType, which passes CustomerSite as its fallback.
      If Not xmlProjectProperties Is Nothing Then
        ProjectName = SwXml.GetChildNodeTextAsString(xmlProjectProperties, "ProjectName", ProjectName)
        ProjectManager = SwXml.GetChildNodeTextAsString(xmlProjectProperties, "ProjectManager", ProjectManager)
        CustomerName = SwXml.GetChildNodeTextAsString(xmlProjectProperties, "CustomerName", CustomerName)
        JobNumber = SwXml.GetChildNodeTextAsString(xmlProjectProperties, "JobNumber", JobNumber)
        QuoteNumber = SwXml.GetChildNodeTextAsString(xmlProjectProperties, "QuoteNumber", QuoteNumber)
        ProjectType = SwEnum.Parse(Of VeltaLiaProjectType)(SwXml.GetChildNodeTextAsString(xmlProjectProperties, "ProjectType"), VeltaLiaProjectType.CustomerSite)


      End If
      '-- Project Graph --'
      Dim xmlProjectGraph As XmlElement = DirectCast(xmlProject.SelectSingleNode("ProjectGraph"), XmlElement)
      ' Without a ProjectGraph element the graph is not marked loaded and no event is raised, but
      ' task sets are still read.
      If Not xmlProjectGraph Is Nothing Then
        strError = ProjectGraph.LoadFromXml(xmlProjectGraph)
        If strError <> String.Empty Then
          IsInitializing = False
          Return strError
        End If
        ' Marked loaded only after LoadFromXml succeeds; after that, saves write the graph and
        ' EnsureGraphIsLoaded won't reload it.
        ProjectGraph.IsGraphLoaded = True
        RaiseEvent ProjectGraphLoaded(Me, New EventArgs)
      End If
      '-- Task Set Manager --'
      TaskSetManager.LoadFromXml(xmlProject)

    End If
    IsInitializing = False
    Return strError

  End Function
  ''' <summary>
  ''' Steps the document up one version at a time until it reaches SspFileVersionNumber, and stops
  ''' at the first error.
  ''' </summary>
  Private Function ConvertSspFile(ByVal xmlDoc As XmlDocument, ByVal intVersion As Integer) As String
    Dim strError = String.Empty
    ' For a version 1 file, one pass converts it to 2 and the loop ends; version 0 or below hits
    ' Case Else and returns "Unknown Version Number".
    Do While intVersion < SspFileVersionNumber
      Select Case intVersion
        Case 1
          strError = ConvertSspToVersion2(xmlDoc)
        Case Else
          strError = "Unknown Version Number"

      End Select
      If strError <> String.Empty Then
        Exit Do

      End If
      intVersion += 1
    Loop
    Return strError
  End Function

  ''' <summary>
  ''' Makes three in-place edits to the graph XML; all are attribute writes, and this method always
  ''' returns an empty error.
  ''' </summary>
  Private Function ConvertSspToVersion2(ByVal xmlDoc As XmlDocument) As String
    '-- Change StencilMasterName="SystemContainer"  to StencilMasterName="Folder" --'
    Dim strError As String = String.Empty
    Dim strSearch As String = "//ProjectGraph/Nodes/Node[@StencilMasterName=""SystemContainer""] "
    Dim xmlList As XmlNodeList = xmlDoc.SelectNodes(strSearch)

    ' This pass must run first: old SystemContainer nodes become Folder, so the next query also
    ' finds former containers named Jobs.
    For Each xmlNode As XmlElement In xmlList
      SwXml.SetAttributeValue(xmlNode, "StencilMasterName", "Folder", False)
    Next

    '-- Change Folder=Jobs to job stencil master name --'
    strSearch = "//ProjectGraph/Nodes/Node[@StencilMasterName=""Folder"" and Properties/Name=""Jobs""]"
    ' For each Folder named Jobs, every node it links to as Parent is re-typed as Job; nodes lower
    ' down are not changed.
    Dim ilistJobFolder As XmlNodeList = xmlDoc.SelectNodes(strSearch)
    For Each xmlJobFolderNode As XmlElement In ilistJobFolder
      Dim intFolderJobsQTNID = SwXml.GetAttributeInteger(xmlJobFolderNode, "QTNID")

      ' Children are found through the Links list by the folder's QTNID, and each child's text is
      ' then used to look up its Node element by QTNID.
      strSearch = "//ProjectGraph/Links/Link[Parent=" & intFolderJobsQTNID & "]/Child"
      Dim ilistAllJobs As XmlNodeList = xmlDoc.SelectNodes(strSearch)

      For Each xmlJobNode As XmlElement In ilistAllJobs
        strSearch = "//ProjectGraph/Nodes/Node[@QTNID=" & xmlJobNode.InnerText & "]"
        Dim xmlNode As XmlElement = DirectCast(xmlDoc.SelectSingleNode(strSearch), XmlElement)
        If Not xmlNode Is Nothing Then
          SwXml.SetAttributeValue(xmlNode, "StencilMasterName", "Job", False)
        End If
      Next
    Next
    ' The node with QTNID 2 becomes the NetworkRoot.
    strSearch = "//ProjectGraph/Nodes/Node[@QTNID=2]"
    Dim rootnode = DirectCast(xmlDoc.SelectSingleNode(strSearch), XmlElement)
    SwXml.SetAttributeValue(rootnode, "StencilMasterName", "NetworkRoot", False)
    Return strError
  End Function
  Public Function LoadFromDataRow(ByVal drProject As DataRow) As String
    Return String.Empty
  End Function
  ''' <summary>
  ''' The timer is created once, with the interval read from globals in seconds (for example 300
  ''' gives 300000 ms); later calls just restart it.
  ''' </summary>
  Public Sub AutoSaveStart()
    If mvarTimerAutoSave Is Nothing Then
      mvarTimerAutoSave = New Timer
      AddHandler mvarTimerAutoSave.Tick, AddressOf TimerAutoSave_Tick
      mvarTimerAutoSave.Interval = VeltaLiaGlobals.Current.AutoSaveInterval * 1000
    End If
    mvarTimerAutoSave.Start()
  End Sub
  ''' <summary>
  ''' Disposes the timer, so the next AutoSaveStart builds a new one and picks up any changed
  ''' interval.
  ''' </summary>
  Public Sub AutoSaveStop()
    If mvarTimerAutoSave Is Nothing Then
      Exit Sub
    End If
    mvarTimerAutoSave.Stop()
    mvarTimerAutoSave.Dispose()
    mvarTimerAutoSave = Nothing
    'Don't need to remove handler if you're disposing, since that's going to go away anyway
  End Sub
  ''' <summary>
  ''' Stops during the save and restarts afterwards, so the interval is counted from the end of each
  ''' save.
  ''' </summary>
  Private Sub TimerAutoSave_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
    mvarTimerAutoSave.Stop()
    Dim strError As String = SaveSspFile()
    mvarTimerAutoSave.Start()

  End Sub

  ''' <summary>
  ''' Needs both the ini and the .ssp in the folder; a folder with only one of them is not a
  ''' project.
  ''' </summary>
  Public Shared Function IsProjectFolder(ByVal strFolderPath As String) As Boolean
    strFolderPath = SwFile.FileSpecWithTrailingSlash(strFolderPath)

    If SwFile.FileExists(strFolderPath & ManagedFileNames.IniFileName) Then
      If SwFile.FileExists(strFolderPath & ManagedFileNames.ProjectFileName) Then
        Return True
      End If

    End If
    Return False


  End Function
  ''' <summary>
  ''' All managed files are resolved against the file manager's current project root.
  ''' </summary>
  Private Function GetManagedFilePath(ByVal strManagedFileName As String) As String
    Return FileManager.GetProjectManagedFilePath(strManagedFileName)
  End Function
  ''' <summary>
  ''' Builds the folder name from the project name; for example "Plant A.2's" with ID 57 on a
  ''' server-backed project gives "Plant A 2 s {57}" plus a trailing separator.
  ''' </summary>
  Public Function GetProjectFolderName(Optional ByVal boolWithTrailingSlash As Boolean = True) As String
    Dim strProjectFolderName As String = ProjectName
    ' Dots and single quotes become spaces, so the name works safely as a folder name.
    strProjectFolderName = strProjectFolderName.Replace(".", " ").Replace("'", " ")
    ' Every locale except LocalOnly gets the server ID in braces, so two server projects with the
    ' same name still get different folders.
    If Not ProjectLocale = VeltaLiaProjectLocale.LocalOnly Then
      strProjectFolderName = strProjectFolderName & " {" & ProjectID & "}"
    End If
    If boolWithTrailingSlash Then
      strProjectFolderName = SwFile.FileSpecWithTrailingSlash(strProjectFolderName)
    End If

    Return strProjectFolderName
  End Function

  ''' <summary>
  ''' Returns the size of the project folder in bytes, cached in the ini; -1 means never measured
  ''' and -2 means it can't be measured (no ini, no root, or a mapping failure).
  ''' </summary>
  Public Function TotalLocalFileSize(ByVal boolCalculateIfNeeded As Boolean, ByVal boolForceRecalculate As Boolean, ByRef strError As String) As Long

    Dim iniProject As SwIniFile = IniFile
    If iniProject Is Nothing Then
      Return -2
    End If
    ' A missing cache entry reads as -1, which triggers measuring only when boolCalculateIfNeeded
    ' is set.
    Dim longTotalFileSize As Long = iniProject.ReadLong("ProjectData", "TotalLocalFileSize", -1)
    If (boolForceRecalculate OrElse (longTotalFileSize = -1 AndAlso boolCalculateIfNeeded)) Then

      If FileManager.ProjectRoot = String.Empty Then
        Return -2
      End If

      Dim strDriveLetter As String = String.Empty
      ' The size is measured through the mapped folder path, and any drive mapped for it is
      ' removed on both the error and success paths.
      Dim strMappedFolderRoot = GetMappedFolderRoot(strDriveLetter, strError)
      If strError <> String.Empty Then
        If strDriveLetter <> String.Empty Then
          SwDriveMappings.RemoveSubstDrive(strDriveLetter, String.Empty)
        End If
        Return -2
      End If
      longTotalFileSize = SwDirectory.DirectoryGetTotalFileSize(strMappedFolderRoot, True)
      ' The new total is written back, so later calls with both flags False, such as
      ' CanCleanupLocalProjectFolder, can read it without scanning the disk.
      iniProject.WriteEntry("ProjectData", "TotalLocalFileSize", longTotalFileSize.ToString())
      If Not strDriveLetter = String.Empty Then
        SwDriveMappings.RemoveSubstDrive(strDriveLetter, String.Empty)

      End If
    End If

    Return longTotalFileSize

  End Function
End Class
End Namespace
