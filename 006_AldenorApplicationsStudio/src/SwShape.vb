''' <summary>Shape flags passed to SwVisioApplication.OpenDrawing.</summary>
Public Class SwShape
    Public Enum IntegerStatus As Short
        Normal = 0
    End Enum
End Class
