' Manages the engineering points owned by one engineering node: it hands out ids, adds and removes
' points, raises change events, gathers points and per-type counts across child nodes, and saves
' and loads the list as XML. New ids come from a counter that starts at -1 and decreases. The
' counter is saved and restored with the points, so ids handed out after a reload stay distinct
' from loaded ones. Recursive operations walk the owning node's child engineering nodes and call
' the same method on each child's PointManager. The file also holds a cached table of point type
' descriptions and a separate class that keeps labour factor lists per point type and round-trips
' them through a DataTable and XML.
Imports Aldenor.Data
Imports Aldenor.Qt.Node
Imports Aldenor.Types
Imports Aldenor.Xml

Namespace Node.Engineering
	Public Class VeltaLiaEngineeringPointManager


		#Region "Events"

		''' <summary>
		''' Raised by UpdateList, which AddPoint and DeletePoint call unless told not to; listeners
		''' should re-read PointList.
		''' </summary>
		Public Event ListChanged(sender As Object, e As EventArgs)
		''' <summary>
		''' Nothing in this class calls RaisePointChangedEvent itself, so this fires only when
		''' outside code calls that method.
		''' </summary>
		Public Event PointChanged(sender As Object, e As PointChangedEventArgs)
		Public Class PointChangedEventArgs
			Inherits EventArgs
			Public Point As VeltaLiaEngineeringPointNode
			Public Sub New(qtPoint As VeltaLiaEngineeringPointNode)
				Point = qtPoint
			End Sub
		End Class

		#End Region 'Event Declarations
		#Region "Private class variables"

		''' <summary>
		''' Holds only this node's points, since each child node keeps its own manager. PointList
		''' returns this same instance, so callers that change it directly skip id assignment and
		''' events.
		''' </summary>
		Private mvarPointList As VeltaLiaEngineeringPointList

		#End Region 'Private class variables
		#Region "Private instance variables"

		Private mvarQtNode As VeltaLiaEngineeringNode
		''' <summary>
		''' Next id to hand out: fresh managers give -1, then -2, -3 and so on. It is saved as
		''' NewPointId so that numbering carries on after a reload.
		''' </summary>
		Private mvarNewPointId As Integer
		Private mvarIsLoaded As Boolean

		#End Region 'Private instance variables

		#Region "Constructors/Deconstructors"



		Public Sub New(qtn As VeltaLiaEngineeringNode)
			MyBase.New()
			mvarPointList = New VeltaLiaEngineeringPointList
			mvarNewPointId = -1
			mvarIsLoaded = False

			' The owning node supplies the name used in relative paths, the child nodes for
			' recursion and TypicalOf for totals.
			mvarQtNode = qtn
		End Sub

		Public Function QtNode() As VeltaLiaEngineeringNode
			Return mvarQtNode
		End Function

		#End Region 'Constructors/Deconstructors

		#Region "Public Subs"

		''' <summary>
		''' Adds a new point to the manager.
		''' </summary>
		''' <param name="qtPoint">Point that is being added.</param>
		Public Sub AddPoint(qtPoint As VeltaLiaEngineeringPointNode, Optional boolUpdate As Boolean = True)
			' Any id the point already had is overwritten, so a point added here always gets a
			' fresh id from this manager's counter.
			qtPoint.PointId.Value = Me.GetNewPointId()
			' Back-reference the point can use to reach its manager.
			qtPoint.PointManager = Me
			PointList.Add(qtPoint)
			' Passing False lets a caller add many points and then call UpdateList once.
			If (boolUpdate = True) Then
				Me.UpdateList()
			End If
		End Sub


		Public Sub RaiseListChangedEvent()
			RaiseEvent ListChanged(Me, New System.EventArgs)
		End Sub

		Public Sub RaisePointChangedEvent(qtPoint As VeltaLiaEngineeringPointNode)
			RaiseEvent PointChanged(Me, New PointChangedEventArgs(qtPoint))
		End Sub

		''' <summary>
		''' Returns the counter's value before decrementing it: on a fresh manager the first call
		''' returns -1 and leaves the counter at -2.
		''' </summary>
		Private Function GetNewPointId() As Integer
			mvarNewPointId -= 1
			Return mvarNewPointId + 1
		End Function

		''' <summary>
		''' Raises ListChanged here. When asked to, it then recurses depth-first into every child
		''' engineering node, passing True on, so the whole subtree is notified.
		''' </summary>
		Public Sub UpdateList(Optional boolUpdateChildNodes As Boolean = False)
			RaiseListChangedEvent()
			If (boolUpdateChildNodes = True) Then
				For Each qtChildNode As Node.Engineering.VeltaLiaEngineeringNode In QtNode.GetChildEngineeringNodes()
					qtChildNode.PointManager.UpdateList(True)
				Next
			End If
		End Sub

		''' <summary>
		''' Deletes the given part.
		''' </summary>
		''' <param name="qtPart">The part being deleted.</param>
		Public Function DeletePoint(qtPart As VeltaLiaEngineeringPointNode, Optional boolUpdate As Boolean = True) As String
			Dim strError As String = String.Empty
			' A point that is not in the list returns at once without raising ListChanged. The
			' returned string is empty on every path.
			If (PointList.Contains(qtPart) = False) Then
				Return String.Empty
			End If
			Me.PointList.Remove(qtPart)
			If (boolUpdate = True) Then
				UpdateList()
			End If
			Return strError
		End Function


		''' <summary>
		''' Looks only at this node's points, not at child nodes, and keeps those whose
		''' LockedToModule equals the argument.
		''' </summary>
		Public Function GetLockedPoints(strLockedToModule As String) As VeltaLiaEngineeringPointList
			Dim listPoints As VeltaLiaEngineeringPointList = New VeltaLiaEngineeringPointList
			Dim listAllPoints As VeltaLiaEngineeringPointList = GetPointList()
			For Each qtPoint As VeltaLiaEngineeringPointNode In listAllPoints
				If (qtPoint.LockedToModule.Value = strLockedToModule) Then
					listPoints.Add(qtPoint)
				End If
			Next
			Return listPoints
		End Function

		Public Sub DeleteLockedPoints(strLockedToModule As String, boolUpdate As Boolean)
			' The matches are gathered into a separate list first, because removing items from
			' PointList while enumerating it would invalidate the enumerator.
			Dim listPointsToBeDeleted As VeltaLiaEngineeringPointList = GetLockedPoints(strLockedToModule)
			For Each qtPoint As VeltaLiaEngineeringPointNode In listPointsToBeDeleted
				' Passing False defers notification, so ListChanged is raised at most once, below.
				Me.DeletePoint(qtPoint, False)
			Next
			If (boolUpdate = True) Then
				UpdateList()
			End If
		End Sub


		#End Region 'Public Subs


		#Region "Get"

		''' <summary>
		''' Returns the live list, not a copy.
		''' </summary>
		Public ReadOnly Property PointList As VeltaLiaEngineeringPointList
			Get
				Return mvarPointList
			End Get
		End Property

		Public Function GetPointList() As VeltaLiaEngineeringPointList
			Return PointList
		End Function

		''' <summary>
		''' With boolIncludeChildNodes False this returns the live own list. Otherwise it appends
		''' this node's points to listPoints (created when Nothing), then does the same for each
		''' engineering child. It stamps each point's TempRelativePath with its node's path relative
		''' to the starting node.
		''' </summary>
		Public Function GetPointList(boolIncludeChildNodes As Boolean, Optional ByRef listPoints As VeltaLiaEngineeringPointList = Nothing, Optional strRelativePath As String = "") As VeltaLiaEngineeringPointList

			If (boolIncludeChildNodes = False) Then
				Return GetPointList()
			End If
			If (listPoints Is Nothing) Then
				listPoints = New VeltaLiaEngineeringPointList
			End If
			' Example: the starting node gets "\", its child named A gets "\A", and A's child B
			' gets "\A\B". The starting node's own name is never part of a path.
			If (strRelativePath = String.Empty) Then
				strRelativePath = "\"
			ElseIf (strRelativePath = "\") Then
				strRelativePath &= QtNode.Name.Value
			Else
				strRelativePath &= ("\" & QtNode.Name.Value)
			End If

			Dim listNodes As VeltaLiaEngineeringPointList = GetPointList()
			For Each qtPoint As VeltaLiaEngineeringPointNode In listNodes
				qtPoint.TempRelativePath = strRelativePath
			Next
			' The same point objects are added, not copies, so changes made through the result
			' reach the originals.
			listPoints.AddRange(listNodes)
			' Child graph nodes may be of other kinds; only engineering nodes have a PointManager,
			' hence the check before the cast.
			For Each qtChildNode As Node.Graph.VeltaLiaGraphNode In QtNode.GetChildNodes
				If (qtChildNode.IsEngineeringNode = True) Then
					Dim qtChildEngrNode As VeltaLiaEngineeringNode = CType(qtChildNode, VeltaLiaEngineeringNode)
					' The shared list is passed ByRef along with the current path, so every level
					' appends to one result.
					qtChildEngrNode.PointManager.GetPointList(boolIncludeChildNodes, listPoints, strRelativePath)
				End If
			Next
			Return listPoints
		End Function

		#End Region 'Get


		#Region "Cloning"

		Public Overloads Sub ClonePointList(mgrDest As VeltaLiaEngineeringPointManager)
			' Appends copies made by PointList.Clone directly to the destination's list. This
			' skips AddPoint, so no new ids are assigned, the destination's counter is unchanged
			' and no ListChanged is raised.
			mgrDest.PointList.AddRange(PointList.Clone)
		End Sub


		#End Region 'Cloning
		#Region "Save"

		Public Sub SaveToXml(xmlParent As System.Xml.XmlElement)
			Const ThisMethod As String = "VeltaLiaEngineeringPointManager.Save"
			Dim strError As String = String.Empty


			Dim xmlManager As System.Xml.XmlElement
			' Writes a Points element with a NewPointId attribute and one Point child per point,
			' each carrying PointId. LoadFromXml reads "Points/@NewPointId" and "Points/Point"
			' from the same parent element.
			xmlManager = SwXml.CreateChildElementNode(xmlParent, "Points")
			' The counter is saved so that ids handed out after a reload do not collide with
			' loaded ones.
			SwXml.SetAttributeValue(xmlManager, "NewPointId", mvarNewPointId.ToString, True)
			For Each qtPoint As VeltaLiaEngineeringPointNode In PointList
				Dim xmlPoint As System.Xml.XmlElement
				xmlPoint = SwXml.CreateChildElementNode(xmlManager, "Point")
				SwXml.SetAttributeValue(xmlPoint, "PointId", qtPoint.PointId.Value.ToString, True)
				qtPoint.SaveToXml(xmlPoint)
			Next
		End Sub

		#End Region 'Save
		#Region "Load"

		''' <summary>
		''' Load the points from the XmlNode into the Manager.
		''' </summary>
		''' <param name="xmlParent">A reference to the XmlNode representing the Manager.</param>
		Public Function LoadFromXml(xmlParent As System.Xml.XmlElement) As String
			Const ThisMethod As String = "VeltaLiaEngineeringPointManager.Load"
			Dim strError As String = String.Empty

			' Clearing first makes a load replace the list rather than append to it.
			PointList.Clear()

			' Get the new id.
			Dim attributeNode As System.Xml.XmlNode = xmlParent.SelectSingleNode("Points/@NewPointId")
			' If the attribute is missing, the counter keeps its current value (-1 on a fresh
			' manager).
			If (attributeNode IsNot Nothing) Then
				mvarNewPointId = CInt(attributeNode.InnerText)
			End If

			' Load the Points
			Dim xmlPointList As System.Xml.XmlNodeList = xmlParent.SelectNodes("Points/Point")
			Dim intPointId As Integer
			For Each xmlPoint As System.Xml.XmlElement In xmlPointList
				' A Point element without a PointId attribute loads with id 0.
				intPointId = SwXml.GetAttributeInteger(xmlPoint, "PointId", 0)
				Dim qtPoint As VeltaLiaEngineeringPointNode = New VeltaLiaEngineeringPointNode
				' Manager and id are set before the point's own LoadFromXml runs. The point is
				' added directly, not through AddPoint, so saved ids are kept and no ListChanged
				' is raised.
				qtPoint.PointManager = Me
				qtPoint.PointId.Value = intPointId
				qtPoint.LoadFromXml(xmlPoint, True)
				PointList.Add(qtPoint)
			Next

			Return strError
		End Function

		#End Region 'Load


		#Region "DataTable"

		''' <summary>
		''' Builds a table, or extends the one passed in, with one row per point type except None.
		''' Rows are found by PointType and reused, so each child's counts add onto the same rows.
		''' The Total column for each node is computed as shown below.
		''' </summary>
		Public Function GetPointCountsAsDataTable(boolIncludeChildren As Boolean, Optional dt As DataTable = Nothing) As DataTable


			If (dt Is Nothing) Then
				dt = New DataTable
				dt.Columns.Add("PointType", GetType(VeltaLiaEngineeringPointType))
				dt.Columns.Add("PointTypeDescription", GetType(String))
				dt.Columns.Add("NotTypicalTotal", GetType(Double))
				dt.Columns.Add("TypicalTotal", GetType(Double))
				dt.Columns.Add("Total", GetType(Double))
			End If

			Dim countsTypical As New VeltaLiaEngineeringPointTypeCounts
			Dim countsNotTypical As New VeltaLiaEngineeringPointTypeCounts

			For Each qtPoint As Node.Engineering.VeltaLiaEngineeringPointNode In GetPointList()
				' A point counts as not typical when IsNotTypical is true, and as typical
				' otherwise.
				Dim countsTemp As VeltaLiaEngineeringPointTypeCounts = If(qtPoint.IsNotTypical.Value, countsNotTypical, countsTypical)
				countsTemp.AddToPointTypeCount(qtPoint.PointType.Value)
			Next

			Dim countsTotal As New VeltaLiaEngineeringPointTypeCounts
			' Typical counts are scaled by this node's TypicalOf only when children are included,
			' while not-typical counts are added once. Example: 3 typical and 2 not typical of one
			' type with TypicalOf 4 give a Total of 3*4+2 = 14 with children, or 5 without. Each
			' child is scaled by its own TypicalOf, never by its parent's.
			countsTotal.AddCounts(countsTypical, If(boolIncludeChildren, QtNode.TypicalOf.Value, 1))
			countsTotal.AddCounts(countsNotTypical)

			Dim dictPointTypes As VeltaLiaEngineeringPointTypeList = VeltaLiaEngineeringPointTypeList.GetList()
			For Each intPointType As VeltaLiaEngineeringPointType In dictPointTypes.Keys
				If (intPointType = VeltaLiaEngineeringPointType.None) Then
					Continue For
				End If
				' An existing row for this type is reused, so repeated calls accumulate into one
				' row per type.
				Dim rows() As DataRow = dt.Select("PointType = " & SwString.StrSql(intPointType))
                Dim rowTotals As DataRow = Nothing
                If (rows.Length() > 0) Then
                    rowTotals = rows(0)
                Else
                    rowTotals = dt.NewRow
                    rowTotals("PointType") = intPointType
                    rowTotals("PointTypeDescription") = dictPointTypes.Item(intPointType)
                    dt.Rows.Add(rowTotals)
                End If
                ' Types with no points still get a row, because a missing count adds 0.
                UpdateRowTotal(intPointType, "NotTypicalTotal", countsNotTypical, rowTotals)
                UpdateRowTotal(intPointType, "TypicalTotal", countsTypical, rowTotals)
                UpdateRowTotal(intPointType, "Total", countsTotal, rowTotals)
            Next

			' Children run after this node's rows exist and add into the same table.
			If (boolIncludeChildren = True) Then
				For Each qtChildNode As Node.Engineering.VeltaLiaEngineeringNode In QtNode.GetChildEngineeringNodes
					qtChildNode.PointManager.GetPointCountsAsDataTable(boolIncludeChildren, dt)
				Next
				Return dt
			Else
				Return dt
			End If

		End Function


		Private Class VeltaLiaEngineeringPointTypeCounts
			Inherits Dictionary(Of VeltaLiaEngineeringPointType, Integer)

			''' <summary>
			''' Inserts the count for a type seen for the first time, otherwise adds to it.
			''' </summary>
			Public Sub AddToPointTypeCount(intPointType As VeltaLiaEngineeringPointType, Optional intValue As Integer = 1)
				If (ContainsKey(intPointType) = False) Then
					Add(intPointType, intValue)
				Else
					Me(intPointType) += intValue
				End If
			End Sub

			''' <summary>
			''' Adds every type's count from another set, each multiplied by intMultiplier.
			''' </summary>
			Public Sub AddCounts(pointCounts As VeltaLiaEngineeringPointTypeCounts, Optional intMultiplier As Integer = 1)
				For Each intPointType As VeltaLiaEngineeringPointType In pointCounts.Keys
					AddToPointTypeCount(intPointType, pointCounts(intPointType) * intMultiplier)
				Next
			End Sub


		End Class


		''' <summary>
		''' Adds the count to whatever the cell already holds, read as 0 when blank. Example: a cell
		''' of 5 and a count of 3 become 8.
		''' </summary>
		Private Sub UpdateRowTotal(intPointType As VeltaLiaEngineeringPointType, strColumnName As String, pointCounts As VeltaLiaEngineeringPointTypeCounts, row As DataRow)
			Dim intValue As Integer = 0
			If (pointCounts.ContainsKey(intPointType) = True) Then
				intValue = pointCounts(intPointType)
			End If
			row(strColumnName) = SwDataRow.GetDoubleValue(row, strColumnName, 0, 0) + intValue
		End Sub

		#End Region 'DataTable

	End Class


	''' <summary>
	''' Maps every point type value, None included, to its description text.
	''' </summary>
	Public Class VeltaLiaEngineeringPointTypeList
		Inherits Dictionary(Of VeltaLiaEngineeringPointType, String)

		''' <summary>
		''' Built on the first GetList call, then reused by all callers.
		''' </summary>
		Private Shared mvarPointTypeList As VeltaLiaEngineeringPointTypeList = Nothing

		Public Shared Function GetList() As VeltaLiaEngineeringPointTypeList
			If (mvarPointTypeList Is Nothing) Then
				mvarPointTypeList = New VeltaLiaEngineeringPointTypeList
				For Each intPointTypeValue As VeltaLiaEngineeringPointType In [Enum].GetValues(GetType(VeltaLiaEngineeringPointType))
					Dim strDescription As String = VeltaLiaEnumDescriptionAttribute.GetEnumDescription(Of VeltaLiaEngineeringPointType)(intPointTypeValue.ToString, intPointTypeValue.ToString)
					mvarPointTypeList.Add(intPointTypeValue, strDescription)
				Next
			End If
			Return mvarPointTypeList
		End Function

	End Class

End Namespace

''' <summary>
''' Keeps one labour code factor list per point type and converts it to and from an editing
''' DataTable and XML.
''' </summary>
Public Class VeltaLiaEngineeringPointLaborFactors

	Private mvarPointLaborFactors As Dictionary(Of Node.Engineering.VeltaLiaEngineeringPointType, Node.Parts.VeltaLiaLaborCodeFactorList)

	Public Sub New()
		PointLaborFactors = New Dictionary(Of Node.Engineering.VeltaLiaEngineeringPointType, Node.Parts.VeltaLiaLaborCodeFactorList)
	End Sub

#Region "Get/Set"
	Public Property PointLaborFactors As Dictionary(Of Node.Engineering.VeltaLiaEngineeringPointType, Node.Parts.VeltaLiaLaborCodeFactorList)
		Get
			Return mvarPointLaborFactors
		End Get
		Set(value As Dictionary(Of Node.Engineering.VeltaLiaEngineeringPointType, Node.Parts.VeltaLiaLaborCodeFactorList))
			mvarPointLaborFactors = value
		End Set
	End Property
#End Region


#Region "DataTable, XML"

	''' <summary>
	''' Adds to the existing entries without clearing them first. Rows whose PointType parses to
	''' None are skipped, and for duplicate types the first row wins.
	''' </summary>
	Public Sub LoadFromDataTable(dt As DataTable, laborCodes As Node.Parts.VeltaLiaLaborCodeList)
		For Each dtrow As DataRow In dt.Rows
			Dim intPointType As Node.Engineering.VeltaLiaEngineeringPointType = SwEnum.Parse(Of Node.Engineering.VeltaLiaEngineeringPointType)(Data.SwDataRow.GetStringValue(dtrow, "PointType", "", ""), Node.Engineering.VeltaLiaEngineeringPointType.None)
			If (intPointType = Node.Engineering.VeltaLiaEngineeringPointType.None) Then
				Continue For
			End If
			' Ignore duplicate rows.
			If (PointLaborFactors.ContainsKey(intPointType) = True) Then
				Continue For
			End If

			Dim list As New Node.Parts.VeltaLiaLaborCodeFactorList
			' Every column other than PointType and LaborFactors becomes a labour factor named
			' after the column; a blank cell gives 0.
			For Each column As DataColumn In dt.Columns
				If (column.ColumnName = "PointType" OrElse column.ColumnName = "LaborFactors") Then
					Continue For
				End If
				Dim factorNode As New Node.Parts.VeltaLiaLaborCodeFactorNode(column.ColumnName, Data.SwDataRow.GetDoubleValue(dtrow, column.ColumnName, 0, 0))
				list.Add(factorNode)
			Next

			PointLaborFactors.Add(intPointType, list)
		Next
	End Sub

	''' <summary>
	''' Builds PointType and LaborFactors columns plus one Double column per labour code. Every
	''' factor's LaborCode must match one of those columns, or setting the cell throws.
	''' </summary>
	Public Function ToDataTable(laborCodes As Node.Parts.VeltaLiaLaborCodeList) As DataTable
		Dim dt As New DataTable
		dt.Columns.Add("PointType")
		dt.Columns.Add("LaborFactors", GetType(Node.Parts.VeltaLiaLaborCodeFactorList))
		For Each qtLaborCode As Node.Parts.VeltaLiaLaborCode In laborCodes
			dt.Columns.Add(qtLaborCode.LaborCode, GetType(Double))
		Next
		For Each intPointType As Node.Engineering.VeltaLiaEngineeringPointType In PointLaborFactors.Keys
			Dim row As DataRow = dt.NewRow
			' The Dx wrapper is used here only to turn the enum value into its description text.
			Dim dxPointType As Node.Engineering.VeltaLiaDxEngineeringPointType = New Node.Engineering.VeltaLiaDxEngineeringPointType
			dxPointType.Value = intPointType
			row("PointType") = dxPointType.Description
			Dim listLaborCodeFactors As Node.Parts.VeltaLiaLaborCodeFactorList = PointLaborFactors(intPointType)
			' The cell holds the factor list object itself, not text.
			row("LaborFactors") = listLaborCodeFactors
			For Each factorNode As Node.Parts.VeltaLiaLaborCodeFactorNode In listLaborCodeFactors
				row(factorNode.LaborCode.Value) = factorNode.LaborFactor.Value
			Next
			dt.Rows.Add(row)
		Next
		Return dt
	End Function


	''' <summary>
	''' Each type becomes a PointLaborFactor element holding the enum name and the list's ToString
	''' text. LoadFromXml reads that text back with LoadFromString, so those two formats must match.
	''' </summary>
	Public Sub SaveToXml(xmlPointLaborFactors As System.Xml.XmlElement)
		Const ThisMethod As String = "VeltaLiaEngineeringPointLaborFactors.SaveToXml"

		For Each intPointType As Node.Engineering.VeltaLiaEngineeringPointType In PointLaborFactors.Keys
			Dim listLaborCodeFactors As Node.Parts.VeltaLiaLaborCodeFactorList = PointLaborFactors(intPointType)
			Dim xmlPointLaborFactor As System.Xml.XmlElement = Xml.SwXml.CreateChildElementNode(xmlPointLaborFactors, "PointLaborFactor")
			Xml.SwXml.SetChildNodeText(xmlPointLaborFactor, "PointType", intPointType.ToString, True)
			Xml.SwXml.SetChildNodeText(xmlPointLaborFactor, "LaborFactors", listLaborCodeFactors.ToString, True)
		Next
	End Sub


	Public Sub LoadFromXml(xmlPointLaborFactors As System.Xml.XmlElement)
		Const ThisMethod As String = "VeltaLiaEngineeringPointLaborFactors.LoadFromXml"

		' Unlike LoadFromDataTable, this replaces all existing entries.
		PointLaborFactors.Clear()
		For Each xmlPointLaborFactor As System.Xml.XmlElement In xmlPointLaborFactors.SelectNodes("PointLaborFactor")
			Dim intPointType As Node.Engineering.VeltaLiaEngineeringPointType = SwEnum.Parse(Of Node.Engineering.VeltaLiaEngineeringPointType)(Xml.SwXml.GetChildNodeText(xmlPointLaborFactor, "PointType", ""), Node.Engineering.VeltaLiaEngineeringPointType.None)
			' Unknown names, which parse to None, and repeated types are skipped, so the first
			' entry for each type wins.
			If (intPointType = Node.Engineering.VeltaLiaEngineeringPointType.None OrElse PointLaborFactors.ContainsKey(intPointType) = True) Then
				Continue For
			End If

			Dim listLaborCodeFactors As New Node.Parts.VeltaLiaLaborCodeFactorList
			listLaborCodeFactors.LoadFromString(Xml.SwXml.GetChildNodeText(xmlPointLaborFactor, "LaborFactors", ""))
			PointLaborFactors.Add(intPointType, listLaborCodeFactors)
		Next

	End Sub

#End Region

	''' <summary>
	''' Returns Nothing for a type with no entry, so callers must check the result.
	''' </summary>
	Public Function GetLaborFactorsByPointType(intPointType As Node.Engineering.VeltaLiaEngineeringPointType) As Node.Parts.VeltaLiaLaborCodeFactorList
		If (PointLaborFactors.ContainsKey(intPointType) = False) Then
			Return Nothing
		Else
			Return PointLaborFactors(intPointType)
		End If
	End Function

End Class
