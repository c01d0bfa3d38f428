' Turns exception details, or plain location, message and data strings, into labelled lines such
' as "Location: ..." and "Message: ...", skipping any part that is empty.
Imports System.Text

Namespace Aldenor

	Public Class SwException
		Public Shared Function GetExceptionAsStringFull(ByVal ex As System.Exception, Optional ByVal strLocation As String = "", Optional ByVal strPrefix As String = "", Optional ByVal strData As String = "") As String
			Dim b As New StringBuilder
			' A Nothing exception gives an empty string.
			If ex IsNot Nothing Then
				If strLocation <> String.Empty Then
					b.AppendLine(String.Format("{0}Location: {1}", strPrefix, strLocation))
				End If
				If ex.Message <> String.Empty Then
					b.AppendLine(String.Format("{0}Message: {1}", strPrefix, ex.Message))
				End If
				If ex.Source <> String.Empty Then
					b.AppendLine(String.Format("{0}Source: {1}", strPrefix, ex.Source))
				End If
				If ex.StackTrace <> String.Empty Then
					b.AppendLine(String.Format("{0}Stack Trace: {1}", strPrefix, ex.StackTrace))
				End If
				If ex.InnerException IsNot Nothing Then
					' Inner exceptions recurse with "Inner " added to the prefix, so a second
					' level prints "Inner Inner Message: ...", and the nested block's own trailing
					' newline leaves a blank line after it.
					b.AppendLine(SwException.GetExceptionAsStringFull(ex.InnerException, "", strPrefix & "Inner ", ""))
				End If
				' Data is written only at this level, after the inner chain, since the recursive
				' call passes no data.
				If strData <> String.Empty Then
					b.AppendLine(String.Format("{0}Data: {1}", strPrefix, strData))
				End If
			End If
			Return b.ToString
		End Function

		Public Shared Function FromStrings(ByVal strLocation As String, ByVal strMessage As String, ByVal strData As String) As String
			Dim b As New StringBuilder
			If strLocation <> String.Empty Then
				b.AppendLine(String.Format("Location: {0}", strLocation))
			End If
			If strMessage <> String.Empty Then
				b.AppendLine(String.Format("Message: {0}", strMessage))
			End If
			If strData <> String.Empty Then
				b.AppendLine(String.Format("Data: {0}", strData))
			End If
			Return b.ToString
		End Function

	End Class

End Namespace
