' Represents one node of a parsed expression tree, and evaluates, prints or rebuilds it by
' recursing over its one-based child list. Evaluate dispatches on NodeType. Constants and
' identifiers resolve directly, operators evaluate their operand children and hand the work to
' SwVariant, and dereferences and built-in functions go to helper methods that read lookup tables
' obtained from the SwExpressionEvaluateParameters passed down the whole recursion. Built-in
' functions first run EvaluateBifCheckParameters, which evaluates the children and casts them into
' a one-based SwVariantCollection that the per-function code and the EvaluateBif helpers index
' from 1. Failures are mostly returned as Error-type SwVariants carrying a message rather than
' thrown, and the row-oriented functions point the shared evalParams.SymbolTableDataRow at each
' table row as a side effect of evaluation.
Imports System.Text
Imports Aldenor.Types

Namespace Aldenor.Data.Expressions
''' <summary>
''' A node owns its children through ParametersOneBased. Every other constructor chains to the
''' parameterless one, so a freshly built node has an empty child list and an initial NodeValue
''' before any caller-supplied value replaces it.
''' </summary>
Public Class SwExpressionNode
    Public Property LexToken As LexicalToken
    Private mvarNodeType As SwExpressionNodeType
    ''' <summary>
    ''' Selects which branch Evaluate and Reconstitute take, and so how NodeValue and the children
    ''' are read. For DotDereference, NodeValue holds the member name; for BuiltInFunction, it holds
    ''' the function name; for Operator, it holds the operator symbol.
    ''' </summary>
    Public Property NodeType As SwExpressionNodeType
        Get
            Return mvarNodeType
        End Get
        Set(value As SwExpressionNodeType)
            mvarNodeType = value
        End Set
    End Property

    Private mvarNodeValue As SwVariant
    ''' <summary>
    ''' Holds the literal value for Constant nodes, the message text for Error nodes, and the name
    ''' or symbol text for the other node kinds, which this class reads through ValString.
    ''' </summary>
    Public Property NodeValue As SwVariant
        Get
            Return mvarNodeValue
        End Get
        Set(value As SwVariant)
            mvarNodeValue = value
        End Set
    End Property

    Private mvarParameters As SwExpressionNodeListOneBased
    ''' <summary>
    ''' Children are indexed from 1, as the name says. Loops here run from 1 to Count, and the
    ''' dereference code reads fixed slots: (1) for the table or object, (2) for the key, and (3)
    ''' and (4) for the bracket form's result field and total flag.
    ''' </summary>
    Public Property ParametersOneBased As SwExpressionNodeListOneBased
        Get
            Return mvarParameters
        End Get
        Set(value As SwExpressionNodeListOneBased)
            mvarParameters = value
        End Set
    End Property

    ''' <summary>
    ''' Tests only this node's own type; an error node nested deeper in the children is not detected
    ''' here.
    ''' </summary>
    Public ReadOnly Property IsError As Boolean
        Get
            Return (NodeType = SwExpressionNodeType.Error)
        End Get
    End Property

    ''' <summary>
    ''' Produces an indented debug dump with one line per node, showing its type and its value in
    ''' parentheses. Children are printed below their parent one level deeper, at two spaces per
    ''' level, so an Operator root with two constant children prints at column 0 and each child two
    ''' spaces in.
    ''' </summary>
    Public Overloads Function ToString(Optional intIndent As Integer = 0) As String
        Dim resultBuilder As New StringBuilder
        resultBuilder.Append(Space(intIndent * 2))
        resultBuilder.Append(NodeType.ToString())
        resultBuilder.Append(" (")
        resultBuilder.Append(NodeValue.ToString)
        resultBuilder.Append(")")
        resultBuilder.Append(vbCrLf)
        ' Recursion passes intIndent + 1, so a node three levels below the root starts with six
        ' spaces.
        For Each node In ParametersOneBased
            resultBuilder.Append(node.ToString(intIndent + 1))
        Next
        Return resultBuilder.ToString
    End Function

    ''' <summary>
    ''' Rebuilds expression text from the tree by recursion and puts parentheses around every
    ''' two-child operator, so the tree's grouping is explicit. A '+' root whose second child is a
    ''' '*' node yields '(a + (b * c))', however the source text was parenthesised.
    ''' </summary>
    Public Function Reconstitute() As String
        Select Case NodeType
            Case SwExpressionNodeType.Constant
                ' String constants are wrapped in double quotes so they read back as literals;
                ' other constants use the variant's own text.
                If NodeValue.VariantType = SwVariantType.String Then
                    Return String.Format("""{0}""", NodeValue.ToString)
                Else
                    Return NodeValue.ToString
                End If
            Case SwExpressionNodeType.Identifier
                Return NodeValue.ValString
            Case SwExpressionNodeType.Operator
                ' A single child means a prefix operator. Minus is written directly against its
                ' operand ('-x'), while any other operator is separated by a space, so word
                ' operators stay apart from the operand ('NOT x').
                If ParametersOneBased.Count = 1 Then
                    Select Case NodeValue.ValString
                        Case "-"        'Unary minus
                            Return "-" & ParametersOneBased(1).Reconstitute
                    End Select
                    Return NodeValue.ValString & " " & ParametersOneBased(1).Reconstitute
                ElseIf ParametersOneBased.Count = 2 Then
                    Return "(" & ParametersOneBased(1).Reconstitute & " " & NodeValue.ValString & " " & ParametersOneBased(2).Reconstitute & ")"
                Else
                    'No idea
                    Stop
                End If
            ' Arguments are rebuilt recursively and joined with ', '. The comma is skipped after
            ' the last index, so there is no trailing separator, and a call with no children gives
            ' 'NAME()'.
            Case SwExpressionNodeType.BuiltInFunction
                Dim resultString As String = NodeValue.ValString & "("
                For index = 1 To ParametersOneBased.Count
                    Dim param = ParametersOneBased(index)
                    resultString &= param.Reconstitute
                    If index <> ParametersOneBased.Count Then
                        resultString &= ", "
                    End If
                Next
                resultString &= ")"
                Return resultString
            Case SwExpressionNodeType.DotDereference
                ' The object side is the first child's raw value text, not its reconstituted form,
                ' and the member name is this node's own value, giving for example 'Rates.Tax'.
                Return ParametersOneBased(1).NodeValue.ValString & "." & NodeValue.ValString
            Case SwExpressionNodeType.BracketDereference
                ' Only the table name and the key child are written back. The result-field and
                ' total-flag children that EvaluateBracketDereference reads from slots 3 and 4 do
                ' not appear in the text.
                Return ParametersOneBased(1).NodeValue.ValString & "[" & ParametersOneBased(2).Reconstitute & "]"
            ' Error and None nodes, and any node type not listed, produce an empty string.
            Case SwExpressionNodeType.Error
                Return String.Empty
            Case SwExpressionNodeType.None
                Return String.Empty
        End Select
        Return String.Empty
    End Function

    ''' <summary>
    ''' Creates the empty child list and an empty SwVariant. The other constructors call this first,
    ''' so those defaults exist before they overwrite the type and value.
    ''' </summary>
    Public Sub New()
        ParametersOneBased = New SwExpressionNodeListOneBased
        NodeValue = New SwVariant
    End Sub
    Public Sub New(entNodeType As SwExpressionNodeType)
        Me.New()
        Me.NodeType = entNodeType
    End Sub
    ''' <summary>
    ''' Sets the type, value and optional source token after New() has created the empty child list.
    ''' </summary>
    Public Sub New(entNodeType As SwExpressionNodeType, swvNodeValue As SwVariant, Optional lexToken As LexicalToken = Nothing)
        Me.New()
        Me.NodeType = entNodeType
        Me.NodeValue = swvNodeValue
        Me.LexToken = lexToken
    End Sub

    ''' <summary>
    ''' String form for names and operator symbols: the text is wrapped in a new SwVariant, and
    ''' Evaluate and Reconstitute later read it back through ValString.
    ''' </summary>
    Public Sub New(entNodeType As SwExpressionNodeType, strNodeValue As String, Optional lexToken As LexicalToken = Nothing)
        Me.New()
        Me.NodeType = entNodeType
        Me.NodeValue = New SwVariant(strNodeValue)
        Me.LexToken = lexToken
    End Sub

    ''' <summary>
    ''' Computes the node's value by recursion. evalParams is carried unchanged into every child
    ''' call, so symbol lookup, lookup tables, the string-comparison flag and the CALL handler are
    ''' the same throughout one evaluation.
    ''' </summary>
    Public Function Evaluate(evalParams As SwExpressionEvaluateParameters) As SwVariant
        Select Case NodeType
            Case SwExpressionNodeType.Constant
                ' Returns a clone of the stored constant rather than the stored SwVariant itself.
                Return NodeValue.Clone
            Case SwExpressionNodeType.Operator
                Dim first As SwVariant = Nothing
                Dim second As SwVariant = Nothing
                ' Both operands are evaluated before the operator is examined, so AND and OR never
                ' short-circuit. The second operand is evaluated only when slot 2 is not Nothing;
                ' otherwise it reaches DoMathOperation or Compare as Nothing.
                first = ParametersOneBased(1).Evaluate(evalParams)
                If ParametersOneBased(2) IsNot Nothing Then second = ParametersOneBased(2).Evaluate(evalParams)
                Select Case NodeValue.ValString
                    Case "+", "-", "*", "/", "\", "&", "^", "OR", "AND", "XOR", "NOT"
                        ' Arithmetic, concatenation, power and logical operators are handed to the
                        ' left operand's DoMathOperation together with the operator text, so the
                        ' type rules for mixing operands live in SwVariant.
                        Return first.DoMathOperation(NodeValue.ValString, second)
                    Case "<", ">", "<=", ">=", "=", "<>", "LIKE"
                        ' Relational operators and LIKE go to Compare, which also receives
                        ' CompareStringsCaseInsensitive from evalParams, so string case handling
                        ' is set per evaluation rather than per node.
                        Return first.Compare(NodeValue.ValString, second, evalParams.CompareStringsCaseInsensitive)
                    ' Operator text outside both lists leaves the Select and reaches the final
                    ' return, yielding a None variant rather than an error.
                    Case Else
                        'Unknown operator
                End Select
            Case SwExpressionNodeType.BuiltInFunction
                Return EvaluateBif(evalParams)
            Case SwExpressionNodeType.Identifier
                ' Identifier values are resolved entirely by evalParams.GetSymbolValue, using the
                ' name exactly as it is stored on the node.
                Return evalParams.GetSymbolValue(NodeValue.ValString)
            Case SwExpressionNodeType.DotDereference
                Return EvaluateDotDereference(evalParams)
            Case SwExpressionNodeType.BracketDereference
                Return EvaluateBracketDereference(evalParams)
            Case SwExpressionNodeType.Error
                ' An Error node becomes an Error variant carrying its stored text, so a parse
                ' error embedded in the tree surfaces when that branch is evaluated.
                Return New SwVariant(SwVariantType.Error, NodeValue.ValString)
            Case SwExpressionNodeType.None
                Return New SwVariant(SwVariantType.None, 0)
        End Select
        ' Reached for unhandled node types and, through the operator branch, for unrecognised
        ' operators.
        Return New SwVariant(SwVariantType.None, 0)
    End Function

    ''' <summary>
    ''' Handles 'left.member' in one of two ways. If the left child is an identifier naming a lookup
    ''' table known to evalParams, the member is a column and the value comes from the table's first
    ''' row. Otherwise every child is evaluated, the first result must be an Object variant, it is
    ''' removed from the list, and SwVariantObject.GetMember receives the member name with the
    ''' remaining values.
    ''' </summary>
    Private Function EvaluateDotDereference(evalParams As SwExpressionEvaluateParameters) As SwVariant
        Dim strMemberName As String = NodeValue.ValString

        'Check if this is a Lookup Table
        If ParametersOneBased(1).NodeType = SwExpressionNodeType.Identifier Then
            Dim strLookupTableName As String = ParametersOneBased(1).NodeValue.ValString
            Dim aLookupTable = evalParams.GetLookupTable(strLookupTableName)
            ' When GetLookupTable returns Nothing, the identifier is not a table and control falls
            ' through to the object path, where the same identifier is evaluated as an ordinary
            ' symbol.
            If aLookupTable IsNot Nothing Then
                If aLookupTable.DataTable Is Nothing Then
                    Return New SwVariant(SwVariantType.Error, String.Format("Unable to get Lookup Table '{0}'", strLookupTableName))
                End If

                ' The column is checked before the row count, so a wrong column name is reported
                ' even when the table is empty.
                If Not SwDataTable.HasColumn(aLookupTable.DataTable, strMemberName) Then
                    Return New SwVariant(SwVariantType.Error, String.Format("Lookup Table '{0}' does not have column '{1}'", strLookupTableName, strMemberName))
                End If

                ' A table that has the column but no rows yields an empty string, not an error.
                If aLookupTable.DataTable.Rows.Count = 0 Then
                    Return New SwVariant(String.Empty)
                End If

                'We arbitrarily use the first row, any row would do
                Dim aDataRow As DataRow = aLookupTable.DataTable.Rows(0)
                Return New SwVariant(aDataRow.Item(strMemberName))
            End If
        End If

        ' Children are evaluated in order and the first Error result is returned immediately, so
        ' later children are not evaluated.
        Dim swvParams As New SwVariantCollection
        For Each nodeParam In ParametersOneBased
            Dim swvParam As SwVariant = nodeParam.Evaluate(evalParams)
            If swvParam.VariantType = SwVariantType.Error Then
                Return swvParam
            End If

            swvParams.Add(swvParam)
        Next

        ' Slot 1 holds the evaluated left side; any value that is not an Object variant falls
        ' through to the error below.
        If swvParams(1).VariantType = SwVariantType.Object Then
            Dim aSwVariantObject As SwVariantObject = swvParams(1).ValObject
            ' Removing the object leaves only the remaining evaluated values in the collection
            ' handed to GetMember as the member's arguments.
            swvParams.Remove(swvParams(1))

            Return aSwVariantObject.GetMember(strMemberName, swvParams)
        End If

        'Must actually be a member of an object
        Return New SwVariant(SwVariantType.Error, "Unable to access member '" & strMemberName & "'.  Value is not an object.")
    End Function

    ''' <summary>
    ''' Evaluates 'Table[key]' against a lookup table whose IndexField custom property names the key
    ''' column. Slot 1 must be an identifier naming the table, slot 2 is the key expression, slot
    ''' 3's raw text is the result column, and slot 4's Boolean selects the mode. The modes are a
    ''' single-row lookup returning that column, or a sum of the result column over all rows whose
    ''' index text matches the key pattern.
    ''' </summary>
    Private Function EvaluateBracketDereference(evalParams As SwExpressionEvaluateParameters) As SwVariant
        'Find the lookup table
        If ParametersOneBased(1).NodeType <> SwExpressionNodeType.Identifier Then
            Return New SwVariant(SwVariantType.Error, String.Format("Cannot find Lookup Table '{0}'", ParametersOneBased(1).NodeValue.ValString))
        End If

        Dim strLookupTableName As String = ParametersOneBased(1).NodeValue.ValString
        Dim aLookupTable = evalParams.GetLookupTable(strLookupTableName)
        If aLookupTable Is Nothing OrElse aLookupTable.DataTable Is Nothing Then
            Return New SwVariant(SwVariantType.Error, String.Format("Cannot find Lookup Table '{0}'", ParametersOneBased(1).NodeValue.ValString))
        End If

        Dim searchTextLower As String = String.Empty
        Dim searchExpressionLower As String = String.Empty
        Dim searchTextNode As SwExpressionNode = ParametersOneBased(2)
        ' When the key is written as a bare identifier, its own name, lower-cased, is kept as a
        ' second search key. The single-row lookup tries that name before the identifier's
        ' evaluated value, so 'Prices[Widget]' is looked up as 'widget' before any symbol value is
        ' used.
        If searchTextNode.NodeType = SwExpressionNodeType.Identifier Then
            searchExpressionLower = searchTextNode.NodeValue.ValString.ToLower
        End If

        Dim searchTextIsEmpty As Boolean = False
        ' An empty string constant marks a key that matches every row in total mode. In that case
        ' the key is not evaluated and searchTextLower stays empty.
        If searchTextNode.NodeType = SwExpressionNodeType.Constant AndAlso searchTextNode.NodeValue.ValString = String.Empty Then
            searchTextIsEmpty = True
        Else
            Dim swvSearchText As SwVariant = searchTextNode.Evaluate(evalParams)
            If swvSearchText.VariantType = SwVariantType.Error Then
                'If we have already identified an expression to evaluate, don't fail if not able to parse the search text
                'This would allow an ERP to say "Get cost LookupTable[ActualItemId, Expression]"
                If searchExpressionLower = String.Empty Then
                    Return swvSearchText
                End If
            Else
                ' Keys are compared in lower case; the evaluated key's text is lower-cased here
                ' before it goes to FindRowCaseInsensitive or the pattern test below.
                searchTextLower = swvSearchText.ValString.ToLower()
            End If
        End If

        ' The index column comes from the table's CustomProperties, not from the expression. A
        ' Nothing or blank value is rejected, because VB string '=' treats Nothing as equal to
        ' String.Empty.
        Dim strIndexField As String = CStr(aLookupTable.CustomProperties.GetValueOrDefault("IndexField"))
        If strIndexField = String.Empty Then
            Return New SwVariant(SwVariantType.Error, String.Format("Lookup Table '{0}' does not have an Index Column defined'", strLookupTableName))
        End If

        ' Slots 3 and 4 are read from the nodes' raw values, not evaluated, so those children must
        ' carry the column name and the total flag directly.
        Dim strResultField As String = ParametersOneBased(3).NodeValue.ValString
        Dim xReturnAsTotal As Boolean = ParametersOneBased(4).NodeValue.ValBoolean
        ' The index column is checked here, before the empty-table test. The result column is
        ' checked only later, in single-row mode, and is not checked at all in total mode.
        If Not SwDataTable.HasColumn(aLookupTable.DataTable, strIndexField) Then
            Return New SwVariant(SwVariantType.Error, String.Format("Lookup Table '{0}' does not have column '{1}'", strLookupTableName, strIndexField))
        End If

        If aLookupTable.DataTable.Rows.Count = 0 Then
            Return New SwVariant(String.Empty)
        End If

        ' Single-row mode: the row returned by FindRowCaseInsensitive supplies the result, with
        ' the identifier-name key taking precedence over the evaluated key.
        If Not xReturnAsTotal Then
            Dim aDataRow As DataRow = Nothing
            If searchExpressionLower <> String.Empty Then
                'If we have an expression, evaluate that expression first
                aDataRow = aLookupTable.FindRowCaseInsensitive(strIndexField, searchExpressionLower, String.Empty)
            End If

            ' Falls back to the evaluated key when there was no name key or it matched nothing. If
            ' the key evaluated to an error, searchTextLower is still empty at this point.
            If aDataRow Is Nothing Then
                aDataRow = aLookupTable.FindRowCaseInsensitive(strIndexField, searchTextLower, String.Empty)
            End If

            If Not SwDataTable.HasColumn(aLookupTable.DataTable, strResultField) Then
                Return New SwVariant(SwVariantType.Error, String.Format("Lookup Table '{0}' does not have column '{1}'", strLookupTableName, strResultField))
            End If

            ' No matching row gives an empty string rather than an error, but only after the
            ' result column has been validated.
            If aDataRow Is Nothing Then
                Return New SwVariant(String.Empty)
            End If

            Return New SwVariant(aDataRow.Item(strResultField))
        End If

        'Return sum of all records that match search text
        Dim dblTotal As Double = 0

        'Do a like search
        Dim strTextLower As String
        ' Total mode scans every row. The index cell is read as text with empty fallbacks and
        ' lower-cased, so it compares against the lower-cased keys.
        For Each aRow As DataRow In aLookupTable.DataTable.Rows()
            Dim passesSearchText As Boolean = False
            strTextLower = aRow.GetStringValue(strIndexField, String.Empty, String.Empty).ToLower
            If searchTextIsEmpty Then
                passesSearchText = True
            Else
                ' AndAlso binds tighter than OrElse, so a row passes when the evaluated key is
                ' non-empty and matches, or when the name key is non-empty and matches. Each key
                ' is tested with SwString.StrLike, using the key with '*' appended as the pattern.
                If searchTextLower <> String.Empty AndAlso SwString.StrLike(strTextLower, searchTextLower & "*") OrElse
                    (searchExpressionLower <> String.Empty AndAlso SwString.StrLike(strTextLower, searchExpressionLower & "*")) Then
                    passesSearchText = True
                End If
            End If

            If Not passesSearchText Then
                Continue For
            End If

            ' Matching rows add their result cell through GetDoubleValue, with 0 passed as both
            ' fallback values.
            dblTotal += aRow.GetDoubleValue(strResultField, 0, 0)
        Next
        ' The sum is returned as a Double even when every added value is whole, unlike
        ' COLUMNTOTAL, which may narrow its total to Integer.
        Return New SwVariant(dblTotal)
    End Function

    ''' <summary>
    ''' Dispatches a built-in function by its upper-cased name, which is the node's value unless
    ''' strBifName is supplied. Nearly every branch first calls EvaluateBifCheckParameters with the
    ''' expected types; that call evaluates the children into swvParams, indexed from 1, and fills
    ''' strError on failure. A failure jumps to ExitError, which prefixes the function name, and a
    ''' name with no branch leaves swvResult Nothing and produces an 'Unknown Function' error.
    ''' </summary>
    Private Function EvaluateBif(evalParams As SwExpressionEvaluateParameters, Optional strBifName As String = "") As SwVariant
        Dim strError As String = String.Empty
        Dim swvResult As SwVariant = Nothing
        Dim swvParams As New SwVariantCollection

        If strBifName = String.Empty Then
            strBifName = NodeValue.ValString
        End If
        Select Case strBifName.ToUpper
            'Conversion functions
            Case "CSTR"
                ' Conversion functions do their work inside the parameter check. The single
                ' argument is cast to the target type there and the result is a clone of the
                ' converted value, so an unconvertible argument is reported as 'Invalid parameter
                ' #1'.
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = swvParams(1).Clone
            Case "CINT"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Integer}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = swvParams(1).Clone
            Case "CBOOL"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Boolean}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = swvParams(1).Clone
            Case "CDBL"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Double}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = swvParams(1).Clone
            Case "CDATE"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = swvParams(1).Clone
                'Number To Words functions
            Case "INTTOWORDS"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Integer}, swvParams, strError) Then
                    GoTo ExitError
                End If
                ' The integer is spelled out by SwNumberToText; STRINTTOWORDS below passes the
                ' text form to the string overload instead.
                swvResult = New SwVariant(SwNumberToText.ConvertNumberToWords(swvParams(1).ValInteger))
            Case "STRINTTOWORDS"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = New SwVariant(SwNumberToText.ConvertNumberToWords(swvParams(1).ValString))
            Case "IFDEFINT", "IFDEFSTR", "IFDEFDBL", "IFDEFDATE", "IFDEFBOOL"
                ' The IFDEF variants use the Identifier type, so a bare variable name is captured
                ' as text instead of being evaluated, and a missing variable cannot fail the check
                ' before the helper applies a default.
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Identifier}, swvParams, strError) Then
                    GoTo ExitError
                End If
                ' The full upper-cased name is passed so the helper can read the type suffix that
                ' follows the 'IFDEF' prefix.
                swvResult = EvaluateBifIfDef(strBifName.ToUpper, evalParams, swvParams)

            Case "UCASE"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = New SwVariant(swvParams(1).ValString.ToUpper)
            Case "LCASE"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = New SwVariant(swvParams(1).ValString.ToLower)
            Case "TRIM"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = New SwVariant(swvParams(1).ValString.Trim)
            Case "MID"
                Dim strResult As String
                ' MID uses VB's one-based Mid, so MID('abcdef', 2, 3) returns 'bcd'. A start below
                ' 1 makes Mid throw, and the exception text becomes the function error.
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String, SwVariantType.Integer, SwVariantType.Integer}, swvParams, strError) Then
                    GoTo ExitError
                End If
                Try
                    strResult = Mid(swvParams(1).ValString, swvParams(2).ValInteger, swvParams(3).ValInteger)
                    swvResult = New SwVariant(strResult)
                Catch ex As Exception
                    strError = ex.Message
                    GoTo ExitError
                End Try
            Case "LEFT"
                Dim strResult As String
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String, SwVariantType.Integer}, swvParams, strError) Then
                    GoTo ExitError
                End If
                Try
                    ' Left and Right return the whole string when the length exceeds it, so
                    ' LEFT('abc', 5) is 'abc'. A negative length throws and is reported through
                    ' the catch.
                    strResult = Left(swvParams(1).ValString, swvParams(2).ValInteger)
                    swvResult = New SwVariant(strResult)
                Catch ex As Exception
                    strError = ex.Message
                    GoTo ExitError
                End Try
            Case "RIGHT"
                Dim strResult As String
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String, SwVariantType.Integer}, swvParams, strError) Then
                    GoTo ExitError
                End If
                Try
                    strResult = Right(swvParams(1).ValString, swvParams(2).ValInteger)
                    swvResult = New SwVariant(strResult)
                Catch ex As Exception
                    strError = ex.Message
                    GoTo ExitError
                End Try
            Case "CHR"
                Dim strChar As String
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Integer}, swvParams, strError) Then
                    GoTo ExitError
                End If
                Try
                    ' Mod 256 folds codes of 256 and above into the range 0 to 255 before Chr, so
                    ' 321 Mod 256 = 65, giving 'A'.
                    strChar = CStr(Chr(swvParams(1).ValInteger Mod 256))
                    swvResult = New SwVariant(strChar)
                Catch ex As Exception
                    strError = ex.Message
                    GoTo ExitError
                End Try
            Case "ASC"
                Dim intChar As Integer
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                Try
                    intChar = 0
                    ' Only the first character is converted. An empty string yields 0 instead of
                    ' reaching Asc, which throws on an empty argument.
                    Dim strFirstChar = SwString.StrLeft(swvParams(1).ValString, 1)
                    If strFirstChar <> String.Empty Then
                        intChar = Asc(strFirstChar)
                    End If
                    swvResult = New SwVariant(intChar)
                Catch ex As Exception
                    strError = ex.Message
                    GoTo ExitError
                End Try
            Case "STARTSWITH"
                Dim blnStartsWith As Boolean
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String, SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                Try
                    ' StartsWith and EndsWith are called without a comparison argument, so they
                    ' use .NET's default culture-sensitive, case-sensitive matching.
                    blnStartsWith = swvParams(1).ValString.StartsWith(swvParams(2).ValString)
                    swvResult = New SwVariant(blnStartsWith)
                Catch ex As Exception
                    strError = ex.Message()
                    GoTo ExitError
                End Try
            Case "ENDSWITH"
                Dim blnEndsWith As Boolean
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String, SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                Try
                    blnEndsWith = swvParams(1).ValString.EndsWith(swvParams(2).ValString)
                    swvResult = New SwVariant(blnEndsWith)
                Catch ex As Exception
                    strError = ex.Message
                    GoTo ExitError
                End Try
            Case "CONTAINS"
                ' CONTAINS accepts any number of arguments by building one String type per child
                ' before the check. Argument 1 is a semicolon-separated set, and the result is
                ' True when any later argument equals a set entry ignoring case, so
                ' CONTAINS('Red;Blue', 'green', 'BLUE') is True and an empty set gives False.
                Dim paramTypes(ParametersOneBased.Count - 1) As SwVariantType
                For I = 1 To ParametersOneBased.Count
                    paramTypes(I - 1) = SwVariantType.String
                Next
                If Not EvaluateBifCheckParameters(evalParams, paramTypes, swvParams, strError) Then
                    GoTo ExitError
                End If

                Dim blnContains As Boolean = False
                If swvParams(1).ValString <> String.Empty Then
                    'Semicolon delimited - strList test set is in param 1
                    Dim testSet As List(Of String) = SwString.StrSplitToList(swvParams(1).ValString, ";")
                    For index = 2 To swvParams.Count
                        ' FirstOrDefault returns Nothing when no entry matches, so a non-Nothing
                        ' result means a match under ordinal, case-ignoring comparison.
                        If testSet.FirstOrDefault(Function(o) o.Equals(swvParams(index).ValString, StringComparison.OrdinalIgnoreCase)) IsNot Nothing Then
                            blnContains = True
                            Exit For
                        End If
                    Next
                End If

                swvResult = New SwVariant(blnContains)
            Case "SPLITLIST"
                ' SPLITLIST also takes a variable number of arguments, all as strings; arity
                ' defaults and delimiter keywords are handled in EvaluateBifSplitList.
                Dim paramTypes(ParametersOneBased.Count - 1) As SwVariantType
                For I = 1 To ParametersOneBased.Count
                    paramTypes(I - 1) = SwVariantType.String
                Next
                If Not EvaluateBifCheckParameters(evalParams, paramTypes, swvParams, strError) Then
                    GoTo ExitError
                End If

                swvResult = EvaluateBifSplitList(evalParams, swvParams)
            Case "LISTENTRY"
                ' LISTENTRY requires exactly six arguments in this order: two strings, an integer
                ' and three Booleans, which map positionally onto SwString.StrListEntry.
                Dim paramTypes(5) As SwVariantType
                paramTypes(0) = SwVariantType.String
                paramTypes(1) = SwVariantType.String
                paramTypes(2) = SwVariantType.Integer
                paramTypes(3) = SwVariantType.Boolean
                paramTypes(4) = SwVariantType.Boolean
                paramTypes(5) = SwVariantType.Boolean
                If Not EvaluateBifCheckParameters(evalParams, paramTypes, swvParams, strError) Then
                    GoTo ExitError
                End If

                Dim strListEntry As String
                Try
                    strListEntry = SwString.StrListEntry(swvParams(1).ValString, swvParams(2).ValString, swvParams(3).ValInteger, swvParams(4).ValBoolean, swvParams(5).ValBoolean, swvParams(6).ValBoolean)
                    swvResult = New SwVariant(strListEntry)
                Catch ex As Exception
                    strError = ex.Message
                    GoTo ExitError
                End Try
            Case "REPLACE"
                Dim strResult As String
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String, SwVariantType.String, SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                Try
                    ' VB Replace substitutes every occurrence of the second argument with the
                    ' third.
                    strResult = Replace(swvParams(1).ValString, swvParams(2).ValString, swvParams(3).ValString)
                    swvResult = New SwVariant(strResult)
                Catch ex As Exception
                    strError = ex.Message()
                    GoTo ExitError
                End Try
            Case "SQLSTR"
                Dim strResult As String
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                Try
                    ' The text is passed through SwString.StrSql, and any exception it raises
                    ' becomes the function error.
                    strResult = SwString.StrSql(swvParams(1).ValString)
                    swvResult = New SwVariant(strResult)
                Catch ex As Exception
                    strError = ex.Message()
                    GoTo ExitError
                End Try
            Case "FORMATPHONE"
                Dim strResult As String
                ' The argument count chooses the form. One argument formats with the extension
                ' flag False, and two arguments pass the Boolean through; any other count fails
                ' the two-argument check and reports the expected count.
                If ParametersOneBased.Count = 1 Then
                    If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String}, swvParams, strError) Then
                        GoTo ExitError
                    End If
                    'Trim the parameter before formatting as a phone number
                    strResult = SwString.StrFormatPhone(swvParams(1).ValString.Trim, False)
                    swvResult = New SwVariant(strResult)
                Else
                    If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String, SwVariantType.Boolean}, swvParams, strError) Then
                        GoTo ExitError
                    End If
                    'Formatphone() 2nd parameter of 'True' will always return an extension in the formatted phone number.  When set to 'False' no extension will be returned.
                    strResult = SwString.StrFormatPhone(swvParams(1).ValString.Trim, swvParams(2).ValBoolean)
                    swvResult = New SwVariant(strResult)
                End If

            Case "CHARINSET"

                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String, SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                ' CHARINSET is delegated to SwString.StrCharInSet with both strings as given.
                swvResult = New SwVariant(SwString.StrCharInSet(swvParams(1).ValString, swvParams(2).ValString))

            Case "INDEXOF"

                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String, SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                ' INDEXOF returns a zero-based position, so INDEXOF('hello', 'l') = 2, and it
                ' returns -1 when the second string does not occur.
                If swvParams(1).ValString.Contains(swvParams(2).ValString) Then
                    swvResult = New SwVariant(SwVariantType.Integer, swvParams(1).ValString.IndexOf(swvParams(2).ValString))
                Else
                    swvResult = New SwVariant(SwVariantType.Integer, -1)
                End If

            Case "LEN"

                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                ' LEN counts the characters of the string form, so a number argument is measured
                ' after its cast to String.
                swvResult = New SwVariant(SwVariantType.Integer, swvParams(1).ValString.Length)

            Case "STRCAT"
                ' STRCAT joins any number of arguments after casting each to String, so
                ' STRCAT('ab', 'cd', 'e') gives 'abcde'. With no arguments, the empty type array
                ' passes the check and the result is an empty string.
                Dim paramTypes(ParametersOneBased.Count - 1) As SwVariantType
                For I = 1 To ParametersOneBased.Count
                    paramTypes(I - 1) = SwVariantType.String
                Next
                If Not EvaluateBifCheckParameters(evalParams, paramTypes, swvParams, strError) Then
                    GoTo ExitError
                End If
                Dim strResult = String.Empty
                For I = 1 To ParametersOneBased.Count
                    strResult &= swvParams(I).ValString
                Next
                swvResult = New SwVariant(strResult)

            Case "IF", "IIF", "FOO"
                ' IF and IIF type their second and third arguments as None, meaning they are
                ' evaluated but not converted. Both branches are therefore evaluated by the check
                ' before the condition is tested, and the chosen value is cloned.
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Boolean, SwVariantType.None, SwVariantType.None}, swvParams, strError) Then
                    GoTo ExitError
                End If
                If swvParams(1).ValBoolean Then
                    swvResult = swvParams(2).Clone
                Else
                    swvResult = swvParams(3).Clone
                End If
            ' ISONEOF compares argument 1 with each later argument using VB string '=' and stops
            ' at the first match, so ISONEOF('b', 'a', 'b') is True; with only one argument the
            ' result is False.
            Case "ISONEOF"
                Dim paramTypes(ParametersOneBased.Count - 1) As SwVariantType
                For I = 1 To ParametersOneBased.Count
                    paramTypes(I - 1) = SwVariantType.String
                Next
                If Not EvaluateBifCheckParameters(evalParams, paramTypes, swvParams, strError) Then
                    GoTo ExitError
                End If
                Dim blnResult = False
                Dim strComparand As String = swvParams(1).ValString
                For I = 2 To swvParams.Count
                    If swvParams(I).ValString = strComparand Then
                        blnResult = True
                        Exit For
                    End If
                Next
                swvResult = New SwVariant(blnResult)
            ' OR and AND combine any number of Boolean arguments, all evaluated first with no
            ' short-circuit. From their starting values, OR() is False and AND() is True when
            ' called with no arguments, since an empty type array passes the count check.
            Case "OR"
                Dim paramTypes(ParametersOneBased.Count - 1) As SwVariantType
                For I = 1 To ParametersOneBased.Count
                    paramTypes(I - 1) = SwVariantType.Boolean
                Next
                If Not EvaluateBifCheckParameters(evalParams, paramTypes, swvParams, strError) Then
                    GoTo ExitError
                End If
                Dim xResult = False
                For I = 1 To swvParams.Count
                    xResult = xResult Or swvParams(I).ValBoolean
                Next
                swvResult = New SwVariant(xResult)
            Case "AND"
                Dim paramTypes(ParametersOneBased.Count - 1) As SwVariantType
                For I = 1 To ParametersOneBased.Count
                    paramTypes(I - 1) = SwVariantType.Boolean
                Next
                If Not EvaluateBifCheckParameters(evalParams, paramTypes, swvParams, strError) Then
                    GoTo ExitError
                End If
                Dim xResult = True
                For I = 1 To swvParams.Count
                    xResult = xResult And swvParams(I).ValBoolean
                Next
                swvResult = New SwVariant(xResult)
            Case "NOW"
                ' An empty type array makes the check require zero arguments, so NOW(1) is an
                ' arity error.
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = New SwVariant(Now)
            Case "UTCNOW"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = New SwVariant(System.DateTime.UtcNow)

            Case "LOOKUP"
                ' LOOKUP captures slots 1, 3 and 4 as names (the table, the search column and the
                ' result column). Slots 2 and 5, the value to find and the fallback, are evaluated
                ' without conversion.
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Identifier, SwVariantType.None, SwVariantType.Identifier, SwVariantType.Identifier, SwVariantType.None}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = EvaluateBifLookup(evalParams, swvParams)

            Case "COLUMNTOTAL"
                Dim paramTypes As SwVariantType()
                ' COLUMNTOTAL takes a table name, a column or expression, and an optional WHERE
                ' expression. Any count other than two is checked against the three-argument list,
                ' so its error reports three expected.
                If ParametersOneBased.Count = 2 Then
                    paramTypes = New SwVariantType() {SwVariantType.Identifier, SwVariantType.String}
                Else
                    paramTypes = New SwVariantType() {SwVariantType.Identifier, SwVariantType.String, SwVariantType.String}
                End If
                If Not EvaluateBifCheckParameters(evalParams, paramTypes, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = EvaluateColumnTotal(evalParams, swvParams)

            Case "COLUMNASSTRING"
                ' COLUMNASSTRING requires the table name, a column or expression, and the
                ' separator placed between row values.
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Identifier, SwVariantType.String, SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = EvaluateColumnAsString(evalParams, swvParams)

            Case "MERGEFLAGTEXT"
                ' MERGEFLAGTEXT takes, in order: the table name, the flag integer, the bit-number
                ' column name, the display-text column name and the output delimiter.
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Identifier, SwVariantType.Integer, SwVariantType.Identifier, SwVariantType.Identifier, SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = EvaluateBifMergeFlagText(evalParams, swvParams)

            Case "MAPTEXTLIST"
                ' MAPTEXTLIST takes, in order: the table name, the input text list, the text
                ' column name, the integer column name, the input delimiter, the output delimiter,
                ' and a flags integer whose bits 1 and 2 add leading and trailing output
                ' delimiters.
                If Not EvaluateBifCheckParameters(evalParams,
                    New SwVariantType() {SwVariantType.Identifier, SwVariantType.String, SwVariantType.Identifier, SwVariantType.Identifier, SwVariantType.String, SwVariantType.String, SwVariantType.Integer}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = EvaluateBifMapTextList(evalParams, swvParams)

            Case "CALL"
                ' CALL hands the unevaluated node and evalParams to the host's CustomBifCallback,
                ' so the callback decides how to evaluate the children. At least one child is
                ' required.
                If evalParams.CustomBifCallback IsNot Nothing Then
                    If ParametersOneBased.Count < 1 Then
                        swvResult = New SwVariant(SwVariantType.Error, "Incorrect number of parameters to CALL")
                    Else
                        swvResult = evalParams.CustomBifCallback.Invoke(Me, evalParams)
                    End If
                Else
                    swvResult = New SwVariant(SwVariantType.Error, "There are no CALL functions defined")
                End If

            Case "MAPVALUE"
                ' MAPVALUE and IFELSE type every argument as None, so all conditions and all
                ' result values are evaluated up front before the helper picks one.
                Dim paramTypes(ParametersOneBased.Count - 1) As SwVariantType
                For I = 1 To ParametersOneBased.Count
                    paramTypes(I - 1) = SwVariantType.None
                Next
                If Not EvaluateBifCheckParameters(evalParams, paramTypes, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = EvaluateBifMapValue(evalParams, swvParams)
            Case "IFELSE"
                Dim paramTypes(ParametersOneBased.Count - 1) As SwVariantType
                For I = 1 To ParametersOneBased.Count
                    paramTypes(I - 1) = SwVariantType.None
                Next
                If Not EvaluateBifCheckParameters(evalParams, paramTypes, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = EvaluateBifIfElse(evalParams, swvParams)
            Case "ABS"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Double}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = New SwVariant(Math.Abs(swvParams(1).ValDouble))
            Case "SQRT"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Double}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = New SwVariant(Math.Sqrt(swvParams(1).ValDouble))
            Case "AVERAGE", "MIN", "MAX", "SUM"
                ' The explicit count test matters because a zero-argument call would build an
                ' empty type array that the parameter check accepts, and AVERAGE would then
                ' compute 0 / 0.
                If ParametersOneBased.Count < 1 Then
                    strError = "at least one parameter must be passed"
                    GoTo ExitError
                End If
                Dim paramTypes As New List(Of SwVariantType)(swvParams.Count)

                For I = 1 To ParametersOneBased.Count
                    paramTypes.Add(SwVariantType.Double)
                Next
                If Not EvaluateBifCheckParameters(evalParams, paramTypes.ToArray, swvParams, strError) Then
                    GoTo ExitError
                End If
                Select Case strBifName.ToUpper
                    ' SUM and AVERAGE share the running total. AVERAGE(2, 4, 9) adds up to 15 and
                    ' divides by the argument count, 3, giving 5.
                    Case "AVERAGE", "SUM"
                        Dim dblTotal As Double = 0
                        For I = 1 To swvParams.Count
                            dblTotal += swvParams(I).ValDouble
                        Next
                        If strBifName.ToUpper = "SUM" Then
                            swvResult = New SwVariant(dblTotal)
                            GoTo ExitProcedure
                        End If
                        swvResult = New SwVariant(dblTotal / swvParams.Count)
                        GoTo ExitProcedure
                    Case "MIN"
                        ' MIN starts from Double.MaxValue and MAX from Double.MinValue, so the
                        ' first argument replaces the starting value.
                        Dim dblMin As Double = Double.MaxValue
                        For I = 1 To swvParams.Count
                            dblMin = Math.Min(dblMin, swvParams(I).ValDouble)
                        Next
                        swvResult = New SwVariant(dblMin)
                        GoTo ExitProcedure
                    Case "MAX"
                        Dim dblMax As Double = Double.MinValue
                        For I = 1 To swvParams.Count
                            dblMax = Math.Max(dblMax, swvParams(I).ValDouble)
                        Next
                        swvResult = New SwVariant(dblMax)
                        GoTo ExitProcedure
                End Select
            Case "ROUND"
                If ParametersOneBased.Count = 1 Then
                    If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Double}, swvParams, strError) Then
                        GoTo ExitError
                    End If
                    ' Math.Round without a mode rounds halves to the nearest even number, so
                    ' ROUND(2.5) is 2 and ROUND(3.5) is 4. The two-argument form keeps the given
                    ' number of decimals under the same rule.
                    swvResult = New SwVariant(Math.Round(swvParams(1).ValDouble))
                Else
                    If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Double, SwVariantType.Integer}, swvParams, strError) Then
                        GoTo ExitError
                    End If
                    swvResult = New SwVariant(Math.Round(swvParams(1).ValDouble, swvParams(2).ValInteger))
                End If
            Case "CEILING", "ROUNDUP"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Double}, swvParams, strError) Then
                    GoTo ExitError
                End If
                ' Ceiling rounds toward positive infinity, so CEILING(2.1) is 3 and CEILING(-2.1)
                ' is -2. FLOOR goes the other way, so FLOOR(-2.1) is -3.
                swvResult = New SwVariant(Math.Ceiling(swvParams(1).ValDouble))
            Case "FLOOR", "ROUNDDOWN"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Double}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = New SwVariant(Math.Floor(swvParams(1).ValDouble))
            Case "DATE"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Integer, SwVariantType.Integer, SwVariantType.Integer}, swvParams, strError) Then
                    GoTo ExitError
                End If
                Try
                    ' DATE(year, month, day) builds a date. An out-of-range part such as month 13
                    ' makes the constructor throw, and its message becomes the error.
                    swvResult = New SwVariant(New Date(swvParams(1).ValInteger, swvParams(2).ValInteger, swvParams(3).ValInteger))
                Catch ex As Exception
                    strError = ex.Message
                    GoTo ExitError
                End Try
            Case "TODAY"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = New SwVariant(System.DateTime.Today)
            Case "YESTERDAY"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = New SwVariant(System.DateTime.Today.AddDays(-1))
            Case "MONTHSTART"
                ' MONTHSTART accepts two forms, tried in order: (year, month) builds the first of
                ' that month; otherwise a single date argument is moved to the first of its month.
                ' If neither check passes, the error text left by the last attempt is reported.
                If EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Integer, SwVariantType.Integer}, swvParams, strError) Then
                    Try
                        swvResult = New SwVariant(New Date(swvParams(1).ValInteger, swvParams(2).ValInteger, 1))
                    Catch ex As Exception
                        strError = ex.Message
                        GoTo ExitError
                    End Try
                    GoTo ExitProcedure
                End If
                'MONTHSTART(Date)
                If EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime}, swvParams, strError) Then
                    swvResult = New SwVariant(New Date(swvParams(1).ValDateTime.Year, swvParams(1).ValDateTime.Month, 1))
                    GoTo ExitProcedure
                End If
                GoTo ExitError
            Case "MONTHEND"
                Dim intYear As Integer = 0
                Dim intMonth As Integer = 0
                ' MONTHEND accepts (year, month) or a single date, tried in that order. Both forms
                ' yield a year and month that the code below turns into the month's last day.
                If EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Integer, SwVariantType.Integer}, swvParams, strError) Then
                    intYear = swvParams(1).ValInteger
                    intMonth = swvParams(2).ValInteger
                ElseIf EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime}, swvParams, strError) Then
                    intYear = swvParams(1).ValDateTime.Year
                    intMonth = swvParams(1).ValDateTime.Month
                Else
                    'Unknown operation
                    GoTo ExitError
                End If
                ' The last day of a month is the first of the next month minus one day. December
                ' is rewritten as month 0 of the following year, so intMonth + 1 becomes January:
                ' year Y, month 12 gives January 1 of Y+1 minus a day, which is December 31 of Y.
                If intMonth = 12 Then
                    intMonth = 0
                    intYear += 1
                End If
                Try
                    swvResult = New SwVariant(New Date(intYear, intMonth + 1, 1).AddDays(-1))
                Catch ex As Exception
                    strError = ex.Message
                    GoTo ExitError
                End Try
            Case "ADDMONTHS"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime, SwVariantType.Integer}, swvParams, strError) Then
                    GoTo ExitError
                End If
                ' AddMonths keeps the day where possible and otherwise clamps to the month's last
                ' day, so the 31st plus one month lands on the 30th or earlier.
                swvResult = New SwVariant(swvParams(1).ValDateTime.AddMonths(swvParams(2).ValInteger))

            Case "ADDDAYS"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime, SwVariantType.Double}, swvParams, strError) Then
                    GoTo ExitError
                End If
                ' ADDDAYS takes a Double, so fractions add time: 0.5 adds twelve hours.
                swvResult = New SwVariant(swvParams(1).ValDateTime.AddDays(swvParams(2).ValDouble))
            Case "ADDYEARS"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime, SwVariantType.Integer}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = New SwVariant(swvParams(1).ValDateTime.AddYears(swvParams(2).ValInteger))
            Case "DAYOFWEEK"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime}, swvParams, strError) Then
                    GoTo ExitError
                End If
                ' DAYOFWEEK returns the weekday's full name in the current culture, not a number.
                swvResult = New SwVariant(swvParams(1).ValDateTime.ToString("dddd", System.Globalization.CultureInfo.CurrentCulture))
            Case "MONTHNAME"
                Dim blnIsAbbreviated As Boolean
                Dim strFormat As String
                ' With a second Boolean, MONTHNAME picks 'MMM' (abbreviated) or 'MMMM' (full
                ' name); the one-argument form gives the full name.
                If EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime, SwVariantType.Boolean}, swvParams, strError) Then
                    blnIsAbbreviated = swvParams(2).ValBoolean
                    strFormat = SwString.IIf(blnIsAbbreviated, "MMM", "MMMM")
                    swvResult = New SwVariant(swvParams(1).ValDateTime.ToString(strFormat, System.Globalization.CultureInfo.CurrentCulture))
                    GoTo ExitProcedure
                End If
                If EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime}, swvParams, strError) Then
                    swvResult = New SwVariant(swvParams(1).ValDateTime.ToString("MMMM", System.Globalization.CultureInfo.CurrentCulture))
                    GoTo ExitProcedure
                End If
                GoTo ExitError
            Case "GETYEAR"
                If EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime}, swvParams, strError) Then
                    ' GETYEAR with a date returns that date's year; with no arguments it returns
                    ' the current local year.
                    swvResult = New SwVariant(swvParams(1).ValDateTime.Year)
                    GoTo ExitProcedure
                End If
                If EvaluateBifCheckParameters(evalParams, New SwVariantType() {}, swvParams, strError) Then
                    swvResult = New SwVariant(System.DateTime.Now.Year)
                    GoTo ExitProcedure
                End If
                GoTo ExitError
            Case "DATEUTCTOLOCAL"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime}, swvParams, strError) Then
                    GoTo ExitError
                End If
                Dim dtUtc = swvParams(1).ValDateTime
                ' ToLocalTime and ToUniversalTime depend on the value's DateTime.Kind. An
                ' Unspecified value is treated as UTC by ToLocalTime and as local by
                ' ToUniversalTime, and a value already of the target kind is returned unchanged.
                swvResult = New SwVariant(swvParams(1).ValDateTime.ToLocalTime)
            Case "DATELOCALTOUTC"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime}, swvParams, strError) Then
                    GoTo ExitError
                End If
                Dim dtLocal = swvParams(1).ValDateTime
                swvResult = New SwVariant(swvParams(1).ValDateTime.ToUniversalTime)

            Case "FORMATNUMBER"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Double, SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                ' The format string is a .NET numeric format applied in the current culture, so
                ' 1234.5 with '0.00' gives '1234.50' where the culture uses a period as the
                ' decimal separator.
                swvResult = New SwVariant(swvParams(1).ValDouble.ToString(swvParams(2).ValString))

            Case "FORMATDATE"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime, SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If

                ' A value that SwDate.IsEmptyDate accepts is rendered as an empty string instead
                ' of being formatted.
                If (SwDate.IsEmptyDate(swvParams(1).ValDateTime)) Then
                    swvResult = New SwVariant(String.Empty)
                    GoTo ExitProcedure
                End If
                swvResult = New SwVariant(swvParams(1).ValDateTime.ToString(swvParams(2).ValString))
            Case "PARSEDATE"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String, SwVariantType.String}, swvParams, strError) Then
                    GoTo ExitError
                End If
                ' BifParseDate reports through the ByRef strError, so a non-empty message after
                ' the call is the failure signal.
                Dim dtResult As DateTime = BifParseDate(swvParams(1).ValString, swvParams(2).ValString, strError)
                If strError <> String.Empty Then GoTo ExitError
                swvResult = New SwVariant(dtResult)
            Case "ISEMPTYDATE"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = New SwVariant(SwDate.IsEmptyDate(swvParams(1).ValDateTime))
            Case "ISNOTEMPTYDATE"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = New SwVariant(SwDate.IsNotEmptyDate(swvParams(1).ValDateTime))
            Case "DAYSBETWEEN"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime, SwVariantType.DateTime}, swvParams, strError) Then
                    GoTo ExitError
                End If
                'Ignore time portion of date
                Dim dtFirst As DateTime = swvParams(1).ValDateTime.Date
                Dim dtSecond As DateTime = swvParams(2).ValDateTime.Date
                ' DAYSBETWEEN compares calendar dates only, and an empty date on either side gives
                ' 0. The result is second minus first, so the 10th to the 13th of a month is 3,
                ' and the reverse order is -3.
                If SwDate.IsEmptyDate(dtFirst) OrElse SwDate.IsEmptyDate(dtSecond) Then
                    swvResult = New SwVariant(0)
                    GoTo ExitProcedure
                End If

                Dim intResult As Integer
                Try
                    intResult = CInt(Int((dtSecond - dtFirst).TotalDays))
                Catch
                    intResult = 0
                End Try
                swvResult = New SwVariant(intResult)
                GoTo ExitProcedure
            Case "DATEDIFF"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.String, SwVariantType.DateTime, SwVariantType.DateTime}, swvParams, strError) Then
                    GoTo ExitError
                End If
                Dim strDatePart As String = swvParams(1).ValString
                ' The first argument names a DateInterval member, parsed by SwEnum with Day given
                ' as the fallback. VB DateDiff then counts interval boundaries crossed, with
                ' Sunday as the first weekday and the week containing January 1 as week 1, so
                ' 'Month' from the 31st of one month to the 1st of the next is 1.
                Dim eDateInterval As DateInterval = SwEnum(Of DateInterval).Parse(strDatePart, DateInterval.Day)
                'Ignore time portion of date
                Dim dtFirst As DateTime = swvParams(2).ValDateTime.Date
                Dim dtSecond As DateTime = swvParams(3).ValDateTime.Date
                swvResult = New SwVariant(DateAndTime.DateDiff(eDateInterval, dtFirst, dtSecond, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1))

            Case "DATEPART"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime}, swvParams, strError) Then
                    GoTo ExitError
                End If
                ' DATEPART keeps only the date, with the time set to midnight. TIMEPART returns
                ' the time of day as a fraction of a day, so 06:00 gives 0.25.
                swvResult = New SwVariant(swvParams(1).ValDateTime.Date)
            Case "TIMEPART"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.DateTime}, swvParams, strError) Then
                    GoTo ExitError
                End If
                swvResult = New SwVariant(swvParams(1).ValDateTime.TimeOfDay.TotalDays)

            Case "BITAND", "BITOR", "BITXOR"
                ' The bitwise functions fold left over two or more integer arguments. BITAND(12,
                ' 10, 8) computes 12 And 10 = 8, then 8 And 8 = 8; BITOR(1, 2, 4) is 7, and
                ' BITXOR(5, 3) is 6.
                If ParametersOneBased.Count < 2 Then
                    strError = "Parameter list must consist of at least two values"
                    GoTo ExitError
                End If
                ' The operation is chosen once as a lambda, so the folding loop below is shared by
                ' all three names.
                Dim xBw As Func(Of Integer, Integer, Integer) = Nothing
                Select Case strBifName.ToUpper
                    Case "BITAND"
                        xBw = Function(i1, i2) i1 And i2
                    Case "BITOR"
                        xBw = Function(i1, i2) i1 Or i2
                    Case "BITXOR"
                        xBw = Function(i1, i2) i1 Xor i2
                End Select
                If xBw Is Nothing Then
                    strError = "No bitwise function selected"
                    GoTo ExitError
                End If
                Dim paramTypes(ParametersOneBased.Count - 1) As SwVariantType
                For I = 1 To ParametersOneBased.Count
                    paramTypes(I - 1) = SwVariantType.Integer
                Next
                If Not EvaluateBifCheckParameters(evalParams, paramTypes, swvParams, strError) Then
                    GoTo ExitError
                End If
                Dim intResult As Integer = swvParams(1).ValInteger
                For I = 2 To swvParams.Count
                    intResult = xBw(intResult, swvParams(I).ValInteger)
                Next
                swvResult = New SwVariant(intResult)
            Case "BITNOT"
                If Not EvaluateBifCheckParameters(evalParams, New SwVariantType() {SwVariantType.Integer}, swvParams, strError) Then
                    GoTo ExitError
                End If
                ' Not on an Integer flips every bit in two's complement, so BITNOT(0) is -1 and
                ' BITNOT(5) is -6.
                swvResult = New SwVariant(Not swvParams(1).ValInteger)
            Case Else
                'Unknown function
        End Select

        ' Reached when no branch assigned a result, which covers unknown names and a helper that
        ' returned Nothing.
        If swvResult Is Nothing Then
            swvResult = New SwVariant(SwVariantType.Error, "Unknown Function '" & strBifName & "'")
        End If
' Branches that have already set their result jump here directly, skipping the unknown-name test.
ExitProcedure:
        Return swvResult

' Every parameter-check or conversion failure lands here with strError holding the detail, and is
' wrapped with the function name into an Error variant.
ExitError:
        Return New SwVariant(SwVariantType.Error, "Error in function '" & strBifName & "': " & strError)
    End Function

    ''' <summary>
    ''' Validates arity and turns the children into argument values. The child count must equal the
    ''' number of types exactly; then each child is handled in order and appended to swvParamValues,
    ''' so the caller's collection is indexed from 1 in parameter order. None means evaluate without
    ''' conversion, Identifier means take the child's name, and any other type means cast with
    ''' CastTo; the method returns False with strError set on the first failure, leaving earlier
    ''' values already appended.
    ''' </summary>
    Public Function EvaluateBifCheckParameters(evalParams As SwExpressionEvaluateParameters, vtParamTypes() As SwVariantType, swvParamValues As SwVariantCollection, ByRef strError As String) As Boolean
        If ParametersOneBased.Count <> vtParamTypes.Length Then
            ' The message states both the expected count and the count found.
            strError = "Expecting " & vtParamTypes.Length.ToString & " parameter" & SwString.StrPlural(vtParamTypes.Length) & ", found " & ParametersOneBased.Count.ToString
            Return False
        End If

        Dim swResult As SwVariant
        For I = 1 To vtParamTypes.Length
            Dim vtParamType As SwVariantType = vtParamTypes(I - 1)
            Dim node As SwExpressionNode = ParametersOneBased(I)
            If vtParamType = SwVariantType.Identifier Then
                If node.NodeType = SwExpressionNodeType.Identifier Then
                    ' A bare identifier child is captured by name as an Identifier variant and
                    ' never evaluated, so the helpers receive the table, column or variable name
                    ' itself.
                    swvParamValues.Add(New SwVariant(SwVariantType.Identifier, node.NodeValue.ValString))
                Else
                    'Evaluate the parameter and use its text as the identifier
                    swResult = node.Evaluate(evalParams)
                    ' Any other child is evaluated and cast to String, which lets an expression
                    ' compute the name, for instance a string constant naming the lookup table.
                    swResult = swResult.CastTo(SwVariantType.String, strError)

                    ' An Error result, whether from evaluation or from the cast, has its message
                    ' copied into strError. The test below then treats any non-empty strError as
                    ' failure and numbers the parameter from 1.
                    If swResult.VariantType = SwVariantType.Error Then strError = swResult.ValString
                    If strError <> "" Then
                        strError = "Invalid parameter #" & I & ": " & strError
                        Return False
                    End If

                    swvParamValues.Add(New SwVariant(SwVariantType.Identifier, swResult.ValString))
                End If
            Else
                'Evaluate the parameter
                swResult = node.Evaluate(evalParams)

                ' None skips conversion, so the evaluated value keeps its own type.
                If vtParamType <> SwVariantType.None Then
                    'If there is a specific parameter type required, then try to convert it
                    swResult = swResult.CastTo(vtParamType, strError)
                End If

                If swResult.VariantType = SwVariantType.Error Then strError = swResult.ValString
                If strError <> "" Then
                    strError = "Invalid parameter #" & I & ": " & strError
                    Return False
                End If

                swvParamValues.Add(swResult)
            End If
        Next
        ' Every child has been handled, so swvParamValues now holds one entry per child.
        Return True
    End Function

    ''' <summary>
    ''' Looks the name up with GetSymbolValue and picks the type from the function name's suffix:
    ''' Mid(name, 6) drops the five-letter 'IFDEF' prefix, so 'IFDEFDATE' yields 'DATE'. An Error
    ''' result produces that type's default, and any other result is cast to the type.
    ''' </summary>
    Private Function EvaluateBifIfDef(strBifName As String, evalParams As SwExpressionEvaluateParameters, swvParamValues As SwVariantCollection) As SwVariant
        'Evaluate the variable.  If it exists, then it will be of that type.
        'However, if the variable does not exist, then it will be an error variant, which could be converting to the parameter type.
        '
        'So, try to find the variable in the symbol table without any warnings.  If the variable does not exist, then we can check what type the
        'variable is supposed to be, and return the default variant value.

        Dim strError As String = String.Empty

        ' Slot 1 holds the variable name captured by the Identifier-typed parameter check.
        Dim strVariableName As String = swvParamValues(1).ValString

        Dim swvResult = evalParams.GetSymbolValue(strVariableName)

        ' An Error result, whatever its cause, is taken as 'not defined', and the type's default
        ' is returned without the error text.
        If swvResult.VariantType = SwVariantType.Error Then
            'Symbol table value variable does not exist, so need the default value
            Select Case Mid(strBifName, 6).ToUpper
                Case "INT"
                    ' The defaults are 0, 0.0, SwDate.EmptyDate, False and the empty string for
                    ' INT, DBL, DATE, BOOL and STR respectively.
                    Return New SwVariant(0)
                Case "DBL"
                    Return New SwVariant(0R)
                Case "DATE"
                    Return New SwVariant(SwDate.EmptyDate)
                Case "BOOL"
                    Return New SwVariant(False)
                Case "STR"
                    Return New SwVariant(String.Empty)
                Case Else
                    'Not sure
            End Select
        Else
            'We have found the symbol table value, so convert it to the
            'proper parameter type
            Select Case Mid(strBifName, 6).ToUpper
                Case "INT"
                    Return swvResult.CastTo(SwVariantType.Integer)
                Case "DBL"
                    Return swvResult.CastTo(SwVariantType.Double)
                Case "DATE"
                    Return swvResult.CastTo(SwVariantType.DateTime)
                Case "BOOL"
                    Return swvResult.CastTo(SwVariantType.Boolean)
                Case "STR"
                    Return swvResult.CastTo(SwVariantType.String)
                Case Else
                    'We should never get here
            End Select
        End If

        ' Reached only for a suffix outside the five handled; EvaluateBif then reports the Nothing
        ' as an unknown function.
        Return Nothing
    End Function

    ''' <summary>
    ''' Finds the row whose search column matches the lookup value through SwLookupTable.FindRow and
    ''' returns that row's result column. Both column names are validated first. When no row
    ''' matches, a clone of the fallback argument is returned, tagged with a LookupValueNotFound
    ''' warning that records the searched value as text.
    ''' </summary>
    Private Function EvaluateBifLookup(evalParams As SwExpressionEvaluateParameters, swvParamValues As SwVariantCollection) As SwVariant
        Dim strError As String = String.Empty

        Dim strLookupTableName As String = swvParamValues(1).ValString
        Dim aLookupTable As SwLookupTable = Nothing
        aLookupTable = evalParams.GetLookupTable(strLookupTableName)
        If aLookupTable Is Nothing Then
            strError = "Cannot find lookup table '" & strLookupTableName & "'"
            GoTo ExitError
        End If

        Dim strColumnName As String = swvParamValues(3).ValString
        If Not aLookupTable.DataTable.Columns.Contains(strColumnName) Then
            strError = "Cannot find search column '" & strColumnName & "' in lookup table '" & strLookupTableName & "'"
            GoTo ExitError
        End If

        'Validate the "result" field exists in the lookup table
        Dim strResultColumnName As String = swvParamValues(4).ValString
        If Not aLookupTable.DataTable.Columns.Contains(strResultColumnName) Then
            strError = "Cannot find result column '" & strResultColumnName & "' in lookup table '" & strLookupTableName & "'"
            GoTo ExitError
        End If

        ' The raw object inside the variant is passed to FindRow, so the search uses the
        ' underlying value rather than its ValString text.
        Dim lookupValue As Object = swvParamValues(2).Value

        'We use strict comparison since we must have an exact lookup
        Dim aDataRow As DataRow = aLookupTable.FindRow(strColumnName, lookupValue, strError)
        ' FindRow can fail with a message, which is distinct from simply finding no row.
        If strError <> "" Then GoTo ExitError
        If aDataRow Is Nothing Then
            ' The fallback is cloned before the warning fields are set, so the warning is attached
            ' to the copy rather than to slot 5.
            Dim lookupNotFoundVariant As SwVariant = swvParamValues(5).Clone
            lookupNotFoundVariant.WarningType = SwVariantWarningType.LookupValueNotFound
            lookupNotFoundVariant.WarningInfo = New SwVariantWarningInfo()
            lookupNotFoundVariant.WarningInfo.LookupValueNotFound = CStr(lookupValue)
            Return lookupNotFoundVariant
        End If
        Return New SwVariant(aDataRow.Item(strResultColumnName))

ExitError:
        Return New SwVariant(SwVariantType.Error, "Error in function LOOKUP: " & strError)
    End Function

    ''' <summary>
    ''' Sums one column, or one expression per row, over a lookup table, optionally filtered by a
    ''' WHERE expression given as text. Slot 2 is first tried as a column name; if the table has no
    ''' such column, it is parsed with SwExpression.Parse and evaluated for each row. Both the
    ''' filter and the value expression see the current row through evalParams.SymbolTableDataRow,
    ''' which is assigned per row and not restored afterwards.
    ''' </summary>
    Private Function EvaluateColumnTotal(evalParams As SwExpressionEvaluateParameters, swvParamValues As SwVariantCollection) As SwVariant
        Dim strError As String = String.Empty

        Dim strLookupTableName As String = swvParamValues(1).ValString

        Dim aLookupTable As SwLookupTable = Nothing
        aLookupTable = evalParams.GetLookupTable(strLookupTableName)
        If aLookupTable Is Nothing Then
            strError = "Cannot find lookup table or view '" & strLookupTableName & "'"
            GoTo ExitError
        End If

        'Check for a 'WHERE' expression
        Dim expressionNode As SwExpressionNode = Nothing
        ' The filter is parsed once, before any row is visited. A blank third argument means no
        ' filter, and a parse error stops the call with the expression quoted in the message.
        If swvParamValues.Count >= 3 Then
            Dim strWhereExpression As String = swvParamValues(3).ValString
            If strWhereExpression <> String.Empty Then
                expressionNode = SwExpression.Parse(strWhereExpression, strError)
                If strError <> String.Empty Then
                    strError = String.Format("Unable to evaluate expression '{0}': {1}", strWhereExpression, strError)
                    GoTo ExitError
                End If
            End If
        End If

        Dim aDataTable As DataTable = aLookupTable.DataTable

        Dim dblTotal As Double = 0
        Dim strSearchText As String = swvParamValues(2).ValString

        'check the columns

        If aLookupTable.DataTable.Columns.Contains(strSearchText) Then
            ' Column path: rows that fail the filter are skipped, and the others add their cell
            ' through GetDoubleValue with 0 fallbacks.
            For Each aDataRow As DataRow In aDataTable.Rows
                If expressionNode IsNot Nothing Then
                    evalParams.SymbolTableDataRow = aDataRow
                    Dim swvResult As SwVariant = expressionNode.Evaluate(evalParams)
                    ' The filter result is cast to Boolean, and only a False value skips the row.
                    swvResult = swvResult.CastTo(SwVariantType.Boolean)

                    If swvResult.ValBoolean = False Then
                        'Skip this row
                        Continue For
                    End If
                End If
                dblTotal += aDataRow.GetDoubleValue(strSearchText, 0, 0)
            Next
        Else
            ' Expression path: the text is parsed once and the tree is reused for every row. The
            ' row is assigned to SymbolTableDataRow again before each evaluation, because the
            ' filter step sets it only when a filter exists.
            Dim semanticTree As SwExpressionNode = SwExpression.Parse(strSearchText, strError)
            If strError <> String.Empty Then
                strError = String.Format("Unable to evaluate expression '{0}': {1}", strSearchText, strError)
                GoTo ExitError
            End If
            For Each aDataRow As DataRow In aDataTable.Rows
                If expressionNode IsNot Nothing Then
                    evalParams.SymbolTableDataRow = aDataRow
                    Dim swvResult As SwVariant = expressionNode.Evaluate(evalParams)
                    swvResult = swvResult.CastTo(SwVariantType.Boolean)

                    If swvResult.ValBoolean = False Then
                        'Skip this row
                        Continue For
                    End If
                End If
                evalParams.SymbolTableDataRow = aDataRow
                Dim swvResult2 As SwVariant = semanticTree.Evaluate(evalParams)
                ' Each row's expression value is cast to Double before it is added.
                swvResult2 = swvResult2.CastTo(SwVariantType.Double)
                dblTotal += swvResult2.ValDouble
            Next
        End If

        ' When SwDouble.CanCastToIntegerWithoutLoss accepts the total, it is returned as an
        ' Integer through CInt; otherwise the Double is returned.
        If SwDouble.CanCastToIntegerWithoutLoss(dblTotal) Then
            Return New SwVariant(CInt(dblTotal))
        End If
        Return New SwVariant(dblTotal)

ExitError:
        Return New SwVariant(SwVariantType.Error, "Error in function ColumnTotal: " & strError)
    End Function

    ''' <summary>
    ''' Joins one column, or one expression per row, across every row of a lookup table with a
    ''' separator. As in COLUMNTOTAL, slot 2 is a column name if the table has that column;
    ''' otherwise it is parsed as an expression, evaluated with SymbolTableDataRow set to each row,
    ''' and cast to String. There is no filter argument.
    ''' </summary>
    Private Function EvaluateColumnAsString(evalParams As SwExpressionEvaluateParameters, swvParamValues As SwVariantCollection) As SwVariant
        Dim strError As String = String.Empty

        Dim strLookupTableName As String = swvParamValues(1).ValString

        Dim aLookupTable As SwLookupTable = Nothing
        aLookupTable = evalParams.GetLookupTable(strLookupTableName)
        If aLookupTable Is Nothing Then
            strError = "Cannot find lookup table or view '" & strLookupTableName & "'"
            GoTo ExitError
        End If

        Dim dblTotal As Double = 0
        Dim strColumnOrExpression As String = swvParamValues(2).ValString
        Dim strSeparator As String = swvParamValues(3).ValString

        Dim sb As New StringBuilder()

        'check the columns
        If aLookupTable.DataTable.Columns.Contains(strColumnOrExpression) Then
            For Each aDataRow As DataRow In aLookupTable.DataTable.Rows
                ' The separator is added only once the builder has text, so leading empty values
                ' add nothing: values '', 'a' and 'b' with ',' give 'a,b'.
                If sb.Length > 0 Then
                    sb.Append(strSeparator)
                End If
                sb.Append(aDataRow.GetStringValue(strColumnOrExpression, String.Empty, String.Empty))
            Next
        Else
            Dim semanticTree As SwExpressionNode = SwExpression.Parse(strColumnOrExpression, strError)
            If strError <> String.Empty Then
                strError = String.Format("Unable to evaluate expression '{0}': {1}", strColumnOrExpression, strError)
                GoTo ExitError
            End If
            For Each aDataRow As DataRow In aLookupTable.DataTable.Rows
                evalParams.SymbolTableDataRow = aDataRow
                Dim swvResult As SwVariant = semanticTree.Evaluate(evalParams)
                swvResult = swvResult.CastTo(SwVariantType.String)
                If sb.Length > 0 Then
                    sb.Append(strSeparator)
                End If
                ' The expression's value for this row is appended as text.
                sb.Append(swvResult.ValString)
            Next
        End If

        Return New SwVariant(sb.ToString())

ExitError:
        Return New SwVariant(SwVariantType.Error, "Error in function ColumnAsString: " & strError)
    End Function

    ''' <summary>
    ''' Turns a bit mask into display text. For each set bit from 0 through 31, it finds the row
    ''' whose bit-number column equals the bit index and appends that row's display text, joined by
    ''' the delimiter. Flags 5 has bits 0 and 2 set, so it gives the texts of the rows numbered 0
    ''' and 2 in that order; bits with no matching row add nothing.
    ''' </summary>
    Private Function EvaluateBifMergeFlagText(evalParams As SwExpressionEvaluateParameters, swvParamValues As SwVariantCollection) As SwVariant
        Dim strError As String = String.Empty
        Dim strLookupTableName As String = swvParamValues(1).ValString

        Dim aLookupTable As SwLookupTable = evalParams.GetLookupTable(strLookupTableName)
        If aLookupTable Is Nothing Then
            strError = "Cannot find lookup table '" & strLookupTableName & "'"
            GoTo ExitError
        End If
        Dim strBitNumberColumnName As String = swvParamValues(3).ValString
        If Not aLookupTable.DataTable.Columns.Contains(strBitNumberColumnName) Then
            strError = "Cannot find Bit Number column '" & strBitNumberColumnName & "' in lookup table '" & strLookupTableName & "'"
            GoTo ExitError
        End If

        'Validate the "result" field exists in the lookup table
        Dim strDisplayTextColumnName As String = swvParamValues(4).ValString
        If Not aLookupTable.DataTable.Columns.Contains(strDisplayTextColumnName) Then
            strError = "Cannot find Display Text column '" & strDisplayTextColumnName & "' in lookup table '" & strLookupTableName & "'"
            GoTo ExitError
        End If

        Dim intFlags As Integer = swvParamValues(2).ValInteger
        Dim strDelimiter As String = swvParamValues(5).ValString
        Dim strResult As String = String.Empty
        For I = 0 To 31
            ' Bits are visited from index 0 upward, so the output follows bit order, not table
            ' order.
            If SwInteger.GetBit(intFlags, I) Then
                'Bit is set, find the list entry
                Dim aDataRow As DataRow = aLookupTable.FindRow(strBitNumberColumnName, I, strError)
                If strError <> "" Then GoTo ExitError

                If aDataRow IsNot Nothing Then
                    If strResult <> String.Empty Then
                        strResult &= strDelimiter
                    End If
                    strResult &= SwDataRow.GetStringValue(aDataRow, strDisplayTextColumnName, "", "")
                End If
            End If
        Next

        Return New SwVariant(strResult)

ExitError:
        Return New SwVariant(SwVariantType.Error, "Error in function MERGEFLAGTEXT: " & strError)
    End Function

    ''' <summary>
    ''' Translates a delimited list of text values into their integer codes from a lookup table.
    ''' Entries are split on the input delimiter, trimmed, matched in the text column, and their
    ''' integer-column values joined with the output delimiter. With 'A; B' split on ';', A mapped
    ''' to 3 and B to 7, output delimiter ',' and flags 3, the result is ',3,7,'. An entry with no
    ''' row, or whose code reads as 0, aborts the whole call with an error.
    ''' </summary>
    Private Function EvaluateBifMapTextList(evalParams As SwExpressionEvaluateParameters, swvParamValues As SwVariantCollection) As SwVariant
        Dim strError As String = String.Empty
        Dim strLookupTableName As String = swvParamValues(1).ValString

        Dim aLookupTable As SwLookupTable = evalParams.GetLookupTable(strLookupTableName)
        If aLookupTable Is Nothing Then
            strError = "Cannot find lookup table '" & strLookupTableName & "'"
            GoTo ExitError
        End If
        Dim strTextValueColumnName As String = swvParamValues(3).ValString
        If Not aLookupTable.DataTable.Columns.Contains(strTextValueColumnName) Then
            strError = "Cannot find Text Value column '" & strTextValueColumnName & "' in lookup table '" & strLookupTableName & "'"
            GoTo ExitError
        End If

        'Validate the "result" field exists in the lookup table
        Dim strIntegerValueColumnName As String = swvParamValues(4).ValString
        If Not aLookupTable.DataTable.Columns.Contains(strIntegerValueColumnName) Then
            strError = "Cannot find Integer Value column '" & strIntegerValueColumnName & "' in lookup table '" & strLookupTableName & "'"
            GoTo ExitError
        End If

        Dim strTextList As String = swvParamValues(2).ValString
        Dim strDelimiter As String = swvParamValues(5).ValString
        Dim strDelimiter2 As String = swvParamValues(6).ValString
        Dim intFlags As Integer = swvParamValues(7).ValInteger

        ' The flags are tested with And masks: 1 for leading, 2 for trailing, and 3 sets both.
        Dim blnIncludeLeadingDelimiter As Boolean = (intFlags And 1) > 0
        Dim blnIncludeTrailingDelimiter As Boolean = (intFlags And 2) > 0

        ' RemoveEmptyEntries drops empty pieces such as those from doubled delimiters, but a piece
        ' of only spaces survives the split and is trimmed to empty before the lookup.
        Dim aList As String() = strTextList.Split(New String() {strDelimiter}, StringSplitOptions.RemoveEmptyEntries)

        Dim sbBuilder = New System.Text.StringBuilder()

        For Each strEntryText As String In aList
            strEntryText = strEntryText.Trim
            Dim aDataRow As DataRow = aLookupTable.FindRow(strTextValueColumnName, strEntryText, strError)

            If strError <> String.Empty Then
                strError = "Unable to find value for text value '" & strEntryText & "': " & strError
                GoTo ExitError
            End If

            If aDataRow Is Nothing Then
                strError = "Invalid text value '" & strEntryText & "'"
                GoTo ExitError
            End If
            ' The integer column is read with -1 as its fallback, and a value of 0 is treated as
            ' unmapped.
            Dim intValue As Integer = SwDataRow.GetIntegerValue(aDataRow, strIntegerValueColumnName, -1, -1)
            If intValue = 0 Then
                strError = "Unable to map text value '" & strEntryText
                GoTo ExitError
            End If
            If sbBuilder.Length > 0 Then
                sbBuilder.Append(strDelimiter2)
            End If
            sbBuilder.Append(intValue.ToString)
        Next

        ' Both extra delimiters are added after the loop, so they appear even for an empty list:
        ' an empty list with flags 3 yields two output delimiters.
        If blnIncludeLeadingDelimiter Then
            sbBuilder.Insert(0, strDelimiter2)
        End If

        If blnIncludeTrailingDelimiter Then
            sbBuilder.Append(strDelimiter2)
        End If

        Return New SwVariant(sbBuilder.ToString())

ExitError:
        Return New SwVariant(SwVariantType.Error, "Error in function MAPTEXTLIST: " & strError)
    End Function

    ''' <summary>
    ''' Re-joins a delimited list with a different delimiter. The arguments are the list, the input
    ''' delimiter (';' when omitted) and the output delimiter (a carriage return when omitted). An
    ''' optional fourth argument is placed, after the output delimiter and a space, before the last
    ''' entry when there are at least two entries. Missing defaults are appended to the caller's
    ''' collection in place, and an explicit output delimiter written as crlf, cr, lf or tab, in any
    ''' case and with surrounding spaces ignored, is replaced by the control character.
    ''' </summary>
    Private Function EvaluateBifSplitList(evalParams As SwExpressionEvaluateParameters, swvParamValues As SwVariantCollection) As SwVariant
        Dim strError As String = String.Empty
        If swvParamValues.Count < 3 Then
            ' This test is reached only by a zero-argument call, which EvaluateBif's
            ' variable-length type list lets through.
            If swvParamValues.Count < 1 Then
                strError = "Invalid number of parameters"
                GoTo ExitError
            End If
            If swvParamValues.Count = 1 Then
                'Default to ";" for the semicolon delimited list
                swvParamValues.Add(New SwVariant(SwVariantType.String, ";"))
            End If
            ' The two If blocks run in sequence, so a one-argument call receives both defaults:
            ' ';' from the first block, then a carriage return from the second.
            If swvParamValues.Count = 2 Then
                'Default to cr when the delimiter is not provided
                swvParamValues.Add(New SwVariant(SwVariantType.String, vbCr))
            End If
        Else
            'Allow the common CMs to be passed in.  These common delimiters have been used for some ERPs.
            'If a delimiter is entered as any of these CMs, then assign it the actual character value.
            If swvParamValues(3).ValString.Trim.Equals("crlf", StringComparison.OrdinalIgnoreCase) Then
                ' Only slot 3 is checked for keywords; the input delimiter in slot 2 is always
                ' used literally.
                swvParamValues(3).Value = vbCrLf
            ElseIf swvParamValues(3).ValString.Trim.Equals("cr", StringComparison.OrdinalIgnoreCase) Then
                swvParamValues(3).Value = vbCr
            ElseIf swvParamValues(3).ValString.Trim.Equals("lf", StringComparison.OrdinalIgnoreCase) Then
                swvParamValues(3).Value = vbLf
            ElseIf swvParamValues(3).ValString.Trim.Equals("tab", StringComparison.OrdinalIgnoreCase) Then
                swvParamValues(3).Value = vbTab
            End If
        End If

        Dim strList = swvParamValues(1)
        'First param is always the list
        Dim sbResult As New System.Text.StringBuilder
        Try
            Dim aList As List(Of String) = SwString.StrSplitToList(strList.ValString, swvParamValues(2).ValString)
            Dim intEntryIndex As Integer = 0
            For Each strEntry In aList
                ' The fourth-argument branch requires exactly four arguments, a non-empty fourth,
                ' the last index and more than one entry, so a single-entry list is returned as it
                ' is.
                If swvParamValues.Count = 4 AndAlso swvParamValues(4).ValString <> String.Empty AndAlso intEntryIndex = aList.Count - 1 AndAlso aList.Count > 1 Then
                    'This is the last item in the list
                    'However it is not the only one
                    sbResult.Append($"{swvParamValues(3).ValString} {swvParamValues(4).ValString}")
                ElseIf sbResult.ToString <> String.Empty Then
                    ' Otherwise the output delimiter is written before an entry only once the
                    ' builder already holds text.
                    sbResult.Append(swvParamValues(3).ValString)
                End If
                sbResult.Append(strEntry)
                intEntryIndex += 1
            Next
        Catch ex As Exception
            ' Exceptions from splitting or joining become the SPLITLIST error.
            strError = ex.Message
            GoTo ExitError
        End Try

        Return New SwVariant(SwVariantType.String, sbResult.ToString)

ExitError:
        Return New SwVariant(SwVariantType.Error, "Error in function SPLITLIST: " & strError)
    End Function

    'MAPVALUE(iCondition1, ValueIfTrue1, [iCondition2, ValueIfTrue2, ...], [DefaultValue])
    'Default value is not required, if it is not provided, returns 0
    Private Function EvaluateBifMapValue(evalParams As SwExpressionEvaluateParameters, swvParamValues As SwVariantCollection) As SwVariant
        Dim strError As String = String.Empty
        ' At least the test value and one key/value pair are needed.
        If swvParamValues.Count < 3 Then
            strError = "Invalid number of parameters"
            GoTo ExitError
        End If

        Dim swvTestExpression = swvParamValues(1)

        ' The arguments after slot 1 form the pairs, and an even total count means a trailing
        ' default exists. MAPVALUE(x, 1, 'one', 2, 'two', 'other') has 6 arguments, so floor(5/2)
        ' = 2 pairs plus a default: x = 2 gives 'two' and x = 3 gives 'other'. Dropping 'other'
        ' leaves 5 arguments, still 2 pairs, and a miss then returns 0.
        Dim intConditionConditionPairsCount As Integer = Math.Floor((swvParamValues.Count - 1) / 2)
        Dim boolHasDefaultValue As Boolean = (swvParamValues.Count Mod 2 = 0)   'Oddly, the default condition appears to the be last parameter, not the first parameter

        For index = 1 To intConditionConditionPairsCount
            Dim swvTestCondition = swvParamValues(index * 2)
            ' Keys are compared with the test value using '=' and a case-insensitive flag of
            ' False, independent of evalParams. An incompatible comparison is reported as an error
            ' rather than treated as a miss.
            Dim swvConditionResult = swvTestExpression.Compare("=", swvTestCondition, False)
            If swvConditionResult.VariantType = SwVariantType.Error Then
                strError = "Incompatible map key '" & swvTestCondition.CastTo(SwVariantType.String).ValString & "'"
                GoTo ExitError
            End If
            ' The first matching pair wins, and its value is cloned.
            If swvConditionResult.ValBoolean Then
                'We have found our match
                Return swvParamValues(index * 2 + 1).Clone
            End If
        Next

        If boolHasDefaultValue Then
            'Return defaultValue if last parameter exists
            Return swvParamValues(swvParamValues.Count).Clone
        End If

        'When Bif.MapValue() doesn't have a default value, evaluate to 0.
        Return New SwVariant(0)
ExitError:
        Return New SwVariant(SwVariantType.Error, "Error in function MAPVALUE: " & strError)
    End Function

    'IfElse(BoolExpression, ReturnExpressionForTrue, ElseIfBoolExpression, ReturnExpressionForTrue, Else, ReturnExpression)
    Private Function EvaluateBifIfElse(evalParams As SwExpressionEvaluateParameters, swvParamValues As SwVariantCollection) As SwVariant
        Dim strError As String = String.Empty
        ' The arguments must be condition/value pairs followed by one default, so the count is odd
        ' and at least 3. IFELSE(a, 1, b, 2, 3) has 2 pairs and returns 1 if a is true, else 2 if
        ' b is true, else 3.
        If swvParamValues.Count < 3 OrElse swvParamValues.Count Mod 2 = 0 Then
            strError = "Invalid number of parameters"
            GoTo ExitError
        End If

        Dim intConditionConditionPairsCount As Integer = Math.Floor((swvParamValues.Count - 1) / 2)
        Dim swvBooleanTrue = New SwVariant(True)

        For index = 1 To intConditionConditionPairsCount
            ' Conditions sit at odd slots 1, 3, 5 and so on, each followed by its value in the
            ' next even slot. Each condition is compared with '=' against a True variant, and a
            ' comparison error aborts with the condition's text.
            Dim swvTestCondition = swvParamValues(index * 2 - 1)
            Dim swvConditionResult = swvTestCondition.Compare("=", swvBooleanTrue, False)
            If swvConditionResult.VariantType = SwVariantType.Error Then
                strError = "Incompatible condition '" & swvTestCondition.CastTo(SwVariantType.String).ValString & "'"
                GoTo ExitError
            End If
            If swvConditionResult.ValBoolean Then
                'We have found our match
                Return swvParamValues(index * 2).Clone
            End If
        Next

        'If we are this far, our last item is our default result
        Return swvParamValues(swvParamValues.Count).Clone

ExitError:
        Return New SwVariant(SwVariantType.Error, "Error in function IFELSE: " & strError)
    End Function

    ''' <summary>
    ''' Parses text in the single supported format 'YYYYMMDD', returning SwDate.EmptyDate with
    ''' strError set on failure. An empty or blank value is not an error and also yields EmptyDate.
    ''' </summary>
    Private Function BifParseDate(strValue As String, strFormat As String, ByRef strError As String) As DateTime
        Dim dtResult As DateTime = SwDate.EmptyDate()
        strValue = strValue.Trim
        strFormat = strFormat.Trim
        If strValue <> String.Empty Then
            Dim strFormatLocal = strFormat.Trim
            'Currently, will just support "YYYYMMDD"
            Select Case strFormatLocal
                Case "YYYYMMDD"
                    ' The length must be exactly 8: characters 1 to 4 are the year, 5 to 6 the
                    ' month, and 7 to 8 the day.
                    If strValue.Length <> 8 Then
                        strError = $"Expecting 8 characters, found {strValue.Length}"
                        Exit Select
                    End If
                    ' Each part is parsed with 0 as the second argument to SwInteger.Parse.
                    ' Impossible parts such as a month of 00 or 13 make the DateTime constructor
                    ' throw, and the catch turns that into the error.
                    Dim intYear As Integer = SwInteger.Parse(strValue.Substring(0, 4), 0)
                    Dim intMonth As Integer = SwInteger.Parse(strValue.Substring(4, 2), 0)
                    Dim intDay As Integer = SwInteger.Parse(strValue.Substring(6, 2), 0)
                    Try
                        dtResult = New DateTime(intYear, intMonth, intDay)
                    Catch ex As Exception
                        strError = ex.Message
                        Exit Select
                    End Try
                ' Any other format text is rejected; the trimmed format is matched exactly as
                ' written.
                Case Else
                    strError = $"Unsupported parsing format: {strFormat}"
            End Select
        End If

        ' Any error is wrapped with the trimmed value and format, so the message shows both.
        If strError <> String.Empty Then
            strError = $"Unable to parse '{strValue}' as '{strFormat}': {strError}"
        End If
        Return dtResult
    End Function

    ''' <summary>
    ''' Collects identifier nodes depth-first, left to right, into the caller's list. An identifier
    ''' node is added and its children are not visited, and a name that appears twice is added
    ''' twice. Names held only in NodeValue, such as a dot-dereference member or a function name,
    ''' are not identifier nodes and are not collected.
    ''' </summary>
    Public Sub GetIdentifierNodes(listIdentifierNodes As SwExpressionNodeList)
        If NodeType = SwExpressionNodeType.Identifier Then
            listIdentifierNodes.Add(Me)
            Return
        End If
        For Each aExpressionNode In ParametersOneBased
            aExpressionNode.GetIdentifierNodes(listIdentifierNodes)
        Next
    End Sub
End Class


End Namespace
