' Tracks one layout column in the routing map: its horizontal span, the layout column it came
' from, and the blocks and streets stacked in it, each appended in order by the Add functions with
' this column as owner. The map's line router asks a column for the street nearest a Y position
' when a line crosses it, preferring a street on the side toward the line's end point. When
' avenues are widened, MoveColumn shifts the span and every block's layout pin together.
Imports System.Collections.Generic
Imports Aldenor.Office
Namespace PmToBeMoved
Public Class PmRoutingColumn
    Public Map As PmRoutingMap
    Public Index As Integer
    Public Streets As New List(Of PmRoutingStreet)
    Public Blocks As New List(Of PmRoutingBlock)
    Public XLeft, XRight As Double
    Public LayoutColumn As PmAsdBlockLayoutColumn
    Public Sub New(ByVal map As PmRoutingMap, ByVal intIndex As Integer, ByVal dblXLeft As Double, ByVal dblXRight As Double, ByVal colLayout As PmAsdBlockLayoutColumn)
        Me.Map = map
        Me.Index = intIndex
        Me.XLeft = dblXLeft
        Me.XRight = dblXRight
        Me.LayoutColumn = colLayout
    End Sub
    Public Function AddBlock(ByVal dblYTop As Double, ByVal dblYBottom As Double, ByVal entryLayout As PmAsdBlockLayoutEntry) As PmRoutingBlock
        ' Index is the count before adding, so it matches the block's position in Blocks.
        Dim block As New PmRoutingBlock(Me, Me.Blocks.Count, dblYTop, dblYBottom, entryLayout)
        Me.Blocks.Add(block)
        Return block
    End Function
    Public Function AddStreet(ByVal dblYTop As Double, ByVal dblYBottom As Double) As PmRoutingStreet
        Dim street As New PmRoutingStreet(Me, Me.Blocks.Count, dblYTop, dblYBottom)
        Me.Streets.Add(street)
        Return street
    End Function
    Public Function FindClosestStreet(ByVal dblY As Double) As PmRoutingStreet
        ' Use this routing when we can't figure out a better answer. 
        Dim streetFound As PmRoutingStreet = Nothing
        ' Any finite distance beats MaxValue, so the first street is taken; an empty Streets list
        ' returns Nothing.
        Dim dblDelta As Double = Double.MaxValue
        For Each street As PmRoutingStreet In Me.Streets
            Dim dbl As Double = Math.Abs(dblY - street.YCenter)
            If dbl < dblDelta Then
                dblDelta = dbl
                streetFound = street
            End If
        Next
        Return streetFound
    End Function
    Public Function FindClosestStreetInCorrectDirection(ByVal dblY As Double, ByVal dblYEndPoint As Double) As PmRoutingStreet
        Dim streetFound As PmRoutingStreet = Nothing
        Dim dblDelta As Double = Double.MaxValue
        For Each street As PmRoutingStreet In Me.Streets
            Dim dbl As Double = Math.Abs(dblY - street.YCenter)
            If dbl < dblDelta Then
                ' Only streets strictly on the end point's side qualify, e.g. Y 5 heading to 2
                ' takes the nearest street centered below 5.
                If dblYEndPoint > dblY Then
                    If street.YCenter > dblY Then
                        dblDelta = dbl
                        streetFound = street
                    End If
                Else
                    If street.YCenter < dblY Then
                        dblDelta = dbl
                        streetFound = street
                    End If
                End If
            End If
        Next
        If streetFound Is Nothing Then
            Return FindClosestStreet(dblY)
        Else
            Return streetFound
        End If
    End Function
    Public Sub MoveColumn(ByVal dblXDelta As Double)
        Me.XLeft += dblXDelta
        Me.XRight += dblXDelta

        For Each block As PmRoutingBlock In Me.Blocks
            block.LayoutEntry.AdjustPinX(dblXDelta)
        Next
    End Sub
End Class
End Namespace
