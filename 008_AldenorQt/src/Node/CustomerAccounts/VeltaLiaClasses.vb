Option Strict On
Option Explicit On

Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.CustomerAccounts
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Repositories
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Ds
Imports Aldenor.Ds.Node
Imports Aldenor.Ds.Tree
Imports System.Xml

Namespace Node.CustomerAccounts
''' <summary>
''' Account node whose fields are Dx value objects; each field name used here must match a
''' definition name in InitializePropertyDefinitions, because PopulateAutoGenerateTab looks fields
''' up through NodeProperties by that string.
''' </summary>
Public Class VeltaLiaCustomerAccountNode
    Inherits VeltaLiaNode

    ''' <summary>
    ''' Shared, so one definition list serves every account node; it is built on the first read of
    ''' NodePropertyDefinitions and reused afterwards.
    ''' </summary>
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList
    Private mvarCustomerAccountNumber As VeltaLiaDxInteger
    Private mvarCompanyName As VeltaLiaDxString
    Private mvarAccountStatus As VeltaLiaDxCustomerAccountStatus
    Private mvarAddress1 As VeltaLiaDxString
    Private mvarAddress2 As VeltaLiaDxString
    Private mvarCity As VeltaLiaDxString
    Private mvarState As VeltaLiaDxString
    Private mvarZip As VeltaLiaDxString
    Private mvarPhone As VeltaLiaDxString
    Private mvarFax As VeltaLiaDxString
    Private mvarCreditLimit As VeltaLiaDxInteger
    Private mvarNotes As VeltaLiaDxString
    Private mvarCreatedOn As VeltaLiaDxDate
    Private mvarStudioStartingPath As VeltaLiaDxString
    Private mvarStudioActive As VeltaLiaDxBoolean
    Private mvarSmioActive As VeltaLiaDxBoolean
    Private mvarSmioAllowChangePasswords As VeltaLiaDxBoolean
    Private mvarSmioHomeUrl As VeltaLiaDxString
    Private mvarLogoFileName As VeltaLiaDxString

    ''' <summary>
    ''' On the first call this creates the list and fills it through InitializePropertyDefinitions;
    ''' later calls return the same list. Changes to the definitions therefore take effect only when
    ''' the shared list is first built.
    ''' </summary>
    Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
        Get
            If mvarNodePropertyDefinitions Is Nothing Then
                mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList
                InitializePropertyDefinitions(mvarNodePropertyDefinitions)
            End If
            Return mvarNodePropertyDefinitions
        End Get
    End Property

    ''' <summary>
    ''' The base definitions are added before this type's own, so inherited entries come first in
    ''' the list. Labels and the trailing three arguments are all empty strings here.
    ''' </summary>
    Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
        MyBase.InitializePropertyDefinitions(listDefinitions)
        ' This entry has no Editable flag, unlike most fields, so the account number is shown and
        ' persisted but not marked editable; CreatedOn is treated the same way.
        listDefinitions.AddPropertyDefinition("CustomerAccountNumber", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField, "", "", "")
        listDefinitions.AddPropertyDefinition("CompanyName", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
        listDefinitions.AddPropertyDefinition("AccountStatus", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
        listDefinitions.AddPropertyDefinition("Address1", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
        listDefinitions.AddPropertyDefinition("Address2", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
        listDefinitions.AddPropertyDefinition("City", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
        listDefinitions.AddPropertyDefinition("State", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
        listDefinitions.AddPropertyDefinition("Zip", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
        listDefinitions.AddPropertyDefinition("Phone", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
        listDefinitions.AddPropertyDefinition("Fax", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
        listDefinitions.AddPropertyDefinition("CreditLimit", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
        listDefinitions.AddPropertyDefinition("Notes", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
        listDefinitions.AddPropertyDefinition("CreatedOn", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField, "", "", "")
        ' StudioActive and the Smio fields are defined as persisted database fields, but
        ' PopulateAutoGenerateTab does not add them, or LogoFileName, to the tab.
        listDefinitions.AddPropertyDefinition("StudioActive", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
        listDefinitions.AddPropertyDefinition("StudioStartingPath", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
        listDefinitions.AddPropertyDefinition("SmioActive", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
        listDefinitions.AddPropertyDefinition("SmioAllowChangePasswords", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
        listDefinitions.AddPropertyDefinition("SmioHomeUrl", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
        listDefinitions.AddPropertyDefinition("LogoFileName", "", VeltaLiaNodePropertyFlags.Visible Or VeltaLiaNodePropertyFlags.Persisted Or VeltaLiaNodePropertyFlags.DatabaseField Or VeltaLiaNodePropertyFlags.Editable, "", "", "")
    End Sub

    ''' <summary>
    ''' The base tab rows are added first. Each field then goes under the "Details" group in the
    ''' order listed, and the last one added is StudioStartingPath.
    ''' </summary>
    Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As VeltaLiaPropertyTabPageAutoGenerated)
        MyBase.PopulateAutoGenerateTab(tabAutoGenerate)
        tabAutoGenerate.AddProperty(Me.NodeProperties("CustomerAccountNumber"), "Details")
        tabAutoGenerate.AddProperty(Me.NodeProperties("CompanyName"), "Details")
        tabAutoGenerate.AddProperty(Me.NodeProperties("AccountStatus"), "Details")
        tabAutoGenerate.AddProperty(Me.NodeProperties("Address1"), "Details")
        tabAutoGenerate.AddProperty(Me.NodeProperties("Address2"), "Details")
        tabAutoGenerate.AddProperty(Me.NodeProperties("City"), "Details")
        tabAutoGenerate.AddProperty(Me.NodeProperties("State"), "Details")
        tabAutoGenerate.AddProperty(Me.NodeProperties("Zip"), "Details")
        tabAutoGenerate.AddProperty(Me.NodeProperties("Phone"), "Details")
        tabAutoGenerate.AddProperty(Me.NodeProperties("Fax"), "Details")
        tabAutoGenerate.AddProperty(Me.NodeProperties("CreditLimit"), "Details")
        tabAutoGenerate.AddProperty(Me.NodeProperties("Notes"), "Details")
        tabAutoGenerate.AddProperty(Me.NodeProperties("CreatedOn"), "Details")
        tabAutoGenerate.AddProperty(Me.NodeProperties("StudioStartingPath"), "Details")
    End Sub

#Region " Custom Properties "
    ''' <summary>CustomerAccountNumber property.</summary>
    Public ReadOnly Property CustomerAccountNumber() As VeltaLiaDxInteger
        Get
            ' Each getter in this region creates its value object on first access and then keeps
            ' returning that same instance, so callers never see Nothing and any value set on it
            ' stays on the node.
            If mvarCustomerAccountNumber Is Nothing Then
                mvarCustomerAccountNumber = New VeltaLiaDxInteger
            End If
            Return mvarCustomerAccountNumber
        End Get
    End Property

    ''' <summary>CompanyName property.</summary>
    Public ReadOnly Property CompanyName() As VeltaLiaDxString
        Get
            If mvarCompanyName Is Nothing Then
                mvarCompanyName = New VeltaLiaDxString
            End If
            Return mvarCompanyName
        End Get
    End Property

    ''' <summary>AccountStatus property.</summary>
    Public ReadOnly Property AccountStatus() As VeltaLiaDxCustomerAccountStatus
        Get
            If mvarAccountStatus Is Nothing Then
                mvarAccountStatus = New VeltaLiaDxCustomerAccountStatus
            End If
            Return mvarAccountStatus
        End Get
    End Property

    ''' <summary>Address1 property.</summary>
    Public ReadOnly Property Address1() As VeltaLiaDxString
        Get
            If mvarAddress1 Is Nothing Then
                mvarAddress1 = New VeltaLiaDxString
            End If
            Return mvarAddress1
        End Get
    End Property

    ''' <summary>Address2 property.</summary>
    Public ReadOnly Property Address2() As VeltaLiaDxString
        Get
            If mvarAddress2 Is Nothing Then
                mvarAddress2 = New VeltaLiaDxString
            End If
            Return mvarAddress2
        End Get
    End Property

    ''' <summary>City property.</summary>
    Public ReadOnly Property City() As VeltaLiaDxString
        Get
            If mvarCity Is Nothing Then
                mvarCity = New VeltaLiaDxString
            End If
            Return mvarCity
        End Get
    End Property

    ''' <summary>State property.</summary>
    Public ReadOnly Property State() As VeltaLiaDxString
        Get
            If mvarState Is Nothing Then
                mvarState = New VeltaLiaDxString
            End If
            Return mvarState
        End Get
    End Property

    ''' <summary>Zip property.</summary>
    Public ReadOnly Property Zip() As VeltaLiaDxString
        Get
            If mvarZip Is Nothing Then
                mvarZip = New VeltaLiaDxString
            End If
            Return mvarZip
        End Get
    End Property

    ''' <summary>Phone property.</summary>
    Public ReadOnly Property Phone() As VeltaLiaDxString
        Get
            If mvarPhone Is Nothing Then
                mvarPhone = New VeltaLiaDxString
            End If
            Return mvarPhone
        End Get
    End Property

    ''' <summary>Fax property.</summary>
    Public ReadOnly Property Fax() As VeltaLiaDxString
        Get
            If mvarFax Is Nothing Then
                mvarFax = New VeltaLiaDxString
            End If
            Return mvarFax
        End Get
    End Property

    ''' <summary>CreditLimit property.</summary>
    Public ReadOnly Property CreditLimit() As VeltaLiaDxInteger
        Get
            If mvarCreditLimit Is Nothing Then
                mvarCreditLimit = New VeltaLiaDxInteger
            End If
            Return mvarCreditLimit
        End Get
    End Property

    ''' <summary>Notes property.</summary>
    Public ReadOnly Property Notes() As VeltaLiaDxString
        Get
            If mvarNotes Is Nothing Then
                mvarNotes = New VeltaLiaDxString
            End If
            Return mvarNotes
        End Get
    End Property

    ''' <summary>CreatedOn property.</summary>
    Public ReadOnly Property CreatedOn() As VeltaLiaDxDate
        Get
            If mvarCreatedOn Is Nothing Then
                mvarCreatedOn = New VeltaLiaDxDate
            End If
            Return mvarCreatedOn
        End Get
    End Property

    ''' <summary>StudioStartingPath property.</summary>
    Public ReadOnly Property StudioStartingPath() As VeltaLiaDxString
        Get
            If mvarStudioStartingPath Is Nothing Then
                mvarStudioStartingPath = New VeltaLiaDxString
            End If
            Return mvarStudioStartingPath
        End Get
    End Property

    ''' <summary>SmioActive property.</summary>
    Public ReadOnly Property SmioActive() As VeltaLiaDxBoolean
        Get
            If mvarSmioActive Is Nothing Then
                mvarSmioActive = New VeltaLiaDxBoolean
            End If
            Return mvarSmioActive
        End Get
    End Property

    ''' <summary>SmioAllowChangePasswords property.</summary>
    Public ReadOnly Property SmioAllowChangePasswords() As VeltaLiaDxBoolean
        Get
            If mvarSmioAllowChangePasswords Is Nothing Then
                mvarSmioAllowChangePasswords = New VeltaLiaDxBoolean
            End If
            Return mvarSmioAllowChangePasswords
        End Get
    End Property

    ''' <summary>SmioHomeUrl property.</summary>
    Public ReadOnly Property SmioHomeUrl() As VeltaLiaDxString
        Get
            If mvarSmioHomeUrl Is Nothing Then
                mvarSmioHomeUrl = New VeltaLiaDxString
            End If
            Return mvarSmioHomeUrl
        End Get
    End Property

    ''' <summary>LogoFileName property.</summary>
    Public ReadOnly Property LogoFileName() As VeltaLiaDxString
        Get
            If mvarLogoFileName Is Nothing Then
                mvarLogoFileName = New VeltaLiaDxString
            End If
            Return mvarLogoFileName
        End Get
    End Property

    ''' <summary>
    ''' This uses the same lazy pattern as the other fields; the StudioActive definition is
    ''' registered before StudioStartingPath even though the getters appear in a different order.
    ''' </summary>
    Public ReadOnly Property StudioActive() As VeltaLiaDxBoolean
        Get
            If mvarStudioActive Is Nothing Then
                mvarStudioActive = New VeltaLiaDxBoolean
            End If
            Return mvarStudioActive
        End Get
    End Property


#End Region

    ''' <summary>
    ''' Nested wrapper that puts the status enum into the generic Dx enum base, so AccountStatus is
    ''' handled as a Dx value like the other fields.
    ''' </summary>
    Public Class VeltaLiaDxCustomerAccountStatus
        Inherits VeltaLiaDxEnum(Of CustomerAccountStatus)
    End Class

    ''' <summary>
    ''' Integer-backed status values. Zero, the default of any .NET enum, maps to Unknown.
    ''' </summary>
    Public Enum CustomerAccountStatus As Integer
        Unknown = 0
        Pending = 1
        Active = 2
        Inactive = 3
    End Enum

End Class
End Namespace


Namespace Node.CustomerSite
''' <summary>
''' Folder node that can act as a project root and shows the project's customer name and project
''' manager as its own fields.
''' </summary>
Public Class VeltaLiaCustomerSiteNode
    Inherits VeltaLiaFolderNode

    ''' <summary>
    ''' This class declares its own shared list, so its definitions stay separate from those of the
    ''' account node and of the base folder node.
    ''' </summary>
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList
    Private mvarCustomerName As VeltaLiaDxString
    Private mvarProjectManager As VeltaLiaDxString

    ''' <summary>
    ''' The project goes straight to the base constructor; the two custom fields are filled only
    ''' later, by SetProject.
    ''' </summary>
    Public Sub New(ByVal qtProject As VeltaLiaProject)
        MyBase.New(qtProject)
    End Sub

    Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
        Get
            If mvarNodePropertyDefinitions Is Nothing Then
                mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList
                InitializePropertyDefinitions(mvarNodePropertyDefinitions)
            End If
            Return mvarNodePropertyDefinitions
        End Get
    End Property

    ''' <summary>
    ''' Runs once per class through NodePropertyDefinitions. Relabelling the inherited "Name" entry
    ''' therefore changes the shared list that all site nodes use. The two new fields have the None
    ''' flag, so they are neither persisted nor database fields; their values come from the project
    ''' instead.
    ''' </summary>
    Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
        MyBase.InitializePropertyDefinitions(listDefinitions)
        listDefinitions.FindByPropertyName("Name").PropertyLabel = "Project Name"
        listDefinitions.AddPropertyDefinition("CustomerName", "Customer Name", VeltaLiaNodePropertyFlags.None, "", "", "")
        listDefinitions.AddPropertyDefinition("ProjectManager", "Project Manager", VeltaLiaNodePropertyFlags.None, "", "", "")
    End Sub

    ''' <summary>
    ''' Adds the two project-backed fields under "Details" after the base folder rows.
    ''' </summary>
    Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As VeltaLiaPropertyTabPageAutoGenerated)
        MyBase.PopulateAutoGenerateTab(tabAutoGenerate)
        tabAutoGenerate.AddProperty(Me.NodeProperties("CustomerName"), "Details")
        tabAutoGenerate.AddProperty(Me.NodeProperties("ProjectManager"), "Details")
    End Sub

    ''' <summary>
    ''' This override only delegates to the base; it adds no tab pages of its own.
    ''' </summary>
    Public Overrides Function GetPropertyTabPages(ByVal mgr As VeltaLiaPropertyTabManager) As VeltaLiaPropertyTabPageList
        Return MyBase.GetPropertyTabPages(mgr)
    End Function

#Region " Custom Properties "

    ''' <summary>
    ''' Filled from the project in SetProject. Edits made afterwards are written back by
    ''' CustomerName_Changed.
    ''' </summary>
    Public ReadOnly Property CustomerName() As VeltaLiaDxString
        Get
            If mvarCustomerName Is Nothing Then
                mvarCustomerName = New VeltaLiaDxString
            End If
            Return mvarCustomerName
        End Get
    End Property

    Public ReadOnly Property ProjectManager() As VeltaLiaDxString
        Get
            If mvarProjectManager Is Nothing Then
                mvarProjectManager = New VeltaLiaDxString
            End If
            Return mvarProjectManager
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Starts from the base image name and overwrites its Value only when a project is attached and
    ''' its locale is not LocalOnly. For example, a project whose CheckoutStatus is CheckedOutOther
    ''' yields "ProjectLocked". A local-only project, or any status not listed, keeps the base
    ''' value. The object modified is the one the base property returns.
    ''' </summary>
    Public Overrides ReadOnly Property ImageName() As VeltaLiaDxString
        Get
            Dim dxImageName As VeltaLiaDxString = MyBase.ImageName
            If Me.Project IsNot Nothing AndAlso Me.Project.ProjectLocale <> VeltaLiaProjectLocale.LocalOnly Then
                Select Case Me.Project.CheckoutStatus
                    Case VeltaLiaProjectCheckoutStatus.CheckedOutMe
                        dxImageName.Value = "ProjectEdit"
                    Case VeltaLiaProjectCheckoutStatus.CheckedOutOther
                        dxImageName.Value = "ProjectLocked"
                    Case VeltaLiaProjectCheckoutStatus.NotCheckedOut
                        dxImageName.Value = "ProjectOpen"
                End Select
            End If
            Return dxImageName
        End Get
    End Property

    ''' <summary>
    ''' Always True, so this node type is accepted as a project root.
    ''' </summary>
    Public Overrides Function IsValidProjectRoot() As Boolean
        Return True
    End Function


#Region " Project Functionality "

    ''' <summary>
    ''' The base call runs first so that Me.Project is set before the handlers read it. Values are
    ''' copied in before the handlers are attached, so the initial load does not go through
    ''' CustomerName_Changed or ProjectManager_Changed. qtProject must not be Nothing, because its
    ''' fields are read directly.
    ''' </summary>
    Public Overrides Sub SetProject(ByVal qtProject As VeltaLiaProject)
        MyBase.SetProject(qtProject)
        Me.CustomerName.Value = qtProject.CustomerName
        Me.CustomerName.AddValueChangedHandler(AddressOf CustomerName_Changed)
        Me.ProjectManager.Value = qtProject.ProjectManager
        Me.ProjectManager.AddValueChangedHandler(AddressOf ProjectManager_Changed)
    End Sub

    ''' <summary>
    ''' Writes to the project only when the values differ, which skips a redundant assignment when
    ''' the same value arrives again. It relies on Me.Project, which is set before this handler is
    ''' attached in SetProject.
    ''' </summary>
    Private Sub CustomerName_Changed(ByVal sender As Object, ByVal e As Aldenor.Qt.Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
        If (Me.CustomerName.Value <> Me.Project.CustomerName) Then
            Me.Project.CustomerName = Me.CustomerName.Value
        End If
    End Sub

    ''' <summary>
    ''' Mirrors CustomerName_Changed for the project manager field.
    ''' </summary>
    Private Sub ProjectManager_Changed(ByVal sender As Object, ByVal e As Aldenor.Qt.Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
        If (Me.ProjectManager.Value <> Me.Project.ProjectManager) Then
            Me.Project.ProjectManager = Me.ProjectManager.Value
        End If
    End Sub
#End Region
End Class
End Namespace

''' <summary>
''' Launches the external designer for a graph node and builds the XML launcher file that tells it
''' which file to open and which folders exist.
''' </summary>
Public Class VeltaLiaDesignerSuiteController

    Private mvarParentProject As VeltaLiaProject
    ''' <summary>
    ''' Set only after the designer process has started successfully, so it holds the graph node of
    ''' the last successful launch.
    ''' </summary>
    Private mvarGraphNode As VeltaLiaGraphNode
    Private mvarRootFolder As String

    Public Sub New(ByVal qtParentProject As VeltaLiaProject)
        Me.ParentProject = qtParentProject
    End Sub

    Public Property RootFolder() As String
        Get
            Return mvarRootFolder
        End Get
        Set(ByVal Value As String)
            mvarRootFolder = Value
        End Set
    End Property

    Public Property ParentProject() As VeltaLiaProject
        Get
            Return mvarParentProject
        End Get
        Set(ByVal Value As VeltaLiaProject)
            mvarParentProject = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns strError, which only GenerateLauncherXmlFile fills. The result is empty when a
    ''' designer is already running, when the executable is missing or too old, and when
    ''' Process.Start throws; these cases show a message box instead. It is non-empty only when the
    ''' launcher file could not be saved.
    ''' </summary>
    Public Function OpenDesignerSuiteFile(ByVal qtGraphNode As VeltaLiaGraphNode, ByVal qtDsFile As VeltaLiaFileNode) As String
        Dim iniFile As Aldenor.IO.SwIniFile
        Dim nodeDatabase As VeltaLiaFileNode
        Dim strExePath As String
        Dim strDeveloperPath As String
        Dim strError As String = String.Empty
        Dim strLauncherFile As String
        Dim proc As System.Diagnostics.Process
        Dim startInfo As System.Diagnostics.ProcessStartInfo
        Dim dtRequired As DateTime
        Dim dtFile As DateTime

        ' Only the count is needed, so every Process object returned is disposed at once.
        Dim procsRunning As System.Diagnostics.Process() = System.Diagnostics.Process.GetProcessesByName("Designer Suite 2005")
        Dim blnRunning As Boolean = procsRunning.Length > 0
        For Each procRunning As System.Diagnostics.Process In procsRunning
            procRunning.Dispose()
        Next
        If blnRunning Then
            VeltaLiaMessageBox.ShowWarning("Designer Suite 2005 is already running." & vbCrLf & vbCrLf & "At this time, Aldenor Studio does not support multiple Designer Suite 2005 projects open at the same time.  Please finish with the other Designer Suite project before trying to open another.")
            Return String.Empty
        Else
            ' The ini file is read from the Windows directory. InstallPath gets a trailing slash,
            ' but a non-empty DeveloperLaunchPath replaces it unchanged. That developer path must
            ' therefore end with a separator itself, because the executable name is appended
            ' directly.
            iniFile = New Aldenor.IO.SwIniFile(Aldenor.IO.SwFile.WindowsDirectory() & "\Designer Suite 2005.ini")
            strExePath = Aldenor.IO.SwFile.FileSpecWithTrailingSlash(iniFile.ReadEntry("application", "InstallPath", "", False))
            strDeveloperPath = iniFile.ReadEntry("application", "DeveloperLaunchPath", "", False)
            If strDeveloperPath <> String.Empty Then
                strExePath = strDeveloperPath
            End If

            If strExePath <> String.Empty Then
                strExePath &= "Designer Suite 2005.exe"
                ' An executable whose last-write time is earlier than the fixed required date is
                ' rejected as too old to use.
                If Aldenor.IO.SwFile.FileExists(strExePath) Then
                    dtFile = Aldenor.IO.SwFile.FileGetLastWriteTime(strExePath)
                    dtRequired = New DateTime(2009, 4, 21)
                    If dtFile.CompareTo(dtRequired) < 0 Then
                        VeltaLiaMessageBox.ShowMessage("Unable to open Designer Suite Project.  Designer Suite needs to be upgraded to the most recent version in order to work properly with Aldenor Studio.")
                        Return strError
                    End If
                Else
                    VeltaLiaMessageBox.ShowMessage("Unable to find Designer Suite.  Make sure that the application has been installed on this computer.")
                    Return strError
                End If
            Else
                VeltaLiaMessageBox.ShowMessage("Unable to find Designer Suite.  Make sure that the application has been installed on this computer.")
                Return strError
            End If

            ' All files are downloaded before launch. The database file, if found, is then
            ' excluded from versioning and set to ignore conflicts.
            qtGraphNode.DownloadAllFiles()

            nodeDatabase = qtGraphNode.FileManager.FindFileByName("Project Database.mdb", False)
            If nodeDatabase IsNot Nothing Then
                nodeDatabase.IsVersioned.Value = False
                nodeDatabase.IgnoreConflicts.Value = True
            End If

            ' An empty return means the save failed; GenerateLauncherXmlFile has then put the
            ' reason into strError through its ByRef parameter.
            strLauncherFile = GenerateLauncherXmlFile(qtGraphNode, qtDsFile, strError)
            If strLauncherFile = String.Empty Then
                VeltaLiaMessageBox.ShowMessage("Unable to create Designer Suite launch file: " & strError)
            Else
                Try
                    ' The hourglass is switched off on both the success path and the exception
                    ' path.
                    Aldenor.Windows.Forms.SwForm.HourglassOn()
                    startInfo = New System.Diagnostics.ProcessStartInfo
                    startInfo.FileName = strExePath
                    ' Quoting the launcher path keeps it as one argument even when it contains
                    ' spaces.
                    startInfo.Arguments = """" & strLauncherFile & """ /AldenorStudio"
                    ' Process.Start can return Nothing when no new process is started. Disposing
                    ' the handle releases only this object; the launched program keeps running.
                    proc = System.Diagnostics.Process.Start(startInfo)
                    If proc IsNot Nothing Then
                        proc.Dispose()
                    End If
                    mvarGraphNode = qtGraphNode
                    Aldenor.Windows.Forms.SwForm.HourglassOff()
                Catch ex As Exception
                    Aldenor.Windows.Forms.SwForm.HourglassOff()
                    VeltaLiaMessageBox.ShowMessage("Unable to open Designer Suite: " & ex.Message)
                End Try
            End If

            Return strError
        End If
    End Function

    ''' <summary>
    ''' Builds the document: a root element with Version "1", an Arguments element holding the full
    ''' path of the file to open, and a Folders element filled recursively from qtGraphNode. Returns
    ''' the saved path, or an empty string with strError set when saving fails.
    ''' </summary>
    Public Function GenerateLauncherXmlFile(ByVal qtGraphNode As VeltaLiaGraphNode, ByVal qtDsFile As VeltaLiaFileNode, ByRef strError As String) As String
        Dim strFileName As String
        Dim xmlArguments As XmlElement
        Dim xmlDoc As New XmlDocument
        Dim xmlFolders As XmlElement
        Dim xmlRoot As XmlElement = Aldenor.Xml.SwXml.CreateElementNode(xmlDoc, "DesignerSuiteLauncher")
        xmlDoc.AppendChild(xmlRoot)
        Aldenor.Xml.SwXml.SetAttributeValue(xmlRoot, "Version", "1", False)

        xmlArguments = Aldenor.Xml.SwXml.CreateChildElementNode(xmlRoot, "Arguments")
        Aldenor.Xml.SwXml.SetChildNodeText(xmlArguments, "Ds2FileFullPath", qtDsFile.FileFullPath, True)

        xmlFolders = Aldenor.Xml.SwXml.CreateChildElementNode(xmlRoot, "Folders")
        GenerateLauncherXmlFileFolderList(xmlFolders, qtGraphNode)

        ' The file name is fixed, so each launch for the same node writes to the same managed
        ' path.
        strFileName = qtGraphNode.FileManager.GetNodeManagedFile(ManagedFileNames.LauncherXmlFileName, True)
        ' Any launcher left from an earlier run is removed first; that file was marked hidden when
        ' it was written.
        Aldenor.IO.SwFile.FileDelete(strFileName, False)
        strError = Aldenor.Xml.SwXml.Save(xmlDoc, strFileName)
        If strError <> String.Empty Then
            Return String.Empty
        Else
            ' The file is hidden only after a successful save.
            Aldenor.IO.SwFile.FileSetHidden(strFileName, True)
            Return strFileName
        End If
    End Function

    ''' <summary>
    ''' Recursively writes one Folder element per graph node, with Name and FullPath under
    ''' Properties. A nested Folders element is created only when the node has children, so leaf
    ''' folders carry no empty Folders element.
    ''' </summary>
    Public Sub GenerateLauncherXmlFileFolderList(ByVal xmlFolders As XmlElement, ByVal qtGraphNode As VeltaLiaGraphNode)
        Dim nodeFolder As VeltaLiaFolderNode
        Dim xmlFolder As XmlElement = Aldenor.Xml.SwXml.CreateChildElementNode(xmlFolders, "Folder")
        nodeFolder = qtGraphNode.CastToFolderNode()

        Dim xmlProperties As XmlElement = Aldenor.Xml.SwXml.CreateChildElementNode(xmlFolder, "Properties")
        ' The folder type value is placed directly in front of the folder name with no separator;
        ' for example, a type "A" and a name "Site" give "ASite".
        Aldenor.Xml.SwXml.SetChildNodeText(xmlProperties, "Name", nodeFolder.Ds2FolderType.Value & nodeFolder.Name.Value, True)
        Aldenor.Xml.SwXml.SetChildNodeText(xmlProperties, "FullPath", nodeFolder.FileManager.GetNodeFolderPath(True, False, ""), True)

        Dim xmlChildFolders As XmlElement
        Dim nodeChild As VeltaLiaGraphNode
        If qtGraphNode.GetChildNodeCount() > 0 Then
            xmlChildFolders = Aldenor.Xml.SwXml.CreateChildElementNode(xmlFolder, "Folders")
            For Each nodeChild In qtGraphNode.GetChildNodes()
                GenerateLauncherXmlFileFolderList(xmlChildFolders, nodeChild)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Holds the fixed launcher file name passed to GetNodeManagedFile.
    ''' </summary>
    Public Class ManagedFileNames
        Public Const LauncherXmlFileName As String = "_~DS Launcher.dslaunch"

    End Class
End Class


Namespace Node.Devices.Asd.AsdBlocks
''' <summary>
''' List of attribute nodes with name-based access added alongside the usual integer indexing
''' inherited from List.
''' </summary>
Public Class VeltaLiaAsdBlockAttributeList
    Inherits System.Collections.Generic.List(Of VeltaLiaAsdBlockAttributeNode)

    ''' <summary>
    ''' The string indexer returns Nothing for a missing name instead of throwing; integer indexing
    ''' still comes from the base List.
    ''' </summary>
    Default Public Overloads ReadOnly Property Item(ByVal strAttributeName As String) As VeltaLiaAsdBlockAttributeNode
        Get
            Return Me.FindByAttributeName(strAttributeName)
        End Get
    End Property

    ''' <summary>
    ''' Linear scan that compares both names in upper case, so "speed" matches "SPEED". With
    ''' duplicate names the first one in list order wins. On an empty list the loop never runs, and
    ''' Nothing is returned without reading strAttributeName.
    ''' </summary>
    Public Function FindByAttributeName(ByVal strAttributeName As String) As VeltaLiaAsdBlockAttributeNode
        Dim nodeAttribute As VeltaLiaAsdBlockAttributeNode
        For Each nodeAttribute In Me
            If nodeAttribute.AttributeName.Value.ToUpper = strAttributeName.ToUpper Then
                Return nodeAttribute
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' strIfNotFound is returned only when no attribute matches. A matching attribute returns its
    ''' stored value, even when that value is empty.
    ''' </summary>
    Public Function GetAttributeValue(ByVal strAttributeName As String, Optional ByVal strIfNotFound As String = "") As String
        Dim nodeAttribute As VeltaLiaAsdBlockAttributeNode
        nodeAttribute = Me.FindByAttributeName(strAttributeName)

        If nodeAttribute Is Nothing Then
            Return strIfNotFound
        Else
            Return nodeAttribute.AttributeValue.Value
        End If
    End Function

    ''' <summary>
    ''' None and DisplayOrder add nothing to the sort key. Choosing them leaves the order to the
    ''' other criterion and to the suffix rule for duplicate keys.
    ''' </summary>
    Public Enum SortBy
        None = 0
        PIO = 1
        AttributeName = 2
        DisplayOrder = 3
        AttributeNamePrefixIndex = 4

    End Enum

    ''' <summary>
    ''' Builds one string key per attribute from the first criterion followed by the second, then
    ''' reads the attributes back in SortedList key order. For example, with PIO then AttributeName,
    ''' type "I" with name "Speed" gets the key "2Speed", which sorts after every "1" key. The
    ''' original list is left unchanged.
    ''' </summary>
    Public Function Sort(ByVal intSortBy1 As SortBy, ByVal intSortBy2 As SortBy) As VeltaLiaAsdBlockAttributeList
        Dim nodeAttribute As VeltaLiaAsdBlockAttributeNode
        Dim slist As New SortedList(Of String, VeltaLiaAsdBlockAttributeNode) 'Sorting list

        For Each nodeAttribute In Me
            Dim strSortKey As String = String.Empty

            Select Case intSortBy1
                Case SortBy.DisplayOrder
                Case SortBy.AttributeName
                    strSortKey = nodeAttribute.AttributeName.Value
                Case SortBy.PIO
                    Select Case nodeAttribute.AttributeType.Value
                        Case "P"
                            strSortKey = "1"
                        Case "I"
                            strSortKey = "2"
                        Case "O"
                            strSortKey = "3"
                    End Select
                Case SortBy.AttributeNamePrefixIndex
                    strSortKey = Global.Aldenor.Types.SwString.StrFormatPrefixAndIndex(nodeAttribute.AttributeName.Value, 2)
            End Select
            Select Case intSortBy2
                Case SortBy.DisplayOrder
                Case SortBy.AttributeName
                    strSortKey += nodeAttribute.AttributeName.Value
                Case SortBy.PIO
                    Select Case nodeAttribute.AttributeType.Value
                        Case "P"
                            strSortKey += "1"
                        Case "I"
                            strSortKey += "2"
                        Case "O"
                            strSortKey += "3"
                    End Select

                Case SortBy.AttributeNamePrefixIndex
                    strSortKey += Global.Aldenor.Types.SwString.StrFormatPrefixAndIndex(nodeAttribute.AttributeName.Value, 2)


            End Select

            ' A key that is already present gets a running count appended, so every attribute is
            ' kept and later ones with the same key follow the earlier ones.
            Do While slist.ContainsKey(strSortKey)
                ' Worked example: with three attributes whose keys are all empty, the first is
                ' stored as the empty string. The second becomes ChrW(1) followed by "000001",
                ' since Count is 1, and the third becomes ChrW(1) followed by "000002". "D6" pads
                ' the count to six digits.
                strSortKey &= ChrW(1) & slist.Count.ToString("D6")
            Loop
            slist.Add(strSortKey, nodeAttribute)

        Next

        ' A new list of the same type is returned, so the sorted result keeps the name lookups.
        Dim list As New VeltaLiaAsdBlockAttributeList

        For Each nodeAttribute In slist.Values
            list.Add(nodeAttribute)
        Next
        Return list



    End Function

End Class
End Namespace
