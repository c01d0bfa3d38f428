' Keeps the parts list of one engineering node, hands out part IDs, and reports list changes
' through the ListChanged event. Adding and deleting take an update flag, so batch operations can
' skip per-part events and raise one ListChanged at the end. GetPartList and UpdateList walk child
' engineering nodes recursively to reach a whole subtree, and SetEstimateMultiplier uses both.
' SaveToXml and LoadFromXml write and read a Parts element holding the ID counter and one Part
' element per part.
Imports Aldenor.Qt.Node.Engineering
Imports Aldenor.Qt.Node.Graph
Imports System.Xml
Imports Aldenor.Xml

Namespace Node.Parts
Public Class VeltaLiaPartManager

    Private mvarPartList As VeltaLiaPartList = New VeltaLiaPartList
    Private mvarQtNode As VeltaLiaEngineeringNode
    ''' <summary>
    ''' This is the next ID to hand out. It counts downward from -1 and is saved to XML, so IDs keep
    ''' going after a reload.
    ''' </summary>
    Private mvarNewPartId As Integer = -1
    Private mvarIsLoaded As Boolean = False

#Region " Events "
    Public Event ListChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event PartChanged(ByVal sender As Object, ByVal e As PartChangedEventArgs)

    Public Sub RaiseListChangedEvent()
        RaiseEvent ListChanged(Me, New EventArgs())
    End Sub
    Public Sub RaisePartChangedEvent(ByVal qtPart As VeltaLiaPartNode)
        RaiseEvent PartChanged(Me, New PartChangedEventArgs(qtPart))
    End Sub

    Public Class PartChangedEventArgs
        Inherits EventArgs

        Public Part As VeltaLiaPartNode
        Public Sub New(ByVal qtPart As VeltaLiaPartNode)
            Part = qtPart
        End Sub
    End Class

#End Region

    Sub New(ByVal qtn As VeltaLiaEngineeringNode)
        Me.mvarQtNode = qtn
    End Sub
    Public Function QtNode() As VeltaLiaEngineeringNode
        Return Me.mvarQtNode
    End Function

    Public ReadOnly Property PartList() As VeltaLiaPartList
        Get
            Return Me.mvarPartList
        End Get
    End Property

    Public Sub AddPart(ByVal qtPart As VeltaLiaPartNode, Optional ByVal boolUpdate As Boolean = True)

        ' Any ID already on the part is overwritten. The part is also bound to this manager.
        qtPart.PartId.Value = Me.GetNewPartId()
        qtPart.PartManager = Me
        Me.PartList.Add(qtPart)

        If boolUpdate Then
            Me.UpdateList()
        End If

    End Sub

    '##MODEL_SPECIFIC
    Private Function GetNewPartId() As Integer
        ' The counter is decremented and the previous value returned. The first call gives -1 and
        ' leaves -2, the next gives -2, and so on.
        Me.mvarNewPartId -= 1
        Return Me.mvarNewPartId + 1
    End Function

    Public Sub UpdateList(Optional ByVal boolUpdateChildNodes As Boolean = False)

        'We need to notify anybody who cares
        RaiseListChangedEvent()

        If boolUpdateChildNodes Then

            ' Each child is passed True, so the whole subtree of engineering nodes raises
            ' ListChanged.
            For Each childNode As VeltaLiaEngineeringNode In QtNode().GetChildEngineeringNodes

                childNode.PartManager.UpdateList(True)

            Next

        End If

    End Sub


    Public Function DeletePart(ByVal qtPart As VeltaLiaPartNode, Optional ByVal boolUpdate As Boolean = True) As String

        Dim strDeleteMsg As String = String.Empty

        ' A part not in this list is ignored and raises no event.
        If Not Me.PartList.Contains(qtPart) Then
            Return String.Empty
        End If

        Me.PartList.Remove(qtPart)

        If boolUpdate Then
            Me.UpdateList()
        End If

        Return strDeleteMsg

    End Function

    Public Function GetLockedParts(ByVal strLockedToModule As String) As VeltaLiaPartList

        Dim resultList As New VeltaLiaPartList
        Dim allParts As VeltaLiaPartList = Me.GetPartList()

        For Each part As VeltaLiaPartNode In allParts
            ' Matching is an exact string comparison, and only this node's own parts are checked.
            If part.LockedToModule.Value = strLockedToModule Then
                resultList.Add(part)
            End If
        Next

        Return resultList

    End Function

    Public Sub DeleteLockedParts(ByVal strLockedToModule As String, ByVal boolUpdate As Boolean)

        ' The matches are collected into a separate list first, so removing parts does not change
        ' the list being looped over.
        Dim lockedParts As VeltaLiaPartList = Me.GetLockedParts(strLockedToModule)

        For Each part As VeltaLiaPartNode In lockedParts
            ' Events are suppressed for each part, and at most one ListChanged is raised
            ' afterward.
            Me.DeletePart(part, False)
        Next

        If boolUpdate Then
            Me.UpdateList()
        End If

    End Sub

    Public Function GetPartList() As VeltaLiaPartList

        Return Me.PartList

    End Function

    Public Function GetPartList(ByVal boolIncludeChildNodes As Boolean, _
                      Optional ByRef listParts As VeltaLiaPartList = Nothing, _
                      Optional ByVal strRelativePath As String = "") As VeltaLiaPartList

        If Not boolIncludeChildNodes Then
            ' This returns the manager's own list, not a copy.
            Return Me.GetPartList()
        End If

        ' The recursive calls pass the same list by reference, so all levels add into one result.
        If listParts Is Nothing Then
            listParts = New VeltaLiaPartList
        End If

        ' The root call gets "\". Its child gets "\Child" and a grandchild gets
        ' "\Child\Grandchild", so the root's own name never appears in a path.
        If strRelativePath = String.Empty Then
            strRelativePath = "\"
        ElseIf strRelativePath = "\" Then
            strRelativePath = strRelativePath + Me.QtNode().Name.Value
        Else
            strRelativePath = strRelativePath + "\" + Me.QtNode().Name.Value
        End If

        Dim ownParts As VeltaLiaPartList = Me.GetPartList()

        For Each part As VeltaLiaPartNode In ownParts
            ' Each part is stamped with the path of the node it belongs to.
            part.TempRelativePath = strRelativePath
        Next

        listParts.AddRange(ownParts)

        For Each node As VeltaLiaGraphNode In Me.QtNode().GetChildNodes

            If node.IsEngineeringNode Then
                Dim qtEngNode As VeltaLiaEngineeringNode = CType(node, VeltaLiaEngineeringNode)
                qtEngNode.PartManager.GetPartList(boolIncludeChildNodes, listParts, strRelativePath)
            End If

        Next

        Return listParts

    End Function

    Public Sub ClonePartList(ByVal mgrDest As VeltaLiaPartManager)

        ' The clones are appended, so any parts already in the destination stay.
        mgrDest.PartList.AddRange(Me.PartList.Clone())

    End Sub

    Public Sub SetEstimateMultiplier(ByVal dblMultiplier As Double, ByVal boolApplyToChildren As Boolean)

        ' Passing Nothing makes the recursive walk start a fresh list. Without children, the loop
        ' runs over this manager's own list.
        For Each qtPart As VeltaLiaPartNode In Me.GetPartList(boolApplyToChildren, Nothing)
            qtPart.SellPriceMultiplier.Value = dblMultiplier
        Next

        ' When children were changed, their managers raise ListChanged as well.
        Me.UpdateList(boolApplyToChildren)

    End Sub

    Public Sub SaveToXml(ByVal xmlParent As XmlElement)

        Dim strError As String = String.Empty

        Dim xmlPartList As XmlElement = SwXml.CreateChildElementNode(xmlParent, "Parts")
        ' The counter is written so that IDs created after a reload do not repeat saved ones.
        SwXml.SetAttributeValue(xmlPartList, "NewPartId", Me.mvarNewPartId.ToString, True)

        For Each qtPart As VeltaLiaPartNode In Me.PartList
            Dim xmlPart As XmlElement = SwXml.CreateChildElementNode(xmlPartList, "Part")
            SwXml.SetAttributeValue(xmlPart, "PartId", qtPart.PartId.Value.ToString, True)
            qtPart.SaveToXml(xmlPart)
        Next

    End Sub


    Public Function LoadFromXml(ByVal xmlParent As XmlElement) As String

        Dim strError As String = String.Empty

        ' Existing parts are replaced, not merged. No ListChanged is raised here.
        Me.PartList.Clear()

        Dim xmlNewPartId As XmlNode = xmlParent.SelectSingleNode("Parts/@NewPartId")
        ' If the attribute is missing, the counter keeps its current value.
        If xmlNewPartId IsNot Nothing Then
            Me.mvarNewPartId = CInt(xmlNewPartId.InnerText)
        End If

        ' Fill Part List
        Dim xmlPartList As XmlNodeList = xmlParent.SelectNodes("Parts/Part")

        Dim qtPart As VeltaLiaPartNode
        Dim xmlPart As XmlElement
        For Each xmlPart In xmlPartList
            ' A Part element without a PartId gets 0. The ID is set before the part loads its own
            ' content.
            Dim intPartId As Integer = SwXml.GetAttributeInteger(xmlPart, "PartId", 0)
            qtPart = New VeltaLiaPartNode
            qtPart.PartManager = Me
            qtPart.PartId.Value = intPartId
            qtPart.LoadFromXml(xmlPart, True)
            Me.PartList.Add(qtPart)
        Next

        Return strError

    End Function

End Class
End Namespace
