Option Strict On
Option Explicit On

Imports Aldenor.Enums.Pz
Imports Aldenor.Qt.Pz
Imports Aldenor.Types

Namespace Pz

	Partial Public Class VeltaLiaPzDataTables

		''' <summary>
		''' Has no members. The delete list in VeltaLiaPzDataTables names its table only as a string.
		''' </summary>
		Public Class Pz_Parts_Sensors

		End Class

	End Class

End Namespace
