' Holds one block's place in a routing column. Its Y extent comes from the constructor and its X
' edges come from the column. Construction links the layout entry's block back to this object.
Imports Aldenor.Types

Namespace PmToBeMoved

Public Class PmRoutingBlock
  Public Column As PmRoutingColumn
  Public Index As Integer
  Public YTop, YBottom As Double
  Public LayoutEntry As PmAsdBlockLayoutEntry

  Public Sub New(ByVal col As PmRoutingColumn, ByVal intIndex As Integer, ByVal dblYTop As Double, ByVal dblYBottom As Double, ByVal entryLayout As PmAsdBlockLayoutEntry)
    Column = col
    Index = intIndex
    YTop = dblYTop
    YBottom = dblYBottom
    LayoutEntry = entryLayout

    With entryLayout
      If .Block IsNot Nothing Then .Block.RoutingBlock = Me
    End With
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

  ''' <summary>
  ''' Both edges move by the same delta, so the height stays the same. The layout entry's pin moves
  ''' only when asked.
  ''' </summary>
  Public Sub MoveBlock(ByVal dblYDelta As Double, ByVal boolMoveLayoutEntry As Boolean)
    YTop += dblYDelta
    YBottom += dblYDelta
    If boolMoveLayoutEntry Then LayoutEntry.AdjustPinY(dblYDelta)
  End Sub
End Class

End Namespace
