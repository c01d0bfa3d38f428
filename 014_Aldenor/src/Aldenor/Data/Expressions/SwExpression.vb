' Turns formula text into a tree of SwExpressionNode objects, evaluates it against symbols and
' lookup tables supplied through SwExpressionEvaluateParameters, and rewrites identifiers inside
' the original text. The public Parse normalises the text, the lexer turns it into a token stack,
' and a recursive private Parse consumes tokens by operator priority. It calls ParseParameterList
' for argument lists and hands any token it does not own back to its caller by pushing it onto the
' shared stack. Evaluate adds a '&&' rewrite in front of parsing and leaves the computation itself
' to the node tree. The identifier helpers parse, collect identifier nodes into an
' SwExpressionNodeList, sort them by descending token position and splice new text into the
' original string, shifting each position by GetParseOffset because token positions are measured
' on the trimmed, '='-stripped text.
Imports Aldenor.Types

Namespace Aldenor.Data.Expressions

    ''' <summary>
    ''' A node list read through a 1-based indexer: Item(1) is the first element and Item(Count) the
    ''' last, while 0, negatives or anything past Count return Nothing instead of throwing. With
    ''' three nodes, Item(3) returns the element in 0-based slot 2 and Item(4) returns Nothing. Add
    ''' and enumeration are inherited unchanged.
    ''' </summary>
    Public Class SwExpressionNodeListOneBased
        Inherits List(Of SwExpressionNode)

        Default Public ReadOnly Property Item(intIndex As Integer) As SwExpressionNode
            Get
                If intIndex <= 0 Or intIndex > Me.Count Then Return Nothing
                Return MyBase.Item(intIndex - 1)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Plain 0-based node list used to gather identifier nodes, with a copy constructor from the
    ''' 1-based list and a sort by falling source position.
    ''' </summary>
    Public Class SwExpressionNodeList
        Inherits List(Of SwExpressionNode)

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Copies in enumeration order, so 1-based element k lands at 0-based index k-1; the same
        ''' node objects are added, not new ones.
        ''' </summary>
        Public Sub New(collNodes As SwExpressionNodeListOneBased)
            MyBase.New()
            For Each nodeItem In collNodes
                Add(nodeItem)
            Next
        End Sub

        ''' <summary>
        ''' Puts nodes that carry a lexer token before nodes that do not, and among tokened nodes
        ''' puts the greater CharPosition first; two tokenless nodes compare equal.
        ''' </summary>
        Public Class ReverseTokenPositionComparer
            Implements IComparer(Of SwExpressionNode)

            Function Compare(x As SwExpressionNode, y As SwExpressionNode) As Integer Implements IComparer(Of SwExpressionNode).Compare
                If x.LexToken Is Nothing AndAlso y.LexToken Is Nothing Then
                    Return 0
                ElseIf x.LexToken Is Nothing Then
                    Return 1
                ElseIf y.LexToken Is Nothing Then
                    Return -1
                Else
                    ' Negating CompareGood's result flips its order; the rewriting helpers depend
                    ' on the list running from the last token in the text to the first.
                    Return -SwInteger.CompareGood(x.LexToken.CharPosition, y.LexToken.CharPosition)
                End If
            End Function
        End Class

        ''' <summary>
        ''' List.Sort is not stable, so nodes with equal positions or no token may come out in any
        ''' relative order.
        ''' </summary>
        Sub SortByReverseTokenPosition()
            Sort(New ReverseTokenPositionComparer())
        End Sub

    End Class

    ''' <summary>
    ''' Stack of pending nodes with an optional size cap; the parser sets the cap to 1, making the
    ''' stack a single slot for the operand built so far.
    ''' </summary>
    Public Class SwExpressionNodeStack
        Inherits SwStack(Of SwExpressionNode)

        ''' <summary>
        ''' Zero or below, including the default -1, disables the cap; with MaxSize = 1 the first
        ''' Push succeeds and a second Push throws while the first item is still there.
        ''' </summary>
        Public MaxSize As Integer = -1
        Public Overloads Function Push(ByVal item As SwExpressionNode) As SwExpressionNode
            If MaxSize > 0 AndAlso Count >= MaxSize Then
                Throw New OverflowException("The Application Defined Diagnostic MaxSize value has been exceeded")
            End If
            MyBase.Push(item)
            ' The return value is always Nothing; Push is called only for its side effect.
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' Everything a node tree needs at evaluation time: row and named-value symbol sources, lookup
    ''' tables with an optional fetch callback, a custom built-in-function callback and a string
    ''' comparison flag.
    ''' </summary>
    Public Class SwExpressionEvaluateParameters
        Private mdrSymbolTableDataRow As DataRow
        Private mvarSymbolTableDataRowList As New List(Of DataRow)     ' For the cases where we need to evaluate over multiple dataRows simultaneously
        Private mcollSymbolTableVariantCollection As SwVariantCollection
        Private mcollSymbolTableOutputValues As SwVariantCollection
        Private mcollLookupTables As SwLookupTableCollection
        Private mvarCustomBifCallback As SwExpressionEvaluateCallback
        ''' <summary>
        ''' When set, this callback is asked first for a table by name; LookupTables is used only
        ''' when it returns Nothing.
        ''' </summary>
        Public FetchLookupTableCallback As SwExpressionFetchLookupTableCallback = Nothing
        Public Property CompareStringsCaseInsensitive As Boolean = False

        ''' <summary>
        ''' Starts with empty collections, an empty row list and no single row, so GetSymbolValue
        ''' falls through to the collections until rows are assigned.
        ''' </summary>
        Public Sub New()
            mcollSymbolTableVariantCollection = New SwVariantCollection()
            mcollSymbolTableOutputValues = New SwVariantCollection()
            mcollLookupTables = New SwLookupTableCollection()
        End Sub

        Public Property LookupTables As SwLookupTableCollection
            Get
                Return mcollLookupTables
            End Get
            Set(value As SwLookupTableCollection)
                mcollLookupTables = value
            End Set
        End Property

        ''' <summary>
        ''' Returns Nothing when neither source yields a table; LookupTables may be set to Nothing,
        ''' which skips the collection step.
        ''' </summary>
        Function GetLookupTable(strLookupTableName As String) As SwLookupTable
            Dim tblFound As SwLookupTable = Nothing

            If FetchLookupTableCallback IsNot Nothing Then
                tblFound = FetchLookupTableCallback.Invoke(strLookupTableName)
            End If

            If tblFound Is Nothing AndAlso LookupTables IsNot Nothing Then
                tblFound = LookupTables.Item(strLookupTableName)
            End If

            Return tblFound
        End Function


        Property SymbolTableDataRow As DataRow
            Get
                Return mdrSymbolTableDataRow
            End Get
            Set(ByVal value As DataRow)
                mdrSymbolTableDataRow = value
            End Set
        End Property

        Property SymbolTableDataRowList As List(Of DataRow)
            Get
                Return mvarSymbolTableDataRowList
            End Get
            Set(ByVal value As List(Of DataRow))
                mvarSymbolTableDataRowList = value
            End Set
        End Property

        Property SymbolTableVariantCollection As SwVariantCollection
            Get
                Return mcollSymbolTableVariantCollection
            End Get
            Set(ByVal value As SwVariantCollection)
                mcollSymbolTableVariantCollection = value
            End Set
        End Property

        ''' <summary>
        ''' this is a set of symbols for the case where we let formulas set values.  For
        ''' example, "x = 4; y = x + 2" -- here, the "4" will be stored as "x".
        ''' </summary>
        Property SymbolTableOutputValues As SwVariantCollection
            Get
                Return mcollSymbolTableOutputValues
            End Get
            Set(ByVal value As SwVariantCollection)
                mcollSymbolTableOutputValues = value
            End Set
        End Property

        Property CustomBifCallback As SwExpressionEvaluateCallback
            Get
                Return mvarCustomBifCallback
            End Get
            Set(value As SwExpressionEvaluateCallback)
                mvarCustomBifCallback = value
            End Set
        End Property

        ''' <summary>
        ''' Searches four sources in fixed order and returns the first hit: the single row, each row
        ''' of the row list in list order, the output values, then the input variant collection.
        ''' Because output values come first, a value stored there under the same name as an input
        ''' hides that input.
        ''' </summary>
        Function GetSymbolValue(strSymbolName As String) As SwVariant
            Dim objValue As Object

            If SymbolTableDataRow IsNot Nothing Then
                If SwDataRow.ColumnExists(SymbolTableDataRow, strSymbolName) Then
                    ' The raw column value, which can be DBNull.Value, is passed to SwVariant as
                    ' it is; an existing column wins over the collections even when it holds no
                    ' data.
                    objValue = SymbolTableDataRow.Item(strSymbolName)
                    Return New SwVariant(objValue)
                End If
            End If

            If SymbolTableDataRowList IsNot Nothing Then
                ' When several rows have the same column name, the first row in the list supplies
                ' the value.
                For Each dr In SymbolTableDataRowList
                    If SwDataRow.ColumnExists(dr, strSymbolName) Then
                        objValue = dr.Item(strSymbolName)
                        Return New SwVariant(objValue)
                    End If
                Next
            End If

            If SymbolTableOutputValues IsNot Nothing Then
                Dim varValue = SymbolTableOutputValues.Item(strSymbolName)
                If varValue IsNot Nothing Then
                    Return varValue
                End If
            End If

            If SymbolTableVariantCollection IsNot Nothing Then
                Dim varValue = SymbolTableVariantCollection.Item(strSymbolName)
                If varValue IsNot Nothing Then
                    Return varValue
                End If
            End If

            ' A missing symbol yields an Error-type SwVariant naming it rather than an exception,
            ' so the failure travels through evaluation as a value.
            Return New SwVariant(SwVariantType.Error, "Can't find value for '" & strSymbolName & "'")
        End Function

    End Class

    ''' <summary>
    ''' Static entry points for parsing, evaluating and rewriting formula text; it keeps no fields,
    ''' so calls are independent.
    ''' </summary>
    Public Class SwExpression

        ''' <summary>
        ''' Returns the tree, or an Error node whose message is also copied into strError; strError
        ''' is empty on success.
        ''' </summary>
        Public Shared Function Parse(strExpression As String, ByRef strError As String) As SwExpressionNode
            Dim stackLex As LexicalTokenStack
            Dim nodeOut As SwExpressionNode

            strError = String.Empty

            ' A leading '=' is optional, so '=a+b' and 'a+b' parse alike; token positions are
            ' counted on this trimmed, stripped text, which GetParseOffset reproduces.
            strExpression = SwString.StrNotNull(strExpression).Trim()
            strExpression = SwString.StrEnsureNoPrefix(strExpression, "=")

            If strExpression = String.Empty Then
                strError = "Unable to parse expression: the expression is empty."
                Return New SwExpressionNode(SwExpressionNodeType.Error, strError)
            End If

            ' Make sure we do not have any funny spaces in the expression
            strExpression = strExpression.Replace(Chr(160), Chr(32))

            ' Convert to a stack of lexical tokens using lexical analyzer
            Dim queueLex = LexicalAnalyzer.Lex(strExpression)
            ' The recursive parser pops tokens from the front and pushes back any it does not own,
            ' so the stack must yield them left to right.
            stackLex = queueLex.ToStack()

            ' Turn into an expression tree
            nodeOut = SwExpression.Parse(stackLex, strError, SwExpressionPriority.None)

            ' The inner message is wrapped with the normalised expression text, and strError is
            ' overwritten with the same wrapped text.
            If nodeOut.IsError Then
                nodeOut.NodeValue.ValString = String.Format("Unable to parse expression [{0}]: {1}", strExpression, strError)
                strError = nodeOut.NodeValue.ValString
            End If

            Return nodeOut
        End Function

        ' Leaves the stack the way it was when called, except with any operators of higher precedence combined into sub-tree.
        ' Returns an error node and sets strError if error detected.
        ' Returns NULL and empty strError if empty.

        Private Shared Function Parse(stackLex As LexicalTokenStack, ByRef strError As String, intPriority As SwExpressionPriority) As SwExpressionNode
            ' Precedence-climbing parser. Each call keeps at most one pending operand in
            ' stackExpr. When it meets a closing paren, bracket, comma or an operator whose
            ' priority is not above intPriority, it pushes that token back onto stackLex and
            ' returns the operand, so the caller that opened the group or owns the lower-priority
            ' operator consumes it next.
            Dim stackExpr As New SwExpressionNodeStack()
            Dim pnOut As SwExpressionNode
            Dim lexToken As LexicalToken = Nothing
            Dim pnNew As SwExpressionNode
            Dim pnLeft As SwExpressionNode

            Dim boolIsArrayOperation As Boolean
            Dim lexTokRightBracketOrStarBracket As LexicalToken
            Dim lexTokField As LexicalToken

            strError = String.Empty

            ' Every case that adds a node either requires an empty slot or pops the left operand
            ' first, which is how 'a b' or '1 2' become syntax errors.
            stackExpr.MaxSize = 1

            Do
                ' lexToken holds the last token taken, and LabelSyntaxError reports its position
                ' and text.
                lexToken = stackLex.Pop()
                If lexToken Is Nothing Then Exit Do
                Select Case lexToken.TokenType
                    Case LexicalTokenType.Error
                        strError = lexToken.TokenValue.ValString
                        GoTo LabelSyntaxError

                    Case LexicalTokenType.EndOfStream
                        Exit Do

                    Case LexicalTokenType.Constant
                        If stackExpr.Count > 0 Then GoTo LabelSyntaxError
                        stackExpr.Push(New SwExpressionNode(SwExpressionNodeType.Constant, lexToken.TokenValue.Clone()))

                    Case LexicalTokenType.OpenParen
                        If stackExpr.Count > 0 Then GoTo LabelSyntaxError
                        ' The group is parsed at Paren priority, so operators inside bind within
                        ' it and the recursion stops at a closing token.
                        pnOut = Parse(stackLex, strError, SwExpressionPriority.Paren)
                        If pnOut Is Nothing Then GoTo LabelSyntaxError
                        ' An error node from deeper recursion is returned unchanged; its message
                        ' already includes the failing token's position.
                        If pnOut.IsError Then Return pnOut

                        stackExpr.Push(pnOut)

                        ' expecting closing paren
                        If stackLex.Count = 0 Then
                            strError = "Expecting closing parenthesis"
                            GoTo LabelSyntaxError
                        End If

                        lexToken = stackLex.Pop()
                        ' The recursive call left the closing token on the stack; anything other
                        ' than ')', such as the ']' in '(a]', is reported as a missing
                        ' parenthesis.
                        If lexToken.TokenType <> LexicalTokenType.CloseParen Then
                            strError = "Expecting closing parenthesis"
                            GoTo LabelSyntaxError
                        End If


                    Case LexicalTokenType.CloseParen
                        ' At top level (priority None) a ')' has no matching '(' and is an error,
                        ' as is a nested ')' with no operand yet, as in '()'.
                        If intPriority > SwExpressionPriority.None AndAlso stackExpr.Count > 0 Then
                            ' pass control back to the caller that handles the open paren
                            stackLex.Push(lexToken)
                            Return stackExpr.Pop()
                        End If
                        GoTo LabelSyntaxError

                    Case LexicalTokenType.OpenBracket
                        ' Brackets are accepted only right after an identifier, in the form
                        ' identifier, open bracket, optional index, CloseBracket or
                        ' StarCloseBracket, dot, field name; any other preceding node, or an empty
                        ' slot, is a syntax error.
                        If stackExpr.Count > 0 AndAlso stackExpr.Peek().NodeType = SwExpressionNodeType.Identifier Then
                            ' Array index in brackets

                            boolIsArrayOperation = False

                            ' A StarCloseBracket directly after the open bracket means no index:
                            ' the index becomes an empty-string constant and the access is flagged
                            ' as an array operation.
                            If stackLex.Count > 0 AndAlso stackLex.Peek().TokenType = LexicalTokenType.StarCloseBracket Then

                                stackLex.Pop()
                                boolIsArrayOperation = True

                                pnOut = New SwExpressionNode(SwExpressionNodeType.Constant, String.Empty)

                            Else

                                ' The index is parsed at Bracket priority and returns at either
                                ' closing bracket token, leaving it to be popped below.
                                pnOut = Parse(stackLex, strError, SwExpressionPriority.Bracket)
                                If pnOut Is Nothing Then GoTo LabelSyntaxError
                                If pnOut.IsError Then Return pnOut

                                If stackLex.Count = 0 Then
                                    strError = "Expecting closing bracket"
                                    GoTo LabelSyntaxError
                                End If

                                ' The kind of closing token decides the array flag: CloseBracket
                                ' gives False, StarCloseBracket gives True.
                                lexTokRightBracketOrStarBracket = stackLex.Pop()
                                If lexTokRightBracketOrStarBracket.TokenType = LexicalTokenType.CloseBracket Then
                                    boolIsArrayOperation = False            ' Probably already false, but to make sure
                                ElseIf lexTokRightBracketOrStarBracket.TokenType = LexicalTokenType.StarCloseBracket Then
                                    boolIsArrayOperation = True
                                Else
                                    strError = "Expecting closing bracket"
                                    GoTo LabelSyntaxError
                                End If

                            End If

                            ' expecting dot after bracket
                            If stackLex.Count = 0 OrElse stackLex.Pop().TokenType <> LexicalTokenType.Dot Then
                                strError = "Expecting dot after closing bracket"
                                GoTo LabelSyntaxError
                            End If

                            ' ID after the bracket
                            lexTokField = stackLex.Pop()
                            If lexTokField.TokenType <> LexicalTokenType.ID Then
                                strError = "Expecting Field Name after Bracket and Dot"
                                GoTo LabelSyntaxError
                            End If

                            ' The node value is the open-bracket token text; its four 1-based
                            ' parameters are, in order, the identifier before the bracket, the
                            ' index, the field name as an identifier node built from the name
                            ' alone without the lexer token, and the array flag as a Boolean
                            ' constant.
                            pnNew = New SwExpressionNode(SwExpressionNodeType.BracketDereference, lexToken.TokenValue.ValString)
                            pnNew.ParametersOneBased.Add(stackExpr.Pop()) ' Pop identifier on the left
                            pnNew.ParametersOneBased.Add(pnOut)     ' The array index
                            pnNew.ParametersOneBased.Add(New SwExpressionNode(SwExpressionNodeType.Identifier, lexTokField.TokenValue.ValString))
                            pnNew.ParametersOneBased.Add(New SwExpressionNode(SwExpressionNodeType.Constant, New Aldenor.Types.SwVariant(CObj(boolIsArrayOperation))))

                            stackExpr.Push(pnNew)
                        Else
                            ' Error
                            GoTo LabelSyntaxError
                        End If

                    Case LexicalTokenType.CloseBracket, LexicalTokenType.StarCloseBracket
                        ' Closing brackets are handed back like ')' so the OpenBracket case can
                        ' check which kind ended the index.
                        If intPriority > SwExpressionPriority.None AndAlso stackExpr.Count > 0 Then
                            ' pass control back to the caller that handles the open bracket
                            stackLex.Push(lexToken)
                            Return stackExpr.Pop()
                        End If
                        GoTo LabelSyntaxError


                    Case LexicalTokenType.Comma
                        ' A comma ends the current argument and is pushed back for
                        ' ParseParameterList's loop to pop; at top level, or before any argument,
                        ' it is an error.
                        If intPriority > SwExpressionPriority.None AndAlso stackExpr.Count > 0 Then
                            ' pass control back to the caller that handles the open paren
                            stackLex.Push(lexToken)
                            Return stackExpr.Pop()
                        End If
                        GoTo LabelSyntaxError

                    Case LexicalTokenType.Dot
                        ' Member access needs an expression on its left and an identifier right
                        ' after the dot, as in 'a.b' or 'a.b(1, 2)'.
                        If stackExpr.Count = 0 Then GoTo LabelSyntaxError
                        lexToken = stackLex.Pop()
                        If lexToken.TokenType <> LexicalTokenType.ID Then GoTo LabelSyntaxError

                        ' The member name is the node value and the left expression is parameter
                        ' 1; call arguments follow as parameters 2 and up.
                        Dim pnDot = New SwExpressionNode(SwExpressionNodeType.DotDereference, lexToken.TokenValue.ValString)
                        pnDot.ParametersOneBased.Add(stackExpr.Pop())  ' The expression on the left

                        ' Check for open parenthesis
                        strError = ParseParameterList(lexToken, stackLex, pnDot)
                        ' ParseParameterList takes lexToken by reference, so an error here points
                        ' at the last token it popped, such as the '(' or a comma.
                        If strError <> String.Empty Then GoTo LabelSyntaxError

                        stackExpr.Push(pnDot)

                    Case LexicalTokenType.ID
                        If stackExpr.Count > 0 Then GoTo LabelSyntaxError
                        ' Identifiers keep their lexer token, which lets the rewriting helpers
                        ' find their positions in the text.
                        stackExpr.Push(New SwExpressionNode(SwExpressionNodeType.Identifier, lexToken.TokenValue.Clone(), lexToken))

                    Case LexicalTokenType.BuiltInFunction
LabelBuiltInFunction:
                        ' Also reached by GoTo from the Operator case once AND or OR has been
                        ' retyped; a function name after a pending operand is an error.
                        If stackExpr.Count > 0 Then GoTo LabelSyntaxError

                        ' Try to push built-in function
                        Dim pnBif = New SwExpressionNode(SwExpressionNodeType.BuiltInFunction, lexToken.TokenValue.Clone)

                        ' Check for open parenthesis
                        strError = ParseParameterList(lexToken, stackLex, pnBif)
                        ' Without a following '(' the function gets no parameters and nothing more
                        ' is consumed.
                        If strError <> String.Empty Then GoTo LabelSyntaxError

                        stackExpr.Push(pnBif)

                    Case LexicalTokenType.Operator
                        ' Special case: if "AND" or "OR" followed by an open paren, convert to built-in function
                        If lexToken.IsOperator("AND") OrElse lexToken.IsOperator("OR") Then
                            ' Only at the start of an operand: 'AND(a, b)' becomes a function
                            ' call, while in '(x) AND (y)', as PreProcessExpression produces, a
                            ' left operand is waiting, so AND stays a binary operator.
                            If stackExpr.Count = 0 AndAlso stackLex.Peek().TokenType = LexicalTokenType.OpenParen Then
                                ' The token object itself is retyped before the jump, so the
                                ' function case treats it like any other built-in function name.
                                lexToken.TokenType = LexicalTokenType.BuiltInFunction ' Reinterpret it
                                GoTo LabelBuiltInFunction
                            End If
                        End If

                        ' Special case: if we start off an expression with a minus sign, convert to unary minus
                        If lexToken.IsOperator("-") AndAlso stackExpr.Count = 0 Then
                            If lexToken.OperatorPriority(True) < intPriority Then
                                ' pass control back to the caller that handles the greater precedence operator
                                stackLex.Push(lexToken)
                                Return stackExpr.Pop()
                            End If

                            ' Unary minus gets one parameter, parsed at the unary priority so the
                            ' operand stops at the first binary operator whose priority is not
                            ' higher; given a unary priority above '+', '-a + b' becomes (-a) + b,
                            ' with '+' handled by this loop on its next pass.
                            Dim opn = New SwExpressionNode(SwExpressionNodeType.Operator, lexToken.TokenValue.Clone())
                            Dim pnOperand = Parse(stackLex, strError, lexToken.OperatorPriority(True))
                            If pnOperand Is Nothing Then GoTo LabelSyntaxError
                            If pnOperand.IsError Then Return pnOperand

                            opn.ParametersOneBased.Add(pnOperand)
                            stackExpr.Push(opn)
                            Continue Do
                        End If

                        ' Other operators the lexer marks as unary are allowed only where no
                        ' operand is pending; their single operand is parsed the same way as for
                        ' minus.
                        If lexToken.IsUnaryOperator Then
                            ' Unary operator
                            If stackExpr.Count > 0 Then
                                strError = "Unexpected token " & lexToken.TokenValue.ValString
                                GoTo LabelSyntaxError
                            End If
                            If lexToken.OperatorPriority(False) < intPriority Then
                                ' pass control back to the caller that handles the open paren
                                stackLex.Push(lexToken)
                                Return stackExpr.Pop()
                            End If

                            Dim opn = New SwExpressionNode(SwExpressionNodeType.Operator, lexToken.TokenValue.Clone())
                            Dim pnOperand = Parse(stackLex, strError, lexToken.OperatorPriority(True))
                            If pnOperand Is Nothing Then GoTo LabelSyntaxError
                            If pnOperand.IsError Then Return pnOperand

                            opn.ParametersOneBased.Add(pnOperand)
                            stackExpr.Push(opn)
                            Continue Do
                        End If

                        ' Binary operator

                        ' Expecting a parameter on the left
                        If stackExpr.Count = 0 Then GoTo LabelSyntaxError

                        ' If op is of higher precedence, leave rest of expression for the caller of the priority that's higher
                        ' than the current operation passed.  E.g. "x + y & z", "&" is of higher precedence than "+", so break where we are now.
                        If lexToken.OperatorPriority() <= intPriority Then

                            If stackExpr.Count > 0 Then
                                ' pass control back to the caller that handles the open paren
                                stackLex.Push(lexToken)
                                Return stackExpr.Pop()
                            End If
                            GoTo LabelSyntaxError
                        End If

                        Dim opnNext = New SwExpressionNode(SwExpressionNodeType.Operator, lexToken.TokenValue.Clone())
                        ' Worked example, assuming '*' has a higher priority than '+': for 'a + b
                        ' * c' the top call holds a, meets '+', and parses the right side at '+'
                        ' priority; that call holds b, meets the higher '*', recurses for c and
                        ' returns b*c, giving a + (b*c). For 'a - b - c' the right-side call meets
                        ' the second '-' at equal priority and returns b at once, giving (a - b) -
                        ' c, so equal priorities associate left.
                        Dim pnRight = Parse(stackLex, strError, lexToken.OperatorPriority())
                        If pnRight Is Nothing Then GoTo LabelSyntaxError
                        If pnRight.IsError Then Return pnRight

                        ' The left operand is popped only after the right side is parsed, so the
                        ' single slot is empty again when the combined node is pushed.
                        pnLeft = stackExpr.Pop()
                        opnNext.ParametersOneBased.Add(pnLeft)
                        opnNext.ParametersOneBased.Add(pnRight)
                        stackExpr.Push(opnNext)

                    Case Else
                        strError = "Unexpected TokenType"
                        GoTo LabelSyntaxError

                End Select
            Loop

            ' If we got here, end of stream
            If stackExpr.Count = 0 Then
                ' No expression, return null
                ' (This is not necessarily an error: it could be the result of end of a function, with no parameters)
            Else
                Return stackExpr.Pop()
            End If

LabelSyntaxError:
            ' Reached by GoTo from the cases above; a case that set its own message keeps it, the
            ' others get this generic text.
            If strError = "" Then strError = "Unexpected character or token"

            If lexToken IsNot Nothing Then
                ' Position and text come from the last token taken, which can be one popped by the
                ' parameter-list or dot handling rather than the token that started the construct.
                strError = "Syntax error near character " & lexToken.CharPosition & " ('" & lexToken.TokenValue.ToString() & "'): " & strError
            Else
                strError = "Syntax error: " & strError
            End If

            ' The error travels upward as a node: callers check IsError and pass it up, and
            ' strError holds the same text.
            Return New SwExpressionNode(SwExpressionNodeType.Error, strError)
        End Function

        ' If there is an error, returns a non-empty error string
        ' If there is no open parenthesis, trivially returns an empty string
        Private Shared Function ParseParameterList(ByRef lexToken As LexicalToken, stackLex As LexicalTokenStack, exprNode As SwExpressionNode) As String
            ' Parses an optional '(arg, arg, ...)' list into exprNode's 1-based parameters. For
            ' 'f(a, b+1)': the '(' is popped, a is parsed until the comma is handed back, the loop
            ' pops the comma and parses b+1 until ')' is handed back, and the final Pop removes
            ' ')'; exprNode gains a and b+1.
            Dim strError As String = String.Empty
            Dim pnParam As SwExpressionNode

            ' No '(' means no list: nothing is consumed and the node keeps only the parameters it
            ' already had.
            If stackLex.Peek().TokenType <> LexicalTokenType.OpenParen Then Return String.Empty

            ' Also moves the caller's lexToken, since it is passed by reference.
            lexToken = stackLex.Pop()   ' pop the open parenthesis

            ' Is there anything in the parameter list?  (Could be empty)
            If stackLex.Peek().TokenType = LexicalTokenType.CloseParen Then
                ' Empty parameter list
                stackLex.Pop()  ' pop the closeParen
                Return String.Empty
            End If

            ' The first argument is parsed at FunctionCall priority and later ones at
            ' ParameterList priority; each stops at a comma or ')' and leaves it on the stack.
            pnParam = SwExpression.Parse(stackLex, strError, SwExpressionPriority.FunctionCall)
            If pnParam Is Nothing Then Return "Expecting parameter"
            ' The message is returned to the caller, which then adds its own position prefix at
            ' LabelSyntaxError.
            If pnParam.IsError Then Return pnParam.NodeValue.ValString

            exprNode.ParametersOneBased.Add(pnParam)

            ' A token between arguments other than a comma, such as the ']' handed back in 'f(a]',
            ' returns 'Expecting comma'.
            Do While stackLex.Peek IsNot Nothing AndAlso stackLex.Peek().TokenType <> LexicalTokenType.CloseParen
                lexToken = stackLex.Pop()
                If lexToken.TokenType <> LexicalTokenType.Comma Then Return "Expecting comma"

                pnParam = Parse(stackLex, strError, SwExpressionPriority.ParameterList)
                If pnParam Is Nothing Then Return "Expecting parameter"
                If pnParam.IsError Then Return pnParam.NodeValue.ValString

                exprNode.ParametersOneBased.Add(pnParam)
            Loop

            ' Get rid of close paren
            stackLex.Pop()

            Return String.Empty
        End Function

        ''' <summary>
        ''' Preprocesses, parses and evaluates in one call; a parse failure comes back as an
        ''' Error-type SwVariant holding the preprocessed text and the parse message rather than as
        ''' an exception.
        ''' </summary>
        Public Shared Function Evaluate(strExpression As String, evalParams As SwExpressionEvaluateParameters) As SwVariant
            Dim strError As String = String.Empty
            Dim nodeExpr As SwExpressionNode

            strExpression = PreProcessExpression(strExpression)

            ' Turn the expression into a binary tree
            nodeExpr = Parse(strExpression, strError)
            If strError <> String.Empty Then
                Return New SwVariant(SwVariantType.Error, "Unable to parse expression '" & strExpression & "': " & strError)
            End If

            ' Evaluate and get result
            Return nodeExpr.Evaluate(evalParams)
        End Function

        ''' <summary>
        ''' Each piece between '&amp;&amp;' markers is wrapped in parentheses and the pieces are
        ''' joined with ' AND ', so three pieces give '(p1) AND (p2) AND (p3)', and the parentheses
        ''' keep each piece's own operators from binding across AND. Only Evaluate applies this; the
        ''' identifier helpers parse their input as given.
        ''' </summary>
        Public Shared Function PreProcessExpression(strExpression As String) As String
            ' Pre-processing: if the expression uses the old style of embedded AND, turn to built-in function style
            '  e.g. "item is truck && item = 'wa'" into "(item is truck) AND (item = 'wa')"
            If strExpression.Contains("&&") Then
                Dim strAry() As String
                strAry = SwString.StrSplit(strExpression, {"&&"}, Nothing, StringSplitOptions.RemoveEmptyEntries, False)
                ' If splitting leaves no pieces, the text is kept unchanged.
                If strAry.Length > 0 Then
                    Dim strAccumulate = "(" & strAry(0) & ")"

                    For intI = 1 To strAry.Length - 1
                        strAccumulate &= " AND (" & strAry(intI) & ")"
                    Next

                    strExpression = strAccumulate
                End If
            End If

            Return strExpression
        End Function


        ''' <summary>
        ''' Returns distinct names of token-backed identifiers in the order GetIdentifierNodes lists
        ''' them, or Nothing when parsing fails.
        ''' </summary>
        Public Shared Function GetIdentifierNames(strExpression As String, ByRef strError As String) As List(Of String)
            Dim collNodes As SwExpressionNodeList
            Dim listNames As List(Of String)

            collNodes = GetAllIdentifiers(strExpression, strError)
            If strError <> String.Empty Then Return Nothing

            listNames = New List(Of String)
            For Each node In collNodes
                ' Only include those that are real tokens
                If node IsNot Nothing AndAlso node.LexToken IsNot Nothing Then
                    ' A positive CharPosition is the test for a token taken from the text; the
                    ' other helpers skip nodes the same way.
                    If node.LexToken.CharPosition > 0 Then
                        SwObjectExtensions.AddIfAbsent(listNames, node.NodeValue.ValString)
                    End If
                End If
            Next

            Return listNames
        End Function

        ' Returns the string if this expression is a single identifier; otherwise returns string.empty
        Public Shared Function IsSingleIdentifier(strExpression As String, ByRef strError As String) As String
            ' For '=Price' this returns 'Price'; for 'Price + 1' the root is an operator node and
            ' the result is empty, as it is on a parse error.
            Dim nodeExpr As SwExpressionNode

            nodeExpr = Parse(strExpression, strError) : If strError <> String.Empty Then Return String.Empty

            If nodeExpr.NodeType = SwExpressionNodeType.Identifier Then Return nodeExpr.NodeValue.ValString

            Return String.Empty
        End Function

        ''' <summary>
        ''' Exchanges every occurrence of two identifiers in one pass, case-insensitively, leaving
        ''' other text intact; returns an empty string on a parse error.
        ''' </summary>
        Public Shared Function SwapIdentifiers(strExpression As String, strIdentifier1 As String, strIdentifier2 As String, ByRef strError As String) As String
            Dim collNodes As SwExpressionNodeList
            Dim strRet As String

            collNodes = GetAllIdentifiers(strExpression, strError) : If strError <> String.Empty Then Return String.Empty
            ' Working from the last token back means each replacement changes only text after the
            ' positions still to be visited, so they stay valid even when the names differ in
            ' length. Swapping a and bb in 'a + bb': bb is replaced first, giving 'a + a', then
            ' the first a gives 'bb + a'; each token is rewritten once, so nothing swaps back.
            collNodes.SortByReverseTokenPosition()

            strRet = strExpression
            ' Token positions are counted after Parse drops leading whitespace and '=', so this
            ' offset maps them back into strExpression.
            Dim intOffset As Integer = GetParseOffset(strExpression)
            For Each nodeItem In collNodes
                If nodeItem.LexToken IsNot Nothing AndAlso nodeItem.LexToken.CharPosition > 0 Then
                    If nodeItem.NodeValue.ValString.ToLower() = strIdentifier1.ToLower() Then
                        ' The length removed is the matched token's own text, so a token in any
                        ' letter case is replaced in full.
                        strRet = SwString.StrReplaceSubstr(strRet, nodeItem.LexToken.CharPosition + intOffset, nodeItem.NodeValue.ValString.Length, strIdentifier2)
                    ElseIf nodeItem.NodeValue.ValString.ToLower() = strIdentifier2.ToLower() Then
                        strRet = SwString.StrReplaceSubstr(strRet, nodeItem.LexToken.CharPosition + intOffset, nodeItem.NodeValue.ValString.Length, strIdentifier1)
                    End If
                End If
            Next

            Return strRet
        End Function

        ''' <summary>
        ''' True when any token-backed identifier matches case-insensitively; False on a parse
        ''' error, with strError set.
        ''' </summary>
        Public Shared Function HasIdentifier(strExpression As String, strIdentifier As String, ByRef strError As String) As Boolean
            Dim collNodes As SwExpressionNodeList

            collNodes = GetAllIdentifiers(strExpression, strError) : If strError <> String.Empty Then Return False

            For Each nodeItem In collNodes
                If nodeItem.LexToken IsNot Nothing AndAlso nodeItem.LexToken.CharPosition > 0 Then
                    If nodeItem.NodeValue.ValString.ToLower() = strIdentifier.ToLower() Then Return True
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' Returns the identifier nodes GetIdentifierNodes collects from the tree, or Nothing with
        ''' strError set when parsing fails; callers filter out nodes without a token.
        ''' </summary>
        Public Shared Function GetAllIdentifiers(strExpression As String, ByRef strError As String) As SwExpressionNodeList
            Dim nodeExpr As SwExpressionNode
            Dim collNodes As SwExpressionNodeList

            ' Turn the expression into a binary tree
            nodeExpr = Parse(strExpression, strError) : If strError <> String.Empty Then Return Nothing

            ' Gather all the identifier nodes
            collNodes = New SwExpressionNodeList()
            nodeExpr.GetIdentifierNodes(collNodes)

            Return collNodes
        End Function

        ' ByVal strExpression as string      is the expression
        ' ByVal listFindIdentifiers as list(of string)    is the list of old-style identifiers to be replaced
        ' ByVal listReplaceIdentifiers as list(of string)   is the list of new-style identifiers in place of the old ones
        Public Shared Function MapIdentifiers(ByVal strExpression As String, listFindIdentifiers As List(Of String), listReplaceIdentifiers As List(Of String), ByRef strError As String) As String
            ' Renames identifiers through two parallel lists: a name matching
            ' listFindIdentifiers(i), compared case-insensitively, becomes
            ' listReplaceIdentifiers(i), so the replace list needs an entry for every index that
            ' can match. With find {'OldQty'} and replace {'Qty'}, 'oldqty * 2' becomes '~Qty~ *
            ' 2' and then 'Qty * 2'. Returns an empty string on a parse error.
            Dim nodeExpr As SwExpressionNode
            Dim collNodes As SwExpressionNodeList
            Dim strWorking As String
            Dim intPos As Integer
            Dim strPlaceholder As String

            ' Turn the expression into a binary tree
            nodeExpr = Parse(strExpression, strError) : If strError <> String.Empty Then Return String.Empty

            ' Gather all the identifier nodes
            collNodes = New SwExpressionNodeList()
            nodeExpr.GetIdentifierNodes(collNodes)

            ' Replace nodes by position, starting at the greatest character position
            collNodes.SortByReverseTokenPosition()
            strWorking = strExpression
            ' Maps token positions back into the untrimmed text, as in SwapIdentifiers.
            Dim intOffset As Integer = GetParseOffset(strExpression)
            For Each nodeId In collNodes
                If nodeId.LexToken IsNot Nothing AndAlso nodeId.LexToken.CharPosition > 0 Then
                    ' Is this a variable name that needs to be mapped?
                    intPos = IndexOfInsensitive(listFindIdentifiers, nodeId.NodeValue.ValString)
                    If intPos >= 0 Then
                        ' Replace with placeholder with tildes, which may or may not match something in the replacement list
                        strPlaceholder = "~" & listReplaceIdentifiers(intPos) & "~"
                        ' Replacements run from the last token back, so earlier positions stay
                        ' valid even though each placeholder's length differs from the name it
                        ' replaces.
                        strWorking = SwString.StrReplaceSubstr(strWorking, nodeId.LexToken.CharPosition + intOffset, nodeId.NodeValue.ValString.Length, strPlaceholder)
                    End If
                End If
            Next

            ' Now remove the placeholder tildes
            For Each strReplacement In listReplaceIdentifiers
                ' Every placeholder inserted above is built from an entry of this list, so each is
                ' stripped here; text in the input that already reads '~name~' for a replacement
                ' name is stripped too.
                strWorking = strWorking.Replace("~" & strReplacement & "~", strReplacement)
            Next

            Return strWorking
        End Function

        ' Returns the index or -1 if not found
        Private Shared Function IndexOfInsensitive(list As List(Of String), strValue As String) As Integer
            ' Lowercasing both sides with the current culture gives a case-insensitive match; the
            ' first equal entry wins.
            strValue = strValue.ToLower()

            For intI = 0 To list.Count - 1
                If list(intI).ToLower() = strValue Then Return intI
            Next

            Return -1
        End Function

        ' Returns how many leading characters Parse removes (whitespace and the "=" prefix) before lexing
        Private Shared Function GetParseOffset(strExpression As String) As Integer
            Dim strRaw = SwString.StrNotNull(strExpression)
            Dim strTrimmed = strRaw.Trim()
            ' For '  = a+b' the raw text is 7 characters and TrimStart leaves 5, giving 2; the
            ' trimmed '= a+b' is 5 characters and loses 1 to the prefix, so the offset is 3 and a
            ' token at CharPosition p sits at p + 3 in the original. Trailing whitespace does not
            ' count because it lies after every token.
            Return (strRaw.Length - strRaw.TrimStart().Length) + (strTrimmed.Length - SwString.StrEnsureNoPrefix(strTrimmed, "=").Length)
        End Function

    End Class

End Namespace
