' Engineering point kinds. None is 0 with a blank description, and AV and DV are described as
' Setpoint and Global Control.
Option Explicit On
Imports Aldenor.Types
Namespace Node.Engineering
Public Enum VeltaLiaEngineeringPointType
    <VeltaLiaEnumDescriptionAttribute("")> _
    None = 0
    AI
    DI
    AO
    [DO]
    <VeltaLiaEnumDescriptionAttribute("Setpoint")> _
    AV
    <VeltaLiaEnumDescriptionAttribute("Global Control")> _
    DV
    Schedule
    Alarm
End Enum
End Namespace
