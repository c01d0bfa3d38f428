' Exposes one read/write property holding the current graph node for implementers.
Namespace Dx
Public Interface VeltaLiaDxGraphInterface

    Property CurrentGraphNode() As Node.Graph.VeltaLiaGraphNode

End Interface
End Namespace
