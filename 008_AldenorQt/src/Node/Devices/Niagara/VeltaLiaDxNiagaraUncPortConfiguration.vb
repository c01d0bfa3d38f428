Namespace Node.Devices.Niagara
''' <summary>
''' Wraps VeltaLiaNiagaraUncPortConfiguration in the VeltaLiaDxEnum base and adds no members.
''' </summary>
Public Class VeltaLiaDxNiagaraUncPortConfiguration
    Inherits Aldenor.Qt.Dx.VeltaLiaDxEnum(Of VeltaLiaNiagaraUncPortConfiguration)

End Class
End Namespace
