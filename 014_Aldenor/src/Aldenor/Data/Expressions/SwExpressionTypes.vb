Imports Aldenor.Types

Namespace Aldenor.Data.Expressions

    Public Enum LexicalTokenType
        None = 0
        [Error]
        EndOfStream
        Constant
        ID
        BuiltInFunction
        [Operator]
        OpenParen
        CloseParen
        OpenBracket
        CloseBracket
        StarCloseBracket
        Comma
        Dot
    End Enum

    Public Enum SwExpressionNodeType
        None = 0
        Constant
        [Operator]
        BuiltInFunction
        Identifier
        DotDereference
        BracketDereference
        [Error]
        ' Older names of the same kinds
        EmptyNode = None
        ConstantNode = Constant
        ErrorNode = [Error]
    End Enum

    ''' <summary>
    ''' Binding strength, lowest first. The parse levels sit below every operator so that a nested
    ''' parse takes in whole operator chains; a higher operator binds tighter.
    ''' </summary>
    Public Enum SwExpressionPriority
        None = 0
        Paren
        Bracket
        ParameterList
        FunctionCall
        [Or]
        [And]
        [Not]
        Compare
        Concat
        PlusMinus
        MultDiv
        UnaryMinus
        Exponent
    End Enum

    Public Delegate Function SwExpressionEvaluateCallback(exprNode As SwExpressionNode, evalParams As SwExpressionEvaluateParameters) As SwVariant

    Public Delegate Function SwExpressionFetchLookupTableCallback(strLookupTableName As String) As SwLookupTable

End Namespace
