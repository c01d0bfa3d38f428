' Holds email nodes and finds them by straight scans over the list. AddIfNotExists treats the file
' name as the key that marks an email as a duplicate. The two finders look up by name or by id and
' give back the first match, or Nothing.
Imports Microsoft.VisualBasic
Imports Aldenor.Qt.Dx
Imports Aldenor.Qt.Node.Base
Imports System
Imports System.Collections.Generic

Namespace Node.Communications
	Public Class VeltaLiaEmailList
		Inherits List(Of VeltaLiaEmailNode)

		Public Function AddIfNotExists(ByVal qtEmail As VeltaLiaEmailNode) As Boolean
			Dim found As Boolean

			found = False
			' The scan does not stop at a match. The result is True only when the email was added.
			For Each eml As VeltaLiaEmailNode In Me
				If eml.FileName.Value = qtEmail.FileName.Value Then
					found = True
				End If
			Next eml
			If Not found Then
				Me.Add(qtEmail)
			End If
			Return Not found
		End Function

		Public Function FindEmailByName(ByVal strEmailName As String) As VeltaLiaEmailNode
			For Each eml As VeltaLiaEmailNode In Me
				If eml.Name.Value = strEmailName Then
					Return eml
				End If
			Next eml
			Return Nothing
		End Function

		Public Function FindEmailById(ByVal intEmailId As Integer) As VeltaLiaEmailNode
			For Each eml As VeltaLiaEmailNode In Me
				If eml.EmailId.Value = intEmailId Then
					Return eml
				End If
			Next eml
			Return Nothing
		End Function

	End Class 'VeltaLiaEmailList
End Namespace 'Communications
