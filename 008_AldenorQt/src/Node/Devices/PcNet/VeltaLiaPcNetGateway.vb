' Gateway device node that adds a device type, port count, port label and multiple-bus flag to the
' Ethernet device it extends. The four values are registered as XML-persisted property definitions
' in one list shared by all gateways, built once on the first read of NodePropertyDefinitions with
' the base class's definitions added first. A Ports tab page is appended to the base pages, and
' each value holder is created on first read, so the getters never return Nothing.
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Devices.Interfaces
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Projects
Imports Aldenor.Qt.UI.PropertyTabs
Imports Aldenor.Qt.Node.Stencils

Namespace Node.Devices.PcNet

  Public Class VeltaLiaPcNetGateway
    Inherits VeltaLiaPcNetEthernetDevice

#Region " Variables "

    ''' <summary>
    ''' Shared by every gateway instance and filled only once, so all gateways read the same
    ''' definition list rather than one per node.
    ''' </summary>
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

    Private mvarPcNetGatewayType As VeltaLiaDxPcNetGatewayType
    Private mvarPortCount As VeltaLiaDxInteger
    Private mvarPortLabel As VeltaLiaDxString
    Private mvarShowMultipleBuses As VeltaLiaDxBoolean


#End Region

#Region " Constructors "

    Public Sub New(ByVal qtProject As VeltaLiaProject)
      MyBase.New(qtProject)

    End Sub

#End Region

#Region " Node Property Definitions "

    Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
      Get
        ' The first caller builds the list; later calls return it unchanged without running
        ' InitializePropertyDefinitions again.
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
      ' Base definitions go in first, so the list holds the inherited properties ahead of the four
      ' gateway ones.
      MyBase.InitializePropertyDefinitions(listDefinitions)
      ' Each definition name matches a public property of this class, and all four carry the InXml
      ' flag.
      listDefinitions.AddPropertyDefinition( _
          "PcNetGatewayType", _
          "Device Type", _
          VeltaLiaNodePropertyFlags.InXml, _
          "", _
          "", _
          "" _
        )
      listDefinitions.AddPropertyDefinition( _
          "PortCount", _
          "", _
          VeltaLiaNodePropertyFlags.InXml, _
          "", _
          "", _
          "" _
           )
      listDefinitions.AddPropertyDefinition( _
          "PortLabel", _
          "", _
          VeltaLiaNodePropertyFlags.InXml, _
          "", _
          "", _
          "" _
           )
      listDefinitions.AddPropertyDefinition( _
          "ShowMultipleBuses", _
          "", _
          VeltaLiaNodePropertyFlags.InXml, _
          "", _
          "", _
          "" _
           )
    End Sub

    Public Overrides Function GetPropertyTabPages(ByVal mgr As VeltaLiaPropertyTabManager) As VeltaLiaPropertyTabPageList
      Dim pages As VeltaLiaPropertyTabPageList = MyBase.GetPropertyTabPages(mgr)
      ' The key joins the runtime type's full name with .Ports, so for this class it ends in
      ' VeltaLiaPcNetGateway.Ports and a subclass gets a key of its own.
      pages.AddUctTabPage( _
          Me.GetType().FullName & ".Ports", _
          mgr.TabPageCache, _
          "Ports", _
          GetType(Aldenor.Qt.UI.Node.Devices.PcNet.VeltaLiaTabPageUctPcNetBuses), _
          1 _
        )
      Return pages
    End Function

#End Region

#Region " Main Properties "

    ''' <summary>
    ''' Created on first read, so callers can set or read the value without checking for Nothing.
    ''' </summary>
    Public ReadOnly Property PcNetGatewayType() As VeltaLiaDxPcNetGatewayType
      Get
        If mvarPcNetGatewayType Is Nothing Then mvarPcNetGatewayType = New VeltaLiaDxPcNetGatewayType
        Return mvarPcNetGatewayType
      End Get
    End Property

    Public ReadOnly Property PortCount() As VeltaLiaDxInteger
      Get
        If mvarPortCount Is Nothing Then mvarPortCount = New VeltaLiaDxInteger
        Return mvarPortCount
      End Get
    End Property

    Public ReadOnly Property PortLabel() As VeltaLiaDxString
      Get
        If mvarPortLabel Is Nothing Then mvarPortLabel = New VeltaLiaDxString
        Return mvarPortLabel
      End Get
    End Property

    Public ReadOnly Property ShowMultipleBuses() As VeltaLiaDxBoolean
      Get
        If mvarShowMultipleBuses Is Nothing Then mvarShowMultipleBuses = New VeltaLiaDxBoolean
        Return mvarShowMultipleBuses
      End Get
    End Property

#End Region


  End Class

End Namespace
