' Holds one dynamically typed value as a kind tag (mvtType) and a boxed value (mobjValue) that the
' constructors, the Value setter and CastTo keep consistent. ConvertTo is the single conversion
' routine. The Val* readers, CastTo, DoMathOperation and Compare all go through it, so a value
' that fails to convert surfaces as 0/False/empty date in the readers but as an Error value
' elsewhere. Errors travel as ordinary values: every operator hands back an Error operand
' unchanged instead of throwing. ToSqlString renders the stored value for SQL text.
Imports System.Globalization

Namespace Aldenor.Types

    ' Several names stand for each kind, as callers in the parts use them. The lines are placed so that
    ' ToString (Mono's enum name lookup) gives the first name of each kind's group: None, Error,
    ' Boolean, Integer, Double, String, DateTime.
    Public Enum SwVariantType
        ''' <summary>
        ''' Null is declared first among the 0 names, so ToString of kind 0 gives "Null", not
        ''' "None".
        ''' </summary>
        Null = 0
        swTypeError = 1
        swTypeBoolean = 2
        swvt_int = 3
        [Single] = 4
        eVariantString = 5
        DateTime = 6
        Identifier = 7
        [Object] = 8
        NotTranslatable = 9
        SwVariantTypeSet = 10
        Unknown = 0
        None = 0
        Empty = 0
        Any = 0
        swvt_error = 1
        [Error] = 1
        swVariantError = 1
        [Boolean] = 2
        swVariantBoolean = 2
        vtBoolean = 2
        eVariantBool = 2
        [Integer] = 3
        swTypeInteger = 3
        vtInteger = 3
        eVariantInteger = 3
        [Long] = 3
        swVariantDouble = 4
        Number = 4
        [Double] = 4
        t_bstr = 5
        swVariantString = 5
        [String] = 5
        [Date] = 6
    End Enum

    Public Enum SwVariantWarningType
        None = 0
        LookupValueNotFound = 1
        ''' <summary>
        ''' An alias with the same value as LookupValueNotFound, so both names compare equal.
        ''' </summary>
        swVariantWarningBadLookupValue = LookupValueNotFound
    End Enum

    Public Class SwVariantWarningInfo
        Public LookupValueNotFound As String
    End Class

    ''' <summary>
    ''' A value of one of a few kinds (text, whole number, number, true/false, date, error text,
    ''' identifier name, object) with the conversions and operators that expressions use. Errors are
    ''' values of kind Error whose text is the message.
    ''' </summary>
    Public Class SwVariant

        ''' <summary>
        ''' With these defaults, New() yields kind None holding Nothing, which reads as empty text,
        ''' 0, False or the empty date.
        ''' </summary>
        Private mvtType As SwVariantType = SwVariantType.None
        Private mobjValue As Object = Nothing

        ''' <summary>
        ''' Nothing in this class sets these. Clone copies them, but CastTo conversions and
        ''' operators build new values without them.
        ''' </summary>
        Public Property WarningType As SwVariantWarningType = SwVariantWarningType.None
        Public Property WarningInfo As SwVariantWarningInfo

        Public Sub New()
        End Sub

        Public Sub New(objValue As Object)
            Value = objValue
        End Sub

        ''' <summary>
        ''' Trusts the caller's kind and coerces with VB conversions, which throw on text that does
        ''' not convert (CInt("abc")) and round to even (CInt(2.5) = 2). Use CastTo when failure
        ''' should become an Error value.
        ''' </summary>
        Public Sub New(vtType As SwVariantType, objValue As Object)
            mvtType = vtType
            Select Case vtType
                Case SwVariantType.None : mobjValue = Nothing
                ' Nothing becomes empty text here, so these kinds never hold Nothing through this
                ' constructor.
                Case SwVariantType.Error, SwVariantType.Identifier, SwVariantType.String : mobjValue = If(objValue Is Nothing, String.Empty, CStr(objValue))
                Case SwVariantType.Integer : mobjValue = CInt(objValue)
                Case SwVariantType.Double : mobjValue = CDbl(objValue)
                Case SwVariantType.Boolean : mobjValue = CBool(objValue)
                Case SwVariantType.DateTime : mobjValue = CDate(objValue)
                Case Else : mobjValue = objValue
            End Select
        End Sub

        Public ReadOnly Property VariantType As SwVariantType
            Get
                Return mvtType
            End Get
        End Property

        ''' <summary>
        ''' Setting takes the kind from the value: Nothing and DBNull give None, whole numbers give
        ''' Integer (Double when too large for it), other numbers Double, an SwVariantObject gives
        ''' Object, and anything else unknown its text.
        ''' </summary>
        Public Property Value As Object
            Get
                Return mobjValue
            End Get
            Set(value As Object)
                ' Convert.GetTypeCode(Nothing) is TypeCode.Empty, so Nothing lands in the first
                ' case without a null check.
                Select Case Convert.GetTypeCode(value)
                    Case TypeCode.Empty, TypeCode.DBNull
                        mvtType = SwVariantType.None : mobjValue = Nothing
                    Case TypeCode.Boolean
                        mvtType = SwVariantType.Boolean : mobjValue = CBool(value)
                    Case TypeCode.String, TypeCode.Char
                        mvtType = SwVariantType.String : mobjValue = CStr(value)
                    Case TypeCode.DateTime
                        mvtType = SwVariantType.DateTime : mobjValue = CDate(value)
                    Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                        mvtType = SwVariantType.Double : mobjValue = CDbl(value)
                    Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64
                        ' Every integer type fits a Decimal exactly, so the range test works even
                        ' for UInt64. For example, a Long 3000000000 is above Integer.MaxValue and
                        ' is stored as Double 3E+09.
                        Dim decValue As Decimal = Convert.ToDecimal(value)
                        If decValue >= Integer.MinValue AndAlso decValue <= Integer.MaxValue Then
                            mvtType = SwVariantType.Integer : mobjValue = CInt(decValue)
                        Else
                            mvtType = SwVariantType.Double : mobjValue = CDbl(decValue)
                        End If
                    Case Else
                        ' Objects report TypeCode.Object and land here. Another SwVariant's kind
                        ' and value reference are copied rather than wrapped.
                        If TypeOf value Is SwVariant Then
                            mvtType = DirectCast(value, SwVariant).mvtType : mobjValue = DirectCast(value, SwVariant).mobjValue
                        ElseIf TypeOf value Is SwVariantObject Then
                            mvtType = SwVariantType.Object : mobjValue = value
                        Else
                            mvtType = SwVariantType.String : mobjValue = value.ToString
                        End If
                End Select
            End Set
        End Property

        ''' <summary>
        ''' The value as text (an error's message, an identifier's name). Setting it makes the value
        ''' text, but an Error or Identifier keeps its kind.
        ''' </summary>
        Public Property ValString As String
            Get
                Select Case mvtType
                    Case SwVariantType.None : Return String.Empty
                    ' Dates and doubles go through VB's CStr formatting, which follows the current
                    ' culture.
                    Case SwVariantType.DateTime, SwVariantType.Double : Return CStr(mobjValue)
                    Case Else : Return If(mobjValue Is Nothing, String.Empty, mobjValue.ToString)
                End Select
            End Get
            Set(value As String)
                ' Storing Nothing is allowed; the getter then reads it back as empty text.
                mobjValue = value
                If mvtType <> SwVariantType.Error AndAlso mvtType <> SwVariantType.Identifier Then mvtType = SwVariantType.String
            End Set
        End Property

        ' The Val* readers give the kind's empty value when the value does not convert
        Public ReadOnly Property ValInteger As Integer
            Get
                ' ConvertTo rounds to even, so "2.5" reads as 2 and 3.7 as 4. Text such as "abc",
                ' or a number beyond Integer range, reads as 0.
                Dim strError As String = String.Empty
                Dim objValue As Object = ConvertTo(SwVariantType.Integer, strError)
                Return If(strError = String.Empty, CInt(objValue), 0)
            End Get
        End Property

        Public ReadOnly Property ValDouble As Double
            Get
                Dim strError As String = String.Empty
                Dim objValue As Object = ConvertTo(SwVariantType.Double, strError)
                Return If(strError = String.Empty, CDbl(objValue), 0.0)
            End Get
        End Property

        Public ReadOnly Property ValBoolean As Boolean
            Get
                Dim strError As String = String.Empty
                Dim objValue As Object = ConvertTo(SwVariantType.Boolean, strError)
                Return If(strError = String.Empty, CBool(objValue), False)
            End Get
        End Property

        Public ReadOnly Property ValDateTime As DateTime
            Get
                Dim strError As String = String.Empty
                Dim objValue As Object = ConvertTo(SwVariantType.DateTime, strError)
                ' A value that fails to convert gives the same empty date that ConvertTo returns
                ' for None or blank text, so callers cannot tell the two apart here.
                Return If(strError = String.Empty, CDate(objValue), SwDate.EmptyDate)
            End Get
        End Property

        Public ReadOnly Property ValObject As Object
            Get
                Return mobjValue
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return ValString
        End Function

        Public Function Clone() As SwVariant
            ' A shallow copy: an Object kind's SwVariantObject and the WarningInfo instance are
            ' shared with the original.
            Return DirectCast(MemberwiseClone(), SwVariant)
        End Function

        ''' <summary>
        ''' Converts to the given kind; None keeps the kind. A value that does not convert gives an
        ''' Error value and its message in strError (which is emptied first). intSize cuts text to
        ''' that length and intDecimalPlaces rounds a Double, each only when above 0.
        ''' </summary>
        Public Function CastTo(vtType As SwVariantType, Optional ByRef strError As String = "", Optional intSize As Integer = -1, Optional intDecimalPlaces As Integer = -1) As SwVariant
            Dim swvOut As SwVariant
            strError = String.Empty
            ' An Error never converts, even to String. Its message goes to strError and a copy
            ' comes back, so callers that check only strError still see the failure.
            If mvtType = SwVariantType.Error Then
                strError = ValString
                Return Clone()
            End If
            ' When the kind is unchanged, no conversion runs, but the size cut and rounding below
            ' still apply.
            If vtType = SwVariantType.None OrElse vtType = mvtType Then
                swvOut = Clone()
            Else
                Dim objValue As Object = ConvertTo(vtType, strError)
                If strError <> String.Empty Then Return New SwVariant(SwVariantType.Error, strError)
                swvOut = New SwVariant(vtType, objValue)
            End If
            ' For example, "Hello" with intSize 3 becomes "Hel". Only String results are cut, so
            ' an Identifier keeps its full text.
            If intSize > 0 AndAlso swvOut.mvtType = SwVariantType.String AndAlso swvOut.ValString.Length > intSize Then
                swvOut.mobjValue = swvOut.ValString.Substring(0, intSize)
            End If
            If intDecimalPlaces > 0 AndAlso swvOut.mvtType = SwVariantType.Double Then
                ' Math.Round takes at most 15 digits, hence the cap. It rounds to even, so 1.25
                ' with one place gives 1.2.
                swvOut.mobjValue = Math.Round(CDbl(swvOut.mobjValue), Math.Min(intDecimalPlaces, 15))
            End If
            Return swvOut
        End Function

        Private Function ConvertTo(vtType As SwVariantType, ByRef strError As String) As Object
            ' The trimmed text is used only for parsing; the String targets below return the
            ' untrimmed text.
            Dim strText As String = ValString.Trim
            Dim dblValue As Double
            Try
                Select Case vtType
                    Case SwVariantType.String, SwVariantType.Identifier, SwVariantType.Error
                        Return ValString
                    Case SwVariantType.Integer, SwVariantType.Double
                        Dim boolOk As Boolean = True
                        Select Case mvtType
                            ' Integer and Double sources both go through Double, so converting to
                            ' Integer rounds to even there.
                            Case SwVariantType.Integer, SwVariantType.Double : dblValue = CDbl(mobjValue)
                            Case SwVariantType.Boolean : dblValue = If(CBool(mobjValue), 1, 0)
                            Case SwVariantType.None : dblValue = 0
                            ' Blank text counts as 0, and " 12 " parses as 12 after trimming.
                            ' Dates and Objects fall to the Else case and fail.
                            Case SwVariantType.String : boolOk = (strText = String.Empty OrElse ParseDouble(strText, dblValue))
                            Case Else : boolOk = False
                        End Select
                        If boolOk AndAlso vtType = SwVariantType.Double Then Return dblValue
                        ' CInt throws OverflowException outside Integer range, for example "3e9".
                        ' The Catch below turns that into the "Unable to convert" message.
                        If boolOk Then Return CInt(dblValue)
                    Case SwVariantType.Boolean
                        Select Case mvtType
                            Case SwVariantType.Boolean : Return mobjValue
                            Case SwVariantType.Integer, SwVariantType.Double : Return CDbl(mobjValue) <> 0
                            Case SwVariantType.None : Return False
                            Case SwVariantType.String
                                Select Case strText.ToLower
                                    ' Text is compared after trimming and lowering, so " YES " is
                                    ' True. Both 1 and -1 are accepted as true, and any text not
                                    ' listed falls through to the error.
                                    Case "true", "yes", "y", "on", "1", "-1" : Return True
                                    Case "false", "no", "n", "off", "0", "" : Return False
                                End Select
                        End Select
                    ' Only dates, None and text convert. Numbers and Booleans have no case here
                    ' and fail.
                    Case SwVariantType.DateTime
                        Select Case mvtType
                            Case SwVariantType.DateTime : Return mobjValue
                            Case SwVariantType.None : Return SwDate.EmptyDate
                            Case SwVariantType.String
                                If strText = String.Empty Then Return SwDate.EmptyDate
                                Dim dtValue As DateTime
                                ' The current culture is tried before the invariant one, so an
                                ' ambiguous text such as 03/04 takes the local day/month order.
                                If DateTime.TryParse(strText, CultureInfo.CurrentCulture, DateTimeStyles.None, dtValue) OrElse
                                   DateTime.TryParse(strText, CultureInfo.InvariantCulture, DateTimeStyles.None, dtValue) Then Return dtValue
                        End Select
                    Case SwVariantType.Object
                        If mvtType = SwVariantType.Object Then Return mobjValue
                    ' Targets with no case of their own (for example NotTranslatable) get the
                    ' value back unchanged. CastTo handles a None target before this is reached.
                    Case Else
                        Return mobjValue
                End Select
            Catch ex As OverflowException
            End Try
            ' Every branch that did not Return ends here, as does an overflow. String targets
            ' never do, so "an object" is what the other unmatched kinds show.
            strError = "Unable to convert '" & ValString & "' to " & KindName(vtType)
            Return Nothing
        End Function

        Private Shared Function ParseDouble(strText As String, ByRef dblValue As Double) As Boolean
            ' NumberStyles.Any also allows currency symbols, group separators, parentheses and
            ' exponents. Under a culture whose decimal mark is a comma, "1,5" parses as 1.5;
            ' invariant parsing would treat the comma as a group separator and give 15.
            Return Double.TryParse(strText, NumberStyles.Any, CultureInfo.CurrentCulture, dblValue) OrElse
                   Double.TryParse(strText, NumberStyles.Any, CultureInfo.InvariantCulture, dblValue)
        End Function

        Private Shared Function KindName(vtType As SwVariantType) As String
            Select Case vtType
                Case SwVariantType.Integer : Return "an integer"
                Case SwVariantType.Double : Return "a number"
                Case SwVariantType.Boolean : Return "a true/false value"
                Case SwVariantType.DateTime : Return "a date"
                Case Else : Return "an object"
            End Select
        End Function

        ''' <summary>
        ''' Applies + - * / \ ^ &amp; AND OR XOR NOT; swvOther is Nothing for unary minus and NOT.
        ''' Text + text joins; a date plus or minus a number moves it by days and date minus date
        ''' gives days; otherwise both sides are numbers, and + - * \ of whole numbers stay Integer
        ''' while / and ^ give Double. AND/OR/XOR/NOT work bitwise on two Integers and as logic
        ''' otherwise. An Error operand is passed on.
        ''' </summary>
        Public Function DoMathOperation(strOperator As String, swvOther As SwVariant) As SwVariant
            Dim strError As String = String.Empty
            Dim swvA As SwVariant
            Dim swvB As SwVariant = Nothing
            ' The left operand's error is checked first, so when both sides are errors the left
            ' message wins.
            If mvtType = SwVariantType.Error Then Return Clone()
            If swvOther IsNot Nothing AndAlso swvOther.mvtType = SwVariantType.Error Then Return swvOther.Clone()
            ' Upper-casing lets callers write "and", "Or" and so on.
            strOperator = strOperator.ToUpper

            ' Joins the texts of any kinds. A missing right side adds nothing, and the Value
            ' setter makes the result String.
            If strOperator = "&" Then Return New SwVariant(ValString & If(swvOther Is Nothing, String.Empty, swvOther.ValString))

            If strOperator = "NOT" OrElse strOperator = "AND" OrElse strOperator = "OR" OrElse strOperator = "XOR" Then
                If swvOther Is Nothing AndAlso strOperator <> "NOT" Then GoTo MissingOperand
                ' Bitwise only when every operand is Integer: Not 5 gives -6 and 6 And 3 gives 2.
                ' Mixing in any other kind, such as Integer 5 And True, goes to the logical path
                ' below.
                If mvtType = SwVariantType.Integer AndAlso (swvOther Is Nothing OrElse swvOther.mvtType = SwVariantType.Integer) Then
                    Dim intA As Integer = CInt(mobjValue)
                    Select Case strOperator
                        Case "NOT" : Return New SwVariant(Not intA)
                        Case "AND" : Return New SwVariant(intA And swvOther.ValInteger)
                        Case "OR" : Return New SwVariant(intA Or swvOther.ValInteger)
                        Case Else : Return New SwVariant(intA Xor swvOther.ValInteger)
                    End Select
                End If
                ' Each side must convert to Boolean, so "yes" Or 0 gives True, while "abc" And
                ' True gives an Error.
                swvA = CastTo(SwVariantType.Boolean)
                If swvA.mvtType = SwVariantType.Error Then Return swvA
                If strOperator = "NOT" Then Return New SwVariant(Not swvA.ValBoolean)
                swvB = swvOther.CastTo(SwVariantType.Boolean)
                If swvB.mvtType = SwVariantType.Error Then Return swvB
                Select Case strOperator
                    Case "AND" : Return New SwVariant(swvA.ValBoolean And swvB.ValBoolean)
                    Case "OR" : Return New SwVariant(swvA.ValBoolean Or swvB.ValBoolean)
                    Case Else : Return New SwVariant(swvA.ValBoolean Xor swvB.ValBoolean)
                End Select
            End If

            If swvOther Is Nothing Then
                If strOperator <> "-" Then GoTo MissingOperand
                ' Unary minus
                If mvtType = SwVariantType.Integer Then Return New SwVariant(-CLng(mobjValue))
                swvA = CastTo(SwVariantType.Double)
                If swvA.mvtType = SwVariantType.Error Then Return swvA
                Return New SwVariant(-swvA.ValDouble)
            End If

            ' None counts as text here. Nothing + "a" joins to "a", but Nothing + Nothing has no
            ' String side and falls through to arithmetic, giving Integer 0.
            Dim boolTextA As Boolean = (mvtType = SwVariantType.String OrElse mvtType = SwVariantType.None)
            Dim boolTextB As Boolean = (swvOther.mvtType = SwVariantType.String OrElse swvOther.mvtType = SwVariantType.None)
            ' Two texts are joined, not added: "1" + "2" gives "12". Text plus a number is added
            ' numerically: "1" + 2 gives 3.
            If strOperator = "+" AndAlso boolTextA AndAlso boolTextB AndAlso (mvtType = SwVariantType.String OrElse swvOther.mvtType = SwVariantType.String) Then
                Return New SwVariant(ValString & swvOther.ValString)
            End If

            If mvtType = SwVariantType.DateTime OrElse swvOther.mvtType = SwVariantType.DateTime Then
                If strOperator = "-" AndAlso mvtType = SwVariantType.DateTime AndAlso swvOther.mvtType = SwVariantType.DateTime Then
                    ' TotalDays keeps fractions, so dates twelve hours apart give 0.5.
                    Return New SwVariant((CDate(mobjValue) - CDate(swvOther.mobjValue)).TotalDays)
                End If
                If (strOperator = "+" OrElse strOperator = "-") AndAlso mvtType = SwVariantType.DateTime Then
                    swvB = swvOther.CastTo(SwVariantType.Double)
                    If swvB.mvtType = SwVariantType.Error Then Return swvB
                    ' AddDays takes fractions: a date + 1.5 moves it on one day and twelve hours.
                    ' The right side may be text that parses as a number.
                    Return New SwVariant(CDate(mobjValue).AddDays(If(strOperator = "+", 1, -1) * swvB.ValDouble))
                End If
                ' Swapping the operands makes number + date work like date + number. A left side
                ' that does not convert to a number gives an Error from the swapped call.
                If strOperator = "+" Then Return swvOther.DoMathOperation("+", Me)
                ' Reached for number - date and for * / \ ^ with any date operand.
                Return New SwVariant(SwVariantType.Error, "Operator '" & strOperator & "' cannot be applied to a date")
            End If

            swvA = CastTo(SwVariantType.Double)
            If swvA.mvtType = SwVariantType.Error Then Return swvA
            swvB = swvOther.CastTo(SwVariantType.Double)
            If swvB.mvtType = SwVariantType.Error Then Return swvB
            Dim dblA As Double = swvA.ValDouble
            Dim dblB As Double = swvB.ValDouble
            Dim dblResult As Double
            Try
                Select Case strOperator
                    Case "+" : dblResult = dblA + dblB
                    Case "-" : dblResult = dblA - dblB
                    Case "*" : dblResult = dblA * dblB
                    Case "/"
                        ' Checked explicitly because Double division by zero would give Infinity
                        ' or NaN rather than throw.
                        If dblB = 0 Then Return New SwVariant(SwVariantType.Error, "Division by zero")
                        Return New SwVariant(dblA / dblB)
                    Case "\"
                        ' Both sides are rounded to Long first, so 5 \ 0.4 is a division by zero
                        ' (CLng(0.4) = 0) and 7.5 \ 2 gives 4 (CLng(7.5) = 8).
                        If CLng(dblB) = 0 Then Return New SwVariant(SwVariantType.Error, "Division by zero")
                        Return New SwVariant(CLng(dblA) \ CLng(dblB))
                    Case "^" : Return New SwVariant(Math.Pow(dblA, dblB))
                    Case Else : Return New SwVariant(SwVariantType.Error, "Unknown operator '" & strOperator & "'")
                End Select
            Catch ex As OverflowException
                Return New SwVariant(SwVariantType.Error, "Overflow in operator '" & strOperator & "'")
            End Try
            ' Stays whole only if neither side was Double: Integer 7 - "2" gives Integer 5, but
            ' Double 2.0 + 3 gives Double 5. Integer.MaxValue + 1 leaves Integer range and comes
            ' back as Double.
            If mvtType <> SwVariantType.Double AndAlso swvOther.mvtType <> SwVariantType.Double AndAlso dblResult = Math.Truncate(dblResult) AndAlso
               dblResult >= Integer.MinValue AndAlso dblResult <= Integer.MaxValue Then
                Return New SwVariant(CInt(dblResult))
            End If
            Return New SwVariant(dblResult)

' Reached only through GoTo, since every path above returns first.
MissingOperand:
            Return New SwVariant(SwVariantType.Error, "Missing operand for operator '" & strOperator & "'")
        End Function

        ''' <summary>
        ''' Compares with = &lt;&gt; &lt; &gt; &lt;= &gt;= or LIKE (VB pattern) and gives a Boolean.
        ''' Both sides are brought to one kind: a date on either side makes both dates, then a
        ''' true/false value, then a number; otherwise they compare as text (ordinal). A side that
        ''' does not convert gives an Error value, and an Error operand is passed on.
        ''' </summary>
        Public Function Compare(strOperator As String, swvOther As SwVariant, Optional boolCaseInsensitive As Boolean = False) As SwVariant
            ' As in DoMathOperation, a left Error wins and is returned before the right side is
            ' checked.
            If mvtType = SwVariantType.Error Then Return Clone()
            If swvOther Is Nothing Then Return New SwVariant(SwVariantType.Error, "Missing operand for operator '" & strOperator & "'")
            If swvOther.mvtType = SwVariantType.Error Then Return swvOther.Clone()
            strOperator = strOperator.ToUpper

            If strOperator = "LIKE" Then
                ' VB's Like follows the file's Option Compare setting. Lower-casing both sides
                ' makes the match case-insensitive either way.
                If boolCaseInsensitive Then Return New SwVariant(ValString.ToLower Like swvOther.ValString.ToLower)
                Return New SwVariant(ValString Like swvOther.ValString)
            End If

            ' Priority is date, then Boolean, then number. The other side must convert to the
            ' chosen kind: "abc" = 5 picks Double, "abc" fails, and the result is the "Unable to
            ' compare" error.
            Dim vtCommon As SwVariantType = SwVariantType.String
            If mvtType = SwVariantType.DateTime OrElse swvOther.mvtType = SwVariantType.DateTime Then
                vtCommon = SwVariantType.DateTime
            ElseIf mvtType = SwVariantType.Boolean OrElse swvOther.mvtType = SwVariantType.Boolean Then
                ' A Boolean side forces logic comparison, so 1 = "yes" is True.
                vtCommon = SwVariantType.Boolean
            ElseIf mvtType = SwVariantType.Integer OrElse mvtType = SwVariantType.Double OrElse swvOther.mvtType = SwVariantType.Integer OrElse swvOther.mvtType = SwVariantType.Double Then
                ' Integer and Double meet as Double, so 2 = 2.0 is True. "10" < "9" stays text and
                ' is True ordinally.
                vtCommon = SwVariantType.Double
            End If

            ' Two None values compare as empty text and are equal.
            Dim swvA As SwVariant = CastTo(vtCommon)
            Dim swvB As SwVariant = swvOther.CastTo(vtCommon)
            If swvA.mvtType = SwVariantType.Error OrElse swvB.mvtType = SwVariantType.Error Then
                Return New SwVariant(SwVariantType.Error, "Unable to compare '" & ValString & "' with '" & swvOther.ValString & "'")
            End If

            Dim intResult As Integer
            If vtCommon = SwVariantType.String Then
                intResult = String.Compare(swvA.ValString, swvB.ValString, If(boolCaseInsensitive, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal))
            Else
                ' All remaining kinds hold boxed Double, Boolean or DateTime, which implement
                ' IComparable; False sorts before True.
                intResult = DirectCast(swvA.mobjValue, IComparable).CompareTo(swvB.mobjValue)
            End If

            Select Case strOperator
                Case "=" : Return New SwVariant(intResult = 0)
                Case "<>" : Return New SwVariant(intResult <> 0)
                Case "<" : Return New SwVariant(intResult < 0)
                Case ">" : Return New SwVariant(intResult > 0)
                Case "<=" : Return New SwVariant(intResult <= 0)
                Case ">=" : Return New SwVariant(intResult >= 0)
            End Select
            Return New SwVariant(SwVariantType.Error, "Unknown comparison operator '" & strOperator & "'")
        End Function

        ''' <summary>
        ''' The value as an SQL literal: quoted text, invariant numbers, 1/0, #yyyy-MM-dd HH:mm:ss#
        ''' dates, and NULL for None, an empty date or an error.
        ''' </summary>
        Public Function ToSqlString() As String
            Select Case mvtType
                ' Quotes are doubled, so it's becomes 'it''s'.
                Case SwVariantType.String, SwVariantType.Identifier : Return "'" & ValString.Replace("'", "''") & "'"
                Case SwVariantType.Integer : Return CInt(mobjValue).ToString(CultureInfo.InvariantCulture)
                ' "R" gives the shortest round-tripping form, and the invariant culture always
                ' writes "." as the decimal mark.
                Case SwVariantType.Double : Return CDbl(mobjValue).ToString("R", CultureInfo.InvariantCulture)
                Case SwVariantType.Boolean : Return If(CBool(mobjValue), "1", "0")
                Case SwVariantType.DateTime
                    If SwDate.IsEmptyDate(CDate(mobjValue)) Then Return "NULL"
                    Return "#" & CDate(mobjValue).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "#"
                ' None, Error and Object, along with any other kind, all become NULL.
                Case Else : Return "NULL"
            End Select
        End Function

    End Class

End Namespace
