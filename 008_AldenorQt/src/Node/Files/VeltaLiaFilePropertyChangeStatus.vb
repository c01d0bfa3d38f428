' File sync needs, starting at 1, so no member has the value 0.
Namespace Node.Files
Public Enum VeltaLiaFilePropertyChangeStatus
    NeedsDownload = 1
    NeedsUpload
    Conflict
    UpToDate
End Enum
End Namespace
