' Holds lexical tokens in an SwStack and dumps them as text in ToArray order, each token followed
' by "; ".
Imports Aldenor.Types

Namespace Aldenor.Data.Expressions
Public Class LexicalTokenStack
    Inherits SwStack(Of LexicalToken)

    Public Overloads Function ToString() As String
        Dim sb As New Text.StringBuilder
        Dim tokens() As LexicalToken = ToArray()
        For Each tok As LexicalToken In tokens
            sb.Append(tok.ToString & "; ")
        Next
        Return sb.ToString
    End Function

End Class
End Namespace
