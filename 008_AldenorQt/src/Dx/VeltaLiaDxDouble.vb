' Double value that starts at 0. Exactly zero counts as empty, and EmptyValue gives a new zero.
Imports Aldenor

Namespace Dx
Public Class VeltaLiaDxDouble
	Inherits VeltaLiaDxPrimative(Of Double)

	Public Sub New()
		MyBase.New(0.0)
		PrimitiveTypeName = "Double"
	End Sub

	Public Sub New(ByVal initValue As Double)
		MyBase.New(initValue)
		PrimitiveTypeName = "Double"
	End Sub

	Public Overrides Function IsEmptyValue() as Boolean
		' This is an exact comparison: 0.0 and -0.0 are empty, but 1E-300 is not.
		return Value = 0
	End Function

	Public Overrides Function EmptyValue() as VeltaLiaDxBase
		Return new VeltaLiaDxDouble(0)
	End Function

End Class
End Namespace
