' Writes whole numbers as English words. The Integer and String overloads turn their input into a
' Long. A negative Long gets "Minus " before the words for its absolute value. The private Decimal
' overload does the work: it cuts the number into three-digit groups from the lowest, names each
' nonzero group with ConvertHundreds plus its scale word, and joins the groups highest first.
Imports System.Globalization

Namespace Aldenor.Types

    ''' <summary>
    ''' Whole numbers written out in English words, e.g. 1205 gives "One Thousand Two Hundred Five".
    ''' </summary>
    Public Class SwNumberToText

        Private Shared ReadOnly mstrOnes() As String = {"Zero", "One", "Two", "Three", "Four", "Five", "Six", "Seven", "Eight", "Nine", "Ten",
            "Eleven", "Twelve", "Thirteen", "Fourteen", "Fifteen", "Sixteen", "Seventeen", "Eighteen", "Nineteen"}
        ''' <summary>
        ''' Entries 0 and 1 stay empty, because numbers below 20 are named from mstrOnes instead.
        ''' </summary>
        Private Shared ReadOnly mstrTens() As String = {"", "", "Twenty", "Thirty", "Forty", "Fifty", "Sixty", "Seventy", "Eighty", "Ninety"}
        ''' <summary>
        ''' Seven scales cover every Long: its largest value has 19 digits, which fit in seven
        ''' groups of three.
        ''' </summary>
        Private Shared ReadOnly mstrScales() As String = {"", "Thousand", "Million", "Billion", "Trillion", "Quadrillion", "Quintillion"}

        Public Shared Function ConvertNumberToWords(intNumber As Integer) As String
            Return ConvertNumberToWords(CLng(intNumber))
        End Function

        ''' <summary>
        ''' Text that is not a whole number gives an empty string. Group separators are allowed.
        ''' </summary>
        Public Shared Function ConvertNumberToWords(strNumber As String) As String
            Dim lngNumber As Long
            ' Invariant culture makes "," the only group separator, so "1,205" parses while "12.5"
            ' fails and gives ""; Nothing is read as "".
            If Not Long.TryParse(If(strNumber, String.Empty).Trim, NumberStyles.AllowLeadingSign Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, lngNumber) Then
                Return String.Empty
            End If
            Return ConvertNumberToWords(lngNumber)
        End Function

        Public Shared Function ConvertNumberToWords(lngNumber As Long) As String
            ' Zero must be caught here, because the group loop would produce no words.
            If lngNumber = 0 Then Return mstrOnes(0)
            If lngNumber < 0 Then
                ' Long.MinValue has no positive counterpart, so it is written from its decimal value
                Return "Minus " & ConvertNumberToWords(CDec(lngNumber) * -1D)
            End If
            Return ConvertNumberToWords(CDec(lngNumber))
        End Function

        Private Shared Function ConvertNumberToWords(decNumber As Decimal) As String
            Dim listParts As New List(Of String)
            Dim intScale As Integer = 0
            Do While decNumber > 0
                ' For 1000005 the groups are 5, 0 and 1; the zero group is skipped, giving "One
                ' Million Five".
                Dim intGroup As Integer = CInt(decNumber Mod 1000D)
                If intGroup > 0 Then
                    listParts.Insert(0, (ConvertHundreds(intGroup) & " " & mstrScales(intScale)).Trim)
                End If
                ' Decimal division keeps the fraction, so truncation is needed to drop the group
                ' just read.
                decNumber = Decimal.Truncate(decNumber / 1000D)
                intScale += 1
            Loop
            Return String.Join(" ", listParts)
        End Function

        Private Shared Function ConvertHundreds(intNumber As Integer) As String
            Dim strOut As String = String.Empty
            If intNumber >= 100 Then
                strOut = mstrOnes(intNumber \ 100) & " Hundred"
                intNumber = intNumber Mod 100
            End If
            If intNumber >= 20 Then
                ' No hyphen is written: 45 gives "Forty Five".
                strOut &= " " & mstrTens(intNumber \ 10)
                intNumber = intNumber Mod 10
            End If
            If intNumber > 0 Then strOut &= " " & mstrOnes(intNumber)
            Return strOut.Trim
        End Function

    End Class

End Namespace
