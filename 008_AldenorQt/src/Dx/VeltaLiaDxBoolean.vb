' Boolean value that starts False, counts False as empty, shows as a checkbox grid column and
' edits with the boolean editor. ParseObject turns strings and other objects into a boolean,
' falling back to False.
Imports Aldenor
Imports Aldenor.Types
Imports System.Windows.Forms

Namespace Dx
Public Class VeltaLiaDxBoolean
	Inherits VeltaLiaDxPrimative(Of Boolean)

	Public Sub New()
		MyBase.New(false)
		PrimitiveTypeName = "Boolean"
	End Sub

	Public Sub New(ByVal initValue As Boolean)
		MyBase.New(initValue)
		PrimitiveTypeName = "Boolean"
	End Sub

	Public Overrides Function GetDataGridViewColumn() as DataGridViewColumn
		Return new DataGridViewCheckBoxColumn()
	End Function

	Public Overrides Function GetEditor(ByVal boolReadOnly as Boolean) as Editors.VeltaLiaDxEditor
		Return new Editors.VeltaLiaDxBooleanEditor(Me, boolReadOnly)
	End Function

	Public Overrides Function EmptyValue() as VeltaLiaDxBase
		Return new VeltaLiaDxBoolean(False)
	End Function

	Public Overrides Function IsEmptyValue() as Boolean
		return Value = False
	End Function

	Public Overrides Function ParseObject(ByVal obj as Object) as boolean
		' Only objects that are exactly String go to SwBoolean.Parse; Nothing falls through to
		' CBool, which gives False.
		If obj IsNot Nothing AndAlso obj.GetType() Is GetType(string) Then
			return SwBoolean.Parse(obj.ToString())
		End If
		Try
			' For example, CBool(1) gives True and CBool(0) gives False. An object that cannot
			' convert throws, and the catch returns False.
			Return CBool(obj)
		Catch e as Exception
			Return False
		End Try
	End Function

End Class
End Namespace
