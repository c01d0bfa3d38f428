Imports System.Xml
Imports Aldenor.Xml
Imports Aldenor.IO
Imports Aldenor.Windows.Forms
Imports Aldenor.Qt.UI.Application
Imports Aldenor.Qt.Node.Graph
Imports Aldenor.Qt.Node.Stencils
Imports Aldenor.Qt.Node.Containers
Imports Aldenor.Qt.Node.Base
Imports Aldenor.Qt.Node.Devices
Imports Aldenor.Qt.Node.Files
Imports Aldenor.Qt.Node.Buses
Imports Aldenor.Qt.Node.Communications
Imports Aldenor.Qt.Node.Tasks

Namespace Node.Projects
    ''' <summary>
    ''' Keeps every live node by QTNID, the two roots, the recycle bin, the deleted list and the
    ''' next free ID.
    ''' </summary>
    Public Class VeltaLiaProjectGraph
        Public Event NodeAdded(ByVal sender As Object, ByVal e As VeltaLiaNodeAddedEvent)
        Private mvarNodes As New VeltaLiaGraphNodeDictionary

        Public Sub New(ByVal qtProject As VeltaLiaProject)
            mvarParentProject = qtProject
            ' IDs start at 1 because 0 means "no parent" in links and makes XmlToNode skip a node.
            mvarNewNodeID = 1
        End Sub
        '*******************************************************************************************************
        '* IsGraphLoaded
        '*******************************************************************************************************
        Private mvarIsGraphLoaded As Boolean

        Public Property IsGraphLoaded() As Boolean
            Get
                Return mvarIsGraphLoaded
            End Get
            Set(ByVal value As Boolean)
                mvarIsGraphLoaded = value
            End Set
        End Property
        '*******************************************************************************************************
        '* Nodes
        '*
        '* A Dictionary of the nodes in this project graph, where the key is an integer.
        '* NOTE: do NOT change the type of this property, because XmlForm relies on it.
        '*******************************************************************************************************
        Public Property Nodes() As VeltaLiaGraphNodeDictionary
            Get
                Return mvarNodes
            End Get
            Set(ByVal value As VeltaLiaGraphNodeDictionary)
                mvarNodes = value
            End Set
        End Property
        '*******************************************************************************************************
        '* RootProject
        '*
        '* The highest level node of this project.
        '*******************************************************************************************************
        Private mvarRootProject As VeltaLiaGraphNode
        Public Property RootProject() As VeltaLiaGraphNode
            Get
                Return mvarRootProject
            End Get
            Set(ByVal value As VeltaLiaGraphNode)
                mvarRootProject = value
            End Set
        End Property
        '*******************************************************************************************************
        '* RootNetwork
        '*
        '* The highest level container node for DEVICEs.
        '*******************************************************************************************************
        Private mvarRootNetwork As VeltaLiaNetworkRootNode
        Public Property RootNetwork() As VeltaLiaNetworkRootNode
            Get
                Return mvarRootNetwork
            End Get
            Set(ByVal value As VeltaLiaNetworkRootNode)
                mvarRootNetwork = value
            End Set
        End Property
        '*******************************************************************************************************
        '* ParentProject
        '*
        '* Set when loading an internal XML version of the project.
        '*******************************************************************************************************
        Private mvarParentProject As VeltaLiaProject
        Public Property ParentProject() As VeltaLiaProject
            Get
                Return mvarParentProject
            End Get
            Set(ByVal value As VeltaLiaProject)
                mvarParentProject = value
            End Set
        End Property
        '*******************************************************************************************************
        '* NewNodeId
        '*
        '* Contains the next number to be used as an ID.
        '*******************************************************************************************************
        Private mvarNewNodeID As Integer
        '*******************************************************************************************************
        '* RecycledNodes
        '*
        '* Contains all the nodes that have been recycled.
        '*
        '* Nodes are recycled when the user explicitly deletes a node from the tree.  Recycled nodes reside in
        '* their original location in the Nodes graph and are also added to this list.  If a node is recycled,
        '* it must remain in the RecycledNodes list and be a child of its previous parent until restored,
        '* purged or emptied from the Recycle Bin.
        '*
        '*******************************************************************************************************
        Private mvarRecycledNodes As New VeltaLiaGraphNodeList
        Public Property RecycledNodes() As VeltaLiaGraphNodeList
            Get
                Return mvarRecycledNodes
            End Get
            Set(ByVal value As VeltaLiaGraphNodeList)
                mvarRecycledNodes = value
            End Set
        End Property
        '*******************************************************************************************************
        '* DeletedNodes
        '*
        '* Contains all the nodes that have been deleted, since the last save.
        '*
        '* Nodes may be added either to RecycledNodes, or placed in DeletedNodes.  RecycledNodes take
        '* precedence, since nodes return to the RecycledNodes tree from the DeletedNodes tree.  Nodes do
        '* not return to the RecycledNodes tree from the normal tree.
        '*******************************************************************************************************
        Private mvarDeletedNodes As New VeltaLiaGraphNodeList
        Public Property DeletedNodes() As VeltaLiaGraphNodeList
            Get
                Return mvarDeletedNodes
            End Get
            Set(ByVal value As VeltaLiaGraphNodeList)
                mvarDeletedNodes = value
            End Set
        End Property
        '*******************************************************************************************************
        '* CloseGraph
        '*
        '*******************************************************************************************************
        Public Sub CloseGraph()
            mvarRootNetwork = Nothing
            mvarRootProject = Nothing
            mvarNodes.Clear()
            Me.RecycledNodes.Clear()
            Me.DeletedNodes.Clear()
            ' The counter goes back to 1 as in the constructor, so IDs can repeat only across a
            ' close.
            mvarNewNodeID = 1
            Me.IsGraphLoaded = False
        End Sub
        '**********************************************************************************************************************
        ' Name: CreateDefaultGraph
        '
        ' Abstract: Creates the initial nodes for a given project type
        '
        '**********************************************************************************************************************
        Public Sub CreateDefaultGraph(ByVal strProjectName As String, ByVal intProjectType As VeltaLiaProjectType)
            Dim qtnGraphNodeFolder As VeltaLiaFolderNode
            Dim masterList As VeltaLiaStencilMasterList

            masterList = VeltaLiaStencilMasterList.GetStencilMasterList

            ' The dictionary key is the enum member's name, so renaming a VeltaLiaProjectType member
            ' breaks this lookup. CreateNode also assigns the ID and adds the node to Nodes.
            mvarRootProject = CreateNode(masterList.StencilMasterDictionary(intProjectType.ToString()))
            Me.RootProject.SetProject(mvarParentProject)
            If intProjectType = VeltaLiaProjectType.CustomerSite Then
                qtnGraphNodeFolder = CreateNode(masterList.StencilMasterDictionary("Folder"))
                qtnGraphNodeFolder.Name.Value = "Jobs"
                Me.RootProject.AddChildNode(qtnGraphNodeFolder, VeltaLiaNodeMovePosition.None, Nothing)
            End If
            ' The network root is not a child of the project root. SaveToXml writes both as roots
            ' with parent 0.
            mvarRootNetwork = CreateNode(masterList.StencilMasterDictionary("NetworkRoot"))
            mvarRootNetwork.Name.Value = "Network Root"
            Me.IsGraphLoaded = True
        End Sub
        ''' <summary>
        ''' Returns the first error text, or an empty string. Nodes read before a failure stay in
        ''' Nodes. This method never sets IsGraphLoaded.
        ''' </summary>
        Public Function LoadFromXml(ByVal xmlProjectGraph As XmlElement) As String
            Dim strError As String
            Dim xmlGraphNodes As XmlElement
            Dim qtnGraphNode As VeltaLiaGraphNode
            Dim xmlLinkNodes As XmlElement
            Dim xmlRecycledGraphNodes As XmlElement
            Dim qtnRecycledGraphNode As VeltaLiaGraphNode
            Dim xmlDeletedGraphNodes As XmlElement
            Dim qtnDeletedGraphNode As VeltaLiaGraphNode

            Dim swTimer As New Stopwatch
            swTimer.Start()
            strError = String.Empty

            ' Nodes must all be in Nodes before any link is read, because XmlToNodeLink resolves
            ' both ends only through Nodes. The recycled and deleted lists come after the links
            ' and are never added to Nodes.
            For Each xmlGraphNodes In xmlProjectGraph.SelectNodes("Nodes/Node")
                qtnGraphNode = Me.XmlToNode(xmlGraphNodes, strError)
                If strError <> String.Empty Then
                    ' a dup node conversion record will be in the errror buffer so just return
                    Return strError
                End If
                ' A node with no StencilMasterName or with QTNID 0 comes back as Nothing with no
                ' error and is skipped.
                If Not qtnGraphNode Is Nothing Then
                    ' AddNode always returns an empty string. A second node with an already used
                    ' QTNID is dropped without an error and without a NodeAdded event.
                    strError = Me.AddNode(qtnGraphNode.QTNID.Value, qtnGraphNode)
                    If strError <> String.Empty Then
                        Return strError
                    End If
                End If
            Next xmlGraphNodes

            For Each xmlLinkNodes In xmlProjectGraph.SelectNodes("Links/Link")
                strError = Me.XmlToNodeLink(xmlLinkNodes)
                If strError <> String.Empty Then
                    Return strError
                End If
            Next xmlLinkNodes

            For Each xmlRecycledGraphNodes In xmlProjectGraph.SelectNodes("RecycledNodes/Node")
                qtnRecycledGraphNode = Me.XmlToNode(xmlRecycledGraphNodes, strError)
                If strError <> String.Empty Then
                    ' a dup node conversion record will be in the errror buffer so just return
                    Return strError
                End If
                If Not qtnRecycledGraphNode Is Nothing Then
                    Me.RecycledNodes.Add(qtnRecycledGraphNode)
                End If
            Next xmlRecycledGraphNodes

            For Each xmlDeletedGraphNodes In xmlProjectGraph.SelectNodes("DeletedNodes/Node")
                qtnDeletedGraphNode = Me.XmlToNode(xmlDeletedGraphNodes, strError)
                If strError <> String.Empty Then
                    ' a dup node conversion record will be in the errror buffer so just return
                    Return strError
                End If
                If Not qtnDeletedGraphNode Is Nothing Then
                    Me.DeletedNodes.Add(qtnDeletedGraphNode)
                End If
            Next xmlDeletedGraphNodes

            ' When the file has no NewNodeId attribute, the counter keeps the value XmlToNode
            ' raised while reading. For example, nodes with IDs 3, 7 and -12 leave the counter at
            ' 13.
            mvarNewNodeID = SwXml.GetAttributeInteger(xmlProjectGraph, "NewNodeId", mvarNewNodeID)

            swTimer.Stop()
            Debug.WriteLine("VeltaLiaProjectGraph.LoadFromXml(): Total time: " & swTimer.Elapsed.TotalSeconds)
            Return strError
        End Function

        '**********************************************************************************************************************
        ' Name: XmlToNode
        '
        ' Abstract: From the Xml for a given node, attempts to create a node
        '
        ' Out: strError
        '**********************************************************************************************************************
        Private Function XmlToNode(ByVal xmlDataNode As XmlElement, ByRef strError As String) As VeltaLiaGraphNode
            Dim qtn As VeltaLiaGraphNode
            Dim qtnMaster As VeltaLiaStencilMaster
            Dim masterList As VeltaLiaStencilMasterList
            Dim strStencilMasterName As String
            Dim strOverwriteStencilMasterName As String
            Dim intQTNID As Integer

            strStencilMasterName = SwXml.GetAttributeString(xmlDataNode, "StencilMasterName", "")
            intQTNID = SwXml.GetAttributeInteger(xmlDataNode, "QTNID", 0)
            If strStencilMasterName = String.Empty OrElse intQTNID = 0 Then
                Return Nothing
            End If

            masterList = VeltaLiaStencilMasterList.GetStencilMasterList

            ' ConvertNode may name a different stencil master, and then the node is created and
            ' loaded again from the same XML. Its replacement names ("Bus.Lon",
            ' "Pmc.PmcContainer", "CustomerSite") are not themselves converted, so there are at
            ' most two passes.
            Do
                ' get the master
                qtnMaster = masterList.FindMasterByName(strStencilMasterName)
                If qtnMaster Is Nothing Then
                    strError = "Unable to create item of type '" & strStencilMasterName & "'.  The stencil master could not be found."
                    Return Nothing
                End If

                ' now create a node given the master
                qtn = qtnMaster.CreateInstance(mvarParentProject, strError)
                If qtn Is Nothing Then
                    strError = "Unable to create item of type '" & strStencilMasterName & "': CreateInstance failed: " & strError
                    Return Nothing
                End If

                ' assign the previously assigned ID to the new node
                qtn.QTNID.Value = intQTNID

                ' The ID is set directly, not through AssignID, so no counter value is used up and
                ' the node is not put in Nodes here. The caller chooses between Nodes,
                ' RecycledNodes and DeletedNodes.
                qtn.LoadFromXml(xmlDataNode, True)

                ' determine if we need to use a different stencil type
                strOverwriteStencilMasterName = Me.ConvertNode(qtn, strStencilMasterName, xmlDataNode)
                If strOverwriteStencilMasterName <> String.Empty Then
                    strStencilMasterName = strOverwriteStencilMasterName
                End If
            Loop While strOverwriteStencilMasterName <> String.Empty
            If qtn.Name.ErrorMessage <> String.Empty Then
                strError = qtn.Name.ErrorMessage
                Return Nothing
            End If

            ' Negative IDs are accepted, and the counter moves past their absolute value: ID -12
            ' with the counter at 5 sets it to 13. Math.Abs throws OverflowException for
            ' Integer.MinValue.
            If System.Math.Abs(intQTNID) >= mvarNewNodeID Then
                mvarNewNodeID = System.Math.Abs(intQTNID) + 1
            End If
            Return qtn
        End Function
        '**********************************************************************************************************************
        ' Name: ConvertNode
        '
        ' Abstract: sometimes we need to upgrade / convert nodes when loading from the 'file.  Helper
        '           function, to encapsulate this process
        '
        ' Out: The new stencil master name, or strings.empty if no conversion took place
        '**********************************************************************************************************************
        Private Function ConvertNode(ByVal qtGraphNode As VeltaLiaGraphNode, ByVal strStencilMasterName As String, ByVal xmlDataNode As XmlElement) As String
            Dim qtBusNode As VeltaLiaBusNode
            Dim xmlPropertiesNode As XmlElement
            Dim strPmcProjectType As String

            Select Case strStencilMasterName
                Case "Bus"
                    qtBusNode = qtGraphNode.CastToBus
                    If Not qtBusNode Is Nothing Then
                        If qtBusNode.BusType.Value = VeltaLiaBusType.LonWorks Then
                            Return "Bus.Lon"
                        End If
                    End If
                Case "DeviceContainer"
                    ' used to be the Pmc container.  We changed the stencil master 
                    xmlPropertiesNode = SwXml.FindChildElementByName(xmlDataNode, "Properties", False)
                    ' Without a Properties element no conversion is made.
                    If xmlPropertiesNode Is Nothing Then
                        Return String.Empty
                    End If
                    strPmcProjectType = SwXml.XmlProperties.GetPropertyString(xmlPropertiesNode, "PmcProjectType", "")
                    ' An empty or "Unknown" PmcProjectType keeps the DeviceContainer master.
                    If strPmcProjectType <> String.Empty AndAlso strPmcProjectType <> "Unknown" Then
                        Return "Pmc.PmcContainer"
                    End If
                Case "ProjectContainer"
                    ' ProjectContainer is always converted.
                    Return "CustomerSite"
            End Select

            Return String.Empty
        End Function
        '*********************************************************************************************************************
        ' Name: XmlToNodeLink
        '
        ' Abstract: Links a child node to its parent, or sets it as a root node when it has no parent
        '*********************************************************************************************************************
        Private Function XmlToNodeLink(ByVal xmlLinkNode As XmlElement) As String
            Dim intParent As Integer
            Dim intChild As Integer
            Dim qtnParent As VeltaLiaGraphNode
            Dim qtnChild As VeltaLiaGraphNode

            intParent = SwXml.GetChildNodeTextAsInteger(xmlLinkNode, "Parent", 0)
            intChild = SwXml.GetChildNodeTextAsInteger(xmlLinkNode, "Child", 0)

            'hook up the parent node to the child node
            If mvarNodes.ContainsKey(intChild) Then
                ' A link whose child is not in Nodes is ignored without an error. This includes
                ' recycled and deleted nodes, which are loaded only after the links.
                qtnChild = mvarNodes.Item(intChild)
                ' Parent 0, or a link with no Parent text, marks a root. If several non-network
                ' roots appear, the last one read becomes RootProject.
                If intParent = 0 Then
                    ' The assignment narrows to VeltaLiaNetworkRootNode at run time, so a
                    ' DeviceContainer root of any other class throws InvalidCastException.
                    If qtnChild.StencilMaster.GraphNodeType = VeltaLiaGraphNodeType.DeviceContainer Then
                        ' it is our network root
                        mvarRootNetwork = qtnChild
                    Else
                        mvarRootProject = qtnChild
                        mvarRootProject.SetProject(mvarParentProject)
                    End If
                Else
                    ' A parent ID that is not in Nodes leaves the child unattached, and no error
                    ' is reported.
                    qtnParent = mvarNodes.Item(intParent)
                    If Not qtnParent Is Nothing Then
                        qtnParent.AddChildNode(qtnChild, VeltaLiaNodeMovePosition.None, Nothing)
                    End If
                End If
            End If
            Return String.Empty
        End Function

        Public Sub SaveToXml(ByVal xmlRoot As XmlElement)
            Dim xmlProjectGraph As XmlElement
            Dim intKey As Integer
            Dim xmlNodes As XmlElement
            Dim xmlLinks As XmlElement
            Dim xmlRecycledNodes As XmlElement
            Dim xmlDeletedNodes As XmlElement
            Dim qtParentNode As VeltaLiaGraphNode
            Dim qtChildNode As VeltaLiaGraphNode

            xmlProjectGraph = SwXml.CreateChildElementNode(xmlRoot, "ProjectGraph")
            ' The counter is saved so that IDs given after a reload never repeat IDs used before
            ' the save.
            SwXml.SetAttributeValue(xmlProjectGraph, "NewNodeId", mvarNewNodeID.ToString, True)
            xmlNodes = SwXml.CreateChildElementNode(xmlProjectGraph, "Nodes")
            xmlLinks = SwXml.CreateChildElementNode(xmlProjectGraph, "Links")
            xmlRecycledNodes = SwXml.CreateChildElementNode(xmlProjectGraph, "RecycledNodes")
            xmlDeletedNodes = SwXml.CreateChildElementNode(xmlProjectGraph, "DeletedNodes")

            For Each intKey In mvarNodes.Keys
                ' add a node definition
                Me.NodeToXml(xmlNodes, mvarNodes(intKey))
            Next intKey

            '  OK, now for each node add it's definition of children
            For Each intKey In mvarNodes.Keys
                ' Links are written only for parents in Nodes. Children of recycled or deleted
                ' nodes get no link from here.
                qtParentNode = mvarNodes(intKey)
                For Each qtChildNode In qtParentNode.GetChildNodes
                    Me.NodeLinkToXml(xmlLinks, qtParentNode.QTNID.Value, qtChildNode.QTNID.Value)
                Next qtChildNode
            Next intKey

            ' save the recycled nodes
            For Each qtParentNode In mvarRecycledNodes
                ' Recycled and deleted nodes are written without links, so reloading restores them
                ' only as list entries.
                Me.NodeToXml(xmlRecycledNodes, qtParentNode)
            Next qtParentNode

            ' save the deleted  nodes
            For Each qtParentNode In mvarDeletedNodes
                Me.NodeToXml(xmlDeletedNodes, qtParentNode)
            Next qtParentNode

            ' RootNetwork and RootProject must both be set, so saving after CloseGraph throws. The
            ' links with parent 0 are what XmlToNodeLink uses to find the roots again.
            Me.NodeLinkToXml(xmlLinks, 0, Me.RootNetwork.QTNID.Value)
            Me.NodeLinkToXml(xmlLinks, 0, Me.RootProject.QTNID.Value)
        End Sub
        Private Sub NodeToXml(ByVal xmlNodes As XmlElement, ByVal qtn As VeltaLiaGraphNode)
            Dim xmlNode As XmlElement

            xmlNode = SwXml.CreateChildElementNode(xmlNodes, "Node")
            ' StencilMasterName and QTNID must keep these names, because XmlToNode reads them
            ' back. ClassName is written but not read by LoadFromXml.
            SwXml.SetAttributeValue(xmlNode, "StencilMasterName", qtn.StencilMaster.StencilMasterName, True)
            SwXml.SetAttributeValue(xmlNode, "ClassName", qtn.StencilMaster.ClassName, True)
            SwXml.SetAttributeValue(xmlNode, "QTNID", qtn.QTNID.Value.ToString, True)
            qtn.SaveToXml(xmlNode)
        End Sub
        ''' <summary>
        ''' Element names Parent and Child must match XmlToNodeLink. A parent ID of 0 marks a root.
        ''' </summary>
        Private Sub NodeLinkToXml(ByVal xmlLinks As XmlElement, ByVal intParentId As Integer, ByVal intChildId As Integer)
            Dim xmlLink As XmlElement
            Dim xmlKey As XmlElement
            Dim xmlChild As XmlElement

            xmlLink = SwXml.CreateChildElementNode(xmlLinks, "Link")
            xmlKey = SwXml.CreateChildElementNode(xmlLink, "Parent")
            xmlKey.InnerText = intParentId.ToString
            xmlChild = SwXml.CreateChildElementNode(xmlLink, "Child")
            xmlChild.InnerText = intChildId.ToString
        End Sub
        '**********************************************************************************************************************
        ' Name: ConvertNode
        '
        ' Abstract: Takes the original node, and converts it.  qtOriginalNode must be from a read only, different studio
        '           Much easier approach then add XmlFrom assignment methods to all nodes, for this one specific task
        '
        ' In: qtParent
        '     qtnOriginal - must be from a read only, other studio file
        ' Out: strError
        '**********************************************************************************************************************
        Public Function ConvertNode(ByVal qtParent As VeltaLiaGraphNode, ByVal qtnOriginal As VeltaLiaGraphNode, ByRef strError As String) As VeltaLiaGraphNode
            ' With boolCreateNew False, no new ID is assigned and the copy is not added to Nodes.
            ' Files, e-mails and tasks are not copied, but child nodes are.
            Return Me.CopyNode(qtParent, qtnOriginal, False, strError)
        End Function
        '**********************************************************************************************************************
        'Name: CopyNode()
        '
        'Abstract: Copies a node, used for both in email and on disk 
        '         
        '
        'in: qtParent
        '    qtOriginalNode - node to be copied
        '    ref strError
        '
        '
        '**********************************************************************************************************************
        Public Function CopyNode(ByVal qtParent As VeltaLiaGraphNode, ByVal qtOriginalNode As VeltaLiaGraphNode _
        , ByVal boolCreateNew As Boolean, ByRef strError As String, Optional ByVal qtFormProgress As VeltaLiaProgressForm = Nothing) As VeltaLiaGraphNode
            ' Copies qtOriginalNode and its whole subtree under qtParent. When boolCreateNew is
            ' True and the node has files or e-mails, qtFormProgress must be given, because it is
            ' used without a Nothing check.
            Dim qtCopyNode As VeltaLiaGraphNode = Nothing
            Dim qtProps As VeltaLiaNodePropertySet
            Dim qtNewProps As VeltaLiaNodePropertySet
            Dim prop As VeltaLiaNodeProperty
            Dim qtStencilMaster As VeltaLiaStencilMaster
            Dim qtFile As VeltaLiaFileNode
            Dim qtNodeArgs As VeltaLiaNodeDuplicatedEventArgs
            Dim qtEmail As VeltaLiaEmailNode
            Dim qtTask As VeltaLiaTaskNode
            Dim qtCopyTask As VeltaLiaTaskNode
            Dim qtGraphNode As VeltaLiaGraphNode

            Dim dtStart As Date
            Dim dtEnd As Date
            Dim lngFileCount As Integer = 0
            Dim lngFileSize As Long = 0

            Dim qtDataTransfer As Server.VeltaLiaNetworkDataTransfer
            Dim fileSaveCallback As IO.SwFile.FileSaveCallback = Nothing

            If qtFormProgress IsNot Nothing AndAlso qtFormProgress.Abort Then
                GoTo DONE_FAILURE
            End If
            If qtFormProgress IsNot Nothing Then
                fileSaveCallback = AddressOf qtFormProgress.SubProgresCallback
            End If

            qtStencilMaster = qtOriginalNode.StencilMaster
            ' If qtParent cannot hold the original type, the copy uses a master from FolderGroup
            ' chosen by the parent instead.
            If qtParent.StencilNeedsConverting(qtOriginalNode.StencilMaster) Then
                qtStencilMaster = qtParent.GetValidMasterFromMasterGroup( _
                    VeltaLiaStencilMasterList.FindStencilMasterByName("FolderGroup"))
            End If
            qtCopyNode = qtStencilMaster.CreateInstance(Me.mvarParentProject, strError)
            If qtCopyNode Is Nothing Then
                ' strError is filled in by the Create... method if it was not created
            Else
                qtProps = qtOriginalNode.NodeProperties
                qtNewProps = qtCopyNode.NodeProperties

                ' copy all the properties of the exitsting node to the new one, except ID:
                For Each prop In qtProps.Values
                    ' After such a conversion the two property sets can differ. Only properties
                    ' whose names exist in both are copied.
                    If Not qtNewProps.ContainsKey(prop.PropertyDefintion.PropertyName) Then
                        ' we shouldn't get this case, as both node should reference the same definitions
                        Continue For
                    Else
                        qtNewProps(prop.PropertyDefintion.PropertyName).PropertyValue.CopyFrom(prop.PropertyValue)
                    End If
                Next prop

                ' AssignID puts the copy in Nodes and raises NodeAdded before its files and
                ' children are added. A parent always gets a lower ID than the children copied
                ' after it.
                If boolCreateNew Then
                    ' do not copy id, only when duplicating, set to new Id
                    Me.AssignID(qtCopyNode)
                End If

                If boolCreateNew Then
                    dtStart = Date.Now
                    lngFileCount = 0
                    lngFileSize = 0
                    For Each qtFile In qtOriginalNode.GetFileList(False, "", "")
                        If qtFormProgress IsNot Nothing AndAlso qtFormProgress.Abort Then GoTo DONE_FAILURE
                        qtFormProgress.SubMessage = qtFile.Name.Value
                        qtFormProgress.IncrementMainProgress()
                        Select Case qtFile.GetFileSynchStatus.Value
                            ' Files that are not present locally are fetched first and counted in
                            ' the transfer log. Files already local are neither fetched nor
                            ' counted.
                            Case Files.VeltaLiaFileSyncStatus.NeedsDownload, Files.VeltaLiaFileSyncStatus.Shadowed
                                lngFileCount += 1
                                lngFileSize += qtFile.GetFileSize

                                ' The range is twice the file size because the same callback
                                ' reports both the fetch and the later AddFileToNode.
                                qtFormProgress.ResetSubProgress(CInt(Math.Min(2 * qtFile.GetFileSize, Integer.MaxValue)))
                                qtFile.EnsureLatestVersion(strError, False, fileSaveCallback, True)
                            Case Else
                                qtFormProgress.ResetSubProgress(qtFile.GetFileSize)
                        End Select
                        If Not (strError = String.Empty) Then
                            GoTo DONE_FAILURE
                        End If

                        ' This resets strError on every file, so an error from the check above
                        ' never carries over to the next file.
                        strError = qtCopyNode.FileManager.AddFileToNode(qtFile, fileSaveCallback, True, True)
                        If Not (strError = String.Empty) Then
                            GoTo DONE_FAILURE
                        End If
                    Next qtFile
                    dtEnd = Date.Now
                    ' The log records only fetched files: their count, total bytes, and the start
                    ' and end time of the whole file loop.
                    If VeltaLiaGlobals.Current.LogFileTransfers Then
                        qtDataTransfer = VeltaLiaGlobals.Current.GetDataTransfer
                        qtDataTransfer.LogFileTransfer(VeltaLiaGlobals.Current.CurrentUser.UserId.Value, "FileDownload", dtStart, dtEnd, lngFileCount, lngFileSize)
                    End If
                End If

                If boolCreateNew Then
                    For Each qtEmail In qtOriginalNode.GetEmailList()
                        If qtFormProgress IsNot Nothing AndAlso qtFormProgress.Abort Then GoTo DONE_FAILURE
                        qtFormProgress.SubMessage = qtEmail.Subject.Value
                        qtFormProgress.ResetSubProgress(qtEmail.GetEmailFileSize)
                        strError = qtEmail.EnsureEmailExists
                        If Not (strError = String.Empty) Then
                            GoTo DONE_FAILURE
                        End If
                        strError = qtCopyNode.EmailManager.AddEmail(qtEmail)
                        If Not (strError = String.Empty) Then
                            GoTo DONE_FAILURE
                        End If
                    Next qtEmail
                End If

                If boolCreateNew Then
                    ' Only the listed task fields are copied. Each copy is a new task made by the
                    ' copy's TaskManager.
                    For Each qtTask In qtOriginalNode.GetTaskList()
                        qtCopyTask = qtCopyNode.TaskManager.CreateTask()
                        qtCopyTask.AssignedTo.Value = qtTask.AssignedTo.Value
                        qtCopyTask.Description.Value = qtTask.Description.Value
                        qtCopyTask.DueDate.Value = qtTask.DueDate.Value
                        qtCopyTask.IsTask.Value = qtTask.IsTask.Value
                        qtCopyTask.Note.Value = qtTask.Note.Value
                        qtCopyTask.Priority.Value = qtTask.Priority.Value
                        qtCopyTask.Status.Value = qtTask.Status.Value
                    Next qtTask
                End If


                ' strError is shared with the recursive call, so the first failure in any
                ' descendant stops this loop.
                For Each qtGraphNode In qtOriginalNode.GetChildNodes
                    qtCopyNode.AddChildNode(CopyNode(qtCopyNode, _
                        qtGraphNode, boolCreateNew, strError, qtFormProgress), VeltaLiaNodeMovePosition.None, Nothing)
                    If Not (strError = String.Empty) Then
                        GoTo DONE_FAILURE
                    End If
                    ' A child's own Abort jump clears its "abort" error on return, so this check
                    ' is what stops the remaining siblings from being copied.
                    If qtFormProgress IsNot Nothing AndAlso qtFormProgress.Abort Then GoTo DONE_FAILURE
                Next qtGraphNode

                ' must attach events to new files and graph nodes
                qtNodeArgs = New VeltaLiaNodeDuplicatedEventArgs(qtOriginalNode, qtCopyNode)
                ' Raised only when the whole subtree was copied. Every GoTo skips it.
                qtOriginalNode.RaiseNodeDuplicatedEvent(qtNodeArgs)
            End If
DONE_FAILURE:
            ' Both the Abort jumps and any error text containing "abort" (case-sensitive) end here
            ' with strError empty. A cancelled copy therefore returns its partial tree as if it
            ' had succeeded.
            If strError.Contains("abort") Then
                strError = String.Empty
            End If

            ' The copy is returned even after a failure. When boolCreateNew is True it and its
            ' copied descendants are already in Nodes, so callers must check strError and not just
            ' Nothing.
            Return qtCopyNode
        End Function
        '**********************************************************************************************************************
        'Name: CopyNodeFromOtherStudio()
        'Abstract: copies a node an child nodes from another studio
        'In: clipboardParams
        '   qtParent
        'Out: out strError
        '     function returns VeltaLiaGraphNode 
        '**********************************************************************************************************************
        Public Function CopyNodeFromOtherStudio(ByVal clipboardParams As Aldenor.Qt.UI.Application.VeltaLiaClipboardParameters, ByVal qtParent As VeltaLiaGraphNode, ByRef strError As String) As VeltaLiaGraphNode
            ' Copies from another running copy of the program through Aldenor.Qt.Ipc.VeltaLiaIpc.
            ' Returns Nothing with strError set when GetNodeToCopy returns no document.
            Dim docXml As XmlDocument
            Dim xmlGraphNode As XmlElement
            Dim qtGraphNode As VeltaLiaGraphNode
            Dim qtProgressForm As VeltaLiaProgressForm

            docXml = Aldenor.Qt.Ipc.VeltaLiaIpc.GetNodeToCopy(clipboardParams, strError)
            If docXml Is Nothing Then
                Return Nothing
            End If
            ' Create progress bar Form:
            qtProgressForm = New VeltaLiaProgressForm
            qtProgressForm.Initialize(True)
            qtProgressForm.MainMessage = "Copying..."
            ' The main range counts every File element in the document. LoadGraphNodeFromIpcXml
            ' counts each one once, including files marked as deleted.
            qtProgressForm.ResetMainProgress(docXml.SelectNodes("//Files/File").Count)

            qtProgressForm.Text = "Copying Files"
            qtProgressForm.ShowOnTop()

            ' Only the first top-level GraphNode is imported. If there is none, Nothing is
            ' returned.
            Try
                For Each xmlGraphNode In docXml.SelectNodes("GraphNodes/GraphNode")
                    ' Duplicate names are checked only at this top level. Overwrite starts as False so
                    ' the user is asked.
                    qtGraphNode = LoadGraphNodeFromIpcXml(xmlGraphNode, qtParent, False, qtProgressForm, True, strError)
                    Return qtGraphNode
                Next xmlGraphNode
            Finally
                qtProgressForm.Close()
            End Try
            Return Nothing
        End Function
        '**********************************************************************************************************************
        'Name: LoadGraphNodeFromIpcXml()
        'In: xmlGraphNode
        '    qtParent
        '    boolOverwrite
        '    qtProgress
        '    boolCheckForDuplicates
        'Out: strError
        '     function returns VeltaLiaGraphNode
        '**********************************************************************************************************************
        Private Function LoadGraphNodeFromIpcXml(ByVal xmlGraphNode As XmlElement, ByVal qtParent As VeltaLiaGraphNode, ByVal boolOverwrite As Boolean, ByVal qtProgress As VeltaLiaProgressForm, ByVal boolCheckForDuplicates As Boolean, ByRef strError As String) As VeltaLiaGraphNode
            Dim strStencilMasterName As String
            Dim qtStencilMaster As VeltaLiaStencilMaster
            Dim qtGraphNode As VeltaLiaGraphNode
            Dim qtDuplicateNode As VeltaLiaGraphNode
            Dim strFolderPath As String
            Dim callbackFileSave As IO.SwFile.FileSaveCallback
            Dim xmlFile As XmlElement
            Dim qtFile As VeltaLiaFileNode
            Dim strFilePath As String
            Dim xmlChildGraphNode As XmlElement
            Dim qtChildGraphNode As VeltaLiaGraphNode
            Dim qtForm As VeltaLiaFormConfirmFolderOverwrite


            ' This format uses the attribute StencilMaster, not the StencilMasterName used in
            ' project files.
            strStencilMasterName = SwXml.GetAttributeString(xmlGraphNode, "StencilMaster", "")
            If strStencilMasterName = String.Empty Then
                Return Nothing
            End If

            ' Validate the StencilMaster:
            qtStencilMaster = VeltaLiaStencilMasterList.FindStencilMasterByName(strStencilMasterName)
            ' The node is accepted if either call of IsValidDropTarget allows it. Otherwise
            ' Nothing is returned without an error.
            If Not qtParent.IsValidDropTarget(qtStencilMaster, False) AndAlso Not qtParent.IsValidDropTarget(qtStencilMaster, True) Then
                Return Nothing
            End If

            If qtParent.StencilNeedsConverting(qtStencilMaster) Then
                qtStencilMaster = qtParent.GetValidMasterFromMasterGroup( _
                    VeltaLiaStencilMasterList.FindStencilMasterByName("FolderGroup"))
            End If

            ' Create the graph node:
            qtGraphNode = qtStencilMaster.CreateInstance(ParentProject, strError)
            If qtGraphNode Is Nothing Then
                Return Nothing
            End If

            ' Load proeprites
            qtGraphNode.LoadFromXml(xmlGraphNode, True)
            If strError <> String.Empty Then
                Return Nothing
            End If

            ' Now add / overwrite...
            qtDuplicateNode = qtParent.GetChildNodes.FindByName(qtGraphNode.Name.Value)
            ' Duplicates are matched by name among qtParent's direct children only. Child calls
            ' pass False, so nested nodes are always added as new nodes.
            If (qtDuplicateNode IsNot Nothing) AndAlso boolCheckForDuplicates Then
                If Not boolOverwrite Then
                    ' The progress form is taken off always-on-top so the confirmation dialog can
                    ' appear above it.
                    SwForm.SetAlwaysOnTop(qtProgress, False)

                    qtForm = New VeltaLiaFormConfirmFolderOverwrite
                    Try
                        qtForm.Initialize(qtDuplicateNode.Name.Value)
                        qtForm.ShowDialog()

                        Select Case qtForm.Result
                            Case VeltaLiaFormConfirmFolderOverwrite.OverwriteResult.CancelCopy, VeltaLiaFormConfirmFolderOverwrite.OverwriteResult.SkipFolder
                                Return Nothing
                            Case VeltaLiaFormConfirmFolderOverwrite.OverwriteResult.Overwrite, VeltaLiaFormConfirmFolderOverwrite.OverwriteResult.OverwriteAll
                                boolOverwrite = True
                        End Select
                    Finally
                        qtForm.Dispose()
                    End Try
                End If
                ' When merging, the properties just loaded are discarded. Files and child nodes go
                ' into the existing node, which keeps its ID.
                qtGraphNode = qtDuplicateNode
            Else
                ' The other program's IDs are never reused, and the node gets the next ID of this
                ' graph.
                Me.AssignID(qtGraphNode)
                qtParent.AddChildNode(qtGraphNode, VeltaLiaNodeMovePosition.None, Nothing)
            End If

            ' Now import the files
            strFolderPath = SwXml.GetAttributeString(xmlGraphNode, "FolderPath", "")
            strFolderPath = SwFile.FileSpecWithTrailingSlash(strFolderPath)
            callbackFileSave = AddressOf qtProgress.SubProgresCallback
            ' Files are read from the other program's folder on disk. Without a FolderPath, none
            ' are copied.
            If strFolderPath <> String.Empty Then
                ' Get the files
                For Each xmlFile In xmlGraphNode.SelectNodes("Files/File")
                    ' The main progress moves before the deleted-file check, so skipped files
                    ' still count, matching the range set in CopyNodeFromOtherStudio.
                    qtProgress.IncrementMainProgress()

                    ' get node 
                    qtFile = New VeltaLiaFileNode
                    qtFile.LoadFromXml(xmlFile, True)
                    If qtFile.FileStatus.Value = VeltaLiaFileStatus.DeletedFile Then
                        Continue For
                    End If

                    strFilePath = strFolderPath & qtFile.Name.Value
                    qtProgress.SubMessage = qtFile.Name.Value
                    qtProgress.ResetSubProgress(CInt(SwFile.FileSize(strFilePath)))

                    strError = qtGraphNode.FileManager.AddFileToNode(strFilePath, callbackFileSave, True, True)
                    If strError <> String.Empty Then
                        Return Nothing
                    End If
                Next xmlFile
                qtGraphNode.FileManager.RefreshList()
            End If

            ' Now import child nodes:
            For Each xmlChildGraphNode In xmlGraphNode.SelectNodes("ChildNodes/GraphNode")
                qtChildGraphNode = LoadGraphNodeFromIpcXml(xmlChildGraphNode, qtGraphNode, boolOverwrite, qtProgress, False, strError)
                ' Nodes attached before an error stay in the graph, and the error ends the import
                ' of the remaining children.
                If strError <> String.Empty Then
                    Return Nothing
                End If
            Next xmlChildGraphNode

            Return qtGraphNode
        End Function
        '**********************************************************************************************************************
        ' Name: AssignID
        '
        ' Abstract: Sets the Id of this node, increments the next available number
        '
        ' In: qtnNode
        '**********************************************************************************************************************
        Private Sub AssignID(ByVal qtnNode As VeltaLiaGraphNode)
            ' The counter is never lowered here. For example, at 42 the node gets 42 and the
            ' counter becomes 43.
            qtnNode.QTNID.Value = mvarNewNodeID
            mvarNewNodeID += 1
            ' If the ID is already in Nodes, AddNode leaves the existing entry and this node is
            ' not registered.
            Me.AddNode(qtnNode.QTNID.Value, qtnNode)
        End Sub
        '**********************************************************************************************************************
        ' Name: AddNode
        '
        ' Abstract: adds the given node with it's ID
        '
        ' In: intKey, in case it is different so we can use an old key, in the form with the new object
        '     qtn
        ' Out: error message (blank on success)
        '**********************************************************************************************************************
        Private Function AddNode(ByVal intQTNID As Integer, ByVal qtn As VeltaLiaGraphNode) As String
            ' Only the first node for an ID is kept. A repeated ID gets no format string and no
            ' NodeAdded event.
            If mvarNodes.ContainsKey(intQTNID) = False Then
                mvarNodes.Add(intQTNID, qtn)
                ' The format string is set before NodeAdded so that handlers already see it.
                ' ParentProject must be set.
                Me.ParentProject.DeviceFormatStringGenerator.CalculateFormatString(qtn)
                RaiseEvent NodeAdded(Me, New VeltaLiaNodeAddedEvent(qtn))
            End If
            Return String.Empty
        End Function
        '*******************************************************************************************************
        ' Name: CreateGraphNode
        '
        ' Abstract: Given the name of a factory, returns the instance from the list of masters
        '
        ' Out: strError
        '*******************************************************************************************************
        Public Function CreateGraphNode(Of T As VeltaLiaGraphNode)(ByVal strStencilName As String, Optional ByRef strError As String = "") As T
            Dim master As VeltaLiaStencilMaster

            ' Returns Nothing with strError set when the name is unknown, and Nothing when
            ' CreateNode fails.
            If Not VeltaLiaStencilMasterList.GetStencilMasterList.StencilMasterDictionary.ContainsKey(strStencilName) Then
                strError = "No stencil master with the name " & strStencilName & " exists."
                Return Nothing
            End If
            master = VeltaLiaStencilMasterList.GetStencilMasterList.StencilMasterDictionary(strStencilName)

            ' Throws InvalidCastException if the master creates a class that is not T.
            Return CType(Me.CreateNode(master, strError), T)
        End Function
        '*******************************************************************************************************
        ' Name: CreateNode
        '
        ' Abstract: Creates the given class and assigns the next available ID number
        '
        ' Exceptions: None
        '
        ' Revision History
        ' Date      Vers    Desc
        ' 10/23/03  2.2     Replaced the DeviceType enum with functions, allowing for a more general
        '                   mechanism.
        ' 11/18/03  2.3     Added proxy additions to the node list, to handle cases not requiring
        '                   direct user adding.
        '*******************************************************************************************************
        Public Function CreateNode(ByVal master As VeltaLiaStencilMaster, Optional ByRef strError As String = "") As VeltaLiaGraphNode
            Dim qtn As VeltaLiaGraphNode

            ' create the item and assign the ID
            qtn = master.CreateInstance(mvarParentProject, strError)
            If qtn Is Nothing Then
                strError = "Unable to create an instance of '" & master.ClassName & "': " & strError
                Return Nothing
            End If

            ' A node refused by OnGraphNodeCreated uses no ID and leaves strError unchanged.
            If Not qtn.OnGraphNodeCreated Then
                Return Nothing
            End If

            AssignID(qtn)
            Return qtn
        End Function
        '*******************************************************************************************************
        ' Name: RecycleNode
        '
        ' Abstract: Recycles the given node, by moving it from the main graph to the Recycled list
        '
        ' In: qtn
        '*******************************************************************************************************
        Public Sub RecycleNode(ByVal qtn As VeltaLiaGraphNode)
            ' move it to the Recycled bin, from the master
            If Me.Nodes.ContainsKey(qtn.QTNID.Value) Then
                ' Only this node leaves Nodes. Its descendants stay in Nodes, and it stays a child
                ' of its parent.
                Me.Nodes.Remove(qtn.QTNID.Value)
                mvarRecycledNodes.Add(qtn)
            End If
        End Sub
        '*******************************************************************************************************
        ' Name: RestoreRecycledNode
        '
        ' Abstract: Restores the given node to the main graph
        '
        ' In: qtn
        '*******************************************************************************************************
        Public Sub RestoreRecycledNode(ByVal qtn As VeltaLiaGraphNode)
            Dim qtnOriginal As VeltaLiaGraphNode

            ' The instance removed from the bin is the one with the same ID. The instance passed
            ' in is the one put back.
            qtnOriginal = mvarRecycledNodes.FindById(qtn.QTNID.Value)
            If Not qtnOriginal Is Nothing Then
                mvarRecycledNodes.Remove(qtnOriginal)
                ' Putting it back raises NodeAdded again and recalculates its format string.
                Me.AddNode(qtn.QTNID.Value, qtn)
            End If
        End Sub
        '*******************************************************************************************************
        ' Name: EmptyRecyclingBin
        '
        ' Abstract: Moves all items from the recycle bin to the deleted bin
        '
        '*******************************************************************************************************
        Public Sub EmptyRecyclingBin()
            For Each qtn As VeltaLiaGraphNode In Me.RecycledNodes
                ' In local-only projects the folder is deleted at once. Otherwise the node moves
                ' to DeletedNodes, which SaveToXml writes out.
                If Me.ParentProject.ProjectLocale = VeltaLiaProjectLocale.LocalOnly Then
                    qtn.FileManager.DeleteNodeFolder()
                Else
                    Me.DeletedNodes.Add(qtn)
                End If
            Next qtn
            ' Clearing after the loop keeps the list unchanged while it is enumerated.
            Me.RecycledNodes.Clear()
        End Sub
        '*******************************************************************************************************
        ' Name: RemoveFromRecycling()
        '
        ' Abstract: Removes the given node from TRUE_recycling.  Does not restore the node, Restore is not a real
        '           concept.  The node is moved to the deleted nodes of the project
        '
        ' In: qtn
        '*******************************************************************************************************
        Public Function RemoveFromRecycling(ByVal qtn As VeltaLiaGraphNode) As String
            Dim qtnOriginal As VeltaLiaGraphNode
            Dim strError As String

            strError = String.Empty
            qtnOriginal = mvarRecycledNodes.FindById(qtn.QTNID.Value)
            If Not qtnOriginal Is Nothing Then
                ' If the folder cannot be deleted, the node stays in the recycle bin and the error
                ' is returned.
                If Me.ParentProject.ProjectLocale = VeltaLiaProjectLocale.LocalOnly Then
                    strError = qtnOriginal.FileManager.DeleteNodeFolder
                    If Not (strError = String.Empty) Then
                        strError = "Unable to delete the node " & qtnOriginal.Name.Value & " :" & strError
                        Return strError
                    End If
                Else
                    DeletedNodes.Add(qtnOriginal)
                End If

                ' An ID not in the bin changes nothing and returns an empty string.
                mvarRecycledNodes.Remove(qtnOriginal)
            End If

            Return strError
        End Function
        Public Sub EmptyDeletedItems()
            Me.DeletedNodes.Clear()
        End Sub
        '*******************************************************************************************************
        ' Name: SearchAllNodeCollectionsById
        '
        ' Abstract: Searches all the project graph node collections for the given ID
        '
        ' Returns: the node or nothing
        '*******************************************************************************************************
        Public Function SearchAllNodeCollectionsById(ByVal intQTNID As Integer) As VeltaLiaGraphNode
            ' Checks Nodes first, then RecycledNodes, then DeletedNodes, and returns the first
            ' match or Nothing.
            Dim qtn As VeltaLiaGraphNode

            ' nodes
            If Me.Nodes.ContainsKey(intQTNID) Then
                Return Me.Nodes(intQTNID)
            End If

            ' recycled
            qtn = Nothing
            qtn = Me.RecycledNodes.FindById(intQTNID)
            If Not qtn Is Nothing Then
                Return qtn
            End If

            ' deleted
            qtn = Me.DeletedNodes.FindById(intQTNID)
            Return qtn
        End Function
        ' Sometimes we need to find a device without using the ip address.
        ' Currently used for LON-tp links and LON bridge resolution
        Public Function FindDeviceByName(ByVal strDeviceName As String) As VeltaLiaDeviceNode
            ' Searches Nodes only, so recycled and deleted devices are not found.
            Return Me.Nodes.FindByTypeAndName(VeltaLiaGraphNodeType.Device, strDeviceName)
        End Function
        ''' <summary>
        ''' Returns Nothing for an unknown ID.
        ''' </summary>
        Public Function FindNodeByQtnid(ByVal intQtnid As Integer) As VeltaLiaGraphNode
            If Me.Nodes.ContainsKey(intQtnid) = False Then
                Return Nothing
            End If
            Return Me.Nodes(intQtnid)
        End Function
    End Class
End Namespace
