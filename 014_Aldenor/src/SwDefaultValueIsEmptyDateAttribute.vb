''' <summary>
''' Check if Default value is an empty date.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> Public Class SwDefaultValueIsEmptyDateAttribute
    Inherits Attribute

    ''' <summary>
    ''' The initial True never survives, since the constructor always assigns the argument.
    ''' </summary>
    Private _DefaultValueIsEmptyDate As Boolean = True

    Public Shared ReadOnly Yes As New SwDefaultValueIsEmptyDateAttribute(True)
    Public Shared ReadOnly No As New SwDefaultValueIsEmptyDateAttribute(False)
    ''' <summary>
    ''' Unlike the clone flag, the default here is No, so only an instance holding False counts as
    ''' default.
    ''' </summary>
    Public Shared ReadOnly [Default] As SwDefaultValueIsEmptyDateAttribute = No

    Public Sub New(ByVal boolDefaultValueIsEmptyDate As Boolean)
        _DefaultValueIsEmptyDate = boolDefaultValueIsEmptyDate
    End Sub

    Public ReadOnly Property DefaultValueIsEmptyDate() As Boolean
        Get
            Return _DefaultValueIsEmptyDate
        End Get
    End Property

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Me Then Return True
        Dim other As SwDefaultValueIsEmptyDateAttribute = TryCast(obj, SwDefaultValueIsEmptyDateAttribute)
        ' Equal when the flags match; TryCast yields Nothing for other types, which makes the
        ' result False instead of throwing.
        Return other IsNot Nothing AndAlso
               other.DefaultValueIsEmptyDate = DefaultValueIsEmptyDate
    End Function

    Public Overrides Function IsDefaultAttribute() As Boolean
        ' New SwDefaultValueIsEmptyDateAttribute(True) returns False here, since Default holds
        ' False.
        Return Equals([Default])
    End Function

End Class
