' Models one block of an ASD device and the working state kept on it while the block is turned
' into Niagara objects. LoadFromDataRow fills the block's identity, layout position and saved
' PmGen results from a data row. The attribute list is read by the pruning, messaging and SIM
' methods. Pruning removes attributes numbered beyond the counts the block declares,
' MissingAttributeMessage explains those same absences, and the SIM methods parse the DATA
' attributes to bind attributes to LON network variables in a profile. Graph, layout and PmGen
' members are plain state that ClearGraphingFields and ClearPmGenFields reset, and one property
' definition list is shared by all instances.
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Devices.Niagara
Imports Aldenor.Qt.Node.Schedules
Imports Aldenor.Qt.Node.Calendars
Imports Aldenor.Qt.Compiler
Imports Aldenor.Qt.Compiler.VeltaLiaCompilerReportCodes
Imports Aldenor.Qt.Project
Imports Aldenor.Qt.PmToBeMoved
Imports Aldenor.Qt.Types
Imports Aldenor.Data
Imports Aldenor.Types
Imports Aldenor.Types.SwString
Imports System.Text
Imports System.Xml
Imports Aldenor.Qt.Node.Devices.Lon
Imports Aldenor.Qt.Node.Devices.Lon.Snvt

Namespace Node.Devices.Asd.AsdBlocks
''' <summary>
''' A node for one ASD block. BlockType, BlockName and the attribute list drive every lookup below.
''' The graphing, layout and PmGen members hold working state that is assigned through their setters
''' and reset by the Clear methods.
''' </summary>
Public Class VeltaLiaAsdBlockNode
    Inherits VeltaLiaNode

#Region "Node Property Definitions"
    ''' <summary>
    ''' Shared by every instance and built on the first read of NodePropertyDefinitions, so the
    ''' definitions exist once rather than once per block.
    ''' </summary>
    Private Shared mvarNodePropertyDefinitions As VeltaLiaNodePropertyDefinitionList

    ''' <summary>
    ''' Lazy getter: the first call creates the list and fills it through the overridable
    ''' InitializePropertyDefinitions, and later calls return that same list.
    ''' </summary>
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
    ''' Calls the base first, so inherited definitions come before the four block fields. Each block
    ''' field is flagged InDatabase, and its last three arguments are passed empty.
    ''' </summary>
    Public Overrides Sub InitializePropertyDefinitions(ByVal listDefinitions As VeltaLiaNodePropertyDefinitionList)
        MyBase.InitializePropertyDefinitions(listDefinitions)
        listDefinitions.AddPropertyDefinition("BlockID", "Block ID", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
        listDefinitions.AddPropertyDefinition("BlockType", "Block Type", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
        listDefinitions.AddPropertyDefinition("BlockTypeIndex", "Block Type Index", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
        listDefinitions.AddPropertyDefinition("BlockName", "Block Name", VeltaLiaNodePropertyFlags.InDatabase, "", "", "")
    End Sub
#End Region

#Region "Node Properties"
    Private mvarBlockID As VeltaLiaDxInteger
    ''' <summary>
    ''' Created on first read and never replaced, so the getter never returns Nothing. The property
    ''' is ReadOnly, so callers change the wrapped value rather than the object. BlockTypeIndex,
    ''' BlockType and BlockName below follow the same pattern.
    ''' </summary>
    Public ReadOnly Property BlockID() As VeltaLiaDxInteger
        Get
            If mvarBlockID Is Nothing Then
                mvarBlockID = New VeltaLiaDxInteger
            End If
            Return mvarBlockID
        End Get
    End Property

    Private mvarBlockTypeIndex As VeltaLiaDxInteger
    Public ReadOnly Property BlockTypeIndex() As VeltaLiaDxInteger
        Get
            If mvarBlockTypeIndex Is Nothing Then
                mvarBlockTypeIndex = New VeltaLiaDxInteger
            End If
            Return mvarBlockTypeIndex
        End Get
    End Property

    Private mvarBlockType As VeltaLiaDxString
    Public ReadOnly Property BlockType() As VeltaLiaDxString
        Get
            If mvarBlockType Is Nothing Then
                mvarBlockType = New VeltaLiaDxString
            End If
            Return mvarBlockType
        End Get
    End Property

    Private mvarBlockName As VeltaLiaDxString
    Public ReadOnly Property BlockName() As VeltaLiaDxString
        Get
            If mvarBlockName Is Nothing Then
                mvarBlockName = New VeltaLiaDxString
            End If
            Return mvarBlockName
        End Get
    End Property

    Private mvarBlockFormat As VeltaLiaAsdBlockFormat
    ''' <summary>
    ''' Chooses how ToString names the block. Every constructor assigns it, and the parameterless
    ''' one uses Gcm.
    ''' </summary>
    Public Property BlockFormat() As VeltaLiaAsdBlockFormat
        Get
            Return mvarBlockFormat
        End Get
        Set(ByVal Value As VeltaLiaAsdBlockFormat)
            mvarBlockFormat = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty list, so loops over Attributes work on a new block. The setter can swap
    ''' in another list, which then becomes the one every attribute helper reads and prunes.
    ''' </summary>
    Private mvarAttributes As New VeltaLiaAsdBlockAttributeList
    Public Property Attributes() As VeltaLiaAsdBlockAttributeList
        Get
            Return mvarAttributes
        End Get
        Set(ByVal Value As VeltaLiaAsdBlockAttributeList)
            mvarAttributes = Value
        End Set
    End Property

    Private mvarBlockManager As VeltaLiaAsdBlockManager
    ''' <summary>
    ''' Assigned by the manager constructor, which also copies the manager's BlockFormat. The other
    ''' constructors leave it Nothing.
    ''' </summary>
    Public Property BlockManager() As VeltaLiaAsdBlockManager
        Get
            Return mvarBlockManager
        End Get
        Set(ByVal Value As VeltaLiaAsdBlockManager)
            mvarBlockManager = Value
        End Set
    End Property

    Private mvarQtAsdDevice As VeltaLiaAsdDeviceNode
    Public Property QtAsdDevice() As VeltaLiaAsdDeviceNode
        Get
            Return mvarQtAsdDevice
        End Get
        Set(ByVal Value As VeltaLiaAsdDeviceNode)
            mvarQtAsdDevice = Value
        End Set
    End Property

    Private mvarQtLonDevice As VeltaLiaLonDeviceNode
    Public Property QtLonDevice() As VeltaLiaLonDeviceNode
        Get
            Return mvarQtLonDevice
        End Get
        Set(ByVal Value As VeltaLiaLonDeviceNode)
            mvarQtLonDevice = Value
        End Set
    End Property

#End Region


#Region "Database Methods"
    ''' <summary>
    ''' Loads the base fields first and returns the base's error text if there is one. Otherwise it
    ''' reads the layout position and supersede-page names, and reads the PmGen columns only when
    ''' boolLoadPmGenFields is True. An empty string means success.
    ''' </summary>
    Public Overloads Function LoadFromDataRow(ByVal drBlock As DataRow, ByVal boolLoadPmGenFields As Boolean) As String
        Dim strErrorMessage As String = MyBase.LoadFromDataRow(drBlock)
        If strErrorMessage <> String.Empty Then Return strErrorMessage

        ' Only column and row are read from the row; page number and the left/right connection
        ' counts are not loaded here.
        LayoutColumnNumber = SwDataRow.GetIntegerValue(drBlock, "LayoutColumnNumber", 0, 0)
        LayoutRowNumber = SwDataRow.GetIntegerValue(drBlock, "LayoutRowNumber", 0, 0)

        SupersedePageRootBlockName = SwDataRow.GetStringValue(drBlock, "SupersedePageRootBlockName", "", "")
        SupersedePageRootBlockType = SwDataRow.GetStringValue(drBlock, "SupersedePageRootBlockType", "", "")

        If boolLoadPmGenFields Then
            PmGenWasGenerated = SwDataRow.GetBooleanValue(drBlock, "PmGenWasGenerated")
            PmGenSwid = SwDataRow.GetStringValue(drBlock, "PmGenSwid", "", "")
            PmGenBlockReportNote = SwDataRow.GetStringValue(drBlock, "PmGenBlockReportNote", "", "")
            ' The stored integer is cast straight to AsdBlockReportCode. The 0 defaults in the
            ' call are cast the same way.
            PmGenBlockReportCode = CType(SwDataRow.GetIntegerValue(drBlock, "PmGenBlockReportCode", 0, 0), AsdBlockReportCode)
        End If

        Return String.Empty
    End Function
#End Region

#Region "Graphing Properties"
    Private mvarSupersedePageRootBlockType As String
    Public Overridable Property SupersedePageRootBlockType() As String
        Get
            Return mvarSupersedePageRootBlockType
        End Get
        Set(ByVal Value As String)
            mvarSupersedePageRootBlockType = Value
        End Set
    End Property

    Private mvarSupersedePageRootBlockName As String
    Public Overridable Property SupersedePageRootBlockName() As String
        Get
            Return mvarSupersedePageRootBlockName
        End Get
        Set(ByVal Value As String)
            mvarSupersedePageRootBlockName = Value
        End Set
    End Property

    Private mvarGraphIsGraphed As Boolean
    Public Overridable Property GraphIsGraphed() As Boolean
        Get
            Return mvarGraphIsGraphed
        End Get
        Set(ByVal Value As Boolean)
            mvarGraphIsGraphed = Value
        End Set
    End Property

    Private mvarGraphIsComplete As Boolean
    Public Overridable Property GraphIsComplete() As Boolean
        Get
            Return mvarGraphIsComplete
        End Get
        Set(ByVal Value As Boolean)
            mvarGraphIsComplete = Value
        End Set
    End Property

    ''' <summary>
    ''' Compared by reference in GraphIsPageRootBlock. ClearGraphingFields sets it back to Nothing
    ''' together with the distance.
    ''' </summary>
    Private mvarGraphPageRootBlock As VeltaLiaAsdBlockNode
    Public Overridable Property GraphPageRootBlock() As VeltaLiaAsdBlockNode
        Get
            Return mvarGraphPageRootBlock
        End Get
        Set(ByVal Value As VeltaLiaAsdBlockNode)
            mvarGraphPageRootBlock = Value
        End Set
    End Property

    Private mvarGraphPageRootDistance As Integer
    Public Overridable Property GraphPageRootDistance() As Integer
        Get
            Return mvarGraphPageRootDistance
        End Get
        Set(ByVal Value As Integer)
            mvarGraphPageRootDistance = Value
        End Set
    End Property

    ''' <summary>
    ''' Both link collections start empty. ClearGraphingFields replaces them with new ones rather
    ''' than clearing them.
    ''' </summary>
    Private mvarGraphLinks As New PmGraphLinkCollection
    Public Overridable Property GraphLinks() As PmGraphLinkCollection
        Get
            Return mvarGraphLinks
        End Get
        Set(ByVal Value As PmGraphLinkCollection)
            mvarGraphLinks = Value
        End Set
    End Property

    Private mvarGraphLinksRev As New PmGraphLinkCollection
    Public Overridable Property GraphLinksRev() As PmGraphLinkCollection
        Get
            Return mvarGraphLinksRev
        End Get
        Set(ByVal Value As PmGraphLinkCollection)
            mvarGraphLinksRev = Value
        End Set
    End Property

    Private mvarVisShape As Microsoft.Office.Interop.Visio.Shape
    Public Overridable Property VisShape() As Microsoft.Office.Interop.Visio.Shape
        Get
            Return mvarVisShape
        End Get
        Set(ByVal Value As Microsoft.Office.Interop.Visio.Shape)
            mvarVisShape = Value
            ' Zeroing the cached height makes the next ShapeHeight call read the new shape's cell
            ' instead of returning the previous shape's value.
            mvarShapeHeight = 0
        End Set
    End Property

    Private mvarShapeHeight As Double
    ''' <summary>
    ''' Reads the 'Prop.ShapeHeight' cell once and caches it, with zero meaning "not read yet". With
    ''' no shape it returns 0, and a cell whose value is 0 is read again on every call.
    ''' </summary>
    Public Function ShapeHeight() As Double
        If mvarShapeHeight = 0 AndAlso VisShape IsNot Nothing Then
            mvarShapeHeight = Aldenor.Office.SwVisioShape.GetCellDoubleValue(VisShape, "Prop.ShapeHeight")
        End If
        Return mvarShapeHeight
    End Function

    Private mvarLayoutFlag As Boolean
    Public Overridable Property LayoutFlag() As Boolean
        Get
            Return mvarLayoutFlag
        End Get
        Set(ByVal Value As Boolean)
            mvarLayoutFlag = Value
        End Set
    End Property

    Private mvarLayoutEntry As PmAsdBlockLayoutEntry
    Public Overridable Property LayoutEntry() As PmAsdBlockLayoutEntry
        Get
            Return mvarLayoutEntry
        End Get
        Set(ByVal Value As PmAsdBlockLayoutEntry)
            mvarLayoutEntry = Value
        End Set
    End Property

    Private mvarLayoutConnectsToLeft As Integer
    Public Overridable Property LayoutConnectsToLeft() As Integer
        Get
            Return mvarLayoutConnectsToLeft
        End Get
        Set(ByVal Value As Integer)
            mvarLayoutConnectsToLeft = Value
        End Set
    End Property

    Private mvarLayoutConnectsToRight As Integer
    Public Overridable Property LayoutConnectsToRight() As Integer
        Get
            Return mvarLayoutConnectsToRight
        End Get
        Set(ByVal Value As Integer)
            mvarLayoutConnectsToRight = Value
        End Set
    End Property

    Private mvarLayoutPageNumber As Integer
    Public Overridable Property LayoutPageNumber() As Integer
        Get
            Return mvarLayoutPageNumber
        End Get
        Set(ByVal Value As Integer)
            mvarLayoutPageNumber = Value
        End Set
    End Property

    Private mvarLayoutColumnNumber As Integer
    Public Overridable Property LayoutColumnNumber() As Integer
        Get
            Return mvarLayoutColumnNumber
        End Get
        Set(ByVal Value As Integer)
            mvarLayoutColumnNumber = Value
        End Set
    End Property

    Private mvarLayoutRowNumber As Integer
    Public Overridable Property LayoutRowNumber() As Integer
        Get
            Return mvarLayoutRowNumber
        End Get
        Set(ByVal Value As Integer)
            mvarLayoutRowNumber = Value
        End Set
    End Property
#End Region

#Region "Pm Gen Properties"
    ''' <summary>
    ''' Resets every PmGen property and both cached clean names to their starting values, and gives
    ''' the block a new empty ancillary object list. It then asks each attribute to clear its own
    ''' PmGen state. The public fields further down, such as PmGenSgrp2XmlElements, RoutingBlock,
    ''' Schedule and GlobalValue, are left unchanged.
    ''' </summary>
    Public Sub ClearPmGenFields()
        PmGenWasGenerated = False
        PmGenStation = Nothing
        PmGenStationName = String.Empty
        PmGenSwid = String.Empty
        PmGenBlockReportNote = String.Empty
        PmGenBlockReportCode = AsdBlockReportCode.None
        PmGenXmlElement = Nothing
        PmGenPageRootContainerXmlElement = Nothing
        PmGenNodeHeight = 0
        PmGenDoNotMoveOnLayout = False
        PmGenOmitDeviceLogic = False
        PmGenOmitDevicePage = False
        PmGenDoNotLinkInputs = False
        PmGenLonShadowObject = Nothing
        PmGenAttributeOverridesGenerated = False
        ' Emptying these backing fields makes the getters fall back to BlockName.Value and
        ' BlockTypeAndName().
        mvarPmGenBlockNameCleanAndUnique = String.Empty
        mvarPmGenBlockTypeAndNameCleanAndUnique = String.Empty
        PmGenAncillaryObjects = New PmCompilerAncillaryObjectList


        ' Attribute state is cleared after the block's own state, over whatever list Attributes
        ' holds at that moment.
        For Each attribute As VeltaLiaAsdBlockAttributeNode In Attributes
            attribute.ClearPmGenFields()
        Next
    End Sub

    Private mvarPmGenWasGenerated As Boolean
    Public Property PmGenWasGenerated() As Boolean
        Get
            Return mvarPmGenWasGenerated
        End Get
        Set(ByVal Value As Boolean)
            mvarPmGenWasGenerated = Value
        End Set
    End Property

    Private mvarPmGenStation As VeltaLiaNiagaraDeviceNode = Nothing
    Public Property PmGenStation() As VeltaLiaNiagaraDeviceNode
        Get
            Return mvarPmGenStation
        End Get
        Set(ByVal Value As VeltaLiaNiagaraDeviceNode)
            mvarPmGenStation = Value
        End Set
    End Property

    Private mvarPmGenStationName As String = String.Empty
    ''' <summary>
    ''' Resolves the name in this order: a name set or cached earlier, the station node's
    ''' StationName, then a lookup from PmGenSwid. A result from either of the last two is cached in
    ''' the backing field. With no source it returns empty without caching, so a station or SWID
    ''' supplied later can still provide the name.
    ''' </summary>
    Public Property PmGenStationName() As String
        Get
            ' Once a name is cached, changing PmGenStation or PmGenSwid does not alter it; assign
            ' an empty string to force a new lookup.
            If mvarPmGenStationName <> String.Empty Then Return mvarPmGenStationName
            If mvarPmGenStation IsNot Nothing Then
                mvarPmGenStationName = mvarPmGenStation.StationName.Value
                Return mvarPmGenStationName
            End If
            ' Reading PmGenSwid here may itself derive and cache the SWID from PmGenXmlElement.
            If PmGenSwid <> String.Empty Then
                mvarPmGenStationName = VeltaLiaNiagaraXmlFile.Swid.GetStationName(PmGenSwid)
                Return mvarPmGenStationName
            End If
            Return String.Empty
        End Get
        Set(ByVal Value As String)
            mvarPmGenStationName = Value
        End Set
    End Property

    Private mvarPmGenSwid As String = String.Empty
    ''' <summary>
    ''' Returns the set or cached SWID, or else derives it from PmGenXmlElement through the Niagara
    ''' XML helper and caches it. With neither it returns empty. Assigning PmGenXmlElement after a
    ''' SWID is cached does not refresh it.
    ''' </summary>
    Public Property PmGenSwid() As String
        Get
            If mvarPmGenSwid <> String.Empty Then Return mvarPmGenSwid
            If mvarPmGenXmlElement IsNot Nothing Then
                mvarPmGenSwid = VeltaLiaNiagaraXmlFile.Node.GetSwid(mvarPmGenXmlElement)
                Return mvarPmGenSwid
            End If
            Return String.Empty
        End Get
        Set(ByVal Value As String)
            mvarPmGenSwid = Value
        End Set
    End Property

    Private mvarPmGenXmlElement As XmlElement
    Public Property PmGenXmlElement() As XmlElement
        Get
            Return mvarPmGenXmlElement
        End Get
        Set(ByVal Value As XmlElement)
            mvarPmGenXmlElement = Value
        End Set
    End Property

    Private mvarPmGenPageRootContainerXmlElement As XmlElement
    Public Property PmGenPageRootContainerXmlElement() As XmlElement
        Get
            Return mvarPmGenPageRootContainerXmlElement
        End Get
        Set(ByVal Value As XmlElement)
            mvarPmGenPageRootContainerXmlElement = Value
        End Set
    End Property

    Private mvarPmGenBlockReportNote As String = String.Empty
    Public Property PmGenBlockReportNote() As String
        Get
            Return mvarPmGenBlockReportNote
        End Get
        Set(ByVal Value As String)
            mvarPmGenBlockReportNote = Value
        End Set
    End Property

    Private mvarPmGenBlockException As String = String.Empty

    ''' <summary>
    ''' True for any report code outside the range from Normal (inclusive) up to Error (exclusive),
    ''' so it depends on the numeric order of AsdBlockReportCode. Codes ordered below Normal count
    ''' as exceptions, and so do Error and everything above it.
    ''' </summary>
    Public Function PmGenBlockHasException() As Boolean
        Return Not (PmGenBlockReportCode >= AsdBlockReportCode.Normal AndAlso PmGenBlockReportCode < AsdBlockReportCode.Error)
    End Function

    Private mvarPmGenBlockReportCode As AsdBlockReportCode
    Public Property PmGenBlockReportCode() As AsdBlockReportCode
        Get
            Return mvarPmGenBlockReportCode
        End Get
        Set(ByVal Value As AsdBlockReportCode)
            mvarPmGenBlockReportCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Counts the attributes whose own PmGenAttributeHasException is True, not their notes. An
    ''' empty attribute list gives 0.
    ''' </summary>
    Public Function PmGenAttributeReportNoteCount() As Integer
        Dim intCount As Integer = 0
        For Each attribute As VeltaLiaAsdBlockAttributeNode In Attributes
            If attribute.PmGenAttributeHasException() Then intCount += 1
        Next
        Return intCount
    End Function

    Private mvarPmGenNodeHeight As Integer
    Public Property PmGenNodeHeight() As Integer
        Get
            Return mvarPmGenNodeHeight
        End Get
        Set(ByVal Value As Integer)
            mvarPmGenNodeHeight = Value
        End Set
    End Property

    Private mvarPmGenDoNotMoveOnLayout As Boolean
    Public Property PmGenDoNotMoveOnLayout() As Boolean
        Get
            Return mvarPmGenDoNotMoveOnLayout
        End Get
        Set(ByVal Value As Boolean)
            mvarPmGenDoNotMoveOnLayout = Value
        End Set
    End Property

    Private mvarPmGenOmitDevicePage As Boolean
    Public Property PmGenOmitDevicePage() As Boolean
        Get
            Return mvarPmGenOmitDevicePage
        End Get
        Set(ByVal Value As Boolean)
            mvarPmGenOmitDevicePage = Value
        End Set
    End Property

    Private mvarPmGenOmitDeviceLogic As Boolean
    Public Property PmGenOmitDeviceLogic() As Boolean
        Get
            Return mvarPmGenOmitDeviceLogic
        End Get
        Set(ByVal Value As Boolean)
            mvarPmGenOmitDeviceLogic = Value
        End Set
    End Property

    Private mvarPmGenDoNotLinkInputs As Boolean
    Public Property PmGenDoNotLinkInputs() As Boolean
        Get
            Return mvarPmGenDoNotLinkInputs
        End Get
        Set(ByVal Value As Boolean)
            mvarPmGenDoNotLinkInputs = Value
        End Set
    End Property


    Private mvarPmGenLonShadowObject As XmlElement
    Public Property PmGenLonShadowObject() As XmlElement
        Get
            Return mvarPmGenLonShadowObject
        End Get
        Set(ByVal Value As XmlElement)
            mvarPmGenLonShadowObject = Value
        End Set
    End Property

    Private mvarPmGenInputAttributeOverridesGenerated As Boolean
    Public Property PmGenAttributeOverridesGenerated() As Boolean
        Get
            Return mvarPmGenInputAttributeOverridesGenerated
        End Get
        Set(ByVal Value As Boolean)
            mvarPmGenInputAttributeOverridesGenerated = Value
        End Set
    End Property

    Private mvarPmGenBlockNameCleanAndUnique As String = String.Empty
    ''' <summary>
    ''' A stored name is kept raw and passed through CleanNodeName with 'X_' on every read. When
    ''' nothing is stored, the raw BlockName.Value is returned unchanged.
    ''' </summary>
    Public Property PmGenBlockNameCleanAndUnique() As String
        Get
            If mvarPmGenBlockNameCleanAndUnique <> String.Empty Then Return VeltaLiaNiagaraXmlFile.Node.CleanNodeName(mvarPmGenBlockNameCleanAndUnique, "X_")
            Return BlockName.Value
        End Get
        Set(ByVal Value As String)
            mvarPmGenBlockNameCleanAndUnique = Value
        End Set
    End Property

    Private mvarPmGenBlockTypeAndNameCleanAndUnique As String = String.Empty
    ''' <summary>
    ''' Same scheme as PmGenBlockNameCleanAndUnique, falling back to BlockTypeAndName(), e.g.
    ''' 'AO:FAN1' for type AO and name FAN1.
    ''' </summary>
    Public Property PmGenBlockTypeAndNameCleanAndUnique() As String
        Get
            If mvarPmGenBlockTypeAndNameCleanAndUnique <> String.Empty Then Return VeltaLiaNiagaraXmlFile.Node.CleanNodeName(mvarPmGenBlockTypeAndNameCleanAndUnique, "X_")
            Return BlockTypeAndName()
        End Get
        Set(ByVal Value As String)
            mvarPmGenBlockTypeAndNameCleanAndUnique = Value
        End Set
    End Property


    ''' <summary>
    ''' Public fields with no accessors. Of the fields in this group, only PmGenAncillaryObjects is
    ''' reset by ClearPmGenFields.
    ''' </summary>
    Public PmGenSgrp2XmlElements As New List(Of XmlElement)
    Public RoutingBlock As PmRoutingBlock
    Public OssParameters As VeltaLiaScheduleOssParameters
    Public ReceiveAttribute As VeltaLiaAsdBlockAttributeNode
    Public PmGenRlcmObject As XmlElement
    Public PmGenPollLcmSerialObject As XmlElement
    Public PmGenPollLcmSerialObjectProperty As String = String.Empty
    Public Schedule As VeltaLiaScheduleNode = Nothing
    Public Calendar As VeltaLiaCalendarNode = Nothing
    Public GlobalValue As PmGlobalValue = Nothing
    Public PmGenAncillaryObjects As New PmCompilerAncillaryObjectList
#End Region

    ''' <summary>
    ''' Format Gcm, so ToString gives type and name; BlockManager stays Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        BlockFormat = VeltaLiaAsdBlockFormat.Gcm
    End Sub

    ''' <summary>
    ''' Uses the given format as passed; BlockManager stays Nothing.
    ''' </summary>
    Public Sub New(ByVal intBlockFormat As VeltaLiaAsdBlockFormat)
        MyBase.New()
        BlockFormat = intBlockFormat
    End Sub

    ''' <summary>
    ''' Takes the format from the manager, so passing Nothing throws when its BlockFormat is read.
    ''' </summary>
    Public Sub New(ByVal manager As VeltaLiaAsdBlockManager)
        MyBase.New()
        BlockManager = manager
        BlockFormat = manager.BlockFormat
    End Sub

#Region "Reference Functions"
    ''' <summary>
    ''' Type and name joined by a colon, e.g. 'SIM:ZONE3'. An empty name still leaves the colon, as
    ''' in 'SIM:'.
    ''' </summary>
    Public Function BlockTypeAndName() As String
        Return BlockType.Value & ":" & BlockName.Value
    End Function

    ''' <summary>
    ''' Type and type index joined by a colon, e.g. 'AO:3', using the integer wrapper's ToString for
    ''' the index.
    ''' </summary>
    Public Function BlockTypeAndTypeIndex() As String
        Return BlockType.Value & ":" & BlockTypeIndex.ToString
    End Function

    ''' <summary>
    ''' GcmProps and GcmSgc blocks are named by type and index, e.g. 'AO:3'. Gcm and every other
    ''' format are named by type and name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Select Case BlockFormat
            Case VeltaLiaAsdBlockFormat.Gcm
                Return BlockTypeAndName()
            Case VeltaLiaAsdBlockFormat.GcmProps, VeltaLiaAsdBlockFormat.GcmSgc
                Return BlockTypeAndTypeIndex()
            Case Else
                Return BlockTypeAndName()
        End Select
    End Function

    ''' <summary>
    ''' Tests the type against a list held in a Static array, built on the first call and reused.
    ''' The list equals IsDeviceBlock's list without SIM.
    ''' </summary>
    Public Shared Function IsAsdController(ByVal strBlockType As String) As Boolean
        Static strAsdControllers As String() = New String() {"ZONE2", "PEM1", "FLO2", "MNFLO", "MN", "MZHP1", "MZONE", _
            "MZRT1", "MZSAT", "MZST1", "VVBOX", "LIM"}
        Return StrStringInSet(strBlockType, strAsdControllers, True)
    End Function
    ''' <summary>
    ''' Instance form; tests this block's own BlockType.Value.
    ''' </summary>
    Public Function IsAsdController() As Boolean
        Return IsAsdController(BlockType.Value)
    End Function

    ''' <summary>
    ''' True only when the block type is 'AO' or 'DO'.
    ''' </summary>
    Public Function IsMzPemOutput() As Boolean
        Return BlockType.Value = "AO" OrElse BlockType.Value = "DO"
    End Function

    ''' <summary>
    ''' The same list as IsAsdController plus SIM. Every controller type is therefore a device
    ''' block, and SIM is a device block that is not a controller.
    ''' </summary>
    Public Shared Function IsDeviceBlock(ByVal strBlockType As String) As Boolean
        Static strDeviceBlocks As String() = New String() {"ZONE2", "PEM1", "FLO2", "MNFLO", "MN", "MZHP1", "MZONE", _
             "MZRT1", "MZSAT", "MZST1", "VVBOX", "SIM", "LIM"}
        Return StrStringInSet(strBlockType, strDeviceBlocks, True)
    End Function
    Public Function IsDeviceBlock() As Boolean
        Return IsDeviceBlock(BlockType.Value)
    End Function
#End Region

#Region "Attribute Methods"
    ''' <summary>
    ''' Goes through the list's name indexer. The other helpers treat a Nothing result as "not
    ''' found".
    ''' </summary>
    Public Function FindAttributeByName(ByVal strAttributeName As String) As VeltaLiaAsdBlockAttributeNode
        Return Attributes(strAttributeName)
    End Function

    ''' <summary>
    ''' Returns empty both when the attribute is absent and when its value is empty, so callers
    ''' cannot tell the two apart.
    ''' </summary>
    Public Function GetAttributeValue(ByVal strAttributeName As String) As String
        Dim attrib As VeltaLiaAsdBlockAttributeNode = Attributes(strAttributeName)
        If attrib Is Nothing Then Return String.Empty
        Return attrib.AttributeValue.Value
    End Function

    ''' <summary>
    ''' Keeps the text before the first space (the whole value when there is none), so '4 POINTS'
    ''' parses as 4. It returns the default when the attribute is absent or the text does not parse.
    ''' Callers rely on the -1 default to mean "count unknown".
    ''' </summary>
    Public Function GetAttributeValueInteger(ByVal strAttributeName As String, _
                Optional ByVal intDefaultIfNotFoundOrNumeric As Integer = -1) As Integer
        Dim attrib As VeltaLiaAsdBlockAttributeNode = Attributes(strAttributeName)
        If attrib Is Nothing Then Return intDefaultIfNotFoundOrNumeric
        Dim strValue As String = attrib.AttributeValue.Value
        strValue = StrLeftBeforeString(strValue, " ", strValue)
        Return SwInteger.Parse(strValue, intDefaultIfNotFoundOrNumeric, "")
    End Function

    ''' <summary>
    ''' Does nothing when the attribute is absent, so a report for a pruned or unknown attribute is
    ''' dropped without notice.
    ''' </summary>
    Public Sub SetAttributePmGenReportCodeAndNote(ByVal strAttributeName As String, ByVal intPmGenReportCode As AsdAttributeReportCode, ByVal strPmGenReportNote As String)
        Dim attribute As VeltaLiaAsdBlockAttributeNode = Attributes(strAttributeName)
        If attribute Is Nothing Then Return
        attribute.PmGenAttributeReportCode = intPmGenReportCode
        attribute.PmGenAttributeReportNote = strPmGenReportNote
    End Sub
#End Region

#Region "Input / Output Attributes"
    ''' <summary>
    ''' Builds a new list on each call from attributes whose AttributeType is exactly 'I'.
    ''' Attributes of any other type appear neither here nor in OutputAttributes. Adding to or
    ''' removing from the result leaves Attributes as it was.
    ''' </summary>
    Public Function InputAttributes() As VeltaLiaAsdBlockAttributeList
        Dim list As New VeltaLiaAsdBlockAttributeList
        For Each attribute As VeltaLiaAsdBlockAttributeNode In Attributes
            If attribute.AttributeType.Value = "I" Then
                list.Add(attribute)
            End If
        Next
        Return list
    End Function

    ''' <summary>
    ''' Same as InputAttributes, for AttributeType 'O'.
    ''' </summary>
    Public Function OutputAttributes() As VeltaLiaAsdBlockAttributeList
        Dim list As New VeltaLiaAsdBlockAttributeList
        For Each attribute As VeltaLiaAsdBlockAttributeNode In Attributes
            If attribute.AttributeType.Value = "O" Then
                list.Add(attribute)
            End If
        Next
        Return list
    End Function
#End Region

#Region "Remove unused attributes"
    ''' <summary>
    ''' Prunes attributes that the block's own count attributes rule out, for SIM, ZONE2 and SEQ
    ''' only; every other block type keeps all its attributes. The prefix and count pairs here match
    ''' those MissingAttributeMessage uses to explain the absences, so the two must change together.
    ''' </summary>
    Public Sub RemoveInapplicableAttributes()
        Select Case BlockType.Value
            Case "SIM"
                RemoveInapplicableAttributesIndexOutOfRange("AIN", "NUMAI")
                RemoveInapplicableAttributesIndexOutOfRange("DIN", "NUMDI")
                ' SIM counts its value attributes with NUMAO and NUMDO, and UDV shares NUMDO with
                ' DV.
                RemoveInapplicableAttributesIndexOutOfRange("AV", "NUMAO")
                RemoveInapplicableAttributesIndexOutOfRange("DV", "NUMDO")
                RemoveInapplicableAttributesIndexOutOfRange("UDV", "NUMDO")
            Case "ZONE2"
                ' Remove input and output attributes with index beyond count
                RemoveInapplicableAttributesIndexOutOfRange("AIN", "NUMAI")
                RemoveInapplicableAttributesIndexOutOfRange("DIN", "NUMDI")
                RemoveInapplicableAttributesIndexOutOfRange("AV", "NUMAV")
                RemoveInapplicableAttributesIndexOutOfRange("DV", "NUMDV")

                ' Remove output attributes for unused UI types
                RemoveInapplicableAttributesUnusedUiTypes("TYUI", "UIAV", "UIDV", 8)
            Case "SEQ"
                RemoveInapplicableAttributesIndexOutOfRange("ON", "NSTGS")
                RemoveInapplicableAttributesIndexOutOfRange("OFF", "NSTGS")
                RemoveInapplicableAttributesIndexOutOfRange("DV", "NSTGS")
        End Select
    End Sub

    ''' <summary>
    ''' Skips pruning when the count attribute is missing or does not parse (-1), so nothing is
    ''' removed on incomplete data.
    ''' </summary>
    Private Sub RemoveInapplicableAttributesIndexOutOfRange(ByVal strAttributePrefix As String, ByVal strAttributeCountAttributeName As String)
        Dim intAttributeCount As Integer = GetAttributeValueInteger(strAttributeCountAttributeName)
        If intAttributeCount = -1 Then Return

        RemoveInapplicableAttributesIndexOutOfRange(strAttributePrefix, intAttributeCount)
    End Sub

    ''' <summary>
    ''' Walks the list from the last index down to 1, so removing an attribute does not shift
    ''' positions still to be visited. Val reads leading digits after the prefix. With prefix 'AIN'
    ''' and count 3, 'AIN5' gives 5 and is removed, 'AIN2' is kept, and 'AINX' gives 0 and is kept.
    ''' </summary>
    Private Sub RemoveInapplicableAttributesIndexOutOfRange(ByVal strAttributePrefix As String, ByVal intNumAttributes As Integer)
        Dim attrib As VeltaLiaAsdBlockAttributeNode
        Dim intAttributeNo As Integer
        Dim intIndex As Integer

        For intIndex = Attributes.Count To 1 Step -1
            attrib = Attributes(intIndex)
            ' Matching is plain StartsWith, so prefix 'DV' tests 'DV4' but not 'UDV4'.
            If attrib IsNot Nothing AndAlso attrib.AttributeName.Value.StartsWith(strAttributePrefix) Then
                intAttributeNo = CInt(Val(Mid(attrib.AttributeName.Value, strAttributePrefix.Length + 1)))
                ' Excluding 0 means names without a numeric suffix are never removed. A count of 0
                ' removes every numbered attribute with this prefix.
                If intAttributeNo <> 0 AndAlso intAttributeNo > intNumAttributes Then
                    Attributes.Remove(attrib)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' For slots 1 to intUiCount it reads the type attribute, e.g. TYUI3, and removes the opposite
    ''' value attribute: 'ANALOG' drops UIDV3 and 'DIGITAL' drops UIAV3. A missing type attribute or
    ''' any other value keeps both. The loop counts slot numbers and looks attributes up by name, so
    ''' removals do not disturb it.
    ''' </summary>
    Private Sub RemoveInapplicableAttributesUnusedUiTypes(ByVal strUiTypeAttributePrefix As String, ByVal strUiAnalogAttributePrefix As String, ByVal strUiDigitalAttributePrefix As String, ByVal intUiCount As Integer)
        Dim intIndex As Integer
        Dim attrib As VeltaLiaAsdBlockAttributeNode
        Dim attribToRemove As VeltaLiaAsdBlockAttributeNode
        Dim strTypeValue As String

        For intIndex = 1 To intUiCount
            ' Look for the UI type
            attrib = Attributes(strUiTypeAttributePrefix & intIndex.ToString)
            If attrib Is Nothing Then Continue For

            strTypeValue = attrib.AttributeValue.Value

            ' Remove the cooresponding DIGITAL UI if the TYPE is ANALOG
            ' Remove the cooresponding ANALOG UI if the TYPE is DIGITAL
            If strTypeValue = "ANALOG" Then
                attribToRemove = Attributes(strUiDigitalAttributePrefix & intIndex.ToString)
                If attribToRemove IsNot Nothing Then Attributes.Remove(attribToRemove)
            ElseIf strTypeValue = "DIGITAL" Then
                attribToRemove = Attributes(strUiAnalogAttributePrefix & intIndex.ToString)
                If attribToRemove IsNot Nothing Then Attributes.Remove(attribToRemove)
            End If
        Next
    End Sub
#End Region

#Region "Missing Point Messages"
    ''' <summary>
    ''' Returns text explaining why an attribute the caller expected is absent from this block, or
    ''' empty when no known reason applies. DETIM is answered first for every block type. Otherwise
    ''' the block type picks the checks, and each check returns empty unless it recognises the name.
    ''' </summary>
    Public Function MissingAttributeMessage(ByVal strAttributeName As String) As String
        Dim strMessage As String = String.Empty
        Dim strAttributeValue As String
        Dim strDataTypeValue As String

        If strAttributeName = "DETIM" Then Return "The DETIM output is not supported in Niagara"

        Select Case BlockType.Value
            Case "FLO2"
                Select Case strAttributeName
                    ' For FLO2, only REMSP has a reason, and only while RSPEN reads 'DISABLED'.
                    ' Any other RSPEN value falls through to the empty result.
                    Case "REMSP"
                        strAttributeValue = Attributes.GetAttributeValue("RSPEN", "")
                        Select Case strAttributeValue
                            Case "DISABLED"
                                Return "RSPEN = 'DISABLED' so REMSP does not exist on this device."
                        End Select
                End Select
            Case "LIM"
                ' Each check returns empty unless the name has its prefix and a number above the
                ' count, so the first non-empty message wins. On a LIM block with NUMRO = 2, 'RO3'
                ' gives the block's type and name followed by ' has NUMRO = 2'.
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "AIN", "NUMAI")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "DIN", "NUMDI")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "AV", "NUMAV")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "DV", "NUMDV")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "RO", "NUMRO")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "OV", "NUMOV")
                If strMessage <> String.Empty Then Exit Select
            ' MN has no RO or OV checks and, like SIM, pairs AV and DV with NUMAO and NUMDO.
            Case "MN"
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "AIN", "NUMAI")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "DIN", "NUMDI")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "AV", "NUMAO")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "DV", "NUMDO")
                If strMessage <> String.Empty Then Exit Select
            Case "RLCM"
                ' RLCM explains a missing DV when DATYP is 'ANALOG VALUE' and a missing AV when it
                ' is 'DIGITAL VALUE'. Other DATYP values or attribute names give empty.
                strDataTypeValue = GetAttributeValue("DATYP")
                If strDataTypeValue = "ANALOG VALUE" Then
                    Select Case strAttributeName
                        Case "DV"
                            Return BlockTypeAndName() & " has DATYP = ANALOG VALUE"
                    End Select
                ElseIf strDataTypeValue = "DIGITAL VALUE" Then
                    Select Case strAttributeName
                        Case "AV"
                            Return BlockTypeAndName() & " has DATYP = DIGITAL VALUE"
                    End Select
                End If
            Case "SEQ"
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "DV", "NSTGS")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "ON", "NSTGS")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "OFF", "NSTGS")
                If strMessage <> String.Empty Then Exit Select
            Case "SIM"
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "AIN", "NUMAI")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "DIN", "NUMDI")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "AV", "NUMAO")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "DV", "NUMDO")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "UDV", "NUMDO")
                If strMessage <> String.Empty Then Exit Select
            Case "SLECT"
                ' Works like the RLCM case but matches the plural values 'ANALOG VALUES' and
                ' 'DIGITAL VALUES'.
                strDataTypeValue = GetAttributeValue("DATYP")
                If strDataTypeValue = "ANALOG VALUES" Then
                    Select Case strAttributeName
                        Case "DV"
                            Return BlockTypeAndName() & " has DATYP = ANALOG VALUES"
                    End Select
                ElseIf strDataTypeValue = "DIGITAL VALUES" Then
                    Select Case strAttributeName
                        Case "AV"
                            Return BlockTypeAndName() & " has DATYP = DIGITAL VALUES"
                    End Select
                End If
            Case "ZONE2"
                ' Uses the same prefix and count pairs that RemoveInapplicableAttributes prunes
                ' for ZONE2, then applies the UI type rule.
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "AIN", "NUMAI")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "DIN", "NUMDI")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "AV", "NUMAV")
                If strMessage <> String.Empty Then Exit Select
                strMessage = MissingAttributeMessageIndexOutOfRange(strAttributeName, "DV", "NUMDV")
                If strMessage <> String.Empty Then Exit Select

                ' Check TYUI on analog output - the cooresponding DIGITAL must be HVAC SYSTEM NUMBER (12)
                strMessage = MissingAttributeMessageBadUiType(strAttributeName, "TYUI", "UIAV", "UIDV")
                If strMessage <> String.Empty Then Exit Select

        End Select

        Return strMessage
    End Function

    ''' <summary>
    ''' Returns empty unless the name begins with the prefix, the rest parses to a positive number
    ''' and the count attribute can be read. Only then does it compare. With prefix 'DIN' and NUMDI
    ''' = 4, 'DIN6' gives '&lt;type:name&gt; has NUMDI = 4', while 'DIN4' or 'DINX' gives empty.
    ''' </summary>
    Private Function MissingAttributeMessageIndexOutOfRange(ByVal strAttributeName As String, ByVal strAttributePrefix As String, ByVal strAttributeCountAttributeName As String) As String
        Dim intAttributeNo As Integer
        Dim intAttributeCount As Integer

        ' Return "" if this attribute is not one of those being index-tested
        If Not strAttributeName.StartsWith(strAttributePrefix) Then Return String.Empty

        ' Return "" if the attribute No is not > 0
        intAttributeNo = SwInteger.Parse(StrRightAfterString(strAttributeName, strAttributePrefix), 0, "")
        If intAttributeNo <= 0 Then Return String.Empty

        ' Return "" if we cannot determine the number of attributes
        intAttributeCount = GetAttributeValueInteger(strAttributeCountAttributeName, -1)
        If intAttributeCount = -1 Then Return String.Empty

        ' Return an error message if the attribute No > the count
        If intAttributeNo > intAttributeCount Then
            Return BlockTypeAndName() & " has " & strAttributeCountAttributeName & " = " & intAttributeCount.ToString
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Matches the UI pruning: a missing UIAVn is explained when TYUIn is 'DIGITAL', and a missing
    ''' UIDVn when TYUIn is 'ANALOG'. Other prefixes, non-positive numbers or other type values give
    ''' empty. 'UIAV3' with TYUI3 = DIGITAL gives the block's type and name plus ' has TYUI3 =
    ''' DIGITAL'.
    ''' </summary>
    Private Function MissingAttributeMessageBadUiType(ByVal strAttributeName As String, ByVal strUiTypeAttributePrefix As String, ByVal strUiAnalogAttributePrefix As String, ByVal strUiDigitalAttributePrefix As String) As String
        Dim intAttributeNo As Integer
        Dim strType As String
        Dim intAttributeNoDigital As Integer
        Dim strTypeDigital As String

        ' If this is a UI type, check that it is DIGITAL or ANALOG
        If strAttributeName.StartsWith(strUiAnalogAttributePrefix) Then
            intAttributeNo = SwInteger.Parse(StrRightAfterString(strAttributeName, strUiAnalogAttributePrefix), 0, "")
            If intAttributeNo <= 0 Then Return String.Empty

            strType = GetAttributeValue(strUiTypeAttributePrefix & intAttributeNo.ToString)
            If strType = "DIGITAL" Then
                Return BlockTypeAndName() & " has " & strUiTypeAttributePrefix & intAttributeNo.ToString & " = " & strType
            End If


        ElseIf strAttributeName.StartsWith(strUiDigitalAttributePrefix) Then
            intAttributeNoDigital = SwInteger.Parse(StrRightAfterString(strAttributeName, strUiDigitalAttributePrefix), 0, "")
            If intAttributeNoDigital <= 0 Then Return String.Empty

            strTypeDigital = GetAttributeValue(strUiTypeAttributePrefix & intAttributeNoDigital.ToString)
            If strTypeDigital = "ANALOG" Then
                Return BlockTypeAndName() & " has " & strUiTypeAttributePrefix & intAttributeNoDigital.ToString & " = " & strTypeDigital
            End If

        End If

        Return String.Empty
    End Function
#End Region

#Region "Methods Added For Tree Layout"


    ''' <summary>
    ''' Resets only the graph traversal state and replaces both link collections with new empty
    ''' ones. The layout fields and the cached shape height keep their values.
    ''' </summary>
    Public Sub ClearGraphingFields()
        GraphIsGraphed = False
        GraphIsComplete = False
        GraphLinks = New PmGraphLinkCollection
        GraphLinksRev = New PmGraphLinkCollection

        GraphPageRootBlock = Nothing
        GraphPageRootDistance = 0
    End Sub

    ''' <summary>
    ''' Compares references, so this is true only when this very block is recorded as its own page
    ''' root. It is false while no root is set.
    ''' </summary>
    Public Function GraphIsPageRootBlock() As Boolean
        Return GraphPageRootBlock Is Me

    End Function
#End Region

#Region "Engineering Units"
    ''' <summary>
    ''' Returns the trimmed UNITS value. When UNITS is absent or blank it uses GetDefaultUnitsValue,
    ''' and since only APT blocks have a default, other types then return empty.
    ''' </summary>
    Public Function GetUnitsValue() As String
        Dim attribUnits As VeltaLiaAsdBlockAttributeNode = Attributes("UNITS")
        Dim strUnits As String = String.Empty

        If attribUnits IsNot Nothing Then
            strUnits = attribUnits.AttributeValue.Value.Trim
        End If

        ' Use the default unit if the ASD unit is not there
        If strUnits = String.Empty Then
            strUnits = GetDefaultUnitsValue()
        End If

        Return strUnits
    End Function

    Public Function GetDefaultUnitsValue() As String
        Select Case BlockType.Value
            Case "APT"
                Return "DEG F .1"
            Case Else
                Return String.Empty
        End Select
    End Function
#End Region

#Region "Methods Added For Niagara"
    ''' <summary>
    ''' Both Niagara names go through the PmGen properties, so they are cleaned only when a clean
    ''' unique name has been stored. Otherwise they are the raw name or type:name.
    ''' </summary>
    Public Function BlockNameForNiagara() As String
        Return PmGenBlockNameCleanAndUnique
    End Function

    Public Function BlockTypeAndNameForNiagara() As String
        Return PmGenBlockTypeAndNameCleanAndUnique
    End Function

    ''' <summary>
    ''' Joins DATA1 to DATA4 with nothing between them. A type that begins a later DATA value would
    ''' then run into the previous entry, so a comma is inserted before it. DATA1 'AI=1,2' and DATA2
    ''' 'DO=5' join to 'AI=1,2DO=5', where DO is found at position 7 after '2', giving
    ''' 'AI=1,2,DO=5'.
    ''' </summary>
    Private Function SimDataString() As String
        Dim strDataString As String

        ' Append data together
        Dim strDataLines As New StringBuilder
        strDataLines.Append(Attributes.GetAttributeValue("DATA1", ""))
        strDataLines.Append(Attributes.GetAttributeValue("DATA2", ""))
        strDataLines.Append(Attributes.GetAttributeValue("DATA3", ""))
        strDataLines.Append(Attributes.GetAttributeValue("DATA4", ""))
        strDataString = strDataLines.ToString

        ' Place a comma before each new type specification
        Dim intLoc As Integer
        For Each strType As String In New String() {"AO", "DO", "AI", "DI"}
            intLoc = InStr(strDataString, strType)
            If intLoc <= 0 Then Continue For
            If intLoc = 1 Then Continue For
            ' InStr is 1-based, so Mid at intLoc - 1 reads the preceding character, and Insert at
            ' the zero-based index intLoc - 1 puts the comma just before the code. Only the first
            ' occurrence of each code is examined.
            If Mid(strDataString, intLoc - 1, 1) <> "," Then strDataString = strDataString.Insert(intLoc - 1, ",")
        Next

        ' Return the data strings
        Return strDataString
    End Function

    ''' <summary>
    ''' One entry of the SIM data string: the attribute it maps to, the NV index, an optional
    ''' element and an optional SNVT type index. For the last two, 0 means not given.
    ''' </summary>
    Private Class SimDataStringField
        Public AttributeName As String = String.Empty
        Public NvIndex As Integer
        Public NvElement As Integer
        Public SnvtTypeIndex As Integer = 0

        ''' <summary>
        ''' Strips the N, C and TOD suffixes, then splits off the text after '#' as the SNVT type
        ''' index and the text after '.' as the element. '3.2#7' gives NvIndex 3, NvElement 2 and
        ''' SnvtTypeIndex 7, while '5' gives NvIndex 5 and leaves the other two at 0. Parts that do
        ''' not parse become 0.
        ''' </summary>
        Sub New(ByVal strDataStringField As String)
            ' Convert from N#,#, to N#.#
            Dim intLoc As Integer
            Dim strPointType As String = String.Empty

            ' Remove suffix from data type
            strDataStringField = StrEnsureNoSuffix(strDataStringField, "N")
            strDataStringField = StrEnsureNoSuffix(strDataStringField, "C")
            strDataStringField = StrEnsureNoSuffix(strDataStringField, "TOD")

            ' Look for SnvtTypeIndex
            intLoc = InStr(strDataStringField, "#")
            If intLoc = 0 Then
                strPointType = strDataStringField
            Else
                strPointType = StrLeft(strDataStringField, intLoc - 1)
                SnvtTypeIndex = SwInteger.Parse(Mid(strDataStringField, intLoc + 1), 0, "")
            End If


            intLoc = InStr(strPointType, ".")
            If intLoc = 0 Then
                NvIndex = SwInteger.Parse(strPointType, 0, "")
            Else
                NvIndex = SwInteger.Parse(StrLeft(strPointType, intLoc - 1), 0, "")
                NvElement = SwInteger.Parse(Mid(strPointType, intLoc + 1), 0, "")

            End If
        End Sub

        ''' <summary>
        ''' Element 0 counts as no element, giving '3' rather than '3.2'.
        ''' </summary>
        Public Function IndexAndElement() As String
            If NvElement = 0 Then
                Return NvIndex.ToString
            Else
                Return NvIndex & "." & NvElement
            End If
        End Function
    End Class

    Private Class SimDataStringFieldList
        Inherits List(Of SimDataStringField)
    End Class

    ''' <summary>
    ''' Splits the data string on commas. A field with '=' starts a section: AI, DI, AO and DO map
    ''' to the prefixes AIN, DIN, AV and DV, numbering restarts at 1, and the text after '=' is the
    ''' first entry. Each entry becomes a field named prefix plus running number. 'AI=3,4,DO=7'
    ''' gives AIN1 (NV 3), AIN2 (NV 4) and DV1 (NV 7).
    ''' </summary>
    Private Function SimParseDataString() As SimDataStringFieldList
        Dim list As New SimDataStringFieldList
        Dim strType As String = String.Empty
        Dim intNvNo As Integer = 0
        Dim intLoc As Integer
        Dim strTypeEntry As String

        ' Get the data string
        Dim strDataString As String = SimDataString()

        ' Process all data
        For Each strDataField As String In strDataString.Split(","c)

            ' Is this a type specification
            intLoc = InStr(strDataField, "=")
            If intLoc <> 0 Then
                strTypeEntry = StrLeft(strDataField, intLoc - 1)
                ' The type code is upper-cased, so 'ai=' starts a section just as 'AI=' does.
                Select Case strTypeEntry.ToUpper
                    Case "AI"
                        strType = "AIN"
                        intNvNo = 1

                    Case "DI"
                        strType = "DIN"
                        intNvNo = 1

                    Case "AO"
                        strType = "AV"
                        intNvNo = 1

                    Case "DO"
                        strType = "DV"
                        intNvNo = 1

                    ' An unknown type code clears the prefix, so its entries are skipped until the
                    ' next known section. Entries before the first section are skipped as well.
                    Case Else
                        strType = String.Empty
                End Select
                strDataField = Mid(strDataField, intLoc + 1)
            End If

            ' Process the data type
            If strType <> String.Empty Then
                Dim field As New SimDataStringField(strDataField)
                field.AttributeName = strType & intNvNo.ToString
                list.Add(field)
                intNvNo += 1
            End If
        Next

        Return list
    End Function

    ''' <summary>
    ''' Binds each parsed SIM entry to a LON network variable in the given profile. An entry needs
    ''' the attribute it names, a profile NV with its index, and a matching SNVT type index when the
    ''' entry gives one. Any failure adds a warning and skips the entry. Matches are stored on the
    ''' attribute, and one information message gives the total when at least one was found.
    ''' </summary>
    Public Function SimFindLonNvs(ByVal profile As VeltaLiaLonProfile) As SwMessageCollection
        Dim colMessages As New SwMessageCollection
        Dim list As SimDataStringFieldList
        Dim intNvNo As Integer = 0
        Dim attrib As VeltaLiaAsdBlockAttributeNode
        Dim lonNv As VeltaLiaLonNv

        ' Get each entry in the data string
        list = SimParseDataString()

        intNvNo = 0
        For Each field As SimDataStringField In list

            attrib = Attributes(field.AttributeName)
            If attrib Is Nothing Then
                colMessages.AddMessage(field.AttributeName & " not found on SIM block", SwMessageType.Warning, 0, 0)
                Continue For
            End If

            lonNv = profile.ProfileNvs.FindByNvIndex(field.NvIndex)
            If lonNv Is Nothing Then
                colMessages.AddMessage(field.AttributeName & ": Nv Index " & field.NvIndex & " not found in profile '" & profile.ProfileName & "'", SwMessageType.Warning, 0, 0)
                Continue For
            End If

            ' Compare the SNVT Type Index if it was specified
            If field.SnvtTypeIndex <> 0 AndAlso (field.SnvtTypeIndex <> lonNv.SnvtTypeIndex) Then
                colMessages.AddMessage(field.AttributeName & ": The SNVT Type Index specified in the Data String (" & field.SnvtTypeIndex & ") does not match the one specified by the profile (" & lonNv.SnvtTypeIndex.ToString & ").", SwMessageType.Warning, 0, 0)

                Continue For
            End If


            ' The profile found a lonNv given the specified Nv Index. Store it on the Asd Block Attribute
            attrib.LonNv = lonNv
            ' All four NV values are set before FillDataRow is called. The display text comes from
            ' the NV itself, given the element number.
            attrib.LonNvIndex.Value = field.NvIndex
            attrib.LonNvElement.Value = field.NvElement
            attrib.LonNvDisplayText.Value = lonNv.ToString(field.NvElement)
            attrib.FillDataRow(Nothing)


            ' Counts only entries that were bound, so the final message reports bound attributes
            ' rather than parsed entries.
            intNvNo += 1
        Next

        ' Return the Nvs found
        If intNvNo > 0 Then colMessages.AddMessage("Found " & StrPlural("network variable", intNvNo, "s"), SwMessageType.Information, 0, 0)


        Return colMessages
    End Function

    ''' <summary>
    ''' Decides by the first letter of DATYP, in either case: 'ANALOG VALUE' gives Analog, 'DIGITAL
    ''' VALUE' gives Digital, and an empty or any other value gives Unknown.
    ''' </summary>
    Public Function RlcmPollDataType() As VeltaLiaEngineeringPointDataType
        Dim strDataType As String = GetAttributeValue("DATYP")

        Select Case StrLeft(strDataType, 1).ToUpper
            Case "A"
                Return VeltaLiaEngineeringPointDataType.Analog
            Case "D"
                Return VeltaLiaEngineeringPointDataType.Digital
            Case Else
                Return VeltaLiaEngineeringPointDataType.Unknown
        End Select

    End Function

    ''' <summary>
    ''' Parses NOADD, in the form network:GCM:LCM, into the three ByRef numbers and returns error
    ''' text, or empty on success. It needs exactly three colon-separated parts. 'NET2:GCM5:LCM3'
    ''' gives 2, 5 and 3, and 'N1:G4:LOCAL' gives 1, 4 and 0. When an error is returned, numbers
    ''' parsed before it have already been written.
    ''' </summary>
    Public Function PollNodeAddressParse(ByRef intNetworkNumber As Integer, ByRef intGcmNumber As Integer, ByRef intLcmNumber As Integer) As String
        Dim strPollNodeAddress As String = GetAttributeValue("NOADD")

        Dim strParts As String() = strPollNodeAddress.Split(":"c)
        If strParts.Length <> 3 Then Return "Invalid Node Address Format"

        ' Longer prefixes are tested first because 'N' also matches 'NET' and 'NW'. Digits that do
        ' not parse become 0 rather than an error.
        If strParts(0).StartsWith("NET") Then
            intNetworkNumber = SwInteger.Parse(StrRightAfterString(strParts(0), "NET"), 0, "")
        ElseIf strParts(0).StartsWith("NW") Then
            intNetworkNumber = SwInteger.Parse(StrRightAfterString(strParts(0), "NW"), 0, "")
        ElseIf strParts(0).StartsWith("N") Then
            intNetworkNumber = SwInteger.Parse(StrRightAfterString(strParts(0), "N"), 0, "")
        Else
            Return "Invalid Network Number"

        End If


        ' 'GCM' is tested before 'G' for the same reason.
        If strParts(1).StartsWith("GCM") Then
            intGcmNumber = SwInteger.Parse(StrRightAfterString(strParts(1), "GCM"), 0, "")
        ElseIf strParts(1).StartsWith("G") Then
            intGcmNumber = SwInteger.Parse(StrRightAfterString(strParts(1), "G"), 0, "")
        Else
            Return "Invalid GCM Number"
        End If

        ' LOCAL maps to LCM number 0. Both LOCAL and 'LCM' start with 'L', so each is tested
        ' before the bare 'L'.
        If strParts(2).StartsWith("LOCAL") Then
            intLcmNumber = 0
        ElseIf strParts(2).StartsWith("LCM") Then
            intLcmNumber = SwInteger.Parse(StrRightAfterString(strParts(2), "LCM"), 0, "")
        ElseIf strParts(2).StartsWith("L") Then
            intLcmNumber = SwInteger.Parse(StrRightAfterString(strParts(2), "L"), 0, "")
        Else
            Return "Invalid LCM Number"
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' Returns 0 when NOADD does not parse, which a caller cannot tell apart from a parsed GCM
    ''' number of 0.
    ''' </summary>
    Public Function PollNodeAddressGcmNumber() As Integer
        Dim intNetworkNumber As Integer
        Dim intGcmNumber As Integer
        Dim intLcmNumber As Integer

        Dim strError As String = PollNodeAddressParse(intNetworkNumber, intGcmNumber, intLcmNumber)
        If strError <> String.Empty Then Return 0
        Return intGcmNumber
    End Function
    ''' <summary>
    ''' Returns 0 on a parse error, the same value LOCAL or 'LCM0' gives, so a caller cannot
    ''' distinguish the cases.
    ''' </summary>
    Public Function PollNodeAddressLcmNumber() As Integer
        Dim intNetworkNumber As Integer
        Dim intGcmNumber As Integer
        Dim intLcmNumber As Integer

        Dim strError As String = PollNodeAddressParse(intNetworkNumber, intGcmNumber, intLcmNumber)
        If strError <> String.Empty Then Return 0
        Return intLcmNumber
    End Function

#End Region

End Class
End Namespace
