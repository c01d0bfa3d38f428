Imports Aldenor.Qt.Types

''' <summary>
''' The states of a multistate point. The text form is "Off=0,Low=10,High=30" (display text = number,
''' the form of an enum map); an entry "Error=*" is the DefaultEntry, shown for any other value.
''' </summary>
Public Class SwMultistateValueList
    Inherits List(Of VeltaLiaMultistateValueEntry)

    Public DefaultEntry As New VeltaLiaMultistateValueEntry

    ''' <summary>
    ''' Entries are split at any character of strDelimiters; a malformed entry is skipped and named
    ''' in strError.
    ''' </summary>
    Public Shared Function FromString(ByVal strText As String, ByRef strError As String, ByVal strDelimiters As String) As SwMultistateValueList
        Dim list As New SwMultistateValueList
        For Each strEntry As String In (strText & "").Split(strDelimiters.ToCharArray, StringSplitOptions.RemoveEmptyEntries)
            Dim astrParts As String() = strEntry.Split("="c)
            Dim intValue As Integer
            If astrParts.Length = 2 AndAlso astrParts(1).Trim = "*" Then
                list.DefaultEntry = New VeltaLiaMultistateValueEntry(0, astrParts(0).Trim)
            ElseIf astrParts.Length = 2 AndAlso Integer.TryParse(astrParts(1).Trim, intValue) Then
                list.Add(New VeltaLiaMultistateValueEntry(intValue, astrParts(0).Trim))
            Else
                strError = "Invalid multistate entry '" & strEntry & "': Expecting <Text>=<Number>"
            End If
        Next
        Return list
    End Function

    Public Overrides Function ToString() As String
        Dim listEntries As New List(Of String)
        For Each e As VeltaLiaMultistateValueEntry In Me
            listEntries.Add(e.DisplayValue & "=" & e.IntegerValue.ToString)
        Next
        If DefaultEntry.DisplayValue <> String.Empty Then listEntries.Add(DefaultEntry.DisplayValue & "=*")
        Return String.Join(",", listEntries)
    End Function

    Public Function Clone() As SwMultistateValueList
        Dim list As New SwMultistateValueList
        For Each e As VeltaLiaMultistateValueEntry In Me
            list.Add(New VeltaLiaMultistateValueEntry(e.IntegerValue, e.DisplayValue))
        Next
        list.DefaultEntry = New VeltaLiaMultistateValueEntry(DefaultEntry.IntegerValue, DefaultEntry.DisplayValue)
        Return list
    End Function

    ''' <summary>
    ''' Same states in the same order and the same default text.
    ''' </summary>
    Public Function IsEquivalentTo(ByVal other As SwMultistateValueList) As Boolean
        Return Me.ToString = other.ToString
    End Function
End Class
