' Returns the query text that widens each valve body row with its Pz_Parts columns, sorted by
' MfgPartNumber.
Option Strict On
Option Explicit On

Imports Aldenor.Enums.Pz
Imports Aldenor.Qt.Pz
Imports Aldenor.Types

Namespace Pz

	Partial Public Class VeltaLiaPzDataTables

#Region "Pz_Parts_ValveBodies"

		''' <summary>
		''' Adds the joined-view query to the inherited VeltaLiaPzDtPartsValveBodies.
		''' </summary>
		Public Class Pz_Parts_ValveBodies
			Inherits VeltaLiaPzDtPartsValveBodies

			Public Shared Function vw_Pz_Parts_ValveBodiesEx() As String

				' SELECT * over the join returns PartUID from both tables, and the Pz_Parts copy
				' is null where the outer join finds no match.
				Return "SELECT *" & _
					" FROM" & _
					" Pz_Parts_ValveBodies LEFT OUTER JOIN Pz_Parts" & _
					" ON Pz_Parts_ValveBodies.PartUID = Pz_Parts.PartUID" & _
					" ORDER BY MfgPartNumber"

			End Function

		End Class

#End Region

	End Class

End Namespace
