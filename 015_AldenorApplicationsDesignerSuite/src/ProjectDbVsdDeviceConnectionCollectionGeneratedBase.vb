''' <summary>
''' Wraps a VB Collection of ProjectDbVsdDeviceConnection objects behind typed members that report
''' errors instead of throwing them. Positions are 1-based, as in Collection. Item(0), an index past
''' Count or a missing key returns Nothing. Add returns a null item or a Collection exception, such
''' as a duplicate key, as text, and an empty string means success. Remove by item compares
''' references and removes the first match. Remove by key returns False when the key is absent.
''' Enumeration follows the order in which items were added.
''' </summary>
Public Class ProjectDbVsdDeviceConnectionCollectionGeneratedBase
	Implements System.Collections.IEnumerable
	'local variable to hold collection
	Private mcoll As New Collection

	Public ReadOnly Property Count() As Integer
		Get
			Count = mcoll.Count()
		End Get
	End Property
	Public Overloads Function Add(objItem As ProjectDbVsdDeviceConnection) As String
		Add = String.Empty
		If objItem Is Nothing Then
			Return "Item cannot be null"
		End If

		Try
			mcoll.Add(objItem)
		Catch ex As Exception
			Add = ex.Message
		End Try
	End Function
	Public Overloads Function Add(objItem As ProjectDbVsdDeviceConnection, strKey As String) As String
		Add = String.Empty
		If objItem Is Nothing Then
			Return "Item cannot be null"
		End If

		Try
			mcoll.Add(objItem, strKey)
		Catch ex As Exception
			Add = ex.Message
		End Try
	End Function

	Public Overloads Function Remove(objItem As ProjectDbVsdDeviceConnection) As Boolean

		Dim i As Integer

		For i = 1 To mcoll.Count

			If CType(mcoll.Item(i), ProjectDbVsdDeviceConnection) Is objItem Then
				mcoll.Remove(i)
				Return True
			End If

		Next

		Return False

	End Function

	Public Overloads Function Remove(strKey As String) As Boolean
		Try
			mcoll.Remove(strKey)
			Remove = True
		Catch ex As Exception
			Remove = False
		End Try
	End Function

	Default Public ReadOnly Property Item(intIndex As Integer) As ProjectDbVsdDeviceConnection
		Get
			If intIndex <= 0 Or intIndex > mcoll.Count() Then
				Return Nothing
			End If

			Return mcoll.Item(intIndex)

		End Get
	End Property

	Default Public ReadOnly Property Item(strKey As String) As ProjectDbVsdDeviceConnection
		Get
			Try
				Item = CType(mcoll.Item(strKey), ProjectDbVsdDeviceConnection)
			Catch ex As Exception
				Item = Nothing
			End Try
		End Get
	End Property

	Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		Return mcoll.GetEnumerator()
	End Function
End Class
