Namespace Node.Tasks
''' <summary>
''' Same order and values as VeltaLiaFileChangeStatus, with NewTask in place of NewFile.
''' </summary>
Public Enum VeltaLiaTaskChangeStatus
    Unknown
    NewTask
    Modified
    Deleted
    NoChange
    DoesNotExist
End Enum
End Namespace
