' Holds lexical tokens in an SwQueue, with a text dump in ToArray order and a conversion into a
' LexicalTokenStack.
Option Explicit On
Option Infer Off
Option Strict On

Imports Aldenor.Types

Namespace Aldenor.Data.Expressions
Public Class LexicalTokenQueue
    Inherits SwQueue(Of LexicalToken)

    Public Overloads Function ToString() As String
        Dim sb As New Text.StringBuilder
        Dim tokens() As LexicalToken = ToArray()
        For Each tok As LexicalToken In tokens
            sb.Append(tok.ToString & "; ")
        Next
        Return sb.ToString
    End Function

    Public Function ToStack() As LexicalTokenStack
        '--- Put our tokens into a stack ---
        Dim lts As New LexicalTokenStack
        Dim tokens() As LexicalToken = ToArray()
        ' Reversing before pushing puts the first ToArray element on top, so popping yields tokens
        ' in the order ToArray listed them.
        Array.Reverse(tokens)
        For Each tok As LexicalToken In tokens
            lts.Push(tok)
        Next
        Return lts
    End Function
End Class
End Namespace
