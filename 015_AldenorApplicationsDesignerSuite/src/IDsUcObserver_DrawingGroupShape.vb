' Observer callback that receives the SwVisioDrawingGroupShape it is told about through update.
Imports Aldenor.Office
Public Interface IDsUcObserver_DrawingGroupShape
  Sub update(ByVal DrawingGroupShape As SwVisioDrawingGroupShape)
End Interface
