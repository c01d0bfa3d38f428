Option Explicit On 

Namespace Node.Setpoints
''' <summary>
''' Values are explicit, so reordering members leaves each number unchanged.
''' </summary>
Public Enum VeltaLiaSetpointType
    Unknown = 0
    GcmSetpoint = 1
    GcmInputOverride = 2
    AsdDeviceSetpoint = 3
    UncLogicSetpoint = 4
    GcmParameter = 5
    GcmOutputOverride = 6
End Enum
End Namespace
