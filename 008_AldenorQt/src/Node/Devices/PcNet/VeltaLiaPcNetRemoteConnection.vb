Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Devices.Interfaces
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Qt.Node.Stencils

Namespace Node.Devices.PcNet

  Public Class VeltaLiaPcNetRemoteConnection
    Inherits VeltaLiaPcNetDevice
    Implements IVeltaLiaDevicePublicEthernet

#Region " Variables "

    ''' <summary>
    ''' Shared by all remote connections and built once by NodePropertyDefinitions, so every
    ''' instance sees the same definitions.
    ''' </summary>
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList
    ''' <summary>
    ''' Created on the first read of DevicePublicEthernetInterface, which happens in the
    ''' constructor, so registration and every forwarding property use this one object.
    ''' </summary>
    Private mvarDevicePublicEthernetInterface As VeltaLiaDevicePublicEthernetInterface

    ''' <summary>
    ''' Its change handler is attached when this holder is created, not in the constructor.
    ''' </summary>
    Private mvarRemoteConnectionType As VeltaLiaDxPcNetRemoteConnectionType
    Private mvarVpnClient As VeltaLiaDxPcNetVpnClient
    Private mvarPhoneNumber As VeltaLiaDxString
    Private mvarBaudRate As VeltaLiaDxPcNetCommPortBaudRate
    Private mvarOtherInformation As VeltaLiaDxString
    'Task 47020: Adding workWith screen controls to PCNET remote connection
    Private mvarWorksWithRemoteDesktop As VeltaLiaDxBoolean
    ''' <summary>
    ''' Like the remote desktop flag above, each of these compatibility flags is its own boolean
    ''' holder with no change handler.
    ''' </summary>
    Private mvarWorksWithPcAnywhere As VeltaLiaDxBoolean
    Private mvarWorksWithIE As VeltaLiaDxBoolean
    Private mvarWorksWithXPSI As VeltaLiaDxBoolean
    Private mvarWorksWithTerminal As VeltaLiaDxBoolean
    Private mvarWorksWithWorkPlacePro As VeltaLiaDxBoolean
    Private mvarWorksWithWorkPlaceTech As VeltaLiaDxBoolean
    Private mvarWorksWithNiagaraTunneling As VeltaLiaDxBoolean
    'End task 47020

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Reading DevicePublicEthernetInterface creates the interface object before RegisterInterface
    ''' receives it.
    ''' </summary>
    Public Sub New(ByVal qtProject As Aldenor.Qt.Node.Projects.VeltaLiaProject)
      MyBase.New(qtProject)
      RegisterInterface(DevicePublicEthernetInterface)
      ' This write goes to the interface object through the forwarding property, so every new
      ' remote connection starts with its public Ethernet section shown.
      PublicEthernetShow.Value = True
    End Sub

#End Region
#Region "IVeltaLiaDevicePublicEthernet"

    ''' <summary>
    ''' Returns the same instance on every call, which the registration in the constructor and all
    ''' forwarding properties depend on.
    ''' </summary>
    Public ReadOnly Property DevicePublicEthernetInterface() As VeltaLiaDevicePublicEthernetInterface Implements IVeltaLiaDevicePublicEthernet.DevicePublicEthernetInterface
      Get
        If mvarDevicePublicEthernetInterface Is Nothing Then mvarDevicePublicEthernetInterface = New VeltaLiaDevicePublicEthernetInterface
        Return mvarDevicePublicEthernetInterface
      End Get
    End Property

#End Region

#Region " Node Property Definitions "

    Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
      Get
        ' Built once for the whole class; InitializePropertyDefinitions does not run again on
        ' later reads.
        If mvarNodePropertyDefinitions Is Nothing Then
          mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList

          InitializePropertyDefinitions( _
              mvarNodePropertyDefinitions _
            )
        End If

        Return mvarNodePropertyDefinitions
      End Get
    End Property

    Public Overrides Sub InitializePropertyDefinitions( _
        ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList _
      )
      ' Inherited definitions go into the list before this class's own.
      MyBase.InitializePropertyDefinitions(listDefinitions)

      ' Each definition name matches a property of this class, and every one carries the InXml
      ' flag.
      listDefinitions.AddPropertyDefinition( _
          "RemoteConnectionType", _
          "Connection Type", _
          VeltaLiaNodePropertyFlags.InXml, _
          "", _
          "", _
          "" _
        )
      listDefinitions.AddPropertyDefinition( _
          "VpnClient", _
          "VPN Client", _
          VeltaLiaNodePropertyFlags.InXml, _
          "", _
          "", _
          "" _
        )
      listDefinitions.AddPropertyDefinition( _
          "PhoneNumber", _
          "", _
          VeltaLiaNodePropertyFlags.InXml, _
          "", _
          "", _
          "" _
        )
      listDefinitions.AddPropertyDefinition( _
          "BaudRate", _
          "", _
          VeltaLiaNodePropertyFlags.InXml, _
          "", _
          "", _
          "" _
        )
      listDefinitions.AddPropertyDefinition( _
          "OtherInformation", _
          "", _
          VeltaLiaNodePropertyFlags.InXml, _
          "", _
          "", _
          "" _
        )
      'Task 47020: Adding workWith screen controls to PCNET remote connection
      listDefinitions.AddPropertyDefinition( _
          "WorksWithRemoteDesktop", _
          "Remote Desktop", _
          VeltaLiaNodePropertyFlags.InXml, _
          "", _
          "", _
          "Compatible Applications" _
        )
      ' Of the compatibility flags, only WorksWithRemoteDesktop passes Compatible Applications as
      ' the last argument; this one and the rest pass an empty string.
      listDefinitions.AddPropertyDefinition( _
          "WorksWithPcAnywhere", _
          "PC Anywhere", _
          VeltaLiaNodePropertyFlags.InXml, _
          "", _
          "", _
          "" _
        )
      listDefinitions.AddPropertyDefinition( _
          "WorksWithIE", _
          "Internet Explorer", _
          VeltaLiaNodePropertyFlags.InXml, _
          "", _
          "", _
          "" _
        )
      listDefinitions.AddPropertyDefinition( _
          "WorksWithXPSI", _
          "XPSI", _
          VeltaLiaNodePropertyFlags.InXml, _
          "", _
          "", _
          "" _
        )
      listDefinitions.AddPropertyDefinition( _
          "WorksWithTerminal", _
          "Terminal", _
          VeltaLiaNodePropertyFlags.InXml, _
          "", _
          "", _
          "" _
        )
      listDefinitions.AddPropertyDefinition( _
          "WorksWithWorkPlacePro", _
          "WorkPlace Pro", _
          VeltaLiaNodePropertyFlags.InXml, _
          "", _
          "", _
          "" _
        )
      listDefinitions.AddPropertyDefinition( _
          "WorksWithWorkPlaceTech", _
          "WorkPlace Tech", _
          VeltaLiaNodePropertyFlags.InXml, _
          "", _
          "", _
          "" _
        )
      listDefinitions.AddPropertyDefinition( _
         "WorksWithNiagaraTunneling", _
         "Niagara Tunneling", _
         VeltaLiaNodePropertyFlags.InXml, _
         "", _
         "", _
         "" _
       )
      ' The interface's own definitions are added after this class's, into the same shared list.
      DevicePublicEthernetInterface.InitializePropertyDefinitions(listDefinitions)
      ' Runs after the interface definitions are in the list, so it works on entries that already
      ' exist.
      DevicePublicEthernetInterface.SetToAlwaysShow(listDefinitions)
    End Sub

#End Region

#Region " Auto Generate Tab "

    ''' <summary>
    ''' Builds on the base tab in a fixed order: the connection type first, then the fields for the
    ''' selected type, then free text and the compatibility flags, and finally two inherited entries
    ''' are removed.
    ''' </summary>
    Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyTabPageAutoGenerated)
      MyBase.PopulateAutoGenerateTab(tabAutoGenerate)
      'We need to add the property that is specific to the remote connection


      tabAutoGenerate.AddProperty(NodeProperties("RemoteConnectionType"), "Network")
      ' For example, VPN adds the client and the public Ethernet fields. Modem adds the phone
      ' number and baud rate but no public Ethernet fields. CellularGPRS and every other value,
      ' Other included, add only the public Ethernet fields.
      Select Case RemoteConnectionType.Value

      Case VeltaLiaPcNetRemoteConnectionType.VPN
        tabAutoGenerate.AddProperty(NodeProperties("VpnClient"), "Network")
        DevicePublicEthernetInterface.PopulateAutoGenerateTabOnNode(Me, tabAutoGenerate)
      Case VeltaLiaPcNetRemoteConnectionType.Modem
        tabAutoGenerate.AddProperty(NodeProperties("PhoneNumber"), "Network")
        tabAutoGenerate.AddProperty(NodeProperties("BaudRate"), "Network")
      Case VeltaLiaPcNetRemoteConnectionType.CellularGPRS
        DevicePublicEthernetInterface.PopulateAutoGenerateTabOnNode(Me, tabAutoGenerate)
      Case Else
        DevicePublicEthernetInterface.PopulateAutoGenerateTabOnNode(Me, tabAutoGenerate)
      End Select

      ' Shown for every connection type, after the type-specific fields.
      tabAutoGenerate.AddProperty(NodeProperties("OtherInformation"), "Network")
      'Task 47020: Adding workWith screen controls to PCNET remote connection 

      tabAutoGenerate.AddProperty(NodeProperties("WorksWithRemoteDesktop"), "Network")
      tabAutoGenerate.AddProperty(NodeProperties("WorksWithPcAnywhere"), "Network")
      tabAutoGenerate.AddProperty(NodeProperties("WorksWithIE"), "Network")
      tabAutoGenerate.AddProperty(NodeProperties("WorksWithXPSI"), "Network")
      tabAutoGenerate.AddProperty(NodeProperties("WorksWithTerminal"), "Network")
      tabAutoGenerate.AddProperty(NodeProperties("WorksWithWorkPlacePro"), "Network")
      tabAutoGenerate.AddProperty(NodeProperties("WorksWithWorkPlaceTech"), "Network")
      tabAutoGenerate.AddProperty(NodeProperties("WorksWithNiagaraTunneling"), "Network")
      'End task 47020
      tabAutoGenerate.RemoveProperty(NodeProperties("NiagaraSwid"), "Network")
      ' The constructor already sets this flag to true, and dropping it here keeps it from being
      ' changed on this tab.
      tabAutoGenerate.RemoveProperty(NodeProperties("PublicEthernetShow"), "Network")
    End Sub

#End Region

#Region " Node Checks "

    ''' <summary>
    ''' Accepts a parent only when it is a device node; any other graph node is refused.
    ''' </summary>
    Protected Overrides Function IsValidParent(ByVal qtnParent As Aldenor.Qt.Node.Graph.VeltaLiaGraphNode) As Boolean
      If qtnParent.IsDeviceNode Then Return True
      Return False
    End Function

#End Region

#Region " Remote Connection Info "

    Public ReadOnly Property RemoteConnectionType() As VeltaLiaDxPcNetRemoteConnectionType
      Get
        ' The handler is attached only when the holder is first created, so it is attached once
        ' per instance.
        If mvarRemoteConnectionType Is Nothing Then
          mvarRemoteConnectionType = New VeltaLiaDxPcNetRemoteConnectionType
          mvarRemoteConnectionType.AddValueChangedHandler(New VeltaLiaDxBase.ValueChangedDelegate(AddressOf RemoteConnectionType_ValueChanged))
        End If

        Return mvarRemoteConnectionType
      End Get
    End Property

    ''' <summary>
    ''' Any change of connection type asks the studio tab manager to refresh if this node is
    ''' current, so the field set chosen by PopulateAutoGenerateTab can follow the new type.
    ''' </summary>
    Public Sub RemoteConnectionType_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
      VeltaLiaGlobals.Current.IStudioForm.TabManager.FlagToRefreshIfCurrentNode(Me)
    End Sub

    Public ReadOnly Property VpnClient() As VeltaLiaDxPcNetVpnClient
      Get
        If mvarVpnClient Is Nothing Then mvarVpnClient = New VeltaLiaDxPcNetVpnClient
        Return mvarVpnClient
      End Get
    End Property

    Public ReadOnly Property PhoneNumber() As VeltaLiaDxString
      Get
        If mvarPhoneNumber Is Nothing Then mvarPhoneNumber = New VeltaLiaDxString
        Return mvarPhoneNumber
      End Get
    End Property

    Public ReadOnly Property BaudRate() As VeltaLiaDxPcNetCommPortBaudRate
      Get
        If mvarBaudRate Is Nothing Then mvarBaudRate = New VeltaLiaDxPcNetCommPortBaudRate
        Return mvarBaudRate
      End Get
    End Property

    Public ReadOnly Property OtherInformation() As VeltaLiaDxString
      Get
        ' Created on first read; the tab shows it whatever the connection type.
        If mvarOtherInformation Is Nothing Then mvarOtherInformation = New VeltaLiaDxString
        Return mvarOtherInformation
      End Get
    End Property
    'Task 47020: Adding workWith screen controls to PCNET remote connection
    Public ReadOnly Property WorksWithRemoteDesktop() As VeltaLiaDxBoolean
      Get
        ' Each compatibility getter creates its holder on first read and attaches no handler, so
        ' changing a flag does not trigger a tab refresh.
        If mvarWorksWithRemoteDesktop Is Nothing Then
          mvarWorksWithRemoteDesktop = New VeltaLiaDxBoolean
        End If

        Return mvarWorksWithRemoteDesktop
      End Get
    End Property


    Public ReadOnly Property WorksWithPcAnywhere() As VeltaLiaDxBoolean
      Get
        If mvarWorksWithPcAnywhere Is Nothing Then
          mvarWorksWithPcAnywhere = New VeltaLiaDxBoolean
        End If

        Return mvarWorksWithPcAnywhere
      End Get
    End Property

    Public ReadOnly Property WorksWithIE() As VeltaLiaDxBoolean
      Get
        If mvarWorksWithIE Is Nothing Then
          mvarWorksWithIE = New VeltaLiaDxBoolean
        End If

        Return mvarWorksWithIE
      End Get
    End Property

    Public ReadOnly Property WorksWithXPSI() As VeltaLiaDxBoolean
      Get
        If mvarWorksWithXPSI Is Nothing Then
          mvarWorksWithXPSI = New VeltaLiaDxBoolean
        End If

        Return mvarWorksWithXPSI
      End Get
    End Property

    Public ReadOnly Property WorksWithTerminal() As VeltaLiaDxBoolean
      Get
        If mvarWorksWithTerminal Is Nothing Then
          mvarWorksWithTerminal = New VeltaLiaDxBoolean
        End If

        Return mvarWorksWithTerminal
      End Get
    End Property

    Public ReadOnly Property WorksWithWorkPlacePro() As VeltaLiaDxBoolean
      Get
        If mvarWorksWithWorkPlacePro Is Nothing Then
          mvarWorksWithWorkPlacePro = New VeltaLiaDxBoolean
        End If

        Return mvarWorksWithWorkPlacePro
      End Get
    End Property

    Public ReadOnly Property WorksWithWorkPlaceTech() As VeltaLiaDxBoolean
      Get
        If mvarWorksWithWorkPlaceTech Is Nothing Then
          mvarWorksWithWorkPlaceTech = New VeltaLiaDxBoolean
        End If

        Return mvarWorksWithWorkPlaceTech
      End Get
    End Property

    Public ReadOnly Property WorksWithNiagaraTunneling() As VeltaLiaDxBoolean
      Get
        If mvarWorksWithNiagaraTunneling Is Nothing Then
          mvarWorksWithNiagaraTunneling = New VeltaLiaDxBoolean
        End If

        Return mvarWorksWithNiagaraTunneling
      End Get

    End Property
    'End task 47020

#End Region
#Region "Interfaces exposed through delegation"

    ''' <summary>
    ''' These properties hold no state of their own; each returns the holder owned by the interface
    ''' object, so this node and the interface see the same value.
    ''' </summary>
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

#End Region

  End Class

End Namespace
