' Defines the base node of a project's hierarchy: each node carries its typed property values, its
' place among a parent and ordered children, and per-node file, email, task and password managers,
' and it turns clipboard and drag-and-drop data into files, emails and imported folder nodes under
' itself. Parent and child links are kept together by AddChildNode and RemoveChildNode, which
' assign ParentNode and so raise the parent-change events. Most queries here (file, email and task
' dictionaries, descendant searches, tab visibility, paths) walk that tree recursively.
' Subscribers learn of changes through RefreshNode and ExpandNode, which Refresh and Expand raise.
' The add, import, download and project methods report success as an empty string and failure as a
' message, and a message containing "abort" is treated as a user cancel and cleared.
#Region " Imports "

Imports System.Windows.Forms
Imports Aldenor.Data
Imports Aldenor.IO
Imports Aldenor.Misc
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Server
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.Stencils
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Communications
Imports Aldenor.Qt.Node.Tasks
Imports Aldenor.Qt.Node.Passwords
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.Engineering
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Types

#End Region

Namespace Node.Graph

    ''' <summary>
    ''' Subclasses change behaviour mainly by overriding the hierarchy hooks (IsValidChild,
    ''' IsNotValidChild, IsValidParent, IsNotValidParent), InitializePropertyDefinitions,
    ''' GetContextMenuItems and the OnGraphNodeCreated and OnDoubleClick callbacks. In this class
    ''' all four hierarchy hooks return False, GetContextMenuItems returns an empty list and
    ''' OnDoubleClick does nothing, so any real drop rules or menus come from overrides.
    ''' </summary>
    Public Class VeltaLiaGraphNode
        Inherits VeltaLiaNode

        ''' <summary>
        ''' Live ordered list of direct children. Within this class it is changed only by
        ''' AddChildNode, RemoveChildNode and ReorderChildNodes; GetChildNodes hands out copies, so
        ''' code holding such a copy can iterate it while the real list is being modified, which
        ''' RecycleNode depends on.
        ''' </summary>
        Protected mvarChildNodes As New VeltaLiaGraphNodeList


#Region " Events "

        ''' <summary>
        ''' Raised only by Refresh. Refresh is also called by ReorderChildNodes, ImportFolders and
        ''' the folder-aware drop import, so subscribers redraw after child order or content
        ''' changes.
        ''' </summary>
        Public Event RefreshNode(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>
        ''' Raised by Expand once for this node and, when asked, once for each ancestor on the way
        ''' up. Expand never writes IsExpanded, so that flag changes only when someone sets it
        ''' directly.
        ''' </summary>
        Public Event ExpandNode(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>
        ''' Both events fire on every assignment to ParentNode, including assigning Nothing or the
        ''' same parent again, and also through RaiseParentNodeChangingEvent and
        ''' RaiseParentNodeChangedEvent. Changing fires while the old parent is still stored,
        ''' Changed after the new one is in place.
        ''' </summary>
        Public Event ParentNodeChanging(ByVal sender As Object, ByVal e As EventArgs)
        Public Event ParentNodeChanged(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region " Instance Variables "

        ' Graph Node Data
        Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList
        ''' <summary>
        ''' Numeric identity of the node in the project graph. IsDescendentOf and
        ''' AddItemsFromFileList compare nodes by this value rather than by object reference, and
        ''' the previous/next IDs below hold values of this kind for lookup through the project
        ''' graph.
        ''' </summary>
        Private WithEvents mvarQTNID As VeltaLiaDxInteger

        Protected WithEvents mvarNodeType As VeltaLiaDxGraphNodeType
        Dim mvarBeginPhase As VeltaLiaDxInteger
        Dim mvarEndPhase As VeltaLiaDxInteger
        ''' <summary>
        ''' Holds the QTNID of a linked node; GetPreviousNode and GetNextNode treat 0 as no link and
        ''' otherwise resolve the number through ParentProject.ProjectGraph, so a stale ID yields
        ''' whatever FindNodeByQtnid returns for it.
        ''' </summary>
        Dim mvarPreviousQtnid As VeltaLiaDxInteger
        Dim mvarNextQtnid As VeltaLiaDxInteger
        Dim mvarExternalAlias As VeltaLiaDxString
        Dim mvarHasPasswords As VeltaLiaDxBoolean
        Protected WithEvents mvarImageName As VeltaLiaDxString

        Dim mvarIsCurrentProjectRoot As VeltaLiaDxBoolean

        ''' <summary>
        ''' Plain Boolean rather than a Dx value, so it is not among the property definitions
        ''' registered below. GetMasterChildPath uses it to decide which ancestor's name prefixes
        ''' the short path.
        ''' </summary>
        Dim mvarIsMasterNodeForPath As Boolean

        ' Heirarchical Data
        Dim mvarParentNode As VeltaLiaGraphNode

        ' Cross-Reference Data
        Dim mvarTreeNode As VeltaLiaTreeNode
        ''' <summary>
        ''' Only stored and returned here; neither Expand nor the tree events change it.
        ''' </summary>
        Dim mvarIsExpanded As Boolean
        Dim mvarParentProject As VeltaLiaProject
        Dim mvarStencilMaster As VeltaLiaStencilMaster

        ' Node Data Managers
        Dim mvarEmailManager As VeltaLiaEmailManager
        Dim mvarFileManager As VeltaLiaFileManager
        Dim mvarTaskManager As VeltaLiaTaskManager
        Dim mvarPasswordManager As VeltaLiaPasswordManager

        ' Server variables
        Dim mvarNeedsUploading As Boolean
        Dim mvarNeedsDownloading As Boolean

        ' Property Tab Settings
        Dim mvarShowEmailsTab As CheckState = CheckState.Indeterminate
        ''' <summary>
        ''' Three-state tab switches: Checked or Unchecked forces the tab on or off for this node,
        ''' while Indeterminate, the starting value, defers to the parent node through the
        ''' ShowXxxTabAsBoolean functions, and a root left Indeterminate shows the tab.
        ''' </summary>
        Dim mvarShowTasksTab As CheckState = CheckState.Indeterminate
        Dim mvarShowPropertiesTab As CheckState = CheckState.Indeterminate

        ' Temporary variables, used to indicate that a node has been copied
        ' forcing us to essentially recreate it on the server.
        ' It needs to know which node it was copied from!
        Public TempCopiedFromQtNode As VeltaLiaGraphNode

#End Region

#Region " New "

        ''' <summary>
        ''' The project may be Nothing, which the parameterless overload passes. In that case no
        ''' file manager is built and nothing else in this class assigns mvarFileManager, so
        ''' FileManager stays Nothing and every file method here, which dereferences it, needs a
        ''' node created with a project.
        ''' </summary>
        Public Sub New(ByVal qtProject As VeltaLiaProject)

            mvarNodeType.Value = VeltaLiaGraphNodeType.Unknown
            mvarImageName.Value = "Node"

            '   Data Managers
            mvarEmailManager = New VeltaLiaEmailManager(Me)
            mvarTaskManager = New VeltaLiaTaskManager(Me)
            mvarPasswordManager = New VeltaLiaPasswordManager(Me)

            If Not qtProject Is Nothing Then
                mvarParentProject = qtProject
                ' The node's file manager is built from the project's own file manager through the
                ' ParentProject property, so the field assignment on the line above must come
                ' first; reversing the two lines would read ParentProject while it is still
                ' Nothing.
                mvarFileManager = New VeltaLiaFileManager(Me, ParentProject.FileManager)
            End If


            ' Monitor name changing so we can prevent illegal characters.
            Dim dxNodeName As VeltaLiaDxString = Me.Name
            ' The handlers hang on the Dx objects returned by Name and ExternalAlias, so they run
            ' in ValueChanging, before the value is stored, and can cancel a bad name or alias;
            ' the rules themselves are in Node_NameChanging and Alias_NameChanging.
            AddHandler dxNodeName.ValueChanging, AddressOf Node_NameChanging

            Dim dxAlias As VeltaLiaDxString = Me.ExternalAlias
            AddHandler dxAlias.ValueChanging, AddressOf Alias_NameChanging

        End Sub

        Public Sub New()
            Me.New(Nothing)
        End Sub

#End Region

#Region "Node Properties"


        ''' <summary>
        ''' The list lives in a Shared field, so it is built at most once per process and then
        ''' handed to every instance that reaches this getter. Because InitializePropertyDefinitions
        ''' is overridable, the build dispatches to the runtime type of whichever instance reads the
        ''' property first.
        ''' </summary>
        Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
            Get
                If mvarNodePropertyDefinitions Is Nothing Then
                    mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList()
                    InitializePropertyDefinitions(mvarNodePropertyDefinitions)
                End If

                Return mvarNodePropertyDefinitions
            End Get

        End Property

        ''' <summary>
        ''' Base definitions are registered before this class's, so the list runs from the most
        ''' general level down; an override should call MyBase the same way to keep every level. The
        ''' string keys registered here are the ones PopulateAutoGenerateTab looks up in
        ''' NodeProperties, so renaming a key means renaming it in both places.
        ''' </summary>
        Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)

            MyBase.InitializePropertyDefinitions(listDefinitions)

            listDefinitions.AddPropertyDefinition("QTNID", "ID", VeltaLiaNodePropertyFlags.None, "", "", "")

            listDefinitions.AddPropertyDefinition("NodeType", "Node Type", VeltaLiaNodePropertyFlags.DontAllowUserEdit, "", "", "")

            listDefinitions.AddPropertyDefinition("QtNodeClass", "Qt Node Class", VeltaLiaNodePropertyFlags.DontAllowUserEdit, "", "", "")

            listDefinitions.AddPropertyDefinition("BeginPhase", "Begin Phase", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("EndPhase", "End Phase", VeltaLiaNodePropertyFlags.InXml, "", "", "")

            ' Previous and next IDs carry three restricting flags together: not user-editable,
            ' read-only and stored in XML. OR-ing with None adds nothing and only keeps the
            ' expression uniform.
            listDefinitions.AddPropertyDefinition("PreviousQtnid", "Previous Qtnid", VeltaLiaNodePropertyFlags.None Or _
                                                                                     VeltaLiaNodePropertyFlags.DontAllowUserEdit Or _
                                                                                     VeltaLiaNodePropertyFlags.ReadOnly Or _
                                                                                     VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("NextQtnid", "Next Qtnid", VeltaLiaNodePropertyFlags.None Or _
                                                                             VeltaLiaNodePropertyFlags.DontAllowUserEdit Or _
                                                                             VeltaLiaNodePropertyFlags.ReadOnly Or _
                                                                             VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("ImageName", "Image Name", VeltaLiaNodePropertyFlags.DontAllowUserEdit, "", "", "")

            listDefinitions.AddPropertyDefinition("HasPasswords", "Has Passwords", VeltaLiaNodePropertyFlags.InXml, "", "", "")

            listDefinitions.AddPropertyDefinition("ExternalAlias", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("IsCurrentProjectRoot", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")

        End Sub

        ''' <summary>
        ''' Every property added here goes into the "System" group after whatever the base class
        ''' added; the list mirrors the definitions above except ExternalAlias.
        ''' </summary>
        Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyTabPageAutoGenerated)

            MyBase.PopulateAutoGenerateTab(tabAutoGenerate)

            ' Add property tabs for this Node class here...
            tabAutoGenerate.AddProperty(Me.NodeProperties("QTNID"), "System")
            tabAutoGenerate.AddProperty(Me.NodeProperties("NodeType"), "System")
            tabAutoGenerate.AddProperty(Me.NodeProperties("QtNodeClass"), "System")

            tabAutoGenerate.AddProperty(Me.NodeProperties("BeginPhase"), "System")
            tabAutoGenerate.AddProperty(Me.NodeProperties("EndPhase"), "System")

            tabAutoGenerate.AddProperty(Me.NodeProperties("PreviousQtnid"), "System")
            tabAutoGenerate.AddProperty(Me.NodeProperties("NextQtnid"), "System")
            tabAutoGenerate.AddProperty(Me.NodeProperties("ImageName"), "System")


            tabAutoGenerate.AddProperty(Me.NodeProperties("HasPasswords"), "System")
            tabAutoGenerate.AddProperty(Me.NodeProperties("IsCurrentProjectRoot"), "System")

        End Sub

        ''' <summary>
        ''' Starts from the base class's pages, then always appends Files and conditionally appends
        ''' Emails and Tasks, each resolved through the three-state switches. For example, a node
        ''' left Indeterminate under a parent whose ShowEmailsTab is Unchecked gets no Emails tab,
        ''' because ShowEmailsTabAsBoolean climbs to that parent and returns False.
        ''' </summary>
        Overrides Function GetPropertyTabPages(ByVal mgr As VeltaLiaPropertyTabManager) As VeltaLiaPropertyTabPageList

            GetPropertyTabPages = MyBase.GetPropertyTabPages(mgr)

            Dim tabOperations As New VeltaLiaPropertyTabPageUserControl()

            GetPropertyTabPages.AddUctTabPage("Files", mgr.TabPageCache, "Files", GetType(Aldenor.Qt.UI.Node.VeltaLiaTabPageUctFiles), -1)
            If ShowEmailsTabAsBoolean() Then
                GetPropertyTabPages.AddUctTabPage("Emails", mgr.TabPageCache, "Emails", GetType(Aldenor.Qt.UI.Node.VeltaLiaTabPageUctEmails), -1)
            End If
            If ShowTasksTabAsBoolean() Then
                GetPropertyTabPages.AddUctTabPage("Tasks", mgr.TabPageCache, "Tasks", GetType(Aldenor.Qt.Node.Tasks.VeltaLiaTabPageUctTasks), -1)
            End If

            ' A page named "Properties" is expected from the base class; when this node resolves
            ' ShowPropertiesTab to off it is removed, and if no such page exists nothing happens.
            If Not ShowPropertiesTabAsBoolean() Then
                Dim tabProperties As VeltaLiaPropertyTabPage = GetPropertyTabPages.FindByTabName("Properties")
                If tabProperties IsNot Nothing Then
                    GetPropertyTabPages.Remove(tabProperties)
                End If
            End If

            ' The Passwords page needs all three conditions: the node's HasPasswords flag, an
            ' available network and a project not marked LocalOnly. AndAlso short-circuits, so
            ' ParentProject is only read when the first two already hold.
            If HasPasswords.Value AndAlso VeltaLiaGlobals.Current.NetworkAvailable() AndAlso ParentProject.ProjectLocale <> VeltaLiaProjectLocale.LocalOnly Then
                GetPropertyTabPages.AddUctTabPage("Passwords", mgr.TabPageCache, "Passwords", GetType(Aldenor.Qt.UI.Node.VeltaLiaTabPageUctPasswordManager), -1)
            End If

        End Function

#End Region

#Region " OLD Properties "

        ''' <summary>
        ''' This and the Dx-valued properties below are created on first read and the same object is
        ''' returned afterwards, so handlers attached to it stay attached. Code inside the class
        ''' should read the property rather than the field, which may still be Nothing before the
        ''' first read.
        ''' </summary>
        Overridable ReadOnly Property QTNID() As VeltaLiaDxInteger
            Get
                If mvarQTNID Is Nothing Then
                    mvarQTNID = New VeltaLiaDxInteger()
                End If
                Return mvarQTNID
            End Get
        End Property

        ''' <summary>
        ''' Not cached: each read builds a new Dx string from the runtime type's short name, so a
        ''' subclass instance reports its own class name, and anything attached to one returned
        ''' object is gone on the next read.
        ''' </summary>
        Public ReadOnly Property QtNodeClass() As VeltaLiaDxString
            Get
                Return New VeltaLiaDxString(Me.GetType.Name)
            End Get
        End Property

        Public ReadOnly Property BeginPhase() As VeltaLiaDxInteger
            Get
                If mvarBeginPhase Is Nothing Then
                    mvarBeginPhase = New VeltaLiaDxInteger()
                End If
                Return mvarBeginPhase
            End Get
        End Property

        Public ReadOnly Property EndPhase() As VeltaLiaDxInteger
            Get
                If mvarEndPhase Is Nothing Then
                    mvarEndPhase = New VeltaLiaDxInteger()
                End If
                Return mvarEndPhase
            End Get
        End Property

        Public ReadOnly Property PreviousQtnid() As VeltaLiaDxInteger
            Get
                If mvarPreviousQtnid Is Nothing Then
                    mvarPreviousQtnid = New VeltaLiaDxInteger()
                End If
                Return mvarPreviousQtnid
            End Get
        End Property

        Public ReadOnly Property NextQtnid() As VeltaLiaDxInteger
            Get
                If mvarNextQtnid Is Nothing Then
                    mvarNextQtnid = New VeltaLiaDxInteger()
                End If
                Return mvarNextQtnid
            End Get
        End Property


        Public ReadOnly Property ExternalAlias() As VeltaLiaDxString
            Get
                If mvarExternalAlias Is Nothing Then
                    mvarExternalAlias = New VeltaLiaDxString()
                End If
                Return mvarExternalAlias
            End Get
        End Property

        Overridable ReadOnly Property NodeType() As VeltaLiaDxGraphNodeType
            Get
                If mvarNodeType Is Nothing Then
                    mvarNodeType = New VeltaLiaDxGraphNodeType()
                End If
                Return mvarNodeType
            End Get
        End Property

        Public ReadOnly Property HasPasswords() As VeltaLiaDxBoolean
            Get
                If mvarHasPasswords Is Nothing Then
                    mvarHasPasswords = New VeltaLiaDxBoolean()
                End If
                Return mvarHasPasswords
            End Get
        End Property

        Public ReadOnly Property IsCurrentProjectRoot() As VeltaLiaDxBoolean
            Get
                If mvarIsCurrentProjectRoot Is Nothing Then
                    mvarIsCurrentProjectRoot = New VeltaLiaDxBoolean
                End If
                Return mvarIsCurrentProjectRoot
            End Get
        End Property


        ''' <summary>
        ''' Returns the node name, so lists and debug views that call ToString show the name rather
        ''' than the type.
        ''' </summary>
        Overrides Function ToString() As String
            Return Me.Name.Value
        End Function

#End Region

#Region " Stencil Masters "


        ''' <summary>
        ''' Takes the NodeType Dx value's text and passes it through SwString.StrUncram for display.
        ''' </summary>
        Overridable ReadOnly Property NodeTypeFriendly() As String
            Get
                Return SwString.StrUncram(NodeType.ToString())
            End Get
        End Property

        Public Property StencilMaster() As VeltaLiaStencilMaster
            Get
                Return mvarStencilMaster
            End Get
            Set(ByVal Value As VeltaLiaStencilMaster)
                mvarStencilMaster = Value
            End Set
        End Property

#End Region

#Region " Parent Projects "

        ''' <summary>
        ''' ParentProject and Project read and write the same field, so setting either one changes
        ''' both; the file manager, however, is bound to a project only in the constructor.
        ''' </summary>
        Public Property ParentProject() As VeltaLiaProject
            Get
                Return mvarParentProject
            End Get
            Set(ByVal Value As VeltaLiaProject)
                mvarParentProject = Value
            End Set
        End Property

#End Region

#Region " Node Image "

        ''' <summary>
        ''' When a stencil master is set, its ImageName is copied into the Dx value on every read,
        ''' overwriting any value assigned directly; without a master the stored value, "Node" from
        ''' the constructor, is returned unchanged.
        ''' </summary>
        Overridable ReadOnly Property ImageName() As VeltaLiaDxString
            Get
                If mvarImageName Is Nothing Then mvarImageName = New VeltaLiaDxString()

                If Not mvarStencilMaster Is Nothing Then
                    mvarImageName.Value = mvarStencilMaster.ImageName
                End If

                Return mvarImageName
            End Get

        End Property

#End Region

#Region " Parent Nodes "

        ''' <summary>
        ''' The setter only stores the reference; it does not add this node to the new parent's
        ''' child list or remove it from the old one. AddChildNode and RemoveChildNode do that list
        ''' work and then call this setter.
        ''' </summary>
        Overridable Property ParentNode() As VeltaLiaGraphNode
            Get
                Return mvarParentNode
            End Get
            Set(ByVal Value As VeltaLiaGraphNode)

                ' 2006-12-29
                RaiseEvent ParentNodeChanging(Me, New EventArgs)
                ' End added 2006-12-29
                mvarParentNode = Value
                ' 2006-12-29
                RaiseEvent ParentNodeChanged(Me, New EventArgs)
                ' End added 2006-12-29


            End Set
        End Property

        ''' <summary>
        ''' Derived from ImageName: an image name of "Node" gives the key "Node_Selected".
        ''' </summary>
        Overridable ReadOnly Property DefaultImageKey() As String
            Get
                Return ImageName.Value & "_Selected"
            End Get
        End Property

        ''' <summary>
        ''' Requires ParentProject to be set. With no image list the index is 0; otherwise it is the
        ''' position of DefaultImageKey in that list, and ImageList.ImageCollection.IndexOfKey
        ''' returns -1 when no image has that key.
        ''' </summary>
        Overridable ReadOnly Property DefaultImageIndex() As Integer
            Get
                If ParentProject.NodeImageList Is Nothing Then
                    Return 0
                Else
                    Return ParentProject.NodeImageList.Images.IndexOfKey(DefaultImageKey)
                End If

            End Get
        End Property

#End Region

#Region " Treeview Nodes "

        ''' <summary>
        ''' Back-reference to the tree view item showing this node; only stored here and not kept in
        ''' step with ParentNode or the child list by this class.
        ''' </summary>
        Public Property TreeNode() As VeltaLiaTreeNode
            Get
                Return mvarTreeNode
            End Get
            Set(ByVal Value As VeltaLiaTreeNode)
                mvarTreeNode = Value
            End Set
        End Property

        Public Property IsExpanded() As Boolean
            Get
                Return mvarIsExpanded
            End Get
            Set(ByVal Value As Boolean)
                mvarIsExpanded = Value
            End Set
        End Property

#End Region

#Region " Server "

        ''' <summary>
        ''' Plain flags with no side effects; this class never reads NeedsUploading or
        ''' NeedsDownloading itself.
        ''' </summary>
        Public Property NeedsUploading() As Boolean
            Get
                Return mvarNeedsUploading
            End Get
            Set(ByVal Value As Boolean)
                mvarNeedsUploading = Value
            End Set
        End Property

        Public Property NeedsDownloading() As Boolean
            Get
                Return mvarNeedsDownloading
            End Get
            Set(ByVal Value As Boolean)
                mvarNeedsDownloading = Value
            End Set
        End Property

#End Region

#Region " NodeSets "

        ''' <summary>
        ''' Set names not listed fall to Case Else, so every node belongs to them. The device
        ''' sub-sets assume a Device-typed node is a VeltaLiaDeviceNode, because CastToDeviceNode
        ''' returns Nothing otherwise.
        ''' </summary>
        Overridable Function IsInGraphNodeSet(ByVal intGraphNodeSetName As VeltaLiaGraphNodeSetName) As Boolean
            Select Case intGraphNodeSetName

                Case VeltaLiaGraphNodeSetName.Folders
                    Return (Me.NodeType.Value = VeltaLiaGraphNodeType.Folder)

                Case VeltaLiaGraphNodeSetName.Systems
                    Return (Me.NodeType.Value = VeltaLiaGraphNodeType.System)

                Case VeltaLiaGraphNodeSetName.Devices
                    Return (Me.NodeType.Value = VeltaLiaGraphNodeType.Device)

                Case VeltaLiaGraphNodeSetName.AsdDevices
                    Return (Me.NodeType.Value = VeltaLiaGraphNodeType.Device AndAlso Me.CastToDeviceNode.IsAsdDevice)

                Case VeltaLiaGraphNodeSetName.GcmDevices
                    Return (Me.NodeType.Value = VeltaLiaGraphNodeType.Device AndAlso Me.CastToDeviceNode.IsGcmDevice)

                Case VeltaLiaGraphNodeSetName.BacnetDevices
                    Return (Me.NodeType.Value = VeltaLiaGraphNodeType.Device AndAlso Me.CastToDeviceNode.IsBacnetDevice)

                Case VeltaLiaGraphNodeSetName.LonNodes
                    Return (Me.NodeType.Value = VeltaLiaGraphNodeType.Device AndAlso Me.CastToDeviceNode.IsLonNode)

                Case VeltaLiaGraphNodeSetName.LonDevices
                    Return (Me.NodeType.Value = VeltaLiaGraphNodeType.Device AndAlso Me.CastToDeviceNode.IsLonDevice)

                Case VeltaLiaGraphNodeSetName.Screens
                    Return (Me.NodeType.Value = VeltaLiaGraphNodeType.Screen)

                Case VeltaLiaGraphNodeSetName.Buses
                    Return (Me.NodeType.Value = VeltaLiaGraphNodeType.Bus)

                Case VeltaLiaGraphNodeSetName.DeviceOrScreens
                    Return (Me.NodeType.Value = VeltaLiaGraphNodeType.Device OrElse Me.NodeType.Value = VeltaLiaGraphNodeType.Screen)

                ' This set is decided by interface rather than NodeType: ImplementsInterface is
                ' called with the interface name as a string, so any node class implementing it
                ' qualifies whatever its type.
                Case VeltaLiaGraphNodeSetName.PublicEthernet

                    Return ImplementsInterface("VeltaLiaDevicePublicEthernetInterface")

                Case Else
                    Return True

            End Select

        End Function

#End Region

#Region " Tabs Shown "

        Public Property ShowEmailsTab() As CheckState
            Get
                Return mvarShowEmailsTab
            End Get
            Set(ByVal Value As CheckState)
                mvarShowEmailsTab = Value
            End Set
        End Property

        ''' <summary>
        ''' Resolves the three-state switch by climbing parents until one is not Indeterminate.
        ''' Example: a node and its parent Indeterminate and the grandparent Unchecked gives False;
        ''' if every node up to the root is Indeterminate, the root returns True. The Tasks and
        ''' Properties versions below follow the same walk.
        ''' </summary>
        Public Function ShowEmailsTabAsBoolean() As Boolean
            If ShowEmailsTab <> CheckState.Indeterminate Then
                Return ShowEmailsTab = CheckState.Checked
            Else
                If ParentNode Is Nothing Then
                    Return True
                Else
                    Return ParentNode.ShowEmailsTabAsBoolean
                End If
            End If
        End Function

        Public Property ShowTasksTab() As CheckState
            Get
                Return mvarShowTasksTab
            End Get
            Set(ByVal Value As CheckState)
                mvarShowTasksTab = Value
            End Set
        End Property

        Public Function ShowTasksTabAsBoolean() As Boolean
            If ShowTasksTab <> CheckState.Indeterminate Then
                Return ShowTasksTab = CheckState.Checked
            Else
                If ParentNode Is Nothing Then
                    Return True
                Else
                    Return ParentNode.ShowTasksTabAsBoolean
                End If
            End If
        End Function

        Public Property ShowPropertiesTab() As CheckState
            Get
                Return mvarShowPropertiesTab
            End Get
            Set(ByVal Value As CheckState)
                mvarShowPropertiesTab = Value
            End Set
        End Property

        Public Function ShowPropertiesTabAsBoolean() As Boolean
            If ShowPropertiesTab <> CheckState.Indeterminate Then
                Return ShowPropertiesTab = CheckState.Checked
            Else
                If ParentNode Is Nothing Then
                    Return True
                Else
                    Return ParentNode.ShowPropertiesTabAsBoolean
                End If
            End If
        End Function

        ''' <summary>
        ''' Raises the same pair of events as the ParentNode setter without assigning anything, for
        ''' callers that need listeners told about a parent change without going through the setter.
        ''' </summary>
        Public Sub RaiseParentNodeChangingEvent()
            RaiseEvent ParentNodeChanging(Me, New EventArgs)
        End Sub

        Public Sub RaiseParentNodeChangedEvent()
            RaiseEvent ParentNodeChanged(Me, New EventArgs)
        End Sub


#End Region

#Region " File Manager "

        ''' <summary>
        ''' Nothing when the node was created without a project; see the constructor.
        ''' </summary>
        Overridable ReadOnly Property FileManager() As VeltaLiaFileManager
            Get
                Return mvarFileManager
            End Get
        End Property

#End Region

#Region " Email Manager "

        ''' <summary>
        ''' Lazily recreates the manager if the field is empty, but GetEmailList and AddEmail use
        ''' the field directly, relying on the constructor having always created it.
        ''' </summary>
        Overridable ReadOnly Property EmailManager() As VeltaLiaEmailManager
            Get
                If mvarEmailManager Is Nothing Then
                    mvarEmailManager = New VeltaLiaEmailManager(Me)
                End If
                Return mvarEmailManager
            End Get
        End Property

#End Region

#Region " Task Manager "

        Overridable ReadOnly Property TaskManager() As VeltaLiaTaskManager
            Get
                Return mvarTaskManager
            End Get
        End Property

#End Region

#Region " Password Manager "

        Overridable ReadOnly Property PasswordManager() As VeltaLiaPasswordManager
            Get
                Return mvarPasswordManager
            End Get
        End Property

#End Region

#Region " Data Managers "

        ''' <summary>
        ''' Returns the file, email and task managers in that order; the password manager is not
        ''' part of this list. With no project the first entry is Nothing.
        ''' </summary>
        Overridable Function GetDataManagers() As List(Of IVeltaLiaNodeDataManager)

            ' Return a collection of data managers. We use this to handle export/import, 
            ' but you could add it in other places.
            GetDataManagers = New List(Of IVeltaLiaNodeDataManager)
            GetDataManagers.Add(FileManager)
            GetDataManagers.Add(EmailManager)
            GetDataManagers.Add(TaskManager)

        End Function

#End Region

#Region " Files "

        ''' <summary>
        ''' Counts only the statuses GetFileList(True) keeps, then adds each child's count
        ''' recursively when asked. Example: 3 real files here and children holding 2 and 0 give 5
        ''' with children included, 3 without.
        ''' </summary>
        Function GetFileCountTotal(ByVal boolIncludeChildren As Boolean) As Integer

            GetFileCountTotal = GetFileList(True).Count

            If boolIncludeChildren Then
                For Each node As VeltaLiaGraphNode In Me.ChildNodes
                    GetFileCountTotal += node.GetFileCountTotal(boolIncludeChildren)
                Next
            End If

        End Function

        ''' <summary>
        ''' With boolOnlyRealFiles, only the files here (NewFile, Normal) and NewFileCreated,
        ''' MovedFromLocalServer and UploadedToServer files are kept. Every other status, including
        ''' ones not listed, is dropped. A non-empty strFileType keeps exact matches only and may
        ''' return an empty list.
        ''' </summary>
        Function GetFileList( _
            Optional ByVal boolOnlyRealFiles As Boolean = False, _
            Optional ByVal strFilePattern As String = "", _
            Optional ByVal strFileType As String = "") As VeltaLiaFileList

            ' 2007-03-16
            ' Get the files, remove the ones we don't want to show
            Dim listAllFiles As VeltaLiaFileList = Me.FileManager.GetFileList
            Dim listTypeFilteredFiles As VeltaLiaFileList

            Dim listRealFiles As VeltaLiaFileList

            ' With all statuses wanted, the object returned by FileManager.GetFileList is passed
            ' straight on, and when no type or pattern filter is given either, that same list
            ' object is what the caller receives.
            If boolOnlyRealFiles = False Then
                listRealFiles = listAllFiles
            Else
                listRealFiles = New VeltaLiaFileList
                For Each qtFileNode As VeltaLiaFileNode In listAllFiles
                    Select Case qtFileNode.FileStatus.Value
                        Case VeltaLiaFileStatus.DownloadedFromServer, _
                             VeltaLiaFileStatus.WasBackedUpPhysicalNowAdded, _
                             VeltaLiaFileStatus.WasBackedUpPhysicalNowRemoved

                            ' Do nothing

                        Case VeltaLiaFileStatus.RemovedFromNodeLocalAdded, _
                             VeltaLiaFileStatus.RemovedFromNodeServerUnknown

                            ' Do nothing, it's not really here

                        Case VeltaLiaFileStatus.NewFile, VeltaLiaFileStatus.Normal, VeltaLiaFileStatus.NewFileCreated, _
                             VeltaLiaFileStatus.MovedFromLocalServer, _
                             VeltaLiaFileStatus.UploadedToServer

                            listRealFiles.Add(qtFileNode)

                    End Select
                Next
            End If

            ' 2007-03-20
            ' Modified to return an empty list if no match
            If strFileType = String.Empty Then
                listTypeFilteredFiles = listRealFiles
            Else
                listTypeFilteredFiles = New VeltaLiaFileList
                For Each qtFileNode As VeltaLiaFileNode In listRealFiles
                    ' 2007-03-26 
                    ' Tell it which file type we are looking for...
                    If qtFileNode.GetFileType(Nothing) = strFileType Then
                        listTypeFilteredFiles.Add(qtFileNode)
                    End If
                Next
            End If
            ' End Added 2007-03-16

            ' 2007-03-16
            ' Stop here if all files will be added
            If strFilePattern = "*.*" OrElse strFilePattern = String.Empty Then Return listTypeFilteredFiles

            GetFileList = New VeltaLiaFileList
            For Each qtFileNode As VeltaLiaFileNode In listTypeFilteredFiles
                If qtFileNode.GetFileName Like strFilePattern Then
                    GetFileList.Add(qtFileNode)
                End If
            Next

        End Function

        ''' <summary>
        ''' Maps a backslash path to each node's file list. The starting node is called with an
        ''' empty path and gets the key "\", without its own name; each child is called with its
        ''' parent's path and appends its own name, so a child "Plant" becomes "\Plant\" and its
        ''' child "Pump" becomes "\Plant\Pump\". Passing no dictionary starts a new one.
        ''' </summary>
        Public Function GetFileListDictionary( _
                ByVal boolRecursive As Boolean, _
                Optional ByVal strPath As String = "", Optional ByVal fileDictionary As Dictionary(Of String, VeltaLiaFileList) = Nothing) As Dictionary(Of String, VeltaLiaFileList)

            If strPath = String.Empty Then
                strPath = "\"
            Else
                strPath = strPath & Me.Name.Value & "\"
            End If

            If fileDictionary Is Nothing Then
                fileDictionary = New Dictionary(Of String, VeltaLiaFileList)
            End If

            Dim listFiles As VeltaLiaFileList
            Dim intIndex As Integer = 1
            Dim strNewKey As String = strPath
            ' Keeps Dictionary.Add from throwing on siblings with the same name: the first
            ' "\Plant\" keeps that key, the second becomes "\Plant\-1", a third "\Plant\-2".
            Do While fileDictionary.ContainsKey(strNewKey)
                strNewKey = strPath & "-" & intIndex
                intIndex += 1
            Loop

            listFiles = Me.GetFileList
            fileDictionary.Add(strNewKey, listFiles)

            ' Children receive strPath, not the suffixed key, so the descendants of two same-named
            ' siblings share one prefix and are told apart by suffixes of their own.
            If boolRecursive Then
                For Each childNode As VeltaLiaGraphNode In Me.ChildNodes
                    childNode.GetFileListDictionary(boolRecursive, strPath, fileDictionary)
                Next
            End If


            Return fileDictionary

            '1 First add the files for the current node...
            '2 then Cycle through each of the child nodes
            '3 Call GetFileListDictionary on each one.

        End Function

        ''' <summary>
        ''' Asks the file manager for the folder path without the option used by the overload below
        ''' to make sure the folder exists; the overload exposes that option and the trailing slash
        ''' choice.
        ''' </summary>
        Function GetFileSystemCurrentFolder() As String
            Return Me.FileManager.GetNodeFolderPath(False, True, "")
        End Function

        Function GetFileSystemCurrentFolder( _
                ByVal boolIncludeTrailingSlash As Boolean, _
                Optional ByVal boolEnsureExists As Boolean = False _
                ) As String

            Dim strFolder As String = String.Empty

            Dim strBasePath As String = Me.FileManager.GetNodeFolderPath(boolEnsureExists, True, "")

            If boolIncludeTrailingSlash Then
                Return SwFile.FileSpecWithTrailingSlash(strBasePath)
            Else
                Return SwFile.FileSpecWithoutTrailingSlash(strBasePath)
            End If

        End Function

        ''' <summary>
        ''' Both overloads pass False as the final argument to AddFileToNode, where the clipboard
        ''' and drop handlers pass True.
        ''' </summary>
        Overridable Function AddFile(ByVal strFileName As String, ByVal callback As SwFile.FileSaveCallback, Optional ByVal boolOverwrite As Boolean = False) As String

            Return Me.FileManager.AddFileToNode(strFileName, callback, boolOverwrite, False)

        End Function

        Overridable Function AddFile(ByVal qtFile As VeltaLiaFileNode, ByVal callback As SwFile.FileSaveCallback, Optional ByVal boolOverwrite As Boolean = False) As String

            Return Me.FileManager.AddFileToNode(qtFile, callback, boolOverwrite, False)

        End Function

        Public Function GetManagedFileFullPath(ByVal strManagedFileName As String, Optional ByVal boolEnsureFoldersExist As Boolean = True) As String

            Return Me.FileManager.GetNodeManagedFile(strManagedFileName, boolEnsureFoldersExist)

        End Function

        ''' <summary>
        ''' strError is cleared and nothing assigns it afterwards, so callers always get an empty
        ''' error string back from this method.
        ''' </summary>
        Public Function GetManagedFolderFullPath(ByVal strManagedFolderName As String, _
                                                Optional ByVal boolWithTrailingSlash As Boolean = True, _
                                                Optional ByVal boolEnsureFoldersExist As Boolean = True, _
                                                Optional ByRef strError As String = "") As String
            strError = String.Empty


            Return Me.FileManager.GetNodeManagedFolder(strManagedFolderName, boolEnsureFoldersExist, boolWithTrailingSlash)


        End Function

        ''' <summary>
        ''' Returns an empty string without doing anything when the project is LocalOnly or the
        ''' network is down, so callers can't tell those cases apart from a successful download.
        ''' Otherwise it downloads data for every descendant plus this node, added last, and shows
        ''' any error before returning it.
        ''' </summary>
        Function DownloadAllFiles() As String

            If ParentProject.ProjectLocale = VeltaLiaProjectLocale.LocalOnly Then Return String.Empty
            If Not VeltaLiaGlobals.Current.NetworkAvailable() Then Return String.Empty


            Dim listChildNodes As VeltaLiaGraphNodeList = Me.GetDescendentChildren(False)
            listChildNodes.Add(Me)

            Dim strError As String = String.Empty


            Dim nodeMessages As SwMessageCollection = New SwMessageCollection

            strError = VeltaLiaProjectManager.DownloadDataForNodeList(ParentProject, _
                                                                  listChildNodes, True)

            If strError <> String.Empty Then

                VeltaLiaMessageBox.ShowError("Error downloading files: " & strError)

            End If

            Return strError

        End Function

#End Region

#Region " Emails "

        ''' <summary>
        ''' Counts every email the manager lists, then adds each child's count recursively when
        ''' boolIncludeChildren is set.
        ''' </summary>
        Public Function GetEmailCountTotal(ByVal boolIncludeChildren As Boolean) As Integer

            GetEmailCountTotal = GetEmailList.Count

            If boolIncludeChildren Then
                For Each node As VeltaLiaGraphNode In Me.ChildNodes
                    GetEmailCountTotal += node.GetEmailCountTotal(boolIncludeChildren)
                Next
            End If

        End Function

        Public Function GetEmailList() As VeltaLiaEmailList
            Return Me.mvarEmailManager.GetEmailList
        End Function

        ''' <summary>
        ''' Same key scheme as GetFileListDictionary, but the dictionary must be supplied, since
        ''' ContainsKey is called on it without a check.
        ''' </summary>
        Public Function GetEmailList(ByVal boolRecursive As Boolean, ByVal strPath As String, _
                                       ByVal emailDictionary As Dictionary(Of String, VeltaLiaEmailList)) As Dictionary(Of String, VeltaLiaEmailList)


            If strPath = String.Empty Then
                strPath = "\"
            Else
                strPath = strPath & Me.Name.Value & "\"
            End If

            Dim listEmails As VeltaLiaEmailList
            Dim intIndex As Integer = 1
            Dim strNewKey As String = strPath
            Do While emailDictionary.ContainsKey(strNewKey)
                strNewKey = strPath & "-" & intIndex
                intIndex += 1
            Loop

            listEmails = Me.GetEmailList
            emailDictionary.Add(strNewKey, listEmails)

            If boolRecursive Then
                For Each childNode As VeltaLiaGraphNode In Me.ChildNodes
                    childNode.GetEmailList(boolRecursive, strPath, emailDictionary)
                Next
            End If

            Return emailDictionary

            '1 First add the emails for the current node...
            '2 then Cycle through each of the child nodes
            '3 Call GetEmailList on each one.

        End Function

        Function AddEmail(ByVal strFileName As String) As String
            Return Me.mvarEmailManager.AddEmail(strFileName)
        End Function

        Function AddEmail(ByVal email As Microsoft.Office.Interop.Outlook.MailItem) As String
            Return Me.mvarEmailManager.AddEmail(email)
        End Function

        Function AddEmail(ByVal qtEmail As VeltaLiaEmailNode) As String
            Return Me.mvarEmailManager.AddEmail(qtEmail)
        End Function

#End Region

#Region " Tasks "

        Public Function GetTaskList() As VeltaLiaTaskList
            Return Me.TaskManager.GetTaskList()
        End Function


        ''' <summary>
        ''' Same key scheme as GetFileListDictionary; the task list is read before the key is
        ''' chosen, which does not change the result. The dictionary must be supplied by the caller.
        ''' </summary>
        Public Sub PopulateTaskDictionary(ByVal boolRecursive As Boolean, ByVal strPath As String, _
                                              ByVal taskDictionary As Dictionary(Of String, VeltaLiaTaskList))

            If strPath = String.Empty Then
                strPath = "\"
            Else
                strPath = strPath & Me.Name.Value & "\"
            End If

            Dim listTasks As VeltaLiaTaskList
            Dim intIndex As Integer = 1
            Dim strNewKey As String = strPath

            listTasks = Me.GetTaskList()

            Do While taskDictionary.ContainsKey(strNewKey)
                strNewKey = strPath & "-" & intIndex
                intIndex += 1
            Loop

            taskDictionary.Add(strNewKey, listTasks)

            If boolRecursive Then
                For Each childNode As VeltaLiaGraphNode In Me.ChildNodes
                    childNode.PopulateTaskDictionary(boolRecursive, strPath, taskDictionary)
                Next
            End If

        End Sub

#End Region

        ''' <summary>
        ''' Only raises RefreshNode; it does not reload files, emails or tasks.
        ''' </summary>
        Overridable Sub Refresh()
            RaiseEvent RefreshNode(Me, New EventArgs())
        End Sub

#Region " Expansion "

        ''' <summary>
        ''' Raises ExpandNode for this node first and then climbs. Example: for C under B under A,
        ''' Expand(True) on C raises the event for C, then B, then A; Expand() raises it for C only.
        ''' </summary>
        Overridable Sub Expand(Optional ByVal boolExpandAllParents As Boolean = False)

            RaiseEvent ExpandNode(Me, New EventArgs)

            If boolExpandAllParents AndAlso Me.ParentNode IsNot Nothing Then
                Me.ParentNode.Expand(boolExpandAllParents)
            End If

        End Sub

#End Region

#Region " Child nodes "

        ''' <summary>
        ''' Private access to the live list; outside code gets copies through GetChildNodes or
        ''' counts through GetChildNodeCount.
        ''' </summary>
        Private ReadOnly Property ChildNodes() As VeltaLiaGraphNodeList
            Get
                Return mvarChildNodes
            End Get
        End Property

        Function GetChildNodeCount() As Integer
            Return mvarChildNodes.Count
        End Function

        Function GetChildNodes() As VeltaLiaGraphNodeList

            GetChildNodes = New VeltaLiaGraphNodeList
            GetChildNodes.AddRange(ChildNodes)

        End Function

        ''' <summary>
        ''' Returns a new list holding the children whose runtime type is TData or derives from it,
        ''' in child order. Example: asking for device nodes under a folder with a device, a bus and
        ''' another device returns the two devices.
        ''' </summary>
        Function GetChildNodes(Of TData As VeltaLiaGraphNode, TList As {List(Of TData), New})() As TList
            GetChildNodes = New TList
            Dim childType As Type = GetType(TData)

            For Each node As VeltaLiaGraphNode In ChildNodes
                If SwType.IsSameClassOrSubclass(node, childType) Then
                    GetChildNodes.Add(DirectCast(node, TData))
                End If
            Next

        End Function

        ''' <summary>
        ''' Null nodes are ignored. Above and Below place the node next to qtnMoveRelativeTo and
        ''' fall back to appending when that node is not a child; Top inserts first; Bottom, None
        ''' and Child append. The node is not removed from any previous parent's list here, so a
        ''' node being moved must be removed from its old parent first.
        ''' </summary>
        Overridable Sub AddChildNode(ByVal qtNodeToAdd As VeltaLiaGraphNode, _
                                     Optional ByVal intMovePosition As VeltaLiaNodeMovePosition = VeltaLiaNodeMovePosition.None, _
                                     Optional ByVal qtnMoveRelativeTo As VeltaLiaGraphNode = Nothing)

            If qtNodeToAdd Is Nothing Then Exit Sub

            Select Case intMovePosition

                Case VeltaLiaNodeMovePosition.Above
                    ' Set it to avoid warning, only intIndex is used.
                    Dim intIndex As Integer = -1

                    ' IndexOf is wrapped so any exception while locating the reference node is
                    ' treated the same as not found.
                    Try
                        intIndex = ChildNodes.IndexOf(qtnMoveRelativeTo)
                    Catch ex As Exception
                        intIndex = -1
                    End Try

                    If intIndex = -1 Then
                        ChildNodes.Add(qtNodeToAdd)
                    Else
                        ChildNodes.Insert(intIndex, qtNodeToAdd)
                    End If

                Case VeltaLiaNodeMovePosition.Below
                    ' Set it to avoid warning, only intIndex is used.
                    Dim intIndex As Integer = -1

                    Try
                        intIndex = ChildNodes.IndexOf(qtnMoveRelativeTo)
                    Catch ex As Exception
                        intIndex = -1
                    End Try

                    If intIndex = -1 Then
                        ChildNodes.Add(qtNodeToAdd)
                    Else
                        ' Example: children [A, B, C] and Below B gives index 1, so the new node
                        ' is inserted at 2: [A, B, X, C]; Above B would insert at 1: [A, X, B, C].
                        ChildNodes.Insert(intIndex + 1, qtNodeToAdd)
                    End If

                Case VeltaLiaNodeMovePosition.Top
                    ChildNodes.Insert(0, qtNodeToAdd)

                Case VeltaLiaNodeMovePosition.Bottom
                    ChildNodes.Add(qtNodeToAdd)

                Case VeltaLiaNodeMovePosition.None, VeltaLiaNodeMovePosition.Child
                    ChildNodes.Add(qtNodeToAdd)

            End Select

            ' ParentNode is set after the node is in the list, so ParentNodeChanged handlers
            ' already see it among this node's children.
            qtNodeToAdd.ParentNode = Me

        End Sub

        ''' <summary>
        ''' A node that is not a direct child is left untouched, including its ParentNode; otherwise
        ''' it is removed and its parent cleared, which raises the parent-change events.
        ''' </summary>
        Overridable Sub RemoveChildNode(ByVal qtnNode As VeltaLiaGraphNode)
            If ChildNodes.Contains(qtnNode) Then
                ChildNodes.Remove(qtnNode)
                qtnNode.ParentNode = Nothing
            End If
        End Sub

#End Region

#Region " Node Hierarchy Checks "

        ''' <summary>
        ''' Return Nothing from a Boolean function yields False, so all four hooks answer False
        ''' unless a subclass overrides them.
        ''' </summary>
        Protected Overridable Function IsValidChild(ByVal master As VeltaLiaStencilMaster) As Boolean
            Return Nothing
        End Function

        Protected Overridable Function IsNotValidChild(ByVal master As VeltaLiaStencilMaster) As Boolean
            Return Nothing
        End Function

        Protected Overridable Function IsValidParent(ByVal qtnParent As VeltaLiaGraphNode) As Boolean
            Return Nothing
        End Function

        Protected Overridable Function IsNotValidParent(ByVal qtnParent As VeltaLiaGraphNode) As Boolean
            Return Nothing
        End Function

        ''' <summary>
        ''' Base nodes can be dragged; subclasses return True to forbid it.
        ''' </summary>
        Overridable Function DontAllowDrag() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' A group master is valid when any of its members is valid here. A plain master needs a
        ''' SampleInstance to consult, since the node's type only knows half the rule: the target's
        ''' IsValidChild and the sample's IsValidParent can each allow, and either negative hook
        ''' vetoes.
        ''' </summary>
        Function IsValidDropTarget(ByVal master As VeltaLiaStencilMaster, _
                                   Optional ByVal boolCheckFolderGroup As Boolean = True) As Boolean
            If master Is Nothing Then
                Return False
            ElseIf master.IsGroup Then
                Return GetValidMasterFromMasterGroup(master) IsNot Nothing
            ElseIf master.SampleInstance Is Nothing Then
                Return False
            Else
                ' Example: if this node's IsValidChild is False but the sample's IsValidParent(Me)
                ' is True, and neither IsNotValidChild nor IsNotValidParent is True, the drop is
                ' allowed; any True veto makes it False regardless.
                IsValidDropTarget = (IsValidChild(master) OrElse master.SampleInstance.IsValidParent(Me)) AndAlso _
                                    Not (IsNotValidChild(master) OrElse master.SampleInstance.IsNotValidParent(Me))

                ' Fallback for masters listed in the "FolderGroup" group: if this node rejects the
                ' master itself but accepts some member of that group, the drop is still allowed.
                ' Passing False on the inner call stops this fallback from repeating.
                If Not IsValidDropTarget AndAlso Not master.IsGroup AndAlso boolCheckFolderGroup Then

                    Dim masterGroup As VeltaLiaStencilMaster = VeltaLiaStencilMasterList.FindStencilMasterByName("FolderGroup")

                    For Each strGroupName As String In masterGroup.GroupMasterNames
                        If strGroupName = master.StencilMasterName Then
                            IsValidDropTarget = Me.IsValidDropTarget(masterGroup, False)
                            Exit For
                        End If
                    Next

                End If

            End If
        End Function

        ''' <summary>
        ''' Walks the group's member names in order and returns the first master that this node
        ''' accepts directly, without the folder-group fallback; names missing from the stencil
        ''' master list are skipped, and Nothing means no member fits.
        ''' </summary>
        Function GetValidMasterFromMasterGroup(ByVal masterGroup As VeltaLiaStencilMaster) As VeltaLiaStencilMaster
            If Not masterGroup.IsGroup Then Return Nothing

            Dim targetList As VeltaLiaStencilMasterList = VeltaLiaStencilMasterList.GetStencilMasterList()
            Dim testMaster As VeltaLiaStencilMaster

            For Each strGroupName As String In masterGroup.GroupMasterNames
                testMaster = targetList.FindMasterByName(strGroupName)
                If Not testMaster Is Nothing Then
                    If Me.IsValidDropTarget(testMaster, False) Then
                        Return testMaster
                    End If
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' True only when the master is rejected on its own but accepted through the folder-group
        ''' fallback. Example: a folder-type master this node refuses, while another member of
        ''' FolderGroup is accepted, needs converting.
        ''' </summary>
        Function StencilNeedsConverting(ByVal stencilMaster As VeltaLiaStencilMaster) As Boolean
            Return (Not IsValidDropTarget(stencilMaster, False) AndAlso IsValidDropTarget(stencilMaster))
        End Function

        ''' <summary>
        ''' True when this node accepts at least one member of the "FolderGroup" group; the drop
        ''' import uses this to decide whether dropped folders may become child nodes.
        ''' </summary>
        Overridable Function IsFolderValidChild() As Boolean
            IsFolderValidChild = Me.IsValidDropTarget(VeltaLiaStencilMasterList.GetStencilMasterList().FindMasterByName("FolderGroup"))
        End Function

        ''' <summary>
        ''' Requires both the Device node type and a VeltaLiaDeviceNode instance, the same test
        ''' CastToDeviceNode uses.
        ''' </summary>
        Function IsDeviceNode() As Boolean
            Return (Me.NodeType.Value = VeltaLiaGraphNodeType.Device AndAlso SwType.IsSameClassOrSubclass(Me, GetType(VeltaLiaDeviceNode)))
        End Function

        ''' <summary>
        ''' Returns Nothing unless NodeType is Device and the instance is a VeltaLiaDeviceNode or a
        ''' subclass. CastToBus works the same way for Bus.
        ''' </summary>
        Function CastToDeviceNode() As VeltaLiaDeviceNode

            CastToDeviceNode = Nothing

            If Not (Me.NodeType.Value = VeltaLiaGraphNodeType.Device AndAlso SwType.IsSameClassOrSubclass(Me, GetType(VeltaLiaDeviceNode))) Then
                Exit Function
            End If

            Return DirectCast(Me, VeltaLiaDeviceNode)

        End Function

        ''' <summary>
        ''' Checks only the runtime type; unlike the device and bus checks, NodeType is not
        ''' consulted.
        ''' </summary>
        Function IsEngineeringNode() As Boolean
            Return SwType.IsSameClassOrSubclass(Me, GetType(VeltaLiaEngineeringNode))
        End Function

        Function CastToEngineeringNode() As VeltaLiaEngineeringNode

            CastToEngineeringNode = Nothing

            If Not IsEngineeringNode() Then
                Exit Function
            End If

            Return DirectCast(Me, VeltaLiaEngineeringNode)

        End Function

        Function CastToBus() As VeltaLiaBusNode

            CastToBus = Nothing

            If Not (Me.NodeType.Value = VeltaLiaGraphNodeType.Bus AndAlso SwType.IsSameClassOrSubclass(Me, GetType(VeltaLiaBusNode))) Then
                Exit Function
            End If

            Return DirectCast(Me, VeltaLiaBusNode)

        End Function

#End Region

#Region " Find Child Node Of Type "

        ''' <summary>
        ''' Depth-first: each child that is a device node is added, then its own subtree is searched
        ''' too, so devices nested under devices are included unless only direct children are
        ''' requested.
        ''' </summary>
        Overridable Function GetDescendentDevices(Optional ByVal boolDirectChildrenOnly As Boolean = False) As VeltaLiaDeviceList

            GetDescendentDevices = New VeltaLiaDeviceList

            For Each childNode As VeltaLiaGraphNode In Me.ChildNodes
                If TypeOf childNode Is VeltaLiaDeviceNode Then
                    GetDescendentDevices.Add(DirectCast(childNode, VeltaLiaDeviceNode))
                End If

                If boolDirectChildrenOnly = False Then
                    GetDescendentDevices.AddRange(childNode.GetDescendentDevices(False))
                End If

            Next

        End Function

        ''' <summary>
        ''' Checks whether qtGraphNode lies anywhere below this node, matching by QTNID rather than
        ''' by reference. Example: with B a child of A, A.IsDescendentOf(B) is True and
        ''' B.IsDescendentOf(A) is False.
        ''' </summary>
        Overridable Function IsDescendentOf(ByVal qtGraphNode As VeltaLiaGraphNode) As Boolean

            For Each childNode As VeltaLiaGraphNode In Me.ChildNodes
                If childNode.QTNID.Value = qtGraphNode.QTNID.Value Then Return True
                If childNode.IsDescendentOf(qtGraphNode) Then Return True
            Next

            Return False

        End Function

        ''' <summary>
        ''' Pre-order: each child is followed by its whole subtree before the next child. Example: A
        ''' with children B (child D) and C gives [B, D, C]; with boolDirectChildrenOnly it gives
        ''' [B, C].
        ''' </summary>
        Overridable Function GetDescendentChildren(ByVal boolDirectChildrenOnly As Boolean) As VeltaLiaGraphNodeList

            GetDescendentChildren = New VeltaLiaGraphNodeList

            For Each childNode As VeltaLiaGraphNode In Me.ChildNodes
                GetDescendentChildren.Add(childNode)
                If Not boolDirectChildrenOnly Then
                    GetDescendentChildren.AddRange(childNode.GetDescendentChildren(False))
                End If
            Next


        End Function

        ''' <summary>
        ''' Case-insensitive name match through ToLower on both sides, depth-first, returning the
        ''' first hit. A child whose name matches but whose type does not is skipped, and its
        ''' subtree is still searched.
        ''' </summary>
        Overloads Overridable Function FindNodeByNameAndType(Of T As VeltaLiaGraphNode)(ByVal strNodeName As String, ByVal boolDirectChildrenOnly As Boolean) As T

            strNodeName = strNodeName.ToLower

            Dim qtnItem As T

            For Each childNode As VeltaLiaGraphNode In Me.ChildNodes
                If childNode.Name.Value.ToLower = strNodeName Then
                    If SwType.IsSameClassOrSubclass(childNode, GetType(T)) Then Return DirectCast(childNode, T)
                End If

                If Not boolDirectChildrenOnly Then
                    qtnItem = childNode.FindNodeByNameAndType(Of T)(strNodeName, boolDirectChildrenOnly)
                    If qtnItem IsNot Nothing Then
                        Return qtnItem
                    End If
                End If
            Next

            FindNodeByNameAndType = Nothing

        End Function

        ''' <summary>
        ''' Like FindNodeByNameAndType but also requires the named property to exist and its value
        ''' to be Equal to dxPropertyValue; a name-and-type match with a missing property or another
        ''' value is skipped and its subtree still searched.
        ''' </summary>
        Overridable Function FindNodeByNameTypeAndPropertyValue(Of T As VeltaLiaGraphNode)(ByVal strNodeName As String, _
                                                                                       ByVal strPropertyName As String, _
                                                                                       ByVal dxPropertyValue As VeltaLiaDxBase, _
                                                                                       ByVal boolDirectChildrenOnly As Boolean) As T

            strNodeName = strNodeName.ToLower

            Dim qtnItem As T

            For Each childNode As VeltaLiaGraphNode In Me.ChildNodes
                If childNode.Name.Value.ToLower = strNodeName Then
                    If SwType.IsSameClassOrSubclass(childNode, GetType(T)) Then
                        Dim nodeProperty As VeltaLiaNodeProperty = childNode.NodeProperties.FindPropertyByName(strPropertyName)
                        If Not nodeProperty Is Nothing AndAlso nodeProperty.PropertyValue.Equals(dxPropertyValue) Then
                            Return DirectCast(childNode, T)
                        End If
                    End If
                End If

                If Not boolDirectChildrenOnly Then
                    qtnItem = childNode.FindNodeByNameTypeAndPropertyValue(Of T)(strNodeName, strPropertyName, _
                                                                                dxPropertyValue, boolDirectChildrenOnly)
                    If qtnItem IsNot Nothing Then
                        Return qtnItem
                    End If
                End If
            Next

            FindNodeByNameTypeAndPropertyValue = Nothing

        End Function

#End Region

        ''' <summary>
        ''' Hands this node to the project graph's recycling and deletes it, then detaches and
        ''' recycles each child recursively, so the whole subtree goes the same way.
        ''' </summary>
        Overridable Sub RecycleNode()
            ParentProject.ProjectGraph.RecycleNode(Me)
            Me.DeleteNode()
            ' Iterates a copy from GetChildNodes because RemoveChildNode changes the live list.
            ' Clearing ParentNode first and then removing means the parent-change events fire
            ' twice for each child.
            For Each childNode As VeltaLiaGraphNode In GetChildNodes()
                childNode.ParentNode = Nothing
                RemoveChildNode(childNode)
                childNode.RecycleNode()
            Next

        End Sub

#Region " Cut / Copy/  Paste File List "

        ''' <summary>
        ''' Dispatches on the kind of data object and returns an empty string on success or an error
        ''' message. A DirectCast or other failure inside the Try ends in the Catch, so the message
        ''' of any exception becomes the return value instead of propagating.
        ''' </summary>
        Function AddItemsFromClipboardDataObject(ByVal dataObj As IDataObject, _
                                                 Optional ByVal intAction As VeltaLiaClipboardAction = VeltaLiaClipboardAction.Copy) As String

            AddItemsFromClipboardDataObject = String.Empty

            Try

                Select Case VeltaLiaClipboard.GetDataObjectType(dataObj)

                    Case VeltaLiaDataObjectType.FileDrop 'String() or one String named FileDrop.

                        Dim files() As String

                        files = DirectCast(dataObj.GetData("FileDrop"), String())

                        AddItemsFromClipboardDataObject = AddItemsFromFileDrop(files, intAction)
                        ' Exit Try leaves the Select and also skips the cut clean-up below, so a
                        ' failed cut leaves the clipboard and its current object untouched.
                        If AddItemsFromClipboardDataObject <> String.Empty Then Exit Try

                    Case VeltaLiaDataObjectType.FileDropWithFolders

                        Dim files() As String

                        files = DirectCast(dataObj.GetData("FileDrop"), String())

                        AddItemsFromClipboardDataObject = AddItemsFromFileDropWithFolders(files, intAction)
                        If AddItemsFromClipboardDataObject <> String.Empty Then Exit Try

                    Case VeltaLiaDataObjectType.QtFileList

                        ' Cut-and-Pasted or Copy-and-Pasted

                        Dim listFiles As VeltaLiaFileList = DirectCast(VeltaLiaClipboard.CurrentObject, VeltaLiaFileList)
                        If listFiles Is Nothing Then Exit Try

                        AddItemsFromClipboardDataObject = AddItemsFromFileList(listFiles, intAction)
                        If AddItemsFromClipboardDataObject <> String.Empty Then Exit Try

                    Case VeltaLiaDataObjectType.OutlookAttachments


                        Dim strFolder As String
                        ' The node folder is created if needed and given to the wrapper as its
                        ' temp folder, so attachments land directly in the node's folder;
                        ' RefreshList then picks them up as node files.
                        strFolder = Me.FileManager.GetNodeFolderPath(True, True, "")
                        Dim nfo As OutlookDataObjectWrapper = New OutlookDataObjectWrapper(DirectCast(dataObj, DataObject))
                        nfo.TempFolder = strFolder

                        Dim Files() As String = nfo.GetFiles()

                        Me.FileManager.RefreshList()
                        Me.ActiveTab = "Files"

                    Case VeltaLiaDataObjectType.OutlookMsg

                        'https://www.codeproject.com/Articles/1445/Outlook-Drag-and-Drop

                        Dim nfo As OutlookDataObjectWrapper = New OutlookDataObjectWrapper(DirectCast(dataObj, DataObject))

                        ' The names only set the loop count: the k-th name is paired with the k-th
                        ' item of the active Outlook explorer's selection, whose collection is
                        ' 1-based, and only MailItem entries are added as emails.
                        Dim sFiles() As String = nfo.GetNames()

                        Dim outlookApp As Microsoft.Office.Interop.Outlook.Application = New Microsoft.Office.Interop.Outlook.Application()

                        Dim ol As Microsoft.Office.Interop.Outlook.Explorer = outlookApp.ActiveExplorer()

                        Dim folder As String = Me.GetFileSystemCurrentFolder()

                        Dim k As Integer = 1

                        Dim sFile As String
                        For Each sFile In sFiles
                            If TypeOf ol.Selection(k) Is Microsoft.Office.Interop.Outlook.MailItem Then
                                Dim MlItm As Microsoft.Office.Interop.Outlook.MailItem = CType(ol.Selection(k), Microsoft.Office.Interop.Outlook.MailItem)
                                Me.AddEmail(MlItm)
                            End If
                            k = k + 1
                        Next

                        Me.ActiveTab = "Emails"

                    Case VeltaLiaDataObjectType.QtEmailList

                        Dim listEmails As VeltaLiaEmailList = DirectCast(VeltaLiaClipboard.CurrentObject, VeltaLiaEmailList)
                        If listEmails Is Nothing Then Exit Try

                        AddItemsFromClipboardDataObject = AddItemsFromEmailList(listEmails, intAction)
                        If AddItemsFromClipboardDataObject <> String.Empty Then Exit Try

                    Case Else
                        AddItemsFromClipboardDataObject = "Error adding objects, unknown type"
                        Exit Try

                End Select

                ' For a cut, the system clipboard and the application's own clipboard object are
                ' cleared only after the paste finished without an error.
                If intAction = VeltaLiaClipboardAction.Cut Then
                    Clipboard.Clear()
                    VeltaLiaClipboard.CurrentObject = Nothing
                End If

            Catch ex As Exception

                AddItemsFromClipboardDataObject = ex.Message

            End Try

            ' Error text containing "abort" means the user cancelled, so it is reported as
            ' success.
            If AddItemsFromClipboardDataObject.Contains("abort") Then AddItemsFromClipboardDataObject = String.Empty

        End Function

        ''' <summary>
        ''' Files are imported first and folders second, and a folder is only imported when this
        ''' node may hold folder children; if not, or if the user declines a checkout, the user can
        ''' continue with plain files only. Every path ends at BredthfirstExit and the Finally
        ''' closes the progress form.
        ''' </summary>
        Private Function AddItemsFromFileDropWithFolders(ByVal strFiles() As String, _
                                              ByVal intAction As VeltaLiaClipboardAction) As String

            AddItemsFromFileDropWithFolders = String.Empty

            Dim frmProgress As VeltaLiaProgressForm = New VeltaLiaProgressForm()
            Try
            Dim blnIsValidChild As Boolean = True

            ' Decision outline: folders allowed and project writable keeps folders on; folders
            ' allowed but read-only asks for a checkout, with a refusal turning folders off;
            ' checkout impossible offers files only or stop; folders not allowed offers files only
            ' or stop.
            If Me.IsFolderValidChild() Then

                If ParentProject.IsReadOnly() Then

                    Dim strReason As String = String.Empty

                    If ParentProject.CanCheckout(strReason) Then

                        ' Does it need to be downloaded?
                        If ParentProject.SspNeedsDownload() Then

                            ' When the project also needs downloading, the drop is abandoned
                            ' whatever the answer: Yes checks the project out first, but both
                            ' answers then jump to the exit.
                            If VeltaLiaMessageBox.ShowConfirmMessage("This action requires the project to be checked out and downloaded and your current action will be lost." & vbNewLine & _
                                                                 "Do you want to checkout the project?", _
                                                                 MessageBoxButtons.YesNo, _
                                                                 MessageBoxIcon.Question) _
                                                   = DialogResult.Yes Then
                                ParentProject.CheckOutProject()
                            End If

                            GoTo BredthfirstExit

                        End If

                        If VeltaLiaMessageBox.ShowConfirmMessage("This action requires the project to be checked out." & vbNewLine & _
                                                             "Do you want to checkout the project?", _
                                                             MessageBoxButtons.YesNo, _
                                                             MessageBoxIcon.Question) _
                                               = DialogResult.Yes Then
                            ParentProject.CheckOutProject()
                        Else
                            blnIsValidChild = False
                        End If

                    Else

                        If VeltaLiaMessageBox.ShowConfirmMessage("This action requires the project to be checked out, but the project cannot be checked out because: " & strReason & vbNewLine & _
                                                             "Only the files can be added. Do you want to continue?", _
                                                             MessageBoxButtons.YesNo, _
                                                             MessageBoxIcon.Question) _
                                               = DialogResult.Yes Then
                            blnIsValidChild = False
                        Else
                            GoTo BredthfirstExit
                        End If

                    End If

                End If

            Else

                If VeltaLiaMessageBox.ShowConfirmMessage("This item cannot have folders added to it, only files can be added." & vbNewLine & vbNewLine & _
                                                     "Do you want to continue?", _
                                                     MessageBoxButtons.YesNo, _
                                                     MessageBoxIcon.Question) _
                                       = DialogResult.Yes Then
                    blnIsValidChild = False
                Else
                    GoTo BredthfirstExit
                End If

            End If

            ' Sizes the progress bar: each file counts 1 and each folder counts the files
            ' SwDirectory.CountSubDirectoryFiles finds under it, but only when folders will be
            ' imported. Example: two files and a folder holding 10 files give 12, or 2 in
            ' files-only mode.
            Dim intFilesAndFolders As Integer = 0

            For Each strFileSpec As String In strFiles
                If SwDirectory.DirectoryExists(strFileSpec) Then
                    ' Don't bother with other folders if no child allowed.
                    If blnIsValidChild Then
                        intFilesAndFolders += SwDirectory.CountSubDirectoryFiles(strFileSpec)
                    End If
                Else
                    intFilesAndFolders += 1
                End If
            Next

            Dim boolOverwriteYesToAll As Boolean = False

            frmProgress.Initialize(True)
            frmProgress.Text = "File copy"
            If blnIsValidChild Then
                frmProgress.MainMessage = "Copying files and folders..."
            Else
                frmProgress.MainMessage = "Copying files..."
            End If
            frmProgress.ResetMainProgress(intFilesAndFolders)
            frmProgress.ShowOnTop()
            Dim d As SwFile.FileSaveCallback = AddressOf frmProgress.SubProgresCallback

            Dim strEmlMsgFilePath As String

            'Import all files only in this folderpath to the current node
            For Each strFileSpec As String In strFiles
                If SwDirectory.DirectoryExists(strFileSpec) Then
                    'Folders are imported below
                Else
                    ' The abort check runs before each file, so a file already being copied
                    ' finishes before the drop stops.
                    If frmProgress.Abort Then
                        GoTo BredthfirstExit
                    End If


                    'Increment the progress HERE
                    frmProgress.UpdateSubInformation(SwFile.FileSpecFileName(strFileSpec), CInt(SwFile.FileSize(strFileSpec)))
                    frmProgress.IncrementMainProgress()

                    strEmlMsgFilePath = SwFile.FileSpecFileExt(strFileSpec)

                    ' Files whose extension is exactly "msg" or "eml" become emails on this node
                    ' instead of files; the first email error ends the import.
                    If strEmlMsgFilePath = "msg" OrElse strEmlMsgFilePath = "eml" Then
                        'Handle MSG/EML email files.
                        AddItemsFromFileDropWithFolders = Me.AddEmail(strFileSpec)
                        If AddItemsFromFileDropWithFolders <> String.Empty Then GoTo BredthfirstExit

                        Me.ActiveTab = "Emails"
                    Else
                        'Handle a normal file.

                        If Not boolOverwriteYesToAll AndAlso _
                                Me.FileManager.FileExists(SwFile.FileSpecFileName(strFileSpec)) Then

                            AddItemsFromFileDropWithFolders = String.Empty

                            Dim fileExisting As VeltaLiaFileNode = Me.GetFileList().FindByFileName(SwFile.FileSpecFileName(strFileSpec), False)

                            ' Dropping a node's own file back onto it makes a duplicate instead of
                            ' asking whether to overwrite the file with itself.
                            If fileExisting.FileFullPath = strFileSpec Then
                                AddItemsFromFileDropWithFolders = fileExisting.Duplicate(d)
                                If AddItemsFromFileDropWithFolders <> String.Empty Then GoTo BredthfirstExit
                                Continue For
                            End If

                            Aldenor.Windows.Forms.SwForm.SetAlwaysOnTop(frmProgress, False)

                            Dim frmOverwrite As VeltaLiaFormConfirmFileOverwrite = New VeltaLiaFormConfirmFileOverwrite()
                            frmOverwrite.Initialize(fileExisting, strFileSpec, strFiles.Length > 1)
                            frmOverwrite.ShowDialog()

                            Aldenor.Windows.Forms.SwForm.SetAlwaysOnTop(frmProgress, True)

                            ' Abort stops the whole drop, No skips this file, Yes overwrites it,
                            ' and YesToAll overwrites it and suppresses the question for the
                            ' remaining files.
                            Select Case frmOverwrite.Result
                                Case VeltaLiaFormConfirmFileOverwrite.OverwriteResult.Abort
                                    GoTo BredthfirstExit

                                Case VeltaLiaFormConfirmFileOverwrite.OverwriteResult.No
                                    Continue For

                                Case VeltaLiaFormConfirmFileOverwrite.OverwriteResult.Yes
                                    'Do nothing

                                Case VeltaLiaFormConfirmFileOverwrite.OverwriteResult.YesToAll
                                    boolOverwriteYesToAll = True

                            End Select

                        End If

                        ' Overwrite is True here because the file either did not exist or the user
                        ' agreed.
                        AddItemsFromFileDropWithFolders = Me.FileManager.AddFileToNode(strFileSpec, d, True, True)
                        If AddItemsFromFileDropWithFolders <> String.Empty Then GoTo BredthfirstExit

                        Me.ActiveTab = "Files"

                    End If

                End If
            Next

            'Import all subfolders
            If blnIsValidChild Then

                ' YesToAll from the file questions does not carry over, so the first clash in the
                ' folder pass is asked about again.
                boolOverwriteYesToAll = False

                For Each strFileSpec As String In strFiles

                    If Not SwDirectory.DirectoryExists(strFileSpec) Then Continue For

                    ' Check if the node already has a folder with that name
                    If Me.GetChildNodes().FindByName(SwDirectory.DirectoryGetFolderName(strFileSpec)) IsNot Nothing Then

                        If Not boolOverwriteYesToAll Then

                            Aldenor.Windows.Forms.SwForm.SetAlwaysOnTop(frmProgress, False)

                            Dim frmOverwrite As VeltaLiaFormConfirmFolderOverwrite = New VeltaLiaFormConfirmFolderOverwrite()
                            frmOverwrite.Initialize(SwDirectory.DirectoryGetFolderName(strFileSpec))
                            Aldenor.Windows.Forms.SwForm.SetAlwaysOnTop(frmOverwrite, True)
                            frmOverwrite.ShowDialog()
                            Aldenor.Windows.Forms.SwForm.SetAlwaysOnTop(frmProgress, True)

                            Select Case frmOverwrite.Result
                                Case VeltaLiaFormConfirmFolderOverwrite.OverwriteResult.Abort
                                    GoTo BredthfirstExit

                                Case VeltaLiaFormConfirmFolderOverwrite.OverwriteResult.No
                                    Continue For

                                Case VeltaLiaFormConfirmFolderOverwrite.OverwriteResult.Yes
                                    'Do nothing

                                Case VeltaLiaFormConfirmFolderOverwrite.OverwriteResult.YesToAll
                                    boolOverwriteYesToAll = True

                            End Select
                        End If


                    End If

                    ' A folder whose name matches an existing child is merged into that child by
                    ' ImportFolders, with clashing files overwritten.
                    Me.ImportFolders(strFileSpec, frmProgress)

                    If frmProgress.Abort Then
                        GoTo BredthfirstExit
                    End If
                Next

            End If


' Reached after success, abort or error alike: the file list is refreshed when anything was
' dropped, and the node is redrawn and expanded so new children show.
BredthfirstExit:

            If strFiles.Length > 0 Then
                Me.FileManager.RefreshList()
            End If

            Me.Refresh()
            Me.Expand()

            If AddItemsFromFileDropWithFolders.Contains("abort") Then AddItemsFromFileDropWithFolders = String.Empty

            Finally
            If Not frmProgress Is Nothing Then
                frmProgress.Close()
            End If
            End Try

        End Function

        ' 200709
        Private Function AddItemsFromFileDrop(ByVal strFiles() As String, _
                                              ByVal intAction As VeltaLiaClipboardAction) As String
            ' Files-only version of the drop. Each Exit Function inside the Try still runs the
            ' Finally, so the progress form closes, but it skips the RefreshList and the "abort"
            ' clearing at the end.
            AddItemsFromFileDrop = String.Empty

            Dim boolOverwriteYesToAll As Boolean = False

            Dim frmProgress As VeltaLiaProgressForm = New VeltaLiaProgressForm()
            frmProgress.Initialize(True)
            frmProgress.Text = "File copy"
            frmProgress.MainMessage = "Copying files..."
            frmProgress.ResetMainProgress(strFiles.Length)
            frmProgress.ShowOnTop()

            Try
                Dim d As SwFile.FileSaveCallback = AddressOf frmProgress.SubProgresCallback

                ' 200703
                Dim strOldFilePath As String

                For Each strOldFilePath In strFiles

                    If frmProgress.Abort Then
                        Exit Function
                    End If

                    frmProgress.IncrementMainProgress()
                    frmProgress.UpdateSubInformation(SwFile.FileSpecFileName(strOldFilePath), CInt(SwFile.FileSize(strOldFilePath)))

                    Dim strEmlMsgFilePath As String
                    strEmlMsgFilePath = SwFile.FileSpecFileExt(strOldFilePath)
                    If strEmlMsgFilePath = "msg" OrElse strEmlMsgFilePath = "eml" Then
                        AddItemsFromFileDrop = Me.AddEmail(strOldFilePath)
                        If AddItemsFromFileDrop <> String.Empty Then Exit Function

                        Me.ActiveTab = "Emails"
                    Else

                        If Not boolOverwriteYesToAll AndAlso Me.FileManager.FileExists(SwFile.FileSpecFileName(strOldFilePath)) Then

                            AddItemsFromFileDrop = String.Empty

                            Dim fileExisting As VeltaLiaFileNode = Me.GetFileList().FindByFileName(SwFile.FileSpecFileName(strOldFilePath), False)


                            ' Same-path drops become duplicates; other clashes ask the overwrite
                            ' question.
                            If fileExisting.FileFullPath = strOldFilePath Then
                                AddItemsFromFileDrop = fileExisting.Duplicate(d)
                                If AddItemsFromFileDrop <> String.Empty Then Exit Function
                            Else

                                Aldenor.Windows.Forms.SwForm.SetAlwaysOnTop(frmProgress, False)
                                Dim frmOverwriteBox As VeltaLiaFormConfirmFileOverwrite = New VeltaLiaFormConfirmFileOverwrite()
                                frmOverwriteBox.Initialize(fileExisting, strOldFilePath, strFiles.Length > 1)
                                frmOverwriteBox.ShowDialog()
                                Aldenor.Windows.Forms.SwForm.SetAlwaysOnTop(frmProgress, True)

                                Select Case frmOverwriteBox.Result
                                    Case VeltaLiaFormConfirmFileOverwrite.OverwriteResult.Abort
                                        Exit Function
                                    ' No skips the copy, yet the active tab is still switched to
                                    ' Files below.
                                    Case VeltaLiaFormConfirmFileOverwrite.OverwriteResult.No

                                    Case VeltaLiaFormConfirmFileOverwrite.OverwriteResult.Yes
                                        AddItemsFromFileDrop = Me.FileManager.AddFileToNode(strOldFilePath, d, True, True)
                                    Case VeltaLiaFormConfirmFileOverwrite.OverwriteResult.YesToAll
                                        boolOverwriteYesToAll = True
                                        AddItemsFromFileDrop = Me.FileManager.AddFileToNode(strOldFilePath, d, boolOverwriteYesToAll, True)
                                End Select

                                If AddItemsFromFileDrop <> String.Empty Then Exit Function
                            End If
                        Else
                            ' Reached when there is no clash or YesToAll was chosen earlier, which
                            ' is what makes the overwrite flag True here.
                            AddItemsFromFileDrop = Me.FileManager.AddFileToNode(strOldFilePath, d, boolOverwriteYesToAll, True)
                            If AddItemsFromFileDrop <> String.Empty Then Exit Function
                        End If

                        Me.ActiveTab = "Files"

                    End If

                Next

                If strFiles.Length > 0 Then
                    Me.FileManager.RefreshList()
                End If

                If AddItemsFromFileDrop.Contains("abort") Then AddItemsFromFileDrop = String.Empty

            Catch ex As Exception

                AddItemsFromFileDrop = ex.Message
            Finally
                frmProgress.Close()
            End Try

        End Function

        ''' <summary>
        ''' Pastes files copied or cut from any node. A file from this very node cannot be cut here,
        ''' which would delete the data file, and on copy is duplicated. Files from other nodes are
        ''' added, asking about clashes, and on cut the source file is deleted after it was added.
        ''' </summary>
        Private Function AddItemsFromFileList(ByVal listFiles As VeltaLiaFileList, ByVal intAction As VeltaLiaClipboardAction) As String

            AddItemsFromFileList = String.Empty
            Dim frmProgress As VeltaLiaProgressForm = New VeltaLiaProgressForm()
            frmProgress.Initialize(True)
            frmProgress.Text = "File copy"
            frmProgress.MainMessage = "Copying files..."
            frmProgress.ResetMainProgress(listFiles.Count)
            frmProgress.ShowOnTop()
            Dim d As SwFile.FileSaveCallback = AddressOf frmProgress.SubProgresCallback
            Dim boolOverwriteYesToAll As Boolean = False
            Dim boolClearSource As Boolean = False
            Dim fileManagerSource As VeltaLiaFileManager = Nothing

            For Each fileNodeSource As VeltaLiaFileNode In listFiles
                If frmProgress.Abort Then GoTo CopyExit
                frmProgress.IncrementMainProgress()
                frmProgress.UpdateSubInformation(fileNodeSource.Name.Value, CInt(fileNodeSource.GetFileSize))

                ' Nodes are compared by QTNID through the source file's manager, so the same node
                ' matches even through another object.
                If fileNodeSource.FileManager.QtNode.QTNID.Value = Me.QTNID.Value Then
                    If intAction = VeltaLiaClipboardAction.Cut Then
                        ' Cut and Paste on the same file in the same node would remove the original data file.
                        AddItemsFromFileList = "Cannot move " & fileNodeSource.Name.Value & ". The Source and Destination filenames are the same."
                        GoTo CopyExit
                    Else
                        AddItemsFromFileList = fileNodeSource.Duplicate(d)
                        If AddItemsFromFileList <> String.Empty Then GoTo CopyExit
                    End If
                Else
                    If Me.FileManager.FileExists(fileNodeSource.Name.Value) AndAlso Not boolOverwriteYesToAll Then
                        Dim fileDestination As VeltaLiaFileNode

                        fileDestination = Me.GetFileList().FindByFileName(fileNodeSource.Name.Value, False)

                        Aldenor.Windows.Forms.SwForm.SetAlwaysOnTop(frmProgress, False)

                        Dim frmOverwriteBox As VeltaLiaFormConfirmFileOverwrite = New VeltaLiaFormConfirmFileOverwrite()
                        frmOverwriteBox.Initialize(fileDestination, fileNodeSource, listFiles.Count > 1)
                        frmOverwriteBox.ShowDialog()

                        Aldenor.Windows.Forms.SwForm.SetAlwaysOnTop(frmProgress, True)

                        Select Case frmOverwriteBox.Result
                            Case VeltaLiaFormConfirmFileOverwrite.OverwriteResult.Abort
                                GoTo CopyExit

                            Case VeltaLiaFormConfirmFileOverwrite.OverwriteResult.No
                                Continue For

                            Case VeltaLiaFormConfirmFileOverwrite.OverwriteResult.Yes
                                AddItemsFromFileList = Me.FileManager.AddFileToNode(fileNodeSource, d, True, True)

                            Case VeltaLiaFormConfirmFileOverwrite.OverwriteResult.YesToAll
                                boolOverwriteYesToAll = True
                                AddItemsFromFileList = Me.FileManager.AddFileToNode(fileNodeSource, d, boolOverwriteYesToAll, True)


                        End Select

                        If AddItemsFromFileList <> String.Empty Then GoTo CopyExit
                    Else
                        AddItemsFromFileList = Me.FileManager.AddFileToNode(fileNodeSource, d, boolOverwriteYesToAll, True)
                        If AddItemsFromFileList <> String.Empty Then GoTo CopyExit

                    End If

                    ' The source is deleted only after the copy succeeded; fileManagerSource keeps
                    ' the manager of the most recently cut file so its list can be refreshed after
                    ' the loop.
                    If intAction = VeltaLiaClipboardAction.Cut Then

                        boolClearSource = True

                        fileManagerSource = fileNodeSource.FileManager

                        AddItemsFromFileList = fileNodeSource.Delete
                        If AddItemsFromFileList <> String.Empty Then GoTo CopyExit
                    End If

                End If

            Next

            If boolClearSource AndAlso Not fileManagerSource Is Nothing Then
                fileManagerSource.RefreshList()
            End If

' Runs after success, abort or error: the progress form is closed and this node's files are saved
' and reloaded, while the GoTo paths skip the source-list refresh above.
CopyExit:

            If AddItemsFromFileList.Contains("abort") Then AddItemsFromFileList = String.Empty

            frmProgress.Close()
            Me.FileManager.SaveFiles()
            Me.FileManager.RefreshList()
        End Function

        ''' <summary>
        ''' Copies each email to this node and, for a cut, deletes the source after it was added;
        ''' the first error stops the loop and leaves later emails untouched.
        ''' </summary>
        Private Function AddItemsFromEmailList(ByVal listEmails As VeltaLiaEmailList, ByVal intAction As VeltaLiaClipboardAction) As String

            AddItemsFromEmailList = String.Empty

            For Each qtEmailNodeSource As VeltaLiaEmailNode In listEmails

                AddItemsFromEmailList = AddEmail(qtEmailNodeSource)
                If AddItemsFromEmailList <> String.Empty Then Exit Function

                If intAction = VeltaLiaClipboardAction.Cut Then
                    AddItemsFromEmailList = qtEmailNodeSource.Delete
                    If AddItemsFromEmailList <> String.Empty Then Exit Function
                End If

            Next

        End Function

#End Region


        ''' <summary>
        ''' Replaces each character found in SwFile.IllegalFilenameChars, or a square bracket, by
        ''' the replacement string. Example: "Pump[1]" gives "Pump_1_"; an empty replacement simply
        ''' drops those characters.
        ''' </summary>
        Overridable Function CleanNodeName(ByVal strNodeName As String, Optional ByVal strReplacementChar As String = "_") As String

            Dim listIllegalChars As List(Of String)

            listIllegalChars = New List(Of String)
            listIllegalChars.AddRange(SwFile.IllegalFilenameChars)
            listIllegalChars.Add("[")
            listIllegalChars.Add("]")

            Dim strName As String = String.Empty

            For Each c As Char In strNodeName.ToCharArray
                If listIllegalChars.Contains(c) Then
                    strName = strName & strReplacementChar
                Else
                    strName = strName & c
                End If
            Next

            Return strName

        End Function

        ''' <summary>
        ''' Skipped while the project is initializing or absent, so names loaded from data are not
        ''' checked. Otherwise an empty name is refused, and a name that
        ''' SwFile.FileSpecIsSafeFileName rejects with square brackets added to its illegal set is
        ''' refused with a message listing the characters.
        ''' </summary>
        Protected Overridable Sub Node_NameChanging(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)

            If ParentProject Is Nothing OrElse ParentProject.IsInitializing Then Exit Sub

            ' One might ask: Why cast it here, why not change the signature instead?  Because the delegate changing 
            '   requires changes at the ValueChanging handler.  So in this way we don't have to change everything...
            Dim dxName As VeltaLiaDxPrimative(Of String) = DirectCast(e.NewValue, VeltaLiaDxPrimative(Of String))

            If dxName.Value <> String.Empty Then

                Dim listIllegalFilenameChars As String() = _
                    New String() {"[", "]"}

                ' 2007-03-26
                If Not SwFile.FileSpecIsSafeFileName(dxName.Value, listIllegalFilenameChars) Then
                    e.Cancel = True
                    e.ErrorMessage = "The name of the item cannot container any of " & _
                        "the following characters: " & SwFile.IllegalCharacters
                    For Each c As String In listIllegalFilenameChars
                        e.ErrorMessage &= " " & c
                    Next
                End If
            Else
                e.Cancel = True
                e.ErrorMessage = "The name of the item cannot be empty."
            End If

        End Sub

        ''' <summary>
        ''' The alias may list several entries separated by semicolons; each is trimmed and refused
        ''' if it still contains a space or "@". Example: "north; south" passes, since the space
        ''' goes with the trim, while "north side" is refused. When several entries fail, the
        ''' message names the last one.
        ''' </summary>
        Protected Overridable Sub Alias_NameChanging(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)

            Dim strAlias As VeltaLiaDxPrimative(Of String) = DirectCast(e.NewValue, VeltaLiaDxPrimative(Of String))

            Dim strAliases() As String = strAlias.Value.Split(";"c)

            For Each value As String In strAliases

                Dim val As String = value.Trim()
                If val.Contains("@") OrElse val.Contains(" ") Then
                    e.Cancel = True
                    e.ErrorMessage = "The alias '" & val & "' cannot contain a space or the '@' character"
                End If
            Next
        End Sub


#Region " Tree view context menus "

        ' 2007-01-31

        Overridable Function GetContextMenuItems(ByVal params As VeltaLiaContextMenu.CreateContextMenuItemParameters) As List(Of ToolStripItem)

            ' Base nodes contribute no menu entries; subclasses build their own list.
            GetContextMenuItems = New List(Of ToolStripItem)

        End Function

#End Region

#Region " Node Hierarchy "

        ''' <summary>
        ''' Looks only at this node's own files (all statuses), emails and tasks; children are not
        ''' counted.
        ''' </summary>
        Overridable Function IsEmpty() As Boolean
            ' Check the file, email and task counts to see if all are zero

            If Me.GetFileList().Count > 0 OrElse _
               Me.GetEmailList().Count > 0 OrElse _
               Me.GetTaskList.Count > 0 Then Return False

            Return True

        End Function

        Overridable Function GetPhyiscalFolderName() As String
            Return Me.Name.Value
        End Function


        ''' <summary>
        ''' Unlike the other Cast functions, this uses a bare DirectCast. It throws
        ''' InvalidCastException when the node is not a VeltaLiaFolderNode, instead of returning
        ''' Nothing.
        ''' </summary>
        Function CastToFolderNode() As VeltaLiaFolderNode
            Return DirectCast(Me, VeltaLiaFolderNode)
        End Function

        ''' <summary>
        ''' Prefixes ancestor names until the root. Example: Pump under Plant under Site gives
        ''' "Site/Plant/Pump" with the default separator.
        ''' </summary>
        Function GetFullPathByName( _
                Optional ByVal strSeparator As String = "/") As String
            ' Returns the fulle path of the current node
            ' including the node name and nodes of all
            ' parent nodes separated by a slash

            GetFullPathByName = Me.Name.Value

            Dim qtnParent As VeltaLiaGraphNode = Me

            Do Until qtnParent Is Nothing
                If qtnParent.ParentNode Is Nothing Then Exit Do

                qtnParent = qtnParent.ParentNode

                GetFullPathByName = qtnParent.Name.Value & strSeparator & GetFullPathByName


            Loop

        End Function

        Overridable Property IsMasterNodeForPath() As Boolean
            Get
                Return mvarIsMasterNodeForPath
            End Get
            Set(ByVal Value As Boolean)
                mvarIsMasterNodeForPath = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns at most two segments: the name of the nearest ancestor marked
        ''' IsMasterNodeForPath and this node's name. Example: Site (master) &gt; Plant &gt; Pump
        ''' gives "Site/Pump"; with no master ancestor, or when this node is itself a master, just
        ''' "Pump".
        ''' </summary>
        Function GetMasterChildPath( _
                    Optional ByVal strSeparator As String = "/") As String
            ' Returns the path of the current node relative to
            ' the nearest parent node that is a master node for the path

            If Me.IsMasterNodeForPath Then Return Me.Name.Value

            Dim qtnParent As VeltaLiaGraphNode = Me

            Do Until qtnParent Is Nothing

                If qtnParent.ParentNode Is Nothing Then Exit Do
                qtnParent = qtnParent.ParentNode

                If Not qtnParent.IsMasterNodeForPath Then
                    Continue Do
                End If

                If Not qtnParent Is Nothing AndAlso qtnParent.IsMasterNodeForPath Then
                    Return qtnParent.Name.Value & strSeparator & Me.Name.Value
                End If

            Loop


            Return Me.Name.Value

        End Function

#End Region

#Region " Previous Node, Next Node "

        ''' <summary>
        ''' A previous ID of 0 means no link; otherwise the lookup goes through the project graph,
        ''' so ParentProject must be set. GetNextNode works the same way with NextQtnid.
        ''' </summary>
        Function GetPreviousNode() As VeltaLiaGraphNode

            If PreviousQtnid.Value = 0 Then
                Return Nothing
            End If

            Return ParentProject.ProjectGraph.FindNodeByQtnid(PreviousQtnid.Value)

        End Function

        Function GetPreviousNodeName() As String
            Dim prevNode As VeltaLiaGraphNode = GetPreviousNode()
            If prevNode Is Nothing Then
                Return String.Empty
            Else
                Return prevNode.Name.Value
            End If
        End Function

        Function GetPreviousNodeShortPath() As String
            Dim prevNode As VeltaLiaGraphNode = GetPreviousNode()
            If prevNode Is Nothing Then
                Return String.Empty
            Else
                Return prevNode.GetMasterChildPath()
            End If
        End Function

        Function GetNextNode() As VeltaLiaGraphNode
            If NextQtnid.Value = 0 Then
                Return Nothing
            End If

            Return ParentProject.ProjectGraph.FindNodeByQtnid(NextQtnid.Value)
        End Function

        Function GetNextNodeName() As String
            Dim nextNode As VeltaLiaGraphNode = GetNextNode()
            If nextNode Is Nothing Then
                Return String.Empty
            Else
                Return nextNode.Name.Value
            End If

        End Function

        Function GetNextNodeShortPath() As String
            Dim nextNode As VeltaLiaGraphNode = GetNextNode()
            If nextNode Is Nothing Then
                Return String.Empty
            Else
                Return nextNode.GetMasterChildPath()
            End If


        End Function

#End Region

#Region " Roots and Parents "

        ''' <summary>
        ''' Another accessor for the same field as ParentProject.
        ''' </summary>
        Property Project() As VeltaLiaProject
            Get
                Return mvarParentProject
            End Get
            Set(ByVal Value As VeltaLiaProject)
                mvarParentProject = Value
            End Set
        End Property

        ''' <summary>
        ''' Marks this node as the project root: its name is copied from the project and a handler
        ''' is registered so later renames of the node are copied back to the project name.
        ''' </summary>
        Overridable Sub SetProject( _
            ByVal qtProject As VeltaLiaProject)
            Me.Project = qtProject
            Me.Name.Value = qtProject.ProjectName
            Me.Name.AddValueChangedHandler(AddressOf ProjectName_Changed)
            Me.IsCurrentProjectRoot.Value = True
        End Sub

        ''' <summary>
        ''' The comparison avoids writing the project name when it already matches.
        ''' </summary>
        Private Sub ProjectName_Changed(ByVal sender As Object, ByVal e As VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
            If Me.Name.Value <> Me.Project.ProjectName Then
                Me.Project.ProjectName = Me.Name.Value
            End If
        End Sub

        Overridable Function IsValidProjectRoot() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' The project is reloaded only when the checkout reported no error; the check-in and
        ''' override methods below follow the same pattern.
        ''' </summary>
        Function CheckOutProject() As String
            CheckOutProject = Project.CheckOutProject()
            If CheckOutProject <> String.Empty Then
                Exit Function
            End If

            ReloadProject()

        End Function

        Function CheckInProject() As String
            CheckInProject = Project.CheckInProject()
            If CheckInProject <> String.Empty Then
                Exit Function
            End If

            ReloadProject()

        End Function

        Function OverrideCheckout() As String
            OverrideCheckout = Project.OverrideCheckout()
            If OverrideCheckout <> String.Empty Then
                Exit Function
            End If

            ReloadProject()
        End Function


        ''' <summary>
        ''' Unlike the other project commands, this one does not reload the project after success.
        ''' </summary>
        Function AddProjectToServer() As String
            AddProjectToServer = VeltaLiaProjectManager.AddProjectToServer(Project)
            If AddProjectToServer <> String.Empty Then
                Exit Function
            End If

        End Function

        ''' <summary>
        ''' Downloads the project's data and reloads the project only when the download returned no
        ''' error.
        ''' </summary>
        Function DownloadAllFilesForProject() As String
            DownloadAllFilesForProject = String.Empty
            DownloadAllFilesForProject = VeltaLiaProjectManager.DownloadProjectDataFromServer(ParentProject, True, True)

            If DownloadAllFilesForProject <> String.Empty Then
                Exit Function
            Else
                Me.ReloadProject()
            End If

        End Function

        Function UploadChanges() As String
            UploadChanges = VeltaLiaProjectManager.UploadChangesToServer(Project, True, True)

            If UploadChanges <> String.Empty Then
                Exit Function
            Else
                Me.ReloadProject()
            End If
        End Function

        Private Sub ReloadProject()
            Project.ReloadProject()
        End Sub

        '====================================================================================================

        Function GetAliasDescription() As String

            ' For folder nodes the choice falls through: the folder's own description, then for a
            ' job node its job number or name, and for other folders the parent job's number,
            ' description or name. Non-folders, and folders without a parent job, fall back to the
            ' node name.
            If TypeOf Me Is VeltaLiaFolderNode Then

                If Description.Value <> String.Empty Then
                    Return Description.Value
                ElseIf TypeOf Me Is VeltaLiaJobNode Then

                    ' 2007-03-14
                    Dim qtnJob As VeltaLiaJobNode = DirectCast(Me, VeltaLiaJobNode)

                    If qtnJob.JobNumber.Value <> String.Empty Then Return qtnJob.JobNumber.Value

                    Return Me.Name.Value
                Else
                    Dim qtnFolder As VeltaLiaFolderNode = DirectCast(Me, VeltaLiaFolderNode)
                    Dim qtnParentJob As VeltaLiaJobNode = qtnFolder.GetParentJob

                    If Not qtnParentJob Is Nothing Then

                        ' 2007-10-16
                        ' Rearranged to show job number
                        If qtnParentJob.JobNumber.Value <> String.Empty Then
                            Return qtnParentJob.JobNumber.Value
                        ElseIf qtnParentJob.Description.Value <> String.Empty Then
                            Return qtnParentJob.Description.Value
                        Else
                            Return qtnParentJob.Name.Value
                        End If
                        'End Rearranged 2007-10-16
                    End If
                End If
            End If

            Return Me.Name.Value
        End Function

        '====================================================================================================

        Sub ReorderChildNodes(ByVal comparer As IComparer(Of VeltaLiaGraphNode))
            ' Sorts the live child list, not a copy, after calling SetListIndex on it, then raises
            ' RefreshNode so subscribers show the new order.
            Dim list As VeltaLiaGraphNodeList = ChildNodes
            list.SetListIndex()
            list.Sort(comparer)
            Refresh()
        End Sub

        '=========================================================================================================================================

        Overridable Sub ImportFolders(ByVal strRootFolderPath As String, ByVal qtProgressForm As VeltaLiaProgressForm)

            ' Finds or creates the child node for the folder, copies the folder's files into it
            ' with overwrite on, then recurses into each subfolder from that child. A folder for
            ' which no node type can be found ends the import for that branch without an error.
            If qtProgressForm.Abort Then Exit Sub

            qtProgressForm.MainMessage = "Importing Folder " & strRootFolderPath
            Dim folderName As String = SwDirectory.DirectoryGetFolderName(strRootFolderPath)

            Dim targetNode As VeltaLiaGraphNode = Me.ChildNodes.FindByName(folderName)

            If targetNode Is Nothing Then
                ' Create a stencil...

                If Me.Name.Value = "Jobs" AndAlso TypeOf Me Is VeltaLiaFolderNode Then
                    ' Under a folder node named "Jobs", new folders are created as "Job" folder
                    ' nodes instead of through the folder-group stencils.
                    targetNode = ParentProject.ProjectGraph.CreateGraphNode(Of VeltaLiaFolderNode)("Job", "")
                Else

                    Dim folderGroupMaster As VeltaLiaStencilMaster = Aldenor.Qt.Node.Stencils.VeltaLiaStencilMasterList.FindStencilMasterByName("FolderGroup")

                    ' Otherwise the first FolderGroup member this node accepts is used; without
                    ' the group or any accepted member the folder is skipped.
                    If folderGroupMaster Is Nothing Then Exit Sub
                    Dim folderMaster As VeltaLiaStencilMaster = GetValidMasterFromMasterGroup(folderGroupMaster)
                    If folderMaster Is Nothing Then Exit Sub

                    targetNode = ParentProject.ProjectGraph.CreateNode(folderMaster, "")
                End If

                targetNode.Name.Value = folderName
                Me.AddChildNode(targetNode)
            End If

            Dim strError As String
            Dim d As SwFile.FileSaveCallback = AddressOf qtProgressForm.SubProgresCallback

            'Add files to current folder
            For Each file As String In SwDirectory.DirectoryGetFiles(strRootFolderPath)
                qtProgressForm.IncrementMainProgress()
                qtProgressForm.UpdateSubInformation(SwFile.FileSpecFileName(file), CInt(SwFile.FileSize(file)))
                ' Only an error containing "abort" stops the import; other errors are ignored and
                ' the loop goes on to the next file.
                strError = targetNode.FileManager.AddFileToNode(file, d, True, True)
                If strError.Contains("abort") Then
                    Exit Sub
                End If
            Next

            'Recurse each folder
            For Each subFolder As String In SwDirectory.DirectoryGetDirectories(strRootFolderPath)
                ' Each subfolder is imported from the new or existing child, so the node tree
                ' mirrors the folder tree; each level calls Refresh on its own node after its
                ' files and subfolders.
                targetNode.ImportFolders(subFolder, qtProgressForm)
            Next

            Me.Refresh()

        End Sub

        ''' <summary>
        ''' Base nodes accept creation unchanged; the return value gives overrides a way to signal a
        ''' result to whoever calls this after creating the node.
        ''' </summary>
        Overridable Function OnGraphNodeCreated() As Boolean
            Return True
        End Function

        Overridable Sub OnDoubleClick()
        End Sub

#End Region

    End Class

End Namespace
