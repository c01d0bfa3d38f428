' Turns lightly tagged text into a minimal RTF document and splits URI strings around their query
' and last path segment. FromTaggedText escapes RTF control characters first, then swaps each b, i
' and u tag for its RTF control word, with both "</x>" and "<\x>" closing forms accepted. Line
' breaks and "<p>" become paragraph marks, and the text is wrapped in an RTF header with a
' three-font table.
Imports System.Text

Public Class SwRtf

    Public Shared Function FromTaggedText(ByVal strText As String) As String

        ' Backslashes are doubled, and the "<\" closing tags are then restored. Otherwise "<\b>"
        ' would become "<\\b>" and no longer match below. Braces are escaped as RTF literals.
        strText = strText.Replace("\", "\\")
        strText = strText.Replace("<\\", "<\")
        strText = strText.Replace("{", "\{")
        strText = strText.Replace("}", "\}")

        ' Each opening tag and both closing spellings map to an on or off control word. The
        ' trailing space ends the control word, so it does not merge with the following text.
        strText = strText.Replace("<b>", "\b ")
        strText = strText.Replace("<\b>", "\b0 ")
        strText = strText.Replace("</b>", "\b0 ")
        strText = strText.Replace("<i>", "\i ")
        strText = strText.Replace("<\i>", "\i0 ")
        strText = strText.Replace("</i>", "\i0 ")
        strText = strText.Replace("<u>", "\ul ")
        strText = strText.Replace("<\u>", "\ulnone ")
        strText = strText.Replace("</u>", "\ulnone ")

        ' Line breaks are converted before "<p>", and both become \par, so one newline and one
        ' "<p>" each produce one paragraph break.
        strText = strText.Replace(ControlChars.NewLine, " \par ")
        strText = strText.Replace("<p>", " \par ")

        Dim strb As New StringBuilder()
        strb.Append("{\rtf1\ansi ")
        strb.Append("{\fonttbl{\f0\fnil\fcharset0 Tahoma;}{\f1\fswiss\fcharset0 Arial;}{\f2\fnil\fcharset2 Symbol;}}")
        strb.Append(strText)
        strb.Append("}")
        Return strb.ToString()
    End Function


End Class

Public Class SwUri
    Public Shared Function UriNoQueryParams(ByVal strUri As String) As String
        ' InStr is 1-based and returns 0 when there is no "?". So "page.aspx?a=1" gives position
        ' 10, and Left keeps the first 9 characters, "page.aspx".
        Dim intQuestionPos As Integer = InStr(strUri, "?")
        If (intQuestionPos = 0) Then
            Return strUri
        Else
            Return Left(strUri, intQuestionPos - 1)
        End If
    End Function

    Public Shared Function UriQueryParams(ByVal strUri As String) As String
        Dim intQuestionPos As Integer = InStr(strUri, "?")
        If (intQuestionPos = 0) Then
            Return String.Empty
        Else
            ' Returns everything after the first "?", so "page.aspx?a=1&b=2" gives "a=1&b=2".
            Return Mid(strUri, intQuestionPos + 1)
        End If
    End Function

    Public Shared Function UriNoPageName(ByVal strUri As String) As String
        ' The query is removed first so that a "/" inside it cannot be taken as the path's last
        ' slash. For example, "dir/sub/page.aspx?x=1" becomes "dir/sub", and a string with no
        ' slash comes back unchanged.
        strUri = UriNoQueryParams(strUri)

        Dim intSlashPos As Integer = InStrRev(strUri, "/")
        If (intSlashPos = 0) Then
            Return strUri
        Else
            Return Left(strUri, intSlashPos - 1)
        End If
    End Function


End Class
