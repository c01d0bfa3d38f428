' Lists LON router kinds with their descriptions. Unknown, at 0, is described as "*" rather than a
' word.
Imports Aldenor.Types
Namespace Node.Devices.Lon
Public Enum VeltaLiaLonRouterType
    <VeltaLiaEnumDescriptionAttribute("*")> Unknown
    <VeltaLiaEnumDescriptionAttribute("Configured")> Configured
    <VeltaLiaEnumDescriptionAttribute("Learning")> Learning
    <VeltaLiaEnumDescriptionAttribute("Bridge")> Bridge
    <VeltaLiaEnumDescriptionAttribute("Repeater")> Repeater
End Enum
End Namespace
