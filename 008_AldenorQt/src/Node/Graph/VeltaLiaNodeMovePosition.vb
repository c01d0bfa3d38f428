' Where a moved node lands relative to a target: above, below, top, bottom or as a child.
Namespace Node.Graph
Public Enum VeltaLiaNodeMovePosition
    None
    Above
    Below
    Top
    Bottom
    Child
End Enum
End Namespace
