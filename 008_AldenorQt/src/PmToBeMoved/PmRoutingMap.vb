Imports Microsoft.Office.Interop
Imports Aldenor.Office
Imports Aldenor.Types
Imports Aldenor.Qt.Node.Devices.Asd.AsdBlocks

Namespace PmToBeMoved
''' <summary>
''' Holds the columns, the avenues (vertical channels) and the lines of one page. Index arithmetic
''' here assumes that column i lies between avenue i and avenue i + 1. Avenue 0 has no column to its
''' left, and the last avenue has none to its right.
''' </summary>
Public Class PmRoutingMap
    Public PageHeight As Double
    Public PageWidth As Double
    Public RouterParams As PmRouterParameters
    ''' <summary>
    ''' -1 means every line is processed. Any other value is used as an index into Lines, so it must
    ''' be below Lines.Count.
    ''' </summary>
    Public DiagOnlyDoLineNumber As Integer = -1
    Public DiagOnlyDoFirstNLines As Integer = -1

#Region "Client Area of the Page Filled with Column Blocks"
    Public Function PmPageClientLeft() As Double
        Return RouterParams.PmTitleBlockLeftMargin + RouterParams.PmPageClientMargin
    End Function
    Public Function PmPageClientRight() As Double
        ' For example, PageWidth 11 gives 10 * 0.9263 = 9.263 before the margins are applied.
        Return ((Me.PageWidth - 1.0) * 0.9263) + RouterParams.PmTitleBlockLeftMargin - RouterParams.PmPageClientMargin
    End Function
    Public Function PmPageClientTop() As Double
        Return Me.PageHeight - RouterParams.PmTitleBlockBottomMargin - RouterParams.PmPageClientMargin
    End Function
    Public Function PmPageClientBottom() As Double
        Return RouterParams.PmTitleBlockBottomMargin + RouterParams.PmPageClientMargin
    End Function
#End Region

#Region "Constructor"
    Public Sub New(ByVal paramsRouter As PmRouterParameters)
        MyBase.New()
        Me.RouterParams = paramsRouter
    End Sub
#End Region

#Region "Create List of Columns, Blocks, Streets and Avenues"
    Public Columns As New List(Of PmRoutingColumn)
    Public Avenues As New List(Of PmRoutingAvenue)
    Public Lines As New List(Of PmRoutingLine)
    Public LastDiagnosticLineNumber As Integer
    ''' <summary>
    ''' The first call returns 1. DrawLine treats a number of 0 as no label, so numbering must not
    ''' start at 0.
    ''' </summary>
    Public Function GetDiagnosticLineNumber() As Integer
        LastDiagnosticLineNumber += 1
        Return LastDiagnosticLineNumber
    End Function
    Public Function AddColumn(ByVal dblXLeft As Double, ByVal dblXRight As Double, ByVal colLayout As PmAsdBlockLayoutColumn) As PmRoutingColumn
        ' The index is taken before the Add, so Index always equals the column's position in
        ' Columns. Routing looks columns up by that index.
        Dim col As New PmRoutingColumn(Me, Columns.Count, dblXLeft, dblXRight, colLayout)
        Columns.Add(col)
        Return col
    End Function

    Public Function AddAvenue(ByVal dblXLeft As Double, ByVal dblXRight As Double) As PmRoutingAvenue
        ' Index always equals the avenue's position in Avenues, which PopulateLineVerticies and
        ' the respacing code rely on.
        Dim ave As New PmRoutingAvenue(Me, Avenues.Count, dblXLeft, dblXRight)
        Avenues.Add(ave)
        Return ave
    End Function
#End Region

    ''' <summary>
    ''' Half the width of one jump, so a single jump spans about 0.083 inch. Lanes closer together
    ''' than that are merged into one jump.
    ''' </summary>
    Public Const LineJumpDelta As Double = 0.0417    ' about 1/24th of an inch


    Public Function AttributeYPos(ByVal attr As VeltaLiaAsdBlockAttributeNode) As Double
        ' OK - the objective here is to draw an arrow which terminates at the anchor point of the target attribute.
        ' To do this we need to look at the shape in visio and figure out where the Anchor point is, and then match
        ' that to the place where we want the line to terminate.

        Dim block As New SwVisioShape(attr.ParentBlock.VisShape) ' Get the shape object that goes with this block
        Dim shapeAttr As New SwVisioShape(attr.VisShape) ' Visio sub-shape object that goes with the Attribute
        Dim dblYOfsRelativeToBlock As Double = shapeAttr.PinY ' This is the distance from the origin of the visio block (which is the center of the block)

        ' to the origin of the anchor or pin point of the attribute shape. Since the origin of the block is in the center of the block
        ' vertically, the number comes out negative for an attribute in the upper half.

        Dim dblBlockY As Double
        If attr.ParentBlock.RoutingBlock IsNot Nothing Then ' For most blocks we know the Y position, because we are  rendering the block
            dblBlockY = attr.ParentBlock.RoutingBlock.YTop - 0.1
        Else ' for pass-through blocks we need to figure out where they are in the visio page.
            dblBlockY = block.Top
            Debug.WriteLine("Bad AttributeYPos: " + attr.AttributeFullName(False))
        End If

        ' Bottom edge of the block plus the attribute's PinY. For example, top 8.0, height 2.0 and
        ' PinY 1.5 give 7.5.
        Dim dblY As Double = (dblBlockY - block.Height) + dblYOfsRelativeToBlock

        Return dblY
    End Function


    Public Function AttributeXPos(ByVal attr As VeltaLiaAsdBlockAttributeNode) As Double
        ' OK - the objective here is to draw an arrow which terminates at the anchor point of the target attribute.
        ' To do this we need to look at the shape in visio and figure out where the Anchor point is, and then match
        ' that to the place where we want the line to terminate.
        Dim dblX As Double
        Dim entryLayout As PmAsdBlockLayoutEntry = attr.ParentBlock.LayoutEntry
        Dim block As New SwVisioShape(attr.ParentBlock.VisShape) ' Get the shape that goes with this block
        Dim shapeAttr As New SwVisioShape(attr.VisShape) ' Visio sub-shape object that goes with the Attribute
        Dim dblBlockPinOfsX As Double = shapeAttr.LocPinX ' This is the distance from the 'Hot Spot' for the visio block, which is it's 'origin'

        ' so if we know where the origin point of the visio block shape is in the Page, then we know where the
        ' anchor point of the attribute is

        Dim dblGluePtFromRight As Double = CType(CType(attr.VisShape, Visio.IVShape).CellsSRC(Visio.VisSectionIndices.visSectionObject, Visio.VisRowIndices.visRowXFormOut, Visio.VisCellIndices.visXFormPinX), Visio.IVCell).ResultIU
        ' The above instruction is a little sneaky - by referring to the gluepointfromright as the 'Pin X' cell of the visio object
        ' we can figure out where to put the visio block such that the anchor point of the target attribute will line up properly

        Select Case attr.AttributeType.Value
            Case "I"
                ' For example, VirtualPinX 5.0 and block width 2.0 give a left edge of 4.0. An
                ' attribute 0.25 wide then yields 3.75.
                Dim dblAttributeXPos As Double = entryLayout.VirtualPinX - (block.Width / 2) ' This is the leftmost edge of the block
                dblX = dblAttributeXPos - shapeAttr.Width
            Case "O"
                Dim dblAttributeXPos As Double = entryLayout.VirtualPinX + (block.Width / 2)
                dblX = dblAttributeXPos - dblGluePtFromRight + shapeAttr.LocPinX
            Case Else
                ' For any other type dblX stays 0.
                Debugger.Break()
        End Select

        Return dblX
    End Function

#Region "Diagnostic routines to color the Map"
    Private Sub ShadeRegion(ByVal dblX1 As Double, ByVal dblY1 As Double, ByVal dblX2 As Double, ByVal dblY2 As Double, ByVal intColor As Integer)
        ' Each call adds a permanent rectangle to VisioPage, filled at 90% transparency so the
        ' diagram still shows through.
        Dim visRect As Visio.Shape = RouterParams.VisioPage.DrawRectangle(dblX1, dblY1, dblX2, dblY2)
        SwVisioShape.SetCellIntegerValue(visRect, "FillForegnd", intColor)
        SwVisioShape.SetCellStringValue(visRect, "FillForegndTrans", "90%")
        SwVisioShape.SetCellStringValue(visRect, "FillBkgndTrans", "90%")
    End Sub

    ' This routine was used to color the map so that I could tell which Columns, Streets, Blocks, and Avenues I had created
    Public Sub ColorMap()
        ' Color the Columns
        For Each col As PmRoutingColumn In Me.Columns
            ShadeRegion(col.XLeft, PmPageClientTop, col.XRight, PmPageClientBottom, 2)
            ' Color the Blocks
            For Each block As PmRoutingBlock In col.Blocks
                ShadeRegion(block.XLeft, block.YTop, block.XRight, block.YBottom, 4)
            Next
            ' Color the Streets
            For Each street As PmRoutingStreet In col.Streets
                ShadeRegion(street.XLeft, street.YTop, street.XRight, street.YBottom, 5)
            Next
        Next
        ' Color the Avenues
        For Each Ave As PmRoutingAvenue In Me.Avenues
            ShadeRegion(Ave.XLeft, PmPageClientTop, Ave.XRight, PmPageClientBottom, 3)
        Next
    End Sub
#End Region

#Region "Populate the lines with street and avenue intersectinos (Wiring)"
    Public Sub PopulateLineVerticies()
        ' Only the chosen line gets vertices. The others keep their two end vertices, so DrawLine
        ' skips them if it is run on all lines.
        If Me.DiagOnlyDoLineNumber >= 0 Then
            PopulateLineVerticies(Me.Lines(Me.DiagOnlyDoLineNumber))
        Else
            For Each line As PmRoutingLine In Me.Lines
                PopulateLineVerticies(line)
            Next
        End If
    End Sub
    ''' <summary>
    ''' On entry the line has exactly two vertices, the source attribute at 0 and the target at 1.
    ''' Each loop pass moves one avenue toward the target. It adds a vertex in the current avenue
    ''' and one in the next avenue, both on the same street of the column between them.
    ''' </summary>
    Public Sub PopulateLineVerticies(ByVal line As PmRoutingLine)
        ' On entry, the line has two verticies for the attributes of the source and target block.
        ' We need to add a set of verticies for each avenue crossing from 
        Dim boolReversed As Boolean
        Dim vertexFm As PmRoutingVertex = line.Verticies(0)
        Dim vertexTo As PmRoutingVertex = line.Verticies(1)
        Dim intFmAveIndex As Integer
        Dim aveFm As PmRoutingAvenue
        Dim intToAveIndex As Integer = vertexTo.Avenue.Index
        ' The target vertex is held in vertexTo and appended again at the end, so it stays last.
        line.Verticies.RemoveAt(1)
        ' prepare outgoing connector. It ends at the avenue
        aveFm = vertexFm.Avenue
        intFmAveIndex = aveFm.Index
        Dim vertexCursor As PmRoutingVertex = line.AddVertexAvenueAtAttribute(aveFm, vertexFm.Attribute)

        ' work from the outgoing (from) anchor to the incoming one (to)
        While vertexCursor.Avenue.Index <> intToAveIndex
            ' Keep going till we are involved with the same avenue that the incoming anchor is involved with
            Dim leftStreet As PmRoutingColumn
            Dim aveNext As PmRoutingAvenue
            ' The direction is re-tested every pass, using the index updated at the end of the
            ' previous pass.
            If intFmAveIndex > intToAveIndex Then
                ' This is a line coming from the right of the page and connecting with an attribute on the left side of the Page
                leftStreet = Me.Columns(intFmAveIndex - 1)
                aveNext = Me.Avenues(intFmAveIndex - 1)
            Else
                leftStreet = Me.Columns(intFmAveIndex)
                aveNext = Me.Avenues(intFmAveIndex + 1)
                boolReversed = True
            End If

            Dim closestStreet As PmRoutingStreet
            ' Only when one column is left to cross is the street chosen toward the target's Y.
            ' Longer routes take the nearest street at each step.
            If Math.Abs(intFmAveIndex - intToAveIndex) = 1 Then
                ' If This is a normal line (from one column to the next column to the right or left
                ' and the target 
                closestStreet = leftStreet.FindClosestStreetInCorrectDirection(vertexCursor.Y, vertexTo.Y)
            Else
                ' If the Attribute is not in the left or right adjacent column, we are just glad we don't crash
                ' when trying to route the line. We come back later and try to improve the route.
                closestStreet = leftStreet.FindClosestStreet(vertexCursor.Y)
            End If

            line.AddVertexAvenueAtStreet(vertexCursor.Avenue, closestStreet)

            vertexCursor = line.AddVertexAvenueAtStreet(aveNext, closestStreet)
            intFmAveIndex = vertexCursor.Avenue.Index

            ' For proper positioning within the street, keep track of the number of lines that cross it.
            closestStreet.CrossingLineCount += 1
        End While

        line.AddVertexAvenueAtAttribute(vertexCursor.Avenue, vertexTo.Attribute)
        line.Verticies.Add(vertexTo)

        ' Lines built left-to-right are reversed, so every line that crosses a column ends up
        ' ordered from the right-hand end to the left-hand end. When both ends share an avenue the
        ' loop never runs and nothing is reversed.
        If boolReversed Then line.Verticies.Reverse()
    End Sub
    ''' <summary>
    ''' Attribute vertices are left out, because their Y is fixed by the block. This scans every
    ''' vertex of every line on each call.
    ''' </summary>
    Public Function GetVerticiesInAvenue(ByVal ave As PmRoutingAvenue) As List(Of PmRoutingVertex)
        ' Returns a list of all of the verticies in this avenue
        Dim verts As New List(Of PmRoutingVertex)
        For Each line As PmRoutingLine In Lines
            For Each vertex As PmRoutingVertex In line.Verticies
                If vertex.Avenue Is ave AndAlso vertex.VertexType <> PmRoutingVertexType.AttributeOnLeft AndAlso vertex.VertexType <> PmRoutingVertexType.AttributeOnRight Then
                    verts.Add(vertex)
                End If
            Next
        Next
        Return verts
    End Function
#End Region

#Region "Allocate Horizantal Lanes within each avenue"
    Public Function AllocateAvenuesHLanes() As Boolean
        ' Avenues run right to left, so a vertex reached from the street on its right copies a Y
        ' already settled in the avenue to its right. The method stops at the first failure,
        ' leaving the avenues already done with their new Y values.
        For intAveCurrent As Integer = (Avenues.Count - 1) To 0 Step -1
            If AllocateAvenueHLanes(Avenues(intAveCurrent)) = False Then Return False
        Next
        Return True
    End Function
    Public Function AllocateAvenueHLanes(ByVal ave As PmRoutingAvenue) As Boolean
        ' Create the Vertical Lane set for the Avenue
        Dim verts As List(Of PmRoutingVertex) = GetVerticiesInAvenue(ave)
        Dim laneSet As New PmRoutingHLaneSet(Me.PageHeight)

        For Each vertex As PmRoutingVertex In verts

            Select Case vertex.VertexType
                Case PmRoutingVertexType.AttributeOnRight, PmRoutingVertexType.AttributeOnLeft
                    ' The attribute cases are dealt with when the line gets involved with them, so we leave them out here for efficiency.
                Case PmRoutingVertexType.AvenueAtAttribute ' For outgoing from-lines assign those immediately to the lane next to the source
                    laneSet.AddVertexToEntry(vertex.Y, vertex)

                Case PmRoutingVertexType.AvenueAtStreet
                    ' Vertices reached from the right keep the Y of the vertex drawn before them.
                    ' Vertices reached from the left are queued on their street and placed below,
                    ' once they can be sorted.
                    If (vertex.IsFromStreetOnRight) Then
                        Dim veDrawnFrom As PmRoutingVertex = vertex.PreviousVertex()
                        vertex.Y = veDrawnFrom.Y ' Make sure the vertex is in the right street.
                        laneSet.AddVertexToEntry(vertex.Y, vertex)
                    Else
                        vertex.Street.RightAveVerticies.Add(vertex)
                    End If
            End Select
        Next

        ' starting at the left-most column in the avenue, add the remaining verticies to
        ' the appropriate lane position based on their order within the street.
        If ave.Index > 0 Then
            Dim leftCol As PmRoutingColumn = Me.Columns(ave.Index - 1)

            For intStreetIndex As Integer = 0 To leftCol.Streets.Count - 1
                Dim street As PmRoutingStreet = leftCol.Streets(intStreetIndex)
                If street.RightAveVerticies.Count > 0 Then
                    street.SortRightAveVerticies(ave)
                    ' A Nothing result means the street cannot hold that many lanes, and the whole
                    ' allocation fails. Entry i is the lane for the i-th vertex after sorting.
                    Dim intList As ArrayList = laneSet.DistributeInStreet(street, street.RightAveVerticies.Count)
                    If intList Is Nothing Then Return False

                    For intItemIndex As Integer = 0 To street.RightAveVerticies.Count - 1
                        Dim ve As PmRoutingVertex = street.RightAveVerticies(intItemIndex)
                        Dim intHlane As Integer = CType(intList(intItemIndex), Integer)
                        ve.Y = PmRoutingHLaneSet.IndexToYPos(intHlane)
                        laneSet.AddVertexToEntry(intHlane, ve)
                    Next
                End If
            Next
        End If
        Return True
    End Function
#End Region

#Region "Resize/Respace rows in each column based on the amount of wiring that needs to traverse it"
    Public Sub RespaceStreetsForCrossingLines()
        For Each col As PmRoutingColumn In Me.Columns
            RespaceStreetsForCrossingLines(col)
        Next
    End Sub
    ''' <summary>
    ''' Each street gets the share (1 + its crossings) / (all crossings + street count) of the
    ''' column's current street height, rounded to 0.05 inch. For example, crossings 0, 2 and 4 with
    ''' 4.5 inches total give 0.5, 1.5 and 2.5. The +1 keeps a street with no crossings from
    ''' shrinking to nothing.
    ''' </summary>
    Public Sub RespaceStreetsForCrossingLines(ByVal col As PmRoutingColumn)
        Dim dblTotalHeight As Double
        Dim intTotalLines As Integer
        For Each street As PmRoutingStreet In col.Streets
            dblTotalHeight += street.Height
            intTotalLines += street.CrossingLineCount
        Next

        ' VB bounds are inclusive, so these arrays have one unused extra slot.
        Dim listHts(col.Streets.Count) As Double
        Dim listSumYOld(col.Streets.Count) As Double
        Dim dblUsedHeight As Double = 0
        For intRowCursor As Integer = 0 To col.Streets.Count - 1
            Dim street As PmRoutingStreet = col.Streets(intRowCursor)
            Dim dblPercentageOfPageNewHt As Double = CDbl(1 + street.CrossingLineCount) / CDbl(intTotalLines + col.Streets.Count)
            listHts(intRowCursor) = Math.Round(dblPercentageOfPageNewHt * dblTotalHeight * 20) / 20  ' To the nearest 1/20th of an inch
            listSumYOld(intRowCursor) = dblUsedHeight
            dblUsedHeight += listHts(intRowCursor) - street.Height
            ' The street shifts by the total growth of the streets above it. Growth is negative
            ' when those streets shrank, which moves this street up.
            street.YTop -= Math.Round(listSumYOld(intRowCursor) * 20) / 20
            street.YBottom = street.YTop - listHts(intRowCursor)

            ' Block i moves by the growth of streets 0..i, which places it below street i. The
            ' last street has no block below it.
            If intRowCursor < col.Streets.Count - 1 Then
                Dim boolIgnorePageWidth = True
                If RouterParams.SubPage IsNot Nothing AndAlso col.LayoutColumn.SubPage IsNot RouterParams.SubPage Then boolIgnorePageWidth = False
                col.Blocks(intRowCursor).MoveBlock(-dblUsedHeight, boolIgnorePageWidth)
            End If
        Next
    End Sub
#End Region

#Region "Allocate vertical lanes within each Avenue"
    Public Sub AllocateAvenuesVLanes()
        For intAveCurrent As Integer = (Avenues.Count - 1) To 0 Step -1
            AllocateAvenueVLanes(Avenues(intAveCurrent))
        Next
    End Sub
    Private Sub AllocateAvenueVLanes(ByVal ave As PmRoutingAvenue)
        ' Create the Vertical Lane set for the Avenue
        Dim laneSet As New PmRoutingVLaneSet(ave)
        ave.VLaneSet = laneSet

        Dim verts As List(Of PmRoutingVertex) = GetVerticiesInAvenue(ave)
        Dim listSeg As New List(Of PmRoutingVLaneSetSegment)

        ' Each vertex is paired with the neighbouring vertex of its own line in this avenue,
        ' previous first, to form one vertical segment. Both are removed, so each vertical run
        ' appears once and the loop always shrinks.
        While verts.Count > 0
            Dim vertex1 As PmRoutingVertex = verts(0)

            Dim vertex2 As PmRoutingVertex = Nothing
            If vertex1.PreviousVertex().Avenue Is ave AndAlso (vertex1.PreviousVertex().VertexType = PmRoutingVertexType.AvenueAtStreet OrElse vertex1.PreviousVertex().VertexType = PmRoutingVertexType.AvenueAtAttribute) Then
                vertex2 = vertex1.PreviousVertex()
            ElseIf vertex1.NextVertex().Avenue Is ave AndAlso (vertex1.NextVertex().VertexType = PmRoutingVertexType.AvenueAtStreet OrElse vertex1.NextVertex().VertexType = PmRoutingVertexType.AvenueAtAttribute) Then
                vertex2 = vertex1.NextVertex()
            Else
                Debugger.Break()
            End If
            verts.Remove(vertex1)
            verts.Remove(vertex2)
            Dim seg As New PmRoutingVLaneSetSegment(vertex1, vertex2)
            listSeg.Add(seg)
        End While

        laneSet.AddSegmentList(listSeg)

        ' Both ends of a segment record the lane, because the lane supplies their X.
        For Each vl As PmRoutingVLaneSetVLane In laneSet.VLanes
            For Each seg As PmRoutingVLaneSetSegment In vl.Segments
                seg.Vertex1.VLane = vl
                seg.Vertex2.VLane = vl
            Next
        Next
    End Sub
#End Region

#Region "Set X Positions for vertical lanes within each avenue"
    Private Function GetAvenuesOnSubPage() As List(Of PmRoutingAvenue)
        ' With no sub-page this returns the Avenues list itself.
        If RouterParams.SubPage Is Nothing Then Return Me.Avenues
        Dim list As New List(Of PmRoutingAvenue)
        For Each ave As PmRoutingAvenue In Me.Avenues
            If ave.IncludeOnSubPage Then list.Add(ave)
        Next
        Return list
    End Function
    Public Sub RespaceAvenuesForVLanes()
        Dim listAvenues As List(Of PmRoutingAvenue) = GetAvenuesOnSubPage()
        ' This throws if no avenue is selected. Every index from intFirst to intLast is processed,
        ' whether or not that avenue is in the list.
        Dim intFirst As Integer = listAvenues(0).Index
        Dim intLast As Integer = listAvenues(listAvenues.Count - 1).Index
        Dim dblCurrentAvenuesPageWidth As Double = 0

        Dim intTotalVLanes As Integer
        For Each ave As PmRoutingAvenue In listAvenues
            dblCurrentAvenuesPageWidth += ave.Width
            intTotalVLanes += ave.VLaneSet.VLanes.Count
        Next

        Dim listWidths(Avenues.Count) As Double
        Dim listSumXOld(Avenues.Count) As Double
        Dim dblTotalTransition As Double = 0
        For intAveCursor As Integer = intFirst To intLast
            Dim ave As PmRoutingAvenue = Avenues(intAveCursor)
            ' For example, with no sub-page, widths totalling 3.0 and lane counts 1, 2 and 3
            ' become 2/9, 3/9 and 4/9 of 3.0, that is 0.667, 1.0 and 1.333.
            Dim dblPercentOfPageNewWidth As Double = CDbl(1 + ave.VLaneSet.VLanes.Count) / CDbl(intTotalVLanes + listAvenues.Count)
            listWidths(intAveCursor) = dblPercentOfPageNewWidth * dblCurrentAvenuesPageWidth
            listSumXOld(intAveCursor) = dblTotalTransition
            dblTotalTransition += listWidths(intAveCursor) - ave.Width
            ave.XLeft += listSumXOld(intAveCursor)
            ave.XRight = ave.XLeft + listWidths(intAveCursor)
            If intAveCursor < intLast Then
                ' Column i lies right of avenue i, so it moves by the width gained by avenues up
                ' to and including i.
                Me.Columns(intAveCursor).MoveColumn(dblTotalTransition)
            End If
        Next

        ' Propagate the final Avenue position back to the left

        For intAveCursor As Integer = intLast To intFirst Step -1
            ' Lane X values are set only after every avenue has its final bounds.
            Me.AssignXPosToVLanes(Me.Avenues(intAveCursor))
        Next
    End Sub
    Public Sub AssignXPosToVLanes(ByVal ave As PmRoutingAvenue)
        Dim intLaneCount As Integer = ave.VLaneSet.VLanes.Count
        If intLaneCount = 0 Then
            ' shouldn't occur, but who knows
        ElseIf intLaneCount = 1 Then
            ave.VLaneSet.VLanes(0).XPos = ave.XCenter
        Else
            ' Distribute the lanes evenly across the avenue
            Dim dblHoriz As Double = (ave.XRight - ave.XLeft) / (intLaneCount - 1)
            For intCounter As Integer = 0 To intLaneCount - 1
                ave.VLaneSet.VLanes(intCounter).XPos = ave.XLeft + (intCounter * dblHoriz)
            Next
        End If
    End Sub
#End Region

#Region "Debug code to dump Verticies in Avenue and list all positions in  Avenues-Streets map"
    ' This routine writes the verticies to the debug output to assist with debugging
    Private Sub DumpVertexList(ByVal listVertex As List(Of PmRoutingVertex))
        For intVerTex As Integer = 0 To listVertex.Count - 1
            Dim v As PmRoutingVertex = listVertex(intVerTex)
            Debug.WriteLine(intVerTex & ":  " & v.ToString())
        Next
    End Sub
#End Region

#Region "Draw the Lines as diagonals with jumps"
    Public Sub DrawLines()
        If Me.DiagOnlyDoLineNumber >= 0 Then
            DrawLine(Me.Lines(Me.DiagOnlyDoLineNumber))
        Else
            For Each line As PmRoutingLine In Me.Lines
                DrawLine(line)
            Next
        End If
    End Sub

    Public Sub AdjustLinesForSubPage()
        For Each line As PmRoutingLine In Me.Lines
            line.AdjustForSubPage()
        Next
    End Sub

    Public Sub DrawLine(ByVal line As PmRoutingLine)
        ' We now need to draw the diagonal lines
        ' skip over nonsense lines
        If line.Verticies.Count < 2 Then
            ' skip over nonsense line
        ElseIf line.Verticies.Count = 3 Then
            ' After the dictionary duplicate source line problem got fixed - we still get into this weird situation where we
            ' wind up with a Line with three verticies, instead of five - the middle two being the column street intersections
            ' I have observed that this tends to happen when the benefit from moving to the proper X alignment within 
            ' a a block is offset by the diagonal nature of the incoming line, such that the shorter path involves a diagonal
            ' rather than a perfectly vertical line - gah!
        Else
            Dim jx0 As Double = line.Verticies(0).X
            Dim jy0 As Double = line.Verticies(0).Y
            ' The shape starts as a zero-length line at the first vertex. Later geometry points
            ' are given relative to that vertex, hence the subtraction of jx0 and jy0.
            Dim vLine As Visio.Shape = RouterParams.VisioPage.DrawLine(jx0, jy0, jx0, jy0)
            Dim intLineVerticies As Integer = 2
            For intCurrent As Short = 1 To line.Verticies.Count - 1
                Dim v1 As PmRoutingVertex = line.Verticies(intCurrent - 1)
                Dim v2 As PmRoutingVertex = line.Verticies(intCurrent)
                Dim iHorizontalLineAdjust As Double
                ' Only horizontal segments get jumps, one wherever they cross a vertical lane.
                If v2.Y = v1.Y Then
                    Dim XLanes As List(Of Double)
                    ' make sure v1 and v2 are not the same point and    
                    If v2.Avenue Is v1.Avenue Then
                        XLanes = v2.Avenue.VLaneSet.GetVLanesCrossed(v2.Y, v1.X, v2.X)
                    Else
                        XLanes = v1.Avenue.VLaneSet.GetVLanesCrossed(v2.Y, v1.X, v2.X)
                        XLanes.AddRange(v2.Avenue.VLaneSet.GetVLanesCrossed(v2.Y, v1.X, v2.X))
                    End If
                    Dim iDirection As Integer = SwInteger.IIf(v1.X > v2.X, -1, 1)

                    Dim intlane As Integer = 0
                    While intlane <= (XLanes.Count - 1)
                        iHorizontalLineAdjust = XLanes(intlane)
                        Dim iDelta As Double = (LineJumpDelta * iDirection)
                        ' Consecutive lanes closer than two jump widths are merged into one jump.
                        ' For lanes at 3.00, 3.05 and 3.30 heading right, the first two give one
                        ' jump centred at 3.025 with half-width 0.067, and 3.30 gets its own jump.
                        If intlane < XLanes.Count - 1 Then
                            Dim intHigh As Integer = intlane
                            For intNextLower As Integer = intlane + 1 To XLanes.Count - 1
                                If Math.Abs(XLanes(intNextLower) - XLanes(intNextLower - 1)) < (2 * Math.Abs(iDelta)) Then
                                    intHigh = intNextLower
                                Else
                                    Exit For
                                End If
                            Next
                            Dim vl As Double = XLanes(intlane)
                            Dim vh As Double = XLanes(intHigh)
                            iHorizontalLineAdjust = (vl + vh) / 2
                            iDelta = iDirection * (Math.Abs(vl - vh) + (2 * Math.Abs(iDelta))) / 2
                            intlane = intHigh + 1
                        Else
                            intlane += 1
                        End If
                        ' draw horizontal portion of line
                        SwVisioShape.GeometryAddLineTo(vLine, 10, intLineVerticies, iHorizontalLineAdjust - iDelta - jx0, v2.Y - jy0)
                        intLineVerticies += 1
                        SwVisioShape.GeometryAddArcTo(vLine, 10, intLineVerticies, iHorizontalLineAdjust + iDelta - jx0, v2.Y - jy0, -iDelta)
                        intLineVerticies += 1
                    End While
                End If

                ' draw horizontal portion of line
                SwVisioShape.GeometryAddLineTo(vLine, 10, intLineVerticies, v2.X - jx0, v2.Y - jy0)
                intLineVerticies += 1
            Next

            If line.ShowBeginArrowHead Then
                SwVisioShape.SetCellIntegerValue(vLine, "BeginArrow", 5) ' Solid arrowhead
                SwVisioShape.SetCellIntegerValue(vLine, "BeginArrowSize", 4)
            End If

            If line.ShowEndArrowHead Then
                SwVisioShape.SetCellIntegerValue(vLine, "EndArrow", 5) ' Solid arrowhead
                SwVisioShape.SetCellIntegerValue(vLine, "EndArrowSize", 4)
            End If
            If RouterParams.ShowDiagnosticLineNumbers AndAlso line.DiagnosticLineNumber Then
                SwVisioShape.SetText(vLine, line.DiagnosticLineNumber.ToString)
            End If
        End If
    End Sub
#End Region
End Class
End Namespace
