' Supplies the SQL text for a view that joins valve assembly rows to their Pz_Parts rows by
' PartUID, ordered by MfgPartNumber.
Option Strict On
Option Explicit On

Imports Aldenor.Enums.Pz
Imports Aldenor.Qt.Pz
Imports Aldenor.Types

Namespace Pz

	Partial Public Class VeltaLiaPzDataTables

#Region "Pz_Parts_ValveAssemblies"

		''' <summary>
		''' Adds the joined-view query to the inherited VeltaLiaPzDtPartsValveAssemblies.
		''' </summary>
		Public Class Pz_Parts_ValveAssemblies
			Inherits VeltaLiaPzDtPartsValveAssemblies

			Public Shared Function vw_Pz_Parts_ValveAssembliesEx() As String

				' The outer join keeps a valve assembly row even when no Pz_Parts row shares its
				' PartUID, and fills the part columns with nulls.
				Return "SELECT *" & _
					" FROM" & _
					" Pz_Parts_ValveAssemblies LEFT OUTER JOIN Pz_Parts" & _
					" ON Pz_Parts_ValveAssemblies.PartUID = Pz_Parts.PartUID" & _
					" ORDER BY MfgPartNumber"

			End Function

		End Class

#End Region

	End Class

End Namespace
