''' <summary>
''' Glues a connector between named connection points on two shapes by writing ShapeSheet formulas,
''' so Visio moves its ends along with those shapes. ConnectWithPath runs Connect first, then writes
''' the connector's first geometry section as a polyline.
''' </summary>
Public Class SwFlexVisioDynamicConnector

  Public Shared Sub Connect(ByRef shpConn As SwFlexVisioShape, shpA As SwFlexVisioShape, strConnectionA As String, shpB As SwFlexVisioShape, strConnectionB As String)
    ' The guarded width and height always equal the span between the two endpoints.
    shpConn("Width").SetFormula("GUARD(EndX-BeginX)")
    shpConn("Height").SetFormula("GUARD(EndY-BeginY)")
    ' PAR(PNT(...)) gives the connection point in the connector's parent coordinates, and the same
    ' formula serves both the X and Y cells.
    shpConn("BeginX").SetFormula($"PAR(PNT(Sheet.{shpA.ID}!Connections.{strConnectionA}.X,Sheet.{shpA.ID}!Connections.{strConnectionA}.Y))")
    shpConn("BeginY").SetFormula($"PAR(PNT(Sheet.{shpA.ID}!Connections.{strConnectionA}.X,Sheet.{shpA.ID}!Connections.{strConnectionA}.Y))")
    shpConn("EndX").SetFormula($"PAR(PNT(Sheet.{shpB.ID}!Connections.{strConnectionB}.X,Sheet.{shpB.ID}!Connections.{strConnectionB}.Y))")
    shpConn("EndY").SetFormula($"PAR(PNT(Sheet.{shpB.ID}!Connections.{strConnectionB}.X,Sheet.{shpB.ID}!Connections.{strConnectionB}.Y))")
    shpConn("BegTrigger").SetFormula($"_XFTRIGGER(Sheet.{shpA.ID}!EventXFMod)")
    shpConn("EndTrigger").SetFormula($"_XFTRIGGER(Sheet.{shpB.ID}!EventXFMod)")
  End Sub

  Public Shared Sub ConnectWithPath(ByRef shpConn As SwFlexVisioShape, shpA As SwFlexVisioShape, strConnectionA As String, shpB As SwFlexVisioShape, strConnectionB As String, listPoints As List(Of SwFlexVisioPoint))
    Connect(shpConn, shpA, strConnectionA, shpB, strConnectionB)
    shpConn("ConFixedCode").SetInteger(3)
    Dim objGeoSect = shpConn.GetShapeSheet.GetGeometrySection(0, True)
    ' Rows from index 2 on hold the waypoints as offsets from the begin point: a point (5,3) with
    ' the begin at (2,1) evaluates to (3,2).
    Dim intCurrentRow = 2
    For Each pt In listPoints
      Dim objPt = objGeoSect.GetRowByIndex(intCurrentRow, boolCreateIfNotExist:=True)
      objPt.Type = SwFlexVisioRowType.LineTo
      objPt("X", True).SetFormula($"{pt.XPos} - BeginX")
      objPt("Y", True).SetFormula($"{pt.YPos} - BeginY")
      intCurrentRow += 1
    Next
    Dim objEndPt = objGeoSect.GetRowByIndex(intCurrentRow, boolCreateIfNotExist:=True)
    objEndPt.Type = SwFlexVisioRowType.LineTo
    objEndPt("X", True).SetFormula($"EndX - BeginX")
    objEndPt("Y", True).SetFormula($"EndY - BeginY")
    ' With no waypoints the end row lands at index 2, so row 3 is created if needed and marked
    ' deleted, leaving no extra segment.
    If intCurrentRow = 2 Then
      Dim objToDelete = objGeoSect.GetRowByIndex(3, True)
      objToDelete.Type = SwFlexVisioRowType.LineTo
      objToDelete.Delete = True
    End If
  End Sub

End Class
