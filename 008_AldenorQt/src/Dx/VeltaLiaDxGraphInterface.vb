Namespace Dx
''' <summary>
''' Gives read and write access to the graph node being edited.
''' </summary>
Public Interface VeltaLiaDxGraphInterface

    Property CurrentGraphNode() As Graph.VeltaLiaGraphNode

End Interface
End Namespace
