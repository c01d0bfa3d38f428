' Represents a project device whose device type decides whether it exposes private and public
' Ethernet settings, and which owns a block database file that it turns into a block graph for
' compiling and reporting. Property definitions are built once and shared by every instance, while
' each instance creates its Ethernet interfaces, block manager and VeoInfo on first use.
' LoadForCompiler has to run first: it opens the block manager, clears earlier generated state,
' builds the graph into PmBlocksPageRootBlocks and PmBlocksUngraphed, and checks pointer values.
' FindDevicesForRootBlocks then ties page root blocks to child Asd or Lon devices, and
' GenerateBlockGraphReport writes the generated results for blocks and attributes into an Excel
' worksheet.
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports Aldenor.Collections.Generic.Xml
Imports Aldenor.Data
Imports Aldenor.Data.Database
Imports Aldenor.IO
Imports Aldenor.Qt.Compiler
Imports Aldenor.Qt.Compiler.VeltaLiaCompilerAsdGcmToUnc.GcmSerial
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.Node.Devices.Asd
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks
Imports Aldenor.Qt.Node.Devices.Interfaces
Imports Aldenor.Qt.Node.Devices.Lon
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.PmToBeMoved
Imports Aldenor.Qt.PmToBeMoved.Supersedes
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Office
Imports Microsoft.Office.Interop
Imports Aldenor.Windows.Forms
Imports Aldenor.Telephony
Imports Aldenor.Types

Namespace Node.Devices.Gcm


Public Class VeltaLiaGcmDeviceNode
	Inherits VeltaLiaDeviceNode
	Implements IVeltaLiaDevicePrivateEthernet
	Implements IVeltaLiaDevicePublicEthernet

	''' <summary>
	''' Shared by all instances, so the list is built once, by whichever instance first reads
	''' NodePropertyDefinitions, and is reused after that.
	''' </summary>
	Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

	' Interface implementations
	Private mvarDevicePrivateEthernetInterface As VeltaLiaDevicePrivateEthernetInterface
	Private mvarDevicePublicEthernetInterface As VeltaLiaDevicePublicEthernetInterface

	' Properties
	Private mvarGcmDeviceType As VeltaLiaDxGcmDeviceType
	''' <summary>
	''' Each backing field stays Nothing until its property getter first runs, and that getter
	''' creates an empty value, so callers never get Nothing from the property.
	''' </summary>
	Private mvarNetworkNumber As VeltaLiaDxInteger
	Private mvarGcmNumber As VeltaLiaDxInteger
	Private mvarSignalPointDescriptorPrefixList As VeltaLiaDxString
	Private mvarLonConfigFileName As VeltaLiaDxString

	''' <summary>
	''' Only stored and returned through FormGcmWizard; nothing else in this class reads it.
	''' </summary>
	Private mvarFormGcmWizard As VeltaLiaFormGcmWizard

	' Global variable for asd block manager
	Private mvarBlockManager As VeltaLiaAsdBlockManager

	' Used within PMV2 code
	Private mvarIsLoadedForCompiler As Boolean

	' PmVersion2 variables
	Public PmGenXmlGcmSerialDevice As XmlElement			' The xml section starting at the device level

	' The xml section for the OD serial device
	Public PmGenXmlPollOnDemand As XmlElement

	' List of the unique serial points for this device.
	Public PmGenSerialPoints As New SignalGcmSerialPointInfoList
	''' <summary>
	''' LoadForCompiler unloads and clears this station and the trunk element below before each
	''' compile load, so no learn state carries over from one load to the next.
	''' </summary>
	Public PmGenLonLearnStation As VeltaLiaNiagaraStationManager
	Public PmGenLonLearnXmlLonTrunk As XmlElement
	''' <summary>
	''' BuildBlockGraph fills both lists; they stay Nothing until it has run at least once.
	''' </summary>
	Public PmBlocksPageRootBlocks As VeltaLiaAsdBlockList = Nothing
	Public PmBlocksUngraphed As VeltaLiaAsdBlockList = Nothing
	''' <summary>
	''' Public backing field for VeoInfo; assigning it directly skips the lazy database load in that
	''' property.
	''' </summary>
	Public mvarVeoInfo As VeoInfo

	''' <summary>
	''' Passes a null project, so no interfaces are registered here and no graph-loaded handler is
	''' attached; the Ethernet properties still create their objects on first access.
	''' </summary>
	Public Sub New()
		MyBase.New(Nothing)
	End Sub
	''' <summary>
	''' The two RegisterInterface calls go through the lazy getters, so both Ethernet interface
	''' objects exist from construction onward, whatever the device type later becomes.
	''' </summary>
	Public Sub New(ByVal qtProject As VeltaLiaProject)
		MyBase.New(qtProject)
		Me.IsMasterNodeForPath = True
		Me.RegisterInterface(Me.DevicePrivateEthernetInterface)
		Me.RegisterInterface(Me.DevicePublicEthernetInterface)
		' The ProjectGraphLoaded subscription is made only when a project is supplied.
		If Not qtProject Is Nothing Then
			AddHandler ParentProject.ProjectGraphLoaded, AddressOf ParentProject_ProjectLoaded
		End If
	End Sub
	''' <summary>
	''' Runs once the project graph has loaded. If the child bus that FindByBusType returns for
	''' ModbusEthernetTcp is named "Lcm", its bus type is changed to Lcm; any other name leaves the
	''' bus alone.
	''' </summary>
	Private Sub ParentProject_ProjectLoaded(ByVal sender As Object, ByVal e As EventArgs)
		Dim qtLcmBus As VeltaLiaBusNode = GetChildBuses.FindByBusType(VeltaLiaBusType.ModbusEthernetTcp, "")
		If Not qtLcmBus Is Nothing AndAlso qtLcmBus.Name.Value = "Lcm" Then qtLcmBus.BusType.Value = VeltaLiaBusType.Lcm
	End Sub
	Public ReadOnly Property DevicePrivateEthernetInterface() As VeltaLiaDevicePrivateEthernetInterface Implements IVeltaLiaDevicePrivateEthernet.DevicePrivateEthernetInterface
		Get
			If mvarDevicePrivateEthernetInterface Is Nothing Then mvarDevicePrivateEthernetInterface = New VeltaLiaDevicePrivateEthernetInterface
			Return mvarDevicePrivateEthernetInterface
		End Get
	End Property
	Public ReadOnly Property DevicePublicEthernetInterface() As VeltaLiaDevicePublicEthernetInterface Implements IVeltaLiaDevicePublicEthernet.DevicePublicEthernetInterface
		Get
			If mvarDevicePublicEthernetInterface Is Nothing Then mvarDevicePublicEthernetInterface = New VeltaLiaDevicePublicEthernetInterface
			Return mvarDevicePublicEthernetInterface
		End Get
	End Property
	''' <summary>
	''' Both Ethernet interface names are answered here rather than by the base class. For example,
	''' an LNC device returns True for "VeltaLiaDevicePublicEthernetInterface", and a device of any
	''' type outside LNC, ASC and ASD returns False. Every other interface name goes to the base
	''' class.
	''' </summary>
	Public Overrides Function ImplementsInterface(ByVal strInterfaceName As String) As Boolean
		If strInterfaceName = "VeltaLiaDevicePrivateEthernetInterface" OrElse _
		strInterfaceName = "VeltaLiaDevicePublicEthernetInterface" Then
			Select Case Me.GcmDeviceType.Value
				Case VeltaLiaGcmDeviceType.LNC, VeltaLiaGcmDeviceType.ASC, VeltaLiaGcmDeviceType.ASD
					Return True
				Case Else
					Return False
			End Select
		End If
		Return MyBase.ImplementsInterface(strInterfaceName)
	End Function
	''' <summary>
	''' On first use the shared list is filled by InitializePropertyDefinitions on the calling
	''' instance. Every later call, from any instance, gets that same list.
	''' </summary>
	Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
		Get
			If mvarNodePropertyDefinitions Is Nothing Then
				mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList
				Me.InitializePropertyDefinitions(mvarNodePropertyDefinitions)
			End If
			Return mvarNodePropertyDefinitions
		End Get
	End Property
	''' <summary>
	''' Order matters: base definitions come first, then those of both Ethernet interfaces, then
	''' this node's five properties. NetworkNumber defaults to 1 within 1 to 255, and GcmNumber
	''' defaults to 1 within 1 to 31.
	''' </summary>
	Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
		MyBase.InitializePropertyDefinitions(listDefinitions)

		Me.DevicePrivateEthernetInterface.InitializePropertyDefinitions(listDefinitions)
		Me.DevicePublicEthernetInterface.InitializePropertyDefinitions(listDefinitions)

		listDefinitions.AddPropertyDefinition("GcmDeviceType", "Device Type", _
			VeltaLiaNodePropertyFlags.InXml, "", "", "")

		Dim qtPropDef As VeltaLiaNodePropertyDefinition
		qtPropDef = listDefinitions.AddPropertyDefinition("NetworkNumber", "Network Number", _
		VeltaLiaNodePropertyFlags.InXml, "", "", "GCM Address")
		qtPropDef.DefaultValue = New VeltaLiaDxInteger(1)
		qtPropDef.FormatInfo.MinimumValue = 1
		qtPropDef.FormatInfo.MaximumValue = 255

		qtPropDef = listDefinitions.AddPropertyDefinition("GcmNumber", "GCM Number", _
			VeltaLiaNodePropertyFlags.InXml, "", "", "")
		qtPropDef.DefaultValue = New VeltaLiaDxInteger(1)
		qtPropDef.FormatInfo.MinimumValue = 1
		qtPropDef.FormatInfo.MaximumValue = 31

		qtPropDef = listDefinitions.AddPropertyDefinition("SignalPointDescriptorPrefixList", "Signal Pt Descriptor Prefix List", _
			VeltaLiaNodePropertyFlags.InXml, "", "", "")

		listDefinitions.AddPropertyDefinition("LonConfigFileName", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
	End Sub
	''' <summary>
	''' The three numbering properties go in the Network group. Ethernet fields are added only for
	''' LNC, ASC and ASD, the same types for which ImplementsInterface reports the Ethernet
	''' interfaces. The type and config file name go last, in the System group.
	''' </summary>
	Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As VeltaLiaPropertyTabPageAutoGenerated)
		MyBase.PopulateAutoGenerateTab(tabAutoGenerate)
		tabAutoGenerate.AddProperty(Me.NodeProperties("NetworkNumber"), "Network")
		tabAutoGenerate.AddProperty(Me.NodeProperties("GcmNumber"), "Network")
		tabAutoGenerate.AddProperty(Me.NodeProperties("SignalPointDescriptorPrefixList"), "Network")

		Select Case Me.GcmDeviceType.Value
			Case VeltaLiaGcmDeviceType.LNC, VeltaLiaGcmDeviceType.ASC, VeltaLiaGcmDeviceType.ASD
				Me.DevicePrivateEthernetInterface.PopulateAutoGenerateTabOnNode(Me, tabAutoGenerate)
				Me.DevicePublicEthernetInterface.PopulateAutoGenerateTabOnNode(Me, tabAutoGenerate)
			' Other device types get no Ethernet fields on the tab.
			Case Else
		End Select

		tabAutoGenerate.AddProperty(Me.NodeProperties("GcmDeviceType"), "System")
		tabAutoGenerate.AddProperty(Me.NodeProperties("LonConfigFileName"), "System")
	End Sub
	''' <summary>
	''' Builds the Blocks tab once per concrete class, cached under the type's full name plus
	''' ".Blocks", so every node of the same class shares one user control. The page goes at index
	''' 1, right after the first page the base class returns.
	''' </summary>
	Public Overrides Function GetPropertyTabPages(ByVal mgr As VeltaLiaPropertyTabManager) As VeltaLiaPropertyTabPageList
		Dim qtList As VeltaLiaPropertyTabPageList = MyBase.GetPropertyTabPages(mgr)

		Dim strCacheKey As String = String.Empty
		Dim qtPage As VeltaLiaPropertyTabPageUserControl

		strCacheKey = Me.GetType().FullName & ".Blocks"

		If mgr.TabPageCache.ContainsKey(strCacheKey) Then
			qtPage = CType(mgr.TabPageCache.Item(strCacheKey), _
					VeltaLiaPropertyTabPageUserControl)
		Else
			Dim qtUct As New VeltaLiaTabPageUctGcmBlocks
			qtPage = New VeltaLiaPropertyTabPageUserControl(CType(qtUct, VeltaLiaPropertyPageUserControl))

			mgr.TabPageCache.Add(strCacheKey, qtPage)
		End If

		' These are set on every call, for a cached page as well as a new one, so the page's name,
		' location and key always match this node.
		qtPage.TabName = "Blocks"
		qtPage.PreferredLocation = VeltaLiaPropertyTabPageLocation.Top
		qtPage.CacheKey = strCacheKey

		qtList.Insert(1, qtPage)

		Return qtList
	End Function
	''' <summary>
	''' Overridable so that derived nodes can supply their own device type value; the base getter
	''' creates an empty value on first use.
	''' </summary>
	Public Overridable ReadOnly Property GcmDeviceType() As VeltaLiaDxGcmDeviceType
		Get
			If mvarGcmDeviceType Is Nothing Then mvarGcmDeviceType = New VeltaLiaDxGcmDeviceType
			Return mvarGcmDeviceType
		End Get
	End Property

	Public ReadOnly Property NetworkNumber() As VeltaLiaDxInteger
		Get
			If mvarNetworkNumber Is Nothing Then mvarNetworkNumber = New VeltaLiaDxInteger
			Return mvarNetworkNumber
		End Get
	End Property
	Public ReadOnly Property GcmNumber() As VeltaLiaDxInteger
		Get
			If mvarGcmNumber Is Nothing Then mvarGcmNumber = New VeltaLiaDxInteger
			Return mvarGcmNumber
		End Get
	End Property

	Public ReadOnly Property SignalPointDescriptorPrefixList() As VeltaLiaDxString
		Get
			If mvarSignalPointDescriptorPrefixList Is Nothing Then mvarSignalPointDescriptorPrefixList = New VeltaLiaDxString
			Return mvarSignalPointDescriptorPrefixList
		End Get
	End Property
	Public ReadOnly Property LonConfigFileName() As VeltaLiaDxString
		Get
			If mvarLonConfigFileName Is Nothing Then mvarLonConfigFileName = New VeltaLiaDxString
			Return mvarLonConfigFileName
		End Get
	End Property
	''' <summary>
	''' This property and each Private and Public property after it simply return the matching value
	''' held by the lazily created interface object, so changes made through either path are shared.
	''' </summary>
	Public ReadOnly Property PrivateDefaultGateway() As VeltaLiaDxIpAddress Implements IVeltaLiaDevicePrivateEthernet.PrivateDefaultGateway
		Get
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

	Public ReadOnly Property PublicEthernetShow() As VeltaLiaDxBoolean Implements IVeltaLiaDevicePublicEthernet.PublicEthernetShow
		Get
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
	''' <summary>
	''' Used as the device key in supersede table lookups and in the error messages of
	''' FindDevicesForRootBlocks.
	''' </summary>
	Public ReadOnly Property GcmName() As String
		Get
			Return Me.Name.Value
		End Get
	End Property
	''' <summary>
	''' Holds the fixed managed file names this node uses; the field is Shared and not ReadOnly.
	''' </summary>
	Public Class ManagedFileNames
		Public Shared BlockDatabaseFileName As String = "_~Asd Block Database.mdb"
	End Class
	''' <summary>
	''' Resolves the block database file name through GetManagedFileFullPath, passing True as its
	''' second argument.
	''' </summary>
	Public Function BlockDatabaseFullPath() As String
		Return GetManagedFileFullPath(ManagedFileNames.BlockDatabaseFileName, True)
	End Function

	''' <summary>
	''' Counts as imported as soon as a file exists at the resolved path; the contents are not
	''' checked here.
	''' </summary>
	Public Function IsBlockDatabaseImported() As Boolean
		Return SwFile.FileExists(BlockDatabaseFullPath)
	End Function
	''' <summary>
	''' Creates the manager on first successful use and caches it. It returns Nothing and sets
	''' strError when the database file is missing or ValidateDatabaseVersion reports an error.
	''' After a failure the field is cleared, so the next call tries again. When a cached manager is
	''' returned, strError is left as the caller passed it, so callers should start it empty.
	''' </summary>
	Public Function BlockManager(Optional ByRef strError As String = "") As VeltaLiaAsdBlockManager
		If mvarBlockManager Is Nothing Then
			If Not IsBlockDatabaseImported() Then
				strError = "The Block Database has not been imported."
				Return Nothing
			End If

			mvarBlockManager = New VeltaLiaAsdBlockManager(Me)

			strError = mvarBlockManager.ValidateDatabaseVersion()
			If strError <> String.Empty Then
				mvarBlockManager = Nothing
				Return Nothing
			End If
		End If

		Return mvarBlockManager
	End Function
	Public Property FormGcmWizard() As VeltaLiaFormGcmWizard
		Get
			Return mvarFormGcmWizard
		End Get
		Set(ByVal qtGcmWizard As VeltaLiaFormGcmWizard)
			mvarFormGcmWizard = qtGcmWizard
		End Set
	End Property
	''' <summary>
	''' Set to True only by LoadForCompiler after a load without graph errors; this class never sets
	''' it back to False.
	''' </summary>
	Public Property IsLoadedForCompiler() As Boolean
		Get
			Return mvarIsLoadedForCompiler
		End Get
		Set(ByVal isLoadedValue As Boolean)
			mvarIsLoadedForCompiler = isLoadedValue
		End Set
	End Property
	''' <summary>
	''' Goes through BlockManager without an error argument, so this needs an imported database that
	''' passes version validation.
	''' </summary>
	Public ReadOnly Property AsdBlockList() As VeltaLiaAsdBlockList
		Get
			Return BlockManager.BlockList()
		End Get
	End Property
	''' <summary>
	''' Splits the prefix list on ";" without empty entries, trims each entry and checks for a
	''' prefix match. For example, "AH; BV;" gives "AH" and "BV", so "BV-101" returns True and
	''' "CH-2" returns False. An empty list returns False. An entry made only of spaces trims to an
	''' empty string, and every descriptor starts with an empty string.
	''' </summary>
	Public Function HasSignalPointDescriptorPrefix(ByVal strPointDescriptor As String) As Boolean
		Dim strExceptions() As String

		If SignalPointDescriptorPrefixList.Value = String.Empty Then Return False

		strExceptions = Me.SignalPointDescriptorPrefixList.Value.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)

		For Each strException As String In strExceptions
			If strPointDescriptor.StartsWith(strException.Trim) Then Return True
		Next

		Return False
	End Function
	''' <summary>
	''' True only when devices on the Asd bus use both service id 0 and service id 1.
	''' </summary>
	Public Function AsdServiceIdUsesBoth() As Boolean
		Return AsdServiceIdIsUsedByDevices(1) AndAlso AsdServiceIdIsUsedByDevices(0)
	End Function

	''' <summary>
	''' Prefers 0. It returns 1 only when 0 is unused and 1 is used, and it falls back to 0 when
	''' neither is used or there is no Asd bus.
	''' </summary>
	Public Function AsdServiceIdPrimary() As Integer
		If AsdServiceIdIsUsedByDevices(0) Then
			Return 0

		ElseIf AsdServiceIdIsUsedByDevices(1) Then
			Return 1

		Else
			Return 0
		End If

	End Function

	''' <summary>
	''' Checks only the child bus of type Asd, and returns False when there is none. Each device on
	''' that bus is cast with CType, so every one of them has to be a VeltaLiaAsdDeviceNode.
	''' </summary>
	Public Function AsdServiceIdIsUsedByDevices(ByVal intServiceId As Integer) As Boolean
		Dim qtBus As VeltaLiaBusNode = GetChildBuses.FindByBusType(VeltaLiaBusType.Asd, "")
		If qtBus Is Nothing Then Return False

		Dim qtAsd As VeltaLiaAsdDeviceNode
		For Each qtDevice As VeltaLiaDeviceNode In qtBus.GetChildDevices
			qtAsd = CType(qtDevice, VeltaLiaAsdDeviceNode)
			If qtAsd.PmGenAsdServiceId = intServiceId Then Return True
		Next

		Return False
	End Function

	''' <summary>
	''' Overload that takes the block type and name from the block node.
	''' </summary>
	Public Function FindAsdDeviceByBlock(ByVal block As VeltaLiaAsdBlockNode) As VeltaLiaAsdDeviceNode
		Return FindAsdDeviceByBlock(block.BlockType.Value, block.BlockName.Value)
	End Function

	''' <summary>
	''' Scans all descendant devices on every call and returns the first Asd device whose
	''' GcmBlockType and GcmBlockName both equal the arguments, or Nothing when none matches.
	''' </summary>
	Public Function FindAsdDeviceByBlock(ByVal strBlockType As String, ByVal strBlockName As String) As VeltaLiaAsdDeviceNode
		Dim qtAsdDevice As VeltaLiaAsdDeviceNode

		For Each qtDevice As VeltaLiaDeviceNode In GetDescendentDevices(False)
			If qtDevice.IsAsdDevice Then
				qtAsdDevice = qtDevice.CastToAsdDevice

				If qtAsdDevice.GcmBlockType.Value = strBlockType AndAlso _
				qtAsdDevice.GcmBlockName.Value = strBlockName Then Return qtAsdDevice
			End If
		Next

		Return Nothing
	End Function

	''' <summary>
	''' Overload that takes the block type and name from the block node.
	''' </summary>
	Public Function FindLonDeviceByBlock(ByVal block As VeltaLiaAsdBlockNode) As VeltaLiaLonDeviceNode
		Return FindLonDeviceByBlock(block.BlockType.Value, block.BlockName.Value)
	End Function

	''' <summary>
	''' Same linear search as FindAsdDeviceByBlock, but over Lon devices, matched on GcmBlockType
	''' and GcmBlockName.
	''' </summary>
	Public Function FindLonDeviceByBlock(ByVal strBlockType As String, ByVal strBlockName As String) As VeltaLiaLonDeviceNode
		Dim qtLonDevice As VeltaLiaLonDeviceNode

		For Each qtDevice As VeltaLiaDeviceNode In GetDescendentDevices(False)
			If qtDevice.IsLonDevice Then
				qtLonDevice = qtDevice.CastToLonDevice

				If qtLonDevice.GcmBlockType.Value = strBlockType AndAlso _
				qtLonDevice.GcmBlockName.Value = strBlockName _
				Then Return qtLonDevice
			End If
		Next

		Return Nothing
	End Function

	Public Overrides Function GetSoftwareFileType() As String
		Return "GCM-Type Device Backup"
	End Function
	''' <summary>
	''' Collects every step's messages into one collection, starting with an informational line. The
	''' first failure (no manager, incomplete load, or graph errors) adds its messages and stops the
	''' load. Pointer value problems only add warnings and still let IsLoadedForCompiler become
	''' True.
	''' </summary>
	Public Overloads Function LoadForCompiler() As SwMessageCollection
		Dim strError As String = String.Empty
		Dim mc, mcGraph, mcOrphanPointers As SwMessageCollection
		mcOrphanPointers = New SwMessageCollection

		mcOrphanPointers.AddMessage("Loading Block Database for GCM Device '" & Me.Name.Value & "'", SwMessageType.Informational, 0, 0)

		If BlockManager(strError) Is Nothing Then
			mcOrphanPointers.AddMessage("Unable to load block database for '" & Me.Name.Value & "': " & strError, SwMessageType.Error, 1, 0)
		Else
			strError = BlockManager().EnsureAllIsLoaded()

			If strError <> String.Empty Then
				mcOrphanPointers.AddMessage(strError, SwMessageType.Error, 1, 0)
			Else
				' Drops the output of any earlier compile so that the new run starts from empty
				' serial and learn state.
				Me.PmGenXmlGcmSerialDevice = Nothing
				Me.PmGenXmlPollOnDemand = Nothing
				Me.PmGenSerialPoints = New SignalGcmSerialPointInfoList

				' The station is unloaded before its reference is dropped.
				If Not Me.PmGenLonLearnStation Is Nothing Then Me.PmGenLonLearnStation.UnloadStation()
				Me.PmGenLonLearnStation = Nothing
				Me.PmGenLonLearnXmlLonTrunk = Nothing

				' Generated fields are cleared before clean, unique names are made and before the
				' graph is rebuilt, so results from an earlier run cannot mix with this one.
				BlockManager().BlockList.ClearPmGenFields()
				' Set the UniqueBlockTypeAndName so it does not have illegal characters or duplicates
				BlockManager().BlockList.GenerateCleanAndUniqueBlockTypesAndNames()

				mcGraph = BuildBlockGraph()
				' With graph errors, pointer validation is skipped and IsLoadedForCompiler keeps
				' its earlier value.
				If mcGraph.ErrorCount > 0 Then
					mcOrphanPointers.AddList(mcGraph, 1)

				Else
					' Validate pointer values
					mc = Me.AsdBlockList.ValidatePointerValues()

					If mc.Count > 0 Then
						mcOrphanPointers.AddMessage("There are invalid pointer values:", SwMessageType.Warning, 1, 0)
						mcOrphanPointers.AddList(mc, 1)
					End If

					Me.IsLoadedForCompiler = True
				End If
			End If
		End If

		Return mcOrphanPointers
	End Function
	''' <summary>
	''' CreateBlockGraph, run in Gcm format, fills the two ByRef lists with page root blocks and
	''' with blocks left out of the graph. Both are stored on the node even when the returned
	''' messages hold errors.
	''' </summary>
	Public Function BuildBlockGraph() As SwMessageCollection
		Dim mc As SwMessageCollection
		Dim blistPageRoots As VeltaLiaAsdBlockList = Nothing
		Dim blistUngraphed As VeltaLiaAsdBlockList = Nothing

		mc = Me.AsdBlockList.CreateBlockGraph(Me.BlockManager, VeltaLiaAsdBlockFormat.Gcm, blistPageRoots, blistUngraphed)

		Me.PmBlocksPageRootBlocks = blistPageRoots
		Me.PmBlocksUngraphed = blistUngraphed

		Return mc
	End Function
	''' <summary>
	''' When the manager is missing or the load fails, the getter returns a new, uncached object and
	''' discards the error text, so callers cannot tell that from a loaded result. Setting Nothing
	''' makes the next read load again.
	''' </summary>
	Public Property VeoInfo() As VeoInfo
		Get
			Dim strError As String = String.Empty

			If mvarVeoInfo Is Nothing Then
				Dim qtVeoInfo As New VeoInfo(10)
				' The object is cached only when the block manager is available and the load
				' succeeds, so a failed load is attempted again on the next call.
				Dim qtManager As VeltaLiaAsdBlockManager = BlockManager(strError)
				If Not qtManager Is Nothing Then strError = qtVeoInfo.LoadFromDatabaseVeoTables(qtManager, False)
				If qtManager Is Nothing OrElse strError <> String.Empty Then Return qtVeoInfo
				mvarVeoInfo = qtVeoInfo
			End If

			Return mvarVeoInfo
		End Get
		Set(ByVal veoInfoValue As VeoInfo)
			mvarVeoInfo = veoInfoValue
		End Set
	End Property
	''' <summary>
	''' Writes the generated fields back to the blocks table through the block manager and returns
	''' that call's error text.
	''' </summary>
	Public Function SavePmGenFieldsToBlockDatabase(Optional ByVal pbstatus As ProgressBar = Nothing) As String
		Return BlockManager.UpdatePmGenFieldsInBlocksTable(pbstatus)
	End Function
	''' <summary>
	''' For each page root block it first applies any supersede entry found for this device name and
	''' block with "*". OmitDevicePage skips the device search, while OmitLoFeFromDevicePage only
	''' marks the logic and still links a device. Asd controller blocks are linked to Asd devices,
	''' and SIM blocks on LNC devices are linked to Lon devices. A missing device adds an error to
	''' ml and the loop goes on.
	''' </summary>
	Public Sub FindDevicesForRootBlocks(ByVal pmcParams As VeltaLiaCompilerParameters, ByVal ml As SwMessageCollection)
		Dim block As VeltaLiaAsdBlockNode
		Dim entry As SupersedesTableEntry
		Dim qtAsdDevice As VeltaLiaAsdDeviceNode
		Dim qtLonDevice As VeltaLiaLonDeviceNode

		' Find the QtObject and the Devices for each of the root blocks.
		For Each block In Me.AsdBlockList.GetPageRootBlocks
			entry = pmcParams.SupersedeTables.FindByGcmBlock(Me.GcmName, block, "*")

			' These flags are only ever set to True here, never cleared.
			If entry IsNot Nothing Then
				Select Case entry.Action
					Case SupersedeAction.OmitDevicePage
						block.PmGenOmitDevicePage = True

					Case SupersedeAction.OmitLoFeFromDevicePage
						block.PmGenOmitDeviceLogic = True
				End Select
			End If

			' This branch is empty on purpose: omitted pages get no device link.
			If block.PmGenOmitDevicePage Then

			ElseIf block.IsAsdController Then
				qtAsdDevice = FindAsdDeviceByBlock(block)

				If Not qtAsdDevice Is Nothing Then
					block.QtAsdDevice = qtAsdDevice
				Else
					ml.AddMessage("Unable to find associated Asd device for GCM Device Block '" & Me.GcmName & _
					":" & block.BlockTypeAndName, SwMessageType.Error, 0, 0)
				End If

			ElseIf block.BlockType.Value = "SIM" AndAlso Me.GcmDeviceType.Value = VeltaLiaGcmDeviceType.LNC Then
				qtLonDevice = FindLonDeviceByBlock(block)

				If Not qtLonDevice Is Nothing Then
					block.QtLonDevice = qtLonDevice
				Else
					ml.AddMessage("Unable to find associated Lon device for GCM Device Block '" & Me.GcmName & _
					":" & block.BlockTypeAndName, SwMessageType.Error, 0, 0)
				End If
			End If
		Next

	End Sub
	''' <summary>
	''' Bit values combined with Or and tested with And. Values 1, 2 and 8 choose the attribute
	''' filter and are checked in that priority order, so when 1 is set together with 2, only 1
	''' applies.
	''' </summary>
	Public Enum GenerateBlockGraphReportFlags
		None = 0
		ShowAttributeReportCodeGreaterOrEqualTo = 1
		ShowAttributeReportCodeSpecific = 2
		FillPageAndBlockNamesDownColumns = 4
		ShowAttributeReportCodeErrors = 8
		OnlyShowBlocksWithAttributeExceptions = 16
		ShowBlockExceptions = 32
	End Enum
	''' <summary>
	''' Appends one device's report to xlSheet at intRow, or creates a new workbook when xlSheet is
	''' Nothing. Because the sheet and row are ByRef, several devices can share a sheet, with
	''' boolFinishReport False for all but the last. The error totals are reset on each call. It
	''' returns error text, or empty on success.
	''' </summary>
	Public Function GenerateBlockGraphReport( _
	ByVal blocksPageRoots As VeltaLiaAsdBlockList, _
	ByVal boolMakeVisible As Boolean, _
	ByVal strSaveAsExcelFileName As String, _
	ByVal intFlags As GenerateBlockGraphReportFlags, _
	ByVal intAttributeReportCode As Integer, _
	ByVal pbStatus As ProgressBar, _
	ByRef intTotalBlockErrorCount As Integer, _
	ByRef intTotalAttributeErrorCount As Integer, _
	ByRef xlSheet As Excel.Worksheet, _
	ByRef intRow As Integer, _
	Optional ByVal boolFinishReport As Boolean = True) As String

		Dim strError As String = String.Empty
		Dim blocks As VeltaLiaAsdBlockList
		Dim intRowBlockHeading As Integer
		Dim intBlockErrorCount As Integer
		Dim rangeH As Excel.Range
		Dim strPageRoot, strBlockName As String
		Dim intAttributeErrorCount, intAttributeLineCount As Integer
		Dim boolPageNameWritten As Boolean
		Dim xlApp As Excel.Application

		intTotalBlockErrorCount = 0
		intTotalAttributeErrorCount = 0

		boolPageNameWritten = False

		If xlSheet Is Nothing Then
			boolPageNameWritten = True
			xlSheet = Office.SwExcel.Application.NewWorkbook(strError, Nothing)

			' When no workbook can be created, it returns NewWorkbook's error at once, with both
			' totals still zero.
			If xlSheet Is Nothing Then
				GoTo Finished
			Else
				' Print the headings
				intRow = 1
			End If
		End If

		' The column layout is: 1 status mark, 2 page heading, 3 block, 4 to 6 attribute name,
		' type and value, 7 code, 8 note, 9 Snvt. The nine headings match the nine characters of
		' the format string applied later.
		Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, 1, Me.DeviceName)
		rangeH = Office.SwExcel.Cell.GetCellAsRange(xlSheet, intRow, 1)
		rangeH.Font.Size = 26
		rangeH.Font.Bold = True
		rangeH.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
		intRow += 1

		Office.SwExcel.ManualReports.SetHeadings(xlSheet, intRow, 1, _
		New String() {"Status", "Device Block", "Block Name", "Attribute", "", "Attribute Value", "Code", "Note", "Snvt"}, True)

		intRow += 1

		' The bar counts page roots, and DoEvents lets it repaint before the long loop.
		If Not pbStatus Is Nothing Then
			pbStatus.Value = 0
			pbStatus.Maximum = blocksPageRoots.Count
			Application.DoEvents()
		End If

		strPageRoot = String.Empty
		strBlockName = String.Empty

		For Each qtBlock As VeltaLiaAsdBlockNode In blocksPageRoots
			SwProgressBar.IncrementValue(pbStatus)

			' Remembers the heading row so that "OK" or "Exceptions: n" can be written there once
			' its blocks have been counted.
			intRowBlockHeading = intRow

			GenerateBlockGraphReportLineForPageHeadingBlock(xlSheet, Me, qtBlock, intRow, _
			1, 2, 7)

			intRow += 1

			blocks = Me.AsdBlockList.GetBlocksWithPageRoot(qtBlock, True)

			intBlockErrorCount = 0

			For Each qtAsdBlock As VeltaLiaAsdBlockNode In blocks
				' Checks without writing, by passing a null sheet. A block is skipped only when it
				' has no exception, was generated, and none of its attributes passes the filter.
				' For example, with filter 8 and every code between 1000 and 7999, it is skipped.
				' Blocks that were not generated are always shown.
				If (intFlags And GenerateBlockGraphReportFlags.OnlyShowBlocksWithAttributeExceptions) > 0 Then
					' Quick hack to figure out if the block has an exception without generating all of the list twice
					If Not GenerateBlockGraphReportLineForBlock(Nothing, qtAsdBlock, intRow, _
					1, 3, 7, intFlags) Then
						If qtAsdBlock.PmGenWasGenerated Then
							If GenerateBlockGraphReportAttributeLines(Nothing, qtAsdBlock, intRow, _
							1, 4, 7, intFlags, intAttributeReportCode, 0) = 0 Then Continue For
						End If
					End If
				End If

				' The helpers take the row ByVal, so this method moves intRow forward itself after
				' each block line.
				If GenerateBlockGraphReportLineForBlock(xlSheet, qtAsdBlock, intRow, _
				1, 3, 7, intFlags) Then
					intBlockErrorCount += 1
					intTotalBlockErrorCount += 1
				End If

				intRow += 1

				' Only generated blocks get attribute lines. The row moves by the number of lines
				' actually written, which can be zero.
				If qtAsdBlock.PmGenWasGenerated Then
					intAttributeErrorCount = 0
					intAttributeLineCount = GenerateBlockGraphReportAttributeLines(xlSheet, qtAsdBlock, intRow, _
					1, 4, 7, intFlags, intAttributeReportCode, intAttributeErrorCount)

					intRow += intAttributeLineCount
					intTotalAttributeErrorCount += intAttributeErrorCount
				End If
			Next

			If intBlockErrorCount = 0 Then
				Office.SwExcel.Cell.SetCellValue(xlSheet, intRowBlockHeading, 1, "OK")
			Else
				Office.SwExcel.Cell.SetCellValue(xlSheet, intRowBlockHeading, 1, "Exceptions: " & intBlockErrorCount.ToString)
			End If
		Next

		' Zoom has to be False for FitToPagesWide and FitToPagesTall to take effect; the sheet
		' then prints one page wide and at most 100 pages tall.
		If boolFinishReport Then
			Office.SwExcel.ManualReports.SetColumnFormats(xlSheet, 1, Nothing, "CLLLCLCLL")
			Office.SwExcel.Range.AutoFitColumns(xlSheet, 1, 9, -1)

			With xlSheet.PageSetup
				.LeftMargin = xlSheet.Application.InchesToPoints(0.25)
				.RightMargin = xlSheet.Application.InchesToPoints(0.25)
				.PrintGridlines = True
				.CenterHorizontally = True

				.Zoom = False
				.FitToPagesWide = 1
				.FitToPagesTall = 100
			End With

			If boolMakeVisible Then xlSheet.Application.Visible = True

			' Saves in xlWorkbookNormal format. On failure the file name is added to the error
			' text. On success with a hidden workbook, alerts are turned off, the book is closed
			' and the Excel application is shut down. A visible workbook stays open.
			If strSaveAsExcelFileName <> String.Empty Then
				Dim xlBook As Excel.Workbook = Office.SwExcel.Worksheet.GetWorksheetParent(xlSheet)
				strError = Office.SwExcel.Workbook.SaveAs(xlBook, strSaveAsExcelFileName, True, Excel.XlFileFormat.xlWorkbookNormal)

				If strError <> String.Empty Then
					strError = "Unable to save report to file '" & SwFile.FileSpecFileName(strSaveAsExcelFileName) & "': " & strError
				Else
					If Not boolMakeVisible Then
						xlBook.Application.DisplayAlerts = False

						xlApp = xlBook.Application
						xlBook.Close()
						SwExcel.Application.ShutdownApplication(xlApp)
					End If
				End If
			End If
		End If
Finished:
		Return strError
	End Function

	''' <summary>
	''' Writes the device name, a colon and the block's BlockTypeAndName into the block name column,
	''' bold and two points larger than the cell's current font.
	''' </summary>
	Private Shared Sub GenerateBlockGraphReportLineForPageHeadingBlock( _
	ByVal xlSheet As Excel.Worksheet, _
	ByVal qtGcm As VeltaLiaGcmDeviceNode, _
	ByVal block As VeltaLiaAsdBlockNode, _
	ByVal intRow As Integer, _
	ByVal intColumnExceptionMark As Integer, _
	ByVal intColumnBlockName As Integer, _
	ByVal intColumnMessage As Integer)

		Dim rangeB As Excel.Range

		Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, intColumnBlockName, qtGcm.DeviceName & ":" & block.BlockTypeAndName)
		rangeB = Office.SwExcel.Cell.GetCellAsRange(xlSheet, intRow, intColumnBlockName)
		rangeB.Font.Bold = True
		rangeB.Font.Size = CInt(rangeB.Font.Size) + 2

	End Sub
	''' <summary>
	''' Reports an exception, and writes "****", when the block has an exception or a
	''' PmGenAttributeReportNoteCount above zero. With a null sheet it only returns that result,
	''' which is how the caller's check without writing works. The note column shows the block
	''' report note, or PmGenSwid when the note is empty.
	''' </summary>
	Private Shared Function GenerateBlockGraphReportLineForBlock( _
	ByVal xlSheet As Excel.Worksheet, _
	ByVal block As VeltaLiaAsdBlockNode, _
	ByVal intRow As Integer, _
	ByVal intColumnExceptionMark As Integer, _
	ByVal intColumnBlockName As Integer, _
	ByVal intColumnMessage As Integer, _
	ByVal intFlags As GenerateBlockGraphReportFlags) As Boolean
		' Just top of page of block and host block attributes
		Dim strBlockNoteFromConfigFile As String
		Dim intAttributeReportIssueCode As Integer
		Dim strException As String

		intAttributeReportIssueCode = block.PmGenAttributeReportNoteCount

		strException = Global.Aldenor.Types.SwString.IIf(block.PmGenBlockHasException OrElse intAttributeReportIssueCode > 0, "****", "")

		strBlockNoteFromConfigFile = block.PmGenBlockReportNote

		If Not xlSheet Is Nothing Then
			' Fill-down copies the page heading cell from the row above into this row, so every
			' row carries its page name.
			If (intFlags And GenerateBlockGraphReportFlags.FillPageAndBlockNamesDownColumns) > 0 Then
				Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, intColumnBlockName - 1, _
				Office.SwExcel.Cell.GetCellStringValue(xlSheet, intRow - 1, _
				intColumnBlockName - 1))
			End If

			Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, intColumnBlockName, block.BlockTypeAndName)
			Office.SwExcel.Cell.GetCellAsRange(xlSheet, intRow, intColumnBlockName).Font.Bold = True

			Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, intColumnExceptionMark, strException)
			Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, intColumnMessage, CInt(block.PmGenBlockReportCode), False)

			If strBlockNoteFromConfigFile <> String.Empty Then
				Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, intColumnMessage + 1, strBlockNoteFromConfigFile)
			Else
				Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, intColumnMessage + 1, block.PmGenSwid)
			End If

		End If

		Return (strException <> String.Empty)
	End Function
	''' <summary>
	''' Sorts the attributes by PIO, then by name prefix index, and counts errors for every
	''' attribute whatever the filter. It returns the number of lines that pass the filter, even
	''' when the sheet is Nothing and nothing is written.
	''' </summary>
	Private Shared Function GenerateBlockGraphReportAttributeLines( _
	ByVal xlSheet As Excel.Worksheet, _
	ByVal block As VeltaLiaAsdBlockNode, _
	ByVal intRow As Integer, _
	ByVal intColumnExceptionMark As Integer, _
	ByVal intColumnAttributeName As Integer, _
	ByVal intColumnMessage As Integer, _
	ByVal intFlags As GenerateBlockGraphReportFlags, _
	ByVal intAttributeReportCode As Integer, _
	ByRef intAttributeErrorCount As Integer) As Integer

		Dim intLine As Integer = 0
		Dim boolShowLine As Boolean
		Dim boolIsAttributeError As Boolean

		intAttributeErrorCount = 0

		For Each qtAttr As VeltaLiaAsdBlockAttributeNode In block.Attributes.Sort( _
		VeltaLiaAsdBlockAttributeList.SortBy.PIO, VeltaLiaAsdBlockAttributeList.SortBy.AttributeNamePrefixIndex)

			boolShowLine = False
			' A code is an error outside 1000 to 7999. For example, 500 and 8200 are errors and
			' 4000 is not.
			boolIsAttributeError = (qtAttr.PmGenAttributeReportCode >= 8000 OrElse qtAttr.PmGenAttributeReportCode < 1000)
			intAttributeErrorCount += Global.Aldenor.Types.SwInteger.IIf(boolIsAttributeError, 1, 0)

			' With filter 1 and a report code of 5000, an attribute with 4000 is hidden and one
			' with 8200 is shown. With no filter bit set, every attribute is shown.
			If (intFlags And GenerateBlockGraphReportFlags.ShowAttributeReportCodeGreaterOrEqualTo) > 0 Then
				boolShowLine = qtAttr.PmGenAttributeReportCode >= intAttributeReportCode

			ElseIf (intFlags And GenerateBlockGraphReportFlags.ShowAttributeReportCodeSpecific) > 0 Then
				boolShowLine = qtAttr.PmGenAttributeReportCode = intAttributeReportCode

			ElseIf (intFlags And GenerateBlockGraphReportFlags.ShowAttributeReportCodeErrors) > 0 Then
				boolShowLine = boolIsAttributeError

			Else
				boolShowLine = True
			End If

			If boolShowLine Then
				If Not xlSheet Is Nothing Then
					' Copies columns 2 and 3 from intRow - 1, the block's own line, into every
					' attribute line of that block.
					If (intFlags And GenerateBlockGraphReportFlags.FillPageAndBlockNamesDownColumns) > 0 Then
						Office.SwExcel.Cell.SetCellValue(xlSheet, intRow + intLine, intColumnAttributeName - 2, _
						Office.SwExcel.Cell.GetCellStringValue(xlSheet, intRow - 1, _
						intColumnAttributeName - 2))

						Office.SwExcel.Cell.SetCellValue(xlSheet, intRow + intLine, intColumnAttributeName - 1, _
						Office.SwExcel.Cell.GetCellStringValue(xlSheet, intRow - 1, _
						intColumnAttributeName - 1))
					End If

					GenerateBlockGraphReportLineForAttribute(xlSheet, qtAttr, intRow + intLine, _
					intColumnExceptionMark, intColumnAttributeName, intColumnMessage)
				End If

				intLine += 1
			End If
		Next

		Return intLine
	End Function
	''' <summary>
	''' Writes one attribute row: "****" when the attribute reports an exception, then name, type
	''' and value in three columns starting at the attribute column, then code, note and LON display
	''' text starting at the message column.
	''' </summary>
	Private Shared Sub GenerateBlockGraphReportLineForAttribute( _
	ByVal xlSheet As Excel.Worksheet, _
	ByVal attr As VeltaLiaAsdBlockAttributeNode, _
	ByVal intRow As Integer, _
	ByVal intColumnExceptionMark As Integer, _
	ByVal intColumnAttributeName As Integer, _
	ByVal intColumnMessage As Integer)

		Dim strException As String = String.Empty

		If attr.PmGenAttributeHasException() Then
			strException = "****"
		Else
			strException = String.Empty
		End If

		Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, intColumnExceptionMark, strException)
		Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, intColumnAttributeName, attr.AttributeName.Value)
		Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, intColumnAttributeName + 1, attr.AttributeType.Value)
		Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, intColumnAttributeName + 2, attr.AttributeValue.Value)
		Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, intColumnMessage, CInt(attr.PmGenAttributeReportCode), False)
		Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, intColumnMessage + 1, attr.PmGenAttributeReportNote)
		Office.SwExcel.Cell.SetCellValue(xlSheet, intRow, intColumnMessage + 2, attr.LonNvDisplayText.Value)

	End Sub

End Class
End Namespace
