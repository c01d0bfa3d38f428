' Whether a file is the current, an old or not the current software file. Unknown, at 0, has no
' description.
Option Explicit On

Imports Aldenor.Types
Namespace Node.Files
Public Enum VeltaLiaFileSoftwareFileStatus
    Unknown
    <VeltaLiaEnumDescriptionAttribute("Is Current Software File")> _
    IsCurrentSoftwareFile
    <VeltaLiaEnumDescriptionAttribute("Is Old Software File")> _
    IsOldSoftwareFile
    <VeltaLiaEnumDescriptionAttribute("Is Not Current Software File")> _
    IsNotCurrentSoftwareFile
End Enum
End Namespace
