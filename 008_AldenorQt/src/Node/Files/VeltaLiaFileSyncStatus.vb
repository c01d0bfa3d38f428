' Sync states shown for a file, starting at 1 with Shadowed. Unknown is 7 rather than 0, so a
' zeroed value matches no member.
Imports Aldenor.Types
Namespace Node.Files
Public Enum VeltaLiaFileSyncStatus
    <VeltaLiaEnumDescriptionAttribute("Only On Server")> Shadowed = 1
    <VeltaLiaEnumDescriptionAttribute("Changed/Needs Uploading")> NeedsUpload
    <VeltaLiaEnumDescriptionAttribute("Up to Date")> UpToDate
    <VeltaLiaEnumDescriptionAttribute("New Version Available")> NeedsDownload
    <VeltaLiaEnumDescriptionAttribute("CONFLICT: File Changed Both Places")> NeedsUploadConflict
    <VeltaLiaEnumDescriptionAttribute("New File")> NewFile
    Unknown
    NewFileNotTracked
End Enum
End Namespace
