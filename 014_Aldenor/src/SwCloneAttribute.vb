''' <summary>
''' Defines if a property should be cloned.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> Public Class SwCloneAttribute
    Inherits Attribute

    ''' <summary>
    ''' Starts as True, but the only constructor always overwrites it with its argument.
    ''' </summary>
    Private _Clone As Boolean = True

    Public Shared ReadOnly Yes As New SwCloneAttribute(True)
    Public Shared ReadOnly No As New SwCloneAttribute(False)
    ''' <summary>
    ''' Default is the Yes instance itself, so True is the default value for this flag.
    ''' </summary>
    Public Shared ReadOnly [Default] As SwCloneAttribute = Yes

    Public Sub New(ByVal boolClone As Boolean)
        _Clone = boolClone
    End Sub

    Public ReadOnly Property Clone() As Boolean
        Get
            Return _Clone
        End Get
    End Property

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Me Then Return True
        Dim other As SwCloneAttribute = TryCast(obj, SwCloneAttribute)
        ' Equality depends only on the flag, not on identity: New SwCloneAttribute(True) equals
        ' Yes, while Nothing or another type gives False.
        Return other IsNot Nothing AndAlso
               other.Clone = Clone
    End Function

    Public Overrides Function IsDefaultAttribute() As Boolean
        ' Returns True for any instance holding True, because Default is Yes.
        Return Equals([Default])
    End Function

End Class
