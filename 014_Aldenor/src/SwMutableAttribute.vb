''' <summary>
''' Defines if a property should be cloned with a deep clone.
''' Deep-Clone-Information
''' </summary>
<AttributeUsage(AttributeTargets.Property)> Public Class SwMutableAttribute
    Inherits Attribute

    Private _IsMutable As Boolean = True

    Public Shared ReadOnly Yes As New SwMutableAttribute(True)
    Public Shared ReadOnly No As New SwMutableAttribute(False)
    ''' <summary>
    ''' [Default] is the same instance as No. The field initializer True is always replaced by the
    ''' constructor argument.
    ''' </summary>
    Public Shared ReadOnly [Default] As SwMutableAttribute = No

    Public Sub New(ByVal boolIsMutable As Boolean)
        _IsMutable = boolIsMutable
    End Sub

    Public ReadOnly Property IsMutable() As Boolean
        Get
            Return _IsMutable
        End Get
    End Property

End Class
