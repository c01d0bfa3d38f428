' Defines a signal-system device node that holds private and public Ethernet settings, a source
' screen width and a background color, and builds fixed paths for its signal files in its node
' folder. The two Ethernet interface objects are created lazily and registered in the constructor.
' They add their own property definitions and property-grid entries next to the node's, and the
' node's interface properties forward to them. Screen containers are the one child kind admitted
' here, and one can be looked up or created on demand. A lazily built signal system manager
' receives the folder and database paths and the current screen width. The database form is kept
' on the node so that its tab page reuses one window.
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Devices.Interfaces
Imports Aldenor.Qt.Node.Stencils
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.IO

Namespace Node.Devices.Signal
'------------------------------------------------------------------------------

Public Class VeltaLiaDxSignalBackgroundColor
    Inherits VeltaLiaDxEnum(Of VeltaLiaSignalBackgroundColor)

    ''' <summary>
    ''' Parameterless constructor used by the lazy BackgroundColor getter; Value keeps whatever the
    ''' base type starts with.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Wraps a given enum value; InitializePropertyDefinitions uses it to build the Gray default.
    ''' </summary>
    Public Sub New(ByVal intValue As VeltaLiaSignalBackgroundColor)
        MyBase.New()
        Me.Value = intValue
    End Sub

End Class
'------------------------------------------------------------------------------

Public Class VeltaLiaSignalSystemNode
    Inherits VeltaLiaDeviceNode
    Implements IVeltaLiaDevicePrivateEthernet
    Implements IVeltaLiaDevicePublicEthernet

	Public Sub New(ByVal qtProject As VeltaLiaProject)
		MyBase.New(qtProject)
        ' Reading the getters here creates both interface objects right after the base constructor
        ' runs, so the registered instances are the ones every later read returns.
        Me.RegisterInterface(DevicePrivateEthernetInterface)
        Me.RegisterInterface(DevicePublicEthernetInterface)
    End Sub
	'------------------------------------------------------------------------------

    Public ReadOnly Property DevicePrivateEthernetInterface() As VeltaLiaDevicePrivateEthernetInterface Implements IVeltaLiaDevicePrivateEthernet.DevicePrivateEthernetInterface
        Get
            ' Created on first read and then reused, so the registration, the property definitions
            ' and the forwarding properties all reach this one instance.
            If mvarDevicePrivateEthernetInterface Is Nothing Then
                mvarDevicePrivateEthernetInterface = New VeltaLiaDevicePrivateEthernetInterface()
            End If

            Return mvarDevicePrivateEthernetInterface
        End Get
    End Property
    Private mvarDevicePrivateEthernetInterface As VeltaLiaDevicePrivateEthernetInterface
    '------------------------------------------------------------------------------

    Public ReadOnly Property DevicePublicEthernetInterface() As VeltaLiaDevicePublicEthernetInterface Implements IVeltaLiaDevicePublicEthernet.DevicePublicEthernetInterface
        Get
            ' Same lazy pattern as the private interface: one instance per node, created on first
            ' read.
            If mvarDevicePublicEthernetInterface Is Nothing Then
                mvarDevicePublicEthernetInterface = New VeltaLiaDevicePublicEthernetInterface()
            End If

            Return mvarDevicePublicEthernetInterface
        End Get
    End Property
    Private mvarDevicePublicEthernetInterface As VeltaLiaDevicePublicEthernetInterface
    '------------------------------------------------------------------------------

    Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
        Get
            ' The list is Shared, so it is built once by whichever instance reads it first and
            ' then served to every signal system node; the interface definitions therefore come
            ' from that first instance's interface objects.
            If mvarNodePropertyDefinitions Is Nothing Then
                mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList()
                Me.InitializePropertyDefinitions(mvarNodePropertyDefinitions)
            End If
            Return mvarNodePropertyDefinitions
        End Get
    End Property
    ''' <summary>
    ''' A separate Shared field from the one in VeltaLiaDeviceBaseNode, so each node type keeps its own
    ''' definition list.
    ''' </summary>
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

    Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
        MyBase.InitializePropertyDefinitions(listDefinitions)

        ' Drops the inherited NiagaraSwid definition from this type's list; the base call must
        ' come first, or there is nothing to remove.
        listDefinitions.Remove(listDefinitions.FindByPropertyName("NiagaraSwid"))
        Call DevicePrivateEthernetInterface.InitializePropertyDefinitions(listDefinitions)
        Call DevicePublicEthernetInterface.InitializePropertyDefinitions(listDefinitions)

        Dim def As VeltaLiaNodePropertyDefinition
        ' Screen width is an integer limited to 640..4096 with a default of 800, which
        ' SourceScreenHeight turns into 600.
        def = listDefinitions.AddPropertyDefinition("SourceScreenWidth", "Screen Width")
        def.FormatInfo.SetIntegerRange(640, 4096)
        def.DefaultValue = New VeltaLiaDxInteger(800)

        ' Registered with an empty display caption; defaults to Gray.
        def = listDefinitions.AddPropertyDefinition("BackgroundColor", "")
        def.DefaultValue = New VeltaLiaDxSignalBackgroundColor(VeltaLiaSignalBackgroundColor.Gray)
    End Sub
    '------------------------------------------------------------------------------

    Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As VeltaLiaPropertyTabPageAutoGenerated)
        MyBase.PopulateAutoGenerateTab(tabAutoGenerate)

        ' Interface entries land after the base entries; the names passed to NodeProperties below
        ' must match those registered in InitializePropertyDefinitions.
        Call DevicePrivateEthernetInterface.PopulateAutoGenerateTabOnNode(Me, tabAutoGenerate)
        Call DevicePublicEthernetInterface.PopulateAutoGenerateTabOnNode(Me, tabAutoGenerate)

        tabAutoGenerate.AddProperty(Me.NodeProperties("SourceScreenWidth"), "Graphics")
        tabAutoGenerate.AddProperty(Me.NodeProperties("BackgroundColor"), "Graphics")
    End Sub

    Public Overrides Function GetPropertyTabPages(ByVal mgr As Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyTabManager) As Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyTabPageList
        Dim tabPages As VeltaLiaPropertyTabPageList = MyBase.GetPropertyTabPages(mgr)
        ' Keyed by this type's full name plus ".Wizard" and given the manager's TabPageCache; the
        ' page it hosts is VeltaLiaTabPageUctSignalDatabase.
        tabPages.AddUctTabPage(Me.GetType.FullName & ".Wizard", mgr.TabPageCache, "Signal Database", GetType(VeltaLiaTabPageUctSignalDatabase), 1)

        Return tabPages
    End Function
    '------------------------------------------------------------------------------

    Public ReadOnly Property SourceScreenWidth() As VeltaLiaDxInteger
        Get
            ' Created empty on first read; the 800 default lives in the property definition, not
            ' here.
            If mvarSourceScreenWidth Is Nothing Then
                mvarSourceScreenWidth = New VeltaLiaDxInteger
            End If

            Return mvarSourceScreenWidth
        End Get
    End Property
    Private mvarSourceScreenWidth As VeltaLiaDxInteger
    '------------------------------------------------------------------------------

    Public ReadOnly Property BackgroundColor() As VeltaLiaDxSignalBackgroundColor
        Get
            ' Created empty on first read; the Gray default lives in the property definition.
            If mvarBackgroundColor Is Nothing Then
                mvarBackgroundColor = New VeltaLiaDxSignalBackgroundColor
            End If

            Return mvarBackgroundColor
        End Get
    End Property
    Private mvarBackgroundColor As VeltaLiaDxSignalBackgroundColor
    '------------------------------------------------------------------------------

    Private mvarGenerateToEsName As VeltaLiaDxString
    '------------------------------------------------------------------------------

    Public Function GetChildScreenContainers() As VeltaLiaScreenContainerList
        ' Returns the child nodes of type VeltaLiaScreenContainerNode; GetScreenContainer and
        ' GetScreenContainerNode both take the first of them.
        Return Me.GetChildNodes(Of VeltaLiaScreenContainerNode, VeltaLiaScreenContainerList)()
    End Function
    '------------------------------------------------------------------------------
    'IVeltaLiaDevicePrivateEthernet
    Public ReadOnly Property PrivateDefaultGateway() As VeltaLiaDxIpAddress Implements IVeltaLiaDevicePrivateEthernet.PrivateDefaultGateway
        Get
            ' This property and the private ones below forward to the lazily created interface
            ' object, so the node keeps no Ethernet fields of its own.
            Return DevicePrivateEthernetInterface.PrivateDefaultGateway
        End Get
    End Property

    Public ReadOnly Property PrivateDhcp() As VeltaLiaDxBoolean Implements IVeltaLiaDevicePrivateEthernet.PrivateDhcp
        Get
            Return DevicePrivateEthernetInterface.PrivateDhcp
        End Get
    End Property

    Public ReadOnly Property PrivateHostName() As VeltaLiaDxString Implements IVeltaLiaDevicePrivateEthernet.PrivateHostName
        Get
            Return DevicePrivateEthernetInterface.PrivateHostName
        End Get
    End Property

    Public ReadOnly Property PrivateIpAddress() As VeltaLiaDxIpAddress Implements IVeltaLiaDevicePrivateEthernet.PrivateIpAddress
        Get
            Return DevicePrivateEthernetInterface.PrivateIpAddress
        End Get
    End Property

    Public ReadOnly Property PrivatePortNumber() As VeltaLiaDxInteger Implements IVeltaLiaDevicePrivateEthernet.PrivatePortNumber
        Get
            Return DevicePrivateEthernetInterface.PrivatePortNumber
        End Get
    End Property

    Public ReadOnly Property PrivateSubnetMask() As VeltaLiaDxIpAddress Implements IVeltaLiaDevicePrivateEthernet.PrivateSubnetMask
        Get
            Return DevicePrivateEthernetInterface.PrivateSubnetMask
        End Get
    End Property
    'IVeltaLiaDevicePublicEthernet
    Public ReadOnly Property PublicEthernetShow() As VeltaLiaDxBoolean Implements IVeltaLiaDevicePublicEthernet.PublicEthernetShow
        Get
            ' The public Ethernet members forward to the public interface object in the same way.
            Return DevicePublicEthernetInterface.PublicEthernetShow
        End Get
    End Property

    Public ReadOnly Property PublicDefaultGateway() As VeltaLiaDxIpAddress Implements IVeltaLiaDevicePublicEthernet.PublicDefaultGateway
        Get
            Return DevicePublicEthernetInterface.PublicDefaultGateway
        End Get
    End Property

    Public ReadOnly Property PublicDhcp() As VeltaLiaDxBoolean Implements IVeltaLiaDevicePublicEthernet.PublicDhcp
        Get
            Return DevicePublicEthernetInterface.PublicDhcp
        End Get
    End Property

    Public ReadOnly Property PublicHostName() As VeltaLiaDxString Implements IVeltaLiaDevicePublicEthernet.PublicHostName
        Get
            Return DevicePublicEthernetInterface.PublicHostName
        End Get
    End Property

    Public ReadOnly Property PublicIpAddress() As VeltaLiaDxIpAddress Implements IVeltaLiaDevicePublicEthernet.PublicIpAddress
        Get
            Return DevicePublicEthernetInterface.PublicIpAddress
        End Get
    End Property

    Public ReadOnly Property PublicPortNumber() As VeltaLiaDxInteger Implements IVeltaLiaDevicePublicEthernet.PublicPortNumber
        Get
            Return DevicePublicEthernetInterface.PublicPortNumber
        End Get
    End Property

    Public ReadOnly Property PublicSubnetMask() As VeltaLiaDxIpAddress Implements IVeltaLiaDevicePublicEthernet.PublicSubnetMask
        Get
            Return DevicePublicEthernetInterface.PublicSubnetMask
        End Get
    End Property
    '------------------------------------------------------------------------------

    Protected Overrides Function IsValidChild(ByVal master As VeltaLiaStencilMaster) As Boolean
        ' Admits ScreenContainer stencils as children in addition to what the base accepts; every
        ' other master is decided by the base.
        If master.StencilMasterName = "ScreenContainer" Then
            Return True
        Else
            Return MyBase.IsValidChild(master)
        End If
    End Function

    Public Function GetScreenContainer() As VeltaLiaScreenContainerNode
        ' Builds the child list twice when a container exists; returns the first one, or Nothing
        ' when there are none, the same as GetScreenContainerNode(False).
        If Me.GetChildScreenContainers.Count > 0 Then
            Return GetChildScreenContainers(0)
        Else
            Return Nothing
        End If
    End Function

    Public Function SignalBackupFullPath() As String
        ' All three signal paths sit directly in the node folder under fixed "_~"-prefixed names,
        ' for example the folder path plus "_~Signal Backup.zip".
        Dim NodeFolder As String = Me.FileManager.GetNodeFolderPath(False, True, "")
        Return SwFile.FileSpecWithTrailingSlash(NodeFolder) & "_~Signal Backup.zip"
    End Function

    Public Function SignalDatabaseFullPath() As String
        Dim NodeFolder As String = Me.FileManager.GetNodeFolderPath(False, True, "")
        Return SwFile.FileSpecWithTrailingSlash(NodeFolder) & "_~Signal Project Database.mdb"
    End Function

    Public Function SignalFolderFullPath(Optional ByVal boolEnsureExists As Boolean = False, Optional ByRef strError As String = "") As String
        Dim NodeFolder As String = Me.FileManager.GetNodeFolderPath(False, True, "")
        Dim folder As String = SwFile.FileSpecWithTrailingSlash(NodeFolder) & "_~Signal Folder"
        ' The disk is touched only when boolEnsureExists is set. A non-empty message from
        ' DirectoryEnsureExists is passed back through strError and the return becomes
        ' String.Empty, so callers must check for an empty result.
        If boolEnsureExists Then
            strError = SwDirectory.DirectoryEnsureExists(folder)
            If strError <> String.Empty Then
                Return String.Empty
            End If
        End If

        Return folder
    End Function

    Public Function WasSignalBackupImported() As Boolean
        ' Import status is judged only by whether a file exists at the fixed path.
        Return SwFile.FileExists(SignalBackupFullPath)
    End Function

    Public Function WasSignalDatabaseImported() As Boolean
        Return SwFile.FileExists(SignalDatabaseFullPath)
    End Function

    Public Function WasSignalFolderImported() As Boolean
        ' Calls SignalFolderFullPath with its default False, so the check never creates the folder
        ' it is testing for.
        Return System.IO.Directory.Exists(SignalFolderFullPath)
    End Function

    Public ReadOnly Property SignalSystemManager() As VeltaLiaSignalSystemManager
        Get
            If mvarSignalSystemManager Is Nothing Then
                ' Built once, with the folder and database paths as they are at that moment; later
                ' changes to those paths don't reach an existing manager.
                mvarSignalSystemManager = New VeltaLiaSignalSystemManager(Me, Me.SignalFolderFullPath, Me.SignalDatabaseFullPath, Me.SourceScreenWidth.Value)
            End If
            ' Width is pushed again on every read, so a change to SourceScreenWidth after creation
            ' still reaches the manager.
            mvarSignalSystemManager.SourceScreenWidth = Me.SourceScreenWidth.Value
            Return mvarSignalSystemManager
        End Get
    End Property
    Private mvarSignalSystemManager As VeltaLiaSignalSystemManager

    Public Class ManagedFileNames
        ''' <summary>
        ''' Folder name using the same "_~" prefix as the signal files.
        ''' </summary>
        Public Const ProofSheetFolder As String = "_~Proof Sheets"
    End Class

    Public Property FormSignalDatabase() As VeltaLiaFormSignalDatabase
        Get
            ' Holds the open database form so the tab page reuses one window per node; the tab
            ' page sets it on first open.
            Return mvarFormSignalDatabase
        End Get
        Set(ByVal value As VeltaLiaFormSignalDatabase)
            mvarFormSignalDatabase = value
        End Set
    End Property
    Private mvarFormSignalDatabase As VeltaLiaFormSignalDatabase
    '------------------------------------------------------------------------------

    Public Function GetScreenContainerNode(Optional ByVal boolCreateIfNotFound As Boolean = False) As VeltaLiaScreenContainerNode
        Dim containerNode As VeltaLiaScreenContainerNode = Nothing
        Dim strNodeKey As String = String.Empty

        ' Returns an existing container first; creation happens only when none exists and
        ' boolCreateIfNotFound is True.
        If Me.GetChildScreenContainers.Count > 0 Then
            Return GetChildScreenContainers(0)
        ElseIf Not boolCreateIfNotFound Then
            Return Nothing
        Else
            ' Creation goes through the globally current project's graph and the shared stencil
            ' master list, and the new node is named "Monitor Screens" before it is attached.
            Dim g As VeltaLiaProjectGraph = VeltaLiaGlobals.Current.CurrentProject.ProjectGraph
            Dim stencils As VeltaLiaStencilMasterList = VeltaLiaStencilMasterList.GetStencilMasterList
            Dim stencil As VeltaLiaStencilMaster = stencils.StencilMasterDictionary("ScreenContainer")

            ' If the lookup yields Nothing, no node is created, Refresh still runs, and Nothing is
            ' returned.
            If Not stencil Is Nothing Then
                containerNode = CType(g.CreateNode(stencil, strNodeKey), VeltaLiaScreenContainerNode)
                containerNode.Name.Value = "Monitor Screens"
                Me.AddChildNode(containerNode, VeltaLiaNodeMovePosition.None, Nothing)
            End If

            Me.Refresh()
            Return containerNode
        End If
    End Function

    Public Overrides Function GetSoftwareFileType() As String
        Return "SIGNAL Backup"
    End Function

    ''' <summary>
    ''' Shadows rather than overrides, so code holding a base-typed reference gets the base member
    ''' instead. Height is 3/4 of width, and CInt rounds halves to even: 800 gives 600, and 1366
    ''' gives 1024.5, which rounds to 1024.
    ''' </summary>
    Public Shadows ReadOnly Property SourceScreenHeight() As Integer
        Get
            Return CInt(Me.SourceScreenWidth.Value * 0.75)
        End Get
    End Property

    Public ReadOnly Property DestScreenHeight() As Integer
        Get
            ' Uses the same 3/4 rule on DestScreenWidth, so the result stays 0 until that field is
            ' set.
            Return CInt(Me.DestScreenWidth * 0.75)
        End Get
    End Property

    ''' <summary>
    ''' A plain public field with no property definition, so it is not among the node's registered
    ''' properties; it starts at 0.
    ''' </summary>
    Public DestScreenWidth As Integer

End Class
'------------------------------------------------------------------------------

End Namespace
