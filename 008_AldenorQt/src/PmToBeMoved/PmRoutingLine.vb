' Represents one connector route as an ordered list of vertices, each added with the avenue or
' street it sits on. AdjustForSubPage trims the route to the avenues between the sub-page's
' AvenueLeft and AvenueRight. It classifies the route by comparing the avenues at its two ends and
' handles an end that sits on a boundary avenue. It then walks the vertices, turning boundary
' crossings into off-page arrow vertices and flagging the rest for removal. Flagged vertices are
' deleted at the end, and a route left with an unusable count is emptied.
Imports Microsoft.Office.Interop

Namespace PmToBeMoved

Public Class PmRoutingLine
  Public Map As PmRoutingMap
  Public Verticies As New List(Of PmRoutingVertex)
  Public Connector As Visio.Shape
  Public ShowBeginArrowHead, ShowEndArrowHead As Boolean
  Public DiagnosticLineNumber As Integer

  ''' <summary>
  ''' Shared by all lines; each edit made by AdjustForSubPage bumps it and stamps the line with the
  ''' new value.
  ''' </summary>
  Private Shared intDiagnosticLineNumber As Integer

  Public Sub New(ByVal map As PmRoutingMap)
    Me.Map = map
    DiagnosticLineNumber = map.GetDiagnosticLineNumber
  End Sub

  Public Overrides Function ToString() As String
    If Verticies.Count < 2 Then
      Return "Line"
    Else
      ' Shows the first vertex's avenue, then the last one's, for example A2<-A4 for a line from
      ' avenue 2 to avenue 4.
      Return "A" & CStr(Verticies(0).Avenue.Index) & "<-A" & CStr(Verticies(Verticies.Count - 1).Avenue.Index)
    End If
  End Function

  Public Function FirstVertex() As PmRoutingVertex
    If Verticies.Count = 0 Then
      Return Nothing
    Else
      Return Verticies(0)
    End If
  End Function

  Public Function LastVertex() As PmRoutingVertex
    If Verticies.Count = 0 Then
      Return Nothing
    Else
      Return Verticies(Verticies.Count - 1)
    End If
  End Function

  Public Function AddVertexAttributeOnLeft(ByVal attr As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode) As PmRoutingVertex
    Dim vertex As New PmRoutingVertex(Me, PmRoutingVertexType.AttributeOnLeft)
    With vertex
      ' The avenue index is the column's position counted from ColumnMin, plus one. With ColumnMin
      ' 1, column 3 gives avenue 3, while AddVertexAttributeOnRight gives avenue 2 for the same
      ' column.
      .Avenue = Map.Avenues(attr.ParentBlock.LayoutEntry.Column.ColumnNumber - Map.RouterParams.LayoutTable.ColumnMin + 1)
      .Attribute = attr
      Verticies.Add(vertex)
      AddVertexAttributeOnLeft = vertex
    End With
  End Function

  Public Function AddVertexAttributeOnRight(ByVal attr As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode) As PmRoutingVertex
    Dim vertex As New PmRoutingVertex(Me, PmRoutingVertexType.AttributeOnRight)
    With vertex
      .Avenue = Map.Avenues(attr.ParentBlock.LayoutEntry.Column.ColumnNumber - Map.RouterParams.LayoutTable.ColumnMin)
      .Attribute = attr
      Verticies.Add(vertex)
      AddVertexAttributeOnRight = vertex
    End With
  End Function

  Public Function AddVertexAvenueAtAttribute(ByVal ave As PmRoutingAvenue, ByVal attr As Node.Devices.Asd.AsdBlocks.VeltaLiaAsdBlockAttributeNode) As PmRoutingVertex
    Dim vertex As New PmRoutingVertex(Me, PmRoutingVertexType.AvenueAtAttribute)
    With vertex
      .Avenue = ave
      .Attribute = attr
      Verticies.Add(vertex)
      AddVertexAvenueAtAttribute = vertex
    End With
  End Function

  Public Function AddVertexAvenueAtStreet(ByVal ave As PmRoutingAvenue, ByVal street As PmRoutingStreet) As PmRoutingVertex
    Dim vertex As New PmRoutingVertex(Me, PmRoutingVertexType.AvenueAtStreet)
    With vertex
      .Avenue = ave
      .Street = street
      Verticies.Add(vertex)
      AddVertexAvenueAtStreet = vertex
    End With
  End Function

  Private Enum AdjustForSubPageDirection
    None
    SameAvenue
    RightToLeft
    LeftToRight
  End Enum

  ''' <summary>
  ''' Returns True when it reaches the final cleanup. It returns False on each early exit, and every
  ''' early exit has first flagged all vertices.
  ''' </summary>
  Public Function AdjustForSubPage() As Boolean
    With Map.RouterParams.SubPage
      Dim vertexFrom As PmRoutingVertex = Me.FirstVertex
      Dim vertexTo As PmRoutingVertex = Me.LastVertex
      Dim aveFromOnRight As PmRoutingAvenue = vertexFrom.Avenue
      Dim aveToOnRight As PmRoutingAvenue = vertexTo.Avenue
      Dim vertex As PmRoutingVertex
      Dim boolSkipAdjust As Boolean = False

      Dim adjustDirection As AdjustForSubPageDirection
      ' Compares the avenue indices of the two ends; equal indices mean both ends share one
      ' avenue.
      Select Case True
        Case aveFromOnRight.Index = aveToOnRight.Index
          adjustDirection = AdjustForSubPageDirection.SameAvenue
        Case aveFromOnRight.Index < aveToOnRight.Index
          adjustDirection = AdjustForSubPageDirection.LeftToRight
        Case Else
          adjustDirection = AdjustForSubPageDirection.RightToLeft
      End Select

      ' Select Case True runs only the first matching test, so at most one end gets boundary
      ' handling even when both ends sit on boundary avenues.
      Select Case True
        ' The route starts on the sub-page's right boundary avenue; if it heads further right,
        ' nothing of it stays on the sub-page, so every vertex is flagged.
        Case aveFromOnRight Is .AvenueRight AndAlso vertexFrom.VertexType = PmRoutingVertexType.AttributeOnRight
          Select Case adjustDirection
            Case AdjustForSubPageDirection.LeftToRight
              For Each vertex In Me.Verticies : vertex.RemoveFlag = True : Next
              Exit Function
            Case Else
              intDiagnosticLineNumber += 1
              Me.DiagnosticLineNumber = intDiagnosticLineNumber
              ' Y is stored before the type change because the Y getter has no rule for off-page
              ' arrow vertices; the stored value keeps the arrow at the attribute's height.
              vertexFrom.FreezeY()
              vertexFrom.VertexType = PmRoutingVertexType.OffPageArrowToRight
              Me.ShowBeginArrowHead = True
          End Select
        Case aveToOnRight Is .AvenueRight AndAlso vertexTo.VertexType = PmRoutingVertexType.AttributeOnRight
          Select Case adjustDirection
            Case AdjustForSubPageDirection.RightToLeft
              For Each vertex In Me.Verticies : vertex.RemoveFlag = True : Next
              Verticies.Clear()
              Exit Function
            Case Else
              intDiagnosticLineNumber += 1
              Me.DiagnosticLineNumber = intDiagnosticLineNumber
              vertexTo.FreezeY()
              vertexTo.VertexType = PmRoutingVertexType.OffPageArrowToRight
              Me.ShowEndArrowHead = True
          End Select
        Case aveFromOnRight Is .AvenueLeft AndAlso vertexFrom.VertexType = PmRoutingVertexType.AttributeOnRight
          Select Case adjustDirection
            ' The second vertex becomes an arrow at the page's left client edge and everything
            ' after it is flagged, leaving a two-vertex stub. The per-direction walk below is then
            ' skipped.
            Case AdjustForSubPageDirection.RightToLeft, AdjustForSubPageDirection.SameAvenue
              intDiagnosticLineNumber += 1
              Me.DiagnosticLineNumber = intDiagnosticLineNumber
              vertex = Me.Verticies(1)
              vertex.FreezeY()
              vertex.X = Map.PmPageClientLeft
              vertex.VertexType = PmRoutingVertexType.OffPageArrowToLeft
              Me.ShowEndArrowHead = True
              For i As Integer = 2 To Me.Verticies.Count - 1
                Me.Verticies(i).RemoveFlag = True
              Next
              boolSkipAdjust = True
            Case Else
          End Select
        Case aveToOnRight Is .AvenueLeft AndAlso vertexTo.VertexType = PmRoutingVertexType.AttributeOnRight
          Select Case adjustDirection
            Case AdjustForSubPageDirection.LeftToRight, AdjustForSubPageDirection.SameAvenue
              intDiagnosticLineNumber += 1
              Me.DiagnosticLineNumber = intDiagnosticLineNumber
              ' Mirror of the case above for the last vertex: the second-to-last vertex becomes
              ' the left arrow and every vertex before it is flagged.
              vertex = Me.Verticies(Me.Verticies.Count - 2)
              vertex.FreezeY()
              vertex.X = Map.PmPageClientLeft
              vertex.VertexType = PmRoutingVertexType.OffPageArrowToLeft
              Me.ShowBeginArrowHead = True
              For i As Integer = 0 To Me.Verticies.Count - 3
                Me.Verticies(i).RemoveFlag = True
              Next
              boolSkipAdjust = True
            Case Else
          End Select
      End Select

      If Not boolSkipAdjust Then
        ' A route that stays on one avenue is kept whole or dropped whole, depending on whether
        ' that avenue is on the sub-page.
        If adjustDirection = AdjustForSubPageDirection.SameAvenue Then
          If Not aveFromOnRight.IncludeOnSubPage Then
            For Each vertex In Me.Verticies : vertex.RemoveFlag = True : Next
            Me.Verticies.Clear()
            Exit Function
          End If
        ElseIf adjustDirection = AdjustForSubPageDirection.LeftToRight Then
          ' starting off page, ending on right of subpage
          For i As Integer = 0 To Me.Verticies.Count - 2
            ' Each pass looks at a vertex and its successor. The loop stops one short of the end,
            ' so the last vertex is flagged only by a branch that flags a whole tail.
            vertex = Me.Verticies(i)
            Dim vertexNext As PmRoutingVertex = Me.Verticies(i + 1)
            ' A street vertex on the right boundary whose successor is one avenue further right
            ' marks the exit. The successor is pulled back onto the boundary avenue as a right
            ' arrow, and the rest of the route is flagged.
            If vertex.Avenue Is .AvenueRight AndAlso vertexNext.Avenue.Index = .AvenueRight.Index + 1 AndAlso vertex.VertexType = PmRoutingVertexType.AvenueAtStreet Then
              intDiagnosticLineNumber += 1
              Me.DiagnosticLineNumber = intDiagnosticLineNumber
              vertexNext.FreezeY()
              vertexNext.Avenue = vertex.Avenue
              vertexNext.VertexType = PmRoutingVertexType.OffPageArrowToRight
              Me.ShowEndArrowHead = True
              For k As Integer = i + 2 To Me.Verticies.Count - 1
                Me.Verticies(k).RemoveFlag = True
              Next
              Exit For
            ElseIf vertex.Avenue.Index = .AvenueLeft.Index - 1 AndAlso vertexNext.Avenue Is .AvenueLeft AndAlso vertex.VertexType = PmRoutingVertexType.AvenueAtStreet Then
              intDiagnosticLineNumber += 1
              Me.DiagnosticLineNumber = intDiagnosticLineNumber
              vertex.RemoveFlag = True
              vertexNext.RemoveFlag = True
              vertexNext = Me.Verticies(i + 2)
              vertexNext.FreezeY()
              vertexNext.X = Map.PmPageClientLeft
              vertexNext.VertexType = PmRoutingVertexType.OffPageArrowToLeft
              Me.ShowBeginArrowHead = True
              ' Together with Next this moves i three places, so the walk resumes after the new
              ' arrow vertex.
              i += 2
            Else
              ' Any other vertex survives only if its avenue is on the sub-page.
              vertex.RemoveFlag = Not (vertex.Avenue.IncludeOnSubPage)
            End If
          Next
        Else
          ' starting on right of subpage, ending off page
          For i As Integer = 0 To Me.Verticies.Count - 2
            vertex = Me.Verticies(i)
            Dim vertexTarget As PmRoutingVertex = Me.Verticies(i + 1)
            ' The route comes in from one avenue past the right boundary: the vertex itself moves
            ' onto the boundary avenue and becomes the starting right arrow.
            If vertex.Avenue.Index = .AvenueRight.Index + 1 AndAlso vertex.VertexType = PmRoutingVertexType.AvenueAtStreet AndAlso vertexTarget.Avenue Is .AvenueRight Then
              intDiagnosticLineNumber += 1
              Me.DiagnosticLineNumber = intDiagnosticLineNumber
              vertex.FreezeY()
              vertex.Avenue = vertexTarget.Avenue
              vertex.VertexType = PmRoutingVertexType.OffPageArrowToRight
              Me.ShowBeginArrowHead = True
            ElseIf vertex.Avenue Is .AvenueLeft AndAlso vertex.VertexType = PmRoutingVertexType.AvenueAtStreet Then
              If (i + 2 < Me.Verticies.Count) AndAlso Me.Verticies(i + 2).VertexType = PmRoutingVertexType.AttributeOnRight Then
                ' Next vertex is on right of current block and last from left so don't move
                Exit For
              Else
                ' The left boundary street vertex becomes the closing left arrow, and the rest of
                ' the route is flagged.
                intDiagnosticLineNumber += 1
                Me.DiagnosticLineNumber = intDiagnosticLineNumber
                vertex.FreezeY()
                vertex.X = Map.PmPageClientLeft
                vertex.VertexType = PmRoutingVertexType.OffPageArrowToLeft
                Me.ShowEndArrowHead = True
                For k As Integer = i + 1 To Me.Verticies.Count - 1
                  Me.Verticies(k).RemoveFlag = True
                Next
                Exit For
              End If
            Else
              vertex.RemoveFlag = Not (vertex.Avenue.IncludeOnSubPage)
            End If
          Next
        End If
      End If

      ' Removal runs from the end so that RemoveAt does not shift vertices that are still to be
      ' checked.
      For i As Integer = Me.Verticies.Count - 1 To 0 Step -1
        If Me.Verticies(i).RemoveFlag Then Me.Verticies.RemoveAt(i)
      Next
      ' A five-vertex route with two flagged vertices keeps three, and a three-vertex route is
      ' emptied just like one with fewer than two.
      If Me.Verticies.Count < 2 OrElse Me.Verticies.Count = 3 Then
        For Each vertex In Me.Verticies : vertex.RemoveFlag = True : Next
        Me.Verticies.Clear()
      End If
      AdjustForSubPage = True
    End With
  End Function
End Class

End Namespace
