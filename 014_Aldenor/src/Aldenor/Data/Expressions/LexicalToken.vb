' Represents one token found when an expression is scanned: a kind, a value held in an SwVariant,
' and the character position it came from. Constructors fill these fields directly, while
' LookupIdentifier reclassifies a word token in place as a Boolean constant, a word operator, a
' built-in function or a plain ID. The operator tests and OperatorPriority then read the kind and
' the value text, so they recognize operators only when the stored text matches, such as the
' upper-cased words LookupIdentifier writes.
Option Explicit On
Option Infer Off
Option Strict On

Imports Aldenor.Types

Namespace Aldenor.Data.Expressions
Public Class LexicalToken

    '--- For tokens ---
    Private mvarTokenType As LexicalTokenType
    Private mvarTokenValue As SwVariant
    ''' <summary>
    ''' Stays 0 unless set through the property or a constructor that takes intCharPosition.
    ''' </summary>
    Private mvarCharPosition As Integer

    Public Property TokenType() As LexicalTokenType
        Get
            Return mvarTokenType
        End Get
        Set(value As LexicalTokenType)
            mvarTokenType = value
        End Set
    End Property

    Public Property TokenValue() As SwVariant
        Get
            Return mvarTokenValue
        End Get
        Set(value As SwVariant)
            mvarTokenValue = value
        End Set
    End Property

    Public Property CharPosition() As Integer
        Get
            Return mvarCharPosition
        End Get
        Set(value As Integer)
            mvarCharPosition = value
        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Gives the token a new default SwVariant, for tokens whose kind alone carries the meaning.
    ''' </summary>
    Public Sub New(lttTokenType As LexicalTokenType)
        TokenValue = New SwVariant
        TokenType = lttTokenType
    End Sub

    Public Sub New(lttTokenType As LexicalTokenType, strTokenValue As String)
        TokenType = lttTokenType
        TokenValue = New SwVariant(strTokenValue)
    End Sub

    Public Sub New(lttTokenType As LexicalTokenType, swvTokenValue As SwVariant)
        TokenType = lttTokenType
        TokenValue = swvTokenValue
    End Sub

    Public Sub New(lttTokenType As LexicalTokenType, strTokenValue As String, intCharPosition As Integer)
        TokenType = lttTokenType
        TokenValue = New SwVariant(strTokenValue)
        CharPosition = intCharPosition
    End Sub

    Public Sub New(lttTokenType As LexicalTokenType, swvTokenValue As SwVariant, intCharPosition As Integer)
        TokenType = lttTokenType
        TokenValue = swvTokenValue
        CharPosition = intCharPosition
    End Sub

    ''' <summary>
    ''' Builds the type name followed by the value's text in parentheses; being declared Overloads,
    ''' not Overrides, it is the version used when the token is typed as LexicalToken, as in the
    ''' queue and stack dumps.
    ''' </summary>
    Public Overloads Function ToString() As String
        Return TokenType.ToString & " (" & TokenValue.ToString & ")"
    End Function

    ''' <summary>
    ''' Compares without regard to case by upper-casing both sides, unlike the Select Case tests
    ''' below, which match the stored text exactly.
    ''' </summary>
    Public Function IsOperator(strOperator As String) As Boolean
        '--- Are we an operator of the given type ? ---
        Return TokenType = LexicalTokenType.Operator And TokenValue.ValString.ToUpper = strOperator.ToUpper
    End Function

    Public Function OperatorPriority(Optional boolMinusIsUnary As Boolean = False) As SwExpressionPriority
        '--- What is our operator priority ? ---
        If TokenType <> LexicalTokenType.Operator Then Return SwExpressionPriority.None
        ' Checked before IsAddOperator, since that test also accepts "-": with boolMinusIsUnary
        ' True a "-" gives UnaryMinus, with False it falls through to PlusMinus.
        If TokenValue.ValString = "-" AndAlso boolMinusIsUnary Then Return SwExpressionPriority.UnaryMinus
        ' Checked before IsAddOperator, which also accepts "&", so "&" gets Concat rather than
        ' PlusMinus.
        If TokenValue.ValString = "&" Then Return SwExpressionPriority.Concat
        If IsAddOperator() Then Return SwExpressionPriority.PlusMinus
        If IsMultOperator() Then Return SwExpressionPriority.MultDiv
        If IsComparisonOperator() Then Return SwExpressionPriority.Compare
        ' Word operators match only in upper case, which is how LookupIdentifier stores them; XOR
        ' shares the Or priority.
        Select Case TokenValue.ValString
            Case "AND" : Return SwExpressionPriority.And
            Case "OR" : Return SwExpressionPriority.Or
            Case "XOR" : Return SwExpressionPriority.Or
            Case "NOT" : Return SwExpressionPriority.Not
            Case "^" : Return SwExpressionPriority.Exponent
            Case "&" : Return SwExpressionPriority.Concat
        End Select
        Return SwExpressionPriority.None
    End Function

    Public Function IsAddOperator() As Boolean
        '--- Is this an add operator token ? ---
        If TokenType <> LexicalTokenType.Operator Then Return False
        Select Case TokenValue.ValString
            ' "&" counts here as an add operator even though OperatorPriority assigns it Concat
            ' before reaching this test.
            Case "+", "-", "&" : Return True
        End Select
        Return False
    End Function

    Public Function IsMultOperator() As Boolean
        '--- Is this a multiply operator token ? ---
        If TokenType <> LexicalTokenType.Operator Then Return False
        Select Case TokenValue.ValString
            Case "*", "/", "\" : Return True
        End Select
        Return False
    End Function

    Public Function IsComparisonOperator() As Boolean
        '--- Is this a comparison operator token ? ---
        If TokenType <> LexicalTokenType.Operator Then Return False
        ' LIKE sits in the set beside the symbols, so a LIKE operator token from LookupIdentifier
        ' counts as a comparison and gets Compare priority.
        Return SwString.StrStringInSet(TokenValue.ValString, New String() {"<", ">", "<=", ">=", "<>", "=", "LIKE"}, False)
    End Function

    Public Function IsUnaryOperator(Optional ByVal boolIncludeMinus As Boolean = False) As Boolean
        '--- Is this a unary operator token ? ---
        If TokenType <> LexicalTokenType.Operator Then Return False
        ' NOT is always unary; "-" is unary only when boolIncludeMinus is True, otherwise it
        ' leaves the Select and False is returned.
        Select Case TokenValue.ValString
            Case "NOT" : Return True
            Case "-" : If boolIncludeMinus Then Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Reclassifies the token in place from its value text, matched without regard to case; run it
    ''' on a word token before the operator tests, since only then do word operators carry the
    ''' upper-cased text those tests expect.
    ''' </summary>
    Public Sub LookupIdentifier()
        '--- Take a guess at the currect type of this identifier ---
        Select Case TokenValue.ValString.ToUpper
            Case "TRUE"
                TokenType = LexicalTokenType.Constant
                ' The Boolean replaces the original text, so "true" becomes a Constant holding
                ' True.
                TokenValue = New SwVariant(True)
            Case "FALSE"
                TokenType = LexicalTokenType.Constant
                TokenValue = New SwVariant(False)
            Case "AND", "OR", "NOT", "XOR", "LIKE"
                TokenType = LexicalTokenType.Operator
                ' Stores the upper-cased word, so "and" becomes Operator "AND", which
                ' OperatorPriority and IsUnaryOperator match exactly.
                TokenValue = New SwVariant(TokenValue.ValString.ToUpper)

                '--- Regular built-in functions ---
            Case "MID", "LEFT", "RIGHT", "UCASE", "LCASE", "STARTSWITH", "ENDSWITH", "TRIM",
                 "CHARINSET", "ISONEOF", "IF", "IIF", "FOO", "CINT", "CSTR", "CDBL", "CDATE", "CBOOL", "IFDEFINT", "IFDEFSTR",
                 "IFDEFDBL", "IFDEFDATE", "IFDEFBOOL", "LOOKUP", "COLUMNTOTAL", "COLUMNASSTRING", "MERGEFLAGTEXT",
                 "MAPTEXTLIST", "CALL", "MAPVALUE", "IFELSE",
                 "ABS", "SQRT", "AVERAGE", "MIN", "MAX", "SUM", "ROUND", "CEILING", "ROUNDUP", "FLOOR", "ROUNDDOWN",
                 "NOW", "UTCNOW", "TODAY", "YESTERDAY", "DATE", "MONTHSTART", "MONTHEND", "ADDMONTHS", "ADDDAYS", "ADDYEARS", "DAYOFWEEK", "MONTHNAME",
                 "GETYEAR", "ISEMPTYDATE", "ISNOTEMPTYDATE", "DAYSBETWEEN", "DATEDIFF", "DATEPART", "TIMEPART", "DATEUTCTOLOCAL", "DATELOCALTOUTC",
                 "FORMATNUMBER", "FORMATDATE", "FORMATPHONE",
                 "BITAND", "BITOR", "BITXOR", "BITNOT",
                 "PARSEDATE", "REPLACE", "SQLSTR", "CHR", "ASC", "CONTAINS", "SPLITLIST", "STRINTTOWORDS", "INTTOWORDS",
                 "STRCAT", "LISTENTRY", "INDEXOF", "LEN"
                ' Only the type changes; the function name keeps the case it was written in.
                TokenType = LexicalTokenType.BuiltInFunction
        Case Else
                ' Any word not listed, including unknown function names, becomes a plain ID.
                TokenType = LexicalTokenType.ID
        End Select
    End Sub

End Class
End Namespace
