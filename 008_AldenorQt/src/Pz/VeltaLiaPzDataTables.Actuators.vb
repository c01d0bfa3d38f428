' Supplies the SQL text for a view that pairs each actuator row with its Pz_Parts row, sorted by
' MfgPartNumber.
Option Strict On
Option Explicit On

Imports Aldenor.Enums.Pz
Imports Aldenor.Qt.Pz
Imports Aldenor.Types

Namespace Pz

	Partial Public Class VeltaLiaPzDataTables

#Region "Pz_Parts_Actuators"

		''' <summary>
		''' Adds the joined-view query to the inherited VeltaLiaPzDtPartsActuators.
		''' </summary>
		Public Class Pz_Parts_Actuators
			Inherits VeltaLiaPzDtPartsActuators

			Public Shared Function vw_Pz_Parts_ActuatorsEx() As String

				' LEFT OUTER JOIN keeps actuator rows with no matching PartUID in Pz_Parts, and
				' their Pz_Parts columns come back null.
				Return "SELECT *" & _
					" FROM" & _
					" Pz_Parts_Actuators LEFT OUTER JOIN Pz_Parts" & _
					" ON Pz_Parts_Actuators.PartUID = Pz_Parts.PartUID" & _
					" ORDER BY MfgPartNumber"

			End Function

		End Class

#End Region

	End Class

End Namespace
