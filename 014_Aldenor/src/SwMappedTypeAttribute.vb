''' <summary>
''' Maps SQL type to UI type.
''' </summary>
<AttributeUsage(AttributeTargets.Field)> Public Class SwMappedTypeAttribute
    Inherits Attribute

    Public Property MappedType() As Type
    ''' <summary>
    ''' There is no parameterless constructor. The type passed in is stored without checks, Nothing
    ''' included.
    ''' </summary>
    Public Sub New(ByVal mappedType As Type)
        Me.MappedType = mappedType
    End Sub

End Class
