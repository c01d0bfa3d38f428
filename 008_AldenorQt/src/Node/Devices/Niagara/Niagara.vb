' Builds and edits the XML of a station file. Shared factory methods add GCM, annotation and
' setpoint nodes under a parent element. Each one first calls Node.CreateNode and then writes
' values into the properties element that comes back through the ByRef argument. Services finds
' service elements under the station's "services" child. NodeList reports duplicate node names and
' gives every node a name made unique by adding parent levels. VeltaLiaNiagaraXmlFileLink keeps
' the fields of one link element in properties and writes changes back to the XML, while
' VeltaLiaNiagaraXmlFileLinkList gathers every link of a document and applies rename or move
' updates to all of them.
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.HttpUtility
Imports System.Windows.Forms
Imports System.Xml
Imports Aldenor.Data

Imports Aldenor.Utilities
Imports Aldenor.Xml

Namespace Node.Devices.Niagara


	Partial Public Class VeltaLiaNiagaraXmlFile

		Partial Public Class Aldenor

			Partial Public Class Gcm
				''' <summary>
				''' Writes each name/value pair from params.GcmParameterAttributeValues as child
				''' text of xmlProperties after Node.CreateNode has run. The caller therefore gets
				''' back, through xmlProperties, the element that holds these values. The return
				''' value is the node from CreateNode, not the properties element.
				''' </summary>
				Public Shared Function CreateGcmBlock(
				 ByVal xmlParent As XmlElement,
				 ByVal params As GcmBlockParams,
				 ByRef xmlProperties As XmlElement) As XmlElement
					' Create the core GCM node
					Dim xmlGcm As XmlElement = Node.CreateNode(xmlParent, params, xmlProperties)

					' Add the default attribute values for the GCM block
					Dim objGcmParameter As SwParameter
					' Pairs are written in collection order. An empty collection leaves only what
					' Node.CreateNode produced.
					For Each objGcmParameter In params.GcmParameterAttributeValues
						SwXml.SetChildNodeText(xmlProperties, objGcmParameter.ParameterName, objGcmParameter.ParameterValue, True)
					Next

					' Return the main element node
					Return xmlGcm
				End Function

				''' <summary>
				''' Parameter object for CreateGcmBlock. Callers add entries to
				''' GcmParameterAttributeValues after construction and before passing it in.
				''' </summary>
				Public Class GcmBlockParams
					Inherits Node.NodeParams

					Public GcmParameterAttributeValues As SwParameterCollection

					Public Sub New(ByVal strNodeName As String, ByVal strBlockName As String, ByVal intX As Integer, ByVal intY As Integer, Optional ByVal strRelease As String = "")
						' The block name is appended to the GCM class prefix. For example, "Pid"
						' gives "tridiumx.aldenor.gcm.Pid".
						MyBase.New(strNodeName, "tridiumx.aldenor.gcm." & strBlockName, intX, intY, "aldenor", strRelease)
						' Each instance gets its own empty collection, so values added for one
						' block never show up on another.
						GcmParameterAttributeValues = New SwParameterCollection
					End Sub
				End Class
			End Class

			Public Class Objects
				''' <summary>
				''' Uses the CreateNode overload that takes name, class, module and position
				''' separately. It then writes up to four messages as Message1 to Message4.
				''' </summary>
				Public Shared Function CreateAnnotation(ByVal strNodeName As String, ByVal xmlParent As XmlElement, ByVal intX As Integer, ByVal intY As Integer, ByVal strMessages() As String, ByRef xmlProperties As XmlElement) As XmlElement
					Dim xmlNode As XmlElement = Node.CreateNode(xmlParent, strNodeName, "tridiumx.aldenor.objects.Annotation", "aldenor", intX, intY, "", xmlProperties)
					Dim i As Integer
					' The upper bound is the smaller of the last index and 3. Six messages give
					' indexes 0 to 3, two give 0 to 1, and an empty array gives -1, so the loop
					' body does not run.
					For i = 0 To System.Math.Min(strMessages.Length - 1, 3)
						' Numbering is one-based. Empty entries are skipped but keep their slot,
						' so {"a", "", "c"} writes Message1 and Message3. In VB, Nothing compares
						' equal to String.Empty, so Nothing entries are skipped as well.
						If strMessages(i) <> String.Empty Then SwXml.SetChildNodeText(xmlProperties, "Message" & (i + 1), strMessages(i), True)
					Next
					Return xmlNode
				End Function
			End Class

			Public Class Sw
				''' <summary>
				''' Parameter object for CreateSwAnalogSetpointNode. The field defaults are what
				''' gets written when a caller leaves a field alone, for example an override range
				''' of 0 to 100.
				''' </summary>
				Public Class SwAnalogSetpointParams
					Inherits Node.NodeParams
					Public CommandTagSetDefaultValue As String = String.Empty
					Public CommandTagSetOverrideValue As String = String.Empty
					Public CommandTagClearOverride As String = String.Empty
					Public CommandTagSetOverrideTimer As String = String.Empty
					Public CommandTagSetOverrideForever As String = String.Empty
					''' <summary>
					''' Written only when True. When it is False, no ForceIsOverrideToTrue element
					''' is added at all.
					''' </summary>
					Public ForceIsOverrideToTrue As Boolean
					Public DefaultInput As Double
					Public OverrideValue As Double
					Public ShowTimerCyclesTotal As Integer = 0
					Public ShowTimerCyclesOn As Integer = 0
					Public MinOverrideValue As Double = 0
					Public MaxOverrideValue As Double = 100

					Public Sub New()

					End Sub

					Public Sub New(ByVal strNodeName As String, ByVal intX As Integer, ByVal intY As Integer)
						MyBase.New(strNodeName, "tridiumx.aldenor.sw.SwAnalogSetpoint", intX, intY, "coreRuntime", "")
					End Sub

					''' <summary>
					''' Optional arguments left out reset their tags to "", which replaces any
					''' values set earlier. Passing only the first two arguments therefore clears
					''' the other three tags.
					''' </summary>
					Public Sub SetCommandTags(ByVal strSetDefaultValue As String, ByVal strSetOverrideValue As String, Optional ByVal strClearOverride As String = "", Optional ByVal strSetOverrideTimer As String = "", Optional ByVal strSetOverrideForever As String = "")
						Me.CommandTagSetDefaultValue = strSetDefaultValue
						Me.CommandTagSetOverrideValue = strSetOverrideValue
						Me.CommandTagClearOverride = strClearOverride
						Me.CommandTagSetOverrideTimer = strSetOverrideTimer
						Me.CommandTagSetOverrideForever = strSetOverrideForever
					End Sub
				End Class

				''' <summary>
				''' Binary counterpart of SwAnalogSetpointParams. It has separate active and
				''' inactive tags and no override range, since its values are Boolean.
				''' </summary>
				Public Class SwBinarySetpointParams
					Inherits Node.NodeParams
					Public CommandTagSetDefaultActive As String = String.Empty
					Public CommandTagSetDefaultInactive As String = String.Empty
					Public CommandTagSetOverrideActive As String = String.Empty
					Public CommandTagSetOverrideInactive As String = String.Empty
					Public CommandTagClearOverride As String = String.Empty
					Public CommandTagSetOverrideTimer As String = String.Empty
					Public CommandTagSetOverrideForever As String = String.Empty
					Public ForceIsOverrideToTrue As Boolean
					Public DefaultInput As Boolean
					Public OverrideValue As Boolean
					Public ShowTimerCyclesTotal As Integer = 0
					Public ShowTimerCyclesOn As Integer = 0

					Public Sub New()

					End Sub

					Public Sub New(ByVal strNodeName As String, ByVal intX As Integer, ByVal intY As Integer)
						MyBase.New(strNodeName, "tridiumx.aldenor.sw.SwBinarySetpoint", intX, intY, "coreRuntime", "")
					End Sub

					''' <summary>
					''' Sets all seven tags in one call. As in the analog version, any optional
					''' argument left out resets its tag to "".
					''' </summary>
					Public Sub SetCommandTags(ByVal strSetDefaultActive As String, ByVal strSetDefaultInactive As String, ByVal strSetOverrideActive As String, ByVal strSetOverrideInactive As String, Optional ByVal strClearOverride As String = "", Optional ByVal strSetOverrideTimer As String = "", Optional ByVal strSetOverrideForever As String = "")
						Me.CommandTagSetDefaultActive = strSetDefaultActive
						Me.CommandTagSetDefaultInactive = strSetDefaultInactive
						Me.CommandTagSetOverrideActive = strSetOverrideActive
						Me.CommandTagSetOverrideInactive = strSetOverrideInactive
						Me.CommandTagClearOverride = strClearOverride
						Me.CommandTagSetOverrideTimer = strSetOverrideTimer
						Me.CommandTagSetOverrideForever = strSetOverrideForever
					End Sub
				End Class

				''' <summary>
				''' Adds a commandTags element under the properties element and puts the five tags
				''' in it. The scalar settings go directly under the properties element itself.
				''' </summary>
				Public Shared Function CreateSwAnalogSetpointNode(ByVal xmlParent As XmlElement, ByVal params As SwAnalogSetpointParams, ByRef xmlProperties As XmlElement) As XmlElement
					' Create default node
					Dim xmlNode As XmlElement = Node.CreateNode(xmlParent, params, xmlProperties)

					' Add the commands
					Dim xmlCommands As XmlElement
					xmlCommands = SwXml.CreateChildElementNode(xmlProperties, "commandTags")
					' Each tag is written even when it is still String.Empty.
					SwXml.SetChildNodeText(xmlCommands, "setDefaultValue", params.CommandTagSetDefaultValue, True)
					SwXml.SetChildNodeText(xmlCommands, "setOverrideValue", params.CommandTagSetOverrideValue, True)
					SwXml.SetChildNodeText(xmlCommands, "clearOverride", params.CommandTagClearOverride, True)
					SwXml.SetChildNodeText(xmlCommands, "setOverrideTimer", params.CommandTagSetOverrideTimer, True)
					SwXml.SetChildNodeText(xmlCommands, "setOverrideForever", params.CommandTagSetOverrideForever, True)
					If params.ForceIsOverrideToTrue Then SwXml.SetChildNodeText(xmlProperties, "ForceIsOverrideToTrue", "true", True)
					' The invariant culture keeps a decimal point, so 12.5 becomes "12.5" even
					' where the current culture would write "12,5". The override range values
					' below are formatted the same way.
					SwXml.SetChildNodeText(xmlProperties, "defaultInput", params.DefaultInput.ToString(System.Globalization.CultureInfo.InvariantCulture), True)
					SwXml.SetChildNodeText(xmlProperties, "OverrideValue", params.OverrideValue.ToString(System.Globalization.CultureInfo.InvariantCulture), True)
					SwXml.SetChildNodeText(xmlProperties, "ShowTimerCyclesTotal", params.ShowTimerCyclesTotal.ToString, True)
					SwXml.SetChildNodeText(xmlProperties, "ShowTimerCyclesOn", params.ShowTimerCyclesOn.ToString, True)
					SwXml.SetChildNodeText(xmlProperties, "MinOverrideValue", params.MinOverrideValue.ToString(System.Globalization.CultureInfo.InvariantCulture), True)
					SwXml.SetChildNodeText(xmlProperties, "MaxOverrideValue", params.MaxOverrideValue.ToString(System.Globalization.CultureInfo.InvariantCulture), True)

					' Return the main element node
					Return xmlNode
				End Function

				''' <summary>
				''' Same layout as the analog version, but with seven command tags and Boolean
				''' values written in lower case.
				''' </summary>
				Public Shared Function CreateSwBinarySetpointNode(ByVal xmlParent As XmlElement, ByVal params As SwBinarySetpointParams, ByRef xmlProperties As XmlElement) As XmlElement
					' Create default node
					Dim xmlNode As XmlElement = Node.CreateNode(xmlParent, params, xmlProperties)
					Dim xmlCommands As XmlElement

					' Add the commands
					xmlCommands = SwXml.CreateChildElementNode(xmlProperties, "commandTags")
					SwXml.SetChildNodeText(xmlCommands, "setDefaultActive", params.CommandTagSetDefaultActive, True)
					SwXml.SetChildNodeText(xmlCommands, "setDefaultInactive", params.CommandTagSetDefaultInactive, True)
					SwXml.SetChildNodeText(xmlCommands, "setOverrideActive", params.CommandTagSetOverrideActive, True)
					SwXml.SetChildNodeText(xmlCommands, "setOverrideInactive", params.CommandTagSetOverrideInactive, True)
					SwXml.SetChildNodeText(xmlCommands, "clearOverride", params.CommandTagClearOverride, True)
					SwXml.SetChildNodeText(xmlCommands, "setOverrideTimer", params.CommandTagSetOverrideTimer, True)
					SwXml.SetChildNodeText(xmlCommands, "setOverrideForever", params.CommandTagSetOverrideForever, True)
					If params.ForceIsOverrideToTrue Then SwXml.SetChildNodeText(xmlProperties, "ForceIsOverrideToTrue", "true", True)
					' Boolean.ToString gives "True" or "False". ToLower turns these into "true" or
					' "false", which matches the literal written for ForceIsOverrideToTrue.
					SwXml.SetChildNodeText(xmlProperties, "defaultInput", params.DefaultInput.ToString.ToLower, True)
					SwXml.SetChildNodeText(xmlProperties, "OverrideValue", params.OverrideValue.ToString.ToLower, True)
					SwXml.SetChildNodeText(xmlProperties, "ShowTimerCyclesTotal", params.ShowTimerCyclesTotal.ToString, True)
					SwXml.SetChildNodeText(xmlProperties, "ShowTimerCyclesOn", params.ShowTimerCyclesOn.ToString, True)

					' Return the main element node
					Return xmlNode
				End Function
			End Class
		End Class

		Public Class Services
			''' <summary>
			''' Looks for the child of the station element whose name attribute is "services".
			''' </summary>
			Public Shared Function FindServicesNode(ByVal xmlStation As XmlElement) As XmlElement
				' Find the main services node on the station
				Return SwXml.FindChildElementByAttributeValue(xmlStation, "name", "services")
			End Function

			''' <summary>
			''' Two-step lookup: first the services element, then its child whose class attribute
			''' equals strServiceClassName.
			''' </summary>
			Public Shared Function FindServiceNode(ByVal xmlStation As XmlElement, ByVal strServiceClassName As String) As XmlElement
				Dim xmlServices As XmlElement = FindServicesNode(xmlStation)

				' Find the child service node
				Return SwXml.FindChildElementByAttributeValue(xmlServices, "class", strServiceClassName)
			End Function

			''' <summary>
			''' Same lookup as FindServiceNode, but returns every child with a matching class
			''' attribute as a list.
			''' </summary>
			Public Shared Function FindServiceNodes(ByVal xmlStation As XmlElement, ByVal strServiceClassName As String) As List(Of XmlElement)
				Dim xmlServices As XmlElement = FindServicesNode(xmlStation)

				' Find the child service nodes
				Return SwXml.FindChildElementsByAttributeValue(xmlServices, "class", strServiceClassName, Nothing)
			End Function
		End Class

		Public Class NodeList
			''' <summary>
			''' Returns each composite name that occurs more than once among listXmlNodes. Names are
			''' built with intParentNameLevels parent levels.
			''' </summary>
			Public Shared Function DuplicateNodeNames(ByVal listXmlNodes As List(Of System.Xml.XmlElement), ByVal intParentNameLevels As Integer) As List(Of String)
				Dim listNames As New List(Of String)
				Dim listDuplicateNames As New List(Of String)
				Dim xmlNode As System.Xml.XmlElement
				For Each xmlNode In listXmlNodes
					Dim objNode As New VeltaLiaNiagaraNodeWrapper(xmlNode)
					' The composite name comes from the wrapper's default member for the given
					' number of parent levels.
					Dim strThisCompositeName = objNode(intParentNameLevels)
					If listNames.Contains(strThisCompositeName) Then
						' Each duplicate is reported once, no matter how many times it occurs, in
						' the order of its second occurrence. For example, X, Y, X, Y, X gives [X,
						' Y].
						If Not listDuplicateNames.Contains(strThisCompositeName) Then listDuplicateNames.Add(strThisCompositeName)
					Else
						listNames.Add(strThisCompositeName)
					End If
				Next
				Return listDuplicateNames
			End Function

			''' <summary>
			''' Pairs an XML node with its current candidate name. ParentNameLevels records the
			''' level that produced the name and stays 0 for nodes whose plain name was already
			''' unique.
			''' </summary>
			Public Class UniqueNodeNameListElement
				Public XmlNode As XmlElement = Nothing
				Public UniqueNodeName As String = String.Empty
				Public ParentNameLevels As Integer = 0

				Public Sub New(ByVal xmlNode As XmlElement, ByVal strUniqueNodeName As String)
					Me.XmlNode = xmlNode
					Me.UniqueNodeName = strUniqueNodeName
				End Sub
			End Class

			Public Class UniqueNodeNameList
				Inherits List(Of UniqueNodeNameListElement)

				''' <summary>
				''' Linear search that returns the first element with an equal name, or Nothing.
				''' Each lookup scans the whole list.
				''' </summary>
				Public Function FindByUniqueName(ByVal strUniqueName As String) As UniqueNodeNameListElement
					Dim objElement As UniqueNodeNameListElement
					For Each objElement In Me
						If objElement.UniqueNodeName = strUniqueName Then Return objElement
					Next
					Return Nothing
				End Function

				''' <summary>
				''' Replaces every element's name with the one built for the new level, instead of
				''' adding to the previous name, and stores the level.
				''' </summary>
				Public Sub SetParentNameLevels(ByVal intParentNameLevels As Integer)
					For Each objElement As UniqueNodeNameListElement In Me
						objElement.ParentNameLevels = intParentNameLevels
						Dim objXmlNode As New VeltaLiaNiagaraNodeWrapper(objElement.XmlNode)
						objElement.UniqueNodeName = objXmlNode(intParentNameLevels)
					Next
				End Sub
			End Class

			''' <summary>
			''' Gives every node a name that no other node in the result shares. Plain names are
			''' tried first; nodes that clash are then renamed with one more parent level per round.
			''' </summary>
			Public Shared Function GetUniqueNodeNameList(ByVal listXmlNodes As List(Of System.Xml.XmlElement)) As UniqueNodeNameList
				Dim objFinal As New UniqueNodeNameList
				Dim objNames As New UniqueNodeNameList

				' Build initial complete list with all names
				Dim xmlNode As XmlElement
				For Each xmlNode In listXmlNodes
					Dim strNodeName = Node.GetName(xmlNode)
					Dim objElement As New UniqueNodeNameListElement(xmlNode, strNodeName)
					' objFinal holds names seen once so far, and objNames holds every node whose
					' plain name clashes. For plain names X, Y, X, X, the second X moves the first
					' one out of objFinal, and both go to objNames with the third X. That leaves
					' objFinal [Y] and objNames [X, X, X].
					If objNames.FindByUniqueName(strNodeName) IsNot Nothing Then
						objNames.Add(objElement)
					Else
						Dim objFind = objFinal.FindByUniqueName(strNodeName)
						If objFind IsNot Nothing Then
							objFinal.Remove(objFind)
							objNames.Add(objFind)
							objNames.Add(objElement)
						Else
							objFinal.Add(objElement)
						End If
					End If
				Next

				' Now we need to resolve nodes that have the same name but are under different parents
				Dim objFindDuplicates As UniqueNodeNameList
				' Each round rebuilds names for the still-clashing nodes only. It sorts them into
				' objSolvedDuplicates, which are unique this round, and objFindDuplicates, which
				' still clash.
				For intParentNameLevels As Integer = 1 To 20
					objNames.SetParentNameLevels(intParentNameLevels)
					Dim objSolvedDuplicates As New UniqueNodeNameList
					objFindDuplicates = New UniqueNodeNameList
					For Each objNameElement In objNames
						' A new name that is already in the result clashes. So does one that an
						' earlier element of this round already failed with.
						If objFinal.FindByUniqueName(objNameElement.UniqueNodeName) IsNot Nothing Then
							objFindDuplicates.Add(objNameElement)
						ElseIf objFindDuplicates.FindByUniqueName(objNameElement.UniqueNodeName) IsNot Nothing Then
							objFindDuplicates.Add(objNameElement)
						Else
							' Two elements of this round that reach the same name both move to the
							' clash list. The earlier one is taken back out of the solved list.
							Dim objGetDuplicate = objSolvedDuplicates.FindByUniqueName(objNameElement.UniqueNodeName)
							If objGetDuplicate IsNot Nothing Then
								objSolvedDuplicates.Remove(objGetDuplicate)
								objFindDuplicates.Add(objGetDuplicate)
								objFindDuplicates.Add(objNameElement)
							Else
								objSolvedDuplicates.Add(objNameElement)
							End If
						End If

					Next
					' Only names that clash with nothing are added, so names already in objFinal
					' are never changed by later rounds.
					For Each objElement In objSolvedDuplicates
						objFinal.Add(objElement)
					Next
					' Stops once a round leaves no clashes. Nodes still clashing after level 20
					' are not added, so the result can hold fewer elements than listXmlNodes.
					If objFindDuplicates.Count = 0 Then Exit For
					' The next round retries only the clashing elements, with one more parent
					' level.
					objNames = objFindDuplicates
				Next

				Return objFinal
			End Function
		End Class
	End Class

	''' <summary>
	''' Holds the fields of one link element as properties, together with the element itself, so
	''' edits can be written back.
	''' </summary>
	Public Class VeltaLiaNiagaraXmlFileLink
		Public Property XmlLink As XmlElement
		Public Property Type As String
		Public Property Node1 As String
		Public Property Property1 As String
		Public Property Node2 As String
		Public Property Property2 As String
		Public Property SubscriptionUrl As String

		''' <summary>
		''' When boolParseLink is False, the properties stay Nothing until ParseLink is called.
		''' </summary>
		Public Sub New(ByVal xmlLinkNode As XmlElement, Optional ByVal boolParseLink As Boolean = True)

			Me.XmlLink = xmlLinkNode
			If boolParseLink Then ParseLink()

		End Sub

		''' <summary>
		''' Fills the properties from the link's child elements. The Update methods write only the
		''' XML, so call this again to see their changes in the properties.
		''' </summary>
		Public Sub ParseLink()
			Me.Type = SwXml.GetChildNodeText(Me.XmlLink, "type", "")
			Me.Node1 = SwXml.GetChildNodeText(Me.XmlLink, "node1", "")
			Me.Property1 = SwXml.GetChildNodeText(Me.XmlLink, "property1", "")
			Me.Node2 = SwXml.GetChildNodeText(Me.XmlLink, "node2", "")
			Me.Property2 = SwXml.GetChildNodeText(Me.XmlLink, "property2", "")
			Me.SubscriptionUrl = SwXml.GetChildNodeText(Me.XmlLink, "url", "")
		End Sub

		Public Function IsExternalSubscriptionLink() As Boolean
			Return Me.Type = "externalSubscription"
		End Function

		Public Function IsExternalSubscriptionLinkTo(ByVal strStationName As String) As Boolean
			' The slash after the station name keeps stations with the same prefix apart. For
			' station "S1", "/db/S1/x" matches but "/db/S10/x" does not.
			Return Me.Type = "externalSubscription" AndAlso Me.SubscriptionUrl.StartsWith("/db/" & strStationName & "/")
		End Function

		Public Function IsCompositeLink() As Boolean
			Return Me.Type = "composite"
		End Function

		Public Function IsLonCompositeLink() As Boolean
			Return Me.Type = "lonComposite"
		End Function

		Public Function IsAnyCompositeLink() As Boolean
			' True for either of the two composite link types.
			Return Me.IsCompositeLink OrElse Me.IsLonCompositeLink
		End Function

		''' <summary>
		''' Changes only the XML. Me.Type keeps its old value until ParseLink runs again.
		''' </summary>
		Public Sub UpdateType(ByVal strType As String)
			SwXml.SetChildNodeText(Me.XmlLink, "type", strType, False)
		End Sub

		Public Sub UpdateNode1(ByVal strNode1 As String, ByVal strProperty1 As String)
			SwXml.SetChildNodeText(Me.XmlLink, "node1", strNode1, False)
			SwXml.SetChildNodeText(Me.XmlLink, "property1", strProperty1, False)
		End Sub

		Public Sub UpdateNode2(ByVal strNode2 As String, ByVal strProperty2 As String)
			SwXml.SetChildNodeText(Me.XmlLink, "node2", strNode2, False)
			SwXml.SetChildNodeText(Me.XmlLink, "property2", strProperty2, False)
		End Sub

		Public Sub UpdateSubscriptionUrl(ByVal strUrl As String)
			SwXml.SetChildNodeText(Me.XmlLink, "url", strUrl, False)
		End Sub

		''' <summary>
		''' A ui link matches when either end is exactly "/" plus the page swid or lies below it.
		''' For swid "g1", "/g1" and "/g1/a" match, but "/g10" does not.
		''' </summary>
		Public Function IsUiLinkToGxPage(ByVal strGxPageSwid As String) As Boolean
			If (Me.Type = "ui") Then
				If Me.Node1.StartsWith("/" & strGxPageSwid & "/") Then
					Return True
				ElseIf Me.Node1 = "/" & strGxPageSwid Then
					Return True
				ElseIf Me.Node2.StartsWith("/" & strGxPageSwid & "/") Then
					Return True
				ElseIf Me.Node2 = "/" & strGxPageSwid Then
					Return True
				Else
					Return False
				End If
			Else
				' In a Boolean function, Nothing becomes False, so non-ui links report False.
				Return Nothing
			End If
		End Function

		''' <summary>
		''' Builds "node1.property1 --&gt; url"; for example, node "/a", property "out" and url
		''' "/db/S/b" give "/a.out --&gt; /db/S/b".
		''' </summary>
		Public Function FormatExternalSubscriptionLink() As String
			Return Me.Node1 & "." & Me.Property1 & " --> " & Me.SubscriptionUrl
		End Function

		''' <summary>
		''' Swid.UpdateForRenamedNode returns the adjusted path and sets the flag through its ByRef
		''' argument. The XML is written only for an end that changed, and the cached property is
		''' kept in step.
		''' </summary>
		Public Function UpdateForRenamedNode(ByVal strOriginalSwidOfRenamedNode As String, ByVal strNewSwidOfRenamedNode As String) As Boolean
			Dim boolUpdated1 As Boolean = False
			Me.Node1 = VeltaLiaNiagaraXmlFile.Swid.UpdateForRenamedNode(Me.Node1, strOriginalSwidOfRenamedNode, strNewSwidOfRenamedNode, boolUpdated1)
			If boolUpdated1 Then SwXml.SetChildNodeText(Me.XmlLink, "node1", Me.Node1, False)
			Dim boolUpdated2 As Boolean = False
			Me.Node2 = VeltaLiaNiagaraXmlFile.Swid.UpdateForRenamedNode(Me.Node2, strOriginalSwidOfRenamedNode, strNewSwidOfRenamedNode, boolUpdated2)
			If boolUpdated2 Then SwXml.SetChildNodeText(Me.XmlLink, "node2", Me.Node2, False)
			' Both ends have already been processed before OrElse runs, so a change to node1 does
			' not stop node2 from being updated.
			Return boolUpdated1 OrElse boolUpdated2
		End Function

		''' <summary>
		''' Same pattern as UpdateForRenamedNode, using the Swid rule for moved nodes.
		''' </summary>
		Public Function UpdateForMovedNode(ByVal strOriginalSwidOfMovedNode As String, ByVal strNewSwidOfMovedNode As String) As Boolean
			Dim boolUpdated1 As Boolean = False
			Me.Node1 = VeltaLiaNiagaraXmlFile.Swid.UpdateForMovedNode(Me.Node1, strOriginalSwidOfMovedNode, strNewSwidOfMovedNode, boolUpdated1)
			If boolUpdated1 Then SwXml.SetChildNodeText(Me.XmlLink, "node1", Me.Node1, False)
			Dim boolUpdated2 As Boolean = False
			Me.Node2 = VeltaLiaNiagaraXmlFile.Swid.UpdateForMovedNode(Me.Node2, strOriginalSwidOfMovedNode, strNewSwidOfMovedNode, boolUpdated2)
			If boolUpdated2 Then SwXml.SetChildNodeText(Me.XmlLink, "node2", Me.Node2, False)
			Return boolUpdated1 OrElse boolUpdated2
		End Function

		''' <summary>
		''' Same pattern again, using Swid.UpdateForRenamedStation on both ends.
		''' </summary>
		Public Function UpdateForRenamedStation(ByVal strOldStationName As String, ByVal strNewStationName As String) As Boolean
			Dim boolUpdated1 As Boolean = False
			Me.Node1 = VeltaLiaNiagaraXmlFile.Swid.UpdateForRenamedStation(Me.Node1, strOldStationName, strNewStationName, boolUpdated1)
			If boolUpdated1 Then SwXml.SetChildNodeText(Me.XmlLink, "node1", Me.Node1, False)
			Dim boolUpdated2 As Boolean = False
			Me.Node2 = VeltaLiaNiagaraXmlFile.Swid.UpdateForRenamedStation(Me.Node2, strOldStationName, strNewStationName, boolUpdated2)
			If boolUpdated2 Then SwXml.SetChildNodeText(Me.XmlLink, "node2", Me.Node2, False)
			Return boolUpdated1 OrElse boolUpdated2
		End Function
	End Class

	Public Class VeltaLiaNiagaraXmlFileLinkList
		Inherits List(Of VeltaLiaNiagaraXmlFileLink)

		''' <summary>
		''' Starts from Links.GetFirstLink and parses each link as it is added. If there is no first
		''' link, an empty list is returned.
		''' </summary>
		Public Shared Function GetAllLinks(ByVal xmlDoc As XmlDocument) As VeltaLiaNiagaraXmlFileLinkList
			Dim objFinalList As New VeltaLiaNiagaraXmlFileLinkList
			Dim xmlLink As XmlElement = VeltaLiaNiagaraXmlFile.Links.GetFirstLink(xmlDoc)
			Do Until xmlLink Is Nothing
				Dim objLink As New VeltaLiaNiagaraXmlFileLink(xmlLink, True)
				objFinalList.Add(objLink)
				' Every following element sibling of the first link is taken as a link. The walk ends
				' when there is no next element.
				xmlLink = VeltaLiaNiagaraStationManager.NextElementSibling(xmlLink)
			Loop
			Return objFinalList
		End Function

		''' <summary>
		''' Counts links that changed, not ends, so a link updated at both ends adds 1.
		''' </summary>
		Public Function UpdateAllForRenamedNode(ByVal strOriginalSwidOfRenamedNode As String, ByVal strNewSwidOfRenamedNode As String) As Integer
			Dim intUpdated As Integer = 0
			For Each objLink In Me
				If objLink.UpdateForRenamedNode(strOriginalSwidOfRenamedNode, strNewSwidOfRenamedNode) Then intUpdated += 1
			Next
			Return intUpdated
		End Function

		''' <summary>
		''' Same as UpdateAllForRenamedNode, applying the moved-node rule to each link.
		''' </summary>
		Public Function UpdateAllForMovedNode(ByVal strOriginalSwidOfMovedNode As String, ByVal strNewSwidOfMovedNode As String) As Integer
			Dim intUpdated As Integer = 0
			For Each objLink In Me
				If objLink.UpdateForMovedNode(strOriginalSwidOfMovedNode, strNewSwidOfMovedNode) Then intUpdated += 1
			Next
			Return intUpdated
		End Function
	End Class

End Namespace
