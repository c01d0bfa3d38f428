Namespace Dx
''' <summary>
''' Binds Types.VeltaLiaEngineeringPointDataType to the generic VeltaLiaDxEnum base and adds no
''' members.
''' </summary>
Public Class VeltaLiaDxEngineeringPointDataType
    Inherits VeltaLiaDxEnum(Of Types.VeltaLiaEngineeringPointDataType)
End Class
End Namespace
