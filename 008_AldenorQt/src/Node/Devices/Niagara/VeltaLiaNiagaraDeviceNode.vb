Imports System.IO
Imports System.Xml
Imports System.Xml.XPath

Imports Aldenor
Imports Aldenor.Types
Imports Aldenor.IO
Imports Aldenor.Types.Extensions
Imports Aldenor.IO.Extensions
Imports Aldenor.Types.Serialization
Imports Aldenor.Win
Imports Aldenor.Win.Extensions
Imports Aldenor.Diagnostics
Imports Aldenor.Xml.Extensions
Imports Aldenor.Xml
Imports Aldenor.Xml.Serialization

Imports Aldenor.Qt.Bases
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Attributes
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.Node.Stencils
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Devices.Interfaces
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.UI
Imports Aldenor.Qt.UI.PropertyTabs

Namespace Node.Devices.Niagara
	Public Class VeltaLiaNiagaraDeviceNode
		Inherits VeltaLiaDeviceNode
		Implements IVeltaLiaDevicePrivateEthernet
		Implements IVeltaLiaDevicePublicEthernet

#Region " Public Constants ..................................................."
		''' <summary>
		''' Marks a bus that lost its slot but still had child devices, so it could not be deleted.
		''' UpdateChildBuses skips buses carrying this port name, and RemoveEmptyMovedBuses deletes
		''' them once they have no devices left.
		''' </summary>
		Public Const PORT_WAS_MOVED_PORT_NAME As String = "PORT WAS MOVED"

		Public SsFilePath As String = String.Empty

#End Region
#Region " Constructors ......................................................"
		''' <summary>
		''' Defines a new Node based on the factory default template
		''' </summary>
		Public Sub New(ByVal qtProject As VeltaLiaProject)
			MyBase.New(qtProject)

			'*** Register Interfaces
			RegisterInterface(Me.DevicePrivateEthernetInterface)
			RegisterInterface(Me.DevicePublicEthernetInterface)

			' The station manager is given this node, so it must be created after the base
			' constructor has run.
			StationManager = New VeltaLiaNiagaraStationManager(Me)

			'*** IsMasterNodeForPath means no /Cxxxx in SWID;
			'*** Niagara station backups don't have /Cxxxxx in SWID
			Me.IsMasterNodeForPath = True
		End Sub
		''' <summary>
		''' Swal XML abd UI backend
		''' </summary>
		Public Sub New(ByVal strNiagaraXmlFileName As String, ByVal strReleaseNumber As String, _
		ByVal boolLoadStation As Boolean, ByRef strError As String)
			MyBase.New(Nothing)
			Debugger.Break()

		End Sub
#End Region

		'*************************************************************************
		'*** IVeltaLiaDevicePrivateEthernet Interface
		'*************************************************************************

		'*** DevicePrivateEthernetInterface
		Private mvarDevicePrivateEthernetInterface As VeltaLiaDevicePrivateEthernetInterface
		Public ReadOnly Property DevicePrivateEthernetInterface() As VeltaLiaDevicePrivateEthernetInterface Implements IVeltaLiaDevicePrivateEthernet.DevicePrivateEthernetInterface
			Get
				If (mvarDevicePrivateEthernetInterface Is Nothing) Then
					' The interface is created on first use, so this property never returns
					' Nothing.
					mvarDevicePrivateEthernetInterface = New VeltaLiaDevicePrivateEthernetInterface
				End If
				Return mvarDevicePrivateEthernetInterface
			End Get
		End Property

		'*************************************************************************
		'*** IVeltaLiaDevicePublicEthernet Interface
		'*************************************************************************

		'*** DevicePublicEthernetInterface
		Private mvarDevicePublicEthernetInterface As VeltaLiaDevicePublicEthernetInterface
		Public ReadOnly Property DevicePublicEthernetInterface() As VeltaLiaDevicePublicEthernetInterface Implements IVeltaLiaDevicePublicEthernet.DevicePublicEthernetInterface
			Get
				If (mvarDevicePublicEthernetInterface Is Nothing) Then
					mvarDevicePublicEthernetInterface = New VeltaLiaDevicePublicEthernetInterface
				End If
				Return mvarDevicePublicEthernetInterface
			End Get
		End Property

		'*************************************************************************
		'*** Static Property Definitions
		'*************************************************************************

		Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList  ' All instances of this Node type share the same property definitions
		Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
			Get
				' The definition list is shared by all instances and built once, on first access.
				' It is filled through whichever instance reads it first.
				If (VeltaLiaNiagaraDeviceNode.mvarNodePropertyDefinitions Is Nothing) Then
					VeltaLiaNiagaraDeviceNode.mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList
					InitializePropertyDefinitions(VeltaLiaNiagaraDeviceNode.mvarNodePropertyDefinitions)
				End If
				Return VeltaLiaNiagaraDeviceNode.mvarNodePropertyDefinitions
			End Get
		End Property

		Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
			Dim def As VeltaLiaNodePropertyDefinition = Nothing
			' The base definitions must be added first, so the "NiagaraSwid" definition exists
			' when it is looked up and removed below.
			MyBase.InitializePropertyDefinitions(listDefinitions)

			' This node type does not keep the base "NiagaraSwid" property among its definitions.
			listDefinitions.Remove(listDefinitions.FindByPropertyName("NiagaraSwid"))


			listDefinitions.AddPropertyDefinition(
			 "NiagaraDeviceType",
			 "Niagara Device Type",
			 VeltaLiaNodePropertyFlags.InXml,
			 "",
			 "",
			 "")

			listDefinitions.AddPropertyDefinition(
			 "ProductGeneration",
			 "Product Generation",
			 VeltaLiaNodePropertyFlags.InXml,
			 "",
			 "",
			 "")

			listDefinitions.AddPropertyDefinition(
			 "UncType",
			 "",
			 VeltaLiaNodePropertyFlags.InXml,
			 "",
			 "",
			 "")

			listDefinitions.AddPropertyDefinition(
			 "UncPortConfiguration",
			 "",
			 VeltaLiaNodePropertyFlags.InXml,
			 "",
			 "",
			 "")

			listDefinitions.AddPropertyDefinition(
			  "MacAddress",
			  "MAC Address",
			  VeltaLiaNodePropertyFlags.InXml,
			  "", "", "")

			' The two Ethernet interfaces add their own definitions here.
			' PopulateAutoGenerateTabOnNode later places those same properties on the tab.
			Me.DevicePrivateEthernetInterface.InitializePropertyDefinitionsOnNode(listDefinitions)
			Me.DevicePublicEthernetInterface.InitializePropertyDefinitionsOnNode(listDefinitions)

			listDefinitions.AddPropertyDefinition(
			  "LicenseSerialNumber",
			   "Serial Number",
			   VeltaLiaNodePropertyFlags.InXml,
			   "", "", "")

			listDefinitions.AddPropertyDefinition(
			  "LicenseHostId",
			   "Host ID",
			   VeltaLiaNodePropertyFlags.InXml,
			   "", "", "")

			listDefinitions.AddPropertyDefinition(
			  "LicenseOrgId",
			   "Org ID",
			   VeltaLiaNodePropertyFlags.InXml,
			   "", "", "")

			listDefinitions.AddPropertyDefinition(
			  "LicenseProjectId",
			   "Project ID",
			   VeltaLiaNodePropertyFlags.InXml,
			   "", "", "")

			listDefinitions.AddPropertyDefinition(
			  "LicenseCustomerName",
			   "Customer Name",
			   VeltaLiaNodePropertyFlags.InXml,
			   "", "", "")

			listDefinitions.AddPropertyDefinition(
			  "LicenseCustomerSite",
			   "Customer Site",
			   VeltaLiaNodePropertyFlags.InXml,
			   "", "", "")

			listDefinitions.AddPropertyDefinition(
			  "LicenseRelease",
			   "Release",
			   VeltaLiaNodePropertyFlags.InXml,
			   "", "", "")

			listDefinitions.AddPropertyDefinition(
			  "LicenseFeatures",
			   "Features",
			   VeltaLiaNodePropertyFlags.InXml,
			   "", "", "")

			listDefinitions.AddPropertyDefinition(
			  "LicenseSignature",
			   "Signature",
			   VeltaLiaNodePropertyFlags.InXml,
			   "", "", "")

			listDefinitions.AddPropertyDefinition(
			 "StationName",
			  "",
			  VeltaLiaNodePropertyFlags.InXml,
			  "", "", "")

			listDefinitions.AddPropertyDefinition(
			 "StationLocalFolderAbsolutePath",
			  "Local Folder Full Path",
			  VeltaLiaNodePropertyFlags.InXml,
			  "", "", "")

			listDefinitions.AddPropertyDefinition(
			 "StationImagesRelativePath",
			  "Image Folder Relative Path",
			  VeltaLiaNodePropertyFlags.InXml,
			  "", "", "")

			listDefinitions.AddPropertyDefinition(
			 "StationTemplateXmlFileName",
			  "Template config.xml File Name",
			  VeltaLiaNodePropertyFlags.InXml,
			  "", "", "")

		End Sub

		''' <summary>
		''' "<u>VeltaLiaNiagaraDevice.PopulateAutoGenerateProperties</u>"
		''' Updates the order and grouping of all properties.
		''' </summary>
		Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As VeltaLiaPropertyTabPageAutoGenerated)
			' Properties are grouped by the second argument, and within a group they appear in the
			' order they are added. Every name used here must match a definition added in
			' InitializePropertyDefinitions.
			MyBase.PopulateAutoGenerateTab(tabAutoGenerate)

			tabAutoGenerate.AddProperty(NodeProperties("MacAddress"), "Network")
			Me.DevicePrivateEthernetInterface.PopulateAutoGenerateTabOnNode(Me, tabAutoGenerate)
			Me.DevicePublicEthernetInterface.PopulateAutoGenerateTabOnNode(Me, tabAutoGenerate)

			tabAutoGenerate.AddProperty(NodeProperties("LicenseSerialNumber"), "License")
			tabAutoGenerate.AddProperty(NodeProperties("LicenseHostId"), "License")
			tabAutoGenerate.AddProperty(NodeProperties("LicenseOrgId"), "License")
			tabAutoGenerate.AddProperty(NodeProperties("LicenseProjectId"), "License")
			tabAutoGenerate.AddProperty(NodeProperties("LicenseCustomerName"), "License")
			tabAutoGenerate.AddProperty(NodeProperties("LicenseCustomerSite"), "License")
			tabAutoGenerate.AddProperty(NodeProperties("LicenseRelease"), "License")
			tabAutoGenerate.AddProperty(NodeProperties("LicenseFeatures"), "License")
			tabAutoGenerate.AddProperty(NodeProperties("LicenseSignature"), "License")

			tabAutoGenerate.AddProperty(NodeProperties("StationName"), "Station")
			tabAutoGenerate.AddProperty(NodeProperties("StationLocalFolderAbsolutePath"), "Station")
			tabAutoGenerate.AddProperty(NodeProperties("StationTemplateXmlFileName"), "Station")
			tabAutoGenerate.AddProperty(NodeProperties("StationImagesRelativePath"), "Station")

			tabAutoGenerate.AddProperty(NodeProperties("NiagaraDeviceType"), "System")
			tabAutoGenerate.AddProperty(NodeProperties("ProductGeneration"), "System")
			tabAutoGenerate.AddProperty(NodeProperties("UncType"), "System")
			tabAutoGenerate.AddProperty(NodeProperties("UncPortConfiguration"), "System")


		End Sub

		''' <summary>
		''' Returns a combination of both the manually coded (in UI.PropertyTabs namespace)
		''' and auto-generated tabs (coded entirely in base Getter method).
		''' </summary>
		''' <param name="mgr"></param>
		''' <returns></returns>
		''' <remarks>
		''' Users should override this method to add custom tabs.
		''' </remarks>
		Public Overrides Function GetPropertyTabPages(ByVal mgr As VeltaLiaPropertyTabManager) As VeltaLiaPropertyTabPageList
			Dim listTabPages As VeltaLiaPropertyTabPageList = MyBase.GetPropertyTabPages(mgr)

			' Add custom tabs here

			Dim strCacheKey As String = String.Empty
			Dim pageUc As VeltaLiaTabPageUctNiagaraStation
			Dim pageUserControl As VeltaLiaPropertyTabPageUserControl
			Dim boolPageFoundInCache As Boolean

			' The cache key includes the concrete type name, so a subclass gets its own cached
			' page. All nodes of the same type share one page instance.
			strCacheKey = Me.GetType.FullName & ".Wizard"
			boolPageFoundInCache = mgr.TabPageCache.ContainsKey(strCacheKey)
			If (boolPageFoundInCache) Then
				' Get page from cache
				pageUserControl = CType(mgr.TabPageCache(strCacheKey), VeltaLiaPropertyTabPageUserControl)
			Else
				' Create page to insert into cache
				pageUc = New VeltaLiaTabPageUctNiagaraStation
				pageUserControl = New VeltaLiaPropertyTabPageUserControl(CType(pageUc, VeltaLiaPropertyPageUserControl))
				' Insert into cache
				mgr.TabPageCache.Add(strCacheKey, pageUserControl)
			End If
			' The name, location and key are set again on every call, including for pages that
			' came from the cache.
			pageUserControl.TabName = "Niagara Wizard"
			pageUserControl.PreferredLocation = VeltaLiaPropertyTabPageLocation.Top
			pageUserControl.CacheKey = strCacheKey

			'   Put on front of list
			listTabPages.Insert(1, pageUserControl)

			' Niagara License Tab ..................................

			strCacheKey = Me.GetType.FullName & ".License"
			boolPageFoundInCache = mgr.TabPageCache.ContainsKey(strCacheKey)
			If (boolPageFoundInCache) Then
				' Get page from cache
				pageUserControl = CType(mgr.TabPageCache(strCacheKey), VeltaLiaPropertyTabPageUserControl)
			Else
				' Create page to insert into cache
				Dim pageLicense As New VeltaLiaTabPageUctNiagaraLicense
				pageUserControl = New VeltaLiaPropertyTabPageUserControl(CType(pageLicense, VeltaLiaPropertyPageUserControl))
				' Insert into cache
				mgr.TabPageCache.Add(strCacheKey, pageUserControl)
			End If
			pageUserControl.TabName = "License"
			pageUserControl.PreferredLocation = VeltaLiaPropertyTabPageLocation.Top
			pageUserControl.CacheKey = strCacheKey

			'   Put on front of list
			listTabPages.Insert(1, pageUserControl)

			' Niagara Backups Tab ..................................

			strCacheKey = Me.GetType.FullName & ".Backups"
			boolPageFoundInCache = mgr.TabPageCache.ContainsKey(strCacheKey)
			If (boolPageFoundInCache) Then
				' Get page from cache
				pageUserControl = CType(mgr.TabPageCache(strCacheKey), VeltaLiaPropertyTabPageUserControl)
			Else
				' Create page to insert into cache
				Dim pageBackup As New VeltaLiaTabPageUctNiagaraBackup
				pageUserControl = New VeltaLiaPropertyTabPageUserControl(CType(pageBackup, VeltaLiaPropertyPageUserControl))
				' Insert into cache
				mgr.TabPageCache.Add(strCacheKey, pageUserControl)
			End If
			pageUserControl.TabName = "Station Backups"
			pageUserControl.PreferredLocation = VeltaLiaPropertyTabPageLocation.Top
			pageUserControl.CacheKey = strCacheKey

			'   Put on front of list
			listTabPages.Insert(1, pageUserControl)

			' UNC Bus Tab ..................................

			If (NiagaraDeviceType.Value = VeltaLiaNiagaraDeviceType.UNC) Then
				strCacheKey = Me.GetType.FullName & ".Buses"
				boolPageFoundInCache = mgr.TabPageCache.ContainsKey(strCacheKey)
				If (boolPageFoundInCache) Then
					' Get page from cache
					pageUserControl = CType(mgr.TabPageCache(strCacheKey), VeltaLiaPropertyTabPageUserControl)
				Else
					' Create page to insert into cache
					Dim pageBus As New VeltaLiaTabPageUctUncBuses
					pageUserControl = New VeltaLiaPropertyTabPageUserControl(CType(pageBus, VeltaLiaPropertyPageUserControl))
					' Insert into cache
					mgr.TabPageCache.Add(strCacheKey, pageUserControl)
				End If
				pageUserControl.TabName = "Bus Configuration"
				pageUserControl.PreferredLocation = VeltaLiaPropertyTabPageLocation.Top
				pageUserControl.CacheKey = strCacheKey

				'   Put on front of list
				listTabPages.Insert(1, pageUserControl)
			End If

			Return listTabPages
		End Function

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.NiagaraDeviceType</u>"
		''' Convenience property.
		'''
		''' </summary>
		Private mvarNiagaraDeviceType As VeltaLiaDxNiagaraDeviceType
		Public Overridable ReadOnly Property NiagaraDeviceType() As VeltaLiaDxNiagaraDeviceType
			Get
				If (mvarNiagaraDeviceType Is Nothing) Then
					' The value object is created on first use, so callers can read .Value without
					' a null check.
					mvarNiagaraDeviceType = New VeltaLiaDxNiagaraDeviceType()
				End If
				Return mvarNiagaraDeviceType
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.ProductGeneration</u>"
		''' Convenience property.
		'''
		''' </summary>
		Public Overridable ReadOnly Property ProductGeneration() As VeltaLiaDxNiagaraProductGeneration
			Get
				If (mvarProductGeneration Is Nothing) Then
					mvarProductGeneration = New VeltaLiaDxNiagaraProductGeneration()
				End If
				Return mvarProductGeneration
			End Get
		End Property

		Private mvarProductGeneration As VeltaLiaDxNiagaraProductGeneration

		'*** UncType
		Private mvarUncType As VeltaLiaDxNiagaraUncType
		Public ReadOnly Property UncType() As VeltaLiaDxNiagaraUncType
			Get
				If (mvarUncType Is Nothing) Then
					mvarUncType = New VeltaLiaDxNiagaraUncType
				End If
				Return mvarUncType
			End Get
		End Property

		'*** UncPortConfiguration
		Private mvarUncPortConfiguration As VeltaLiaDxNiagaraUncPortConfiguration
		Public ReadOnly Property UncPortConfiguration() As VeltaLiaDxNiagaraUncPortConfiguration
			Get
				If (mvarUncPortConfiguration Is Nothing) Then
					mvarUncPortConfiguration = New VeltaLiaDxNiagaraUncPortConfiguration
				End If
				Return mvarUncPortConfiguration
			End Get
		End Property

		'*** MacAddress
		Private mvarMacAddress As VeltaLiaDxString
		Public ReadOnly Property MacAddress() As VeltaLiaDxString
			Get
				If (mvarMacAddress Is Nothing) Then
					mvarMacAddress = New VeltaLiaDxString
				End If
				Return mvarMacAddress
			End Get
		End Property

		'*** Network settings
		Private mvarPrivateHostName As VeltaLiaDxString
		Private mvarPrivateDhcp As VeltaLiaDxBoolean
		Private mvarPrivateIpAddress As VeltaLiaDxIpAddress
		Private mvarPrivatePortNumber As VeltaLiaDxInteger
		Private mvarPrivateSubnetMask As VeltaLiaDxIpAddress
		Private mvarPrivateDefaultGateway As VeltaLiaDxIpAddress
		Private mvarPublicHostName As VeltaLiaDxString
		Private mvarPublicDhcp As VeltaLiaDxBoolean
		Private mvarPublicIpAddress As VeltaLiaDxIpAddress
		Private mvarPublicPortNumber As VeltaLiaDxInteger
		Private mvarPublicSubnetMask As VeltaLiaDxIpAddress
		Private mvarPublicDefaultGateway As VeltaLiaDxIpAddress

		Public Function PrivateUrl() As String
			Return DevicePrivateEthernetInterface.PrivateUrl()
		End Function
		Public Function PublicUrl() As String
			Return DevicePublicEthernetInterface.PublicUrl()
		End Function

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.LicenseHostId</u>"
		''' Convenience property.
		'''
		''' </summary>
		Private mvarLicenseHostId As VeltaLiaDxString
		Public ReadOnly Property LicenseHostId() As VeltaLiaDxString
			Get
				If (mvarLicenseHostId Is Nothing) Then
					mvarLicenseHostId = New VeltaLiaDxString()
				End If
				Return mvarLicenseHostId
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.LicenseOrgId</u>"
		''' Convenience property.
		'''
		''' </summary>
		Private mvarLicenseOrgId As VeltaLiaDxString
		Public ReadOnly Property LicenseOrgId() As VeltaLiaDxString
			Get
				If (mvarLicenseOrgId Is Nothing) Then
					mvarLicenseOrgId = New VeltaLiaDxString()
				End If
				Return mvarLicenseOrgId
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.LicenseProjectId</u>"
		''' Convenience property.
		'''
		''' </summary>
		Private mvarLicenseProjectId As VeltaLiaDxString
		Public ReadOnly Property LicenseProjectId() As VeltaLiaDxString
			Get
				If (mvarLicenseProjectId Is Nothing) Then
					mvarLicenseProjectId = New VeltaLiaDxString()
				End If
				Return mvarLicenseProjectId
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.LicenseCustomerName</u>"
		''' Convenience property.
		'''
		''' </summary>
		Private mvarLicenseCustomerName As VeltaLiaDxString
		Public ReadOnly Property LicenseCustomerName() As VeltaLiaDxString
			Get
				If (mvarLicenseCustomerName Is Nothing) Then
					mvarLicenseCustomerName = New VeltaLiaDxString()
				End If
				Return mvarLicenseCustomerName
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.LicenseCustomerSite</u>"
		''' Convenience property.
		'''
		''' </summary>
		Private mvarLicenseCustomerSite As VeltaLiaDxString
		Public ReadOnly Property LicenseCustomerSite() As VeltaLiaDxString
			Get
				If (mvarLicenseCustomerSite Is Nothing) Then
					mvarLicenseCustomerSite = New VeltaLiaDxString()
				End If
				Return mvarLicenseCustomerSite
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.LicenseRelease</u>"
		''' Convenience property.
		'''
		''' </summary>
		Private mvarLicenseRelease As VeltaLiaDxString
		Public ReadOnly Property LicenseRelease() As VeltaLiaDxString
			Get
				If (mvarLicenseRelease Is Nothing) Then
					mvarLicenseRelease = New VeltaLiaDxString()
				End If
				Return mvarLicenseRelease
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.LicenseFeatures</u>"
		''' Convenience property.
		'''
		''' </summary>
		Private mvarLicenseFeatures As VeltaLiaDxString
		Public ReadOnly Property LicenseFeatures() As VeltaLiaDxString
			Get
				If (mvarLicenseFeatures Is Nothing) Then
					mvarLicenseFeatures = New VeltaLiaDxString()
				End If
				Return mvarLicenseFeatures
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.LicenseSignature</u>"
		''' Convenience property.
		'''
		''' </summary>
		Private mvarLicenseSignature As VeltaLiaDxString
		Public ReadOnly Property LicenseSignature() As VeltaLiaDxString
			Get
				If (mvarLicenseSignature Is Nothing) Then
					mvarLicenseSignature = New VeltaLiaDxString()
				End If
				Return mvarLicenseSignature
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.LicenseSerialNumber</u>"
		''' Convenience property.
		'''
		''' </summary>
		Private mvarLicenseSerialNumber As VeltaLiaDxString
		Public ReadOnly Property LicenseSerialNumber() As VeltaLiaDxString
			Get
				If (mvarLicenseSerialNumber Is Nothing) Then
					mvarLicenseSerialNumber = New VeltaLiaDxString()
				End If
				Return mvarLicenseSerialNumber
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.StationName</u>"
		''' Convenience property.
		'''
		''' </summary>
		Private mvarStationName As VeltaLiaDxString
		Public ReadOnly Property StationName() As VeltaLiaDxString
			Get
				If (mvarStationName Is Nothing) Then
					mvarStationName = New VeltaLiaDxString()
				End If
				Return mvarStationName
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.StationTemplateXmlFileName</u>"
		''' Convenience property.
		'''
		''' </summary>
		Private mvarStationTemplateXmlFileName As VeltaLiaDxString
		Public ReadOnly Property StationTemplateXmlFileName() As VeltaLiaDxString
			Get
				If (mvarStationTemplateXmlFileName Is Nothing) Then
					mvarStationTemplateXmlFileName = New VeltaLiaDxString()
				End If
				Return mvarStationTemplateXmlFileName
			End Get
		End Property
		Public Function GetStationTemplateXmlFileName(ByVal strDefaultFileName As String) As String
			' An empty setting means no per-station template, so the caller's default file name is
			' used.
			If (Me.StationTemplateXmlFileName.Value = String.Empty) Then
				Return strDefaultFileName
			Else
				Return Me.StationTemplateXmlFileName.Value
			End If
		End Function


		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.StationLocalFolderAbsolutePath</u>"
		''' Convenience property.
		'''
		''' </summary>
		Private mvarStationLocalFolderAbsolutePath As VeltaLiaDxString
		Public Overridable ReadOnly Property StationLocalFolderAbsolutePath() As VeltaLiaDxString
			Get
				If (mvarStationLocalFolderAbsolutePath Is Nothing) Then
					mvarStationLocalFolderAbsolutePath = New VeltaLiaDxString()
				End If
				Return mvarStationLocalFolderAbsolutePath
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.StationImagesRelativePath</u>"
		''' Convenience property.
		'''
		''' </summary>
		Private mvarStationImagesRelativePath As VeltaLiaDxString
		Public Overridable ReadOnly Property StationImagesRelativePath() As VeltaLiaDxString
			Get
				If (mvarStationImagesRelativePath Is Nothing) Then
					mvarStationImagesRelativePath = New VeltaLiaDxString()
				End If
				Return mvarStationImagesRelativePath
			End Get
		End Property
		''' <summary>
		''' Returns Absolute path for Images folder on local machine
		''' </summary>
		Public Function StationImagesLocalAbsolutePath(Optional ByVal boolWithTrailingSlash As Boolean = True) As String
			' The local folder and the relative image path are joined with one separator. For
			' example, "C:\Stn" and "Images" give "C:\Stn\Images", with the trailing slash
			' controlled by boolWithTrailingSlash.
			Return SwFile.FileSpecWithTrailingSlash( _
			 SwFile.FileSpecWithTrailingSlash(Me.StationLocalFolderAbsolutePath.Value) _
			  & Me.StationImagesRelativePath.Value, boolWithTrailingSlash)
		End Function
		''' <summary>
		''' Returns SWID for Images Folder of ssl Station
		''' </summary>
		Public Function StationImagesSwid(Optional ByVal boolWithTrailingSlash As Boolean = True) As String
			' The station name comes from StationManager, not from the StationName property.
			' PmGenImagesFolderSwid uses the property instead, so the two can differ.
			Return SwFile.FileSpecWithTrailingSlash( _
			 "/stations/" & Me.StationManager.StationName & "/" _
			  & Me.StationImagesRelativePath.Value, boolWithTrailingSlash)
		End Function

		'*************************************************************************
		'*** Child Node Handler Methods
		'*************************************************************************
		Protected Overrides Function IsValidChild(ByVal master As VeltaLiaStencilMaster) As Boolean
			' A screen container master is always accepted here, whatever the base class would
			' decide. Every other master falls back to the base rules.
			If (master.StencilMasterName = "ScreenContainer") Then
				'*** Niagara devices can only have a single screen container as a direct child
				'*** A master folder can be used to subdivide the screens into folders.
				Return True
			Else
				Return MyBase.IsValidChild(master)
			End If
		End Function

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.GetScreenContainer</u>"
		''' </summary>
		''' <remarks>
		''' </remarks>
		''' <returns>         If found returns reference to the device's screen container</returns>
		Public Function GetScreenContainer() As VeltaLiaScreenContainerNode
			' The first child screen container is returned, or Nothing when the device has none.
			If (GetChildScreenContainers.Count > 0) Then
				Return GetChildScreenContainers(0)
			Else
				Return Nothing
			End If
		End Function

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.GetChildScreenContainers</u>"
		''' </summary>
		''' <remarks>
		''' Normally will only return a single Screen container, but if the user decides to
		''' manually drag a NiagaraStation backup into the Nav Tree there can be other screen
		''' container siblings that have numbers other than 10, so so we always return the
		''' sibling with the name "ScreenConatiner"
		''' </remarks>
		''' <returns>         If found returns reference to the device's screen container</returns>
		Public Function GetChildScreenContainers() As VeltaLiaScreenContainerList
			' Only direct children of this device are returned. There can be more than one when
			' station backups have been dragged into the tree.
			Return Me.GetChildNodes(Of VeltaLiaScreenContainerNode, VeltaLiaScreenContainerList)()
		End Function

		Public Overrides Function GetSoftwareFileType() As String
			' This label is returned for every Niagara device, whatever its type.
			Return "Niagara Station Backup"
		End Function

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.PrivateDefaultGateway</u>"
		''' Convenience property.  Same as Me.DevicePrivateEthernetInterface.PrivateDefaultGateway
		'''
		''' </summary>
		Public ReadOnly Property PrivateDefaultGateway() As VeltaLiaDxIpAddress Implements IVeltaLiaDevicePrivateEthernet.PrivateDefaultGateway
			Get
				Return Me.DevicePrivateEthernetInterface.PrivateDefaultGateway
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.PrivateDhcp</u>"
		''' Convenience property.  Same as Me.DevicePrivateEthernetInterface.PrivateDhcp
		'''
		''' </summary>
		Public ReadOnly Property PrivateDhcp() As VeltaLiaDxBoolean Implements IVeltaLiaDevicePrivateEthernet.PrivateDhcp
			Get
				Return Me.DevicePrivateEthernetInterface.PrivateDhcp
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.PrivateHostName</u>"
		''' Convenience property.  Same as Me.DevicePrivateEthernetInterface.PrivateHostName
		'''
		''' </summary>
		Public ReadOnly Property PrivateHostName() As VeltaLiaDxString Implements IVeltaLiaDevicePrivateEthernet.PrivateHostName
			Get
				Return Me.DevicePrivateEthernetInterface.PrivateHostName
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.PrivateIpAddress</u>"
		''' Convenience property.  Same as Me.DevicePrivateEthernetInterface.PrivateIpAddress
		'''
		''' </summary>
		Public ReadOnly Property PrivateIpAddress() As VeltaLiaDxIpAddress Implements IVeltaLiaDevicePrivateEthernet.PrivateIpAddress
			Get
				Return Me.DevicePrivateEthernetInterface.PrivateIpAddress
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.PrivatePortNumber</u>"
		''' Convenience property.  Same as Me.DevicePrivateEthernetInterface.PrivatePortNumber
		'''
		''' </summary>
		Public ReadOnly Property PrivatePortNumber() As VeltaLiaDxInteger Implements IVeltaLiaDevicePrivateEthernet.PrivatePortNumber
			Get
				Return Me.DevicePrivateEthernetInterface.PrivatePortNumber
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.PrivateSubnetMask</u>"
		''' Convenience property.  Same as Me.DevicePrivateEthernetInterface.PrivateSubnetMask
		'''
		''' </summary>
		Public ReadOnly Property PrivateSubnetMask() As VeltaLiaDxIpAddress Implements IVeltaLiaDevicePrivateEthernet.PrivateSubnetMask
			Get
				Return Me.DevicePrivateEthernetInterface.PrivateSubnetMask
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.PublicEthernetShow</u>"
		''' Convenience property.  Same as Me.DevicePublicEthernetInterface.PublicEthernetShow
		'''
		''' </summary>
		Public ReadOnly Property PublicEthernetShow() As VeltaLiaDxBoolean Implements IVeltaLiaDevicePublicEthernet.PublicEthernetShow
			Get
				Return Me.DevicePublicEthernetInterface.PublicEthernetShow
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.PublicDefaultGateway</u>"
		''' Convenience property.  Same as Me.DevicePublicEthernetInterface.PublicDefaultGateway
		'''
		''' </summary>
		Public ReadOnly Property PublicDefaultGateway() As VeltaLiaDxIpAddress Implements IVeltaLiaDevicePublicEthernet.PublicDefaultGateway
			Get
				Return Me.DevicePublicEthernetInterface.PublicDefaultGateway
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.PublicDhcp</u>"
		''' Convenience property.  Same as Me.DevicePublicEthernetInterface.PublicDhcp
		'''
		''' </summary>
		Public ReadOnly Property PublicDhcp() As VeltaLiaDxBoolean Implements IVeltaLiaDevicePublicEthernet.PublicDhcp
			Get
				Return Me.DevicePublicEthernetInterface.PublicDhcp
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.PublicHostName</u>"
		''' Convenience property.  Same as Me.DevicePublicEthernetInterface.PublicHostName
		'''
		''' </summary>
		Public ReadOnly Property PublicHostName() As VeltaLiaDxString Implements IVeltaLiaDevicePublicEthernet.PublicHostName
			Get
				Return Me.DevicePublicEthernetInterface.PublicHostName
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.PublicIpAddress</u>"
		''' Convenience property.  Same as Me.DevicePublicEthernetInterface.PublicIpAddress
		'''
		''' </summary>
		Public ReadOnly Property PublicIpAddress() As VeltaLiaDxIpAddress Implements IVeltaLiaDevicePublicEthernet.PublicIpAddress
			Get
				Return Me.DevicePublicEthernetInterface.PublicIpAddress
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.PublicPortNumber</u>"
		''' Convenience property.  Same as Me.DevicePublicEthernetInterface.PublicPortNumber
		'''
		''' </summary>
		Public ReadOnly Property PublicPortNumber() As VeltaLiaDxInteger Implements IVeltaLiaDevicePublicEthernet.PublicPortNumber
			Get
				Return Me.DevicePublicEthernetInterface.PublicPortNumber
			End Get
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.PublicSubnetMask</u>"
		''' Convenience property.  Same as Me.DevicePublicEthernetInterface.PublicSubnetMask
		'''
		''' </summary>
		Public ReadOnly Property PublicSubnetMask() As VeltaLiaDxIpAddress Implements IVeltaLiaDevicePublicEthernet.PublicSubnetMask
			Get
				Return Me.DevicePublicEthernetInterface.PublicSubnetMask
			End Get
		End Property
		'*************************************************************************
		'*** Node Specific Properties
		'*************************************************************************

		Private mvarStationManager As VeltaLiaNiagaraStationManager
		Public Property StationManager As VeltaLiaNiagaraStationManager
			Get
				Return mvarStationManager
			End Get
			Set(ByVal value As VeltaLiaNiagaraStationManager)
				mvarStationManager = value
			End Set
		End Property

		Private mvarFormNiagaraStation As VeltaLiaFormNiagaraStation
		Public Property FormNiagaraStation As VeltaLiaFormNiagaraStation
			Get
				Return mvarFormNiagaraStation
			End Get
			Set(ByVal value As VeltaLiaFormNiagaraStation)
				mvarFormNiagaraStation = value
			End Set
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.UpdateChildBuses</u>"
		''' Create new slot for each new bus.
		''' Aactually create bus for those that
		''' are flagged as being new.
		''' At the same time remove any bus slots that
		''' user may have deleted.
		''' </summary>
		''' <remarks>
		''' Calls from the UI after user makes changes.
		''' NOTE: The list of bus slots is different from the list
		'''  of actual buses, which get added and removed directly
		''' when the 2 buttons are clicked.
		''' </remarks>
		Public Function UpdateChildBuses( _
		ByVal listBusSlots As VeltaLiaNiagaraUncBusSlotList, _
		Optional ByRef intMovedBusCount As Integer = 0) _
		As String

			Dim strError As String = String.Empty
			Dim busExisting As VeltaLiaBusNode = Nothing
			' The count is reset on every call. It reports only buses parked during this call, not
			' ones already marked as moved.
			intMovedBusCount = 0

			' Create new list of tentatively deleted buses that user
			'   may have removed with the '-' button.
			For Each busExisting In Me.GetChildBuses
				If (listBusSlots.FindBusSlot(busExisting) Is Nothing) Then
					' Buses already marked as moved are left alone. Without this check they would
					' get a second "(PORT WAS MOVED)" prefix and be counted again in
					' intMovedBusCount on every call.
					If (busExisting.PortName.Value <> PORT_WAS_MOVED_PORT_NAME) Then
						'*** New bus slots will have yet to be assigned an actual bus object.
						'*** Add new slots that have no existing bus object
						Dim slot As New VeltaLiaNiagaraUncBusSlot( _
						  "REMOVE", VeltaLiaBusType.None, "")
						slot.BusNode = busExisting
						listBusSlots.Add(slot)
					End If
				End If
			Next

			' List may now contain slots in which the bus has been removed.
			' So, we need to remove the bus that is no longer in the list.
			For Each slotAny As VeltaLiaNiagaraUncBusSlot In listBusSlots
				Dim remove As Boolean = False
				If (slotAny.CreateBus) Then
					' Check to see if the slot has the flag set as new, but in
					'   reality an existing bus is already in the nav tree.
					'   The existing bus should be removed because the reality is that
					'   the user did not make any changes to the bus assignment in the
					'   UI because the existing bus had the same type as the type in the slot.
					If (slotAny.BusNode Is Nothing) Then
						' A bus needs to be created, and one may or may not already exist.
					Else
						' The slot asks for a bus of the same type it already holds. The existing
						' bus is kept and nothing is created, so the devices under it stay where
						' they are.
						If (slotAny.BusNode.BusType.Value = slotAny.CreateBusType) Then
							' Bus already exists
							slotAny.CreateBus = False
						Else
							' The type changed, so the old bus is detached here and the new one is
							' created further down in the same pass.
							remove = True
						End If
					End If
				Else
					If (slotAny.BusNode Is Nothing) Then
					Else
						' Flaged for removal
						remove = True
					End If
				End If

				If (remove) Then
					' Need to remove bus
					If (slotAny.BusNode.GetChildDevices.Count = 0) Then
						Me.RemoveChildNode(slotAny.BusNode)
					Else
						'*** change port name to not duplicate existing port name
						slotAny.BusNode.PortName.Value = PORT_WAS_MOVED_PORT_NAME
						slotAny.BusNode.Name.Value = "(" & PORT_WAS_MOVED_PORT_NAME & ") " & slotAny.BusNode.Name.Value

						intMovedBusCount += 1
					End If
					' The slot no longer refers to the old bus, whether that bus was deleted or
					' parked. A later pass will not find that bus through this slot.
					slotAny.BusNode = Nothing

				End If


				' Creation comes after any removal of the slot's previous bus, so the port name is
				' free by the time the new bus is added.
				If (slotAny.CreateBus) Then
					slotAny.CreateBusOnDevice(Me, slotAny.CreateBusName, slotAny.CreateBusType)
				End If
			Next
			' This also sweeps out moved buses from earlier calls whose devices have since been
			' moved elsewhere.
			Me.RemoveEmptyMovedBuses()
			' The tree is refreshed and expanded only after every slot has been processed, so the
			' user sees the final set of buses once.
			Me.Refresh()
			Me.Expand(False)


			Return strError
		End Function
		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.RemoveEmptyMovedBuses</u>"
		''' If any bus slots have already been slotted to a new type
		''' but for some reason the if statement failed to detect the already slotted bus,
		''' then the previous bus needs to be removed as well. If that previous bus has not kids, it is removed
		''' otherwise if it has kids it cannot be removed so we edit the name and the port number
		''' to "PORT WAS MOVED". Understand? If there is at least one slot marked for removal (create = dalse)
		''' but has an existing bus with the same bus type then that exiting bus must be marked as If this is the case
		''' we simply set it to false (bit still needs to exist in the nav tree soemewhere to be created (parked at bus object level)).
		''' At the end of the for each loop if there were any buses with create = false, then if they are empty those buses are deleted.
		''' If a bus set to be removed cannot be removed due to having kids then its port name and port number are edited to read
		''' "PORT WAS MOVED".
		''' </summary>
		Private Sub RemoveEmptyMovedBuses()
			' Buses are collected first and removed afterwards, so no child node is removed while
			' the child buses are being enumerated.
			Dim listBusesToBeRemoved As New VeltaLiaBusList
			Dim busExisting As VeltaLiaBusNode = Nothing
			For Each busExisting In Me.GetChildBuses
				' Both conditions are needed. A moved bus that still holds devices must stay so
				' its devices are not lost.
				If (busExisting.PortName.Value = PORT_WAS_MOVED_PORT_NAME _
				 AndAlso busExisting.GetChildDevices.Count = 0) Then
					listBusesToBeRemoved.Add(busExisting)
				End If
			Next
			For Each busAny As VeltaLiaBusNode In listBusesToBeRemoved
				Me.RemoveChildNode(busAny)
			Next
		End Sub

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.SaveStation</u>"
		''' </summary>
		''' <remarks>
		''' Calls from the UI
		''' </remarks>
		Public Function SaveStation( _
		ByVal strXmlFileFullPath As String, _
		ByRef strMessage As String) As Boolean

			Dim strError As String = String.Empty
			' Saving needs a station already loaded into StationManager. Otherwise the call fails
			' without touching any file.
			If (Not Me.StationManager.IsLoaded) Then
				strError = "Station is not loaded"
			Else
				strError = Me.StationManager.SaveStation(strXmlFileFullPath)
				If (strError <> String.Empty) Then
				Else
					' strMessage is written only on success here. On failure it is overwritten
					' below with the error text.
					strMessage = "Station Saved to '" & strXmlFileFullPath & "'"
				End If
			End If
			If (strError <> String.Empty) Then
				strMessage = strError
				Return False
			End If

			Return True

		End Function

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.SaveStationToLocalFolder</u>"
		''' </summary>
		''' <remarks>
		''' Calls from the UI
		''' </remarks>
		Public Function SaveStationToLocalFolder(ByRef strMessage As String) As Boolean

			Dim strError As String = String.Empty
			Dim strLocalFolder As String = Me.StationLocalFolderAbsolutePath.Value
			' An empty folder setting and a missing folder are reported separately, and in both
			' cases nothing is written.
			If (strLocalFolder = String.Empty) Then
				strError = "StationLocalFolder not specified in Niagara Device"
			ElseIf (Not Directory.Exists(strLocalFolder)) Then
				strError = "StationLocalFolder '" & strLocalFolder & "' does not exist"
			Else
				' The file name is fixed. For example, local folder "C:\Stn" gives
				' "C:\Stn\config.xml".
				Dim strConfigXmlFileFullPath As String = _
				 SwFile.FileSpecWithTrailingSlash(strLocalFolder, True) & "config.xml"
				' On failure SaveStation has already put its error into strMessage. That text is
				' reused so the caller sees the underlying reason.
				If (Not SaveStation(strConfigXmlFileFullPath, strMessage)) Then
					strError = strMessage
				End If
			End If
			If (strError <> String.Empty) Then
				strMessage = strError
				Return False
			End If

			Return True

		End Function

#Region " PmGen Config.xml Generation ...................................."
		Private mvarConfigXmlDestinationFullPath As String = String.Empty

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.PmGenStationFolderAbsolutePath</u>"
		''' This is the absolute path of the station's local folder
		''' The local folder must already exist.
		''' It may have everything pre-filled except for the Niagara Images
		'''  which are pulled in from the PM Generator itself.
		''' </summary>
		Private mvarPmGenStationFolderAbsolutePath As String = String.Empty
		Public Property PmGenStationFolderAbsolutePath() As String
			Get
				Return mvarPmGenStationFolderAbsolutePath
			End Get
			Set(ByVal value As String)
				mvarPmGenStationFolderAbsolutePath = value
			End Set
		End Property

		Public Class ManagedFileNames
			Public Const TemplateXmlFileName As String = "_~config-Template.xml"
		End Class

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.PmGenTemplateXmlFileName</u>"
		''' 
		''' </summary>
		Private mvarPmGenTemplateXmlFileName As String = String.Empty
		Public Property PmGenTemplateXmlFileName() As String
			Get
				Return mvarPmGenTemplateXmlFileName
			End Get
			Set(ByVal value As String)
				mvarPmGenTemplateXmlFileName = value
			End Set
		End Property

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.PmGenRelativePathForImages</u>"
		''' - A String of format "Path1\subpath2..." that represents the relative
		'''    path relative to the station Config.xml for where to copy images files to.
		''' - No backslash is necessary before "path1" string.
		''' - Example "Images\Icons" or "Images"
		''' </summary>
		Private mvarPmGenRelativePathForImages As String = String.Empty
		Public Property PmGenRelativePathForImages() As String
			Get
				Return mvarPmGenRelativePathForImages
			End Get
			Set(ByVal value As String)
				'*** Strip beg and ending backslashses
				If (value.StartsWith("\")) Then
					value = value.Substring(1)
				End If
				If (value.EndsWith("\")) Then
					value = SwString.StrLeft(value, value.Length - 1)
				End If
				mvarPmGenRelativePathForImages = value
			End Set
		End Property
		Public Function PmGenConfigXmlDestinationFullPath() As String
			' The config file always goes directly in PmGenStationFolderAbsolutePath and is always
			' named "config.xml".
			Return SwFile.FileSpecWithTrailingSlash(Me.PmGenStationFolderAbsolutePath) & "config.xml"

		End Function

		Public Function PmGenImageFolderFullPath(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
			' This is built the same way as StationImagesLocalAbsolutePath, but from the PmGen
			' settings, and it has no trailing slash by default. For example, "C:\Stn" and
			' "Images" give "C:\Stn\Images".
			Return SwFile.FileSpecWithTrailingSlash( _
			 SwFile.FileSpecWithTrailingSlash(Me.PmGenStationFolderAbsolutePath) & Me.PmGenRelativePathForImages _
			 , boolWithTrailingSlash)
		End Function
		Public Function PmGenImagesFolderSwid(Optional ByVal boolWithTrailingSlash As Boolean = False) As String
			' Backslashes in the relative path become forward slashes. For example, station "Ahu1"
			' with "Images\Icons" gives "/stations/Ahu1/Images/Icons", with a trailing "/" only
			' when boolWithTrailingSlash is True.
			Return "/stations/" & Me.StationName.Value & "/" _
			 & Me.PmGenRelativePathForImages.Replace("\", "/") _
			 & SwString.IIf(boolWithTrailingSlash, "/", "")

		End Function

		Public Function GetStationFolder(ByVal strRelativePath As String, _
				ByVal boolCreate As Boolean, ByRef strError As String) As String

			Debugger.Break()
			'*** Strip beg and ending backslashses
			If (strRelativePath.StartsWith("\")) Then
				strRelativePath = strRelativePath.Substring(1)
			End If
			If (strRelativePath.EndsWith("\")) Then
				strRelativePath = SwString.StrLeft(strRelativePath, strRelativePath.Length - 1)
			End If

			' The folder is resolved relative to the folder that holds the generated config.xml.
			' For example, a station folder "C:\Stn" and "\Images\" give "C:\Stn\Images".
			Dim strFolder As String = _
			 SwFile.FileSpecWithTrailingSlash(SwFile.FileSpecPath(Me.PmGenConfigXmlDestinationFullPath, True)) _
			 & strRelativePath

			' An existing folder is returned as it is, and strError is not touched. If creation
			' fails, the result is an empty string and strError names the folder.
			If (Not Directory.Exists(strFolder)) Then
				strError = SwDirectory.DirectoryCreate(strFolder)
				If (strError <> String.Empty) Then
					strError = "Unable to create '" & strFolder & "': " & strError
					Return String.Empty
				End If
			End If
			Return strFolder
		End Function


#End Region

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.GetAllExternalSubscriptionLinksTo</u>"
		'''
		''' Determines whether given station name is used in any wire sheet links
		''' that subscribe to a lin on some other station.
		''' Documenation: \Technical Architecture v3_04 (4-14-16-17)
		''' If a given station (one that is physically being installed into this project)
		''' uses a link from some OTHER station, and we DONT ask the user if he
		''' wants to copy over those links, we still need to exlude those links
		''' if the user is copying the OTHER station into this project, otherwise
		''' we cause a duplicate link situation.
		''' Example:  Input.Bi Subscribes to AhuAe Points.Bo  In this case the AhuAe station is
		''' already part of the project, and contains its own COPY of the link that should
		''' appear on the build sheet.
		''' </summary>
		''' <param name="strStationName"></param>
		''' <remarks></remarks>
		Public Function GetAllExternalSubscriptionLinksTo(ByVal strStationName As String) As List(Of VeltaLiaNiagaraXmlFileLink)
			Debugger.Break()
			Dim list As New List(Of VeltaLiaNiagaraXmlFileLink)

			' If the station has no links, the result is an empty list, never Nothing.
			If (Me.StationManager.XmlLinksFirst Is Nothing) Then
			Else
				Dim linkElement As XmlElement = Me.StationManager.XmlLinksFirst
				' Links are read by walking siblings from the first link element. Each sibling is
				' cast to XmlElement, so a comment or text node among the links would make the
				' cast fail.
				While (linkElement IsNot Nothing)
					Dim link As New VeltaLiaNiagaraXmlFileLink(linkElement, True)
					'*** see if link is from station
					If (link.IsExternalSubscriptionLinkTo(strStationName)) Then
						list.Add(link)
					End If
					linkElement = CType(linkElement.NextSibling, XmlElement)
				End While
			End If

			Return list
		End Function

		''' <summary>
		''' "<u>VeltaLiaNiagaraDeviceNode.FindNodeBySwid</u>"
		''' </summary>
		Public Function FindNodeBySwid(ByVal strSwid As String) As XmlElement
			Debugger.Break()
			Return VeltaLiaNiagaraXmlFile.Document.FindNodeBySwid(Me.StationManager.XmlDocument, strSwid)
		End Function

		''' <summary>
		''' Tells which container to check for if there is no
		''' front panel container
		''' </summary>
		''' <remarks>
		''' Used by PM Generator
		''' </remarks>
		Public UncSchedulesCursor As SwCursor
		''' <summary>
		''' Tells which container to check for if there is no
		''' front panel container
		''' </summary>
		''' <remarks>
		''' Used by PM Generator
		''' </remarks>
		Public UncSchedulesContainer As XmlElement

		''' <summary>
		''' SWID of Nav Tree container containing Graphics Pages that are
		''' to be the ONLY Checkout Page Queue Pages, (excluding Custom Display Pages).
		''' </summary>
		''' <remarks>
		''' See pptSales240Plus PR 851
		'''  "The SWID will be pointing directly to the Graphics
		'''     in the NAV Tree and all other Nav Tree information in the Metrics
		'''     will refer back to the Graphics"
		''' </remarks>
		Public SwidContainerForGxPages As String

		''' <summary>
		''' </summary>
		''' <remarks>
		''' SwidContainerForGxPages and SwidContainerForAsdDevices
		''' Used by PmGenProcessPages due to reserved SWIDS in 240+.
		''' Session button should be added to the known session graphic pages.
		''' IN ADDITION to being added to tube graphic pages (that are forced).
		''' (Tubes are seen as part of the same host device in Nav Tree).
		'''
		''' Instead of searching this code will assume that certain SWIDs
		'''  for the Niagara Station device area are reserved,
		'''  however, due to a push of the schedule of NPS we may not be able
		'''  to implement these as hard-coded SWIDs, but for now,
		'''  I will implement a work-around in the PmGen to deal accordingly:
		''' </remarks>
		Public SwidContainerForAsdDevices As String


	End Class


End Namespace
