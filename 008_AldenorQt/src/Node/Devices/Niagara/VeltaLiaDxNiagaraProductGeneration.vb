Namespace Node.Devices.Niagara
''' <summary>
''' Wraps VeltaLiaNiagaraProductGeneration in the VeltaLiaDxEnum base and adds no members.
''' </summary>
Public Class VeltaLiaDxNiagaraProductGeneration
    Inherits Aldenor.Qt.Dx.VeltaLiaDxEnum(Of VeltaLiaNiagaraProductGeneration)

End Class
End Namespace
