Imports System.Globalization

Namespace Aldenor.Types

    Public Class SwInteger

#Region "IIf"

        ''' <summary>
        ''' Defaults map True to 1 and False to 0.
        ''' </summary>
        Public Shared Function IIf(ByVal bool As Boolean, Optional ByVal intTrue As Integer = 1, Optional ByVal intFalse As Integer = 0) As Integer

            If bool Then
                Return intTrue
            Else
                Return intFalse
            End If

        End Function

#End Region

#Region " Parse "

        Public Shared Function Parse(ByVal strValue As String, Optional ByVal intDefault As Integer = 0, Optional ByRef strWarning As String = "") As Integer

            '---------------------------------------------------------------------------------------------------------
            ' Converts the string value to an integer using the invariant culture.
            ' Returns intDefault if error and optionally outputs error message.
            '---------------------------------------------------------------------------------------------------------

            strWarning = String.Empty

            Try

                'Empty string is not an error but is a special case
                If strValue = String.Empty Then
                    Return intDefault
                End If

                'Unfortunately the e and E values used to represent scientific exponents are also used for hexadecimal values 
                'so "IsNumeric(strValue)" may return true for a string such as "cafe"

                If IsNumeric(strValue) Then
                    ' CInt on a string rounds any fraction to even, so "2.5" gives 2. An
                    ' out-of-range value throws and falls through to intDefault.
                    Return CInt(strValue)
                Else
                    ' Strips commas as group separators and tries again, so "1,234" becomes
                    ' "1234".
                    strValue = strValue.Replace(",", "")
                    If IsNumeric(strValue) Then
                        Return CInt(strValue)
                    End If
                End If

                Return intDefault

            Catch ex As Exception

                strWarning = ex.Message
                Return intDefault

            End Try

        End Function

        '.NET has IsNumeric()
        '.NET has Int32.TryParse(string, style, CultureInfo.InvariantCulture, integer) (Overloaded) Converts the string representation of a number (invariantly formatted) in a specified style to its 32-bit signed integer equivalent. A return value indicates whether the conversion succeeded or failed
        'use Option Culture "en-US" in external client code to force parsing values in US format, for instance to process csv files coming from Excel from a customer
        'use System.Globalization.CultureInfo.InvariantCulture in shared libraries to parse values expressed in US format and bypass the current thread's culture (should Option Culture "xx-XX" be used in shared libraries?)

        Public Shared Function ParseEnUs(ByVal strValue As String, Optional ByVal intDefault As Integer = 0, Optional ByRef strWarning As String = "") As Integer

            '---------------------------------------------------------------------------------------------------------
            ' Converts the string value to an integer using the US culture regardless of current culture.
            ' Returns intDefault if error and optionally outputs error message.
            '---------------------------------------------------------------------------------------------------------

            strWarning = String.Empty

            Try

                'Empty string is not an error but is a special case
                If strValue = String.Empty Then
                    Return intDefault
                End If
                'Remove group separator from US number (which uses comma - ',')
                strValue = strValue.Replace(SwGlobalization.USCulture.NumberFormat.NumberGroupSeparator, "")
                'Check for negative sign. Parentheses take precedence => zero sign.
                If strValue.StartsWith("(") AndAlso strValue.EndsWith(")") Then
                    ' Accounting style: "(42)" becomes "-42".
                    strValue = "-" & strValue.Substring(1, strValue.Length - 2)
                End If

                'Unfortunately the e and E values used to represent scientific exponents are also used for hexadecimal values
                'so "IsNumeric(strValue)" may return true for a string such as "cafe"
                If Not SwString.StrIsNumericEnUs(strValue) Then
                    Return intDefault 'Not a valid number
                End If


                Dim intTested As Integer = 0
                Dim nstyles As NumberStyles = NumberStyles.AllowLeadingWhite Or _
                                              NumberStyles.AllowTrailingWhite Or _
                                              NumberStyles.AllowLeadingSign Or _
                                              NumberStyles.AllowThousands
                ' These styles allow no decimal point, so "2.5" or an out-of-range value makes
                ' TryParse fail and returns intDefault.
                If Integer.TryParse(strValue, nstyles, SwGlobalization.USCulture, intTested) Then
                    Return intTested
                End If

                Return intDefault

            Catch ex As Exception

                strWarning = ex.Message
                Return intDefault

            End Try

        End Function

#End Region

#Region "Compare"

        Public Shared Function CompareBad(ByVal intA As Integer, ByVal intB As Integer) As Integer

            If intA = intB Then
                Return 0
            ElseIf intA < intB Then
                ' The order is reversed here: this returns 1 when intA is smaller, so a sort that
                ' uses it runs in descending order.
                Return 1
            Else
                Return -1
            End If

        End Function

        Public Shared Function CompareGood(ByVal intA As Integer, ByVal intB As Integer) As Integer

            If intA = intB Then
                Return 0
            ElseIf intA < intB Then
                Return -1
            Else
                Return 1
            End If

        End Function

#End Region

#Region "Bits"

        Public Shared Function GetBit(ByVal intBits As Integer, ByVal intBitNumber As Integer) As Boolean

            'bits are numbered from 0 to 31
            'As AND gate masking operator, it passes bits through that have a corresponding 1 in the mask.
            'Resulting bit is 0 if bit is not set (ie: AND with 0)
            'Resulting bit is 0 if bit is not set in data
            Try
                ' VB masks an Integer shift count to its low 5 bits, so bit number 32 reads bit 0.
                ' Bit 31 gives a negative mask, which still tests correctly against zero.
                Return ((intBits And (1 << intBitNumber)) <> 0)
            Catch ex As Exception
                Return False
            End Try

        End Function

        Public Shared Function SetBit(ByVal intBits As Integer, ByVal intBitNumber As Integer, Optional ByVal boolBitValue As Boolean = True) As Integer

            'bits are numbered from 0 to 31
            'As OR gate masking operator, it passes bits through that have a corresponding zero in the mask.
            'Resulting bit is 1 if bit is set.
            'Resulting bit is unchanged if bit is not set (ie: OR with 0)
            Try
                If boolBitValue = True Then
                    Return intBits Or (1 << intBitNumber) 'Set bit
                Else
                    ' Not applies before And, so the mask clears only the chosen bit.
                    Return intBits And Not (1 << intBitNumber) 'Reset bit
                End If
            Catch ex As Exception
                Return intBits
            End Try

        End Function

        Public Shared Function ResetBit(ByVal intBits As Integer, ByVal intBitNumber As Integer) As Integer

            'bits are numbered from 0 to 31
            Return SwInteger.SetBit(intBits, intBitNumber, False)

        End Function

#End Region

#Region "Byte"

        Public Shared Function GetByte(ByVal intValue As Integer, ByVal intByteNumber As Integer) As Byte

            'bytes are numbered from 0 to 3 (LSB to MSB)
            'As AND gate masking operator, it passes bits through that have a corresponding 1 in the mask.
            'Resulting bit is 0 if bit is not set (ie: AND with 0)
            Select Case intByteNumber
                Case 0
                    Return CByte(intValue And &HFF)
                Case 1
                    Return CByte((intValue And &HFF00) >> 8)
                Case 2
                    Return CByte((intValue And &HFF0000) >> 16)
                Case 3
                    ' This case shifts first and masks after, because >> on an Integer keeps the
                    ' sign bit. The mask drops the copied sign bits of a negative value. Byte
                    ' numbers outside 0 to 3 return 0.
                    Return CByte((intValue >> 24) And &HFF)
            End Select

        End Function

        Public Shared Function FromBytes(ByVal intBytes() As Byte, Optional ByVal intIndexLSB As Integer = 0) As Integer
            'bytes are numbered from 0 to 3 (LSB to MSB)
            Dim intReturn As Integer = 0
            For i As Integer = 3 To 0 Step -1
                ' Reads four bytes from intIndexLSB upward, least significant first: {&H78, &H56,
                ' &H34, &H12} gives &H12345678. The array needs at least intIndexLSB + 4 elements.
                intReturn = (intReturn << 8) + intBytes(i + intIndexLSB)
            Next
            Return intReturn
        End Function

#End Region

#Region "Switch"

        '.net has a Switch function in Microsoft.VisualBasic.Information, but only accepts Boolean test conditions
        Public Shared Function Switch(ByVal intValue As Integer, ByVal ParamArray params() As Object) As String
            'parameters are pairs of integer and corresponding string results with one optional last string as default
            Dim pairs As Integer = CInt(params.Length \ 2) 'the number of integer+string pairs
            ', Integer Division
            'if the number of params is even, then there is no default. So we need to prepare our results, which is either the given default, either an empty string
            Dim strDefault As String
            If params.Length Mod 2 = 1 Then ', is a modulo operator (the remainder from integer division)
                'So if there is a default, the remainder from dividing the length of parameters by two is 1
                strDefault = CStr(params(params.Length - 1))
            Else
                strDefault = String.Empty
            End If
            For p As Integer = 0 To pairs - 1
                ' Arguments alternate key and result, and the first matching key wins. For
                ' example, Switch(2, 1, "a", 2, "b", "z") gives "b", and Switch(9, ...) gives the
                ' trailing "z". A key that CInt cannot convert throws.
                If intValue = CInt(params(p * 2)) Then
                    Return CStr(params(p * 2 + 1))
                End If
            Next
            Return strDefault
        End Function

#End Region

#Region "Grid"

        Public Shared Function RoundToGrid(ByVal intValue As Integer, ByVal intGridSize As Integer) As Integer

            ' The quotient is a Double and Math.Round rounds halves to even, so with grid 10 the
            ' value 15 gives 20 but 25 also gives 20. intGridSize must not be 0: the quotient is
            ' then infinite or NaN and CInt throws.
            Return CInt(Math.Round(intValue / intGridSize) * intGridSize)

        End Function

#End Region

#Region "List"

        Public Shared Function ParseIntegerList(ByVal strIntegerList As String, ByVal intMinValue As Integer, ByVal intMaxValue As Integer, ByVal strAllText() As String, ByRef strError As String, Optional ByVal strSeparators() As String = Nothing) As List(Of Integer)

            'Format: 1;5;6;8;11;14;21-32;34;35;38;40-53;86

            Dim list As New List(Of Integer)
            ' strIntegerList must not be Nothing.
            strIntegerList = strIntegerList.Trim.ToLower

            If Not strAllText Is Nothing Then
                For Each strText As String In strAllText
                    ' A match with any entry of strAllText, ignoring case, returns every value
                    ' from intMinValue to intMaxValue.
                    If strText.ToLower = strIntegerList Then
                        If intMaxValue - intMinValue > Short.MaxValue Then
                            strError = "Unable to generate for '" & strIntegerList & "': The range is too large"
                            Return list
                        End If
                        For i As Integer = intMinValue To intMaxValue
                            list.Add(i)
                        Next
                        Return list
                    End If
                Next
            End If

            If strSeparators Is Nothing Then
                strSeparators = New String() {",", ";"}
            End If
            ' With RemoveEmptyEntries, "1;;2" is read the same as "1;2".
            Dim strItems() As String = strIntegerList.Split(strSeparators, StringSplitOptions.RemoveEmptyEntries)

            For Each strItem As String In strItems
                ' InStr is 1-based and finds the first dash, so in "21-32" it returns 3. A leading
                ' minus is taken as a range dash, so a negative value such as "-5" fails as a bad
                ' range.
                Dim intDash As Integer = InStr(strItem, "-")
                If intDash = 0 Then
                    'Single value
                    Dim intValue As Integer = Parse(strItem.Trim, Integer.MinValue, strError)
                    If intValue = Integer.MinValue Then
                        strError = "Bad element: '" & strItem & "': " & strError
                        Exit For
                    Else
                        If intValue < intMinValue Then
                            strError = "Bad element: '" & strItem & "': minimum allowed value is '" & intMinValue.ToString & "'"
                            Exit For
                        End If
                        If intValue > intMaxValue Then
                            strError = "Bad element: '" & strItem & "': maximum allowed value is '" & intMaxValue.ToString & "'"
                            Exit For
                        End If
                        list.Add(intValue)
                    End If
                Else
                    'Range
                    Dim strLeftPart As String = SwString.StrLeft(strItem, intDash - 1).Trim
                    Dim intStart As Integer = Parse(strLeftPart.Trim, Integer.MinValue, strError)
                    If intStart = Integer.MinValue Then
                        strError = "Bad range: '" & strItem & "': " & strError
                        Exit For
                    End If
                    Dim strRight As String = Mid$(strItem, intDash + 1).Trim
                    Dim intEnd As Integer = Parse(strRight.Trim, Integer.MinValue, strError)
                    If intEnd = Integer.MinValue Then
                        strError = "Bad range: '" & strItem & "': " & strError
                        Exit For
                    End If
                    If intEnd < intStart Then
                        strError = "Bad range: '" & strItem & "': Start Value is greater than End Value"
                        Exit For
                    End If
                    If intStart < intMinValue Then
                        strError = "Bad element: '" & strItem & "': minimum allowed value is '" & intMinValue.ToString & "'"
                        Exit For
                    End If
                    If intEnd > intMaxValue Then
                        strError = "Bad element: '" & strItem & "': maximum allowed value is '" & intMaxValue.ToString & "'"
                        Exit For
                    End If
                    ' Values are added in input order and duplicates are kept: "1;1-2" gives 1, 1,
                    ' 2.
                    For intValue As Integer = intStart To intEnd
                        list.Add(intValue)
                    Next
                End If
            Next

            ' An error stops the loop at the first bad item, and the list is then emptied so the
            ' caller gets nothing rather than a partial result. strError is not reset on entry, so
            ' it must be empty when passed in or the result is always empty.
            If strError <> String.Empty Then
                list.Clear()
            End If

            Return list

        End Function

#End Region

#Region " DBNull "

        Public Shared Function IntNotNull(ByVal objValue As Object, Optional ByVal intDefault As Integer = 0) As Integer

            'This function returns intDefault if objValue is null or DBNull.value, otherwise it returns the specified value which is assumed to be an Integer or can be safely converted to an Integer.

            If IsDBNull(objValue) OrElse objValue Is Nothing Then
                Return intDefault
            Else
                ' CInt rounds a fractional value to even and throws for values it cannot convert.
                ' No default applies then.
                Return CInt(objValue)
            End If

        End Function

#End Region

        Public Shared Function FromLong(ByVal lngValue As Long) As Integer

            '---------------------------------------------------------------------------------------------------------
            ' In the case of a numeric overflow, conversion instead saturates to MaxValue.
            '---------------------------------------------------------------------------------------------------------

            If lngValue > Integer.MaxValue Then
                ' Only the upper bound is saturated. A value below Integer.MinValue makes CInt
                ' throw OverflowException.
                Return Integer.MaxValue
            Else
                Return CInt(lngValue)
            End If

        End Function

        Public Shared Function PreIncrement(ByRef intVal As Integer, Optional ByVal intIncBy As Integer = 1) As Integer

            '---------------------------------------------------------------------------------------------------------
            ' In C#, the expression "C[index++]" is equivalent to the Visual Basic expression "C(SwInteger.PreIncrement(index))"
            '---------------------------------------------------------------------------------------------------------

            Dim pre As Integer = intVal
            intVal += intIncBy
            ' Returns the value from before adding intIncBy: with intVal 5 this returns 5 and
            ' leaves intVal at 6.
            Return pre

        End Function

        Public Shared Function PostIncrement(ByRef intVal As Integer, Optional ByVal intIncBy As Integer = 1) As Integer

            '---------------------------------------------------------------------------------------------------------
            ' In C#, the expression "C[++index]" is equivalent to the Visual Basic expression "C(SwInteger.PostIncrement(index))"
            '---------------------------------------------------------------------------------------------------------

            intVal += intIncBy
            ' Returns the value after adding intIncBy: with intVal 5 this returns 6.
            Return intVal

        End Function

#Region " Cast "

        Public Shared Function SafeCast(ByVal value As Object, Optional ByVal intDefault As Integer = 0) As Integer

            '---------------------------------------------------------------------------------------------------------
            ' Returns intDefault if value is not an Integer or cannot be easily converted to an Integer.
            '---------------------------------------------------------------------------------------------------------

            Try
                If (value Is Nothing OrElse IsDBNull(value)) Then
                    Return intDefault
                End If
                ' Any failed conversion, including overflow or non-numeric text, returns
                ' intDefault instead of throwing.
                Return CType(value, Integer)
            Catch ex As Exception
                Return intDefault
            End Try

        End Function

#End Region

        Public Shared Function Divide(ByVal intA As Integer, ByVal intB As Integer) As Integer

            '---------------------------------------------------------------------------------------------------------
            ' Returns 0 on DivideByZeroException, CInt(intA / intB) otherwise
            '---------------------------------------------------------------------------------------------------------

            If intB = 0 Then
                Return 0
            Else
                Try
                    ' This is floating division rounded to even, not truncation: 7 / 2 gives 4 and
                    ' 5 / 2 gives 2. Integer.MinValue / -1 overflows in CInt and returns 0.
                    Return CInt(intA / intB)
                Catch ex As Exception
                    Return 0
                End Try
            End If

        End Function

        Public Shared Function Ceiling(ByVal dblValue As Double) As Integer

            ' Values above Integer.MaxValue saturate. NaN or values below Integer.MinValue make
            ' CInt throw. For example, 2.1 gives 3 and -2.1 gives -2.
            If dblValue > Integer.MaxValue Then
                Return Integer.MaxValue
            Else
                Return CInt(Math.Ceiling(dblValue))
            End If

        End Function

        Public Shared Function FormatInvariantString(ByVal intValue As Integer) As String

            ' Invariant culture always uses "-" for the sign, whatever the thread culture.
            Return intValue.ToString(CultureInfo.InvariantCulture)

        End Function

    End Class

End Namespace
