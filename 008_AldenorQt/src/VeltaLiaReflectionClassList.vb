''' <summary>
''' List of reflection wrappers that can look one up by exact Type identity, returning Nothing when
''' no match exists.
''' </summary>
Public Class VeltaLiaReflectionClassList
    Inherits Global.System.Collections.Generic.List(Of VeltaLiaReflectionClass)

    Public Function FindByType(ByVal t As Type) As VeltaLiaReflectionClass
        For Each classx As VeltaLiaReflectionClass In Me
            If classx.Type Is t Then Return classx
        Next
        Return Nothing
    End Function

End Class
