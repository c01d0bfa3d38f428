' Enum value holder for the VPN client; like the connection type, it turns on the other-value
' option with Other as the value.
Imports Aldenor.Qt.Dx

Namespace Node.Devices.PcNet

  Public Class VeltaLiaDxPcNetVpnClient
    Inherits VeltaLiaDxEnum(Of VeltaLiaPcNetVpnClient)

    Public Overrides Function AllowsOtherValue() As Boolean
      Return True
    End Function

    Public Overrides Function OtherValue() As VeltaLiaPcNetVpnClient
      Return VeltaLiaPcNetVpnClient.Other
    End Function

  End Class

End Namespace
