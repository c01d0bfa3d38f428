' Schedule kinds: Unknown (0), Gcm (1) and Custom (2).
Option Explicit On

Namespace Node.Schedules
Public Enum VeltaLiaScheduleType
    Unknown
    Gcm
    Custom
End Enum
End Namespace
