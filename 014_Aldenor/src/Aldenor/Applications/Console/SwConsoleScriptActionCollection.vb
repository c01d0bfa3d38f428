' Keeps a script's actions in a one-based Visual Basic Collection, with typed add, remove and
' lookup members that report failure through a returned message, False or Nothing instead of
' exceptions. ParseXml turns each child element of the actions section into an action, adds a
' RootPath parameter and fills in a default tag. It stops at the first error and returns Nothing.
Imports System.Xml

Namespace Aldenor.Applications.Console
	Public Class SwConsoleScriptActionCollection
	Implements IEnumerable

		''' <summary>
		''' Private Collection holding the actual elements
		''' </summary>
		Private mcoll As Collection

		''' <summary>
		''' Constructor, creates the new collection
		''' </summary>
		Public Sub New()
			mcoll = New Collection
		End Sub

		''' <summary>
		''' Returns the number of objects in the collection
		''' </summary>
		Public ReadOnly Property Count() As Integer
			Get
				Return mcoll.Count
			End Get
		End Property

		Public Overloads Function Add(ByVal objItem As SwConsoleScriptAction) As String
			Dim strError As String = String.Empty
			If objItem Is Nothing Then
				Return "Item cannot be null"
			End If
			Try
				mcoll.Add(objItem)
			Catch ex As Exception
				strError = ex.Message
			End Try
			Return strError
		End Function

		Public Overloads Function Add(ByVal objItem As SwConsoleScriptAction, ByVal strKey As String) As String
			Dim strError As String = String.Empty
			If objItem Is Nothing Then
				Return "Item cannot be null"
			End If
			Try
				mcoll.Add(objItem, strKey)
			Catch ex As Exception
				strError = ex.Message
			End Try
			Return strError
		End Function

		''' <summary>
		''' Matches by reference and removes only the first occurrence; returning at once avoids
		''' walking positions that shift after the removal.
		''' </summary>
		Public Overloads Function Remove(ByVal objItem As SwConsoleScriptAction) As Boolean
			Dim intCount As Integer = mcoll.Count()
			For intCtr As Integer = 1 To intCount
				Dim obj As SwConsoleScriptAction = CType(mcoll.Item(intCtr), SwConsoleScriptAction)
				If obj Is objItem Then
					mcoll.Remove(intCtr)
					Return True
				End If
			Next
			Return False
		End Function

		Public Overloads Function Remove(ByVal strKey As String) As Boolean
			Try
				mcoll.Remove(strKey)
				Return True
			Catch ex As Exception
				Return False
			End Try
		End Function

		Default Public ReadOnly Property Item(ByVal intIndex As Integer) As SwConsoleScriptAction
			Get
				' Positions outside 1 to Count give Nothing rather than an error.
				If intIndex <= 0 Or intIndex > mcoll.Count Then Return Nothing
				Return CType(mcoll.Item(intIndex), SwConsoleScriptAction)
			End Get
		End Property

		Default Public ReadOnly Property Item(ByVal strKey As String) As SwConsoleScriptAction
			Get
				Try
					Return CType(mcoll.Item(strKey), SwConsoleScriptAction)
				Catch
					Return Nothing
				End Try
			End Get
		End Property

		''' <summary>
		''' Returns an enumerator suitable for use in a For....Each statement. 
		''' </summary>
		Public Function GetEnumerator() As System.Collections.IEnumerator Implements IEnumerable.GetEnumerator
			Return mcoll.GetEnumerator()
		End Function

		Public Shared Function ParseXml(ByVal xmlParent As XmlElement, ByRef strError As String) As SwConsoleScriptActionCollection
			Dim coll As New SwConsoleScriptActionCollection
			For Each xmlChild As XmlElement In xmlParent.ChildNodes
				Dim conAction As SwConsoleScriptAction = SwConsoleScriptAction.ParseXml(xmlChild, strError)
				' A parameter error from the action parser is caught here, before the action is
				' used.
				If strError <> "" Then Return Nothing
				' Every action gets a RootPath parameter holding the application's root path,
				' added after the parameters read from XML.
				conAction.Parameters.Add(New SwParameter("RootPath", Aldenor.IO.SwFile.ApplicationPath(SwAppPathEnum.RootPath)))
				' A Visual Basic local declared inside a loop without an initializer keeps its
				' value between passes. This counter therefore counts every action read so far,
				' tagged or not, so an untagged third element becomes "Action #3".
				Dim intActionNum As Integer
				intActionNum += 1
				If conAction.Tag = "" Then conAction.Tag = "Action #" & intActionNum
				' Added without a key, so repeated tags are allowed.
				strError = coll.Add(conAction)
				If strError <> "" Then Return Nothing
			Next
			' Cleared so the caller sees an empty string on success.
			strError = ""
			Return coll
		End Function

	End Class
End Namespace
