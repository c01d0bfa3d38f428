Imports System.Xml

Imports Aldenor
Imports Aldenor.Data
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Qt.UI.Tree
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Stencils
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.PmToBeMoved
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.Node.SoftwareFiles
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Types
Imports Aldenor.Qt.UI.Tools
Imports Aldenor.Qt.UI.Node.Files
Imports Aldenor.Qt.Compiler

Namespace Node.Devices
    Public Class VeltaLiaDeviceNode : Inherits VeltaLiaDeviceBaseNode
        ''' <summary>
        ''' Passes no project to the base and, unlike the project constructor, leaves the node type
        ''' and HasPasswords as the base sets them.
        ''' </summary>
        Public Sub New()
            MyBase.New(Nothing)
        End Sub

        Public Sub New(ByVal qtProject As VeltaLiaProject)
            MyBase.New(qtProject)

            ' Marks the node as a Device in the graph and flags that it carries passwords; both
            ' are set only when a project is given.
            mvarNodeType.Value = VeltaLiaGraphNodeType.Device
            HasPasswords.Value = True
        End Sub

        ''' <summary>
        ''' Shared by every instance: the first read of NodePropertyDefinitions fills it and later
        ''' reads return the same list, so InitializePropertyDefinitions reaches it only once
        ''' through that getter.
        ''' </summary>
        Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

        Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
            Get
                If mvarNodePropertyDefinitions Is Nothing Then
                    mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList
                    InitializePropertyDefinitions(mvarNodePropertyDefinitions)
                End If
                Return mvarNodePropertyDefinitions
            End Get
        End Property

        Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
            ' Runs the base first; the ExternalAlias lookup below depends on that entry already
            ' being in the list, and a Nothing result would throw on the next line.
            MyBase.InitializePropertyDefinitions(listDefinitions)

            ' Rearrange the External Alias setting
            Dim definitionExternalAlias As VeltaLiaNodePropertyDefinition = listDefinitions.FindByPropertyName("ExternalAlias")
            ' Relabels and regroups the inherited ExternalAlias entry in place instead of adding a
            ' new one, so its property name stays as the base defined it.
            definitionExternalAlias.PropertyLabel = "FTP Forwarding Alias"
            definitionExternalAlias.GroupHeading = "FTP Forwarding"
            ' Stored properties carry InXml; a group heading is passed only on the first entry of
            ' each run (Location Information, Purchase Information, Automation Overview) and left
            ' empty on the entries that follow it.
            listDefinitions.AddPropertyDefinition("LocationInstalled", "Location Installed", VeltaLiaNodePropertyFlags.InXml, "", "", "Location Information")
            listDefinitions.AddPropertyDefinition("LocationServed", "Location Served", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("VendorOrderNumber", "Vendor Order Number", VeltaLiaNodePropertyFlags.InXml, "", "", "Purchase Information")
            listDefinitions.AddPropertyDefinition("PurchaseOrderNumber", "Purchase Order Number", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("NiagaraSwid", "Niagara Station Swid", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            listDefinitions.AddPropertyDefinition("PhysicalOrder", "Physical Order", VeltaLiaNodePropertyFlags.InXml, "", "", "Automation Overview")
            listDefinitions.AddPropertyDefinition("HasTerminator", "Include Terminator", VeltaLiaNodePropertyFlags.InXml, "", "", "")
            ' The four neighbour entries carry DontAllowUserEdit without InXml, because their
            ' values come from the QueryValue handlers further down, not from user input.
            listDefinitions.AddPropertyDefinition("PreviousDeviceName", "Previous Device Instance Name", VeltaLiaNodePropertyFlags.DontAllowUserEdit, "", "", "")
            listDefinitions.AddPropertyDefinition("PreviousDeviceShortPath", "Previous Device Instance Path", VeltaLiaNodePropertyFlags.DontAllowUserEdit, "", "", "")
            listDefinitions.AddPropertyDefinition("NextDeviceName", "Next Device Instance Name", VeltaLiaNodePropertyFlags.DontAllowUserEdit, "", "", "")
            listDefinitions.AddPropertyDefinition("NextDeviceShortPath", "Next Device Instance Path", VeltaLiaNodePropertyFlags.DontAllowUserEdit, "", "", "")

            ' Software file properties
            listDefinitions.AddPropertyDefinition("SoftwareFileName", "Current Software File Name", VeltaLiaNodePropertyFlags.DontAllowUserEdit, "", "", "")
            ' The four current-file entries are filled by UpdateSoftwareFileProperties and so are
            ' read-only; only SoftwareFileNotRequired below is a user setting marked InXml.
            listDefinitions.AddPropertyDefinition("SoftwareFileDate", "Current Software File Date", VeltaLiaNodePropertyFlags.DontAllowUserEdit, "", "", "")
            listDefinitions.AddPropertyDefinition("SoftwareFileAppVersion", "Current Software File Program Version", VeltaLiaNodePropertyFlags.DontAllowUserEdit, "", "", "")
            listDefinitions.AddPropertyDefinition("SoftwareFileNote", "Current Software File Note", VeltaLiaNodePropertyFlags.DontAllowUserEdit, "", "", "")
            listDefinitions.AddPropertyDefinition("SoftwareFileNotRequired", "Software File Is Not Required", VeltaLiaNodePropertyFlags.InXml, "", "", "")

            ' Registered for every device, but PopulateAutoGenerateTab shows it only in developer
            ' mode.
            listDefinitions.AddPropertyDefinition("PmGenDestinationUncNames", "Destination UNC Names", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        End Sub

        Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As VeltaLiaPropertyTabPageAutoGenerated)
            ' Base rows come first; the rows below are appended under the Details, Network,
            ' Software and System sections.
            MyBase.PopulateAutoGenerateTab(tabAutoGenerate)

            tabAutoGenerate.AddProperty(NodeProperties("LocationInstalled"), "Details")
            tabAutoGenerate.AddProperty(NodeProperties("LocationServed"), "Details")
            tabAutoGenerate.AddProperty(NodeProperties("VendorOrderNumber"), "Details")
            tabAutoGenerate.AddProperty(NodeProperties("PurchaseOrderNumber"), "Details")
            tabAutoGenerate.AddProperty(NodeProperties("PhysicalOrder"), "Details")
            tabAutoGenerate.AddProperty(NodeProperties("HasTerminator"), "Details")
            tabAutoGenerate.AddProperty(NodeProperties("ExternalAlias"), "Details")

            ' NiagaraSwid is the only row checked with ContainsKey first; every other
            ' NodeProperties lookup here assumes its key exists.
            Dim blnOk As Boolean = NodeProperties.ContainsKey("NiagaraSwid")
            If blnOk Then tabAutoGenerate.AddProperty(NodeProperties("NiagaraSwid"), "Network")

            tabAutoGenerate.AddProperty(NodeProperties("SoftwareFileName"), "Software")
            tabAutoGenerate.AddProperty(NodeProperties("SoftwareFileDate"), "Software")
            tabAutoGenerate.AddProperty(NodeProperties("SoftwareFileAppVersion"), "Software")
            tabAutoGenerate.AddProperty(NodeProperties("SoftwareFileNote"), "Software")
            tabAutoGenerate.AddProperty(NodeProperties("SoftwareFileNotRequired"), "Software")

            ' Shown only when DeveloperMode is on; the two neighbour paths after it are always
            ' shown, while the neighbour names defined above get no row here.
            If VeltaLiaGlobals.Current.DeveloperMode Then
                tabAutoGenerate.AddProperty(NodeProperties("PmGenDestinationUncNames"), "System")
            End If
            tabAutoGenerate.AddProperty(NodeProperties("PreviousDeviceShortPath"), "System")
            tabAutoGenerate.AddProperty(NodeProperties("NextDeviceShortPath"), "System")
        End Sub

        Public Overrides Function GetPropertyTabPages(ByVal mgr As VeltaLiaPropertyTabManager) As VeltaLiaPropertyTabPageList
            ' Returns the base page list unchanged.
            Dim pages As VeltaLiaPropertyTabPageList = MyBase.GetPropertyTabPages(mgr)

            Return pages
        End Function

        Public ReadOnly Property PhysicalOrder() As VeltaLiaDxInteger
            Get
                ' Like the other Dx properties of this class, the backing object is created on the
                ' first read, so callers never get Nothing and every later read returns the same
                ' object.
                If mvarPhysicalOrder Is Nothing Then
                    mvarPhysicalOrder = New VeltaLiaDxInteger
                End If
                Return mvarPhysicalOrder
            End Get
        End Property

        Public ReadOnly Property HasTerminator() As VeltaLiaDxBoolean
            Get
                If mvarHasTerminator Is Nothing Then
                    mvarHasTerminator = New VeltaLiaDxBoolean
                End If
                Return mvarHasTerminator
            End Get
        End Property

        Public ReadOnly Property LocationInstalled() As VeltaLiaDxString
            Get
                If mvarLocationInstalled Is Nothing Then
                    mvarLocationInstalled = New VeltaLiaDxString
                End If
                Return mvarLocationInstalled
            End Get
        End Property

        Public ReadOnly Property LocationServed() As VeltaLiaDxString
            Get
                If mvarLocationServed Is Nothing Then
                    mvarLocationServed = New VeltaLiaDxString
                End If
                Return mvarLocationServed
            End Get
        End Property

        Public ReadOnly Property VendorOrderNumber() As VeltaLiaDxString
            Get
                If mvarVendorOrderNumber Is Nothing Then
                    mvarVendorOrderNumber = New VeltaLiaDxString
                End If
                Return mvarVendorOrderNumber
            End Get
        End Property

        Public ReadOnly Property PurchaseOrderNumber() As VeltaLiaDxString
            Get
                If mvarPurchaseOrderNumber Is Nothing Then
                    mvarPurchaseOrderNumber = New VeltaLiaDxString
                End If
                Return mvarPurchaseOrderNumber
            End Get
        End Property

        Public ReadOnly Property PreviousDeviceName() As VeltaLiaDxString
            Get
                If mvarPreviousDeviceName Is Nothing Then
                    mvarPreviousDeviceName = New VeltaLiaDxString
                    ' Created with RaiseQueryValueEvent on and a handler attached, so the value it
                    ' reports is supplied by PreviousDeviceName_QueryValue rather than by whatever
                    ' was stored.
                    mvarPreviousDeviceName.RaiseQueryValueEvent = True
                    AddHandler mvarPreviousDeviceName.QueryValue, AddressOf PreviousDeviceName_QueryValue
                End If
                Return mvarPreviousDeviceName
            End Get
        End Property
        Public Overridable Sub PreviousDeviceName_QueryValue(ByVal sender As Object, ByVal e As Aldenor.Qt.Dx.VeltaLiaDxQueryValueEventArgs(Of String))
            ' Setting UseNewValue makes the Dx string report NewValue, so the name is looked up
            ' through GetPreviousNodeName each time the event is raised; Overridable lets a
            ' subclass supply a different answer.
            e.UseNewValue = True
            e.NewValue = GetPreviousNodeName()
        End Sub
        Private mvarPreviousDeviceName As Aldenor.Qt.Dx.VeltaLiaDxString

        Public ReadOnly Property PreviousDeviceShortPath() As VeltaLiaDxString
            Get
                If mvarPreviousDeviceShortPath Is Nothing Then
                    mvarPreviousDeviceShortPath = New VeltaLiaDxString
                    ' Same pattern as PreviousDeviceName: the reported value comes from
                    ' GetPreviousNodeShortPath on each query.
                    mvarPreviousDeviceShortPath.RaiseQueryValueEvent = True
                    AddHandler mvarPreviousDeviceShortPath.QueryValue, AddressOf PreviousDeviceShortPath_QueryValue
                End If
                Return mvarPreviousDeviceShortPath
            End Get
        End Property
        Public Overridable Sub PreviousDeviceShortPath_QueryValue(ByVal sender As Object, ByVal e As Aldenor.Qt.Dx.VeltaLiaDxQueryValueEventArgs(Of String))
            e.UseNewValue = True
            e.NewValue = GetPreviousNodeShortPath()
        End Sub
        Private mvarPreviousDeviceShortPath As Aldenor.Qt.Dx.VeltaLiaDxString

        Public ReadOnly Property NextDeviceName() As VeltaLiaDxString
            Get
                If mvarNextDeviceName Is Nothing Then
                    mvarNextDeviceName = New VeltaLiaDxString
                    ' Same pattern, answered by GetNextNodeName.
                    mvarNextDeviceName.RaiseQueryValueEvent = True
                    AddHandler mvarNextDeviceName.QueryValue, AddressOf NextDeviceName_QueryValue
                End If
                Return mvarNextDeviceName
            End Get
        End Property
        Public Overridable Sub NextDeviceName_QueryValue(ByVal sender As Object, ByVal e As Aldenor.Qt.Dx.VeltaLiaDxQueryValueEventArgs(Of String))
            e.UseNewValue = True
            e.NewValue = GetNextNodeName()
        End Sub
        Private mvarNextDeviceName As Aldenor.Qt.Dx.VeltaLiaDxString

        Public ReadOnly Property NextDeviceShortPath() As VeltaLiaDxString
            Get
                If mvarNextDeviceShortPath Is Nothing Then
                    mvarNextDeviceShortPath = New VeltaLiaDxString
                    ' Same pattern, answered by GetNextNodeShortPath.
                    mvarNextDeviceShortPath.RaiseQueryValueEvent = True
                    AddHandler mvarNextDeviceShortPath.QueryValue, AddressOf NextDeviceShortPath_QueryValue
                End If
                Return mvarNextDeviceShortPath
            End Get
        End Property
        Public Overridable Sub NextDeviceShortPath_QueryValue(ByVal sender As Object, ByVal e As Aldenor.Qt.Dx.VeltaLiaDxQueryValueEventArgs(Of String))
            e.UseNewValue = True
            e.NewValue = GetNextNodeShortPath()
        End Sub
        Private mvarNextDeviceShortPath As Aldenor.Qt.Dx.VeltaLiaDxString

        ''' <summary>
        ''' A plain stored string with no QueryValue hook; it is separate from the
        ''' PmGenDestinationUncs list field near the end of the class.
        ''' </summary>
        Public ReadOnly Property PmGenDestinationUncNames() As VeltaLiaDxString
            Get
                If mvarPmGenDestinationUncNames Is Nothing Then
                    mvarPmGenDestinationUncNames = New VeltaLiaDxString
                End If
                Return mvarPmGenDestinationUncNames
            End Get
        End Property
        Private mvarPmGenDestinationUncNames As VeltaLiaDxString

        Public ReadOnly Property NiagaraSwid() As VeltaLiaDxString
            Get
                If mvarNiagaraSwid Is Nothing Then
                    mvarNiagaraSwid = New VeltaLiaDxString
                End If
                Return mvarNiagaraSwid
            End Get
        End Property

        Public ReadOnly Property SoftwareFileNotRequired() As VeltaLiaDxBoolean
            Get
                If mvarSoftwareFileNotRequired Is Nothing Then
                    mvarSoftwareFileNotRequired = New VeltaLiaDxBoolean
                    ' This is the only property that hooks ValueChanged, so switching it on or off
                    ' refreshes the four displayed software-file fields at once; the hook exists
                    ' only after the property has been read once.
                    AddHandler mvarSoftwareFileNotRequired.ValueChanged, AddressOf SoftwareFileNotRequired_Changed
                End If
                Return mvarSoftwareFileNotRequired
            End Get
        End Property

        Private Sub SoftwareFileNotRequired_Changed(ByVal sender As Object, ByVal e As EventArgs)
            ' Recomputes everything instead of using the new value, since GetSoftwareFileInfo
            ' itself reads SoftwareFileNotRequired.Value.
            UpdateSoftwareFileProperties()
        End Sub

        Private Sub UpdateSoftwareFileProperties()
            ' Writes all four display fields from one GetSoftwareFileInfo result so they describe
            ' the same file; with SoftwareFileNotRequired on, for example, the name becomes "n/a"
            ' and the note "No software file required".
            Dim info As VeltaLiaSoftwareFileInfo = GetSoftwareFileInfo()
            SoftwareFileName.Value = info.SoftwareFileName

            ' An empty date gives an empty string; any other date uses the "G" pattern, the
            ' culture's short date with long time.
            If SwDate.IsEmptyDate(info.SoftwareFileDate) Then
                SoftwareFileDate.Value = String.Empty
            Else
                SoftwareFileDate.Value = info.SoftwareFileDate.ToString("G")
            End If
            SoftwareFileAppVersion.Value = info.SoftwareFileAppVersion
            SoftwareFileNote.Value = info.SoftwareFileNote
        End Sub
        Private mvarSoftwareFileNotRequired As VeltaLiaDxBoolean

        Public ReadOnly Property SoftwareFileName() As VeltaLiaDxString
            Get
                If mvarSoftwareFileName Is Nothing Then
                    mvarSoftwareFileName = New VeltaLiaDxString
                    mvarSoftwareFileName.RaiseQueryValueEvent = True
                    ' SoftwareFileName is the only software field with a QueryValue hook, and its
                    ' handler refreshes all four fields.
                    AddHandler mvarSoftwareFileName.QueryValue, AddressOf SoftwareFileName_QueryValue
                End If
                Return mvarSoftwareFileName
            End Get
        End Property
        Public Overridable Sub SoftwareFileName_QueryValue(ByVal sender As Object, ByVal e As Aldenor.Qt.Dx.VeltaLiaDxQueryValueEventArgs(Of String))
            ' Does not set UseNewValue; instead it writes fresh values into SoftwareFileName and
            ' its three siblings, so querying the name also refreshes the date, version and note.
            UpdateSoftwareFileProperties()
        End Sub
        Private mvarSoftwareFileName As Aldenor.Qt.Dx.VeltaLiaDxString

        Public ReadOnly Property SoftwareFileDate() As VeltaLiaDxString
            Get
                If mvarSoftwareFileDate Is Nothing Then
                    mvarSoftwareFileDate = New VeltaLiaDxString
                End If
                Return mvarSoftwareFileDate
            End Get
        End Property

        Public ReadOnly Property SoftwareFileAppVersion() As VeltaLiaDxString
            Get
                If mvarSoftwareFileAppVersion Is Nothing Then
                    mvarSoftwareFileAppVersion = New VeltaLiaDxString
                End If
                Return mvarSoftwareFileAppVersion
            End Get
        End Property

        Public ReadOnly Property SoftwareFileNote() As VeltaLiaDxString
            Get
                If mvarSoftwareFileNote Is Nothing Then
                    mvarSoftwareFileNote = New VeltaLiaDxString
                End If
                Return mvarSoftwareFileNote
            End Get
        End Property

#Region " Topology Utilities "

        ' Returns a list of this device's buses. (NOTE: There is a single property to access after the class has been cast to the correct sub-type.)
        Public Function GetChildBuses() As VeltaLiaBusList
            ' Collects the child nodes of bus type into a VeltaLiaBusList; HasChildDevices and the
            ' GetOrCreate helpers build on this list.
            Return GetChildNodes(Of VeltaLiaBusNode, VeltaLiaBusList)()
        End Function

#Region " Parent Bus "

        Public Overrides Property ParentNode() As VeltaLiaGraphNode
            Get
                Return MyBase.ParentNode
            End Get
            Set(ByVal value As VeltaLiaGraphNode)
                ' Returns early when the parent is unchanged, so handlers are not attached twice
                ' and the format string is not recalculated without cause.
                If ParentNode Is value Then Return

                ' Handlers on the old parent are removed before the base assignment; otherwise
                ' changes to the old bus would keep reaching this device after it moved.
                If MyBase.ParentNode IsNot Nothing Then
                    RemoveHandler MyBase.ParentNode.ParentNodeChanging, AddressOf ParentBus_ParentDeviceChanging
                    RemoveHandler MyBase.ParentNode.ParentNodeChanged, AddressOf ParentBus_ParentDeviceChanged
                End If

                MyBase.ParentNode = value

                ' Called after the base setter so CalculateFormatString sees the new parent; it
                ' also raises ParentNodeChanged for this device.
                OnParentBusChanged()

                If MyBase.ParentNode IsNot Nothing Then
                    ' Subscribes to the new parent's own parent changes, so moving the bus under
                    ' another device reaches this device through ParentBus_ParentDeviceChanged.
                    AddHandler MyBase.ParentNode.ParentNodeChanging, AddressOf ParentBus_ParentDeviceChanging
                    AddHandler MyBase.ParentNode.ParentNodeChanged, AddressOf ParentBus_ParentDeviceChanged
                End If
            End Set
        End Property

        Public ReadOnly Property ParentBus() As VeltaLiaBusNode
            Get
                If ParentNode Is Nothing Then Return Nothing
                ' Returns Nothing when the parent is another kind of node, which lets
                ' GetParentDeviceAndBusName and the Niagara walks stop instead of failing on a
                ' cast.
                If Not SwType.IsSameClassOrSubclass(ParentNode, GetType(VeltaLiaBusNode)) Then Return Nothing

                Return CType(ParentNode, VeltaLiaBusNode)
            End Get
        End Property

        Private Sub ParentBus_ParentDeviceChanging(ByVal sender As Object, ByVal e As EventArgs)
            ' Forwards the bus's Changing notice as this device's own, so listeners on this device
            ' hear about a move higher up the tree.
            RaiseParentNodeChangingEvent()
        End Sub

        Private Sub ParentBus_ParentDeviceChanged(ByVal sender As Object, ByVal e As EventArgs)
            ' The bus itself stays the same but its device changed, so the format string is
            ' recalculated and the change is raised for this device.
            OnParentBusChanged()
        End Sub

        Private Sub OnParentBusChanged()
            ' Needs ParentProject to be set when the parent changes, since the format string comes
            ' from the project's DeviceFormatStringGenerator.
            ParentProject.DeviceFormatStringGenerator.CalculateFormatString(Me)
            RaiseParentNodeChangedEvent()
        End Sub

        Public ReadOnly Property HasChildDevices() As Boolean
            Get
                ' Looks one level down only: true as soon as any child bus reports at least one
                ' device, false when there are no buses or all are empty.
                For Each childBus As VeltaLiaBusNode In GetChildBuses()
                    If childBus.GetChildDevices.Count > 0 Then Return True
                Next
                Return False
            End Get
        End Property

#End Region '"Parent Bus"

        Protected Overrides Function IsValidChild(ByVal master As VeltaLiaStencilMaster) As Boolean
            ' Only file folders and buses may be placed directly under a device; any other stencil
            ' is refused here.
            Return (master.GraphNodeType = VeltaLiaGraphNodeType.FileFolder OrElse _
                    master.GraphNodeType = VeltaLiaGraphNodeType.Bus)
        End Function

        ' Returns false if the given bus type is not a valid bus type for the parent of the current devive type.
        ' For example an Asd can be nested on a RS-232 bus, but a LonNode cannot be nested on a RS-232 bus.
        Public Overridable Function IsValidParentBusType(ByVal btType As VeltaLiaBusType) As Boolean
            ' The base accepts every bus type.
            Return True
        End Function

        Public Overridable Function GetOrCreateChildBus(ByVal intBusType As VeltaLiaBusType, ByVal strCreateBusName As String, ByRef strError As String) As VeltaLiaBusNode
            Dim busChild As VeltaLiaBusNode

            ' Reuses an existing child bus of that type; strError is left untouched on this path
            ' and is set only by CreateChildBus.
            busChild = GetChildBuses.FindByBusType(intBusType, "")
            If busChild IsNot Nothing Then Return busChild

            Return CreateChildBus(strCreateBusName, intBusType, strError)
        End Function

        Public Overridable Function GetOrCreateBacnetChildBus(ByVal intCreateBusType As VeltaLiaBusType, ByVal strCreateBusName As String, ByRef strError As String) As VeltaLiaBusNode
            Dim busChild As VeltaLiaBusNode

            ' Matches whatever bus FindBacnetBus accepts, regardless of intCreateBusType; that
            ' type is used only if a new bus has to be created.
            busChild = GetChildBuses.FindBacnetBus("")
            If busChild IsNot Nothing Then Return busChild

            Return CreateChildBus(strCreateBusName, intCreateBusType, strError)
        End Function

        Public Overridable Function CreateChildBus(ByVal strBusName As String, ByVal intBusType As VeltaLiaBusType, ByRef strError As String) As VeltaLiaBusNode
            Dim projectGraph As VeltaLiaProjectGraph
            Dim masterList As VeltaLiaStencilMasterList
            Dim master As VeltaLiaStencilMaster
            Dim busNew As VeltaLiaBusNode
            Dim strClassName As String

            projectGraph = ParentProject.ProjectGraph
            masterList = VeltaLiaStencilMasterList.GetStencilMasterList()

            ' Maps the bus type to a stencil master class name, then looks the master up in the
            ' shared stencil list.
            strClassName = VeltaLiaBusNode.BusTypeToStencilMasterClassName(intBusType)

            master = masterList.StencilMasterDictionary.Item(strClassName)
            ' CreateNode signals failure by returning Nothing; name and type are set before
            ' AddChildNode so the bus joins the tree already configured.
            busNew = CType(projectGraph.CreateNode(master, strError), VeltaLiaBusNode)
            If busNew IsNot Nothing Then
                busNew.Name.Value = strBusName
                busNew.BusType.Value = intBusType
                AddChildNode(busNew, VeltaLiaNodeMovePosition.None, Nothing)
            End If

            ' Nothing here means creation failed, and the caller should read strError.
            Return busNew
        End Function

        Public ReadOnly Property IsAsdDevice() As Boolean
            Get
                ' Each Is/CastTo pair returns Nothing instead of throwing when the node fails the
                ' IsSameClassOrSubclass check for the requested class.
                Return SwType.IsSameClassOrSubclass(Me, GetType(Asd.VeltaLiaAsdDeviceNode))
            End Get
        End Property

        Public Function CastToAsdDevice() As Asd.VeltaLiaAsdDeviceNode
            If IsAsdDevice = False Then Return Nothing

            Return CType(Me, Asd.VeltaLiaAsdDeviceNode)
        End Function

        Public ReadOnly Property IsBacnetDevice() As Boolean
            Get
                Return SwType.IsSameClassOrSubclass(Me, GetType(Bacnet.VeltaLiaBacnetDeviceNode))
            End Get
        End Property

        Public Function CastToBacnetDevice() As Bacnet.VeltaLiaBacnetDeviceNode
            If IsBacnetDevice = False Then Return Nothing

            Return CType(Me, Bacnet.VeltaLiaBacnetDeviceNode)
        End Function

        Public ReadOnly Property IsLonNode() As Boolean
            Get
                Return SwType.IsSameClassOrSubclass(Me, GetType(Lon.VeltaLiaLonNode))
            End Get
        End Property

        Public Function CastToLonNode() As Lon.VeltaLiaLonNode
            If IsLonNode = False Then Return Nothing

            Return CType(Me, Lon.VeltaLiaLonNode)
        End Function

        Public ReadOnly Property IsLonDevice() As Boolean
            Get
                Return SwType.IsSameClassOrSubclass(Me, GetType(Lon.VeltaLiaLonDeviceNode))
            End Get
        End Property

        Public Function CastToLonDevice() As Lon.VeltaLiaLonDeviceNode
            If IsLonDevice = False Then Return Nothing

            Return CType(Me, Lon.VeltaLiaLonDeviceNode)
        End Function

        Public ReadOnly Property IsLonRouter() As Boolean
            Get
                Return SwType.IsSameClassOrSubclass(Me, GetType(Lon.VeltaLiaLonRouterNode))
            End Get
        End Property

        Public Function CastToLonRouter() As Lon.VeltaLiaLonRouterNode
            If IsLonRouter = False Then Return Nothing

            Return CType(Me, Lon.VeltaLiaLonRouterNode)
        End Function

        Public ReadOnly Property IsNiagaraDevice() As Boolean
            Get
                Return SwType.IsSameClassOrSubclass(Me, GetType(Niagara.VeltaLiaNiagaraDeviceNode))
            End Get
        End Property

        Public Function CastToNiagaraDevice() As Niagara.VeltaLiaNiagaraDeviceNode
            If IsNiagaraDevice = False Then Return Nothing

            Return CType(Me, Niagara.VeltaLiaNiagaraDeviceNode)
        End Function

        Public ReadOnly Property IsGcmDevice() As Boolean
            Get
                Return SwType.IsSameClassOrSubclass(Me, GetType(Gcm.VeltaLiaGcmDeviceNode))
            End Get
        End Property
        Public Function CastToGcmDevice() As Gcm.VeltaLiaGcmDeviceNode
            If IsGcmDevice = False Then Return Nothing

            Return CType(Me, Gcm.VeltaLiaGcmDeviceNode)
        End Function

        Public Function IsType(Of T)() As Boolean
            ' Generic form of the Is checks above.
            Return SwType.IsSameClassOrSubclass(Me, GetType(T))
        End Function

        Public Function CastTo(Of T As VeltaLiaDeviceNode)() As T
            ' Unlike the CastTo helpers it checks nothing first, so a wrong T raises
            ' InvalidCastException; test with IsType beforehand.
            Return CType(Me, T)
        End Function

#End Region

#Region " ParentBus "

        Public Function GetParentDeviceAndBusName() As String
            ' Examples: no parent bus gives an empty string, bus "B1" with no device gives "B1",
            ' and bus "B1" under device "D1" gives "D1/B1".
            If ParentBus Is Nothing Then Return String.Empty
            If ParentBus.ParentDevice Is Nothing Then Return ParentBus.Name.Value
            Return ParentBus.ParentDevice.Name.Value & "/" & ParentBus.Name.Value
        End Function

#End Region

        Public Overridable Function DeviceTypeDisplayText() As String
            ' The default text is the part number; subclasses may override it.
            Return PartNumber.ToString
        End Function

        Public Function GetParentNiagaraDevice() As Niagara.VeltaLiaNiagaraDeviceNode
            ' Walks upward through bus and device pairs and returns Nothing as soon as the chain
            ' breaks.
            If ParentBus Is Nothing Then Return Nothing
            If ParentBus.ParentDevice Is Nothing Then Return Nothing

            If SwType.IsSameClassOrSubclass(ParentBus.ParentDevice, GetType(Niagara.VeltaLiaNiagaraDeviceNode)) Then Return CType(ParentBus.ParentDevice, Niagara.VeltaLiaNiagaraDeviceNode)

            ' Not found at this level, so the search recurses from the parent device, and the
            ' first Niagara ancestor on the way up is returned. Example: a device on a bus under
            ' another device, whose bus hangs under a VeltaLiaNiagaraDeviceNode, returns that node
            ' after two steps.
            Return ParentBus.ParentDevice.GetParentNiagaraDevice
        End Function
        Public Function IsChildOfNiagaraDevice() As Boolean
            If ParentBus Is Nothing Then Return False
            If ParentBus.ParentDevice Is Nothing Then Return False
            ' Same upward walk as GetParentNiagaraDevice, returning only whether one was found;
            ' the device itself is never counted, only its ancestors.
            If SwType.IsSameClassOrSubclass(ParentBus.ParentDevice, GetType(Niagara.VeltaLiaNiagaraDeviceNode)) Then Return True

            Return ParentBus.ParentDevice.IsChildOfNiagaraDevice
        End Function

#Region " Software File "

        Public Overridable Function GetSoftwareFileType() As String
            ' The default is empty, so unless a subclass overrides this, GetSoftwareFileInfo
            ' searches for files whose type is an empty string.
            Return String.Empty
        End Function

        Public Overridable Function GetSoftwareFileInfo() As VeltaLiaSoftwareFileInfo
            Dim info As New VeltaLiaSoftwareFileInfo

            ' The opt-out takes precedence over every file search: the result is marked found with
            ' a placeholder name and note, and no file is loaded.
            If SoftwareFileNotRequired.Value = True Then
                info.SoftwareFileFound = True
                info.SoftwareFileName = "n/a"
                info.SoftwareFileNote = "No software file required"
                Return info
            End If

            Dim fileList As VeltaLiaFileList = FileManager.GetFileList
            Dim list As VeltaLiaFileList

            'There should be a file for each device type, this property should be overridden in the derived device class to return the proper file type.
            'Default behavior is to return the list of all files that have a type matching this device type.

            'First, search for explicit software file designation.
            list = fileList.FindFilesBySoftwareFileStatus(VeltaLiaFileSoftwareFileStatus.IsCurrentSoftwareFile)

            ' Each search below follows one rule: one match is taken as is, several are narrowed
            ' to the latest last-modified file, and none falls through to the next search.
            ' Example: three files flagged current give the newest of them with the note "The most
            ' recent of 3 files explicitly declared as current software file".
            If list.Count = 1 Then
                info.LoadFromFileNode(list.Item(0))
                info.SoftwareFileNote = "Explicitly declared as current software file"
                Return info
            ElseIf list.Count > 1 Then
                info.LoadFromFileNode(list.FindFileWithLatestLastModifiedDate())
                info.SoftwareFileNote = "The most recent of " & list.Count.ToString & " files explicitly declared as current software file"
                Return info
            End If

            ' Only this exact type string takes the two-step WPT search; every other type uses the
            ' single search in the Else branch.
            If GetSoftwareFileType() = "WorkPlace Tech Application" Then
                'This is the stupidly complicated WorkPlace Tech case.  When software files are imported, any file that seems to be a new version of another WPT file
                '  has its "current software file" status set to IsNotCurrentSoftwareFile to prevent the PM from attempting to reload the application's reference
                '  file once for each version.  The device property for the software file name is also the name of the reference file for the application.  Because
                '  of the "weed out the old applications" the one with the latest date may not be the right one to use.  Fortunately the app name should be in the 
                '  Note file.  To find the file, look for one the devices is assigned to that has a name which is referenced in that file's note.
                list = fileList.FindFilesByTypeAndSoftwareFileStatus("WorkPlace Tech Application", VeltaLiaFileSoftwareFileStatus.Unknown)
                If list.Count = 1 Then
                    info.LoadFromFileNode(list.Item(0))
                    info.SoftwareFileNote = "Assumed current (its the only WPT file with the device)"
                    Return info
                ElseIf list.Count > 1 Then
                    info.LoadFromFileNode(list.FindFileWithLatestLastModifiedDate)
                    info.SoftwareFileNote = "Assumed current (its the most recent of " & list.Count.ToString & " WPT files)"
                    Return info
                End If

                'This should be the same as for the non WPT case, but unknown files with a VSD extension.
                list = fileList.FindFilesByExtAndSoftwareFileStatus("VSD", VeltaLiaFileSoftwareFileStatus.Unknown)
                If list.Count = 1 Then
                    info.LoadFromFileNode(list.Item(0))
                    info.SoftwareFileNote = "Assumed current (its the only VSD file with the device)"
                    Return info
                ElseIf list.Count > 1 Then
                    info.LoadFromFileNode(list.FindFileWithLatestLastModifiedDate)
                    info.SoftwareFileNote = "Assumed current (its the most recent of " & list.Count.ToString & " VSD files)"
                    Return info
                End If

            Else
                'See if there is only one file with the type which matches the typical device type.
                list = fileList.FindFilesByTypeAndSoftwareFileStatus(GetSoftwareFileType, VeltaLiaFileSoftwareFileStatus.Unknown)
                ' Both fallback paths consider only files whose status is Unknown, so a file
                ' marked IsNotCurrentSoftwareFile is never picked by them.
                If list.Count = 1 Then
                    info.LoadFromFileNode(list.Item(0))
                    info.SoftwareFileNote = "Assumed current (its the only software file with the device)"
                    Return info
                ElseIf list.Count > 1 Then
                    info.LoadFromFileNode(list.FindFileWithLatestLastModifiedDate)
                    info.SoftwareFileNote = "Assumed current (its the most recent of " & list.Count.ToString & " software files)"
                    Return info
                End If

            End If

            ' No search matched, so the info is returned as constructed, with nothing loaded and
            ' no note set.
            Return info
        End Function

#End Region

#Region " Context Menu "

        ''' <summary>
        ''' Holds the parameters of the latest GetContextMenuItems call so the click handlers, which
        ''' receive only sender and e, can reach the tree node.
        ''' </summary>
        Private paramsContextMenu As VeltaLiaContextMenu.CreateContextMenuItemParameters

        Public Overrides Function GetContextMenuItems(ByVal params As VeltaLiaContextMenu.CreateContextMenuItemParameters) As List(Of ToolStripItem)
            Dim list As List(Of ToolStripItem) = MyBase.GetContextMenuItems(params)
            ' Each menu build replaces the stored parameters, and the handlers read whatever was
            ' stored last.
            paramsContextMenu = params

            ' Tools Submenu
            Dim itmTools As New ToolStripMenuItem("Tools")
            ' The Tools submenu is appended after the base items, and a separator divides its two
            ' entries.
            list.Add(itmTools)
            Dim itmWorkPlaceTech As New ToolStripMenuItem("Open WorkPlace Tech...", Nothing, AddressOf mnuWorkPlaceTech_Click)
            itmTools.DropDownItems.Add(itmWorkPlaceTech)
            itmTools.DropDownItems.Add(New ToolStripSeparator)
            Dim itmScanFiles As New ToolStripMenuItem("Scan Files...", Nothing, AddressOf mnuScanFiles_Click)
            itmTools.DropDownItems.Add(itmScanFiles)

            Return list
        End Function

        Public Sub mnuWorkPlaceTech_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim form As New frmWorkPlaceTechOpen
            ' The form is shown before Initialize; if Initialize returns False the form is closed
            ' again and nothing else happens.
            form.Show()
            If form.Initialize(paramsContextMenu.TreeNode, VeltaLiaTreeType.NetworkTree, True, Nothing) = False Then
                form.Close()
                Return
            End If
        End Sub

        Public Sub mnuScanFiles_Click(ByVal sender As Object, ByVal e As EventArgs)
            ' Shown modally; Using disposes the form once ShowDialog returns.
            Using form As New VeltaLiaFormFileScanner
                form.Initialize(paramsContextMenu.TreeNode)
                Call form.ShowDialog()
            End Using
        End Sub

#End Region

        Public Overridable Function DeviceAddressDisplay() As String
            ' The base returns an empty string; subclasses supply their address text.
            Return String.Empty
        End Function

        '-------------------------------------------------------------------------------
        '   COMMON PM GENERATION PROPERTIES
        '-------------------------------------------------------------------------------

        Public Overridable Property DeviceName() As String
            Get
                ' By default the device name is the node's Name, and both getter and setter go
                ' through Name.Value.
                Return Name.Value
            End Get
            Set(ByVal value As String)
                Name.Value = value
            End Set
        End Property
        Public Property PmGenGenerateDeviceName() As String
            Get
                ' An explicit non-empty value wins; assigning String.Empty or Nothing, which VB
                ' compares equal to an empty string, brings back the derived name.
                If mvarPmGenGenerateDeviceName <> String.Empty Then Return mvarPmGenGenerateDeviceName

                ' Otherwise the name is derived on each read from DeviceName through CleanNodeName
                ' with "X_", so it follows later renames.
                Return Niagara.VeltaLiaNiagaraXmlFile.Node.CleanNodeName(DeviceName, "X_")
            End Get
            Set(ByVal value As String)
                mvarPmGenGenerateDeviceName = value
            End Set
        End Property

        Public Property PmGenUncDisplayOrder() As Integer
            Get
                Return mvarPmGenUncDisplayOrder
            End Get
            Set(ByVal value As Integer)
                mvarPmGenUncDisplayOrder = value
            End Set
        End Property

        Public Property PmGenEsDisplayOrder() As Integer
            Get
                Return mvarPmGenEsDisplayOrder
            End Get
            Set(ByVal value As Integer)
                mvarPmGenEsDisplayOrder = value
            End Set
        End Property

        Public Property PmGenUncDeviceParentSwid() As String
            Get
                Return mvarPmGenUncDeviceParentSwid
            End Get
            Set(ByVal value As String)
                mvarPmGenUncDeviceParentSwid = value
            End Set
        End Property

        Public Property DeviceSlinkSensorPartNumber() As String
            Get
                Return mvarDeviceSlinkSensorPartNumber
            End Get
            Set(ByVal value As String)
                mvarDeviceSlinkSensorPartNumber = value
            End Set
        End Property

        Public Property DeviceDisplayParams() As SwParameterCollection
            Get
                Return mvarDeviceDisplayParams
            End Get
            Set(ByVal value As SwParameterCollection)
                mvarDeviceDisplayParams = value
            End Set
        End Property

        Public Overridable Function ExpandLpidWithNamespace(ByVal strLpid As String, ByRef boolExpanded As Boolean) As String
            System.Diagnostics.Debugger.Break()
            Return String.Empty
        End Function

        Public Function PmGenDesitnationSingleUnc(Optional ByRef strError As String = "") As Niagara.VeltaLiaNiagaraDeviceNode
            ' Exactly one destination is required: zero or several set strError and return
            ' Nothing, for example two entries give "There is more than one (2) destination UNC
            ' for the GCM".
            If PmGenDestinationUncs.Count = 0 Then
                strError = "There are no destination UNCs for the GCM"
                Return Nothing
            End If

            If PmGenDestinationUncs.Count > 1 Then
                strError = "There is more than one (" & PmGenDestinationUncs.Count.ToString & ") destination UNC for the GCM"
                Return Nothing
            End If

            ' Cleared on success so a caller that reuses the variable does not see an earlier
            ' message.
            strError = String.Empty
            Return PmGenDestinationUncs.Item(0)
        End Function

        Public Overrides Function OnGraphNodeCreated() As Boolean
            ' Runs once the node has been created and adds one bus for each ChildBusDescriptors
            ' entry of the stencil.
            For Each strDescriptor As String In StencilMaster.ChildBusDescriptors
                'Format:   "Bacnet MS/TP:BacnetMstp"
                'Part 1 = Name
                'Part 2 = Type
                Dim strParts() As String = strDescriptor.Split(":"c)
                ' Splits on every colon and skips entries without one; for "A:B:C" the name is
                ' "A", the type is "B", and the rest is ignored.
                If strParts.Length < 2 Then Continue For

                ' VeltaLiaBusType.Generic is passed as the fallback for a type name that cannot be
                ' parsed.
                Dim busChildType As VeltaLiaBusType = SwEnum.Parse(Of VeltaLiaBusType)(strParts(1), VeltaLiaBusType.Generic)

                Dim masterBus As VeltaLiaStencilMaster = Nothing

                ' LonWorks buses use the "Bus.Lon" master, and every other type, including the
                ' Generic fallback, uses "Bus".
                Select Case busChildType
                    Case VeltaLiaBusType.LonWorks
                        masterBus = VeltaLiaStencilMasterList.GetStencilMasterList.StencilMasterDictionary.Item("Bus.Lon")
                    Case Else
                        masterBus = VeltaLiaStencilMasterList.GetStencilMasterList.StencilMasterDictionary.Item("Bus")
                End Select

                ' A missing master or a failed creation skips that descriptor silently, and the
                ' method still returns True.
                If masterBus Is Nothing Then Continue For

                Dim strCreateError As String = ""
                Dim busChild As VeltaLiaBusNode = CType(Project.ProjectGraph.CreateNode(masterBus, strCreateError), VeltaLiaBusNode)
                If busChild Is Nothing Then Continue For

                busChild.Name.Value = strParts(0)
                busChild.BusType.Value = busChildType
                ' Name and type are set before the bus is added, as in CreateChildBus.
                AddChildNode(busChild, VeltaLiaNodeMovePosition.None, Nothing)
            Next

            Return True
        End Function

        Private mvarLocationInstalled As Aldenor.Qt.Dx.VeltaLiaDxString
        Private mvarLocationServed As Aldenor.Qt.Dx.VeltaLiaDxString
        Private mvarVendorOrderNumber As Aldenor.Qt.Dx.VeltaLiaDxString
        Private mvarPurchaseOrderNumber As Aldenor.Qt.Dx.VeltaLiaDxString
        Private mvarPhysicalOrder As Aldenor.Qt.Dx.VeltaLiaDxInteger
        Private mvarHasTerminator As Aldenor.Qt.Dx.VeltaLiaDxBoolean
        Private mvarNiagaraSwid As Aldenor.Qt.Dx.VeltaLiaDxString
        Private mvarSoftwareFileDate As Aldenor.Qt.Dx.VeltaLiaDxString
        Private mvarSoftwareFileAppVersion As Aldenor.Qt.Dx.VeltaLiaDxString
        Private mvarSoftwareFileNote As Aldenor.Qt.Dx.VeltaLiaDxString
        ''' <summary>
        ''' The fields below are plain members, not Dx properties, and none is registered in
        ''' InitializePropertyDefinitions, so none of them reaches the property tab.
        ''' </summary>
        Public TempFlag As Boolean
        Public PmGenReportCode As Global.Aldenor.Qt.Compiler.VeltaLiaCompilerReportCodes.DeviceReportCode
        Public PmGenReportNote As String = String.Empty
        Public PmGenGenerate As Boolean = True
        Public PmGenGenerateInUncDevice As Niagara.VeltaLiaNiagaraDeviceNode
        ''' <summary>
        ''' Empty by default, which makes PmGenGenerateDeviceName fall back to the cleaned
        ''' DeviceName.
        ''' </summary>
        Private mvarPmGenGenerateDeviceName As String = String.Empty
        Private mvarPmGenUncDisplayOrder As Integer
        Private mvarPmGenEsDisplayOrder As Integer
        Private mvarPmGenUncDeviceParentSwid As String = String.Empty
        Public PmGenFormControl As Control
        ''' <summary>
        ''' Created with the node, so PmGenDesitnationSingleUnc can read Count without a Nothing
        ''' check unless this public field is reassigned.
        ''' </summary>
        Public PmGenDestinationUncs As New Niagara.VeltaLiaNiagaraDeviceList
        Private mvarPmGenEsParentSwid As Aldenor.Qt.Dx.VeltaLiaDxString
        Private mvarPmGenEsLogicContainerName As Aldenor.Qt.Dx.VeltaLiaDxString
        Private mvarDeviceSlinkSensorPartNumber As String = String.Empty
        ''' <summary>
        ''' Starts as an empty collection rather than Nothing.
        ''' </summary>
        Private mvarDeviceDisplayParams As New SwParameterCollection
        Public ParentSystemName As String = String.Empty
        Public ParentSystemDevice As String = String.Empty
        ''' <summary>
        ''' Created with the Device context of PmLogicBlockList.
        ''' </summary>
        Public LogicBlocks As New PmLogicBlockList(PmLogicBlockListContext.Device)
        Public PmGenUncDeviceXml As XmlElement = Nothing
        Public PmGenTableName As String = String.Empty
        Public PmGenTableDisplayOrder As Integer
        Public PmGenTableRowHeader As String = String.Empty
        Public PmGenReportNoteList As New List(Of String)
        Public ApplicationName As String = String.Empty
        Public VavAhuNumber As Integer
        Public VavMaxCfm As Integer
        Public VavMinCfm As Integer

    End Class
End Namespace
