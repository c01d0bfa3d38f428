' Stores a System.Guid through VeltaLiaDxPrimative, with Guid.Empty as both the default and the
' empty value. ParseObject takes either a Guid or its string form.
Namespace Dx
    Public Class VeltaLiaDxGuid : Inherits VeltaLiaDxPrimative(Of System.Guid)
        Public Sub New()
            MyBase.New(System.Guid.Empty)
            PrimitiveTypeName = "Guid"
        End Sub
        Public Sub New(ByVal initValue As System.Guid)
            MyBase.new(initValue)
            PrimitiveTypeName = "Guid"
        End Sub

        Public Overrides Function ParseObject(ByVal obj As Object) As System.Guid
            ' A Guid passes through unchanged, and a string is parsed by the Guid constructor.
            ' Unparsable strings, and objects of any other type, yield Guid.Empty.
            If TypeOf (obj) Is System.Guid Then
                Return DirectCast(obj, System.Guid)
            ElseIf TypeOf (obj) Is String Then
                Try
                    Return New Guid(CType(obj, String))
                Catch ex As System.Exception
                    Return Nothing
                End Try
            End If
        End Function
        Public Overrides Function IsEmptyValue() As Boolean
            Return (Value = Guid.Empty)
        End Function
        Public Overrides Function EmptyValue() As Aldenor.Qt.Dx.VeltaLiaDxBase
            Return New VeltaLiaDxGuid(Guid.Empty)
        End Function
    End Class

End Namespace
