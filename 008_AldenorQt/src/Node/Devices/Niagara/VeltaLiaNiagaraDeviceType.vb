' Niagara device kinds. ES is described as "Enterprise Server", and Unknown (0) as "*".
Imports Aldenor.Types

Namespace Node.Devices.Niagara
Public Enum VeltaLiaNiagaraDeviceType
    <VeltaLiaEnumDescriptionAttribute("*")> Unknown
    <VeltaLiaEnumDescriptionAttribute("UNC")> UNC
    <VeltaLiaEnumDescriptionAttribute("Enterprise Server")> ES
End Enum
End Namespace
