Namespace Node.ServerFiles
''' <summary>
''' Normal is 1 here but 3 in VeltaLiaFileStatus, so integer casts mismatch.
''' </summary>
Public Enum VeltaLiaServerFileStatus
    Unknown
    Normal
    Deleted
End Enum
End Namespace
