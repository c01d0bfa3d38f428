' Gateway kinds, numbered from Unknown (0) to Switch (3) and Firewall (4).
Namespace Node.Devices.PcNet
Public Enum VeltaLiaPcNetGatewayType
    Unknown
    Hub
    Router
    [Switch]
    Firewall
End Enum
End Namespace
