Imports Aldenor.Types
Namespace Node.Devices.Niagara
''' <summary>
''' Each model is a single bit from 1 to 32, so it can be ORed into VeltaLiaNiagaraUncPortConfiguration.
''' </summary>
Public Enum VeltaLiaNiagaraUncType
    <VeltaLiaEnumDescriptionAttribute("*")> Unknown
    <VeltaLiaEnumDescriptionAttribute("UNC-410")> UNC410 = 1
    <VeltaLiaEnumDescriptionAttribute("UNC-510-1")> UNC510_1 = 2
    <VeltaLiaEnumDescriptionAttribute("UNC-510-2")> UNC510_2 = 4
    <VeltaLiaEnumDescriptionAttribute("UNC-520")> UNC520 = 8
    <VeltaLiaEnumDescriptionAttribute("UNC-600")> UNC600 = 16
    <VeltaLiaEnumDescriptionAttribute("UNC-610")> UNC610 = 32
    <VeltaLiaEnumDescriptionAttribute("UNC-530")> UNC530 = 64
End Enum
End Namespace
