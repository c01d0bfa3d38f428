''' <summary>
''' Sets the minimum and maximum value.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> Public Class SwIntegerRangeAttribute
    Inherits Attribute

    Public Property Min() As Integer = Integer.MinValue

    Public Property Max() As Integer = Integer.MaxValue

    Public Sub New(Optional Min As Integer = Integer.MinValue, Optional Max As Integer = Integer.MaxValue)
        ' Min >= Max leaves both at Integer.MinValue and Integer.MaxValue; New(Min:=3) alone gives
        ' 3 to Integer.MaxValue because Max keeps its default.
        If Min >= Max Then
            Exit Sub
        Else
            Me.Min = Min
            Me.Max = Max
        End If
    End Sub

End Class
