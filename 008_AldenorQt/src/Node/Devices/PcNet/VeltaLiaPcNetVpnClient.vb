' VPN client kinds. Other is -1, and Unspecified is 0 with a blank description.
Imports Aldenor.Types

Namespace Node.Devices.PcNet
Public Enum VeltaLiaPcNetVpnClient
    Other = -1
    <VeltaLiaEnumDescriptionAttribute("")> [Unspecified] = 0
    Microsoft
    Nortel
    Cisco
    <VeltaLiaEnumDescriptionAttribute("Sonic Wall")> SonicWall
End Enum
End Namespace
