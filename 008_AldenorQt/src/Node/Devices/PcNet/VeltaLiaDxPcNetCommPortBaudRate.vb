' Enum value holder for the comm port baud rate, with no overrides.
Imports Aldenor.Qt.Dx

Namespace Node.Devices.PcNet

  Public Class VeltaLiaDxPcNetCommPortBaudRate
    Inherits VeltaLiaDxEnum(Of VeltaLiaPcNetCommPortBaudRate)
  End Class

End Namespace
