' Remote connection kinds. Other is -1, below the blank Unspecified at 0.
Imports Aldenor.Types

Namespace Node.Devices.PcNet
Public Enum VeltaLiaPcNetRemoteConnectionType
    Other = -1
    <VeltaLiaEnumDescriptionAttribute("")> [Unspecified] = 0
    VPN
    [Modem]
    IP
    CellularGPRS
End Enum
End Namespace
