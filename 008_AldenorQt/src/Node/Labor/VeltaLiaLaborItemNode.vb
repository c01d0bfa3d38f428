' Represents one labor item as a node: its id, type, not-typical flag and per-labor-code factor
' list, with a back-reference to the manager that holds it. The id, flag and type are registered
' as InXml property definitions. The factor list is written and read as the text of a LaborFactors
' child element through the base node's save and load events. Duplicating a node appends its
' factors to the destination through the NodeDuplicated event.
Imports System.Xml
Imports Aldenor.Qt.Dx

Namespace Node.Labor
Public Class VeltaLiaLaborItemNode : Inherits Aldenor.Qt.Node.Base.VeltaLiaNode

    ' ========================================================================
    '                                               MEMBER VARIABLES
    ' ========================================================================
    Shared mvarNodePropertyDefinitions As Base.VeltaLiaNodePropertyDefinitionList

    ' -------------------------------------------------------------------------
    '                                               MVARLABORITEMID
    '
    ' Property Name: LaborItemId
    ' Summary:       Unique identification number for the labor item
    ' -------------------------------------------------------------------------
    Private mvarLaborItemId As VeltaLiaDxInteger
    Public ReadOnly Property LaborItemId() As VeltaLiaDxInteger
        Get
            ' Created lazily on first read, so the property never returns Nothing; callers change
            ' the id through its Value. The two properties below follow the same pattern.
            If mvarLaborItemId Is Nothing Then
                mvarLaborItemId = New VeltaLiaDxInteger
            End If
            Return mvarLaborItemId
        End Get
    End Property
    ' -------------------------------------------------------------------------
    '                                                  MVARISNOTTYPICAL
    '
    ' Property Name: IsNotTypical
    ' Summary:       Property that indicates if the labor item has not-typical labor items.
    ' -------------------------------------------------------------------------
    Private mvarIsNotTypical As VeltaLiaDxBoolean
    Public ReadOnly Property IsNotTypical() As VeltaLiaDxBoolean
        Get
            If mvarIsNotTypical Is Nothing Then
                mvarIsNotTypical = New VeltaLiaDxBoolean
            End If
            Return mvarIsNotTypical
        End Get
    End Property

    ' -------------------------------------------------------------------------
    '                                                  MVARLABORITEMTYPE
    '
    ' Property Name: LaborItemType
    ' Summary:       Indicates what type of labor item this represents, typical/standard material for example
    ' -------------------------------------------------------------------------
    Private mvarLaborItemType As VeltaLiaDxLaborItemType
    Public ReadOnly Property LaborItemType() As VeltaLiaDxLaborItemType
        Get
            If mvarLaborItemType Is Nothing Then
                mvarLaborItemType = New VeltaLiaDxLaborItemType
            End If
            Return mvarLaborItemType
        End Get
    End Property
    ' -------------------------------------------------------------------------
    '                                                  MVARLABORITEMMANAGER
    '
    ' Property Name: LaborItemManager
    ' Summary:       object that managers the quantity of labor item.
    ' -------------------------------------------------------------------------
    Private mvarLaborItemManager As VeltaLiaLaborItemManager
    ''' <summary>
    ''' A back-reference set by the manager when it adds, creates or loads the item; the node never
    ''' sets it itself.
    ''' </summary>
    Public Property LaborItemManager() As VeltaLiaLaborItemManager
        Set(value As VeltaLiaLaborItemManager)
            mvarLaborItemManager = value
        End Set
        Get
            Return mvarLaborItemManager
        End Get
    End Property

    ' -------------------------------------------------------------------------
    '                                                  MVARTEMPRELATIVEPATH
    '
    ' Property Name: TempRelativePath
    ' Summary:       Property for duplication
    ' -------------------------------------------------------------------------
    Private mvarTempRelativePath As String = String.Empty
    Public Property TempRelativePath() As String
        Set(value As String)
            mvarTempRelativePath = value
        End Set
        Get
            Return mvarTempRelativePath
        End Get
    End Property

    ' -------------------------------------------------------------------------
    '                                                  NODEPROPERTIES
    '
    ' Property Name: NodeProperties
    ' Summary:       Override property for property definitions
    ' -------------------------------------------------------------------------
    Public Overrides ReadOnly Property NodePropertyDefinitions() As Base.VeltaLiaNodePropertyDefinitionList

        Get
            ' One shared list serves every instance: it is built on the first read by calling
            ' InitializePropertyDefinitions, and later reads return the same list.
            If mvarNodePropertyDefinitions Is Nothing Then
                mvarNodePropertyDefinitions = New Base.VeltaLiaNodePropertyDefinitionList
                InitializePropertyDefinitions(mvarNodePropertyDefinitions)
            End If
            Return mvarNodePropertyDefinitions
        End Get

    End Property

    ' -------------------------------------------------------------------------
    '                                                  INITIALIZEPROPERTYDEFINITIONS()
    '
    ' Summary:       initialize the property definitions
    ' -------------------------------------------------------------------------
    Public Overrides Sub InitializePropertyDefinitions(listDefinitions As Base.VeltaLiaNodePropertyDefinitionList)
        ' Base definitions come first, then three entries whose names match the Dx properties
        ' above. LaborFactors is not among them and is saved separately by Node_SaveNodeToXml.
        MyBase.InitializePropertyDefinitions(listDefinitions)

        listDefinitions.AddPropertyDefinition("LaborItemId", "", Base.VeltaLiaNodePropertyFlags.InXml, "", "", "")
        listDefinitions.AddPropertyDefinition("IsNotTypical", "", Base.VeltaLiaNodePropertyFlags.InXml, "", "", "")
        listDefinitions.AddPropertyDefinition("LaborItemType", "", Base.VeltaLiaNodePropertyFlags.InXml, "", "", "")
    End Sub

    ' -------------------------------------------------------------------------
    '                                                  POPULATEAUTOGENERATETAB()
    '
    ' Summary:       populate the auto generate tab with necessary properties
    ' -------------------------------------------------------------------------
    Public Overrides Sub PopulateAutoGenerateTab(tabAutoGenerate As UI.PropertyTabs.VeltaLiaPropertyTabPageAutoGenerated)
        MyBase.PopulateAutoGenerateTab(tabAutoGenerate)
        ' Only the id and the not-typical flag are shown, in the Details group; LaborItemType is
        ' stored but not placed on the tab.
        tabAutoGenerate.AddProperty(NodeProperties("LaborItemId"), "Details")
        tabAutoGenerate.AddProperty(NodeProperties("IsNotTypical"), "Details")
    End Sub

    ' -------------------------------------------------------------------------
    '                                                  MVARLABORFACTORS
    '
    ' Property Name: LaborFactors
    ' Summary:       Labor factors for the labor item.
    ' -------------------------------------------------------------------------
    Private mvarLaborFactors As New Parts.VeltaLiaLaborCodeFactorList
    ''' <summary>
    ''' The manager's calculation clears and refills this list in place, so any reference held to it
    ''' sees the recalculated values.
    ''' </summary>
    Public Property LaborFactors() As Parts.VeltaLiaLaborCodeFactorList
        Set(value As Parts.VeltaLiaLaborCodeFactorList)
            mvarLaborFactors = value
        End Set
        Get
            Return mvarLaborFactors
        End Get
    End Property

    ' -------------------------------------------------------------------------
    '                                                  NODE_SAVENODETOXML()
    '
    ' Summary:       Saves all the labor item data to xml
    ' -------------------------------------------------------------------------
    Public Sub Node_SaveNodeToXml(sender As Object, e As Base.VeltaLiaNodeXmlEventArgs) Handles MyBase.SaveNodeToXml
        Dim xmlLaborFactors As XmlElement = Aldenor.Xml.SwXml.CreateChildElementNode(e.NodeXmlElement, "LaborFactors")
        ' Factors are stored as the list's string form, and Node_LoadNodeFromXml parses that text
        ' back with LoadFromString, so the two formats must match.
        xmlLaborFactors.InnerText = LaborFactors.ToString()
    End Sub

    ' -------------------------------------------------------------------------
    '                                                  NODE_LOADNODEFROMXML()
    '
    ' Summary:       Loads all the labor item data to xml
    ' -------------------------------------------------------------------------
    Public Sub Node_LoadNodeFromXml(sender As Object, e As Base.VeltaLiaNodeXmlEventArgs) Handles MyBase.LoadNodeFromXml
        ' Clearing first means a node without a LaborFactors element ends up with an empty list
        ' rather than keeping old factors.
        LaborFactors.Clear()

        ' Only a direct LaborFactors child is read; when none exists, DirectCast gives Nothing and
        ' the list stays empty.
        Dim xmlLaborFactorNode As XmlElement = DirectCast(e.NodeXmlElement.SelectSingleNode("./LaborFactors"), XmlElement)

        If xmlLaborFactorNode IsNot Nothing Then
            LaborFactors.LoadFromString(xmlLaborFactorNode.InnerText)
        End If
    End Sub
    ' -------------------------------------------------------------------------
    '                                                  SWQTLABORITEMNODE_NODEDUPLICATED()
    '
    ' Summary:       Set the point data from a duplicated node
    ' -------------------------------------------------------------------------
    Private Sub VeltaLiaLaborItemNode_NodeDuplicated(sender As Object, e As Base.VeltaLiaNodeDuplicatedEventArgs) Handles MyBase.NodeDuplicated
        ' Me is the source node; DirectCast throws if the destination is a different node type.
        Dim qtLaborItem As VeltaLiaLaborItemNode = DirectCast(e.DestinationNode, VeltaLiaLaborItemNode)
        ' A clone of the source factors is appended to the destination's existing list rather than
        ' replacing it.
        qtLaborItem.LaborFactors.AddRange(Me.LaborFactors.Clone)
    End Sub

End Class
End Namespace
