' Enum value holder for the remote connection type; its overrides turn on the base class's
' other-value option and name Other as that value.
Imports Aldenor.Qt.Dx

Namespace Node.Devices.PcNet

  Public Class VeltaLiaDxPcNetRemoteConnectionType
    Inherits VeltaLiaDxEnum(Of VeltaLiaPcNetRemoteConnectionType)

    Public Overrides Function AllowsOtherValue() As Boolean
      Return True
    End Function

    Public Overrides Function OtherValue() As VeltaLiaPcNetRemoteConnectionType
      Return VeltaLiaPcNetRemoteConnectionType.Other
    End Function

  End Class

End Namespace
