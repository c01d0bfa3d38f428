' Enum value holder for the gateway device type, with no overrides.
Imports Aldenor.Qt.Dx

Namespace Node.Devices.PcNet

  Public Class VeltaLiaDxPcNetGatewayType
    Inherits VeltaLiaDxEnum(Of VeltaLiaPcNetGatewayType)
  End Class

End Namespace
