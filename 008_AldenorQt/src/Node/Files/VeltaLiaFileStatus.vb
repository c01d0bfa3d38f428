' A local file's states, numbered in order from Unknown at 0 to RemovedFromNodeServerUnknown at
' 13.
Option Explicit On

Namespace Node.Files
Public Enum VeltaLiaFileStatus
    Unknown
    NewFile
    DeletedFile
    Normal
    Shadowed
    NewOrphaned
    DownloadedFromServer
    UploadedToServer
    NewFileCreated
    MovedFromLocalServer
    WasBackedUpPhysicalNowAdded
    WasBackedUpPhysicalNowRemoved
    RemovedFromNodeLocalAdded
    RemovedFromNodeServerUnknown
End Enum
End Namespace
