' Lists GCM device types, each with a short description text given through
' VeltaLiaEnumDescriptionAttribute from Aldenor.Types.
Imports Aldenor.Types

Namespace Node.Devices.Gcm
Public Enum VeltaLiaGcmDeviceType
    ''' <summary>
    ''' Unknown is 0 and shows "*", the same placeholder that the Lon and Niagara type enums use.
    ''' </summary>
    <VeltaLiaEnumDescriptionAttribute("*")> Unknown
    <VeltaLiaEnumDescriptionAttribute("GCM")> GCM
    <VeltaLiaEnumDescriptionAttribute("LNC")> LNC
    <VeltaLiaEnumDescriptionAttribute("GCS")> GCS
    <VeltaLiaEnumDescriptionAttribute("LCM")> LCM
    <VeltaLiaEnumDescriptionAttribute("SIM")> SIM
    <VeltaLiaEnumDescriptionAttribute("BCM")> BCM
    <VeltaLiaEnumDescriptionAttribute("VCM")> VCM
    <VeltaLiaEnumDescriptionAttribute("ASC")> ASC
    <VeltaLiaEnumDescriptionAttribute("ASD")> ASD
End Enum
End Namespace
