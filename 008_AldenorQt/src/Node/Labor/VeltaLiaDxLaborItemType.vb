Imports Aldenor.Qt.Dx
Namespace Node.Labor
''' <summary>
''' Enum value holder for VeltaLiaLaborItemType, used by LaborItemType.
''' </summary>
Public Class VeltaLiaDxLaborItemType : Inherits VeltaLiaDxEnum(Of VeltaLiaLaborItemType)
End Class
End Namespace
