Imports Aldenor.Qt.Dx

Namespace Node.Devices.Gcm
''' <summary>
''' Binds VeltaLiaGcmDeviceType to the generic VeltaLiaDxEnum base and adds no members.
''' </summary>
Public Class VeltaLiaDxGcmDeviceType
    Inherits VeltaLiaDxEnum(Of VeltaLiaGcmDeviceType)
End Class
End Namespace
