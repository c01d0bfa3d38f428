' Kinds of node file: Unknown (0), File, Email and TaskList.
Namespace Server
Public Enum VeltaLiaNodeFileType
    Unknown
    File
    Email
    TaskList
End Enum
End Namespace
