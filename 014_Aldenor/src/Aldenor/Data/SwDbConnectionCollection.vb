' Holds SwDbConnection objects in a 1-based Visual Basic Collection, optionally under a string
' key, and builds such a list from XML. Add and the lookups report failure through an error
' string, False or Nothing rather than by throwing. LoadXml turns each child element named
' database into a connection through SwDbConnection.LoadXml and files it under its Tag, so a
' duplicate tag stops the load.
Namespace Aldenor.Data
Public Class SwDbConnectionCollection : Implements IEnumerable
	'Local copy
	Private mcoll As Collection = New Collection

	Public ReadOnly Property Count() As Integer
		Get
			Return mcoll.Count()
		End Get
	End Property

	Public Function Add(ByVal objItem As SwDbConnection) As String
		Dim strError As String = String.Empty

		' A null item is refused before the collection is touched; an empty returned string means
		' the item was added.
		If objItem Is Nothing Then Return "Item cannot be null"

		Try 'to add the item
			mcoll.Add(objItem)
		Catch ex As Exception
			strError = ex.Message
		End Try

		Return strError
	End Function

	Public Function Add(ByVal objItem As SwDbConnection, ByVal strKey As String) As String
		Dim strError As String = String.Empty

		If objItem Is Nothing Then Return "Item cannot be null"

		Try 'to add the item
			' Collection.Add throws when strKey is already in use, so a duplicate key comes back
			' as the exception message and the item is not added.
			mcoll.Add(objItem, strKey)
		Catch ex As Exception
			strError = ex.Message
		End Try

		Return strError
	End Function

	Public Function Remove(ByVal objItem As SwDbConnection) As Boolean
		'Local Variables
		Dim intIndex As Integer
		Dim intCount As Integer

		intCount = mcoll.Count()
		' Matches by reference identity rather than equality and removes only the first match;
		' returning at once also avoids indexing past the shortened collection.
		For intIndex = 1 To intCount
			If DirectCast(mcoll.Item(intIndex), SwDbConnection) Is objItem Then
				mcoll.Remove(intIndex)
				Return True
			End If
		Next
		Return False
	End Function

	Public Function Remove(ByVal strKey As String) As Boolean
		Try 'remove item from collection
			' A key that is not present makes Remove throw, which is reported as False.
			mcoll.Remove(strKey)
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	Public ReadOnly Property Item(ByVal intIndex As Integer) As SwDbConnection
		Get
			' Positions are 1-based: with 3 items, 1 to 3 return an item while 0 or 4 return
			' Nothing.
			If intIndex <= 0 Or intIndex > mcoll.Count() Then
				Return Nothing
			Else
				Return DirectCast(mcoll.Item(intIndex), SwDbConnection)
			End If

		End Get
	End Property

	Public ReadOnly Property Item(ByVal strKey As String) As SwDbConnection
		Get
			Try 'to return the item
				Dim objItem As SwDbConnection

				objItem = DirectCast(mcoll.Item(strKey), SwDbConnection)
				Return objItem 'return Item
			Catch ex As Exception 'if item was not found
				Return Nothing 'return Nothing object
			End Try
		End Get
	End Property

	Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
		Return mcoll.GetEnumerator
	End Function

	Public Shared Function LoadXml(ByVal xmlParent As Global.System.Xml.XmlElement, ByRef strError As String) As SwDbConnectionCollection
		Dim xmlElem As Global.System.Xml.XmlElement
		Dim dbConn As SwDbConnection
		Dim swDbConnList As New SwDbConnectionCollection

		' Only direct child elements are visited, and names are compared in lower case, so
		' Database also matches; elements with other names are ignored.
		For Each xmlElem In xmlParent.SelectNodes("*")
			Select Case LCase(xmlElem.Name)
				Case "database"
					dbConn = SwDbConnection.LoadXml(xmlElem, strError)
					If strError <> "" Then Return Nothing

					'Add connection to list of known connections
					strError = swDbConnList.Add(dbConn, dbConn.Tag)
					If strError <> "" Then Return Nothing
			End Select
		Next

		'All OK
		Return swDbConnList
	End Function

End Class
End Namespace
