' Supplies helpers over the node XML: a color mapping writer, class-based searches through nested
' "node" elements, and a move and a copy of nodes within or into a station document. It also holds
' NodeParams, the parameter object that node creators such as ContainerNodeParams build on. The
' move keeps links consistent by recomputing the node's swid after reparenting and rewriting every
' link that referred to the old one.
Imports Aldenor.Xml.SwXml
Imports System.Xml

Namespace Node.Devices.Niagara

Partial Public Class VeltaLiaNiagaraXmlFile
   Partial Public Class Node

      Public Shared Function AppendMappingColors(ByVal xmlProperties As XmlElement, ByVal intValues As Integer(), ByVal colors As Color(), Optional ByVal strPropertyName As String = "mapping") As XmlElement
         Dim xmlMapping As XmlElement = CreateChildElementNode(xmlProperties, strPropertyName)
         Dim xmlMappingItemSet As XmlElement = CreateChildElementNode(xmlMapping, "set")
         ' Pairs values with colors by index and stops at the shorter array. For example, 3 values
         ' and 2 colors give 2 "GxIntegerType" items, and an empty array gives an empty "set".
         For nIndex As Integer = 0 To Math.Min(intValues.GetUpperBound(0), colors.GetUpperBound(0))
            Dim xmlMappingItem As XmlElement = CreateChildElementNode(xmlMappingItemSet, "GxIntegerType")
            SetChildNodeText(xmlMappingItem, "value", intValues(nIndex).ToString, True)
            AppendColorElement(xmlMappingItem, "color", colors(nIndex))
         Next
         Return xmlMapping
      End Function

      Public Shared Function FindChildNodeByClass(ByVal xmlParent As XmlElement, ByVal strClassName As String) As XmlElement
         ' Looks only at direct "node" children and returns the first whose class matches exactly,
         ' or Nothing.
         For Each xmlNode As XmlElement In GetChildElements(xmlParent, "node")
            If GetClass(xmlNode) = strClassName Then
               Return xmlNode
            End If
         Next
         Return Nothing
      End Function

      ''' <summary>
      ''' Searches depth-first, adding each parent before its descendants. Every "node" child is
      ''' searched below whether or not it matched, and the one list is passed down so all levels
      ''' add to it. A list supplied by the caller is appended to, not cleared.
      ''' </summary>
      Public Shared Function FindChildNodesByClass(ByVal xmlParent As XmlElement, ByVal strClassName As String, Optional ByVal boolRecurse As Boolean = True, Optional ByVal listElements As List(Of XmlElement) = Nothing) As List(Of XmlElement)
         If listElements Is Nothing Then
            listElements = New List(Of XmlElement)
         End If
         For Each xmlNode As XmlElement In GetChildElements(xmlParent, "node")
            If GetClass(xmlNode) = strClassName Then
               listElements.Add(xmlNode)
            End If
            If boolRecurse Then
               FindChildNodesByClass(xmlNode, strClassName, boolRecurse, listElements)
            End If
         Next
         Return listElements
      End Function

      ''' <summary>
      ''' Uses the same walk as the single-class overload, but keeps a node whose class equals any
      ''' entry in listClassNames.
      ''' </summary>
      Public Shared Function FindChildNodesByClass(ByVal xmlParent As XmlElement, ByVal listClassNames As List(Of String), ByVal boolRecurse As Boolean, Optional ByVal listElements As List(Of XmlElement) = Nothing) As List(Of XmlElement)
         If listElements Is Nothing Then
            listElements = New List(Of XmlElement)
         End If
         For Each xmlNode As XmlElement In GetChildElements(xmlParent, "node")
            If listClassNames.Contains(GetClass(xmlNode)) Then
               listElements.Add(xmlNode)
            End If
            If boolRecurse Then
               FindChildNodesByClass(xmlNode, listClassNames, boolRecurse, listElements)
            End If
         Next
         Return listElements
      End Function

      Public Shared Function MoveNodeInStation(ByVal xmlDoc As XmlDocument, ByVal strCurrentSwid As String, ByVal strNewParentSwid As String, ByRef strError As String) As XmlElement
         Dim xmlNode As XmlElement = Document.FindNodeBySwid(xmlDoc, strCurrentSwid)
         If (xmlNode Is Nothing) Then
            strError = "Cannot find the node in the station."
         Else
            Dim xmlNewParent As XmlElement = Document.FindNodeBySwid(xmlDoc, strNewParentSwid)
            If xmlNewParent Is Nothing Then
               strError = "Cannot find the destination parent node in the station."
            Else
               ' First move the node
               xmlNode.ParentNode.RemoveChild(xmlNode)
               xmlNewParent.AppendChild(xmlNode)

               ' Then fix the name in all the normal (property-to-property) links
               Dim strNewSwid As String = Node.GetSwid(xmlNode)
               Dim xmlAllNormalLinks As VeltaLiaNiagaraXmlFileLinkList = VeltaLiaNiagaraXmlFileLinkList.GetAllLinks(xmlDoc)
               xmlAllNormalLinks.UpdateAllForMovedNode(strCurrentSwid, strNewSwid)
               Return xmlNode
            End If
         End If
         ' This line is reached only on failure. The specific reason set above is prefixed with
         ' both swids, giving for example "Cannot move '/S/A' to '/S/B': Cannot find the node in
         ' the station.".
         strError = "Cannot move '" & strCurrentSwid & "' to '" & strNewParentSwid & "': " & strError
         Return Nothing
      End Function

      Public Shared Function CopyNodeToStation(ByVal xmlParentDest As XmlElement, ByVal xmlSourceToCopy As XmlElement, ByVal boolRecurseChildNodes As Boolean, ByRef strError As String) As XmlElement
         Try
            Dim xmlImportedNode As XmlElement
            Dim xmlAppendedNode As XmlElement
            ' A deep import copies the whole subtree. The shallow path copies only the element and
            ' its attributes, then adds back a deep copy of its properties child, so child nodes
            ' are left out but their settings come along. Both paths append at the end of
            ' xmlParentDest.
            If (boolRecurseChildNodes) Then
               xmlImportedNode = xmlParentDest.OwnerDocument.ImportNode(xmlSourceToCopy, True)
               xmlAppendedNode = xmlParentDest.AppendChild(xmlImportedNode)
               Return xmlAppendedNode
            Else
               Dim xmlImportedNodeNoChildren As XmlElement = xmlParentDest.OwnerDocument.ImportNode(xmlSourceToCopy, False)
               Dim xmlAppendedNodeNoChildren As XmlElement = xmlParentDest.AppendChild(xmlImportedNodeNoChildren)

               Dim xmlProperties As XmlElement = GetProperties(xmlSourceToCopy)
               If (xmlProperties IsNot Nothing) Then
                  Dim xmlImportedProperties As XmlElement = xmlParentDest.OwnerDocument.ImportNode(xmlProperties, True)
                  Dim xmlAppendedProperties As XmlElement = xmlAppendedNodeNoChildren.AppendChild(xmlImportedProperties)
               End If
               Return xmlAppendedNodeNoChildren
            End If
         Catch ex As Exception
            ' Any exception from the import or append is reported through strError, and the
            ' function falls through to return Nothing.
            strError = ex.Message
         End Try
         Return Nothing
      End Function

      Public Class NodeParams
         Public NodeName As String = String.Empty
         Public [Class] As String = String.Empty
         Public [Module] As String = String.Empty
         Private mvarRelease As String = String.Empty
         Public X As Integer
         Public Y As Integer
         ''' <summary>
         ''' A width or height of -1 is the value left when no size is given to the constructors.
         ''' </summary>
         Public Width As Integer = -1
         Public Height As Integer = -1
         Public [Description] As String = String.Empty
         Public ErrorMessage As String = String.Empty

         Public Sub New()
         End Sub

         Public Sub New(ByVal strNodeName As String, ByVal strClass As String, ByVal intX As Integer, ByVal intY As Integer, Optional ByVal strModule As String = "coreRuntime", Optional ByVal strRelease As String = "")
            Me.NodeName = strNodeName
            Me.Class = strClass
            Me.X = intX
            Me.Y = intY
            Me.Module = strModule
            ' An empty strRelease leaves the stored release unset, so the getter's module lookup
            ' applies.
            If (strRelease <> String.Empty) Then
               Me.Release = strRelease
            End If
         End Sub

         Public Sub New(ByVal strNodeName As String, ByVal strClass As String, ByVal intX As Integer, ByVal intY As Integer, ByVal intWidth As Integer, ByVal intHeight As Integer, Optional ByVal strModule As String = "coreRuntime", Optional ByVal strRelease As String = "")
            Me.NodeName = strNodeName
            Me.Class = strClass
            Me.X = intX
            Me.Y = intY
            Me.Module = strModule
            If (strRelease <> String.Empty) Then
               Me.Release = strRelease
            End If
            Me.Width = intWidth
            Me.Height = intHeight
         End Sub

         Public Property Release() As String
            Get
               ' An empty stored release is resolved at read time from ModuleReleaseVersions by
               ' the current Module, so changing Module after construction changes the release
               ' returned. An explicit release always takes precedence.
               If (mvarRelease = String.Empty) Then
                  Return Me.ModuleReleaseVersions.GetReleaseVersion(Me.Module)
               Else
                  Return mvarRelease
               End If
            End Get
            Set(value As String)
               mvarRelease = value
            End Set
         End Property

         ''' <summary>
         ''' Each NodeParams gets its own ModuleReleaseVersions instance unless the caller replaces
         ''' it.
         ''' </summary>
         Public Property ModuleReleaseVersions() As ModuleReleaseVersions = New ModuleReleaseVersions()
      End Class


   End Class
End Class
End Namespace
