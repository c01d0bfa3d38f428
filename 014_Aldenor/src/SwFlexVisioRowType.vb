''' <summary>
''' Values of a geometry row's T attribute.
''' </summary>
Public NotInheritable Class SwFlexVisioRowType
    Public Const LineTo As String = "LineTo"
End Class
