' A file's conflict states, from Unknown (0) to Error (6).
Namespace Node.Files
Public Enum VeltaLiaFileConflictStatus
    Unknown
    NoConflict
    ModifiedConflict
    DeleteConflict
    Resolved
    LocalChanged
    [Error]
End Enum
End Namespace
