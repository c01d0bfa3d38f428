' Keeps the labor items of one engineering node and works out their hours from that node's parts
' and points. CalculateLaborItems finds or creates four fixed items, one per labor item type it
' uses, clears their factor lists and refills them from the part and point managers.
' GetLaborTotalsAsDataTable reruns that calculation and folds the results into one row per labor
' code, and it can recurse into child nodes so a whole subtree sums into one table. Items added
' through AddLaborItem get descending negative ids from a counter that SaveToXml writes and
' LoadFromXml restores along with the items. ListChanged fires from UpdateList, which can cascade
' down through the child nodes' managers.
Imports System.Xml

Namespace Node.Labor
''' <summary>
''' Every operation reads parts, points, the estimate model and child nodes through QtNode, so
''' QtNode must be set before calculation, totals or cascading updates; the constructor sets it.
''' </summary>
Public Class VeltaLiaLaborItemManager

    ' -------------------------------------------------------------------------
    '                                                        PUBLIC  EVENTS
    ' -------------------------------------------------------------------------

    Public Event ListChanged(sender As Object, e As EventArgs)


    ''' <summary>
    ''' Carries the item whose data changed; the only place that raises LaborItemChanged is
    ''' RaiseLaborItemChangedEvent.
    ''' </summary>
    Public Class LaborItemChangedEventArgs : Inherits EventArgs
        Public LaborItem As VeltaLiaLaborItemNode
        Public Sub New(qtLabor As VeltaLiaLaborItemNode)
            LaborItem = qtLabor
        End Sub
    End Class
    Public Event LaborItemChanged(sender As Object, e As LaborItemChangedEventArgs)

    ' ========================================================================
    '                                               PUBLIC MEMBER VARIABLES
    ' ========================================================================
    ' -------------------------------------------------------------------------
    '                                                  MVARQTNODE
    '
    ' Property Name: QTNode
    ' Summary:       Engineering node of the labor item manager
    ' -------------------------------------------------------------------------
    Private mvarQtNode As Engineering.VeltaLiaEngineeringNode
    Public Property QtNode() As Engineering.VeltaLiaEngineeringNode
        Set(value As Engineering.VeltaLiaEngineeringNode)
            mvarQtNode = value
        End Set
        Get
            Return mvarQtNode
        End Get
    End Property

    ' -------------------------------------------------------------------------
    '                                                  MVARLABORITEMLIST
    '
    ' Property Name: LaborItemList
    ' Summary:       Collection of all the labor items
    ' -------------------------------------------------------------------------
    Private mvarLaborItemList As New VeltaLiaLaborItemList()
    Public Property LaborItemList() As VeltaLiaLaborItemList
        Set(value As VeltaLiaLaborItemList)
            mvarLaborItemList = value
        End Set
        Get
            Return mvarLaborItemList
        End Get
    End Property

    ' -------------------------------------------------------------------------
    '                                                  NEW()
    '
    ' Summary:       Initializes the labor item manager object for a particular engineering node.
    ' -------------------------------------------------------------------------
    Public Sub New(qtNode As Engineering.VeltaLiaEngineeringNode)
        Me.QtNode = qtNode
    End Sub
    ' ========================================================================
    '                                                           FUNCTIONS
    ' ========================================================================
    ' -------------------------------------------------------------------------
    '                                                  ADDLABORITEM()
    '
    ' Summary:       Add a labor item object to the list
    ' -------------------------------------------------------------------------
    Public Sub AddLaborItem(qtLaborItem As VeltaLiaLaborItemNode, Optional boolUpdate As Boolean = True)
        ' Any id the item already had is overwritten, so an item passed here always gets a fresh
        ' id from the counter; LoadFromXml adds items directly so that their saved ids are kept.
        qtLaborItem.LaborItemId.Value = GetNewPointId()
        qtLaborItem.LaborItemManager = Me
        LaborItemList.Add(qtLaborItem)
        ' Pass False when adding many items and call UpdateList once afterwards, so that
        ' ListChanged is not raised once per item.
        If boolUpdate Then
            UpdateList()
        End If

    End Sub

    ' -------------------------------------------------------------------------
    '                                                  RAISELISTCHANGEDEVENT()
    '
    ' Summary:       raises the listchanged event
    ' -------------------------------------------------------------------------
    Public Sub RaiseListChangedEvent()
        RaiseEvent ListChanged(Me, New EventArgs)
    End Sub

    Public Sub RaiseLaborItemChangedEvent(qtLaborItem As VeltaLiaLaborItemNode)
        RaiseEvent LaborItemChanged(Me, New LaborItemChangedEventArgs(qtLaborItem))
    End Sub

    ''' <summary>
    ''' Holds the id that the next GetNewPointId call will hand out. It starts at -1, only moves
    ''' down, and is saved as NewLaborItemId so ids stay unique after a reload.
    ''' </summary>
    Private mvarNewLaborItemId As Integer = -1
    Private mvarIsLoaded As Boolean = False
    ''' <summary>
    ''' Post-decrement: returns the current counter and moves it one lower, so successive calls
    ''' yield -1, -2, -3 and the counter then holds -4.
    ''' </summary>
    Private Function GetNewPointId() As Integer
        mvarNewLaborItemId = mvarNewLaborItemId - 1
        Return mvarNewLaborItemId + 1
    End Function
    ' -------------------------------------------------------------------------
    '                                                  UPDATELIST()
    '
    ' Summary:       updates the list
    ' -------------------------------------------------------------------------
    Public Sub UpdateList(Optional boolUpdateChildNodes As Boolean = False)
        RaiseListChangedEvent()

        ' The recursive call passes True, so the whole subtree of engineering nodes raises
        ' ListChanged, this node first and then each child depth-first.
        If boolUpdateChildNodes Then
            For Each childNode In QtNode.GetChildEngineeringNodes()
                childNode.LaborItemManager.UpdateList(True)
            Next
        End If
    End Sub
    ' -------------------------------------------------------------------------
    '                                                  DELETELABORITEM
    ' Summary:       Deletes a labor item from the labor item list
    ' -------------------------------------------------------------------------
    Public Function DeleteLaborItem(qtLaborItem As VeltaLiaLaborItemNode, Optional boolUpdate As Boolean = True) As String
        Dim strStatus As String = String.Empty
        ' An item not in the list is ignored: nothing is removed and no ListChanged is raised. The
        ' result is an empty string on both paths.
        If Not LaborItemList.Contains(qtLaborItem) Then
            Return String.Empty
        End If

        LaborItemList.Remove(qtLaborItem)

        If boolUpdate Then
            UpdateList()
        End If

        Return strStatus
    End Function

    ' -------------------------------------------------------------------------
    '                                                  CALCULATELABORITEMS()
    '
    ' Summary:       Calculates all the labor item hours
    ' -------------------------------------------------------------------------
    Public Sub CalculateLaborItems()
        '
        ' Startup material labor items
        '
        Dim materialTypicalLaborItem As VeltaLiaLaborItemNode = GetCalculatedLaborItemAndCreateIfNotFound("Material (Typical)", VeltaLiaLaborItemType.MaterialTypical, False)
        ' The not-typical variants are created with IsNotTypical True; GetLaborTotalsAsDataTable
        ' routes items by that flag, not by their type.
        Dim materialNotTypicalLaborItem As VeltaLiaLaborItemNode = GetCalculatedLaborItemAndCreateIfNotFound("Material (Not Typical)", VeltaLiaLaborItemType.MaterialNotTypical, True)

        ' Each part adds its own labor factors, with its quantity as the second argument, to the
        ' typical or not-typical material item according to the part's flag.
        For Each qtPart In QtNode.PartManager.GetPartList
            If Not qtPart.IsNotTypical.Value Then
                materialTypicalLaborItem.LaborFactors.AddLaborFactorValues(qtPart.LaborFactors, qtPart.Quantity.Value)
            Else
                materialNotTypicalLaborItem.LaborFactors.AddLaborFactorValues(qtPart.LaborFactors, qtPart.Quantity.Value)
            End If
        Next
        '
        ' Startup point labor items
        '
        Dim pointTypicalLaborItem As VeltaLiaLaborItemNode = GetCalculatedLaborItemAndCreateIfNotFound("Points (Typical)", VeltaLiaLaborItemType.PointsTypical, False)
        Dim pointNotTypicalLaborItem As VeltaLiaLaborItemNode = GetCalculatedLaborItemAndCreateIfNotFound("Points (Not Typical)", VeltaLiaLaborItemType.PointsNotTypical, True)

        ' Point labor comes from the estimate model, keyed by point type, not from the point
        ' itself; each point adds its type's factors with 1.0 where parts pass their quantity.
        Dim pointLaborFactors As VeltaLiaEngineeringPointLaborFactors = QtNode.EstimateModel.PointLaborFactors
        For Each qtPoint In QtNode.PointManager.GetPointList
            Dim laborFactors As Parts.VeltaLiaLaborCodeFactorList = pointLaborFactors.GetLaborFactorsByPointType(qtPoint.PointType.Value)
            ' Point types with no factors in the estimate model add nothing.
            If laborFactors Is Nothing Then
                Continue For
            End If
            If Not qtPoint.IsNotTypical.Value Then
                pointTypicalLaborItem.LaborFactors.AddLaborFactorValues(laborFactors, 1.0R)
            Else
                pointNotTypicalLaborItem.LaborFactors.AddLaborFactorValues(laborFactors, 1.0R)
            End If
        Next

    End Sub
    ' -------------------------------------------------------------------------
    '                                                  GETCALCULATEDLABORITEMANDCREATEIFNOTFOUND()
    '
    ' Summary:       Create a new labor item if the requested labor item was not found, otherwise clear the items labor factors.
    ' -------------------------------------------------------------------------
    Public Function GetCalculatedLaborItemAndCreateIfNotFound(strName As String, intLaborItemType As VeltaLiaLaborItemType, boolIsNotTypical As Boolean) As VeltaLiaLaborItemNode
        ' The lookup is by type only. The name and IsNotTypical arguments apply only when a new
        ' item is created and never overwrite an existing one.
        Dim qtLaborItem As VeltaLiaLaborItemNode = LaborItemList.FindByLaborItemType(intLaborItemType)

        If qtLaborItem Is Nothing Then
            ' Creation goes through AddLaborItem with update on, so each new item gets a fresh id
            ' and raises ListChanged; finding an existing item raises nothing.
            qtLaborItem = NewLaborItem(strName, intLaborItemType, boolIsNotTypical)
        Else
            ' Clearing keeps recalculation from stacking: without it, each CalculateLaborItems
            ' call would add the same part and point factors on top of the previous totals.
            qtLaborItem.LaborFactors.Clear()
        End If
        Return qtLaborItem
    End Function

    ' -------------------------------------------------------------------------
    '                                               NEWLABORITEM()
    '
    ' Summary:       Creates and returns a new labor item node
    ' -------------------------------------------------------------------------
    Public Function NewLaborItem(strName As String, intLaborItemType As VeltaLiaLaborItemType, boolIsNotTypical As Boolean) As VeltaLiaLaborItemNode
        Dim qtLaborItem As New VeltaLiaLaborItemNode
        qtLaborItem.LaborItemManager = Me
        qtLaborItem.Name.Value = strName
        qtLaborItem.LaborItemType.Value = intLaborItemType
        qtLaborItem.IsNotTypical.Value = boolIsNotTypical
        AddLaborItem(qtLaborItem)
        Return qtLaborItem
    End Function

    ' -------------------------------------------------------------------------
    '                                                  GETLABORITEMLIST()
    '
    ' Summary:       returns the lsit of labor items
    ' -------------------------------------------------------------------------
    Public Function GetLaborItemList(boolRecalculate As Boolean) As VeltaLiaLaborItemList
        ' With True, the calculated items are rebuilt in place before the list is returned; the
        ' same list instance is returned either way.
        If boolRecalculate Then
            CalculateLaborItems()
        End If
        Return LaborItemList
    End Function

    ' -------------------------------------------------------------------------
    '                                                  CLONELABORITEMLIST()
    '
    ' Summary:       clones the list
    ' -------------------------------------------------------------------------
    Public Sub CloneLaborItemList(mgrDest As VeltaLiaLaborItemManager)
        ' Appends a clone of this list to the destination's existing items. The destination list
        ' is not cleared, ids are not reissued, and no ListChanged is raised there.
        mgrDest.LaborItemList.AddRange(LaborItemList.Clone)
    End Sub

    ''' <summary>
    ''' Passing the same table back in is how the child recursion accumulates: rows are matched by
    ''' labor code, and each value is added to what the row already holds.
    ''' </summary>
    Public Function GetLaborTotalsAsDataTable(boolIncludeChildren As Boolean, Optional dt As DataTable = Nothing) As DataTable
        '
        ' Create datatable if not specified
        '
        If dt Is Nothing Then
            dt = New DataTable
            dt.Columns.Add("LaborCode", GetType(String))
            dt.Columns.Add("NotTypicalTotal", GetType(Double))
            dt.Columns.Add("TypicalTotal", GetType(Double))
            dt.Columns.Add("Total", GetType(Double))
        End If
        '
        ' Load data table row for the labor order totals
        ' 
        Dim laborTotal As New Parts.VeltaLiaLaborCodeFactorList
        Dim typicalTotal As New Parts.VeltaLiaLaborCodeFactorList
        ' This always recalculates first, so the call rebuilds the calculated items of this node
        ' and, when children are included, of each descendant.
        For Each qtLaborItem In GetLaborItemList(True)
            ' Items flagged not typical are summed into typicalTotal, which feeds the
            ' NotTypicalTotal column; all other items go to laborTotal, which feeds TypicalTotal.
            If qtLaborItem.IsNotTypical.Value Then
                typicalTotal.AddLaborFactorValues(qtLaborItem.LaborFactors, 1.0R)
            Else
                laborTotal.AddLaborFactorValues(qtLaborItem.LaborFactors, 1.0R)
            End If
        Next

        ' Total counts the non-flagged sum once when children are excluded and TypicalOf times
        ' otherwise. For example, flagged 1.0 and non-flagged 2.0 with TypicalOf 3 give a Total of
        ' 7 with children included and 3 without.
        Dim boolTypicalIsOne As Boolean = Not boolIncludeChildren
        Dim controlledLaborFactor As New Parts.VeltaLiaLaborCodeFactorList
        controlledLaborFactor.AddLaborFactorValues(typicalTotal, 1.0R) ' Add the not typical factors regardless
        controlledLaborFactor.AddLaborFactorValues(laborTotal, If(boolTypicalIsOne, 1, QtNode.TypicalOf.Value))

        ' Rows exist only for labor codes listed in the estimate model; factor values under any
        ' other code are left out of the table.
        For Each qtLaborCode In QtNode.EstimateModel.LaborCodes
            ' The code is quoted through StrSql before it goes into the Select filter. A row
            ' already made by an earlier node in the recursion is reused rather than duplicated.
            Dim dr() As DataRow = dt.Select("LaborCode = " & Aldenor.Types.SwString.StrSql(qtLaborCode.LaborCode))
            Dim drLaborCode As DataRow = Nothing
            If dr.Length > 0 Then
                drLaborCode = dr(0)
            Else
                drLaborCode = dt.NewRow
                drLaborCode("LaborCode") = qtLaborCode.LaborCode
                dt.Rows.Add(drLaborCode)
            End If
            UpdateRowTotal(qtLaborCode.LaborCode, "NotTypicalTotal", typicalTotal, drLaborCode)
            UpdateRowTotal(qtLaborCode.LaborCode, "TypicalTotal", laborTotal, drLaborCode)
            UpdateRowTotal(qtLaborCode.LaborCode, "Total", controlledLaborFactor, drLaborCode)
        Next
        '
        ' Update totals for any child nodes
        '
        If boolIncludeChildren Then
            For Each childNode In QtNode.GetChildEngineeringNodes
                ' Children also run with boolIncludeChildren True, so each child's own TypicalOf
                ' scales its Total, and its sums are added into the same rows.
                childNode.LaborItemManager.GetLaborTotalsAsDataTable(boolIncludeChildren, dt)
            Next
        End If
        Return dt
    End Function

    Private Sub UpdateRowTotal(strLaborCode As String, strColumnName As String, listLaborFactors As Parts.VeltaLiaLaborCodeFactorList, row As DataRow)
        ' Reads the current cell with the 0.0 default and adds this list's value for the labor
        ' code, which is 0.0 when the code is absent. For example, a row at 1.5 plus a factor of
        ' 2.0 becomes 3.5.
        row(strColumnName) = Aldenor.Data.SwDataRow.GetDoubleValue(row, strColumnName, 0.0R, 0.0R) + listLaborFactors.GetLaborFactorValue(strLaborCode, 0.0R)
    End Sub

    ' -------------------------------------------------------------------------
    '                                                  SAVETOXML()
    '
    ' Summary:       save the labor item manager data
    ' -------------------------------------------------------------------------
    Public Sub SaveToXml(xmlParent As XmlElement)

        Dim strStatus As String = String.Empty

        ' Everything goes under a single LaborItems child of xmlParent, which is the element
        ' LoadFromXml's paths start from.
        Dim xmlRoot As XmlElement = Aldenor.Xml.SwXml.CreateChildElementNode(xmlParent, "LaborItems")

        ' The counter is saved so that ids handed out after a reload continue below those already
        ' used.
        Aldenor.Xml.SwXml.SetAttributeValue(xmlRoot, "NewLaborItemId", mvarNewLaborItemId.ToString, True)

        For Each qtLaborItem In LaborItemList
            Dim xmlPoint As XmlElement = Aldenor.Xml.SwXml.CreateChildElementNode(xmlRoot, "LaborItem")
            ' The id is written as an attribute of the wrapper element, beside whatever the item's
            ' own SaveToXml writes inside it.
            Aldenor.Xml.SwXml.SetAttributeValue(xmlPoint, "LaborItemId", qtLaborItem.LaborItemId.Value.ToString, True)
            qtLaborItem.SaveToXml(xmlPoint)
        Next

    End Sub

    ' -------------------------------------------------------------------------
    '                                               LOADFROMXML()
    '
    ' Summary:       load the labor item manager from xml
    ' -------------------------------------------------------------------------
    Public Function LoadFromXml(xmlParent As XmlElement) As String

        Dim strStatus As String = String.Empty

        ' Existing items are dropped first, so loading replaces the list rather than merging into
        ' it.
        LaborItemList.Clear()
        '
        ' Extract labor item manager data
        '
        Dim nodeNewPointId As XmlNode = xmlParent.SelectSingleNode("LaborItems/@NewLaborItemId")
        ' Without the attribute, the counter keeps its current value; a value that is present must
        ' be an integer string, or CInt throws.
        If nodeNewPointId IsNot Nothing Then
            mvarNewLaborItemId = CInt(nodeNewPointId.InnerText)
        End If
        '
        ' Extract labor items
        '
        Dim xmlLaborItemList As XmlNodeList = xmlParent.SelectNodes("LaborItems/LaborItem")
        For Each xmlNodeLaborItem As XmlElement In xmlLaborItemList
            ' A missing LaborItemId attribute gives 0.
            Dim intLaborItemId As Integer = Aldenor.Xml.SwXml.GetAttributeInteger(xmlNodeLaborItem, "LaborItemId", 0)

            ' Items are built here rather than through AddLaborItem, so saved ids are kept and no
            ' ListChanged is raised; callers who need the event must call UpdateList afterwards.
            Dim qtNodeLaborItem As New VeltaLiaLaborItemNode
            qtNodeLaborItem.LaborItemManager = Me
            ' The manager and id are set before the node loads its own data.
            qtNodeLaborItem.LaborItemId.Value = intLaborItemId
            qtNodeLaborItem.LoadFromXml(xmlNodeLaborItem, True)
            LaborItemList.Add(qtNodeLaborItem)
        Next xmlNodeLaborItem

        Return strStatus

    End Function

End Class
End Namespace
