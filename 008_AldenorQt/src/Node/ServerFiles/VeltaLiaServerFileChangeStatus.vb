Namespace Node.ServerFiles
''' <summary>
''' NoChange is 1 here but 4 in VeltaLiaFileChangeStatus, so integer casts mismatch.
''' </summary>
Public Enum VeltaLiaServerFileChangeStatus
    Unknown
    NoChange
    Modified
    Deleted
    NewFile
End Enum
End Namespace
