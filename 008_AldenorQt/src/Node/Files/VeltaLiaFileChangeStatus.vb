' A file's change states. NoChange is 4 and DoesNotExist is 5.
Namespace Node.Files
Public Enum VeltaLiaFileChangeStatus
    Unknown
    NewFile
    Modified
    Deleted
    NoChange
    DoesNotExist
End Enum
End Namespace
