' Adds typing filters and leave-time checks to a WinForms TextBox. A constructor maps a validation
' kind, given as an enum value or as a string such as "ValidateIntegerRange:1:100", to boolean
' flags, bounds and a length limit, then hooks Validating, KeyPress and GotFocus. KeyPress throws
' away disallowed characters one at a time. Validating checks the whole trimmed text when focus
' leaves and can cancel the move. GotFocus stores the text so that Esc can restore it, and Dispose
' unhooks all three handlers.
Imports Aldenor

Namespace Aldenor.Windows.Forms
Public Class SwTextboxWrapper

    ''' <summary>
    ''' Initialize's Select Case matches the numeric values of these members, which are 0 to 8 in
    ''' order. The alias names share those values, so the string constructor's Enum.Parse accepts
    ''' them as well.
    ''' </summary>
    Public Enum SwTextboxValidationType
        None
        ValidateInteger
        ValidateReal
        ValidatePositiveInteger
        ValidatePositiveReal
        ValidateIntegerRange
        ValidateIdentifierCharsOnly
        ValidateIntegerWithBlanks
        ValidateRealWithBlanks
        ' Other names callers give the same kinds.
        FreeForm = None : [Integer] = ValidateInteger : IntegerValue = ValidateInteger : aswvtNumberOnly = ValidateInteger : Currency = ValidateReal
    End Enum
#Region "Delegates/events"

    Public Event Validated(sender As Object, e As EventArgs)

#End Region

#Region "Member variables"
    Private mvarTextBox As TextBox
    Private mvarValidateRange As Boolean
    Private mvarValidateInteger As Boolean
    Private mvarValidateNumeric As Boolean
    Private mvarValidateReal As Boolean
    Private mvarValidatePositive As Boolean
    Private mvarValidateIdentifierCharsOnly As Boolean
    Private mvarValidateMaxLength As Boolean
    ''' <summary>
    ''' These defaults cover the whole Double range, so a range check passes any parsable number
    ''' until the bounds are narrowed.
    ''' </summary>
    Private mvarMinimumValue As Double = Double.MinValue
    Private mvarMaximumValue As Double = Double.MaxValue
    ''' <summary>
    ''' -1 is the sentinel meaning no length limit, and Initialize and the string constructor test
    ''' for it.
    ''' </summary>
    Private mvarMaxLength As Integer = -1
    Private mvarRangeErrorMessage As String
    Private mvarRangeErrorTitle As String
    ''' <summary>
    ''' Set on GotFocus and written back to the box when Esc is pressed.
    ''' </summary>
    Private mvarOriginalText As String
#End Region

#Region "Properties"
    ''' <summary>
    ''' When true and numeric checking is on, blank text stays blank and skips the range check. When
    ''' false, blank text is replaced by "0" at Validating.
    ''' </summary>
    Public Property AllowBlanks As Boolean
    Public Overridable Property TextBox() As TextBox
        Get
            TextBox = mvarTextBox
        End Get
        Set(ByVal value As TextBox)
            mvarTextBox = value
        End Set
    End Property

    ''' <summary>
    ''' Makes Validating test the parsed value against MinimumValue and MaximumValue. KeyPress also
    ''' uses it to reject digits that would exceed the maximum, and to reject a minus sign when the
    ''' minimum is not negative.
    ''' </summary>
    Public Overridable Property ValidateRange() As Boolean
        Get
            ValidateRange = mvarValidateRange
        End Get
        Set(ByVal value As Boolean)
            mvarValidateRange = value
        End Set
    End Property

    Public Overridable Property ValidateInteger() As Boolean
        Get
            ValidateInteger = mvarValidateInteger
        End Get
        Set(ByVal value As Boolean)
            mvarValidateInteger = value
        End Set
    End Property

    ''' <summary>
    ''' Master switch for numeric filtering: when it is false, KeyPress accepts any character and
    ''' Validating does nothing.
    ''' </summary>
    Public Overridable Property ValidateNumeric() As Boolean
        Get
            ValidateNumeric = mvarValidateNumeric
        End Get
        Set(ByVal value As Boolean)
            mvarValidateNumeric = value
        End Set
    End Property

    Public Overridable Property ValidateReal() As Boolean
        Get
            ValidateReal = mvarValidateReal
        End Get
        Set(ByVal value As Boolean)
            mvarValidateReal = value
        End Set
    End Property

    Public Overridable Property ValidateIdentifierCharsOnly() As Boolean
        Get
            Return mvarValidateIdentifierCharsOnly
        End Get
        Set(ByVal value As Boolean)
            mvarValidateIdentifierCharsOnly = value
        End Set
    End Property

    Public Overridable Property ValidatePositive() As Boolean
        Get
            ValidatePositive = mvarValidatePositive
        End Get
        Set(ByVal value As Boolean)
            mvarValidatePositive = value
        End Set
    End Property

    Public Overridable Property ValidateMaxLength() As Boolean
        Get
            ValidateMaxLength = mvarValidateMaxLength
        End Get
        Set(ByVal value As Boolean)
            mvarValidateMaxLength = value
        End Set
    End Property

    Public Overridable Property MaxLength() As Integer
        Get
            MaxLength = mvarMaxLength
        End Get
        Set(ByVal value As Integer)
            mvarMaxLength = value
        End Set
    End Property

    Public Overridable Property OriginalText() As String
        Get
            OriginalText = mvarOriginalText
        End Get
        Set(ByVal value As String)
            mvarOriginalText = value
        End Set
    End Property

    Public Overridable Property MinimumValue() As Double
        Get
            MinimumValue = mvarMinimumValue
        End Get
        Set(ByVal value As Double)
            mvarMinimumValue = value
        End Set
    End Property

    Public Overridable Property MaximumValue() As Double
        Get
            MaximumValue = mvarMaximumValue
        End Get
        Set(ByVal value As Double)
            mvarMaximumValue = value
        End Set
    End Property
    ''' <summary>
    ''' VB's &lt;&gt; treats Nothing as equal to String.Empty, so an unset message also falls back
    ''' to the built text. For bounds 1 and 10 that text reads "Please enter a value between 1 and
    ''' 10".
    ''' </summary>
    Public Overridable Property RangeErrorMessage() As String
        Get
            If mvarRangeErrorMessage <> String.Empty Then
                RangeErrorMessage = mvarRangeErrorMessage
            Else
                RangeErrorMessage = "Please enter a value between " & MinimumValue.ToString & " and " & MaximumValue.ToString
            End If
        End Get
        Set(ByVal value As String)
            mvarRangeErrorMessage = value
        End Set
    End Property

    Public Overridable Property RangeErrorTitle() As String
        Get
            RangeErrorTitle = mvarRangeErrorTitle
        End Get
        Set(ByVal value As String)
            mvarRangeErrorTitle = value
        End Set
    End Property

    ''' <summary>
    ''' KeyPress compares the typed Char with this string, so only a single-character separator can
    ''' ever match.
    ''' </summary>
    Public ReadOnly Property DecimalSeperator As String
        Get
            Return Globalization.SwCulture.DecimalSeparator
        End Get
    End Property

#End Region

    ''' <summary>
    ''' TextBox must be assigned first because the length branch writes TextBox.MaxLength. None, and
    ''' any value outside 1 to 8, leave every flag off, so only Esc restoring applies.
    ''' </summary>
    Private Sub Initialize(ByVal txtBox As TextBox, ByVal intValidationType As SwTextboxValidationType, Optional ByVal intMaxLength As Integer = -1)
        TextBox = txtBox

        ' Any value other than the -1 sentinel sets both the wrapper's limit and the text box's
        ' own MaxLength.
        If intMaxLength <> -1 Then
            MaxLength = intMaxLength
            ValidateMaxLength = True
            TextBox.MaxLength = intMaxLength
        End If

        Select Case intValidationType
            Case 1 ' integer
                ValidateNumeric = True
                ValidateInteger = True
            Case 2 ' real number
                ValidateNumeric = True
                ValidateReal = True
            Case 3 ' positive integer
                ValidateNumeric = True
                ValidateInteger = True
                ValidatePositive = True
                ValidateRange = True
                ' A minimum of 1 makes an emptied box, which Validating turns into "0", fail the
                ' range check. It also makes KeyPress reject a minus sign, because MinimumValue >=
                ' 0.
                MinimumValue = 1
                RangeErrorMessage = "Please enter a positive value"
            Case 4 ' positive real number
                ValidateNumeric = True
                ValidateReal = True
                ValidatePositive = True
                ValidateRange = True
                ' The minimum is the smallest positive double, so zero fails the range check at
                ' Validating while a real value such as 0.5 passes.
                MinimumValue = Double.Epsilon
                RangeErrorMessage = "Please enter a positive value"
            ' Here the bounds keep their full-range defaults, and the four-argument Initialize
            ' overload narrows them afterwards.
            Case 5 ' integer within a range
                ValidateNumeric = True
                ValidateInteger = True
                ValidateRange = True
            Case 6 ' identifier chars 
                ValidateIdentifierCharsOnly = True
            Case 7
                ValidateNumeric = True
                ValidateInteger = True
                AllowBlanks = True
            Case 8 ' real number with blanks
                ValidateNumeric = True
                ValidateReal = True
                AllowBlanks = True
        End Select


        ' Hooked only after all flags are set. The text box's event lists now reference this
        ' instance, which keeps it alive until Dispose removes them.
        AddHandler txtBox.Validating, AddressOf TextBox_Validating
        AddHandler txtBox.KeyPress, AddressOf TextBox_KeyPress
        AddHandler txtBox.GotFocus, AddressOf TextBox_GotFocus
    End Sub

    ''' <summary>
    ''' Delegates with no length limit, then forces ValidateRange on for every kind. Its bounds
    ''' overwrite any set by the kind, such as the minimum of 1 for ValidatePositiveInteger, while a
    ''' message set by the kind is kept.
    ''' </summary>
    Private Sub Initialize(ByVal txtBox As TextBox, ByVal intValidationType As SwTextboxValidationType, ByVal dblMinValue As Double, ByVal dblMaxValue As Double)
        Initialize(txtBox, intValidationType)
        ValidateRange = True
        MinimumValue = dblMinValue
        MaximumValue = dblMaxValue
    End Sub

    Sub New(ByVal txtBox As TextBox, ByVal intValidationType As SwTextboxValidationType, Optional ByVal intMaxLength As Integer = -1)
        Initialize(txtBox, intValidationType, intMaxLength)
    End Sub
    Sub New(ByVal txtBox As TextBox, ByVal intValidationType As SwTextboxValidationType, ByVal dblMinValue As Double, ByVal dblMaxValue As Double)
        Initialize(txtBox, intValidationType, dblMinValue, dblMaxValue)
    End Sub
    ''' <summary>
    ''' The string is a kind name, optionally followed by a lower and an upper bound, split on
    ''' comma, colon or space. For example, "ValidateIntegerRange:1:100" gives the elements
    ''' "ValidateIntegerRange", "1" and "100".
    ''' </summary>
    Sub New(ByVal txtBox As TextBox, ByVal strValidationString As String, Optional ByVal intMaxLength As Integer = -1)
        If strValidationString = String.Empty Then
            Initialize(txtBox, SwTextboxValidationType.None, intMaxLength)
        Else
            ' Each separator character splits on its own, so ", " yields an empty element and
            ' shifts the bounds one position to the right.
            Dim FormatArray() As String = strValidationString.Split({","c, ":"c, " "c})
            Dim intType As SwTextboxValidationType
            Try
                ' An unknown name throws and falls back to None after the message box. A numeric
                ' string such as "3" also parses, and an undefined number passes through to
                ' Initialize, which sets no flags for it.
                intType = CInt([Enum].Parse(GetType(SwTextboxValidationType), FormatArray(0)))
            Catch ex As Exception
                MessageBox.Show("Invalid ValidationString in SwTextBoxWrapper constructor: '" & strValidationString & "'" _
                             , "Invalid Validation Type", MessageBoxButtons.OK, MessageBoxIcon.Error)
                intType = SwTextboxValidationType.None
            End Try

            If intType = SwTextboxValidationType.ValidateIntegerRange Then
                Dim lower As Double = Double.MinValue
                Dim upper As Double = Double.MaxValue
                ' A missing bound keeps the Double.MinValue or Double.MaxValue default.
                If FormatArray.Length > 1 Then lower = Types.SwDouble.Parse(FormatArray(1), 0, False)
                If FormatArray.Length > 2 Then upper = Types.SwDouble.Parse(FormatArray(2), 0, False)
                Initialize(txtBox, intType, lower, upper)
                ' Applied here because the four-argument Initialize takes no length.
                If intMaxLength <> -1 Then
                    MaxLength = intMaxLength
                    ValidateMaxLength = True
                    TextBox.MaxLength = intMaxLength
                End If
            Else
                ' intMaxLength is passed on here as in the empty-string branch above.
                Initialize(txtBox, intType, intMaxLength)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Call it at most once: a second call would run RemoveHandler on the field that the first call
    ''' cleared.
    ''' </summary>
    Public Sub Dispose()
        RemoveHandler mvarTextBox.Validating, AddressOf TextBox_Validating
        RemoveHandler mvarTextBox.KeyPress, AddressOf TextBox_KeyPress
        RemoveHandler mvarTextBox.GotFocus, AddressOf TextBox_GotFocus
        mvarTextBox = Nothing
    End Sub

    Private Sub TextBox_TextChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Records the text as it was when focus arrived, so that Esc can undo all typing done since.
    ''' </summary>
    Private Sub TextBox_GotFocus(sender As Object, e As EventArgs)
        OriginalText = TextBox.Text
    End Sub

    ''' <summary>
    ''' Text pasted into the box does not pass through KeyPress, so this is the only check on it,
    ''' and it checks only when ValidateRange is set. Setting e.Cancel keeps focus in the box.
    ''' </summary>
    Private Sub TextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Dim txt As String = TextBox.Text.Trim

        If ValidateNumeric Then
            ' The trimmed copy is used only to test for blank. The range parse below reads
            ' TextBox.Text, which is "0" after this replacement.
            If txt = "" AndAlso Not AllowBlanks Then
                TextBox.Text = "0"
            End If
            If ValidateRange AndAlso Not (txt = "" AndAlso AllowBlanks) Then
                ' if blank or non-numeric, cause validation error
                Dim Value As Double
                ' The Double.MinValue passed here is the value that the next line treats as a
                ' failed parse.
                Value = Types.SwDouble.Parse(TextBox.Text, Double.MinValue, False)
                If Value = Double.MinValue Then
                    MessageBox.Show(RangeErrorMessage, "Invalid Entry", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    e.Cancel = True
                ElseIf (Value < MinimumValue OrElse Value > MaximumValue) Then
                    MessageBox.Show(RangeErrorMessage, "Invalid Entry", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nothing selected means the character is taken as inserted at the caret
    ''' position. Empty text takes the first branch, because both lengths are 0.
    ''' </summary>
    Private Function GetProposedText(ByVal chKeyChar As Char) As String
        ' When the whole text is selected, the typed character replaces all of it.
        If TextBox.SelectionLength = TextBox.Text.Length Then
            Return chKeyChar.ToString
        ElseIf TextBox.SelectionLength = 0 Then
            ' For example, text "12" with the caret at index 1 and the key '5' gives "152".
            Return TextBox.Text.Insert(TextBox.SelectionStart, chKeyChar.ToString)
        Else
            Dim strProposed As String = TextBox.Text
            strProposed = Types.SwString.StrReplaceSubstr(strProposed, TextBox.SelectionStart + 1, TextBox.SelectionLength, chKeyChar.ToString)
            Return strProposed
        End If
    End Function


    ''' <summary>
    ''' Esc restores the stored text, while Backspace and Delete always pass. Identifier mode allows
    ''' only identifier characters. Numeric mode allows only digits, a leading minus and at most one
    ''' decimal separator. Every rejection jumps to KeyPressError.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        '27 is Esc, 8 is BkSpace ,127 is Del key
        If e.KeyChar = ChrW(27) Then
            ' The Esc character is then marked handled so that it is not inserted.
            TextBox.Text = OriginalText
            GoTo KeyPressError
        ElseIf e.KeyChar = ChrW(8) Or e.KeyChar = ChrW(127) Then

        Else
            ' Exits before the numeric branch, so identifier mode and numeric mode never combine.
            If ValidateIdentifierCharsOnly Then
                If Types.SwString.StrCharIsIdentifierChar(e.KeyChar) Then

                Else
                    GoTo KeyPressError
                End If
                Exit Sub
            End If
            ' This is also true for an empty box, since both lengths are then 0.
            Dim boolTextSelected As Boolean = (TextBox.SelectionLength = TextBox.Text.Length)
            If ValidateNumeric Then
                ' With ValidateRange set, a minimum of -10 allows the minus sign, and a minimum of
                ' 0 rejects it.
                If e.KeyChar = ChrW(45) Then ' '-'
                    ' allow a minus sign only in the first position
                    If TextBox.Text.Length = 0 OrElse boolTextSelected Then
                        If ValidateRange Then
                            If MinimumValue >= 0 Then
                                GoTo KeyPressError
                            Else

                            End If
                        Else

                        End If
                    Else
                        GoTo KeyPressError
                    End If
                ElseIf e.KeyChar = DecimalSeperator Then
                    ' Only real-number kinds accept the separator, and only while the text has
                    ' none or is entirely selected for replacement.
                    If ValidateReal Then
                        If InStr(TextBox.Text, DecimalSeperator) = 0 OrElse boolTextSelected Then

                        Else
                            GoTo KeyPressError
                        End If
                    Else
                        GoTo KeyPressError
                    End If
                ElseIf Char.IsDigit(e.KeyChar) Then
                    ' check if proposed text in bounds
                    If ValidateRange Then
                        ' Only the maximum is tested, because a partly typed number may sit below
                        ' the minimum and still grow into range, so the minimum is left to
                        ' Validating.
                        Dim strProposedText As String = GetProposedText(e.KeyChar)
                        Dim dblProposed As Double = Types.SwDouble.Parse(strProposedText, 0, False)
                        ' With a maximum of 100 and text "10" with the caret at the end, '0' gives
                        ' 100 and is kept, while '5' gives 105 and is rejected.
                        If dblProposed > MaximumValue Then
                            ' not in bounds 
                            GoTo KeyPressError
                        End If
                    End If
                Else
                    ' Letters, spaces and control characters other than Esc, Backspace and Delete
                    ' end up here.
                    GoTo KeyPressError
                End If

            End If
        End If
        Exit Sub
' Setting Handled stops the TextBox from inserting the character.
KeyPressError:
        e.Handled = True
    End Sub

End Class
End Namespace
