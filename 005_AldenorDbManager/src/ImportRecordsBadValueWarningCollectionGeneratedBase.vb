' Keeps ImportRecordsBadValueWarning objects in a Visual Basic Collection, which numbers items
' from 1 and can also find them by an optional string key. Add reports a failure by returning the
' exception's message rather than throwing, and returns an empty string on success. Lookups by
' position or key return Nothing when no such item exists, and removals return False, so callers
' test results instead of catching exceptions.
Option Strict On
Option Explicit On

Public Class ImportRecordsBadValueWarningCollectionGeneratedBase
	Implements System.Collections.IEnumerable

	''' <summary>
	''' Created in the constructor; every member assumes it is not Nothing.
	''' </summary>
	Private mcoll As Collection

	Public Function Add(ByVal objItem As ImportRecordsBadValueWarning) As String
		Dim strErrMsg As String = String.Empty
		If objItem Is Nothing Then strErrMsg = "Item cannot be null"
		Try
			mcoll.Add(objItem)
		Catch e As Exception
			strErrMsg = e.Message
		End Try
		Add = strErrMsg
	End Function
	Public Function Add(ByVal objItem As ImportRecordsBadValueWarning, ByVal strKey As String) As String
		Dim strErrMsg As String = String.Empty
		If objItem Is Nothing Then strErrMsg = "Item cannot be null"
		Try
			' A key already in use makes Collection.Add throw, so adding a second item under "x"
			' returns that message and leaves the first item in place.
			mcoll.Add(objItem, strKey)
		Catch e As Exception
			strErrMsg = e.Message
		End Try
		Add = strErrMsg
	End Function

	'Delete an item by reference
	Public Function Remove(ByVal objItem As ImportRecordsBadValueWarning) As Boolean
		Dim intCounter As Integer
		Dim intCount As Integer
		intCount = mcoll.Count
		' Compares by reference with Is and removes only the first match, using its 1-based
		' position.
		For intCounter = 1 To intCount
			If mcoll.Item(intCounter) Is objItem Then
				mcoll.Remove(intCounter)
				Return True
			End If
		Next
		Return False
	End Function
	Public Function Remove(ByVal strKey As String) As Boolean
		Try
			mcoll.Remove(strKey)
			Return True
		Catch e As Exception
			Return False
		End Try
	End Function
	Public ReadOnly Property Count() As Integer
		Get
			Count = mcoll.Count
		End Get
	End Property
	Public Sub New()
		Call MyBase.New()
		mcoll = New Collection
	End Sub

	Public Shadows Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
		GetEnumerator = mcoll.GetEnumerator
	End Function
	Public ReadOnly Property Item(ByVal intIndex As Integer) As ImportRecordsBadValueWarning
		Get
			' Valid positions run from 1 to Count, so 0 or Count + 1 give Nothing instead of an
			' exception.
			If (intIndex <= 0 Or intIndex > mcoll.Count) Then
				Item = Nothing
			Else
				Item = CType(mcoll.Item(intIndex), ImportRecordsBadValueWarning)
			End If
		End Get
	End Property
	Public ReadOnly Property Item(ByVal strKey As String) As ImportRecordsBadValueWarning
		Get
			Try
				Dim objItem As ImportRecordsBadValueWarning
				objItem = CType(mcoll.Item(strKey), ImportRecordsBadValueWarning)
				Item = objItem
			Catch
				Item = Nothing
			End Try
		End Get
	End Property
End Class
