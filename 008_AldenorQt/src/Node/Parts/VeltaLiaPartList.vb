' Holds part nodes, with lookup by part ID and deep copying.
Namespace Node.Parts
	Public Class VeltaLiaPartList
		Inherits List(Of VeltaLiaPartNode)

		Public Function FindById(intPartId As Integer) As VeltaLiaPartNode

			For Each qtPart As VeltaLiaPartNode In Me
				' Returns the first part whose ID matches, or Nothing when none does.
				If qtPart.PartId.Value = intPartId Then Return qtPart
			Next

			Return Nothing

		End Function

		Public Function Clone() As VeltaLiaPartList

			Dim listClone As New VeltaLiaPartList

			For Each qtPart As VeltaLiaPartNode In Me
				' Each part is cloned, so changes to the copy leave the original parts untouched.
				listClone.Add(qtPart.Clone(Of VeltaLiaPartNode)())
			Next

			Return listClone

		End Function

	End Class
End Namespace
