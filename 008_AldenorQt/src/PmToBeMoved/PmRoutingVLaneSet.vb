' Packs vertical route segments into vertical lanes so that segments sharing a lane never overlap
' in Y. PmRoutingVLaneSet keeps its lanes ordered by HorizontalAllocationPriority. Each segment
' goes first-fit into the earliest lane that accepts it, and a new lane is made when none does.
' AddSegmentList splits segments by the feedback direction each one worked out in its constructor.
' It packs left and right feedback segments into their own lanes with extreme priorities, then
' packs the rest into the combined list. Once lanes hold their segments, setting a lane's XPos
' moves every vertex it owns.
Namespace PmToBeMoved

    Public Class PmRoutingVLaneSet

        ''' <summary>
        ''' Kept ascending by HorizontalAllocationPriority when lanes enter through
        ''' AddVLaneWithPriority; a lane's Index is its position in this list.
        ''' </summary>
        Public VLanes As New List(Of PmRoutingVLaneSetVLane)
        Public Avenue As PmRoutingAvenue

        Public Sub New(ByVal ave As PmRoutingAvenue)
            Avenue = ave
        End Sub

        ''' <summary>
        ''' Inserts before the first lane with a strictly greater priority, so a new lane goes after
        ''' any lanes of equal priority. Example: priorities 0, 0, 1000 plus a new 0 gives 0, 0, 0
        ''' (new), 1000.
        ''' </summary>
        Public Sub AddVLaneWithPriority(ByVal vlane As PmRoutingVLaneSetVLane)

            If VLanes.Count = 0 Then
                VLanes.Add(vlane)
            Else
                Dim i As Integer
                For i = 0 To VLanes.Count - 1
                    If vlane.HorizontalAllocationPriority < VLanes.Item(i).HorizontalAllocationPriority Then
                        VLanes.Insert(i, vlane)
                        Return
                    End If
                Next
                VLanes.Add(vlane)
            End If

        End Sub

        ''' <summary>
        ''' First-fit: lanes are scanned in priority order and the first with no Y overlap takes the
        ''' segment. A segment that fits nowhere gets a fresh lane of priority 0, placed after every
        ''' lane of priority 0 or less and before the positive ones.
        ''' </summary>
        Public Sub AddSegment(ByVal segment As PmRoutingVLaneSetSegment)
            Dim VLaneFit As PmRoutingVLaneSetVLane
            Dim NewVLane As PmRoutingVLaneSetVLane

            For Each VLaneFit In VLanes
                If VLaneFit.DoesSegmentFit(segment) Then
                    VLaneFit.AddSegment(segment)
                    Return
                End If
            Next

            NewVLane = New PmRoutingVLaneSetVLane(Me)
            NewVLane.AddSegment(segment)
            AddVLaneWithPriority(NewVLane)

        End Sub

        Public Sub AddSegment(ByVal vertex1 As PmRoutingVertex, ByVal vertex2 As PmRoutingVertex)
            AddSegment(New PmRoutingVLaneSetSegment(vertex1, vertex2))
        End Sub

        ''' <summary>
        ''' Sorts and inserts a list of segments in VLanes
        ''' </summary>
        Public Sub AddSegmentList(ByVal listSegments As List(Of PmRoutingVLaneSetSegment))
            Dim segment As PmRoutingVLaneSetSegment
            Dim segmentsLeft As New List(Of PmRoutingVLaneSetSegment)
            Dim segmentsRight As New List(Of PmRoutingVLaneSetSegment)
            Dim segmentsNotFeedback As New List(Of PmRoutingVLaneSetSegment)

            ' Each segment lands in exactly one group, because the segment constructor sets at
            ' most one of the two feedback flags.
            For Each segment In listSegments
                If segment.IsFeedbackToLeft Then
                    segmentsLeft.Add(segment)
                ElseIf segment.IsFeedbackToRight Then
                    segmentsRight.Add(segment)
                Else
                    segmentsNotFeedback.Add(segment)
                End If
            Next

            ' Each side is packed in Height order as SwDouble.Compare ranks it. List.Sort is not
            ' stable, so segments of equal height may come out in any order.
            SortSegmentListByHeight(segmentsLeft)
            SortSegmentListByHeight(segmentsRight)

            Dim VLanesLeft As New List(Of PmRoutingVLaneSetVLane)
            Dim VLaneLeft As PmRoutingVLaneSetVLane

            ' Packing uses a local list, so left segments share lanes only with other left
            ' segments. These lanes are not in VLanes yet, so their Index stays -1 until the merge
            ' below.
            For Each segment In segmentsLeft
                For Each VLaneLeft In VLanesLeft
                    If VLaneLeft.DoesSegmentFit(segment) Then
                        VLaneLeft.AddSegment(segment)
                        GoTo SegmentAddedContinue
                    End If
                Next
                ' Left lanes get -1000, -999, -998 and so on in creation order, so the merge puts
                ' them at the front of VLanes in that same order, ahead of ordinary priority-0
                ' lanes.
                VLaneLeft = New PmRoutingVLaneSetVLane(Me, -1000 + VLanesLeft.Count)
                VLanesLeft.Add(VLaneLeft)
                VLaneLeft.AddSegment(segment)
SegmentAddedContinue:
            Next

            Dim VLanesRight As New List(Of PmRoutingVLaneSetVLane)
            Dim VLaneRight As PmRoutingVLaneSetVLane

            For Each segment In segmentsRight
                For Each VLaneRight In VLanesRight
                    If VLaneRight.DoesSegmentFit(segment) Then
                        VLaneRight.AddSegment(segment)
                        GoTo SegmentAddedRight
                    End If
                Next
                ' Right lanes get 1000, 999, 998 and so on, so after the merge they sit at the end
                ' of VLanes in reverse creation order: the first right lane created ends up last.
                VLaneRight = New PmRoutingVLaneSetVLane(Me, 1000 - VLanesRight.Count)
                VLanesRight.Add(VLaneRight)
                VLaneRight.AddSegment(segment)
SegmentAddedRight:
            Next

            ' Each finished lane is positioned once. Lanes already in VLanes stay, so repeated
            ' calls add further feedback lanes next to the earlier ones of equal priority.
            For Each VLaneLeft In VLanesLeft
                Me.AddVLaneWithPriority(VLaneLeft)
            Next
            For Each VLaneRight In VLanesRight
                Me.AddVLaneWithPriority(VLaneRight)
            Next

            ' Non-feedback segments go last, in reverse input order, through the general
            ' first-fit, so they may also share a feedback lane wherever its Y range is free.
            segmentsNotFeedback.Reverse()
            For Each segment In segmentsNotFeedback
                AddSegment(segment)
            Next

        End Sub

        Private Sub SortSegmentListByHeight(ByVal listSegments As List(Of PmRoutingVLaneSetSegment))
            listSegments.Sort(New SortSegmentListByHeightComparer())
        End Sub

        ''' <summary>
        ''' Keeps the fitting lane with the largest priority, but only among priorities above 0,
        ''' because the running best starts at 0 and the test is strict. Example: if only lanes of
        ''' -1000 and 0 fit, the result is Nothing.
        ''' </summary>
        Private Function FindHighestPriorityFit(ByVal listVLanes As List(Of PmRoutingVLaneSetVLane), ByVal segment As PmRoutingVLaneSetSegment) As PmRoutingVLaneSetVLane
            Dim intHorizontalPriority As Double = 0
            Dim VLaneFit As PmRoutingVLaneSetVLane = Nothing
            Dim VLaneCheck As PmRoutingVLaneSetVLane

            For Each VLaneCheck In listVLanes
                If VLaneCheck.DoesSegmentFit(segment) Then
                    If VLaneCheck.HorizontalAllocationPriority > intHorizontalPriority Then
                        intHorizontalPriority = VLaneCheck.HorizontalAllocationPriority
                        VLaneFit = VLaneCheck
                    End If
                End If
            Next

            Return VLaneFit

        End Function

        ''' <summary>
        ''' Orders segments by Height() as ranked by SwDouble.Compare; the segments themselves are
        ''' not changed.
        ''' </summary>
        Public Class SortSegmentListByHeightComparer
            Implements Generic.IComparer(Of PmRoutingVLaneSetSegment)
            Public Function Compare(ByVal x As PmRoutingVLaneSetSegment, ByVal y As PmRoutingVLaneSetSegment) As Integer Implements Generic.IComparer(Of PmRoutingVLaneSetSegment).Compare
                Return Global.Aldenor.Types.SwDouble.Compare(x.Height(), y.Height())
            End Function

        End Class

        ''' <summary>
        ''' A list of all VLane X coordinates which are within the x1..x2 bounds and cross the Y position.
        ''' X coordinates are returned in descending order (if x1 is left of x2).
        ''' </summary>
        Public Function GetVLanesCrossed(ByVal dblY As Double, ByVal dblX1 As Double, ByVal dblX2 As Double) As List(Of Double)
            Dim VLane As PmRoutingVLaneSetVLane
            Dim listVLaneXPositions As New List(Of Double)

            For Each VLane In VLanes
                ' Both bounds are strict, so a lane exactly at dblX1 or dblX2 is excluded, and the
                ' order of the two X arguments does not matter for this test. Example: X1 = 0 and
                ' X2 = 10 with lanes at 2, 5 and 10 keeps at most 2 and 5.
                If Math.Min(dblX1, dblX2) < VLane.XPos AndAlso Math.Max(dblX1, dblX2) > VLane.XPos Then
                    If VLane.DoesAnySegmentCross(dblY) Then
                        listVLaneXPositions.Add(VLane.XPos)
                    End If
                End If
            Next

            ' The list is reversed only when dblX1 < dblX2, so swapping the two X arguments
            ' reverses the returned order.
            listVLaneXPositions.Sort(AddressOf Global.Aldenor.Types.SwDouble.Compare)

            If dblX1 < dblX2 Then
                listVLaneXPositions.Reverse()
            End If

            Return listVLaneXPositions

        End Function

    End Class

    ''' <summary>
    ''' One vertical lane: segments sharing a single X position, with pairwise non-overlapping Y
    ''' ranges as long as segments arrive after a DoesSegmentFit check.
    ''' </summary>
    Public Class PmRoutingVLaneSetVLane

        Public VLaneSet As PmRoutingVLaneSet
        Public Segments As New List(Of PmRoutingVLaneSetSegment)
        Public HorizontalAllocationPriority As Double
        Private mvarXPos As Double

        Public Property XPos() As Double
            Get
                Return mvarXPos
            End Get
            Set(value As Double)
                ' The setter pushes the new X into both vertices of every segment already in the
                ' lane. Segments added later keep their own X until XPos is set again, so lanes
                ' should be positioned after packing is finished.
                Dim segment As PmRoutingVLaneSetSegment
                For Each segment In Segments
                    segment.Vertex1.X = value
                    segment.Vertex2.X = value
                Next segment

                mvarXPos = value
            End Set
        End Property

        ''' <summary>
        ''' Priority defaults to 0, the value the plain AddSegment gives new lanes.
        ''' </summary>
        Public Sub New(ByVal setVLane As PmRoutingVLaneSet, Optional ByVal intHorizontalAllocationPriority As Double = 0)
            VLaneSet = setVLane
            HorizontalAllocationPriority = intHorizontalAllocationPriority
        End Sub

        ''' <summary>
        ''' Linear search; the result is -1 while the lane is not in its set's VLanes, as for lanes
        ''' still in AddSegmentList's local lists.
        ''' </summary>
        Public ReadOnly Property Index() As Integer
            Get
                Return VLaneSet.VLanes.IndexOf(Me)
            End Get
        End Property

        ''' <summary>
        ''' No fit check is made here, so callers test DoesSegmentFit first. The segment's
        ''' back-reference is overwritten, so a segment added to two lanes points only to the last
        ''' one.
        ''' </summary>
        Public Sub AddSegment(ByVal segment As PmRoutingVLaneSetSegment)
            segment.VLane = Me
            Segments.Add(segment)
        End Sub

        Public Sub AddSegment(ByVal vertex1 As PmRoutingVertex, ByVal vertex2 As PmRoutingVertex)
            AddSegment(New PmRoutingVLaneSetSegment(vertex1, vertex2))
        End Sub

        ''' <summary>
        ''' An empty lane accepts anything. Overlap is inclusive, so a segment touching an existing
        ''' one at a single Y is rejected.
        ''' </summary>
        Public Function DoesSegmentFit(ByVal segment As PmRoutingVLaneSetSegment) As Boolean

            Dim VLaneSegment As PmRoutingVLaneSetSegment

            For Each VLaneSegment In Segments
                If VLaneSegment.Overlaps(segment) Then
                    Return False
                End If
            Next

            Return True

        End Function

        ''' <summary>
        ''' True if at least one segment strictly spans dblYPos; segments with a removed vertex
        ''' never count.
        ''' </summary>
        Public Function DoesAnySegmentCross(ByVal dblYPos As Double) As Boolean

            Dim segment As PmRoutingVLaneSetSegment

            For Each segment In Segments
                If segment.DoesSegmentCross(dblYPos) Then
                    Return True
                End If
            Next

            Return False

        End Function

    End Class

    ''' <summary>
    ''' A vertical run between two route vertices. Its Y extent is the union of both vertices' Y
    ''' ranges, and its feedback direction is fixed when it is built.
    ''' </summary>
    Public Class PmRoutingVLaneSetSegment

        Public Vertex1 As PmRoutingVertex
        Public Vertex2 As PmRoutingVertex
        Public VLane As PmRoutingVLaneSetVLane

        Private mvarIsFeedbackToLeft As Boolean
        Private mvarIsFeedbackToRight As Boolean

        Public Sub New(ByVal vertex1 As PmRoutingVertex, ByVal vertex2 As PmRoutingVertex)
            Me.Vertex1 = vertex1
            Me.Vertex2 = vertex2

            ' Classification runs only here, so later changes to vertex X, including through XPos,
            ' leave the flags as they were.
            DetermineIfFeedbackSegment()
        End Sub

        Public Function YTop() As Double
            Return Math.Max(Vertex1.YRangeTop(), Vertex2.YRangeTop())
        End Function

        Public Function YBottom() As Double
            Return Math.Min(Vertex1.YRangeBottom(), Vertex2.YRangeBottom())
        End Function

        ''' <summary>
        ''' Example: vertex ranges 2..4 and 1..3 give YTop 4 and YBottom 1, so Height is 3.
        ''' </summary>
        Public Function Height() As Double
            Return YTop() - YBottom()
        End Function

        Public ReadOnly Property IsFeedbackToLeft() As Boolean
            Get
                Return mvarIsFeedbackToLeft
            End Get

        End Property

        Public ReadOnly Property IsFeedbackToRight() As Boolean
            Get
                Return mvarIsFeedbackToRight
            End Get

        End Property

        ''' <summary>
        ''' Closed-interval test: [0,1] and [1,2] overlap because 0 &lt;= 2 and 1 &lt;= 1.
        ''' </summary>
        Public Function Overlaps(ByVal segment As PmRoutingVLaneSetSegment) As Boolean
            Return YBottom() <= segment.YTop() AndAlso segment.YBottom() <= YTop()

        End Function

        Public Function DoesSegmentCross(ByVal dblYPos As Double) As Boolean

            If Vertex1.RemoveFlag OrElse Vertex2.RemoveFlag Then
                Return False
            End If

            ' Strict at both ends, so a Y equal to the segment's top or bottom is not a crossing.
            Return YTop() > dblYPos AndAlso YBottom() < dblYPos
        End Function

        Private Sub DetermineIfFeedbackSegment()
            Dim preVert As PmRoutingVertex
            Dim postVert As PmRoutingVertex

            ' When Vertex1's previous vertex is Vertex2, the path runs from Vertex2 to Vertex1.
            ' The outer neighbours are then taken from the opposite sides, keeping preVert beside
            ' Vertex1 and postVert beside Vertex2. Both neighbours must exist, since their X is
            ' read next.
            If Vertex1.PreviousVertex Is Vertex2 Then
                preVert = Vertex1.NextVertex()
                postVert = Vertex2.PreviousVertex()
            Else
                preVert = Vertex1.PreviousVertex()
                postVert = Vertex2.NextVertex()
            End If

            ' Left when both outer neighbours lie left of their ends, right when both lie right;
            ' mixed or equal X leaves both flags False. Example: both ends at X 5, preVert at 2
            ' and postVert at 3 give feedback to the left.
            If preVert.X < Vertex1.X AndAlso postVert.X < Vertex2.X Then
                mvarIsFeedbackToLeft = True
            ElseIf preVert.X > Vertex1.X AndAlso postVert.X > Vertex2.X Then
                mvarIsFeedbackToRight = True
            End If
        End Sub

    End Class

End Namespace
