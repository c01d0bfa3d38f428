Namespace TzSchema
    ''' <summary>The Tz schema and its cache, which a long-running host such as the service switches off.</summary>
    Public Class VeltaLiaTzSchema
        Public Class SchemaCache
            Public Property NeverCache As Boolean
        End Class

        Public Shared ReadOnly Property Cache As New SchemaCache
    End Class
End Namespace
