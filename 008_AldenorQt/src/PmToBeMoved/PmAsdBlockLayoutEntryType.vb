' Layout entry kinds: None at 0, then PmBlock and ExternalPointerBlock.
Namespace PmToBeMoved
Public Enum PmAsdBlockLayoutEntryType
    None = 0
    PmBlock
    ExternalPointerBlock
End Enum
End Namespace
