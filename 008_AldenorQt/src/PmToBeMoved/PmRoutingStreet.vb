' Describes a horizontal routing street inside one column, spanning from YTop down to YBottom,
' with its X edges taken from the column. Its Y extent converts to horizontal-lane indices through
' PmRoutingHLaneSet. The vertices collected on its right avenue can be ordered by the nested
' comparer.
Imports Aldenor.Types

Namespace PmToBeMoved

Public Class PmRoutingStreet
  Public Column As PmRoutingColumn
  Public Index As Integer
  Public YTop, YBottom As Double
  Public CrossingLineCount As Integer

  Public RightAveVerticies As New List(Of PmRoutingVertex)

  Public Sub New(ByVal col As PmRoutingColumn, ByVal intIndex As Integer, ByVal dblYTop As Double, ByVal dblYBottom As Double)
    Column = col
    Index = intIndex
    YTop = dblYTop
    YBottom = dblYBottom
  End Sub

  Public ReadOnly Property XLeft() As Double
    Get
      XLeft = Column.XLeft
    End Get
  End Property

  Public ReadOnly Property XRight() As Double
    Get
      XRight = Column.XRight
    End Get
  End Property

  Public ReadOnly Property YCenter() As Double
    Get
      YCenter = (YTop + YBottom) / 2
    End Get
  End Property

  Public ReadOnly Property Height() As Double
    Get
      ' Positive only when YTop lies above YBottom, which the downward lane scans in
      ' PmRoutingHLaneSet also assume.
      Height = YTop - YBottom
    End Get
  End Property

  Public Function HLaneTopIndex() As Integer
    HLaneTopIndex = PmRoutingHLaneSet.YPosToIndex(YTop)
  End Function

  Public Function HLaneBottomIndex() As Integer
    HLaneBottomIndex = PmRoutingHLaneSet.YPosToIndex(YBottom)
  End Function

  Public Function HLaneCount() As Integer
    ' Both end lanes are counted: YTop 2.0 and YBottom 1.5 give lanes 40 down to 30, which is 11
    ' lanes at 20 per inch.
    HLaneCount = HLaneTopIndex() - HLaneBottomIndex() + 1
  End Function

  Public Sub SortRightAveVerticies(ByVal ave As PmRoutingAvenue)
    RightAveVerticies.Sort(New SortRightAveVerticiesComparer(ave))
  End Sub

  Public Class SortRightAveVerticiesComparer
    Implements Collections.Generic.IComparer(Of PmRoutingVertex)

    Private Avenue As PmRoutingAvenue

    Public Sub New(ByVal ave As PmRoutingAvenue)
      Avenue = ave
    End Sub

    ''' <summary>
    ''' Weights a vertex by where its previous vertex lies: above gives the VLane index, otherwise
    ''' 1000 minus it, so VLane 3 weighs 3 from above and 997 from below.
    ''' </summary>
    Public Function WeightVertex(ByVal vertex As PmRoutingVertex) As Double
      Dim vertexPrevious As PmRoutingVertex = vertex.PreviousVertex

      If vertexPrevious.Y > vertex.Y Then
        WeightVertex = vertexPrevious.VLane.Index
      Else
        WeightVertex = 1000 - vertexPrevious.VLane.Index
      End If
    End Function

    Public Function Compare(ByVal x As PmRoutingVertex, ByVal y As PmRoutingVertex) As Integer Implements System.Collections.Generic.IComparer(Of PmRoutingVertex).Compare
      ' The result is negated, so the sort runs by descending weight and vertices arriving from
      ' below come first.
      Compare = -SwDouble.Compare(WeightVertex(x), WeightVertex(y))
    End Function
  End Class
End Class

End Namespace
