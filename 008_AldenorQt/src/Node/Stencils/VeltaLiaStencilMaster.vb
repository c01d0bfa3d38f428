' Describes one stencil master read from an XML element, and creates graph nodes from it. The
' constructor fills the fields from the master element and its MasterInfo child, and keeps that
' child as the default property XML. Constructor resolves a node type by reflection from
' BaseNameSpace and ClassName. CreateInstance invokes it with a project, names the new node, links
' it back to this master and applies the stored defaults. IsValidParentBus and ContainsPartNumber
' answer only for Device masters. SampleInstance builds one node with no project on first use.
Imports Aldenor.Collections
Imports System.Reflection
Imports Aldenor.Xml.SwXml
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Buses
Imports System.Xml

Namespace Node.Stencils

Public Class VeltaLiaStencilMaster

   ''' <summary>
   ''' Set only when MasterInfo is missing. The other fields then keep their defaults, and
   ''' XmlDefaultProperties stays Nothing.
   ''' </summary>
   Private mvarErrorMessage As String


   ' Primary key
   Private mvarStencilMasterName As String = ""


   ' Stencil information
   Private mvarClassName As String = ""
   Private mvarBaseNameSpace As String = "Aldenor.Qt"
   ''' <summary>
   ''' Stays Unknown unless MasterInfo supplies NodeType. Only Device reads bus info and answers bus
   ''' or part-number queries.
   ''' </summary>
   Private mvarGraphNodeType As VeltaLiaGraphNodeType = VeltaLiaGraphNodeType.Unknown

   ' Appearance
   Private mvarDisplayName As String
   Private mvarImageName As String


   ' Toolbox Appearance
   Private mvarShowInToolbox As Boolean
   Private mvarToolboxCategory As String

   ' Is Group?
   Private mvarIsGroup As Boolean


   ' Members of a group master
   Private mvarGroupMasterNames As New List(Of String)

   ' Device info
   Private mvarParentBusTypes As New List(Of VeltaLiaBusType)
   ''' <summary>
   ''' Holds the raw inner text of each ChildBuses/Bus element, unparsed.
   ''' </summary>
   Private mvarChildBusDescriptors As New List(Of String)


   ' Classes
   Private mvarConstructor As ConstructorInfo

   ' Default XML for initialization

   Private mvarXmlDefaultProperties As XmlElement


   ' Sample interface for stencil information
   Private mvarSampleInstance As VeltaLiaGraphNode


   ''' <summary>
   ''' Orders masters by StencilMasterName using String.Compare, which is case-sensitive and
   ''' culture-aware; a Nothing name sorts first.
   ''' </summary>
   Public Class StencilMasterNameComparer
      Implements IComparer(Of VeltaLiaStencilMaster)

      Public Function Compare(ByVal x As VeltaLiaStencilMaster, _
                              ByVal y As VeltaLiaStencilMaster) As Integer _
                              Implements IComparer(Of VeltaLiaStencilMaster).Compare
         Return String.Compare(x.StencilMasterName, y.StencilMasterName)
      End Function
   End Class



   Public Sub New(ByVal xmlStencilMaster As XmlElement)
      ' Read before the MasterInfo check, so a master that fails to load still has a name for the
      ' list's dictionary and duplicate check.
      StencilMasterName = GetAttributeString(xmlStencilMaster, "Name", "")

      Dim xmlTypeInfo As XmlElement = xmlStencilMaster.SelectSingleNode("MasterInfo")

      If xmlTypeInfo Is Nothing Then
         ErrorMessage = "Unable to find <MasterInfo> element"
      Else

         ' ClassName and BaseNameSpace are joined to form the type name that Constructor resolves,
         ' e.g. "Aldenor.Qt" and "VeltaLiaNode" give "Aldenor.Qt.VeltaLiaNode".
         ClassName = GetAttributeString(xmlTypeInfo, "ClassName", "VeltaLiaNode")
         ' Passing the current value as the default keeps "Aldenor.Qt" when the attribute is
         ' absent.
         BaseNameSpace = GetAttributeString(xmlTypeInfo, "BaseNameSpace", BaseNameSpace)
         GraphNodeType = GetAttributeEnum(xmlTypeInfo, "NodeType", VeltaLiaGraphNodeType.Unknown)

         ' Toolbox Appearance
         ToolboxCategory = GetChildNodeText(xmlStencilMaster, "Category", "Other")
         ImageName = GetAttributeString(xmlTypeInfo, "ImageName", "Generic")
         ShowInToolbox = GetAttributeBoolean(xmlTypeInfo, "ShowInToolbox", True)
         ' Fallback name is the text after the last dot; "Bus.Serial.Port" gives "Port". With no
         ' dot, LastIndexOf returns -1, the start becomes 0, and the whole name is kept.
         DisplayName = StencilMasterName.Substring(StencilMasterName.LastIndexOf(".") + 1)
         ' Each later source overrides the one before: the name-derived default, then a
         ' DisplayName attribute, then a DisplayName child element.
         DisplayName = GetAttributeString(xmlTypeInfo, "DisplayName", DisplayName)
         DisplayName = GetChildNodeText(xmlTypeInfo, "DisplayName", DisplayName)


         IsGroup = GetAttributeBoolean(xmlTypeInfo, "IsGroup", False)
         If IsGroup Then
            ' A Master entry without a Name attribute adds an empty string to the list.
            For Each xmlMaster As XmlElement In xmlStencilMaster.SelectNodes("Masters/Master")
               GroupMasterNames.Add(GetAttributeString(xmlMaster, "Name", ""))
            Next
         End If

         ' Only Device masters read ParentBuses and ChildBuses; other types leave both lists
         ' empty.
         If GraphNodeType = VeltaLiaGraphNodeType.Device Then
            LoadDeviceInfo(xmlTypeInfo)
         End If

         ' The whole MasterInfo element is kept, so default properties and part-number XPaths are
         ' evaluated relative to it.
         XmlDefaultProperties = xmlTypeInfo

      End If

   End Sub


   ''' <summary>
   ''' ParentBuses is one comma-separated text, so "A,B" yields two entries. A piece that does not
   ''' parse is stored as None rather than skipped.
   ''' </summary>
   Private Sub LoadDeviceInfo(ByVal xmlTypeInfo As XmlNode)
      Dim xmlParentBuses As XmlNode = xmlTypeInfo.SelectSingleNode("ParentBuses")
      If Not xmlParentBuses Is Nothing Then
         For Each strParentBus As String In xmlParentBuses.InnerText.Split(New Char() {","c})
            ParentBusTypes.Add(SwEnum(Of VeltaLiaBusType).Parse(strParentBus, VeltaLiaBusType.None))
         Next
      End If

      ' ChildBuses
      For Each xmlBus As XmlNode In xmlTypeInfo.SelectNodes("ChildBuses/Bus")
         ChildBusDescriptors.Add(xmlBus.InnerText)
      Next
   End Sub


   Protected Sub LoadDefaultProperties(ByVal qtnNode As VeltaLiaGraphNode)
      qtnNode.LoadFromXml(XmlDefaultProperties, False)
   End Sub

   ''' <summary>
   ''' Returns Nothing, leaving strError untouched, when no constructor resolves. If the constructor
   ''' throws, it returns Nothing with the inner exception's message in strError.
   ''' </summary>
   Public Overridable Function CreateInstance(ByVal qtProject As Aldenor.Qt.Node.Projects.VeltaLiaProject, ByRef strError As String) As VeltaLiaGraphNode
      If Me.Constructor Is Nothing Then
         Return Nothing
      Else

         Dim objParms() As Object = {qtProject}
         Dim qtnNew As VeltaLiaGraphNode = Nothing
         Try
            ' The constructor is invoked with the project as its only argument, matching the
            ' single-parameter signature that Constructor looks up.
            qtnNew = DirectCast(Constructor.Invoke(System.Reflection.BindingFlags.CreateInstance, Nothing, objParms, Nothing), VeltaLiaGraphNode)
         Catch TargetInvocationException As System.Exception
            strError = TargetInvocationException.InnerException.Message
            Exit Function
         End Try

         ' Name and master link are set before the defaults are loaded from MasterInfo.
         qtnNew.Name.Value = DisplayName
         qtnNew.StencilMaster = Me
         LoadDefaultProperties(qtnNew)
         Return qtnNew
      End If

   End Function

   ''' <summary>
   ''' Linear scan of ParentBusTypes; a non-Device master never accepts a parent bus.
   ''' </summary>
   Public Overridable Function IsValidParentBus(ByVal intParentBusType As VeltaLiaBusType) As Boolean
      If GraphNodeType = VeltaLiaGraphNodeType.Device Then
         For Each intBusType As VeltaLiaBusType In ParentBusTypes
            If intBusType = intParentBusType Then Return True
         Next
      End If
      Return False
   End Function

   Public Overridable Function ContainsPartNumber(ByVal strPartNumber As String) As Boolean

      If Not GraphNodeType = VeltaLiaGraphNodeType.Device Then Return False

      ' Matches a PartNumber element whose text equals the value, or any Item child of PartNumber
      ' with that text. For "X1", either <PartNumber>X1</PartNumber> or
      ' <PartNumber><Item>X1</Item></PartNumber> gives True.
      Dim strNodeXPath As String = "Properties/PartNumber[text()='" & strPartNumber & "']" & _
                                   "|Properties/PartNumber/Item[text()='" & strPartNumber & "']"
      Dim xmlPartNumbers As XmlNodeList = Me.mvarXmlDefaultProperties.SelectNodes(strNodeXPath)
      Return xmlPartNumbers.Count > 0
   End Function

   Public Property ErrorMessage() As String
      Get
         Return mvarErrorMessage
      End Get
      Set(ByVal Value As String)
         mvarErrorMessage = Value
      End Set
   End Property




   Public Property StencilMasterName() As String
      Get
         Return mvarStencilMasterName
      End Get
      Set(ByVal Value As String)
         mvarStencilMasterName = Value
      End Set
   End Property

   Public Property ClassName() As String
      Get
         Return mvarClassName
      End Get
      Set(ByVal Value As String)
         mvarClassName = Value
      End Set
   End Property

   Public Property BaseNameSpace() As String
      Get
         Return mvarBaseNameSpace
      End Get
      Set(ByVal Value As String)
         mvarBaseNameSpace = Value
      End Set
   End Property

   Public Property IsGroup() As Boolean
      Get
         Return mvarIsGroup
      End Get
      Set(ByVal Value As Boolean)
         mvarIsGroup = Value
      End Set
   End Property

   Public Property GroupMasterNames() As List(Of String)
      Get
         Return mvarGroupMasterNames
      End Get
      Set(ByVal Value As List(Of String))
         mvarGroupMasterNames = Value
      End Set
   End Property


   Public Property ChildBusDescriptors() As List(Of String)
      Get
         Return mvarChildBusDescriptors
      End Get
      Set(ByVal Value As List(Of String))
         mvarChildBusDescriptors = Value
      End Set
   End Property

   Public Property ParentBusTypes() As List(Of VeltaLiaBusType)
      Get
         Return mvarParentBusTypes
      End Get
      Set(ByVal Value As List(Of VeltaLiaBusType))
         mvarParentBusTypes = Value
      End Set
   End Property


   Public Property ToolboxCategory() As String
      Get
         Return mvarToolboxCategory
      End Get
      Set(ByVal Value As String)
         mvarToolboxCategory = Value
      End Set
   End Property


   Public Property ShowInToolbox() As Boolean
      Get
         Return mvarShowInToolbox
      End Get
      Set(ByVal Value As Boolean)
         mvarShowInToolbox = Value
      End Set
   End Property


   Public Property DisplayName() As String
      Get
         Return mvarDisplayName
      End Get
      Set(ByVal Value As String)
         mvarDisplayName = Value
      End Set
   End Property


   Public Property ImageName() As String
      Get
         Return mvarImageName
      End Get
      Set(ByVal Value As String)
         mvarImageName = Value
      End Set
   End Property

   Public Property GraphNodeType() As VeltaLiaGraphNodeType
      Get
         Return mvarGraphNodeType
      End Get
      Set(ByVal Value As VeltaLiaGraphNodeType)
         mvarGraphNodeType = Value
      End Set
   End Property


   ''' <summary>
   ''' After construction this is the MasterInfo element, used by LoadDefaultProperties and
   ''' ContainsPartNumber.
   ''' </summary>
   Public Property XmlDefaultProperties() As System.Xml.XmlElement
      Get
         Return mvarXmlDefaultProperties
      End Get
      Set(ByVal Value As System.Xml.XmlElement)
         mvarXmlDefaultProperties = Value
      End Set
   End Property

   ''' <summary>
   ''' Resolved on first use and cached. The type needs a public constructor taking a single
   ''' VeltaLiaProject. A name without an assembly makes Type.GetType search only the calling assembly
   ''' and mscorlib. A failed lookup is not cached, so it is retried on every access.
   ''' </summary>
   Public Property Constructor() As ConstructorInfo
      Get

         ' Construction
         If mvarConstructor Is Nothing Then
            ' For BaseNameSpace "Aldenor.Qt" and ClassName "VeltaLiaNode", this looks up
            ' "Aldenor.Qt.VeltaLiaNode".
            Dim Construct As Type = Type.GetType(BaseNameSpace & "." & ClassName)
            Dim ConstructParm() As Type = {GetType(Aldenor.Qt.Node.Projects.VeltaLiaProject)}
            If Not Construct Is Nothing Then
               ' GetConstructor returns Nothing when no public constructor takes exactly one
               ' VeltaLiaProject. The cache then stays empty and CreateInstance returns Nothing.
               mvarConstructor = Construct.GetConstructor(ConstructParm)
            End If
         End If
         Return mvarConstructor

      End Get
      Set(ByVal Value As ConstructorInfo)
         mvarConstructor = Value
      End Set
   End Property

   Public Property SampleInstance() As VeltaLiaGraphNode
      Get
         If mvarSampleInstance Is Nothing Then
            ' Created with no project. The error text goes to a temporary and is discarded. A
            ' failed creation leaves the cache empty, so the next access tries again.
            mvarSampleInstance = CreateInstance(Nothing, String.Empty)
         End If

         Return mvarSampleInstance
      End Get
      Set(ByVal Value As VeltaLiaGraphNode)
         mvarSampleInstance = Value
      End Set
   End Property

End Class


End Namespace
