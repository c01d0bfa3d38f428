Imports Aldenor.Qt.Node.Base

Namespace Node.Devices.Interfaces
Public Class VeltaLiaDevicePublicEthernetInterface
    Inherits Aldenor.Qt.Node.Interface.VeltaLiaNodeInterface

#Region "Initialization"
    ''' <summary>
    ''' Shared by every instance of this class, so the definitions are built once, on the first read
    ''' of NodePropertyDefinitions, and the same list is returned afterwards.
    ''' </summary>
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList
    Public Overrides ReadOnly Property NodePropertyDefinitions() As VeltaLiaNodePropertyDefinitionList
        Get
            If mvarNodePropertyDefinitions Is Nothing Then
                mvarNodePropertyDefinitions = New VeltaLiaNodePropertyDefinitionList()
                ' Fills the new list through the overridable initializer, which here delegates to
                ' InitializePropertyDefinitionsOnNode.
                Me.InitializePropertyDefinitions(mvarNodePropertyDefinitions)
            End If
            Return mvarNodePropertyDefinitions
        End Get
    End Property

#End Region

#Region "Private Fields"
    Private mvarPublicEthernetShow As Dx.VeltaLiaDxBoolean
    Private mvarPublicHostName As Dx.VeltaLiaDxString
    Private mvarPublicDhcp As Dx.VeltaLiaDxBoolean
    Private mvarPublicIpAddress As VeltaLiaDxIpAddress
    Private mvarPublicPortNumber As Dx.VeltaLiaDxInteger
    Private mvarPublicSubnetMask As VeltaLiaDxIpAddress
    Private mvarPublicDefaultGateway As VeltaLiaDxIpAddress
#End Region

#Region "Public Properties"
    Public ReadOnly Property PublicEthernetShow() As Dx.VeltaLiaDxBoolean
        Get
            ' Unlike the other getters, this one also subscribes the change handler; since that
            ' happens only when the field is created, the handler is attached once per instance.
            If mvarPublicEthernetShow Is Nothing Then
                mvarPublicEthernetShow = New Dx.VeltaLiaDxBoolean
                mvarPublicEthernetShow.AddValueChangedHandler( _
                        AddressOf Me.PublicEthernetShow_ValueChanged)
            End If
            Return mvarPublicEthernetShow
        End Get
    End Property
    Public ReadOnly Property PublicHostName() As Dx.VeltaLiaDxString
        Get
            If mvarPublicHostName Is Nothing Then
                mvarPublicHostName = New Dx.VeltaLiaDxString
            End If
            Return mvarPublicHostName
        End Get
    End Property
    Public ReadOnly Property PublicDhcp() As Dx.VeltaLiaDxBoolean
        Get
            If mvarPublicDhcp Is Nothing Then
                mvarPublicDhcp = New Dx.VeltaLiaDxBoolean
            End If
            Return mvarPublicDhcp
        End Get
    End Property
    Public ReadOnly Property PublicIpAddress() As VeltaLiaDxIpAddress
        Get
            If mvarPublicIpAddress Is Nothing Then
                mvarPublicIpAddress = New VeltaLiaDxIpAddress
            End If
            Return mvarPublicIpAddress
        End Get
    End Property
    Public ReadOnly Property PublicPortNumber() As Dx.VeltaLiaDxInteger
        Get
            If mvarPublicPortNumber Is Nothing Then
                mvarPublicPortNumber = New Dx.VeltaLiaDxInteger
            End If
            Return mvarPublicPortNumber
        End Get
    End Property
    Public ReadOnly Property PublicSubnetMask() As VeltaLiaDxIpAddress
        Get
            If mvarPublicSubnetMask Is Nothing Then
                mvarPublicSubnetMask = New VeltaLiaDxIpAddress
            End If
            Return mvarPublicSubnetMask
        End Get
    End Property
    Public ReadOnly Property PublicDefaultGateway() As VeltaLiaDxIpAddress
        Get
            If mvarPublicDefaultGateway Is Nothing Then
                mvarPublicDefaultGateway = New VeltaLiaDxIpAddress
            End If
            Return mvarPublicDefaultGateway
        End Get
    End Property
    Public Function PublicUrl() As String
        If Me.PublicHostName.Value <> String.Empty Then
            Return Me.PublicHostName.Value
        ElseIf Me.PublicIpAddress.Value <> String.Empty Then
            If Me.PublicPortNumber.Value > 0 Then
                Return (Me.PublicIpAddress.Value & ":" & Me.PublicPortNumber.Value)
            Else
                Return Me.PublicIpAddress.Value
            End If
        Else
            Return String.Empty
        End If
    End Function
#End Region

#Region "Node Property Definitions"
    '<remarks>It is important that a class that does not have at node properties also define its interface base method </remarks>
    Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
        Call Me.InitializePropertyDefinitionsOnNode(listDefinitions)
    End Sub
    Public Overrides Sub InitializePropertyDefinitionsOnNode(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
        Dim propDef As VeltaLiaNodePropertyDefinition = Nothing

        listDefinitions.AddPropertyDefinition("PublicEthernetShow", "Has Public Ethernet Address", VeltaLiaNodePropertyFlags.InXml, "", "", "Public Ethernet Address")
        listDefinitions.AddPropertyDefinition("PublicHostName", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        listDefinitions.AddPropertyDefinition("PublicDhcp", "Public DHCP", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        listDefinitions.AddPropertyDefinition("PublicIpAddress", "Public IP Address", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        ' The port definition is kept so its integer range can be limited to 0 through 65535;
        ' PublicUrl treats 0 as no port.
        propDef = listDefinitions.AddPropertyDefinition("PublicPortNumber", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        propDef.FormatInfo.SetIntegerRange(0, 65535)
        listDefinitions.AddPropertyDefinition("PublicSubnetMask", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")
        listDefinitions.AddPropertyDefinition("PublicDefaultGateway", "", VeltaLiaNodePropertyFlags.InXml, "", "", "")

    End Sub
    Public Sub SetToAlwaysShow(listDefinitions As VeltaLiaNodePropertyDefinitionList)
        ' Puts the host name under the same heading text that the PublicEthernetShow definition
        ' passes as its last argument.
        listDefinitions.FindByPropertyName("PublicHostName").GroupHeading = "Public Ethernet Address"
    End Sub
#End Region

#Region "Populate Generated Tab Property Page"
    ''' <summary>
    ''' Values are read from this interface's fields, but the tab entries come from
    ''' qtn.NodeProperties by name, so these names must match the definitions registered above.
    ''' </summary>
    Public Overrides Sub PopulateAutoGenerateTabOnNode(qtn As Node.Base.VeltaLiaNode, tabAutoGenerate As UI.PropertyTabs.VeltaLiaPropertyTabPageAutoGenerated)
        tabAutoGenerate.AddProperty(qtn.NodeProperties("PublicEthernetShow"), "Network")
        ' The detail entries are added only when the flag is set; when the flag changes,
        ' PublicEthernetShow_ValueChanged flags the page for refresh.
        If Me.PublicEthernetShow.Value Then
            tabAutoGenerate.AddProperty(qtn.NodeProperties("PublicHostName"), "Network")
            tabAutoGenerate.AddProperty(qtn.NodeProperties("PublicDhcp"), "Network")
            tabAutoGenerate.AddProperty(qtn.NodeProperties("PublicIpAddress"), "Network")
            tabAutoGenerate.AddProperty(qtn.NodeProperties("PublicPortNumber"), "Network")
            tabAutoGenerate.AddProperty(qtn.NodeProperties("PublicSubnetMask"), "Network")
            tabAutoGenerate.AddProperty(qtn.NodeProperties("PublicDefaultGateway"), "Network")
        End If
    End Sub
#End Region

#Region "Public Eht Address Show Property Changed Event Handling"
    Public Sub PublicEthernetShow_ValueChanged(sender As Object, e As System.EventArgs)
        ' Flags the parent node for a tab refresh rather than rebuilding the tab here; no other
        ' work is done on a change.
        VeltaLiaGlobals.Current.IStudioForm.TabManager.FlagToRefreshIfCurrentNode(Me.ParentNode)
    End Sub

#End Region

End Class
End Namespace
