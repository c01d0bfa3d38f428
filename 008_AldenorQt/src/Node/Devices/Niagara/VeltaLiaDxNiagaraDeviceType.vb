Namespace Node.Devices.Niagara
''' <summary>
''' Wraps VeltaLiaNiagaraDeviceType in the VeltaLiaDxEnum base and adds no members.
''' </summary>
Public Class VeltaLiaDxNiagaraDeviceType
    Inherits Aldenor.Qt.Dx.VeltaLiaDxEnum(Of VeltaLiaNiagaraDeviceType)

End Class
End Namespace
