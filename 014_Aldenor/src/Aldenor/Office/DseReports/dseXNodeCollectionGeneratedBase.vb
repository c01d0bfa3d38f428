' Wraps a Visual Basic Collection of DseXNode objects behind typed members that do not throw. Adds
' report failures as message strings, lookups return Nothing when the index or key is absent, and
' removals return a Boolean. Indexes are 1-based as in Collection, and enumeration walks the items
' in insertion order.
Namespace Aldenor.Office.DseReports
	Public Class DseXNodeCollectionGeneratedBase
		Implements IEnumerable

		'local variable to hold collection
		Private mcoll As Collection
		Public Sub New()
			mcoll = New Collection

		End Sub

		Public ReadOnly Property Count() As Integer
			Get
				Count = mcoll.Count()
			End Get
		End Property

		''' <summary>
		''' Returns an empty string on success or the error message on failure; a null item is
		''' refused before the collection is touched.
		''' </summary>
		Public Function Add(ByVal objItem As DseXNode) As String
			' set references to object
			Dim strErr As String = String.Empty
			If objItem Is Nothing Then Return "Item cannot be null"
			Try
				mcoll.Add(objItem)
			Catch ex As Exception
				strErr = ex.Message
			End Try
			Return strErr
		End Function
		''' <summary>
		''' A duplicate key makes Collection.Add throw; the item is then not added and the
		''' exception's message is returned.
		''' </summary>
		Public Function Add(ByVal objItem As DseXNode, ByVal strKey As String) As String
			' set references to object
			Dim strErr As String = String.Empty
			If objItem Is Nothing Then Return "Item cannot be null"
			Try
				mcoll.Add(objItem, strKey)
			Catch ex As Exception
				strErr = ex.Message
			End Try
			Return strErr
		End Function
		''' <summary>
		''' Matches by reference, not by name, and removes only the first occurrence.
		''' </summary>
		Public Function Remove(ByVal objItem As DseXNode) As Boolean
			Dim i As Integer
			Dim intCount As Integer
			intCount = mcoll.Count
			For i = 1 To intCount
				If CType(mcoll.Item(i), DseXNode) Is objItem Then
					mcoll.Remove(i)
					Return True
				End If
			Next i
			Return False
		End Function
		Public Function Remove(ByVal strKey As String) As Boolean
			'Remove from collection based on the value of the Key property.
			Try
				mcoll.Remove(strKey)
				Return True
			Catch ex As Exception
				Return False
			End Try
		End Function

		Default Public ReadOnly Property Item(ByVal intIndex As Integer) As DseXNode
			Get
				' Valid indexes run from 1 to Count; 0, negatives and anything above Count give
				' Nothing instead of an exception.
				If intIndex <= 0 Or intIndex > mcoll.Count Then
					Return Nothing
				Else
					Item = CType(mcoll.Item(intIndex), DseXNode)
				End If
			End Get
		End Property
		''' <summary>
		''' An unknown key gives Nothing because the exception from Collection.Item is caught.
		''' </summary>
		Default Public ReadOnly Property Item(ByVal strKey As String) As DseXNode
			Get
				Try
					Dim objItem As DseXNode
					objItem = CType(mcoll.Item(strKey), DseXNode)
					Item = objItem
				Catch ex As Exception
					Item = Nothing
				End Try
			End Get
		End Property

		Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
			Return mcoll.GetEnumerator
		End Function
	End Class
End Namespace
