' Subject side for IDsUcObserver_DrawingGroupShape that lets observers be registered and removed,
' and notifies them through notifyObservers.
Imports Aldenor.Office
Public Interface IDsUcSubject_DrawingGroupShape
  Sub registerObserver(ByVal observer As IDsUcObserver_DrawingGroupShape)
  Sub removeObserver(ByVal observer As IDsUcObserver_DrawingGroupShape)
  Sub notifyObservers()
End Interface
