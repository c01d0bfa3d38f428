''' <summary>
''' Sets the minimum and maximum value.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> Public Class SwDoubleRangeAttribute
    Inherits Attribute

    Public Property Min() As Double = Double.MinValue

    Public Property Max() As Double = Double.MaxValue

    Public Sub New(Optional Min As Double = Double.MinValue, Optional Max As Double = Double.MaxValue)
        ' When Min >= Max both arguments are ignored and the range stays Double.MinValue to
        ' Double.MaxValue, e.g. New(5, 5) or New(10, 1).
        If Min >= Max Then
            Exit Sub
        Else
            Me.Min = Min
            Me.Max = Max
        End If
    End Sub

End Class
