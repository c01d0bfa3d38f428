' Appends "link" elements to a station XML document, one per call with no check for an identical
' existing link; each holds a "type" child plus endpoint children written by AppendNamedNode. The
' overloads only convert their inputs: XmlElement endpoints become swids through Node.GetSwid, a
' station manager supplies its XmlLinks element as the root, and a swid.property string is split
' by Swid.ParseSwidEx. AddSmartLink and AddUiLink compare station names and fall back to an
' externalSubscription link when the endpoints lie in different stations. AddTriggerLink and the
' last AddUiLink append under the document element instead of the links root.
Imports System.Xml
Imports Aldenor.Types
Imports Aldenor.Xml.SwXml
Namespace Node.Devices.Niagara
Partial Public Class VeltaLiaNiagaraXmlFile
   Public Class Links

      Public Shared Function GetFirstLink(ByVal xmlDoc As XmlDocument) As XmlElement
         Return FindChildElementByName(xmlDoc.DocumentElement, "link", False)
      End Function

      Public Shared Sub AddSmartLink(ByVal xmlNode As XmlElement, ByVal strProperty As String, ByVal xmlNodeDest As XmlElement, ByVal strPropertyDest As String)
         ' Joins the destination swid and property with "." to form the swidEx the next overload
         ' expects, so "/S/Ahu/Fan" and "in" give "/S/Ahu/Fan.in".
         AddSmartLink(xmlNode, strProperty, Node.GetSwid(xmlNodeDest) & "." & strPropertyDest)
      End Sub

      Public Shared Sub AddSmartLink(ByVal xmlNode As XmlElement, ByVal strProperty As String, ByVal strSwidExDest As String)
         Dim strSwid1 As String = Node.GetSwid(xmlNode)
         ' In the same station the swidEx is split and a normal link is written. Across stations
         ' the whole swidEx becomes the subscription URL, which AddSubscriptionLink prefixes with
         ' "/db" when it does not already start with "/db/".
         If (Swid.GetStationName(strSwidExDest) = Swid.GetStationName(strSwid1)) Then
            Dim strSwidDest As String = String.Empty
            Dim strPropertyDest As String = String.Empty
            Swid.ParseSwidEx(strSwidExDest, strSwidDest, strPropertyDest)
            AddNormalLink(GetLinksRoot(xmlNode), xmlNode, strProperty, strSwidDest, strPropertyDest)
         Else
            AddSubscriptionLink(GetLinksRoot(xmlNode), strSwid1, strProperty, strSwidExDest)
         End If
      End Sub

      ''' <summary>
      ''' strSubSwid names a point below xmlNode, and a non-empty value is joined with "/". A node
      ''' swid "/S/Ahu" and sub swid "Fan" give the source "/S/Ahu/Fan", and that extended swid is
      ''' what both the station check and the link use.
      ''' </summary>
      Public Shared Sub AddSmartLink(ByVal xmlNode As XmlElement, ByVal strSubSwid As String, ByVal strProperty As String, ByVal strSwidExDest As String)
         Dim strSwid1 As String = Node.GetSwid(xmlNode)
         If (strSubSwid <> String.Empty) Then
            strSwid1 = strSwid1 & "/" & strSubSwid
         End If
         If (Swid.GetStationName(strSwidExDest) = Swid.GetStationName(strSwid1)) Then
            Dim strSwidDest As String = String.Empty
            Dim strPropertyDest As String = String.Empty
            Swid.ParseSwidEx(strSwidExDest, strSwidDest, strPropertyDest)
            AddNormalLink(GetLinksRoot(xmlNode), strSwid1, strProperty, strSwidDest, strPropertyDest)
         Else
            AddSubscriptionLink(GetLinksRoot(xmlNode), strSwid1, strProperty, strSwidExDest)
         End If
      End Sub

      ''' <summary>
      ''' The station-manager overloads write into station.XmlLinks rather than asking GetLinksRoot
      ''' for the root.
      ''' </summary>
      Public Shared Sub AddNormalLink(ByVal station As VeltaLiaNiagaraStationManager, ByVal xmlNode1 As XmlElement, ByVal strProperty1 As String, ByVal xmlNode2 As XmlElement, ByVal strProperty2 As String)
         AddNormalLink(station.XmlLinks, Node.GetSwid(xmlNode1), strProperty1, Node.GetSwid(xmlNode2), strProperty2)
      End Sub

      Public Shared Sub AddNormalLink(ByVal station As VeltaLiaNiagaraStationManager, ByVal xmlNode1 As XmlElement, ByVal strProperty1 As String, ByVal strNode2 As String, ByVal strProperty2 As String)
         AddNormalLink(station, Node.GetSwid(xmlNode1), strProperty1, strNode2, strProperty2)
      End Sub

      Public Shared Sub AddNormalLink(ByVal xmlLinksRoot As XmlElement, ByVal xmlNode1 As XmlElement, ByVal strProperty1 As String, ByVal strNode2 As String, ByVal strProperty2 As String)
         AddNormalLink(xmlLinksRoot, Node.GetSwid(xmlNode1), strProperty1, strNode2, strProperty2)
      End Sub

      Public Shared Sub AddNormalLink(ByVal xmlLinksRoot As XmlElement, ByVal xmlNode1 As XmlElement, ByVal strProperty1 As String, ByVal xmlNode2 As XmlElement, ByVal strProperty2 As String)
         AddNormalLink(xmlLinksRoot, Node.GetSwid(xmlNode1), strProperty1, Node.GetSwid(xmlNode2), strProperty2)
      End Sub

      Public Shared Sub AddNormalLink(ByVal station As VeltaLiaNiagaraStationManager, ByVal strNode1 As String, ByVal strProperty1 As String, ByVal strNode2 As String, ByVal strProperty2 As String)
         AddNormalLink(station.XmlLinks, strNode1, strProperty1, strNode2, strProperty2)
      End Sub

      ''' <summary>
      ''' Every other normal-link overload ends here. Both swids get a leading "/" if missing. The
      ''' link is appended to the root first and then filled in the fixed child order type, node1,
      ''' property1, node2, property2.
      ''' </summary>
      Public Shared Sub AddNormalLink(ByVal xmlLinksRoot As XmlElement, ByVal strNode1 As String, ByVal strProperty1 As String, ByVal strNode2 As String, ByVal strProperty2 As String)
         Dim xmlDoc As XmlDocument = xmlLinksRoot.OwnerDocument
         strNode1 = SwString.StrEnsurePrefix(strNode1, "/")
         strNode2 = SwString.StrEnsurePrefix(strNode2, "/")
         Dim xmlNewLink As XmlElement = xmlDoc.CreateElement("link")
         xmlLinksRoot.AppendChild(xmlNewLink)
         AppendNamedNode(xmlNewLink, "type", "normal")
         AppendNamedNode(xmlNewLink, "node1", strNode1)
         AppendNamedNode(xmlNewLink, "property1", strProperty1)
         AppendNamedNode(xmlNewLink, "node2", strNode2)
         AppendNamedNode(xmlNewLink, "property2", strProperty2)
      End Sub

      Public Shared Sub AddSubscriptionLink(ByVal station As VeltaLiaNiagaraStationManager, ByVal strNode1 As String, ByVal strProperty1 As String, ByVal strUrl As String)
         AddSubscriptionLink(station.XmlLinks, strNode1, strProperty1, strUrl)
      End Sub

      Public Shared Sub AddSubscriptionLink(ByVal xmlLinksRoot As XmlElement, ByVal strNode1 As String, ByVal strProperty1 As String, ByVal strUrl As String)
         Dim xmlDoc As XmlDocument = xmlLinksRoot.OwnerDocument

         ' A URL already starting with "/db/" is kept as is; otherwise it gets "/" and then "/db",
         ' so "S/Ahu/Fan.out" becomes "/S/Ahu/Fan.out" and then "/db/S/Ahu/Fan.out". The target is
         ' stored in a single "url" child instead of node2 and property2.
         If (strUrl.StartsWith("/db/") = False) Then
            strUrl = SwString.StrEnsurePrefix(strUrl, "/")
            strUrl = SwString.StrEnsurePrefix(strUrl, "/db")
         End If
         strNode1 = SwString.StrEnsurePrefix(strNode1, "/")

         Dim xmlNewLink As XmlElement = xmlDoc.CreateElement("link")
         xmlLinksRoot.AppendChild(xmlNewLink)
         AppendNamedNode(xmlNewLink, "type", "externalSubscription")
         AppendNamedNode(xmlNewLink, "node1", strNode1)
         AppendNamedNode(xmlNewLink, "property1", strProperty1)
         AppendNamedNode(xmlNewLink, "url", strUrl)
      End Sub

      Public Shared Sub AddSubscriptionLink(ByVal xmlLinksRoot As XmlElement, ByVal xmlNode1 As XmlElement, ByVal strProperty1 As String, ByVal strUrl As String)
         AddSubscriptionLink(xmlLinksRoot, Node.GetSwid(xmlNode1), strProperty1, strUrl)
      End Sub

      Public Shared Sub AddSubscriptionLink(ByVal xmlLinksRoot As XmlElement, ByVal xmlNode1 As XmlElement, ByVal strProperty1 As String, ByVal xmlNode2 As XmlElement, ByVal strProperty2 As String)
         ' Builds the URL from the second node's swid and property, and it then passes through the
         ' "/db/" check in the string overload.
         Dim strUrl As String = "/db" & Node.GetSwid(xmlNode2) & "." & strProperty2
         AddSubscriptionLink(xmlLinksRoot, Node.GetSwid(xmlNode1), strProperty1, strUrl)
      End Sub

      Public Shared Sub AddTriggerLink(ByVal xmlNodeInput As XmlElement, ByVal strPropertyInput As String, ByVal xmlNodeOutput As XmlElement, ByVal strPropertyOutput As String)
         AddTriggerLink(xmlNodeInput, strPropertyInput, Node.GetSwid(xmlNodeOutput) & "." & strPropertyOutput)
      End Sub

      ''' <summary>
      ''' Trigger links are appended under the document element rather than GetLinksRoot. Node1 and
      ''' node2 are written without the "/" prefixing that the normal-link path applies.
      ''' </summary>
      Public Shared Sub AddTriggerLink(ByVal xmlNode As XmlElement, ByVal strProperty As String, ByVal strSwidExDest As String)
         Dim xmlDoc As XmlDocument = xmlNode.OwnerDocument
         Dim xmlLinksRoot As XmlElement = xmlDoc.DocumentElement
         Dim strSwidDest As String = String.Empty
         Dim strPropertyDest As String = String.Empty
         Swid.ParseSwidEx(strSwidExDest, strSwidDest, strPropertyDest)

         Dim xmlNewLink As XmlElement = xmlDoc.CreateElement("link")
         xmlLinksRoot.AppendChild(xmlNewLink)
         AppendNamedNode(xmlNewLink, "type", "trigger")
         AppendNamedNode(xmlNewLink, "node1", Node.GetSwid(xmlNode))
         AppendNamedNode(xmlNewLink, "property1", strProperty)
         AppendNamedNode(xmlNewLink, "node2", strSwidDest)
         AppendNamedNode(xmlNewLink, "property2", strPropertyDest)
      End Sub

      ''' <summary>
      ''' Links live in the parent of the station node found by Document.GetStationNode, so they sit
      ''' beside the station element rather than inside it.
      ''' </summary>
      Public Shared Function GetLinksRoot(ByVal xmlNode As XmlElement) As XmlElement
         Dim xmlStation As XmlElement = Document.GetStationNode(xmlNode.OwnerDocument)
         Return ParentElement(xmlStation)
      End Function

      ' Add a link between two nodes
      Public Shared Sub AddLonNetBindLink(ByVal xmlLinksRoot As XmlElement, ByVal strNode1 As String, ByVal strProperty1 As String, ByVal strNode2 As String, ByVal strProperty2 As String)
         Dim xmlDoc As XmlDocument = xmlLinksRoot.OwnerDocument
         strNode1 = SwString.StrEnsurePrefix(strNode1, "/")
         strNode2 = SwString.StrEnsurePrefix(strNode2, "/")

         Dim xmlNewLink As XmlElement = xmlDoc.CreateElement("link")
         xmlLinksRoot.AppendChild(xmlNewLink)
         AppendNamedNode(xmlNewLink, "type", "lonNetBind")
         AppendNamedNode(xmlNewLink, "node1", strNode1)
         AppendNamedNode(xmlNewLink, "property1", strProperty1)
         AppendNamedNode(xmlNewLink, "node2", strNode2)
         AppendNamedNode(xmlNewLink, "property2", strProperty2)
      End Sub

      ' Add a link between two nodes
      Public Shared Sub AddLonLocalBindLink(ByVal xmlLinksRoot As XmlElement, ByVal strNode1 As String, ByVal strProperty1 As String, ByVal strNode2 As String, ByVal strProperty2 As String, Optional ByVal strServiceLevel As String = "standard")
         ' The layout matches a normal link except for the extra "serviceLevel" child, written
         ' right after "type", which defaults to "standard".
         Dim xmlDoc As XmlDocument = xmlLinksRoot.OwnerDocument
         strNode1 = SwString.StrEnsurePrefix(strNode1, "/")
         strNode2 = SwString.StrEnsurePrefix(strNode2, "/")
         Dim xmlNewLink As XmlElement = xmlDoc.CreateElement("link")
         xmlLinksRoot.AppendChild(xmlNewLink)
         AppendNamedNode(xmlNewLink, "type", "lonLocalBind")
         AppendNamedNode(xmlNewLink, "serviceLevel", strServiceLevel)
         AppendNamedNode(xmlNewLink, "node1", strNode1)
         AppendNamedNode(xmlNewLink, "property1", strProperty1)
         AppendNamedNode(xmlNewLink, "node2", strNode2)
         AppendNamedNode(xmlNewLink, "property2", strProperty2)
      End Sub

      ' Add a link between two nodes
      Public Shared Sub AddLonLocalBindLink(ByVal xmlLinksRoot As XmlElement, ByVal xmlNode1 As XmlElement, ByVal strProperty1 As String, ByVal xmlNode2 As XmlElement, ByVal strProperty2 As String, Optional ByVal strServiceLevel As String = "standard")
         AddLonLocalBindLink(xmlLinksRoot, Node.GetSwid(xmlNode1), strProperty1, Node.GetSwid(xmlNode2), strProperty2, strServiceLevel)
      End Sub

      ' Add a link between two nodes
      Public Shared Sub AddLonLocalBindLink(ByVal xmlNode As XmlElement, ByVal strProperty As String, ByVal strSwidExDest As String)
         Dim strSwidDest As String = String.Empty
         Dim strPropertyDest As String = String.Empty
         Swid.ParseSwidEx(strSwidExDest, strSwidDest, strPropertyDest)
         ' Parses the swidEx destination, takes the root from GetLinksRoot and always uses the
         ' "standard" service level.
         AddLonLocalBindLink(GetLinksRoot(xmlNode), Node.GetSwid(xmlNode), strProperty, strSwidDest, strPropertyDest, "standard")
      End Sub

      ' Add a link between two nodes
      Public Shared Sub AddUiLink(ByVal xmlDest As XmlElement, ByVal strPropertyDest As String, ByVal xmlGx As XmlElement, Optional ByVal strPropertyGx As String = "binding")
         ' In ui links the data point is node1 and the graphic element xmlGx is node2, so the
         ' "destination" here is the source side of the stored link. strPropertyGx defaults to
         ' "binding".
         AddUiLink(Node.GetSwid(xmlDest), strPropertyDest, xmlGx, strPropertyGx)
      End Sub

      ' Add a link between two nodes
      Public Shared Sub AddUiLink(ByVal strDestSwidEx As String, ByVal xmlGx As XmlElement, Optional ByVal strPropertyGx As String = "binding")
         Dim strDestSwid As String = String.Empty
         Dim strDestProperty As String = String.Empty
         Swid.ParseSwidEx(strDestSwidEx, strDestSwid, strDestProperty)
         AddUiLink(strDestSwid, strDestProperty, xmlGx, strPropertyGx)
      End Sub

      ' Add a link between two nodes
      Public Shared Sub AddUiLink(ByVal strDestSwid As String, ByVal strDestProperty As String, ByVal xmlGx As XmlElement, Optional ByVal strPropertyGx As String = "binding")
         Dim xmlDoc As XmlDocument = xmlGx.OwnerDocument
         Dim xmlLinksRoot As XmlElement = xmlDoc.DocumentElement
         strDestSwid = SwString.StrEnsurePrefix(strDestSwid, "/")
         Dim strGxSwid As String = Node.GetSwid(xmlGx)

         ' When the graphic and the point are in different stations, no ui link is written.
         ' Instead the graphic's property subscribes to the point's swid.property, and
         ' AddSubscriptionLink adds the "/db" prefix.
         If Swid.GetStationName(strGxSwid) <> Swid.GetStationName(strDestSwid) Then
            Const SwidExSeparator As String = "."
            Dim strDestSwidEx As String = strDestSwid & SwidExSeparator & strDestProperty
            AddSubscriptionLink(GetLinksRoot(xmlGx), xmlGx, strPropertyGx, strDestSwidEx)
            Exit Sub
         End If

         ' Same-station ui links are appended under the document element. The destination swid has
         ' its "/" prefix ensured, but the graphic's swid is written as GetSwid returns it.
         Dim xmlNewLink As XmlElement = xmlDoc.CreateElement("link")
         xmlLinksRoot.AppendChild(xmlNewLink)
         AppendNamedNode(xmlNewLink, "type", "ui")
         AppendNamedNode(xmlNewLink, "node1", strDestSwid)
         AppendNamedNode(xmlNewLink, "property1", strDestProperty)
         AppendNamedNode(xmlNewLink, "node2", strGxSwid)
         AppendNamedNode(xmlNewLink, "property2", strPropertyGx)
      End Sub

   End Class
End Class
End Namespace
