Namespace Dx
    ''' <summary>A primitive data value reads as its plain value wherever a plain value is expected.</summary>
    Partial Public Class VeltaLiaDxPrimative(Of T As IComparable)
        Public Shared Widening Operator CType(ByVal dx As VeltaLiaDxPrimative(Of T)) As T
            If dx Is Nothing Then Return Nothing
            Return dx.Value
        End Operator

        Public Shared Operator &(ByVal str As String, ByVal dx As VeltaLiaDxPrimative(Of T)) As String
            Return str & If(dx Is Nothing, "", dx.ToString)
        End Operator

        Public Shared Operator &(ByVal dx As VeltaLiaDxPrimative(Of T), ByVal str As String) As String
            Return If(dx Is Nothing, "", dx.ToString) & str
        End Operator
    End Class
End Namespace
