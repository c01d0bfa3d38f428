' Stores a String through VeltaLiaDxPrimative, with an empty string as both its default and its
' empty value.
Namespace Dx
    Public Class VeltaLiaDxString : Inherits VeltaLiaDxPrimative(Of String)
#Region " New Functions"
        Public Sub New()
            MyBase.New(String.Empty)
            PrimitiveTypeName = "String"
        End Sub
        Public Sub New(ByVal initValue As String)
            MyBase.new(initValue)
            PrimitiveTypeName = "String"
        End Sub
#End Region
        Public Overrides Function IsEmptyValue() As Boolean
            ' VB string equality treats Nothing as equal to String.Empty, so a Nothing value also
            ' counts as empty.
            Return (Value = String.Empty)
        End Function
        Public Overrides Function EmptyValue() As Aldenor.Qt.Dx.VeltaLiaDxBase
            Return New VeltaLiaDxString(String.Empty)
        End Function
    End Class
End Namespace
