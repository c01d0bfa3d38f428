' Tree kinds: Unknown (0), SystemTree and NetworkTree.
Namespace UI.Tree
Public Enum VeltaLiaTreeType
    Unknown
    SystemTree
    NetworkTree
End Enum
End Namespace
