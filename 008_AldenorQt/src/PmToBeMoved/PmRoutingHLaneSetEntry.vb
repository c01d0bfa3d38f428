' Holds the vertices that occupy one horizontal lane slot.
Namespace PmToBeMoved

Public Class PmRoutingHLaneSetEntry
  Public Verticies As New List(Of PmRoutingVertex)
End Class

End Namespace
