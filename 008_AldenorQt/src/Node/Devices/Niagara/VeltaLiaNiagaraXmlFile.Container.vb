' Finds or builds a chain of container nodes in a station XML tree from a slash- or
' backslash-separated path. GetContainerNodeAndEnsureExists normalizes the path and passes its
' segments to the recursive EnsureNodeExistsAsContainers. That method walks one level per segment
' and, where a child is missing, calls CreateContainerNode with a ContainerNodeParams placed by a
' per-parent cursor. The cursor dictionary is shared across calls, so each new sibling advances
' its parent's layout position.
Imports System.Xml
Imports Aldenor.Xml.SwXml
Namespace Node.Devices.Niagara
Partial Public Class VeltaLiaNiagaraXmlFile
   Public Class Container
      ''' <summary>
      ''' Containers use a fixed node class and the "coreRuntime" module. The empty release string
      ''' leaves NodeParams.Release to look up the module's version when it is read. Width and
      ''' height default to 1500.
      ''' </summary>
      Public Class ContainerNodeParams
         Inherits Node.NodeParams

         Public Sub New(ByVal strContainerName As String, ByVal intX As Integer, ByVal intY As Integer, Optional ByVal intWidth As Integer = 1500, Optional ByVal intHeight As Integer = 1500)
            MyBase.New(strContainerName, "tridium.containers.ContainerNode", intX, intY, "coreRuntime", "")
            Me.Width = intWidth
            Me.Height = intHeight
         End Sub
      End Class

      Public Shared Function CreateContainerNode(ByVal xmlParent As XmlElement, ByVal params As ContainerNodeParams, Optional ByRef xmlProperties As XmlElement = Nothing) As XmlElement
         ' This code checks first to see if the node exists.  If it exists, return it.  Otherwise, create the node, plus a properties child for it.
         Dim xmlDoc As XmlDocument = xmlParent.OwnerDocument
         ' The lookup is by the "name" attribute among direct children only. When the node already
         ' exists, xmlProperties is not assigned and keeps whatever the caller passed.
         Dim xmlNewContainer As XmlElement = FindChildElementByAttributeValue(xmlParent, "name", params.NodeName)
         If xmlNewContainer Is Nothing Then
            xmlNewContainer = Node.CreateNode(xmlParent, params, xmlProperties)
         End If
         CreateContainerNode = xmlNewContainer
      End Function ' CreateContainerNode

      ' Get the container node. Creates new child node if necessary.
      Public Shared Function GetContainerNodeAndEnsureExists(ByVal xmlStation As XmlElement, ByVal strFullSwid As String, ByVal dictCursors As Swid.CursorDictionary, Optional ByRef strError As String = "") As XmlElement
         ' Example: "/Station/Floor1/Room" becomes "\Station\Floor1\Room", then
         ' "Station\Floor1\Room", and splits into three segments, the first of which must match
         ' xmlStation's own name.
         strFullSwid = strFullSwid.Replace("/", "\")
         If strFullSwid.StartsWith("\") Then
            strFullSwid = strFullSwid.Substring(1)
         End If
         Dim strNodeNames As String() = strFullSwid.Split("\"c)
         Dim xmlContainer As XmlElement = EnsureNodeExistsAsContainers(xmlStation, strNodeNames, 0, dictCursors)
         If xmlContainer Is Nothing Then
            strError = String.Concat("Unable to find or create ", "'", strFullSwid, "'")
         End If
         Return xmlContainer
      End Function

      ''' <summary>
      ''' Segment intIndex must name xmlNode itself, compared case-insensitively, and the recursion
      ''' then descends to the child named by segment intIndex + 1. A mismatch at any level returns
      ''' Nothing, which the caller turns into its error message.
      ''' </summary>
      Private Shared Function EnsureNodeExistsAsContainers(ByVal xmlNode As XmlElement, ByVal strNodeNames As String(), ByVal intIndex As Integer, ByVal dictCursors As Swid.CursorDictionary) As XmlElement
         If xmlNode.NodeType <> XmlNodeType.Element Then
            Return Nothing
         End If
         Dim strNodeName As String = GetAttributeValue(xmlNode, "name", "").ToLower()
         Dim strNodeNameSearch As String = strNodeNames(intIndex).ToLower()
         If strNodeName = strNodeNameSearch Then
            If (intIndex = strNodeNames.Length - 1) Then
               ' Last one.  We are done.
               Return xmlNode
            Else
               ' Does it have a child with the next name?
               Dim xmlNewParent As XmlElement = FindChildElementByAttributeValue(xmlNode, "name", strNodeNames(intIndex + 1))
               If (xmlNewParent IsNot Nothing) Then
                  Return EnsureNodeExistsAsContainers(xmlNewParent, strNodeNames, intIndex + 1, dictCursors)
               Else
                  ' We need to create the node
                  Dim cursor As Global.Aldenor.Types.SwCursor = dictCursors.GetCursor(Node.GetSwid(xmlNode), Nothing)
                  Dim params As New ContainerNodeParams(strNodeNames(intIndex + 1), cursor.XInt, cursor.YInt)
                  xmlNewParent = CreateContainerNode(xmlNode, params, Nothing)
                  cursor.MoveNext()
                  Return EnsureNodeExistsAsContainers(xmlNewParent, strNodeNames, intIndex + 1, dictCursors)
               End If
            End If
         Else
            Return Nothing
         End If

      End Function
   End Class
End Class
End Namespace
