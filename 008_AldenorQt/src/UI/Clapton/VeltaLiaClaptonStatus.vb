' License statuses. NonExistent is declared as Valid, so both are 2.
Namespace UI.Clapton
Public Enum VeltaLiaClaptonStatus
    Unknown
    Unlicensed
    Valid
    Invalid
    Expired
    NonExistent = Valid
End Enum
End Namespace
