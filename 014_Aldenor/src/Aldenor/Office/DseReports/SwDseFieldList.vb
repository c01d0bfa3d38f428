' A list of DseField objects addressed by 1-based position; GetFieldByTemplateColumn scans an
' inclusive range, such as a section's FieldStart to FieldEnd, for a field in a given column.
Namespace Aldenor.Office.DseReports
	Public Class SwDseFieldList
		Inherits List(Of DseField)
		Public Function GetFieldByIndex(ByVal intFieldIndex As Integer) As DseField
			Return Me.Item(intFieldIndex - 1)
		End Function
		''' <summary>
		''' intFieldStart 2 and intFieldEnd 4 check list items 1 to 3 and return the first whose Col
		''' matches; if none match, the result is Nothing.
		''' </summary>
		Public Function GetFieldByTemplateColumn(ByVal intFieldStart As Integer, ByVal intFieldEnd As Integer, ByVal intColumn As Integer) As DseField
			Dim i As Integer
			For i = intFieldStart To intFieldEnd
				If Me.Item(i - 1).Col = intColumn Then Return Me.Item(i - 1)
			Next
			Return Nothing
		End Function
	End Class
End Namespace
