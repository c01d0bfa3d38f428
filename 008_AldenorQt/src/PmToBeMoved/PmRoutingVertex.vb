' Represents one point of a routing line, typed by what it is anchored to. X and Y are either
' pinned values or, while unset (NaN), derived on each read from the vertex type. The derived
' values come from block attribute positions on the map, avenue centres, street centres, or the
' page's client edges for off-page arrows. FreezeY pins the derived Y and UnsetY releases it, and
' neighbour lookups go through the line's vertex list.
Imports Aldenor.Types

Namespace PmToBeMoved

Public Class PmRoutingVertex
  Public Line As PmRoutingLine
  Public VertexType As PmRoutingVertexType
  Public Avenue As PmRoutingAvenue
  Public Street As PmRoutingStreet
  Public VLane As PmRoutingVLaneSetVLane
  Public RoutingBlock As PmRoutingBlock
  Public Attribute As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode

  Public RemoveFlag As Boolean

  ''' <summary>
  ''' NaN marks an unpinned coordinate; both getters test for it before deriving a value.
  ''' </summary>
  Private mvarX As Double = Double.NaN
  Private mvarY As Double = Double.NaN

  Public Sub New(ByVal line As PmRoutingLine, ByVal intVertexType As PmRoutingVertexType)
    Me.Line = line
    VertexType = intVertexType
  End Sub

  Public ReadOnly Property Index() As Integer
    Get
      Try
        ' IndexOf gives -1 when this vertex is no longer in its line's list; 0 is used only if the
        ' lookup throws.
        Index = Line.Verticies.IndexOf(Me)
      Catch ex As Exception
        Index = 0
      End Try
    End Get
  End Property

  Public Property X() As Double
    Get
      If Not Double.IsNaN(mvarX) Then
        X = mvarX
      Else
        Select Case VertexType
          Case PmRoutingVertexType.AttributeOnLeft, PmRoutingVertexType.AttributeOnRight
            X = Line.Map.AttributeXPos(Attribute)
          Case PmRoutingVertexType.AvenueAtAttribute, PmRoutingVertexType.AvenueAtStreet
            X = Avenue.XCenter
          Case PmRoutingVertexType.OffPageArrowToRight
            X = Line.Map.PmPageClientRight
          Case PmRoutingVertexType.OffPageArrowToLeft
            X = Line.Map.PmPageClientLeft
          Case Else
            Stop
        End Select
      End If
    End Get
    Set(ByVal value As Double)
      mvarX = value
    End Set
  End Property

  Public Property Y() As Double
    Get
      If Not Double.IsNaN(mvarY) Then
        Y = mvarY
      Else
        Select Case VertexType
          Case PmRoutingVertexType.AttributeOnLeft, PmRoutingVertexType.AttributeOnRight, PmRoutingVertexType.AvenueAtAttribute
            Y = Line.Map.AttributeYPos(Attribute)
          Case PmRoutingVertexType.AvenueAtStreet
            Y = Street.YCenter
          Case PmRoutingVertexType.OffPageArrowToRight
            ' Off-page arrow vertices have no Y rule, so their Y must be pinned with FreezeY
            ' before the type changes, as AdjustForSubPage does.
            Stop
          Case PmRoutingVertexType.OffPageArrowToLeft
            Stop
          Case Else
            Stop
        End Select
      End If
    End Get
    Set(ByVal value As Double)
      mvarY = value
    End Set
  End Property

  Public Sub FreezeY()
    ' Reads the derived Y and writes it back. This pins the vertex, so later changes to its type,
    ' street or attribute no longer move it vertically.
    Y = Me.Y
  End Sub

  Public Function YRangeTop() As Double
    If Not Double.IsNaN(mvarY) Then
      YRangeTop = mvarY
    Else
      Select Case VertexType
        Case PmRoutingVertexType.AttributeOnLeft, PmRoutingVertexType.AttributeOnRight, PmRoutingVertexType.AvenueAtAttribute
          YRangeTop = Line.Map.AttributeYPos(Attribute)
        Case PmRoutingVertexType.AvenueAtStreet
          ' A street vertex may sit anywhere between its street's top and bottom; pinned and
          ' attribute vertices give the same value for both ends of the range.
          YRangeTop = Street.YTop
        Case Else
          Stop
      End Select
    End If
  End Function

  Public Function YRangeBottom() As Double
    If Not Double.IsNaN(mvarY) Then
      YRangeBottom = mvarY
    Else
      Select Case VertexType
        Case PmRoutingVertexType.AttributeOnLeft, PmRoutingVertexType.AttributeOnRight, PmRoutingVertexType.AvenueAtAttribute
          YRangeBottom = Line.Map.AttributeYPos(Attribute)
        Case PmRoutingVertexType.AvenueAtStreet
          YRangeBottom = Street.YBottom
        Case Else
          Stop
      End Select
    End If
  End Function

  Public Sub UnsetY()
    Y = Double.NaN
  End Sub

  ''' <summary>
  ''' Declared Shadows, so it runs only through a PmRoutingVertex reference, not through Object.
  ''' </summary>
  Public Shadows Function ToString() As String
    ToString = "(" & SwDouble.Format(X, "0.0000", False) & ", " & SwDouble.Format(Y, "0.0000", False) & ")"
  End Function

  Public Function IsFromStreetOnRight() As Boolean
    If VertexType = PmRoutingVertexType.AvenueAtStreet Then
      ' Non-street vertices fall through and return False; for street vertices this compares the
      ' street's column index with the avenue index.
      IsFromStreetOnRight = (Street.Column.Index >= Avenue.Index)
    End If
  End Function

  Public Function IsToStreetOnLeft() As Boolean
    If VertexType = PmRoutingVertexType.AvenueAtStreet Then
      IsToStreetOnLeft = (Street.Column.Index = Avenue.Index)
    End If
  End Function

  Public Function PreviousVertex() As PmRoutingVertex
    Try
      ' The first vertex asks for index -1, which throws and yields Nothing; NextVertex does the
      ' same past the last vertex.
      PreviousVertex = Line.Verticies(Index - 1)
    Catch Ex As Exception
      PreviousVertex = Nothing
    End Try
  End Function

  Public Function NextVertex() As PmRoutingVertex
    Try
      NextVertex = Line.Verticies(Index + 1)
    Catch Ex As Exception
      NextVertex = Nothing
    End Try
  End Function
End Class


End Namespace
