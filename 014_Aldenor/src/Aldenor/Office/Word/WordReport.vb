' Collects each distinct code written in angle brackets across a Word document's text ranges, in
' the order first found.
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports Aldenor.Types

Namespace Aldenor.Office.Word
Public Class WordReport

    Public Shared Function GetAllFieldCodes(doc As Microsoft.Office.Interop.Word.Document) As List(Of String)
        Dim s = New List(Of String)
        ' Matches one bracketed run with no inner brackets, so "<<A>>" yields "<A>".
        Dim pat = "<[^<>]+>"
        Dim r = New Regex(pat)
        Dim rngs = Document.GetAllRangesWithText(doc)
        For Each rng In rngs
            ' Regex.Matches throws on a null input, so ranges without text are skipped.
            If rng.Text Is Nothing Then Continue For
            For Each tag As Match In r.Matches(rng.Text)
                Dim t As String = tag.Value
                ' Mid is 1-based, so "<Name>" (length 6) gives Mid(t, 2, 4) = "Name".
                Dim code As String = Mid(t, 2, t.Length - 2)
                ' Codes that ContainsCaseInsensitive finds already in the list are not added
                ' again.
                If Not s.ContainsCaseInsensitive(code) Then
                    s.Add(code)
                End If
            Next
        Next
        Return s
    End Function

End Class
End Namespace
