Namespace Node.Devices.Niagara
''' <summary>
''' Wraps VeltaLiaNiagaraUncType in the VeltaLiaDxEnum base and adds no members.
''' </summary>
Public Class VeltaLiaDxNiagaraUncType
    Inherits Aldenor.Qt.Dx.VeltaLiaDxEnum(Of VeltaLiaNiagaraUncType)

End Class
End Namespace
