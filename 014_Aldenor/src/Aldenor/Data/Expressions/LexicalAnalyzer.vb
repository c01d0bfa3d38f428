Imports System.Globalization
Imports Aldenor.Types

Namespace Aldenor.Data.Expressions

    ''' <summary>
    ''' Splits formula text into tokens. Positions are one-based; the queue always ends with an
    ''' EndOfStream token, and an unreadable piece gives an Error token.
    ''' </summary>
    Public Class LexicalAnalyzer

        Public Shared Function Lex(strExpression As String) As LexicalTokenQueue
            Dim queueOut As New LexicalTokenQueue
            Dim intPos As Integer = 0
            Dim intLen As Integer = strExpression.Length

            Do While intPos < intLen
                Dim ch As Char = strExpression(intPos)
                Dim intStart As Integer = intPos + 1

                If Char.IsWhiteSpace(ch) Then
                    intPos += 1

                ElseIf Char.IsDigit(ch) Then
                    ' Digits with an optional fraction; a whole number that fits is an Integer
                    Do While intPos < intLen AndAlso Char.IsDigit(strExpression(intPos))
                        intPos += 1
                    Loop
                    If intPos + 1 < intLen AndAlso strExpression(intPos) = "."c AndAlso Char.IsDigit(strExpression(intPos + 1)) Then
                        intPos += 1
                        Do While intPos < intLen AndAlso Char.IsDigit(strExpression(intPos))
                            intPos += 1
                        Loop
                    End If
                    Dim strNumber As String = strExpression.Substring(intStart - 1, intPos - intStart + 1)
                    Dim intValue As Integer
                    If Integer.TryParse(strNumber, NumberStyles.None, CultureInfo.InvariantCulture, intValue) Then
                        queueOut.Enqueue(New LexicalToken(LexicalTokenType.Constant, New SwVariant(intValue), intStart))
                    Else
                        queueOut.Enqueue(New LexicalToken(LexicalTokenType.Constant, New SwVariant(Double.Parse(strNumber, CultureInfo.InvariantCulture)), intStart))
                    End If

                ElseIf Char.IsLetter(ch) OrElse ch = "_"c Then
                    Do While intPos < intLen AndAlso (Char.IsLetterOrDigit(strExpression(intPos)) OrElse strExpression(intPos) = "_"c)
                        intPos += 1
                    Loop
                    Dim tokId As New LexicalToken(LexicalTokenType.ID, strExpression.Substring(intStart - 1, intPos - intStart + 1), intStart)
                    tokId.LookupIdentifier()
                    queueOut.Enqueue(tokId)

                ElseIf ch = """"c OrElse ch = "'"c Then
                    ' Quoted text; the quote character written twice stands for itself
                    Dim sb As New Text.StringBuilder
                    Dim boolClosed As Boolean = False
                    intPos += 1
                    Do While intPos < intLen
                        If strExpression(intPos) = ch Then
                            If intPos + 1 < intLen AndAlso strExpression(intPos + 1) = ch Then
                                sb.Append(ch)
                                intPos += 2
                            Else
                                intPos += 1
                                boolClosed = True
                                Exit Do
                            End If
                        Else
                            sb.Append(strExpression(intPos))
                            intPos += 1
                        End If
                    Loop
                    If Not boolClosed Then
                        queueOut.Enqueue(New LexicalToken(LexicalTokenType.Error, "Missing closing quote", intStart))
                        Exit Do
                    End If
                    queueOut.Enqueue(New LexicalToken(LexicalTokenType.Constant, New SwVariant(sb.ToString), intStart))

                ElseIf ch = "#"c Then
                    ' Date literal such as #12/31/2020# or #2020-12-31 13:30#
                    Dim intEnd As Integer = strExpression.IndexOf("#"c, intPos + 1)
                    Dim dtValue As DateTime
                    If intEnd < 0 OrElse Not DateTime.TryParse(strExpression.Substring(intPos + 1, intEnd - intPos - 1), CultureInfo.InvariantCulture, DateTimeStyles.None, dtValue) Then
                        queueOut.Enqueue(New LexicalToken(LexicalTokenType.Error, "Invalid date literal", intStart))
                        Exit Do
                    End If
                    intPos = intEnd + 1
                    queueOut.Enqueue(New LexicalToken(LexicalTokenType.Constant, New SwVariant(dtValue), intStart))

                ElseIf ch = "["c AndAlso (queueOut.Count = 0 OrElse queueOut.Last().TokenType <> LexicalTokenType.ID) Then
                    ' A name in brackets, such as [Unit Price], is one identifier; after an identifier a bracket opens an index
                    Dim intEnd As Integer = strExpression.IndexOf("]"c, intPos + 1)
                    If intEnd < 0 Then
                        queueOut.Enqueue(New LexicalToken(LexicalTokenType.Error, "Missing closing bracket", intStart))
                        Exit Do
                    End If
                    queueOut.Enqueue(New LexicalToken(LexicalTokenType.ID, strExpression.Substring(intPos + 1, intEnd - intPos - 1), intStart + 1))
                    intPos = intEnd + 1

                Else
                    Dim strTwo As String = String.Empty
                    If intPos + 1 < intLen Then strTwo = strExpression.Substring(intPos, 2)
                    Select Case strTwo
                        Case "<=", ">=", "<>"
                            queueOut.Enqueue(New LexicalToken(LexicalTokenType.Operator, strTwo, intStart))
                            intPos += 2
                            Continue Do
                        Case "*]"
                            queueOut.Enqueue(New LexicalToken(LexicalTokenType.StarCloseBracket, strTwo, intStart))
                            intPos += 2
                            Continue Do
                    End Select

                    Dim lttType As LexicalTokenType
                    Select Case ch
                        Case "+"c, "-"c, "*"c, "/"c, "\"c, "^"c, "&"c, "="c, "<"c, ">"c : lttType = LexicalTokenType.Operator
                        Case "("c : lttType = LexicalTokenType.OpenParen
                        Case ")"c : lttType = LexicalTokenType.CloseParen
                        Case "["c : lttType = LexicalTokenType.OpenBracket
                        Case "]"c : lttType = LexicalTokenType.CloseBracket
                        Case ","c : lttType = LexicalTokenType.Comma
                        Case "."c : lttType = LexicalTokenType.Dot
                        Case Else
                            queueOut.Enqueue(New LexicalToken(LexicalTokenType.Error, "Unexpected character '" & ch & "'", intStart))
                            Exit Do
                    End Select
                    queueOut.Enqueue(New LexicalToken(lttType, CStr(ch), intStart))
                    intPos += 1
                End If
            Loop

            queueOut.Enqueue(New LexicalToken(LexicalTokenType.EndOfStream, String.Empty, intLen + 1))
            Return queueOut
        End Function

    End Class

End Namespace
