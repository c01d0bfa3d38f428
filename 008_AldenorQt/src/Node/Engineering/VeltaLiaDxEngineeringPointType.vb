' Specialises the generic Dx enum wrapper for engineering point types, adding nothing.
Imports Aldenor.Qt.Dx

Namespace Node.Engineering

	Public Class VeltaLiaDxEngineeringPointType
		Inherits VeltaLiaDxEnum(Of VeltaLiaEngineeringPointType)

	End Class

End Namespace
