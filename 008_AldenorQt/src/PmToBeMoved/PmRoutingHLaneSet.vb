' Tracks which horizontal lanes of a page are in use. Lanes are 1/VLinesPerInch inch apart, and a
' Y position maps to a lane index by rounding. A lane's slot is created only on first write
' through GetEntry or AddVertexToEntry. A lane counts as free when its slot is absent or holds no
' vertices. The street queries scan a street's lanes from its top index down to its bottom index,
' and DistributeInStreet spreads a requested number of picks over the free lanes.
Imports Aldenor.Types

Namespace PmToBeMoved

Public Class PmRoutingHLaneSet
  Public Shared VLinesPerInch As Integer = 20

  Public PageHeight As Double
  Private Items() As PmRoutingHLaneSetEntry

  Public Sub New(ByVal dblPageHeight As Double)
    PageHeight = dblPageHeight
    ' The array's upper bound is the page height's lane index, so a page 11 inches high gets slots
    ' 0 to 220.
    ReDim Items(PmRoutingHLaneSet.YPosToIndex(dblPageHeight))
  End Sub

  Public Shared Function YPosToIndex(ByVal dblY As Double) As Integer
    ' CInt rounds to the nearest lane: at 20 lanes per inch, 1.23 becomes 24.6 and then 25.
    YPosToIndex = CInt(dblY * VLinesPerInch)
  End Function

  Public Shared Function IndexToYPos(ByVal intIndex As Integer) As Double
    IndexToYPos = intIndex / PmRoutingHLaneSet.VLinesPerInch
  End Function

  Public Function EntryIsEmpty(ByVal dblY As Double) As Boolean
    Dim intIndex As Integer = YPosToIndex(dblY)
    EntryIsEmpty = (Items(intIndex) Is Nothing OrElse (Items(intIndex).Verticies.Count = 0))
  End Function

  Public Function EntryIsEmpty(ByVal intIndex As Integer) As Boolean
    EntryIsEmpty = (Items(intIndex) Is Nothing OrElse (Items(intIndex).Verticies.Count = 0))
  End Function

  Public Function GetEntry(ByVal dblY As Double) As PmRoutingHLaneSetEntry
    Dim intIndex As Integer = YPosToIndex(dblY)
    If Items(intIndex) Is Nothing Then Items(intIndex) = New PmRoutingHLaneSetEntry
    GetEntry = Items(intIndex)
  End Function

  Public Function GetEntry(ByVal intIndex As Integer) As PmRoutingHLaneSetEntry
    If Items(intIndex) Is Nothing Then Items(intIndex) = New PmRoutingHLaneSetEntry
    GetEntry = Items(intIndex)
  End Function

  Public Sub AddVertexToEntry(ByVal dblY As Double, ByVal vertex As PmRoutingVertex)
    With GetEntry(dblY)
      .Verticies.Add(vertex)
    End With
  End Sub

  Public Sub AddVertexToEntry(ByVal intIndex As Integer, ByVal vertex As PmRoutingVertex)
    With GetEntry(intIndex)
      .Verticies.Add(vertex)
    End With
  End Sub

  Public Function GetAvailableCount(ByVal street As PmRoutingStreet) As Integer
    With street
      ' Street Y runs from YTop down to YBottom, so the loop steps downward; YTop 2.0 and YBottom
      ' 1.5 scan lanes 40 down to 30.
      For i As Integer = .HLaneTopIndex To .HLaneBottomIndex Step -1
        If EntryIsEmpty(i) Then GetAvailableCount += 1
      Next
    End With
  End Function

  Public Function GetAvailableIndicies(ByVal street As PmRoutingStreet) As ArrayList
    GetAvailableIndicies = New ArrayList
    With street
      For i As Integer = .HLaneTopIndex To .HLaneBottomIndex Step -1
        If EntryIsEmpty(i) Then GetAvailableIndicies.Add(i)
      Next
    End With
  End Function

  Public Function GetNextAvailableIndex(ByVal street As PmRoutingStreet, Optional ByVal intHLaneStart As Integer = -1) As Integer
    With street
      ' Starts at intHLaneStart when one is given, otherwise at the street's top lane, and returns
      ' -1 when no free lane remains below that point.
      For i As Integer = SwInteger.IIf(intHLaneStart <> -1, intHLaneStart, .HLaneTopIndex) To .HLaneBottomIndex Step -1
        If EntryIsEmpty(i) Then Return i
      Next
    End With
    Return -1
  End Function

  Public Function DistributeInStreet(ByVal street As PmRoutingStreet, ByVal intCountToDistribute As Integer) As ArrayList
    Dim arySelectedIndicies As New ArrayList
    Dim aryAvailableIndicies As ArrayList = GetAvailableIndicies(street)
    If aryAvailableIndicies.Count < intCountToDistribute Then Return Nothing
    Dim intAvailableCount As Integer = aryAvailableIndicies.Count - intCountToDistribute
    Dim intDivisor As Integer = intCountToDistribute + 1
    ' Spare lanes are shared among the gaps around the picks. With 10 free lanes and 3 picks, 7
    ' spare lanes over 4 gaps gives 1.75 each, so the picks land at list positions 2, 4 and 7.
    Dim dblLaneOffset As Double = intAvailableCount / intDivisor
    Dim dblFromOffset As Double = 0

    If dblLaneOffset >= 1 Then
      dblFromOffset = dblLaneOffset
      For i As Integer = 1 To intCountToDistribute
        arySelectedIndicies.Add(aryAvailableIndicies(CInt(dblFromOffset)))
        dblFromOffset += 1 + dblLaneOffset
      Next
    Else
      ' With less than one spare lane per gap, the first and last free lanes are used instead: 5
      ' free lanes and 3 picks give an offset of 2/2 = 1, picking positions 0, 2 and 4.
      dblLaneOffset = intAvailableCount / (intDivisor - 2)
      dblFromOffset = 0
      For i As Integer = 1 To intCountToDistribute
        arySelectedIndicies.Add(aryAvailableIndicies(CInt(dblFromOffset)))
        dblFromOffset += 1 + dblLaneOffset
      Next
    End If
    ' Lane indices come from the free list in top-to-bottom order; nothing is added to the chosen
    ' slots here.
    Return arySelectedIndicies
  End Function
End Class
End Namespace
