' Validates an object name and returns an empty string when it is acceptable, or otherwise a
' message about the first problem found, checking the trimmed name.
Imports Aldenor.Qt.Types

Namespace Compiler
Public Class VeltaLiaCompiler

  Public Shared Function IsValidObjectName(ByVal strObjectName As String, _
                                           Optional ByVal strFieldDisplayName As String = "Name") As String
    strObjectName = strObjectName.Trim
    If strObjectName.Length = 0 Then
      Return strFieldDisplayName & " is empty"
    End If
    If Char.IsLetter(strObjectName.Chars(0)) = False Then
      Return "The first character must be a letter"
    End If

    ' Every character after the first must be a letter, digit or underscore, so "Fan_2" passes and
    ' "Fan-2" returns "Invalid character: '-'".
    For i As Integer = 1 To strObjectName.Length - 1
      Dim chr As Char = strObjectName.Chars(i)
      If Char.IsLetterOrDigit(chr) = False AndAlso chr <> "_"c Then
        Return "Invalid character: '" & chr & "'"
      End If
    Next

    Return String.Empty
  End Function

End Class
End Namespace
