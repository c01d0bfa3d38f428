' Formats a boxed value with a format string when its exact runtime type is Int32, Int64, Single,
' Double or DateTime.
Namespace Aldenor

	Public Class SwObject

		Public Shared Function ToString(ByVal obj As Object, ByVal strFormat As String) As String
			Dim ty As Type = obj.GetType
			If ty Is GetType(Int32) Then
				Return CType(obj, Int32).ToString(strFormat)
			ElseIf ty Is GetType(Int64) Then
				Return CType(obj, Int64).ToString(strFormat)
			ElseIf ty Is GetType(Single) Then
				Return CType(obj, Single).ToString(strFormat)
			ElseIf ty Is GetType(Double) Then
				Return CType(obj, Double).ToString(strFormat)
			ElseIf ty Is GetType(DateTime) Then
				Return CType(obj, DateTime).ToString(strFormat)
			Else
				' Any other type, e.g. Decimal or Int16, ignores strFormat.
				Return obj.ToString
			End If
		End Function

	End Class

End Namespace
