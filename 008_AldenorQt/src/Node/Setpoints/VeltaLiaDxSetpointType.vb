Namespace Node.Setpoints

''' <summary>
''' Typed wrapper that ties the generic enum base to VeltaLiaSetpointType.
''' </summary>
Public Class VeltaLiaDxSetpointType : Inherits Aldenor.Qt.Dx.VeltaLiaDxEnum(Of VeltaLiaSetpointType)

End Class

End Namespace
