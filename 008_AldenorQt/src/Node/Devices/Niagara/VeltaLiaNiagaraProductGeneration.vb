' Niagara product generations. R2 and G3 carry longer descriptions, and Unknown (0) carries "*".
Imports Aldenor.Types

Namespace Node.Devices.Niagara
Public Enum VeltaLiaNiagaraProductGeneration
    <VeltaLiaEnumDescriptionAttribute("*")> Unknown
    <VeltaLiaEnumDescriptionAttribute("Release 2.xx.xx")> R2
    <VeltaLiaEnumDescriptionAttribute("AX/G3")> G3
End Enum
End Namespace
