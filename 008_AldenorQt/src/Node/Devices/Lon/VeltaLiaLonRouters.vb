' Defines LON router nodes, which carry far-side subnet, node and channel IDs and a router type,
' along with list types for nodes and routers. Each router creates these values lazily. It
' registers them as property definitions flagged InXml, next to the inherited near-side IDs, which
' it relabels. Changing the far channel ID renames the router's first child bus. The router list
' uses that same first bus for bulk refresh and expand, and finds routers by far channel.
Option Explicit On
Option Strict On
Option Compare Binary

Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.Dx
Imports Aldenor.Types

Namespace Node.Devices.Lon


#Region " VeltaLiaLonNodeList "

    ''' <summary>
    ''' Adds no members; it only gives a list of LON nodes a named type.
    ''' </summary>
    Public Class VeltaLiaLonNodeList
        Inherits List(Of VeltaLiaLonNode)

    End Class

#End Region

#Region " VeltaLiaLonRouterList "

    Public Class VeltaLiaLonRouterList
        Inherits List(Of VeltaLiaLonRouterNode)

#Region " Functions, Subs "

        ''' <summary>
        ''' Scans the list in order and returns the first router whose far channel ID equals the
        ''' argument, or Nothing when none matches; with two routers on far channel 5, the earlier
        ''' one wins.
        ''' </summary>
        Public Function FindByFarChannelId(ByVal intChannelId As Integer) As VeltaLiaLonRouterNode
            For Each RouterNode As VeltaLiaLonRouterNode In Me
                If RouterNode.LonFarChannelId.Value = intChannelId Then
                    Return RouterNode
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Refreshes only the first child bus of each router, the same bus UpdateNodeName renames,
        ''' so every router must already own at least one child bus.
        ''' </summary>
        Public Sub RefreshAllBuses()
            For Each RouterNode As VeltaLiaLonRouterNode In Me
                RouterNode.GetChildBuses(0).Refresh()
            Next
        End Sub

        ''' <summary>
        ''' Expands the first child bus of each router, with the same precondition as
        ''' RefreshAllBuses.
        ''' </summary>
        Public Sub ExpandAllBuses()
            For Each RouterNode As VeltaLiaLonRouterNode In Me
                RouterNode.GetChildBuses(0).Expand()
            Next
        End Sub

#End Region

    End Class

#End Region

#Region " VeltaLiaDxLonRouterType "

    ''' <summary>
    ''' The router type takes its values from VeltaLiaLonRouterType.
    ''' </summary>
    Public Class VeltaLiaDxLonRouterType
        Inherits VeltaLiaDxEnum(Of VeltaLiaLonRouterType)
    End Class

#End Region

#Region " VeltaLiaLonRouterNode "

    Public Class VeltaLiaLonRouterNode
        Inherits VeltaLiaLonNode

        ''' <summary>
        ''' MyBase.New(Nothing) resolves to VeltaLiaLonNode's project constructor, so the subnet/node
        ''' recalculation is wired here as well.
        ''' </summary>
        Sub New()
            MyBase.New(Nothing)
            ' Reading LonFarChannelId here creates the lazily built value, so the handler is
            ' attached before any later change to the far channel.
            AddHandler LonFarChannelId.ValueChanged, AddressOf LonFarChannelId_ValueChanged
        End Sub

        Sub New(ByVal qtProject As Aldenor.Qt.Node.Projects.VeltaLiaProject)
            MyBase.New(qtProject)
            AddHandler LonFarChannelId.ValueChanged, AddressOf LonFarChannelId_ValueChanged
        End Sub

#Region " Handlers for VeltaLiaDxInteger events "

        ''' <summary>
        ''' Only the far channel ID triggers a rename; changes to the far subnet or far node ID do
        ''' not.
        ''' </summary>
        Public Sub LonFarChannelId_ValueChanged(ByVal sender As Object, ByVal e As Aldenor.Qt.Dx.VeltaLiaDxBase.VeltaLiaDxBaseEventArgs)
            UpdateNodeName()
        End Sub

#End Region

#Region " UpdateNodeName "

        ''' <summary>
        ''' Builds the name from the current value, so a far channel ID of 3 names the first child
        ''' bus "Far Channel 3"; that bus must exist whenever the value changes.
        ''' </summary>
        Private Sub UpdateNodeName()
            Dim busLonNet As VeltaLiaBusNode = GetChildBuses(0)

            busLonNet.Name.Value = "Far Channel " & LonFarChannelId.Value.ToString
        End Sub

#End Region

#Region " NodeProperty Definitions, ... "

        ''' <summary>
        ''' Shared by all router instances, so the list is built once per type on the first read of
        ''' NodePropertyDefinitions and reused afterwards.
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

        ''' <summary>
        ''' Base definitions are added first so the near-side entries exist before they are
        ''' relabelled; FindByPropertyName results are used without a check, so the base must define
        ''' LonSubnetId, LonNodeId and LonChannelId.
        ''' </summary>
        Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As Base.VeltaLiaNodePropertyDefinitionList)

            MyBase.InitializePropertyDefinitions(listDefinitions)
            listDefinitions.AddPropertyDefinition("LonFarSubnetId", "Far Subnet ID", VeltaLiaNodePropertyFlags.InXml)
            listDefinitions.AddPropertyDefinition("LonFarNodeId", "Far Node ID", VeltaLiaNodePropertyFlags.InXml)
            listDefinitions.AddPropertyDefinition("LonFarChannelId", "Far Channel ID", VeltaLiaNodePropertyFlags.InXml)
            listDefinitions.AddPropertyDefinition("LonRouterType", "Router Type", VeltaLiaNodePropertyFlags.InXml)

            Dim pd As VeltaLiaNodePropertyDefinition = listDefinitions.FindByPropertyName("LonSubnetId")
            pd.PropertyLabel = "Near Subnet ID"

            pd = listDefinitions.FindByPropertyName("LonNodeId")
            pd.PropertyLabel = "Near Node ID"

            pd = listDefinitions.FindByPropertyName("LonChannelId")
            pd.PropertyLabel = "Near Channel ID"

        End Sub
#End Region

#Region " PopulateAutoGenerateTab"
        ''' <summary>
        ''' The names passed to NodeProperties.Item match the definitions added in
        ''' InitializePropertyDefinitions; the far IDs go under Network and the router type under
        ''' Details.
        ''' </summary>
        Public Overrides Sub PopulateAutoGenerateTab(ByVal tabAutoGenerate As Aldenor.Qt.UI.PropertyTabs.VeltaLiaPropertyTabPageAutoGenerated)
            MyBase.PopulateAutoGenerateTab(tabAutoGenerate)
            tabAutoGenerate.AddProperty(NodeProperties.Item("LonFarSubnetId"), "Network")
            tabAutoGenerate.AddProperty(NodeProperties.Item("LonFarNodeId"), "Network")
            tabAutoGenerate.AddProperty(NodeProperties.Item("LonFarChannelId"), "Network")
            tabAutoGenerate.AddProperty(NodeProperties.Item("LonRouterType"), "Details")
        End Sub
#End Region

#Region " Properties "

        ''' <summary>
        ''' Each property below creates its value object on first read and returns that same
        ''' instance afterwards, so callers and event handlers share one object per router.
        ''' </summary>
        Private mvarLonFarSubnetId As VeltaLiaDxInteger
        Public ReadOnly Property LonFarSubnetId() As VeltaLiaDxInteger
            Get
                If mvarLonFarSubnetId Is Nothing Then mvarLonFarSubnetId = New VeltaLiaDxInteger
                Return mvarLonFarSubnetId
            End Get
        End Property

        Private mvarLonFarNodeId As VeltaLiaDxInteger
        Public ReadOnly Property LonFarNodeId() As VeltaLiaDxInteger
            Get
                If mvarLonFarNodeId Is Nothing Then mvarLonFarNodeId = New VeltaLiaDxInteger
                Return mvarLonFarNodeId
            End Get
        End Property

        Private mvarLonFarChannelId As VeltaLiaDxInteger
        Public ReadOnly Property LonFarChannelId() As VeltaLiaDxInteger
            Get
                If mvarLonFarChannelId Is Nothing Then mvarLonFarChannelId = New VeltaLiaDxInteger
                Return mvarLonFarChannelId
            End Get
        End Property

        Private mvarLonRouterType As VeltaLiaDxLonRouterType
        Public ReadOnly Property LonRouterType() As VeltaLiaDxLonRouterType
            Get
                If mvarLonRouterType Is Nothing Then mvarLonRouterType = New VeltaLiaDxLonRouterType
                Return mvarLonRouterType
            End Get
        End Property

#End Region

    End Class

#End Region

End Namespace
