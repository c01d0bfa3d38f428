' Part of the FlexCel stand-in: reads and writes delimited text (quotes around fields that hold the delimiter, quotes or line breaks).
Imports System.Text

Namespace XlsAdapter

    ''' <summary>
    ''' Splits delimited text into rows of fields, honouring quotes, doubled quotes and CR, LF or
    ''' CRLF line ends, and joins fields, quoting any that hold the delimiter, a quote or a line
    ''' break.
    ''' </summary>
    Friend Module TextTable

        Function Read(ByVal text As String, ByVal delimiter As Char) As List(Of List(Of String))
            Dim rows As New List(Of List(Of String))
            Dim fields As New List(Of String)
            Dim field As New StringBuilder()
            Dim boolQuoted As Boolean = False
            Dim i As Integer = 0
            While i < text.Length
                Dim c As Char = text(i)
                If boolQuoted Then
                    If c = """"c AndAlso i + 1 < text.Length AndAlso text(i + 1) = """"c Then
                        field.Append(""""c) : i += 1
                    ElseIf c = """"c Then
                        boolQuoted = False
                    Else
                        field.Append(c)
                    End If
                ElseIf c = """"c Then
                    boolQuoted = True
                ElseIf c = delimiter Then
                    fields.Add(field.ToString()) : field.Clear()
                ElseIf c = ControlChars.Cr OrElse c = ControlChars.Lf Then
                    If c = ControlChars.Cr AndAlso i + 1 < text.Length AndAlso text(i + 1) = ControlChars.Lf Then i += 1
                    fields.Add(field.ToString()) : field.Clear()
                    rows.Add(fields) : fields = New List(Of String)
                Else
                    field.Append(c)
                End If
                i += 1
            End While
            If field.Length > 0 OrElse fields.Count > 0 Then
                fields.Add(field.ToString())
                rows.Add(fields)
            End If
            Return rows
        End Function

        Function Join(ByVal fields As IEnumerable(Of String), ByVal delimiter As Char) As String
            Return String.Join(delimiter, fields.Select(Function(f) If(f.IndexOfAny({delimiter, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0, """" & f.Replace("""", """""") & """", f)))
        End Function
    End Module
End Namespace
