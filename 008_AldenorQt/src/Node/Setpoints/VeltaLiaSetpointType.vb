' Setpoint kinds, with every value written out from 0 to 19, so reordering the lines changes no
' number.
Option Explicit On 

Namespace Node.Setpoints
Public Enum VeltaLiaSetpointType
    Unknown = 0
    GcmSetpoint = 1
    GcmInputOverride = 2
    AsdDeviceSetpoint = 3
    UncLogicSetpoint = 4
    GcmParameter = 5
    GcmOutputOverride = 6
    GcmTableOverride = 7
    GcmVsxOverride = 8
    SetpointOverride = 9
    SetpointGx = 10
    SetpointBinaryOverride = 11
    SetpointBinaryGx = 12
    SetpointCommand = 13
    SetpointVariable = 14
    AI = 15
    AO = 16
    ParAnalog = 17
    ByPassParAnalog = 18
    ByPassParDiscrete = 19
End Enum
End Namespace
